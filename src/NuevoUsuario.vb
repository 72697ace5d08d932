''' <summary>
''' Guides an operator through a four-page wizard that creates a directory user account in the
''' container named by DN_OU, optionally enables mail for it, and applies password and account
''' flags. Only one of NamePanel, PasswordPanel, MailPanel and ResumePanel is meant to be visible
''' and docked to fill at a time. Both button handlers decide what to do by testing which panel is
''' visible, so that visibility is the wizard's state. The mail page appears only when
''' GenericClass.CargarServidoresExch returns at least one server. The last click runs CrearUsuario,
''' which creates the account, applies each chosen setting through UserClass and MailClass, records
''' every step in a log text, and uses HayError to tell NextButton_Click whether to keep the form
''' open.
''' </summary>
Public Class NuevoUsuario
    ''' <summary>
    ''' Container where the account is created. The caller sets it before the form loads, because
    ''' LoadNuevoUsuario copies it into OULabel once and CrearUsuario passes it to CreateAdAccount2.
    ''' </summary>
    Public Property DN_OU As String
    ''' <summary>
    ''' Filled when a store is picked in MailboxStoreComboBox. CrearUsuario writes it into the log
    ''' text and the HomeMDB entry, and CrearBuzon passes it to MailClass.CreateMailbox.
    ''' </summary>
    Public Property MailBoxStore As String
    ''' <summary>
    ''' Set by any inner handler in CrearUsuario when a step fails. NextButton_Click reads it after
    ''' a True result and keeps the form open instead of closing it. CrearUsuario resets it at the
    ''' start of each run, so one failed attempt does not affect the next.
    ''' </summary>
    Dim HayError As Boolean = False

    ''' <summary>
    ''' Notifies Arbol on every close, whether it comes from Cancel, from a successful creation or
    ''' from the window's close box.
    ''' </summary>
    Private Sub NuevoUsuario_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Arbol.PropertiesClosed()
    End Sub

    Private Sub LoadNuevoUsuario(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Starts on the name page with both buttons disabled. NextButton is enabled later only by
        ' ComprobarHabilitarBotonSiguiente, once a full name and a logon name are both typed.
        NextButton.Text = "Siguiente>"
        NamePanel.Visible = True
        NamePanel.Dock = DockStyle.Fill
        PasswordPanel.Visible = False
        MailPanel.Visible = False
        ResumePanel.Visible = False
        NextButton.Enabled = False
        BackButton.Enabled = False
        OULabel.Text = DN_OU
    End Sub

    Private Sub NextButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NextButton.Click
        ' Each branch handles the page now shown. The branch that hides a page also shows the next
        ' one, and ElseIf stops the same click from being handled again by the newly shown page.
        If NamePanel.Visible = True Then
            Dim UserName As String = LogonNameTextBox.Text
            ' The directory is queried before the format is checked, so a duplicate name is
            ' reported even when it would also fail the format test.
            If UserClass.UserExists(UserName) Then
                MsgBox("El nombre de usuario ya existe en el dominio." & vbCrLf & "Elija otro e intentelo de nuevo.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Nuevo usuario")
            Else
                ' Both the logon name and the full name must pass checkRejexUName. Either one
                ' failing shows the same format message and leaves the name page in place.
                If checkRejexUName(UserName) Then
                    If Not checkRejexUName(FullNameTextBox.Text) Then
                        MsgBox("El formato de los nombres no es el adecuado, no se puede añadir \/[]:;|=,+*?<>@ o """)
                    Else
                        NamePanel.Dock = DockStyle.None
                        PasswordPanel.Dock = DockStyle.Fill
                        PasswordPanel.Visible = True
                        NamePanel.Visible = False
                        ' Back becomes usable only once the wizard has left the first page.
                        BackButton.Enabled = True
                    End If
                Else
                    MsgBox("El formato de los nombres no es el adecuado, no se puede añadir \/[]:;|=,+*?<>@ o """)
                End If
            End If
        ElseIf PasswordPanel.Visible = True Then
            If ComprobarPasswords() Then
                Dim ListaServidoresExch As List(Of String)
                ' The server list decides whether the mail page is shown. BackButton_Click runs
                ' the same query again to retrace the choice on the way back.
                ListaServidoresExch = GenericClass.CargarServidoresExch
                If ListaServidoresExch.Count = 0 Then
                    ' With no servers, the mail page is skipped and the summary follows the
                    ' password page directly.
                    ResumePanel.Dock = DockStyle.Fill
                    PasswordPanel.Dock = DockStyle.None
                    ResumePanel.Visible = True
                    PasswordPanel.Visible = False
                    ' The label change marks that the next click creates the account instead of
                    ' moving to another page.
                    NextButton.Text = "Finalizar"
                Else
                    MailPanel.Dock = DockStyle.Fill
                    PasswordPanel.Dock = DockStyle.None
                    MailPanel.Visible = True
                    PasswordPanel.Visible = False
                End If
            Else
                Dim strMsg As String = "Las contraseñas no coinciden o no tienen nigún valor asignado."
                MsgBox(strMsg, MsgBoxStyle.OkOnly, "Active Directory")
                ' Both boxes are cleared after a mismatch or empty input, so the operator retypes
                ' both values.
                PasswordTextBox.Text = ""
                ConfirmPasswordTextBox.Text = ""
            End If

        ElseIf MailPanel.Visible = True Then
            ' ComprobarPanelCorreo shows its own message when a field is missing, so this branch
            ' simply stays on the mail page when it returns False.
            If ComprobarPanelCorreo() Then
                ResumePanel.Dock = DockStyle.Fill
                MailPanel.Dock = DockStyle.None
                ResumePanel.Visible = True
                MailPanel.Visible = False
                NextButton.Text = "Finalizar"
            End If
        ElseIf ResumePanel.Visible = True Then
            ' Creation can involve several directory calls, so the wait cursor is shown until
            ' CrearUsuario returns.
            Me.Cursor = Cursors.WaitCursor
            ' A False result resets the wizard to the name page with Back disabled, as on first
            ' load. A True result closes the form only when no inner step set HayError; otherwise
            ' the form stays open so the error can be read and the attempt retried.
            If Not CrearUsuario() Then
                Me.Cursor = Cursors.Default
                NextButton.Text = "Siguiente>"
                NamePanel.Dock = DockStyle.Fill
                PasswordPanel.Dock = DockStyle.None
                ResumePanel.Dock = DockStyle.None
                PasswordPanel.Visible = False
                ResumePanel.Visible = False
                NamePanel.Visible = True
                BackButton.Enabled = False
            Else
                Me.Cursor = Cursors.Default
                If Not HayError Then
                    Me.Close()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirrors NextButton_Click one page backwards, again choosing the branch by which panel is
    ''' visible.
    ''' </summary>
    Private Sub BackButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BackButton.Click
        If PasswordPanel.Visible = True Then
            PasswordPanel.Dock = DockStyle.None
            NamePanel.Dock = DockStyle.Fill
            PasswordPanel.Visible = False
            NamePanel.Visible = True
            ' The name page has nothing before it, so Back is disabled again there.
            BackButton.Enabled = False
        ElseIf MailPanel.Visible = True Then
            PasswordPanel.Dock = DockStyle.Fill
            MailPanel.Dock = DockStyle.None
            PasswordPanel.Visible = True
            MailPanel.Visible = False
        ElseIf ResumePanel.Visible = True Then
            ' Restores the label that was replaced by Finalizar on entering the summary.
            NextButton.Text = "Siguiente >"
            ResumePanel.Dock = DockStyle.None
            ResumePanel.Visible = False
            ' Runs the same server query as the forward step from the password page. Back
            ' therefore returns to the mail page only when that page could have been shown,
            ' provided the server list has not changed since.
            If GenericClass.CargarServidoresExch.Count = 0 Then
                PasswordPanel.Dock = DockStyle.Fill
                PasswordPanel.Visible = True
            Else
                MailPanel.Dock = DockStyle.Fill
                MailPanel.Visible = True
            End If
        End If
    End Sub

    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Returns True only when both boxes hold the same text and that text is not empty. For
    ''' example, "abc" and "abc" give True, "abc" and "abd" give False, and two empty boxes give
    ''' False.
    ''' </summary>
    Private Function ComprobarPasswords() As Boolean
        If PasswordTextBox.Text = ConfirmPasswordTextBox.Text Then
            If PasswordTextBox.Text <> "" Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    Private Sub PassChangeCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PassChangeCheckBox.CheckedChanged
        ' The three checkbox handlers keep conflicting flags from being set together. Against
        ' never-expires, the must-change box just ticked is undone. Against cannot-change, it is
        ' the cannot-change box that gets cleared, so must-change wins that pair.
        If PassChangeCheckBox.Checked = True And NeverExpiresPassCheckBox.Checked = True Then
            Dim strMsg As String = "Has establecido que el password nunca expira." & vbCrLf & "El usuario no deberá cambiar el password al acceder la siguiente vez."
            MsgBox(strMsg, MsgBoxStyle.OkOnly, "Directorio Activo")
            ' Unchecking raises this handler again, but with Checked False neither condition
            ' holds, so the handler does not loop.
            PassChangeCheckBox.Checked = False
        ElseIf PassChangeCheckBox.Checked = True And CannotPassCheckBox.Checked = True Then
            Dim strMsg As String = "Si el usuario tiene que cambiar el password en el siguiente acceso, no puede establecer que ese mismo usuario no pueda cambiar el password."
            MsgBox(strMsg, MsgBoxStyle.OkOnly, "Directorio Activo")
            CannotPassCheckBox.Checked = False
        End If
    End Sub

    Private Sub CannotChangePassCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CannotPassCheckBox.CheckedChanged
        ' Clears the box just ticked. Together with the handler above, must-change wins over
        ' cannot-change whichever of the two is ticked first.
        If PassChangeCheckBox.Checked = True And CannotPassCheckBox.Checked = True Then
            Dim strMsg As String = "Si el usuario tiene que cambiar el password en el siguiente acceso, no puede establecer que ese mismo usuario no pueda cambiar el password."
            MsgBox(strMsg, MsgBoxStyle.OkOnly, "Directorio Activo")
            CannotPassCheckBox.Checked = False
        End If
    End Sub


    Private Sub PassNeverExpiresCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NeverExpiresPassCheckBox.CheckedChanged
        If PassChangeCheckBox.Checked = True And NeverExpiresPassCheckBox.Checked = True Then
            Dim strMsg As String = "Si se establece que la contraseña del usuario no expira nunca." & vbCrLf & "El usuario no podrá cambiar el password en el siguiente acceso."
            MsgBox(strMsg, MsgBoxStyle.OkOnly, "Directorio Activo")
            ' Clears must-change. With the first handler doing the same, never-expires wins over
            ' must-change whichever of the two is ticked first.
            PassChangeCheckBox.Checked = False
        End If
    End Sub

    Private Sub FirstNameTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FirstNameTextBox.TextChanged
        ' Any edit to the first name rebuilds the full name, overwriting anything typed there by
        ' hand.
        ActualizarFullNameTextBox()
    End Sub

    Private Sub LastNameTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LastNameTextBox.TextChanged
        ActualizarFullNameTextBox()
    End Sub

    ''' <summary>
    ''' Rebuilds the full name from its parts. First "Ana" and last "Ruiz" give "Ana Ruiz". An empty
    ''' first name gives "Ruiz" with no leading space, and an empty last name gives "Ana " with a
    ''' trailing space. Setting the text raises FullNameTextBox_TextChanged, which re-evaluates
    ''' NextButton.
    ''' </summary>
    Private Sub ActualizarFullNameTextBox()
        If FirstNameTextBox.Text = "" Then
            FullNameTextBox.Text = LastNameTextBox.Text
        Else
            FullNameTextBox.Text = FirstNameTextBox.Text & " " & LastNameTextBox.Text
        End If
    End Sub

    Private Sub LogonNameTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LogonNameTextBox.TextChanged
        ' Re-evaluated on each keystroke, so NextButton follows the two name boxes as they change.
        ComprobarHabilitarBotonSiguiente()
    End Sub

    Private Sub FullNameTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FullNameTextBox.TextChanged
        ComprobarHabilitarBotonSiguiente()
    End Sub

    Private Sub ComprobarHabilitarBotonSiguiente()
        ' Only checks that the two boxes are not empty. The character-format check waits until
        ' Next is clicked on the name page.
        If FullNameTextBox.Text <> "" And LogonNameTextBox.Text <> "" Then
            NextButton.Enabled = True
        Else
            NextButton.Enabled = False
        End If
    End Sub

    Private Sub CrearBuzon()
        ' Resolves the logon name to its distinguished name first, because the mailbox call takes
        ' a DN rather than a logon name. Only a False result is reported; exceptions from either
        ' call are not caught here.
        Dim UserDN As String = UserClass.GetUserDN(LogonNameTextBox.Text)
        If Not MailClass.CreateMailbox(UserDN, MailBoxStore) Then
            MsgBox("Error al crear el buzon para el usuario " & LogonNameTextBox.Text)
        End If
    End Sub

    Private Function ComprobarPanelCorreo() As Boolean
        ' With mail unticked the page passes without checks. With it ticked, the alias, the server
        ' text and the store text must all be non-empty.
        If MailBoxCheckBox.Checked = True Then
            If AliasTextBox.Text <> "" And ServerComboBox.Text <> "" And MailboxStoreComboBox.Text <> "" Then
                Return True
            Else
                MsgBox("Es necesario rellenar todos los campos")
                Return False
            End If
        Else
            Return True
        End If
    End Function

    Private Sub MailboxCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MailBoxCheckBox.CheckedChanged
        ' Unticking empties both lists and clears their text. A later re-tick then reloads the
        ' servers into an empty list instead of appending them twice.
        If MailBoxCheckBox.Checked = False Then
            LimpiarComboBox()
            AliasTextBox.Enabled = False
            ServerComboBox.Enabled = False
            MailboxStoreComboBox.Enabled = False
        Else
            CargarServidores()
            AliasTextBox.Enabled = True
            ServerComboBox.Enabled = True
            MailboxStoreComboBox.Enabled = True
        End If
    End Sub

    Private Sub LimpiarComboBox()
        ServerComboBox.Items.Clear()
        MailboxStoreComboBox.Items.Clear()
        ServerComboBox.Text = ""
        MailboxStoreComboBox.Text = ""
    End Sub

    Private Sub CargarServidores()
        ' --- Carga la lista desenegable de servidores de exchange
        Me.Cursor = Cursors.WaitCursor
        ' Appends each server without clearing first. It relies on LimpiarComboBox having emptied
        ' the list when the mail box was unticked.
        Dim ListaServidoresExch As List(Of String) = GenericClass.CargarServidoresExch
        For i = 0 To ListaServidoresExch.Count - 1
            ServerComboBox.Items.Add(ListaServidoresExch(i))
        Next
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub ServidorComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ServerComboBox.SelectedIndexChanged
        Me.Cursor = Cursors.WaitCursor
        ' A new server choice reloads its stores. MailBoxStore keeps its old value until a store
        ' is picked from the new list.
        CargarMailboxStores()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub CargarMailboxStores()
        ' --- FunciOn que captura el evento de selección de un servidor, y muestra los mailbox stores asociados
        ' Replaces the store list with the stores of the selected server, so switching servers
        ' never mixes their lists.
        Dim listaMailboxStores As List(Of String) = GenericClass.CargarMailBoxes(ServerComboBox.SelectedItem.ToString)
        ' Clearing only after the query means the old stores stay listed if the query throws.
        MailboxStoreComboBox.Items.Clear()
        For i = 0 To listaMailboxStores.Count - 1
            MailboxStoreComboBox.Items.Add(listaMailboxStores(i))
        Next
    End Sub

    ''' <summary>
    ''' Resolves the chosen store to the name kept in MailBoxStore. Items read "group/store", and
    ''' the store is looked up by its own name, as CrearUsuario passes it on.
    ''' </summary>
    Private Sub MailboxStoreComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MailboxStoreComboBox.SelectedIndexChanged
        ' Each item must contain a slash, and index 1 of Split is the store part. For an item
        ' "g1/st1", "st1" is looked up on the selected server; for "a/b/c" the middle part "b" is
        ' used.
        MailBoxStore = GenericClass.GetMailBoxStoreName(ServerComboBox.SelectedItem.ToString, MailboxStoreComboBox.SelectedItem.ToString.Split("/")(1))
    End Sub

    Private Sub ResumePanel_VisibleChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResumePanel.VisibleChanged
        ' --- Muestra los descriptores de los objetos para comprobar que los datos son correctos antes de crearlos
        If ResumePanel.Visible = True Then
            Dim AccountSettings As String = ""
            Dim NeverExpiresPassSettings As String = ""
            Dim CannotChangePassSettings As String = ""
            Dim MailSettings As String = ""
            Dim DisabledAccountSettings As String = ""

            ' Each flag line stays an empty string when its box is unticked.
            If PassChangeCheckBox.Checked = True Then
                AccountSettings = "El usuario ha de cambiar el password en el siguiente Login"
            End If
            If NeverExpiresPassCheckBox.Checked = True Then
                NeverExpiresPassSettings = "El password nunca expira"
            End If
            If CannotPassCheckBox.Checked = True Then
                CannotChangePassSettings = "El usuario no puede cambiar el password"
            End If

            If DisabledAccountCheckBox.Checked = True Then
                DisabledAccountSettings = "La cuenta está deshabilitada"
            End If

            If MailBoxCheckBox.Checked = True Then
                MailSettings = "Alias: " & AliasTextBox.Text & vbCrLf
                MailSettings = MailSettings & "Se creara un buzon de Exchange en el almacen " & vbCrLf
                Dim listaMailboxName() As String
                ' Only the last slash-separated part of the server text is shown. For a server
                ' text "a/b/c", "c/" followed by the store item text is displayed.
                listaMailboxName = ServerComboBox.Text.Split("/")
                MailSettings = MailSettings & listaMailboxName(listaMailboxName.Count - 1) & "/" & MailboxStoreComboBox.Text & vbCrLf
            End If

            Dim Settings As String

            ' Every flag is followed by vbCrLf even when it is empty, so unset flags appear as
            ' blank lines between the name lines and the mail lines.
            Settings = "Full name: " & FullNameTextBox.Text & vbCrLf & "User logon name: " & LogonNameTextBox.Text & vbCrLf & AccountSettings & vbCrLf & NeverExpiresPassSettings & vbCrLf & CannotChangePassSettings & vbCrLf & DisabledAccountSettings & vbCrLf & MailSettings
            ResumeTextBox.Text = Settings
        End If
    End Sub

    ''' <summary>
    ''' Creates the account, then applies the mail, password and disable settings in that order, but
    ''' only if the account exists afterwards. Each step has its own Try, so one failure does not
    ''' stop the rest; the failing handler shows a message, sets HayError and switches the visible
    ''' page. Every step is appended to Aviso, which is written to the Log folder under the
    ''' application directory.
    ''' </summary>
    Private Function CrearUsuario()
        Try
            ' Reset at the start so only failures from this run keep the form open.
            HayError = False
            Dim Aviso As String = "-------Crear Usuario-------" & vbCrLf & "Datos del Usuario"

            'Creo un array con las propiedades de la FicheselecciOn
            Dim mipropid As New Hashtable
            mipropid.Add("givenName", FirstNameTextBox.Text)
            mipropid.Add("sn", LastNameTextBox.Text)
            mipropid.Add("displayName", FullNameTextBox.Text)
            mipropid.Add("samAccountName", LogonNameTextBox.Text)
            mipropid.Add("password", PasswordTextBox.Text)
            mipropid.Add("HomeMDB", MailBoxStore)
            mipropid.Add("mailNickname", AliasTextBox.Text)
            ' Aviso records the names and the logon name but not the password.
            Aviso = Aviso & vbCrLf & "nombre:" & FirstNameTextBox.Text & vbCrLf & "apellido:" & LastNameTextBox.Text & vbCrLf & "nombre de login:" & LogonNameTextBox.Text

            Aviso = Aviso & vbCrLf & "Creando el usuario..."
            'Creo el usuario
            'Si el usuario no existe

            If Not UserClass.UserExists(LogonNameTextBox.Text) Then
                Try
                    ' The catch filters are tested in order, so the first empty-field condition
                    ' that holds picks the message, and any other failure goes to the last
                    ' handler. A failure here does not return. The existence check below decides
                    ' the outcome.
                    UserClass.CreateAdAccount2(LogonNameTextBox.Text, PasswordTextBox.Text, FirstNameTextBox.Text, DN_OU, FullNameTextBox.Text)
                Catch ex As Exception When LogonNameTextBox.Text = ""
                    MsgBox("Error al crear el usuario, el nombre de login no puede ser vacio " & ex.Message)
                    Aviso = Aviso & vbCrLf & "Error: al crear el usuario, el nombre de login no puede ser vacio " & ex.Message
                    HayError = True
                    PasswordPanel.Dock = DockStyle.None
                    NamePanel.Dock = DockStyle.Fill
                    PasswordPanel.Visible = False
                    NamePanel.Visible = True
                    BackButton.Enabled = True
                Catch ex As Exception When PasswordTextBox.Text = ""
                    MsgBox("Error al crear el usuario, el password no puede ser vacio " & ex.Message)
                    Aviso = Aviso & vbCrLf & "Error: al crear el usuario, el password no puede ser vacio " & ex.Message
                    HayError = True
                    NamePanel.Dock = DockStyle.None
                    PasswordPanel.Dock = DockStyle.Fill
                    PasswordPanel.Visible = True
                    NamePanel.Visible = False
                    BackButton.Enabled = True
                Catch ex As Exception When DN_OU = ""
                    MsgBox("Error al crear el usuario, la dirección en la que se crea el nuevo usuario no puede ser vacio " & ex.Message)
                    Aviso = Aviso & vbCrLf & "Error: al crear el usuario, la dirección en la que se crea el nuevo usuario no puede ser vacio " & ex.Message
                    HayError = True
                    PasswordPanel.Dock = DockStyle.None
                    NamePanel.Dock = DockStyle.Fill
                    PasswordPanel.Visible = False
                    NamePanel.Visible = True
                    BackButton.Enabled = True
                Catch ex As Exception
                    MsgBox("Error al crear el usuario " & ex.Message)
                    Aviso = Aviso & vbCrLf & "Error: al crear el usuario " & ex.Message
                    HayError = True
                    PasswordPanel.Dock = DockStyle.None
                    NamePanel.Dock = DockStyle.Fill
                    PasswordPanel.Visible = False
                    NamePanel.Visible = True
                    BackButton.Enabled = True
                End Try

                ' ------------           Establecer propiedades post-creación
                If UserClass.UserExists(LogonNameTextBox.Text) Then
                    Aviso = Aviso & vbCrLf & "Usuario creado"
                    ' ---------------    Crea el mail y el mailbox asociado
                    If MailBoxCheckBox.Checked = True Then ' Se establece el mail y crea el mailbox si el checkbox está activado
                        Aviso = Aviso & vbCrLf & "Estableciendo mail del usuario y creando el buzón..."
                        Try
                            ' The store part is index 1 of the "group/store" item text. The server
                            ' is passed as the full selected item text.
                            Dim Listaarray() As String = MailboxStoreComboBox.SelectedItem.ToString.Split("/")
                            MailClass.User_MailEnable(LogonNameTextBox.Text, Listaarray(1), ServerComboBox.SelectedItem.ToString)
                            ' Runs only if mail-enabling did not throw, because an exception there
                            ' skips straight to a handler.
                            MailClass.ModifyNickName(LogonNameTextBox.Text, AliasTextBox.Text)
                        Catch ex As Exception When LogonNameTextBox.Text = ""
                            MsgBox("Error al habilitar el correo y crear el buzón del usuario, el nombre de login debe tener algun valor " & ex.Message)
                            Aviso = Aviso & vbCrLf & "Error: al habilitar el correo y crear el buzón del usuario, el nombre de login debe tener algun valor " & ex.Message
                            HayError = True
                            PasswordPanel.Dock = DockStyle.None
                            NamePanel.Dock = DockStyle.Fill
                            PasswordPanel.Visible = False
                            NamePanel.Visible = True
                            BackButton.Enabled = True
                        Catch ex As Exception When MailboxStoreComboBox.SelectedItem.ToString = ""
                            MsgBox("Error al habilitar el correo y crear el buzón del usuario, el nombre de mailstore debe tener algun valor " & ex.Message)
                            Aviso = Aviso & vbCrLf & "Error: al habilitar el correo y crear el buzón del usuario, el nombre de mailstore debe tener algun valor " & ex.Message
                            HayError = True
                            NamePanel.Dock = DockStyle.None
                            MailPanel.Dock = DockStyle.Fill
                            MailPanel.Visible = True
                            NamePanel.Visible = False
                            PasswordPanel.Visible = False
                        Catch ex As Exception When ServerComboBox.SelectedItem.ToString = ""
                            MsgBox("Error al habilitar el correo y crear el buzón del usuario, el nombre de servidor debe tener algun valor " & ex.Message)
                            Aviso = Aviso & vbCrLf & "Error: al habilitar el correo y crear el buzón del usuario, el nombre de servidor debe tener algun valor " & ex.Message
                            HayError = True
                            NamePanel.Dock = DockStyle.None
                            MailPanel.Dock = DockStyle.Fill
                            MailPanel.Visible = True
                            NamePanel.Visible = False
                            PasswordPanel.Visible = False
                        Catch ex As Exception
                            MsgBox("Error al habilitar el correo y crear el buzón del usuario " & ex.Message)
                            Aviso = Aviso & vbCrLf & "Error: al habilitar el correo y crear el buzón del usuario " & ex.Message
                            HayError = True
                            NamePanel.Dock = DockStyle.None
                            MailPanel.Dock = DockStyle.Fill
                            MailPanel.Visible = True
                            NamePanel.Visible = False
                            PasswordPanel.Visible = False
                        End Try

                        ' Appended after the Try, so these details are logged even when mail
                        ' enabling failed, and they follow the error line.
                        Aviso = Aviso & vbCrLf & "Con buzón de correo" & vbCrLf & "Home del buzón:" & MailBoxStore & vbCrLf & "nickname:" & AliasTextBox.Text
                    End If

                    ' Fetched once and shared by the three setters that take an entry. The catch
                    ' filters test it for Nothing to choose their message, and it is disposed
                    ' after logging.
                    Dim userDirectory As DirectoryServices.DirectoryEntry = UserClass.getUserDirectoryEntry(LogonNameTextBox.Text)
                    If PassChangeCheckBox.Checked = True Then
                        ' ---------------    Establece la obligatoriedad de cambiar el password si el checkbox está activado
                        Try
                            UserClass.MustChangePasswordNextLogon(userDirectory)
                        Catch ex As Exception When userDirectory Is Nothing
                            MsgBox("Error al establecer que el usuario tenga que actualizar el password al acceder por primera vez, El usuario no puede ser nulo " & ex.Message)
                            Aviso = Aviso & vbCrLf & "Error: al establecer que el usuario tenga que actualizar el password al acceder por primera vez, El usuario no puede ser nulo " & ex.Message
                            HayError = True
                            NamePanel.Dock = DockStyle.None
                            PasswordPanel.Dock = DockStyle.Fill
                            PasswordPanel.Visible = True
                            NamePanel.Visible = False
                            BackButton.Enabled = True
                        Catch ex As Exception
                            MsgBox("Error al establecer que el usuario tenga que actualizar el password al acceder por primera vez " & ex.Message)
                            Aviso = Aviso & vbCrLf & "Error: al establecer que el usuario tenga que actualizar el password al acceder por primera vez " & ex.Message
                            HayError = True
                            NamePanel.Dock = DockStyle.None
                            PasswordPanel.Dock = DockStyle.Fill
                            PasswordPanel.Visible = True
                            NamePanel.Visible = False
                            BackButton.Enabled = True
                        End Try

                        ' Added after the Try, so the log states this even when the call above
                        ' failed.
                        Aviso = Aviso & vbCrLf & "El usuario debe cambiar el password"


                    Else
                        ' ------------------- De lo contrario define que no tiene que cambiar el password en el siguiente acceso
                        Dim pwdLastSet As Int64 = -1

                        ' Written before the call below, so the log states this even if that call
                        ' fails.
                        Aviso = Aviso & vbCrLf & "El usuario no tiene que cambiar el password en el primer acceso"

                        Try
                            ' Passes -1 for pwdLastSet. In Active Directory, writing -1 sets the
                            ' attribute to the current time, so no change is demanded at first
                            ' logon; 0 would demand one.
                            UserClass.SetUserPropertyInt(LogonNameTextBox.Text, "pwdLastSet", pwdLastSet)
                        Catch ex As Exception When LogonNameTextBox.Text = ""
                            MsgBox("Error al establecer que el usuario tenga que actualizar el password al acceder por primera vez, El usuario no puede ser nulo " & ex.Message)
                            Aviso = Aviso & vbCrLf & "Error: al establecer que el usuario tenga que actualizar el password al acceder por primera vez, El usuario no puede ser nulo " & ex.Message
                            HayError = True
                            NamePanel.Dock = DockStyle.None
                            PasswordPanel.Dock = DockStyle.Fill
                            PasswordPanel.Visible = True
                            NamePanel.Visible = False
                            BackButton.Enabled = True
                        Catch ex As Exception
                            MsgBox("Error al establecer que el usuario tenga que actualizar el password al acceder por primera vez " & ex.Message)
                            Aviso = Aviso & vbCrLf & "Error: al establecer que el usuario tenga que actualizar el password al acceder por primera vez " & ex.Message
                            HayError = True
                            NamePanel.Dock = DockStyle.None
                            PasswordPanel.Dock = DockStyle.Fill
                            PasswordPanel.Visible = True
                            NamePanel.Visible = False
                            BackButton.Enabled = True
                        End Try
                    End If

                    ' ---------------    Establece la prohibiciOn de cambiar el password si el checkbox está marcado
                    If CannotPassCheckBox.Checked = True Then
                        Try
                            ' Takes the shared directory entry; when it is Nothing the call fails
                            ' and the first filter picks the null-user message.
                            UserClass.DenyChangePassword(userDirectory)
                        Catch ex As Exception When userDirectory Is Nothing
                            MsgBox("Error al establecer que el usuario no pueda actualizar el password, El usuario no puede ser nulo " & ex.Message)
                            Aviso = Aviso & vbCrLf & "Error: al establecer que el usuario no pueda actualizar el password, El usuario no puede ser nulo " & ex.Message
                            HayError = True
                            NamePanel.Dock = DockStyle.None
                            PasswordPanel.Dock = DockStyle.Fill
                            PasswordPanel.Visible = True
                            NamePanel.Visible = False
                            BackButton.Enabled = True
                        Catch ex As Exception
                            MsgBox("Error al establecer que el usuario no pueda actualizar el password " & ex.Message)
                            Aviso = Aviso & vbCrLf & "Error: al establecer que el usuario no pueda actualizar el password " & ex.Message
                            HayError = True
                            NamePanel.Dock = DockStyle.None
                            PasswordPanel.Dock = DockStyle.Fill
                            PasswordPanel.Visible = True
                            NamePanel.Visible = False
                            BackButton.Enabled = True
                        End Try
                        ' Like the other flag lines, appended whether or not the call above
                        ' succeeded.
                        Aviso = Aviso & vbCrLf & "El usuario no puede cambiar el password"
                    End If

                    ' ---------------    Establece que el password no expire si el checkbox está marcado
                    If NeverExpiresPassCheckBox.Checked = True Then
                        Try
                            ' Also takes the shared entry, so a Nothing entry leads to the
                            ' null-user message here too.
                            UserClass.DontExpirePassword(userDirectory)
                        Catch ex As Exception When userDirectory Is Nothing
                            MsgBox("Error al establecer que el password del usuario no expire nunca, El usuario no puede ser nulo " & ex.Message)
                            Aviso = Aviso & vbCrLf & "Error: al establecer que el password del usuario no expire nunca, El usuario no puede ser nulo " & ex.Message
                            HayError = True
                            NamePanel.Dock = DockStyle.None
                            PasswordPanel.Dock = DockStyle.Fill
                            PasswordPanel.Visible = True
                            NamePanel.Visible = False
                            BackButton.Enabled = True
                        Catch ex As Exception
                            MsgBox("Error al establecer que el password del usuario no expire nunca " & ex.Message)
                            Aviso = Aviso & vbCrLf & "Error: al establecer que el password del usuario no expire nunca " & ex.Message
                            HayError = True
                            NamePanel.Dock = DockStyle.None
                            PasswordPanel.Dock = DockStyle.Fill
                            PasswordPanel.Visible = True
                            NamePanel.Visible = False
                            BackButton.Enabled = True
                        End Try
                        Aviso = Aviso & vbCrLf & "El password del usuario no expira"
                    End If

                    ' ---------------    Deshabilita la cuenta si el checkbox está marcado
                    If DisabledAccountCheckBox.Checked = True Then
                        Try
                            ' Takes the logon name rather than the shared entry. It runs last,
                            ' after every password setting has been applied.
                            UserClass.DisableAccount(LogonNameTextBox.Text)
                        Catch ex As Exception When LogonNameTextBox.Text = ""
                            MsgBox("Error al deshabilitar la nueva cuenta de usuario, el nombre de login del usuario no puede ser vacío " & ex.Message)
                            Aviso = Aviso & vbCrLf & "Error: al deshabilitar la nueva cuenta de usuario, el nombre de login del usuario no puede ser vacío " & ex.Message
                            HayError = True
                            NamePanel.Dock = DockStyle.None
                            PasswordPanel.Dock = DockStyle.Fill
                            PasswordPanel.Visible = True
                            NamePanel.Visible = False
                            BackButton.Enabled = True
                        Catch ex As Exception
                            MsgBox("Error al deshabilitar la nueva cuenta de usuario " & ex.Message)
                            Aviso = Aviso & vbCrLf & "Error: al deshabilitar la nueva cuenta de usuario " & ex.Message
                            HayError = True
                            NamePanel.Dock = DockStyle.None
                            PasswordPanel.Dock = DockStyle.Fill
                            PasswordPanel.Visible = True
                            NamePanel.Visible = False
                            BackButton.Enabled = True
                        End Try
                        Aviso = Aviso & vbCrLf & "Cuenta del usuario deshabilitada"
                    End If
                    ' The log is written once per run with every step and error collected. It is
                    ' reached whenever the account exists, even when HayError was set.
                    GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", Aviso, False, MessageBoxIcon.Information)
                    ' The entry may be Nothing when the lookup found nothing, so it is disposed
                    ' only when present.
                    If userDirectory IsNot Nothing Then
                        userDirectory.Dispose()
                    End If
                    ' True means the account exists. Callers read HayError to learn whether any
                    ' later setting failed.
                    Return True
                Else
                    ' Reached when the account is still missing after the creation attempt, so
                    ' NextButton_Click resets the wizard.
                    Return False
                End If
            Else
                ' Covers an account with this name appearing in the directory between the check on
                ' the name page and this click.
                MsgBox("El nombre de usuario ya pertenece al directorio activo")
            End If

        Catch ex As Exception
            ' Any error not handled by the inner handlers is logged and shown, and the wizard
            ' returns to the name page.
            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", [String].Format("Error  – ‘{0}’", ex.Message), False, MessageBoxIcon.Information)
            MsgBox("Error al crear el usuario " & ex.Message)
            ' Failures caught here include errors raised by the catch filters themselves and by
            ' the log write inside the block.
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns True only when the text has at least one character and none of \ / [ ] : ; | = , + *
    ''' ? &lt; &gt; @ or a double quote. An empty string fails, so an empty full name is rejected too.
    ''' For example, "Ana Ruiz" passes and "ana@ruiz" fails.
    ''' </summary>
    Private Function checkRejexUName(ByVal strFindin As String) As Boolean
        ' The negated class with + requires one or more characters, and ^ and $ make it cover the
        ' whole string, so a single listed character anywhere makes IsMatch False. A new Regex is
        ' built on every call.
        Dim rxIP As New System.Text.RegularExpressions.Regex("^([^\\/\[\]:;\|=,\+\*\?<>@""])+$")
        ' prove that the match is a success 
        If rxIP.IsMatch(strFindin) Then
            Return True
        Else
            Return False
        End If
    End Function
End Class
