''' <summary>
''' Dialog for one mailbox owner's delivery restrictions: the largest message the user may send
''' and receive, whether mail is taken only from authenticated senders, and whom mail is accepted
''' from (everyone, only the listed senders in authOrig, or everyone but those in unauthOrig).
''' Accept writes only what differs from what LoadUser read, and logs it.
''' </summary>
Public Class RestriccionesEnvio

    ''' <summary>
    ''' Usuario is the owner's logon name; NuevoUsu is the last sender handed back by UsuarioA.
    ''' </summary>
    Dim Usuario, NuevoUsu As String
    ''' <summary>
    ''' What LoadUser read: sizes in KB (-1 for the default), the authenticated-only flag, the
    ''' listed senders' logon names and which list they came from (0 none, 1 authOrig, 2 unauthOrig).
    ''' </summary>
    Dim EnvioCargado, RecepcionCargado, ModoCargado As Integer
    Dim AutenticadoCargado As Boolean
    Dim Cargados As New List(Of String)

    ''' <summary>
    ''' The default instance is reused, so every call starts again from the directory.
    ''' </summary>
    Friend Sub LoadUser(ByVal User As String)
        Usuario = User
        NuevoUsu = ""
        EnvioCargado = -1
        RecepcionCargado = -1
        AutenticadoCargado = False
        ModoCargado = 0
        Cargados = New List(Of String)
        AcceptButton.Enabled = True
        Try
            EnvioCargado = UserClass.GetUserPropertyInteger(Usuario, "submissionContLength")
            RecepcionCargado = UserClass.GetUserPropertyInteger(Usuario, "delivContLength")
            AutenticadoCargado = UserClass.GetUserPropertyBool(Usuario, "msExchRequireAuthToSendTo")
            ' As in the group dialog, authOrig is looked at first.
            Cargados = Emisores("authOrig")
            ModoCargado = 1
            If Cargados.Count = 0 Then
                Cargados = Emisores("unauthOrig")
                ModoCargado = 2
            End If
            If Cargados.Count = 0 Then ModoCargado = 0
        Catch ex As Exception
            MsgBox("Error al obtener las restricciones de envío del usuario " & ex.Message)
            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", "Error al obtener las restricciones de envío del usuario " & Usuario & " " & ex.Message, False, MessageBoxIcon.Information)
            ' Nothing is written from a partial read.
            AcceptButton.Enabled = False
        End Try
        ' No stored limit (or 0) is the default limit.
        If EnvioCargado <= 0 Then EnvioCargado = -1
        If RecepcionCargado <= 0 Then RecepcionCargado = -1
        SendDefaultRadioButton.Checked = (EnvioCargado = -1)
        SendKBRadioButton.Checked = (EnvioCargado <> -1)
        SendKBTextBox.Text = If(EnvioCargado = -1, "", EnvioCargado.ToString)
        ReceiveDefaultRadioButton.Checked = (RecepcionCargado = -1)
        ReceiveKBRadioButton.Checked = (RecepcionCargado <> -1)
        ReceiveKBTextBox.Text = If(RecepcionCargado = -1, "", RecepcionCargado.ToString)
        AuthOnlyCheckBox.Checked = AutenticadoCargado
        UsersListView.Items.Clear()
        For Each Nombre As String In Cargados
            UsersListView.Items.Add(Nombre)
        Next
        FromEveryoneRadioButton.Checked = (ModoCargado = 0)
        OnlyFromRadioButton.Checked = (ModoCargado = 1)
        ExceptFromRadioButton.Checked = (ModoCargado = 2)
        ' A radio button already in the state read raises no event, so the boxes are set here.
        KBRadioButton_CheckedChanged(Nothing, Nothing)
        ModoRadioButton_CheckedChanged(Nothing, Nothing)
        Me.Text = "Restricciones de envío - " & Usuario
    End Sub

    ''' <summary>
    ''' UsuarioA hands back the sender picked after Add.
    ''' </summary>
    Friend Sub LoadU(ByVal User As String)
        NuevoUsu = User
    End Sub

    ''' <summary>
    ''' Logon names of the senders stored in authOrig or unauthOrig (one value comes back as a
    ''' String, several as an Object array). DNs that no longer resolve are left out.
    ''' </summary>
    Private Function Emisores(ByVal Atributo As String) As List(Of String)
        Dim Nombres As New List(Of String)
        Dim Valor As Object = UserClass.GetUserPropertyObject(Usuario, Atributo)
        If TypeOf Valor Is String Then Valor = New Object() {Valor}
        If TypeOf Valor Is Object() Then
            For Each DN As Object In Valor
                Dim Nombre As String = GenericClass.GetlogonN(DN.ToString)
                If Nombre <> "" And Nombre <> "No hay Datos" Then Nombres.Add(Nombre)
            Next
        End If
        Return Nombres
    End Function

    Private Function EstaEnLista(ByVal Nombre As String) As Boolean
        For Each Item As ListViewItem In UsersListView.Items
            If String.Compare(Item.Text, Nombre, True) = 0 Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' The size to write: -1 for the default, the KB typed otherwise, 0 when that is not a number.
    ''' </summary>
    Private Function Tamano(ByVal Maximo As RadioButton, ByVal Caja As TextBox) As Integer
        Dim Valor As Integer
        If Not Maximo.Checked Then Return -1
        If Integer.TryParse(Caja.Text, Valor) AndAlso Valor > 0 Then Return Valor
        Return 0
    End Function

    Private Sub KBRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SendKBRadioButton.CheckedChanged, ReceiveKBRadioButton.CheckedChanged
        SendKBTextBox.Enabled = SendKBRadioButton.Checked
        ReceiveKBTextBox.Enabled = ReceiveKBRadioButton.Checked
    End Sub

    Private Sub KBTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SendKBTextBox.KeyPress, ReceiveKBTextBox.KeyPress
        If Char.IsNumber(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' The list only counts when mail is restricted to or from its senders.
    ''' </summary>
    Private Sub ModoRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FromEveryoneRadioButton.CheckedChanged, OnlyFromRadioButton.CheckedChanged, ExceptFromRadioButton.CheckedChanged
        UsersListView.Enabled = Not FromEveryoneRadioButton.Checked
        AddButton.Enabled = Not FromEveryoneRadioButton.Checked
        RemoveButton.Enabled = UsersListView.Enabled And UsersListView.SelectedItems.Count <> 0
    End Sub

    Private Sub UsersListView_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles UsersListView.SelectedIndexChanged
        RemoveButton.Enabled = UsersListView.SelectedItems.Count <> 0
    End Sub

    Private Sub AddButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddButton.Click
        NuevoUsu = ""
        UsuarioA.ShowDialog()
        If NuevoUsu = "" Then
            MsgBox("No se ha elegido ningún usuario")
        ElseIf EstaEnLista(NuevoUsu) Then
            MsgBox("Ese usuario ya pertenece a la lista")
        Else
            UsersListView.Items.Add(NuevoUsu)
        End If
    End Sub

    Private Sub RemoveButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveButton.Click
        If UsersListView.SelectedItems.Count = 0 Then
            MsgBox("selecciona algún usuario")
        Else
            For Each Item As ListViewItem In UsersListView.SelectedItems.Cast(Of ListViewItem).ToList()
                Item.Remove()
            Next
        End If
    End Sub

    Private Sub AcceptButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AcceptButton.Click
        Dim Envio As Integer = Tamano(SendKBRadioButton, SendKBTextBox)
        Dim Recepcion As Integer = Tamano(ReceiveKBRadioButton, ReceiveKBTextBox)
        ' A missing size keeps the dialog open before anything is written.
        If Envio = 0 Or Recepcion = 0 Then
            MsgBox("Falta el tamaño máximo en KB de los mensajes")
            Exit Sub
        End If
        Dim Modo As Integer = If(OnlyFromRadioButton.Checked, 1, If(ExceptFromRadioButton.Checked, 2, 0))
        Dim Datos As String = "-------Restricciones de Envio-------" & vbCrLf & "Dentro de Propiedades Usuario" & vbCrLf & "Usuario:" & Usuario
        Dim Inicio As Integer = Datos.Length
        Me.Cursor = Cursors.WaitCursor
        Try
            If Envio <> EnvioCargado Then
                Datos &= vbCrLf & If(Envio = -1, "Tamaño de los mensajes de salida por defecto", "Tamaño máximo de los mensajes de salida: " & Envio & " KB")
                MailClass.SetSendingMessageSize(Usuario, Envio)
            End If
            If Recepcion <> RecepcionCargado Then
                Datos &= vbCrLf & If(Recepcion = -1, "Tamaño de los mensajes de entrada por defecto", "Tamaño máximo de los mensajes de entrada: " & Recepcion & " KB")
                MailClass.SetReceptionMessageSize(Usuario, Recepcion)
            End If
            If AuthOnlyCheckBox.Checked <> AutenticadoCargado Then
                Datos &= vbCrLf & "Recibir mensajes solo de usuarios autenticados: " & If(AuthOnlyCheckBox.Checked, "Sí", "No")
                MailClass.SetMailRequireAuthToSendTo(Usuario, AuthOnlyCheckBox.Checked)
            End If
            ' Going from one list to the other swaps them, so the senders kept need no rewrite.
            Dim ModoGuardado As Integer = ModoCargado
            If Modo <> 0 And ModoCargado <> 0 And Modo <> ModoCargado Then
                Datos &= vbCrLf & "Intercambiar la lista de emisores permitidos y la de no permitidos"
                MailClass.ChangeOrigAuth(Usuario)
                ModoGuardado = Modo
            End If
            For Each Nombre As String In Cargados
                If Modo = 0 OrElse Not EstaEnLista(Nombre) Then
                    If ModoGuardado = 1 Then
                        Datos &= vbCrLf & "Quitar de los emisores permitidos: " & Nombre
                        MailClass.RemoveOrigAuth(Usuario, Nombre)
                    Else
                        ' RemoveOrigUnauth matches the DN itself, not the logon name.
                        Datos &= vbCrLf & "Quitar de los emisores no permitidos: " & Nombre
                        MailClass.RemoveOrigUnauth(Usuario, UserClass.GetUserDN(Nombre))
                    End If
                End If
            Next
            For Each Item As ListViewItem In UsersListView.Items
                If Modo = 1 AndAlso Not MailClass.IsInOrigAuth(Usuario, Item.Text) Then
                    Datos &= vbCrLf & "Aceptar mensajes solo de: " & Item.Text
                    MailClass.AddOrigAuth(Usuario, Item.Text)
                ElseIf Modo = 2 AndAlso Not MailClass.IsInOrigUnauth(Usuario, Item.Text) Then
                    Datos &= vbCrLf & "No aceptar mensajes de: " & Item.Text
                    MailClass.AddOrigUnauth(Usuario, Item.Text)
                End If
            Next
        Catch ex As Exception
            MsgBox("Error al modificar las restricciones de envío del usuario " & ex.Message)
            Datos &= vbCrLf & "Error: al modificar las restricciones de envío del usuario " & ex.Message
        End Try
        Me.Cursor = Cursors.Default
        If Datos.Length > Inicio Then
            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", Datos, False, MessageBoxIcon.Information)
        End If
        Me.Close()
    End Sub

    ''' <summary>
    ''' Closes without writing; nothing reaches the directory before Accept.
    ''' </summary>
    Private Sub cancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cancelButton.Click
        Me.Close()
    End Sub
End Class
