Imports System.DirectoryServices
Imports System.Text.RegularExpressions
Imports System.Management
Imports System.Runtime.InteropServices

Partial Public Class UserProperties
    Inherits System.Windows.Forms.Form

#Region "Variables"
#End Region

#Region "Controles"
#End Region

#Region "Estructuras"
    Private Structure allowDeny 'estructura para almacenar allow/deny de un permiso
        Dim allow As Boolean
        Dim deny As Boolean
        Dim fijoA As Boolean 'Flag que indica si el allow esta fijo
        Dim fijoD As Boolean 'Flag que indica si el deny esta fijo
    End Structure
    Private Structure Permissions 'estructura para almacenar todos los permisos de un usuario sobre otro objeto
        Dim perms() As allowDeny
        Dim usuario As String
        ''' <summary>
        ''' Starts False when the entry is first read from the directory.
        ''' </summary>
        Dim modificado As Boolean 'Indica si los permisos han sido modificados por el usuario
    End Structure
    Private Structure MyCell
        Dim Row As Integer
        Dim Col As Integer
    End Structure

    ''' <summary>
    ''' ADSI large integer split into two signed 32-bit halves. The full value is HighPart * 2^32
    ''' plus LowPart read as unsigned, so HighPart 0 with LowPart -1 stands for 4294967295, and
    ''' HighPart 1 with LowPart 0 for 4294967296.
    ''' </summary>
    <ComImport, Guid("9068270b-0939-11D1-8be1-00c04fd8d503")> _
Public Interface IADsLargeInteger
        Property HighPart() As Integer
        Property LowPart() As Integer
    End Interface
#End Region


    Private Sub ExchDisableLabel_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles ExchDisableLabel.LinkClicked
        ' Marks the mail features as changed even when no row is selected.
        ExchOpGchange = True
        For Each sel As ListViewItem In ExchFeaturesListView.SelectedItems
            ' The text must match the row's caption exactly, including its two leading spaces.
            If sel.SubItems(0).Text = "  User Initiated Synchronization" Then 'en caso de deshabilitar la sincr. lanzada por el usuario
                ' The row at index 3 is forced to Disabled along with this one. These fixed
                ' indexes assume the list's row order never changes.
                ExchFeaturesListView.Items(3).SubItems(1).Text = "Disabled"
                ' The link states are set inside the loop, so with several rows selected the last
                ' row processed decides them.
                ExchDisableLabel.Enabled = False
                EchEnableLabel.Enabled = True
                sel.SubItems(1).Text = "Disabled"
            Else
                ExchDisableLabel.Enabled = False 'si no es User Initiated Synchronization se activa y desactiva los controles correspondientes
                EchEnableLabel.Enabled = True
                sel.SubItems(1).Text = "Disabled"
            End If
        Next
        ' While primera is True, edits do not enable Accept, Cancel or Apply. Every change handler
        ' below follows this rule.
        If primera = False Then
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
        End If
    End Sub

    Private Sub EchEnableLabel_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles EchEnableLabel.LinkClicked
        ExchOpGchange = True
        For Each sel As ListViewItem In ExchFeaturesListView.SelectedItems
            ' Up-To-Date Notifications may only be enabled while the row at index 2 reads
            ' "Enabled". Otherwise the row is left unchanged and a message is shown.
            If sel.SubItems(0).Text = "  Up-To-Date Notifications" Then 'en caso de habilitar la sincr. automatica sin User Init Sync Habilitado
                If ExchFeaturesListView.Items(2).SubItems(1).Text = "Enabled" Then
                    ExchDisableLabel.Enabled = True
                    EchEnableLabel.Enabled = False
                    sel.SubItems(1).Text = "Enabled"
                Else
                    MsgBox("Para habilitar Up-To-Date Notifications, User Initiated Synchronization debe estar habilitado")
                End If
            Else
                ExchDisableLabel.Enabled = True 'si no es Up-To-Date Notifications se activa y desactiva los controles correspondientes
                EchEnableLabel.Enabled = False
                sel.SubItems(1).Text = "Enabled"
            End If
        Next
        If primera = False Then
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
        End If
    End Sub

    Private Sub UsersGroupsListView_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles UsersGroupsListView.KeyDown
        Me.Cursor = Cursors.WaitCursor
        Dim usuarioDN As String = UserClass.GetUserDN(Usuario)
        For Each sel As ListViewItem In UsersGroupsListView.SelectedItems
            ' Remembers the index of the last selected item in the users and groups list.
            seleccionado = sel.Index
            Dim fallo As Boolean = False
            UGNameLabel.Text = sel.Text 'Nombre del usuario o grupo del cual vamos a ver sus permisos
            'Comprobamos si ya hemos obtenido anteriormente sus permisos
            Dim existe As Boolean = False
            Dim Indexint As Int32 = 0
            For ii = 0 To TodosPermisos.Count() - 1
                If TodosPermisos(ii).usuario = sel.Text Then
                    existe = True
                    Indexint = ii
                    Exit For
                End If
            Next
            If existe = False Then 'Primer click sobre el usuario o grupo
                Dim selectedIndex As Integer = sel.Index 'almacenamos el indice del usuario o grupo seleccionado
                ' Holds 28 entries, indexes 0 to 27, one per PermisListView row. The list must
                ' have at least 28 rows or the lookups below go out of range.
                Dim allowModifi(27) As allowDeny
                For ih = 0 To 27
                    Try
                        ' The result is read by position: 0 is allow, 1 is deny, 2 marks the allow
                        ' as fixed, and 3 marks the deny as fixed.
                        Dim result() As Boolean = MailClass.GetAcePermissionUserNT(UsersGroupsListView.Items.Item(selectedIndex).Text, usuarioDN, PermisListView.Items.Item(ih).SubItems(0).Text)
                        allowModifi(ih).fijoA = result(2)
                        allowModifi(ih).fijoD = result(3)
                        If result(0) Then
                            allowModifi(ih).allow = True
                        Else
                            allowModifi(ih).allow = False
                        End If
                        If result(1) Then
                            allowModifi(ih).deny = True
                        Else
                            allowModifi(ih).deny = False
                        End If
                    Catch ex As Exception
                        MsgBox("Error al obtener el permiso " & PermisListView.Items.Item(ih).SubItems(0).Text & "sobre el usuario " & usuarioDN & " de " & UsersGroupsListView.Items.Item(selectedIndex).Text & ex.Message)
                        fallo = True
                        ' On failure, every panel except Security is hidden and Security fills the
                        ' form.
                        GeneralPanel.Visible = False 'si no se puede obtener los permisos ocultamos todas las propiedades
                        SecurityPanel.Dock = DockStyle.Fill
                        AccountPanel.Visible = False
                        ProfilePanel.Visible = False
                        ExchGneralPanel.Visible = False
                        EchMailPanel.Visible = False
                        EchGenFeaturesPanel.Visible = False
                        ExchAdvFeaturesPanel.Visible = False
                        ObjectPanel.Visible = False
                        MemberOfPanel.Visible = False
                        SecurityPanel.Visible = True 'Solo mostraremos la pestaña seguridad
                    End Try
                Next
                Dim newPerms As New Permissions 'Insertamos los nuevos permisos de la lista Todos Permisos
                newPerms.perms = allowModifi
                newPerms.modificado = False
                newPerms.usuario = UsersGroupsListView.Items.Item(sel.Index).Text
                TodosPermisos.Add(newPerms)
                ' The new entry is always last, so its index is Count - 1.
                Indexint = TodosPermisos.Count() - 1
                UGNameLabel.Text = TodosPermisos(Indexint).usuario 'Añadimos el nombre del usuario a cuyos permisos corresponden en el Label
                For j = 0 To 27 'Recorremos todos los permisos
                    If TodosPermisos(Indexint).perms(j).allow Then 'Si el allow del permiso está a true
                        ' Each cell holds one of two marker characters. The one shown here means
                        ' the permission is set, and the one below means it is not.
                        PermisListView.Items.Item(j).SubItems.Item(1).Text = Chr(254) 'Rellenamos la celda con un color oscuro el check de allow
                        If TodosPermisos(Indexint).perms(j).fijoA Then 'Si el allow esta indicado como no chequeable
                            PermisListView.Items.Item(j).SubItems.Item(1).ForeColor = Color.DarkGray 'Ponemos el check en un color mas claro
                        Else
                            ' Black is set explicitly because the same rows are redrawn for every
                            ' user or group. Without it, a gray left by a previous selection would
                            ' stay on an editable check.
                            PermisListView.Items.Item(j).SubItems.Item(1).ForeColor = Color.Black
                        End If
                    Else 'Si el allow del permiso está a false
                        PermisListView.Items.Item(j).SubItems.Item(1).Text = Chr(168) 'dejamos la celda vacya de allow
                        PermisListView.Items.Item(j).SubItems.Item(1).ForeColor = Color.Black
                    End If
                    If TodosPermisos(Indexint).perms(j).deny Then 'Si el deny del permiso está a true
                        PermisListView.Items.Item(j).SubItems.Item(2).Text = Chr(254) 'Rellenamos la celda con un color oscuro el check de deny
                        If TodosPermisos(Indexint).perms(j).fijoD Then 'Si el deny esta indicado como no chequeable
                            PermisListView.Items.Item(j).SubItems.Item(2).ForeColor = Color.DarkGray 'Ponemos el check en un color mas claro
                        Else
                            PermisListView.Items.Item(j).SubItems.Item(2).ForeColor = Color.Black
                        End If
                    Else 'Si el deny del permiso está a false
                        PermisListView.Items.Item(j).SubItems.Item(2).Text = Chr(168) 'dejamos la celda vacya de deny
                        PermisListView.Items.Item(j).SubItems.Item(2).ForeColor = Color.Black
                    End If
                Next
            Else 'Segundo click o mas en el permiso ya obtenido previamente
                For j = 0 To 27
                    If TodosPermisos(Indexint).perms(j).allow Then
                        PermisListView.Items.Item(j).SubItems.Item(1).Text = Chr(254)
                        If TodosPermisos(Indexint).perms(j).fijoA Then
                            PermisListView.Items.Item(j).SubItems.Item(1).ForeColor = Color.DarkGray
                        Else
                            PermisListView.Items.Item(j).SubItems.Item(1).ForeColor = Color.Black
                        End If
                    Else
                        PermisListView.Items.Item(j).SubItems.Item(1).Text = Chr(168)
                        PermisListView.Items.Item(j).SubItems.Item(1).ForeColor = Color.Black
                    End If
                    If TodosPermisos(Indexint).perms(j).deny Then
                        PermisListView.Items.Item(j).SubItems.Item(2).Text = Chr(254)
                        If TodosPermisos(Indexint).perms(j).fijoD Then
                            PermisListView.Items.Item(j).SubItems.Item(2).ForeColor = Color.DarkGray
                        Else
                            PermisListView.Items.Item(j).SubItems.Item(2).ForeColor = Color.Black
                        End If
                    Else
                        PermisListView.Items.Item(j).SubItems.Item(2).Text = Chr(168)
                        PermisListView.Items.Item(j).SubItems.Item(2).ForeColor = Color.Black
                    End If
                Next
            End If
            If fallo Then TodosPermisos.RemoveAt(Indexint)
        Next
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub UsersGroupsListView_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles UsersGroupsListView.KeyUp
        Me.Cursor = Cursors.WaitCursor
        Dim usuarioDN As String = UserClass.GetUserDN(Usuario)
        ' This repeats the KeyDown logic. After KeyDown has cached the selection, this pass finds
        ' it by name and only redraws it.
        For Each sel As ListViewItem In UsersGroupsListView.SelectedItems
            seleccionado = sel.Index
            Dim fallo As Boolean = False
            UGNameLabel.Text = sel.Text 'Nombre del usuario o grupo del cual vamos a ver sus permisos
            'Comprobamos si ya hemos obtenido anteriormente sus permisos
            Dim existe As Boolean = False
            Dim Indexint As Int32 = 0
            For ii = 0 To TodosPermisos.Count() - 1
                If TodosPermisos(ii).usuario = sel.Text Then
                    existe = True
                    Indexint = ii
                    Exit For
                End If
            Next
            If existe = False Then 'Primer click sobre el usuario o grupo
                Dim selectedIndex As Integer = sel.Index 'almacenamos el indice del usuario o grupo seleccionado
                Dim allowModifi(27) As allowDeny
                For ih = 0 To 27
                    Try
                        Dim result() As Boolean = MailClass.GetAcePermissionUserNT(UsersGroupsListView.Items.Item(selectedIndex).Text, usuarioDN, PermisListView.Items.Item(ih).SubItems(0).Text)
                        allowModifi(ih).fijoA = result(2)
                        allowModifi(ih).fijoD = result(3)
                        If result(0) Then
                            allowModifi(ih).allow = True
                        Else
                            allowModifi(ih).allow = False
                        End If
                        If result(1) Then
                            allowModifi(ih).deny = True
                        Else
                            allowModifi(ih).deny = False
                        End If
                    Catch ex As Exception
                        MsgBox("Error al obtener el permiso " & PermisListView.Items.Item(ih).SubItems(0).Text & "sobre el usuario " & usuarioDN & " de " & UsersGroupsListView.Items.Item(selectedIndex).Text & ex.Message)
                        fallo = True
                        GeneralPanel.Visible = False 'si no se puede obtener los permisos ocultamos todas las propiedades
                        SecurityPanel.Dock = DockStyle.Fill
                        AccountPanel.Visible = False
                        ProfilePanel.Visible = False
                        ExchGneralPanel.Visible = False
                        EchMailPanel.Visible = False
                        EchGenFeaturesPanel.Visible = False
                        ExchAdvFeaturesPanel.Visible = False
                        ObjectPanel.Visible = False
                        MemberOfPanel.Visible = False
                        SecurityPanel.Visible = True 'Solo mostraremos la pestaña seguridad
                    End Try
                Next
                Dim newPerms As New Permissions 'Insertamos los nuevos permisos de la lista Todos Permisos
                newPerms.perms = allowModifi
                newPerms.modificado = False
                newPerms.usuario = UsersGroupsListView.Items.Item(sel.Index).Text
                TodosPermisos.Add(newPerms)
                Indexint = TodosPermisos.Count() - 1
                UGNameLabel.Text = TodosPermisos(Indexint).usuario 'Añadimos el nombre del usuario a cuyos permisos corresponden en el Label
                For j = 0 To 27 'Recorremos todos los permisos
                    If TodosPermisos(Indexint).perms(j).allow Then 'Si el allow del permiso está a true
                        PermisListView.Items.Item(j).SubItems.Item(1).Text = Chr(254) 'Rellenamos la celda con un color oscuro el check de allow
                        If TodosPermisos(Indexint).perms(j).fijoA Then 'Si el allow esta indicado como no chequeable
                            PermisListView.Items.Item(j).SubItems.Item(1).ForeColor = Color.DarkGray 'Ponemos el check en un color mas claro
                        Else
                            PermisListView.Items.Item(j).SubItems.Item(1).ForeColor = Color.Black
                        End If
                    Else 'Si el allow del permiso está a false
                        PermisListView.Items.Item(j).SubItems.Item(1).Text = Chr(168) 'dejamos la celda vacya de allow
                        PermisListView.Items.Item(j).SubItems.Item(1).ForeColor = Color.Black
                    End If
                    If TodosPermisos(Indexint).perms(j).deny Then 'Si el deny del permiso está a true
                        PermisListView.Items.Item(j).SubItems.Item(2).Text = Chr(254) 'Rellenamos la celda con un color oscuro el check de deny
                        If TodosPermisos(Indexint).perms(j).fijoD Then 'Si el deny esta indicado como no chequeable
                            PermisListView.Items.Item(j).SubItems.Item(2).ForeColor = Color.DarkGray 'Ponemos el check en un color mas claro
                        Else
                            PermisListView.Items.Item(j).SubItems.Item(2).ForeColor = Color.Black
                        End If
                    Else 'Si el deny del permiso está a false
                        PermisListView.Items.Item(j).SubItems.Item(2).Text = Chr(168) 'dejamos la celda vacya de deny
                        PermisListView.Items.Item(j).SubItems.Item(2).ForeColor = Color.Black
                    End If
                Next
            Else 'Segundo click o mas en el permiso ya obtenido previamente
                For j = 0 To 27
                    If TodosPermisos(Indexint).perms(j).allow Then
                        PermisListView.Items.Item(j).SubItems.Item(1).Text = Chr(254)
                        If TodosPermisos(Indexint).perms(j).fijoA Then
                            PermisListView.Items.Item(j).SubItems.Item(1).ForeColor = Color.DarkGray
                        Else
                            PermisListView.Items.Item(j).SubItems.Item(1).ForeColor = Color.Black
                        End If
                    Else
                        PermisListView.Items.Item(j).SubItems.Item(1).Text = Chr(168)
                        PermisListView.Items.Item(j).SubItems.Item(1).ForeColor = Color.Black
                    End If
                    If TodosPermisos(Indexint).perms(j).deny Then
                        PermisListView.Items.Item(j).SubItems.Item(2).Text = Chr(254)
                        If TodosPermisos(Indexint).perms(j).fijoD Then
                            PermisListView.Items.Item(j).SubItems.Item(2).ForeColor = Color.DarkGray
                        Else
                            PermisListView.Items.Item(j).SubItems.Item(2).ForeColor = Color.Black
                        End If
                    Else
                        PermisListView.Items.Item(j).SubItems.Item(2).Text = Chr(168)
                        PermisListView.Items.Item(j).SubItems.Item(2).ForeColor = Color.Black
                    End If
                Next
            End If
            If fallo Then TodosPermisos.RemoveAt(Indexint)
        Next
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub LocalPathRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LocalPathRadioButton.CheckedChanged
        ' CheckedChanged fires on both check and uncheck. The buttons are enabled either way, but
        ' the connect fields are cleared only when the local path is chosen.
        If Not primera Then
            If LocalPathRadioButton.Checked Then
                HlocPathTextBox.Enabled = True
                ' Choosing a local path clears and disables the connect-drive fields, so only one
                ' home folder kind stays active.
                Hlocpath = True
                HConnComboBox1.Text = ""
                HConnComboBox1.Enabled = False
                TextBox3.Enabled = False
                TextBox3.Text = ""
                HConnectPath = False
            End If
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
        End If
    End Sub

    Private Sub TextBox3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.TextChanged
        If Not primera Then
            HConnectPath = True
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
        End If
    End Sub

    Private Function AddressCheck(ByVal Address As String, ByVal tipo As String) As Boolean

        ' Check for incorrect starting or trailing chars, etc.
        If tipo = "local" Then
            ' The drive letter must be uppercase, followed by a colon and one or more segments
            ' that each start with a backslash. A segment may contain single spaces only between
            ' letters or digits. "C:\Users\Home Dir" matches, while "C:\", "c:\Users" and
            ' "C:\Users\" do not.
            Dim Expression As String = "^[A-Z]:(\\([A-Za-z0-9]|\ [A-Za-z0-9])+)+$"
            Dim Match As Match = Regex.Match(Address, Expression)
            If Match.Success Then
                Return True
            Else
                Return False
            End If
        Else
            ' Any tipo other than "local" uses this pattern. It requires two backslashes after the
            ' colon before the first segment, so "C:\\srv\share" matches and "C:\srv" does not.
            Dim Expression As String = "^[A-Z]:\\(\\([A-Za-z0-9]|\ [A-Za-z0-9])+)+$"
            Dim Match As Match = Regex.Match(Address, Expression)
            If Match.Success Then
                Return True
            Else
                Return False
            End If
        End If
    End Function

    Private Sub DescriptionTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DescriptionTextBox.TextChanged
        If Not primera Then
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
        End If
    End Sub

    Private Sub OfficeTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OfficeTextBox.TextChanged
        If Not primera Then
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
        End If
    End Sub

    Private Sub TelephoneTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TelephoneTextBox.KeyPress
        ' Only number characters and control keys such as Backspace get through. Every other key
        ' is swallowed before it reaches the text box.
        If Not Char.IsNumber(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    Private Sub TelephoneTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TelephoneTextBox.TextChanged
        If Not primera Then
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
        End If
    End Sub

    Private Sub WebTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles WebTextBox.TextChanged

        If Not primera Then
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
        End If

    End Sub

End Class
