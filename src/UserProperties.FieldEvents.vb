' Responds to edits on the user properties form. Many handlers mark the form as changed by
' enabling the Accept, Cancel and Apply buttons, but only while primera is False. Several also set
' a flag for the part that was touched: perfilpath, scriptpath, Hlocpath, HConnectPath,
' emaillistchange, groupslviewchanged or ExchOpGchange. Group edits go into GroupsListView, and
' removals are queued in removeGroups, which groupsToRemove marks as started; nothing here writes
' to the directory. In both emailListView and GroupsListView a MediumTurquoise fore colour marks
' the primary entry, and the remove handlers refuse to delete it.
Imports System.DirectoryServices.ActiveDirectory
Imports System.DirectoryServices
Imports System.Runtime.InteropServices
Imports System.Security.Principal
Imports System.Management
Imports System.Text.RegularExpressions
Imports System.Windows.Forms.Form
Imports System.Security.Permissions
Imports System.Security.AccessControl
Partial Public Class UserProperties
    Inherits System.Windows.Forms.Form

    Private Sub AliasTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AliasTextBox.TextChanged
        ' While primera is True, text changes leave the three buttons as they are, so setting a
        ' field from code in that state does not mark the form as changed.
        If primera = False Then
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
        End If
    End Sub

    Private Sub ALtaPX400CheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ALtaPX400CheckBox.CheckedChanged
        If primera = False Then
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
        End If
    End Sub

    Private Sub canonicoTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles canonicoTextBox.TextChanged
        If primera = False Then
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
        End If
    End Sub

    Private Sub EchPropertiesLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If primera = False Then
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
        End If
    End Sub

    Private Sub emailTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles emailTextBox.TextChanged
        If primera = False Then
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
        End If
    End Sub

    Private Sub FirstNameTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FirstNameTextBox.TextChanged
        If primera = False Then
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
            ' The full name is rebuilt only after a user edit. Writing FullNameTextBox.Text then
            ' raises FullNameTextBox_TextChanged, which enables the same buttons again under the
            ' same primera test.
            ActualizarFullNameTextBox()
        End If
    End Sub

    Private Sub LastNameTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LastNameTextBox.TextChanged
        If primera = False Then
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
            ActualizarFullNameTextBox()
        End If
    End Sub

    Private Sub FullNameTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FullNameTextBox.TextChanged
        If primera = False Then
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True

        End If
    End Sub
    ''' <summary>
    ''' Joins first and last name with one space, for example "Ana" and "Ruiz" give "Ana Ruiz". With
    ''' an empty last name the first name is used alone, so no trailing space is added. An empty
    ''' first name with "Ruiz" still gives " Ruiz" with a leading space.
    ''' </summary>
    Private Sub ActualizarFullNameTextBox()
        If LastNameTextBox.Text <> "" Then
            FullNameTextBox.Text = FirstNameTextBox.Text + " " + LastNameTextBox.Text
        Else
            FullNameTextBox.Text = FirstNameTextBox.Text
        End If
    End Sub

    Private Sub DisplayNameTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DisplayNameTextBox.TextChanged
        If primera = False Then
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
        End If
    End Sub

    Private Sub LogonNTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If primera = False Then

            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
        End If
    End Sub

    Private Sub OPrimarymailButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OPrimarymailButton.Click
        ' The flag is set before the selection is checked, so it turns True even when nothing is
        ' selected.
        emaillistchange = True
        If Not emailListView.SelectedItems.Count = 0 Then


            Dim currentli As String
            ' The turquoise colour is the only record of which address is primary;
            ' RemovemailButton_Click reads it to refuse deletion.
            emailListView.SelectedItems(0).ForeColor = Color.MediumTurquoise
            emailTextBox.Text = emailListView.SelectedItems(0).Text
            currentli = emailListView.SelectedItems(0).SubItems(0).Text

            ' Rows are compared by text rather than by reference. Every row whose text differs
            ' from the chosen one goes back to black, and a row with identical text would keep its
            ' colour.
            For i As Integer = 0 To emailListView.Items.Count - 1
                If emailListView.Items(i).SubItems(0).Text <> currentli Then
                    emailListView.Items(i).ForeColor = Color.Black
                End If
            Next
            If primera = False Then
                AcceptButton.Enabled = True
                CancelButton.Enabled = True
                ApplyButton.Enabled = True
            End If
        End If

    End Sub


    Private Sub AcExEofRadioButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AcExEofRadioButton.Click
        ' Click fires even when the button was already checked. The check keeps the date picker
        ' enabled only for the expiry-on-date choice.
        If AcExEofRadioButton.Checked = True Then
            ExDateTimePicker.Enabled = True
            If primera = False Then
                AcceptButton.Enabled = True
                CancelButton.Enabled = True
                ApplyButton.Enabled = True
            End If
        End If
    End Sub

    Private Sub DirpefilTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DirpefilTextBox.TextChanged
        If primera = False Then
            ' perfilpath records that the profile path field itself was edited, which is separate
            ' from the general enabling of the buttons.
            perfilpath = True
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
        End If
    End Sub

    Private Sub scriptdirTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles scriptdirTextBox.TextChanged
        If primera = False Then
            scriptpath = True
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
        End If
    End Sub

    Private Sub HlocPathTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HlocPathTextBox.TextChanged
        If primera = False Then
            Hlocpath = True
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
        End If
    End Sub

    Private Sub AddMemberOfButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddMemberOfButton.Click
        ' The change flag is set before the dialog opens, so it stays True even if the user picks
        ' nothing or the group is rejected below.
        groupslviewchanged = True
        ' The chosen group comes back in the shared Objeto after the modal dialog closes. This
        ' code reads nothing else from Añadir.
        Añadir.Solo("group")
        Añadir.ShowDialog()
        ' grupoNocontiene turns True when the group is found, either among the directory
        ' memberships not queued for removal or among rows already in the list.
        Dim grupoNocontiene As Boolean = False
        Dim currentgroups() As String

        ' Memberships are read fresh for Usuario, so the check covers groups the user is in on the
        ' directory, not only rows already shown.
        currentgroups = UserClass.GetUserGroups(Usuario)
        grupoNocontiene = False
        For i As Integer = 0 To currentgroups.Length - 1
            ' AndAlso short-circuits, so removeGroups is searched only after a removal has been
            ' queued. A group that is queued for removal does not count as a current membership
            ' and can be added back.
            If currentgroups(i) = Objeto AndAlso Not (groupsToRemove = True AndAlso Array.IndexOf(removeGroups, Objeto) >= 0) Then
                grupoNocontiene = True
            End If
        Next
        For i As Integer = 0 To GroupsListView.Items.Count - 1
            ' ListViewSubItem.ToString gives text of the form "ListViewSubItem: {Sales}". The
            ' braces make the test match the whole subitem text: "{Sales}" matches that row, while
            ' "{Sale}" does not.
            If GroupsListView.Items(i).SubItems(0).ToString.Contains("{" + Objeto + "}") Then
                grupoNocontiene = True
            End If

        Next

        ' Under VB string comparison, Objeto = "" is also True when Objeto is Nothing, so that
        ' case gets this message too.
        If Objeto = "" Then
            MsgBox("No se ha elegido ningún grupo a insertar")
        Else
            If grupoNocontiene = True Then
                MsgBox("El usuario ya pertenece a ese grupo")
            Else

                If Not Objeto Is Nothing Then
                    Dim groupcanonicalname As String
                    groupcanonicalname = GroupClass.GetGroupPropertyRefresh(Objeto, "canonicalName")

                    Dim subitemstring() As String
                    ' Two columns: the group value exactly as returned by the dialog, and its
                    ' canonicalName read from the directory.
                    ReDim subitemstring(1)
                    subitemstring(0) = Objeto
                    subitemstring(1) = groupcanonicalname

                    Dim item1 As New ListViewItem(subitemstring)

                    GroupsListView.Items.Add(item1)
                    If groupsToRemove = True Then
                        ' Re-adding a group that is queued for removal takes it out of
                        ' removeGroups, so the two changes cancel each other. FindAll drops every
                        ' copy, not only the first.
                        removeGroups = Array.FindAll(removeGroups, Function(g) g <> Objeto)
                    End If
                    If primera = False Then
                        AcceptButton.Enabled = True
                        CancelButton.Enabled = True
                        ApplyButton.Enabled = True
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub RemoveMemberOfButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveMemberOfButton.Click

        Dim removeitems As ListView.SelectedListViewItemCollection
        removeitems = GroupsListView.SelectedItems
        If removeitems.Count > 0 Then
            groupslviewchanged = True
            Dim j As Integer

            j = 0
            ' Sized for every selected row. Rows skipped below leave unused slots, which ReDim
            ' Preserve trims afterwards.
            Dim removerango(removeitems.Count - 1) As String
            For Each item As ListViewItem In removeitems
                ' Turquoise rows are primary groups. They are reported and kept, and j does not
                ' advance for them.
                If item.ForeColor = Color.MediumTurquoise Then
                    MsgBox("No se puede eliminar el grupo primario")
                Else
                    removerango(j) = item.SubItems(0).Text
                    j = j + 1
                    item.Remove()
                End If
            Next
            ' Trims to the j names actually collected. If 3 rows are selected and one is primary,
            ' j is 2 and the array keeps indices 0 and 1. If only the primary row is selected, j
            ' is 0, ReDim Preserve to -1 gives an empty array and nothing is queued.
            ReDim Preserve removerango(j - 1)
            If groupsToRemove = True Then
                ' Appends to the existing queue. With 1 name already queued and 2 new ones,
                ' removeGroups grows to 3 entries and the new names go to indices 1 and 2.
                j = removeGroups.Length
                ReDim Preserve removeGroups(j + removerango.Length - 1)
                For i As Integer = 0 To removerango.Length - 1
                    removeGroups(j) = removerango(i)
                    j = j + 1
                Next

            Else
                ' On the first removal the new array simply becomes the queue.
                removeGroups = removerango
            End If
            If primera = False Then
                AcceptButton.Enabled = True
                CancelButton.Enabled = True
                ApplyButton.Enabled = True
            End If
            ' groupsToRemove is set after the merge, so the first call always replaces
            ' removeGroups and later calls append to it.
            groupsToRemove = True
        Else
            MsgBox("No se ha seleccionado el grupo a eliminar")
        End If
    End Sub

    Private Sub EchEnableLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ExchOpGchange = True

        For Each item As ListViewItem In ExchFeaturesListView.SelectedItems
            ' The label texts, including their two leading spaces, must match the rows exactly or
            ' the special cases are skipped. The Up-To-Date row is enabled only while row 2
            ' already shows "Enabled"; otherwise the row and both labels stay as they are.
            If item.SubItems(0).Text = "  Up-To-Date Notifications" Then
                If ExchFeaturesListView.Items(2).SubItems(1).Text = "Enabled" Then
                    ExchDisableLabel.Enabled = True
                    EchEnableLabel.Enabled = False
                    item.SubItems(1).Text = "Enabled"
                End If
            Else

                ' Each enabled row swaps which label is usable, so with a multi-row selection the
                ' label state reflects the last row processed.
                ExchDisableLabel.Enabled = True
                EchEnableLabel.Enabled = False
                item.SubItems(1).Text = "Enabled"
            End If

        Next
        If primera = False Then
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
        End If
    End Sub

    Private Sub ExchDisableLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ExchOpGchange = True
        For Each item As ListViewItem In ExchFeaturesListView.SelectedItems

            ' Disabling User Initiated Synchronization also forces row 3 to "Disabled". Together
            ' with the rule in EchEnableLabel_Click, this keeps the dependent rows consistent.
            If item.SubItems(0).Text = "  User Initiated Synchronization" Then

                ExchFeaturesListView.Items(3).SubItems(1).Text = "Disabled"
                ExchDisableLabel.Enabled = False
                EchEnableLabel.Enabled = True
                item.SubItems(1).Text = "Disabled"
            Else
                ExchDisableLabel.Enabled = False
                EchEnableLabel.Enabled = True
                item.SubItems(1).Text = "Disabled"
            End If

        Next

        If primera = False Then
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
        End If


    End Sub

    Private Sub NewmailButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewmailButton.Click
        emaillistchange = True
        ' Nmail is cleared before the dialog so that a still-empty value after ShowDialog means no
        ' address was entered.
        Nmail = ""
        email.ShowDialog()
        If Nmail = "" Then
            MsgBox("No se ha escrito ninguna dirección de correo")
            Exit Sub
        Else
            ' Only addresses that pass MailClass.EmailAddressCheck reach the duplicate test.
            ' Others get the format message and the list is unchanged.
            If MailClass.EmailAddressCheck(Nmail) = True Then
                Dim adresses As Object()
                adresses = UserClass.GetUserPropertyObject(Usuario, "proxyAddresses")

                Dim noadd As Boolean
                noadd = False

                If emailListView.Items.Count > 0 Then

                    For i As Integer = 0 To emailListView.Items.Count - 1

                        If emailListView.Items(i).Text = Nmail Then
                            noadd = True

                        End If

                    Next
                End If
                If noadd = True Then
                    MsgBox("El email ya pertenece al usuario")
                    Exit Sub
                Else
                    Dim len As Integer

                    len = adresses.Length
                    Dim email As String
                    email = NType + ":" + Nmail
                    Dim subitemstring(1) As String
                    subitemstring(0) = NType + ":"
                    subitemstring(1) = Nmail
                    ' The new row holds only the address, not the NType prefix. It is added in the
                    ' default colour, so it is never primary until OPrimarymailButton_Click marks
                    ' it.
                    Dim item1 As New ListViewItem(subitemstring(1))
                    emailListView.Items.Add(item1)
                    emailListView.Refresh()
                    If primera = False Then
                        AcceptButton.Enabled = True
                        CancelButton.Enabled = True
                        ApplyButton.Enabled = True
                    End If
                End If

            Else
                MsgBox("El formato del mail no es el adecuado")
                Exit Sub
            End If
        End If
    End Sub

    Private Sub EditmailButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditmailButton.Click
        emaillistchange = True
        Nmail = ""
        email.ShowDialog()
        If Nmail = "" Then
            MsgBox("No se ha escrito ninguna dirección de correo")
            Exit Sub
        Else
            If MailClass.EmailAddressCheck(Nmail) = True Then

                Dim noadd As Boolean
                noadd = False

                If emailListView.Items.Count > 0 Then

                    For i As Integer = 0 To emailListView.Items.Count - 1

                        ' The rows checked include the one being edited, so re-entering its
                        ' current address is refused as a duplicate.
                        If emailListView.Items(i).Text = Nmail Then
                            noadd = True

                        End If

                    Next
                End If
                If noadd = True Then
                    MsgBox("El email ya pertenece al usuario")
                    Exit Sub
                Else

                    Dim editar As ListView.SelectedListViewItemCollection
                    editar = emailListView.SelectedItems
                    ' Only the first selected row is renamed. With no selection nothing changes,
                    ' yet the buttons below are still enabled.
                    If editar.Count > 0 Then editar(0).Text = Nmail

                    emailListView.Refresh()

                    If primera = False Then
                        AcceptButton.Enabled = True
                        CancelButton.Enabled = True
                        ApplyButton.Enabled = True
                    End If


                End If

            Else
                MsgBox("El formato del mail no es el adecuado")
                Exit Sub
            End If
        End If

    End Sub

    Private Sub RemovemailButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemovemailButton.Click
        Dim removeitems As ListView.SelectedListViewItemCollection

        removeitems = emailListView.SelectedItems
        If removeitems.Count > 0 Then
            emaillistchange = True
            For Each item As ListViewItem In removeitems
                ' Turquoise marks the primary address, which is kept and reported. The other
                ' selected rows are removed.
                If item.ForeColor = Color.MediumTurquoise Then
                    MsgBox("No se puede eliminar la dirección de correo primaria")
                Else
                    item.Remove()
                End If
            Next
            If primera = False Then
                AcceptButton.Enabled = True
                CancelButton.Enabled = True
                ApplyButton.Enabled = True
            End If
        Else
            MsgBox("No se ha seleccionado ningún email para su eliminación")
        End If
    End Sub

    Private Sub HConnComboBox1_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HConnComboBox1.SelectedValueChanged
        If primera = False Then
            HConnectPath = True
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True


        End If
    End Sub

    Private Sub HConnectRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HConnectRadioButton.CheckedChanged
        If primera = False Then
            ' Choosing the connect option turns on the drive and path controls and clears and
            ' disables the local path. Clearing HlocPathTextBox raises
            ' HlocPathTextBox_TextChanged, which sets Hlocpath to True whenever the text really
            ' changed, even though it was set to False just before.
            If HConnectRadioButton.Checked = True Then
                HConnectPath = True
                HConnComboBox1.Enabled = True
                TextBox3.Enabled = True
                Hlocpath = False
                HlocPathTextBox.Text = ""
                HlocPathTextBox.Enabled = False
            End If
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
        End If
    End Sub

    Private Sub LogonDomainTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LogonDomainTextBox.TextChanged
        If primera = False Then
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
        End If
    End Sub

    Private Sub LogonDomTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If primera = False Then
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
        End If
    End Sub

    Private Sub LogonNameTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LogonNameTextBox.TextChanged
        If primera = False Then
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
        End If
    End Sub


    ''' <summary>
    ''' This fires when the radio button is enabled or disabled, not when it is checked.
    ''' </summary>
    Private Sub AcExEofRadioButton_EnabledChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AcExEofRadioButton.EnabledChanged
        If primera = False Then

            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
        End If
    End Sub

    Private Sub AcExNeverRadioButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AcExNeverRadioButton.Click
        If AcExNeverRadioButton.Checked = True Then
            ' Choosing never-expires disables and blanks the date picker, the reverse of
            ' AcExEofRadioButton_Click.
            ExDateTimePicker.Enabled = False
            ExDateTimePicker.Text = ""
            If primera = False Then

                AcceptButton.Enabled = True
                CancelButton.Enabled = True
                ApplyButton.Enabled = True
            End If
        End If
    End Sub

    Private Sub AcExNeverRadioButton_EnabledChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AcExNeverRadioButton.EnabledChanged
        If primera = False Then

            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
        End If
    End Sub

    Private Sub OptionsCheckedListBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptionsCheckedListBox.SelectedIndexChanged
        If primera = False Then
            Dim msg As String
            Dim msg1 As String
            Dim msg2 As String
            Dim msg3 As String
            ' The rules are keyed on the index of the item just selected. Selecting item 0 while
            ' item 2 is checked unchecks item 0. Otherwise, if item 1 is checked, item 1 is
            ' unchecked instead, so at most one item changes per selection.
            If OptionsCheckedListBox.SelectedIndex = 0 Then
                If OptionsCheckedListBox.GetItemChecked(2) = True Then

                    msg = ("Has establecido que el password nunca expira." & vbCrLf & "El usuario no deberá cambiar el password al acceder la siguiente vez.")
                    MsgBox(msg, , "Directorio Activo")
                    OptionsCheckedListBox.SetItemChecked(0, False)
                ElseIf OptionsCheckedListBox.GetItemChecked(1) = True Then
                    msg1 = "Si el usuario tiene que cambiar el password en el siguiente acceso, no puede establecer que ese mismo usuario no pueda cambiar el password."
                    MsgBox(msg1, , "Directorio Activo")
                    OptionsCheckedListBox.SetItemChecked(1, False)
                End If
            End If
            If OptionsCheckedListBox.SelectedIndex = 1 Then
                ' Selecting item 1 while item 0 is checked unchecks item 1, so item 0 wins.
                If OptionsCheckedListBox.GetItemChecked(0) = True Then

                    msg2 = "Si el usuario tiene que cambiar el password en el siguiente acceso, no puede establecer que ese mismo usuario no pueda cambiar el password."
                    MsgBox(msg2, , "Directorio Activo")
                    OptionsCheckedListBox.SetItemChecked(1, False)

                End If

            End If
            If OptionsCheckedListBox.SelectedIndex = 2 Then
                ' Selecting item 2 while item 0 is checked unchecks item 0. For example, with
                ' items 0 and 2 checked, selecting item 2 leaves only item 2 checked.
                If OptionsCheckedListBox.GetItemChecked(0) = True Then
                    msg3 = ("Si se establece que la contraseña del usuario no expira nunca." & vbCrLf & "El usuario no podrá cambiar el password en el siguiente acceso.")
                    MsgBox(msg3, , "Directorio Activo")
                    OptionsCheckedListBox.SetItemChecked(0, False)
                End If

            End If
            ' The buttons are enabled on any selection change, even when no rule applied and
            ' nothing was unchecked.
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
        End If
    End Sub


    Private Sub DeliveryRestrictionsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeliveryRestrictionsButton.Click
        ' The wait cursor covers the loading of Usuario into the dialog and stays on while the
        ' modal dialog is open, until ShowDialog returns.
        Me.Cursor = Cursors.WaitCursor
        RestriccionesEnvio.LoadUser(Usuario)
        RestriccionesEnvio.ShowDialog()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub DeliveryOptionsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeliveryOptionsButton.Click
        Me.Cursor = Cursors.WaitCursor
        OpcionesEnvio.LoadUser(Usuario)
        OpcionesEnvio.ShowDialog()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub StorageLimitsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StorageLimitsButton.Click
        Me.Cursor = Cursors.WaitCursor
        LimitesAlmacenamiento.LoadUser(Usuario)
        LimitesAlmacenamiento.ShowDialog()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub MailboxRightsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MailboxRightsButton.Click
        Me.Cursor = Cursors.WaitCursor
        PermisosBuzon.LoadUser(Usuario)
        ' Show is modeless, so the cursor returns to default straight away, and this form stays
        ' usable while the rights window is open.
        PermisosBuzon.Show()
        Me.Cursor = Cursors.Default
    End Sub

End Class
