''' <summary>
''' Picker of a user or group of the directory, opened with ShowDialog on the default instance.
''' The chosen sAMAccountName ("" when nothing is chosen) is left in logU and handed, on closing,
''' to the window that opened the picker through that window's own setter.
''' </summary>
Public Class Añadir
    Public logU As String = ""
    ''' <summary>
    ''' Kind of object offered, set by Solo before each opening: "user", "group", "usergroup",
    ''' "userExch" or "userGroupExch". Empty offers users and groups. It is cleared on every close,
    ''' because the default instance keeps its fields between openings.
    ''' </summary>
    Private tipo As String = ""
    ''' <summary>
    ''' Set by Padre ("Pgrupo": a group's properties window) and cleared on every close.
    ''' </summary>
    Private padreForm As String = ""
    Private llamador As Form

    Friend Sub Solo(ByVal kind As String)
        tipo = kind
    End Sub

    Friend Sub Padre(ByVal p As String)
        padreForm = p
    End Sub

    ''' <summary>
    ''' Setter of a calling window that takes the pick, or Nothing for any other window.
    ''' </summary>
    Private Function Setter(ByVal f As Form) As Action(Of String)
        If TypeOf f Is UserProperties Then Return AddressOf CType(f, UserProperties).LoadObject
        If TypeOf f Is PropiedadesGrupo Then Return AddressOf CType(f, PropiedadesGrupo).LoadObject
        If TypeOf f Is PropiedadesEquipo Then Return AddressOf CType(f, PropiedadesEquipo).loadObject
        If TypeOf f Is NuevoEquipo Then Return AddressOf CType(f, NuevoEquipo).loadObjectAdmin
        If TypeOf f Is NUsuario Then Return AddressOf CType(f, NUsuario).loadObjectAdmin
        If TypeOf f Is OpcionesEnvio Then Return AddressOf CType(f, OpcionesEnvio).LoadU
        If TypeOf f Is PermisosBuzon Then Return AddressOf CType(f, PermisosBuzon).LoadObjeto
        If TypeOf f Is SeguridadCarpeta Then Return AddressOf CType(f, SeguridadCarpeta).LoadObjeto
        ' Pruebas opens Mover right after the picker, to move the object picked here.
        If TypeOf f Is Pruebas Then Return AddressOf Mover.LoadObject
        Return Nothing
    End Function

    Private Sub Añadir_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        logU = ""
        ' The caller is the owner of the dialog or, with ShowDialog(), the window still active
        ' while the picker loads.
        llamador = Me.Owner
        If llamador Is Nothing Then llamador = Form.ActiveForm
        If llamador Is Nothing OrElse Setter(llamador) Is Nothing Then
            ' No active window (no window manager): the last visible window opened that takes a pick.
            llamador = Nothing
            For Each f As Form In Application.OpenForms
                If f IsNot Me AndAlso f.Visible AndAlso Setter(f) IsNot Nothing AndAlso
                        (padreForm <> "Pgrupo" OrElse TypeOf f Is PropiedadesGrupo) Then
                    llamador = f
                End If
            Next
        End If
        Select Case tipo
            Case "user"
                Me.Text = "Seleccionar usuario"
            Case "group"
                Me.Text = "Seleccionar grupo"
            Case "userExch"
                Me.Text = "Seleccionar usuario con buzón"
            Case "userGroupExch"
                Me.Text = "Seleccionar usuario o grupo con correo"
            Case Else
                Me.Text = "Seleccionar usuario o grupo"
        End Select
        SearchTextBox.Text = ""
        ObjectsListView.Items.Clear()
    End Sub

    ''' <summary>
    ''' Lists the users and/or groups whose sAMAccountName, cn or displayName starts with the text.
    ''' The Exch kinds keep only users with a mailbox (homeMDB) and mail-enabled groups
    ''' (legacyExchangeDN), the tests the properties windows make.
    ''' </summary>
    Private Sub Buscar()
        Dim conBuzon As Boolean = tipo.EndsWith("Exch")
        Me.Cursor = Cursors.WaitCursor
        ObjectsListView.Items.Clear()
        Try
            If tipo <> "group" Then
                For Each nombre As String In GenericClass.HavePart(SearchTextBox.Text, "user")
                    ' Computer accounts are users to the directory too; their names end in "$".
                    If Not nombre.EndsWith("$") AndAlso
                            (Not conBuzon OrElse UserClass.GetUserProperty(nombre, "homeMDB") <> "") Then
                        ObjectsListView.Items.Add(New ListViewItem(New String() {nombre, "Usuario"}))
                    End If
                Next
            End If
            If tipo <> "user" AndAlso tipo <> "userExch" Then
                For Each nombre As String In GenericClass.HavePart(SearchTextBox.Text, "group")
                    If Not conBuzon OrElse groupClass.GetGroupProperty(nombre, "legacyExchangeDN") <> "" Then
                        ObjectsListView.Items.Add(New ListViewItem(New String() {nombre, "Grupo"}))
                    End If
                Next
            End If
        Catch ex As Exception
            MsgBox("Error al buscar en el directorio activo " & ex.Message)
        End Try
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        Buscar()
    End Sub

    Private Sub SearchTextBox_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles SearchTextBox.KeyDown
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            Buscar()
        End If
    End Sub

    Private Sub AcceptButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AcceptButton.Click, ObjectsListView.DoubleClick
        If ObjectsListView.SelectedItems.Count = 0 Then
            MsgBox("No se ha seleccionado ningún objeto de la lista")
        Else
            logU = ObjectsListView.SelectedItems(0).Text
            Me.Close()
        End If
    End Sub

    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        logU = ""
        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs however the picker is closed, before ShowDialog returns to the caller.
    ''' </summary>
    Private Sub Añadir_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        If llamador IsNot Nothing Then
            Setter(llamador)(logU)
        End If
        tipo = ""
        padreForm = ""
        llamador = Nothing
    End Sub
End Class
