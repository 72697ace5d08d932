' Applies every edit made in the user properties form to the directory account when the accept
' button is clicked. It works through the General, Account, Profile, Exchange, Member Of and
' Security panels in a fixed order. Each section compares a control with a value captured earlier
' (firstname, expira, deshabilitada and the like) or checks a change flag (perfilpath,
' emaillistchange, permisChange and others), and writes only when they call for it, through
' helpers such as SetUserProperty, ClearUserProperty and the MailClass permission calls. Usuario
' and dn identify the account for the later writes, so a login change reassigns Usuario and a
' full-name rename recomputes dn before the sections that follow run. A failed write shows a
' message, appends an error line to the change log, sets cambiosrealizados and brings the failing
' panel to the front; at the end the log is written and the form closes only if cambiosrealizados
' is still False.
Partial Public Class UserProperties
    Inherits System.Windows.Forms.Form

    Private Sub AcceptButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AcceptButton.Click

        Try
            ' In practice this flag records that at least one step failed: every error handler
            ' sets it, and so does the missing-drive check in the home section, while no
            ' successful write touches it. At the end of the handler the form closes only when it
            ' is still False, so a failure keeps the form open with the panel of the failing
            ' control on screen.
            Dim cambiosrealizados As Boolean = False

            ' Audit text built up through the whole handler. Each applied change and each error
            ' adds a line after a vbCrLf, and the accumulated text goes to GenericClass.Log once
            ' near the end. When the outer handler catches an exception, none of this text is
            ' written; only that handler's own one-line entry reaches the log.
            Dim cambioslog As String = "-------Cambios en las propiedades de usuario-------" & vbCrLf & "Datos cambiados al darle al botón aceptar"

            ' Distinguished name of the account, looked up by login name before any edit is made.
            ' It is recomputed only after a full-name rename, and it is the target object passed
            ' to the MailClass permission calls in the Security section, so it has to describe the
            ' object as it stands after any rename.
            Dim dn As String = GetDN(Usuario)

            ' The wait cursor stays until the reset to Default near the end. If the outer handler
            ' catches an exception, that reset is never reached, but the application ends there
            ' anyway.
            Me.Cursor = Cursors.WaitCursor

            ' Records the login name as it was when the click started. If the logon name is
            ' changed further down, this line keeps the old name and the new one is logged
            ' separately, so the log shows both.
            cambioslog = cambioslog & vbCrLf & "Nombre de login del usuario:" & Usuario

            'General Panel

            If Not FirstNameTextBox.Text = firstname Then

                ' Name fields in this panel are written only when they differ from the snapshot
                ' and are non-empty. An emptied first name is left untouched in the directory.
                ' This differs from office, description, telephone and web further down, which are
                ' cleared when their box is emptied.
                If Not FirstNameTextBox.Text = "" Then
                    Try
                        ' givenName receives the text exactly as typed. The log line after End Try
                        ' is appended whether the write succeeded or not, so a failed attempt
                        ' shows up in the log as the error line followed by the value that was
                        ' attempted.
                        SetUserProperty(Usuario, "givenName", FirstNameTextBox.Text)
                    Catch ex As Exception When FirstNameTextBox.Text = "" 'El nombre no puede ser ""
                        cambiosrealizados = True
                        MsgBox("El nombre debe tener algún valor " & ex.Message)
                        cambioslog = cambioslog & vbCrLf & "Error: El nombre debe tener algún valor " & ex.Message
                        'Mostrar Panel General
                        GeneralPanel.Visible = True
                        GeneralPanel.Dock = DockStyle.Fill
                        'Ocultar otros paneles
                        AccountPanel.Visible = False
                        ProfilePanel.Visible = False
                        ExchGneralPanel.Visible = False
                        EchMailPanel.Visible = False
                        EchGenFeaturesPanel.Visible = False
                        ExchAdvFeaturesPanel.Visible = False
                        ObjectPanel.Visible = False
                        MemberOfPanel.Visible = False
                        SecurityPanel.Visible = False
                    Catch ex As Exception 'Cualquier otro error
                        ' Each general handler in this method follows the same pattern: set
                        ' cambiosrealizados, tell the user, append an error line with the
                        ' exception message, then dock and show only the panel holding the failing
                        ' control. Later handlers repeat this, so when several steps fail, the
                        ' panel left on screen is the one for the last failure.
                        cambiosrealizados = True
                        MsgBox("Error al intentar asignar el nombre al usuario " & ex.Message)
                        cambioslog = cambioslog & vbCrLf & "Error: al intentar asignar el nombre al usuario " & ex.Message
                        'Mostrar Panel General
                        GeneralPanel.Visible = True
                        GeneralPanel.Dock = DockStyle.Fill
                        'Ocultar otros paneles
                        AccountPanel.Visible = False
                        ProfilePanel.Visible = False
                        ExchGneralPanel.Visible = False
                        EchMailPanel.Visible = False
                        EchGenFeaturesPanel.Visible = False
                        ExchAdvFeaturesPanel.Visible = False
                        ObjectPanel.Visible = False
                        MemberOfPanel.Visible = False
                        SecurityPanel.Visible = False
                    End Try
                    cambioslog = cambioslog & vbCrLf & "Nombre del usuario:" & FirstNameTextBox.Text
                End If
            End If

            ' Same gate as the first name: the surname is written to sn only when it changed and
            ' is not empty. Clearing the last name box therefore keeps the stored surname.
            If Not LastNameTextBox.Text = lastname Then

                If Not LastNameTextBox.Text = "" Then
                    Try
                        SetUserProperty(Usuario, "sn", LastNameTextBox.Text)

                    Catch ex As Exception When LastNameTextBox.Text = "" 'El apellido no puede ser ""
                        cambiosrealizados = True
                        MsgBox("Los apellidos deben tener algún valor " & ex.Message)
                        cambioslog = cambioslog & vbCrLf & "Error: Los apellidos deben tener algún valor " & ex.Message
                        'Mostrar Panel General
                        GeneralPanel.Visible = True
                        GeneralPanel.Dock = DockStyle.Fill
                        'Ocultar otros paneles
                        AccountPanel.Visible = False
                        ProfilePanel.Visible = False
                        ExchGneralPanel.Visible = False
                        EchMailPanel.Visible = False
                        EchGenFeaturesPanel.Visible = False
                        ExchAdvFeaturesPanel.Visible = False
                        ObjectPanel.Visible = False
                        MemberOfPanel.Visible = False
                        SecurityPanel.Visible = False
                    Catch ex As Exception 'Cualquier otro error
                        cambiosrealizados = True
                        MsgBox("Error al intentar asignar los apellidos al usuario " & ex.Message)
                        cambioslog = cambioslog & vbCrLf & "Error: al intentar asignar los apellidos al usuario " & ex.Message
                        'Mostrar Panel General
                        GeneralPanel.Visible = True
                        GeneralPanel.Dock = DockStyle.Fill
                        'Ocultar otros paneles
                        AccountPanel.Visible = False
                        ProfilePanel.Visible = False
                        ExchGneralPanel.Visible = False
                        EchMailPanel.Visible = False
                        EchGenFeaturesPanel.Visible = False
                        ExchAdvFeaturesPanel.Visible = False
                        ObjectPanel.Visible = False
                        MemberOfPanel.Visible = False
                        SecurityPanel.Visible = False
                    End Try
                    cambioslog = cambioslog & vbCrLf & "Apellido del usuario:" & LastNameTextBox.Text
                End If


            End If

            ' A changed full name is applied as a rename of the directory object through
            ' GenericClass.Rename with the "User" kind, not by setting an attribute. That is why
            ' dn is looked up again after the attempt.
            If Not FullNameTextBox.Text = fullname Then

                If Not FullNameTextBox.Text = "" Then

                    ' Logged before the attempt, so the log shows the requested full name even
                    ' when the rename then fails.
                    cambioslog = cambioslog & vbCrLf & "Nombre completo:" & FullNameTextBox.Text

                    Try
                        GenericClass.Rename(Usuario, FullNameTextBox.Text, "User")
                    Catch ex As Exception When FullNameTextBox.Text = "" 'El nombre no puede ser ""
                        cambiosrealizados = True
                        MsgBox("El nuevo nombre completo debe tener algún valor " & ex.Message)
                        cambioslog = cambioslog & vbCrLf & "Error: El nuevo nombre completo debe tener algún valor " & ex.Message
                        'Mostrar Panel General
                        GeneralPanel.Visible = True
                        GeneralPanel.Dock = DockStyle.Fill
                        'Ocultar otros paneles
                        AccountPanel.Visible = False
                        ProfilePanel.Visible = False
                        ExchGneralPanel.Visible = False
                        EchMailPanel.Visible = False
                        EchGenFeaturesPanel.Visible = False
                        ExchAdvFeaturesPanel.Visible = False
                        ObjectPanel.Visible = False
                        MemberOfPanel.Visible = False
                        SecurityPanel.Visible = False
                    Catch ex As Exception 'Cualquier otro error
                        cambiosrealizados = True
                        MsgBox("Error al renombrar al usuario " & ex.Message)
                        cambioslog = cambioslog & vbCrLf & "Error: al renombrar al usuario " & ex.Message
                        'Mostrar Panel General
                        GeneralPanel.Visible = True
                        GeneralPanel.Dock = DockStyle.Fill
                        'Ocultar otros paneles
                        AccountPanel.Visible = False
                        ProfilePanel.Visible = False
                        ExchGneralPanel.Visible = False
                        EchMailPanel.Visible = False
                        EchGenFeaturesPanel.Visible = False
                        ExchAdvFeaturesPanel.Visible = False
                        ObjectPanel.Visible = False
                        MemberOfPanel.Visible = False
                        SecurityPanel.Visible = False
                    End Try
                    ' Renaming changes the object's distinguished name, so dn is fetched again by
                    ' login name. Every later use of dn, in particular the ACE calls in the
                    ' Security section, must see the renamed object. The lookup runs after a
                    ' failed rename as well, in which case it simply finds the account under its
                    ' existing name.
                    dn = GetDN(Usuario)

                End If
            End If

            ' DisplayName follows the same rule as the other name fields: written when it changed
            ' and is non-empty, never cleared from here.
            If Not DisplayNameTextBox.Text = displayname Then

                If Not DisplayNameTextBox.Text = "" Then
                    Try
                        SetUserProperty(Usuario, "DisplayName", DisplayNameTextBox.Text)
                    Catch ex As Exception When DisplayNameTextBox.Text = "" 'El nombre de display no puede ser ""
                        cambiosrealizados = True
                        MsgBox("El nombre de display debe tener algún valor " & ex.Message)
                        cambioslog = cambioslog & vbCrLf & "Error: El nombre de display debe tener algún valor " & ex.Message
                        'Mostrar Panel General
                        GeneralPanel.Visible = True
                        GeneralPanel.Dock = DockStyle.Fill
                        'Ocultar otros paneles
                        AccountPanel.Visible = False
                        ProfilePanel.Visible = False
                        ExchGneralPanel.Visible = False
                        EchMailPanel.Visible = False
                        EchGenFeaturesPanel.Visible = False
                        ExchAdvFeaturesPanel.Visible = False
                        ObjectPanel.Visible = False
                        MemberOfPanel.Visible = False
                        SecurityPanel.Visible = False
                    Catch ex As Exception 'Cualquier otro error
                        cambiosrealizados = True
                        MsgBox("Error al intentar asignar el nombre de display al usuario " & ex.Message)
                        cambioslog = cambioslog & vbCrLf & "Error: al intentar asignar el nombre de display al usuario " & ex.Message
                        'Mostrar Panel General
                        GeneralPanel.Visible = True
                        GeneralPanel.Dock = DockStyle.Fill
                        'Ocultar otros paneles
                        AccountPanel.Visible = False
                        ProfilePanel.Visible = False
                        ExchGneralPanel.Visible = False
                        EchMailPanel.Visible = False
                        EchGenFeaturesPanel.Visible = False
                        ExchAdvFeaturesPanel.Visible = False
                        ObjectPanel.Visible = False
                        MemberOfPanel.Visible = False
                        SecurityPanel.Visible = False
                    End Try

                    ' The displayname snapshot is updated after End Try, whether the write
                    ' succeeded or not. If the form stays open because another step failed, a
                    ' second Accept does not write DisplayName again unless the box is edited once
                    ' more.
                    displayname = DisplayNameTextBox.Text
                    cambioslog = cambioslog & vbCrLf & "Nombre de display del usuario:" & DisplayNameTextBox.Text

                End If
            End If

            ' The General-panel email goes to the mail attribute. The Exchange address list
            ' further down can overwrite mail again when it holds a primary address, and that
            ' later write is the one that remains.
            If Not emailTextBox.Text = emailG Then
                If Not emailTextBox.Text = "" Then
                    ' The value is logged before the write, and unlike the name fields nothing is
                    ' added after End Try, so a successful change appears once and a failed one
                    ' appears followed by its error line.
                    cambioslog = cambioslog & vbCrLf & "email:" & emailTextBox.Text
                    Try
                        SetUserProperty(Usuario, "mail", emailTextBox.Text)

                    Catch ex As Exception When emailTextBox.Text = "" 'El email no puede ser ""
                        cambiosrealizados = True
                        MsgBox("El campo email debe tener algún valor " & ex.Message)
                        cambioslog = cambioslog & vbCrLf & "Error: El campo email debe tener algún valor " & ex.Message
                        'Mostrar Panel General
                        GeneralPanel.Visible = True
                        GeneralPanel.Dock = DockStyle.Fill
                        'Ocultar otros paneles
                        AccountPanel.Visible = False
                        ProfilePanel.Visible = False
                        ExchGneralPanel.Visible = False
                        EchMailPanel.Visible = False
                        EchGenFeaturesPanel.Visible = False
                        ExchAdvFeaturesPanel.Visible = False
                        ObjectPanel.Visible = False
                        MemberOfPanel.Visible = False
                        SecurityPanel.Visible = False
                    Catch ex As Exception 'Cualquier otro error
                        cambiosrealizados = True
                        MsgBox("Error al intentar asignar el email al usuario " & ex.Message)
                        cambioslog = cambioslog & vbCrLf & "Error: al intentar asignar el email al usuario " & ex.Message
                        'Mostrar Panel General
                        GeneralPanel.Visible = True
                        GeneralPanel.Dock = DockStyle.Fill
                        'Ocultar otros paneles
                        AccountPanel.Visible = False
                        ProfilePanel.Visible = False
                        ExchGneralPanel.Visible = False
                        EchMailPanel.Visible = False
                        EchGenFeaturesPanel.Visible = False
                        ExchAdvFeaturesPanel.Visible = False
                        ObjectPanel.Visible = False
                        MemberOfPanel.Visible = False
                        SecurityPanel.Visible = False
                    End Try
                End If
            End If

            ' Changing the logon name updates two attributes, sAMAccountName and
            ' userPrincipalName, and also the Usuario variable that every later section passes to
            ' the helpers to find the account.
            If Not LogonNameTextBox.Text = logonname Then

                If Not LogonNameTextBox.Text = "" Then
                    cambioslog = cambioslog & vbCrLf & "nombre de login:" & LogonNameTextBox.Text
                    Try
                        ' sAMAccountName is written while Usuario still holds the old login,
                        ' because the helpers receive the login name to locate the account.
                        ' Usuario is switched to the new login only after this write succeeds,
                        ' before the UPN write and every later section, which would otherwise look
                        ' up a name the account no longer has.
                        SetUserProperty(Usuario, "sAMAccountName", LogonNameTextBox.Text)
                        ' If the sAMAccountName write throws, this assignment is skipped and
                        ' Usuario keeps the old login. If only the UPN write below throws, Usuario
                        ' already holds the new login for the rest of the handler.
                        Usuario = LogonNameTextBox.Text
                        ' userPrincipalName is rebuilt from the new login text, an at sign and
                        ' userDNSDomain, so the two logon names stay in step. For example, a login
                        ' of "abc" becomes "abc@" followed by the text of userDNSDomain.
                        SetUserProperty(Usuario, "userPrincipalName", LogonNameTextBox.Text & "@" & userDNSDomain)

                    Catch ex As Exception When LogonNameTextBox.Text = "" 'El nombre de logon no puede ser ""
                        cambiosrealizados = True
                        MsgBox("El nombre de login debe tener algún valor " & ex.Message)
                        cambioslog = cambioslog & vbCrLf & "Error: El nombre de login debe tener algún valor " & ex.Message
                        'Mostrar Panel General
                        GeneralPanel.Visible = True
                        GeneralPanel.Dock = DockStyle.Fill
                        'Ocultar otros paneles
                        AccountPanel.Visible = False
                        ProfilePanel.Visible = False
                        ExchGneralPanel.Visible = False
                        EchMailPanel.Visible = False
                        EchGenFeaturesPanel.Visible = False
                        ExchAdvFeaturesPanel.Visible = False
                        ObjectPanel.Visible = False
                        MemberOfPanel.Visible = False
                        SecurityPanel.Visible = False
                    Catch ex As Exception 'Cualquier otro error
                        cambiosrealizados = True
                        MsgBox("Error al intentar asignar el nombre de Login al usuario " & ex.Message)
                        cambioslog = cambioslog & vbCrLf & "Error: al intentar asignar el nombre de Login al usuario " & ex.Message
                        'Mostrar Panel General
                        GeneralPanel.Visible = True
                        GeneralPanel.Dock = DockStyle.Fill
                        'Ocultar otros paneles
                        AccountPanel.Visible = False
                        ProfilePanel.Visible = False
                        ExchGneralPanel.Visible = False
                        EchMailPanel.Visible = False
                        EchGenFeaturesPanel.Visible = False
                        ExchAdvFeaturesPanel.Visible = False
                        ObjectPanel.Visible = False
                        MemberOfPanel.Visible = False
                        SecurityPanel.Visible = False
                    End Try
                End If
            End If

            ' Office, description, telephone and web use a write-or-clear rule. A changed
            ' non-empty value is written, and a changed empty value removes the attribute with
            ' ClearUserProperty instead of storing an empty string.
            If Not OfficeTextBox.Text = office Then
                If Not OfficeTextBox.Text = "" Then
                    Try
                        SetUserProperty(Usuario, "physicalDeliveryOfficeName", OfficeTextBox.Text)
                    Catch ex As Exception
                        cambiosrealizados = True
                        MsgBox("Error al intentar asignar el nombre de oficina al usuario " & ex.Message)
                        cambioslog = cambioslog & vbCrLf & "Error: al intentar asignar el nombre de oficina al usuario " & ex.Message
                        'Mostrar Panel General
                        GeneralPanel.Visible = True
                        GeneralPanel.Dock = DockStyle.Fill
                        'Ocultar otros paneles
                        AccountPanel.Visible = False
                        ProfilePanel.Visible = False
                        ExchGneralPanel.Visible = False
                        EchMailPanel.Visible = False
                        EchGenFeaturesPanel.Visible = False
                        ExchAdvFeaturesPanel.Visible = False
                        ObjectPanel.Visible = False
                        MemberOfPanel.Visible = False
                        SecurityPanel.Visible = False
                    End Try
                    cambioslog = cambioslog & vbCrLf & "Nombre de oficina del usuario:" & OfficeTextBox.Text
                Else
                    ' The clear call sits outside any local Try. If it throws, control goes
                    ' straight to the outer handler, which logs only the exception message and
                    ' ends the application, so the change log built so far is not written.
                    ClearUserProperty(Usuario, "physicalDeliveryOfficeName")
                    cambioslog = cambioslog & vbCrLf & "Nombre de oficina del usuario borrado"
                End If
            End If

            ' Description uses the same write-or-clear rule. For example, changing the box from
            ' "Ventas" to "" calls ClearUserProperty on description rather than writing "".
            If Not DescriptionTextBox.Text = description Then
                If Not DescriptionTextBox.Text = "" Then
                    Try
                        SetUserProperty(Usuario, "description", DescriptionTextBox.Text)
                    Catch ex As Exception
                        cambiosrealizados = True
                        MsgBox("Error al intentar asignar la descripción al usuario " & ex.Message)
                        cambioslog = cambioslog & vbCrLf & "Error: al intentar asignar la descripción al usuario " & ex.Message
                        'Mostrar Panel General
                        GeneralPanel.Visible = True
                        GeneralPanel.Dock = DockStyle.Fill
                        'Ocultar otros paneles
                        AccountPanel.Visible = False
                        ProfilePanel.Visible = False
                        ExchGneralPanel.Visible = False
                        EchMailPanel.Visible = False
                        EchGenFeaturesPanel.Visible = False
                        ExchAdvFeaturesPanel.Visible = False
                        ObjectPanel.Visible = False
                        MemberOfPanel.Visible = False
                        SecurityPanel.Visible = False
                    End Try
                    cambioslog = cambioslog & vbCrLf & "Descripción del usuario:" & DescriptionTextBox.Text
                Else
                    ClearUserProperty(Usuario, "description")
                    cambioslog = cambioslog & vbCrLf & "descripción del usuario borrado"
                End If
            End If

            ' The comparison is an exact text match against the snapshot, so even an added space
            ' counts as a change and triggers a write.
            If Not TelephoneTextBox.Text = telephone Then 'Algo ha cambiado
                If Not TelephoneTextBox.Text = "" Then
                    Try
                        SetUserProperty(Usuario, "telephoneNumber", TelephoneTextBox.Text)
                    Catch ex As Exception
                        cambiosrealizados = True
                        MsgBox("Error al intentar asignar el teléfono al usuario " & ex.Message)
                        cambioslog = cambioslog & vbCrLf & "Error: al intentar asignar el teléfono al usuario " & ex.Message
                        'Mostrar Panel General
                        GeneralPanel.Visible = True
                        GeneralPanel.Dock = DockStyle.Fill
                        'Ocultar otros paneles
                        AccountPanel.Visible = False
                        ProfilePanel.Visible = False
                        ExchGneralPanel.Visible = False
                        EchMailPanel.Visible = False
                        EchGenFeaturesPanel.Visible = False
                        ExchAdvFeaturesPanel.Visible = False
                        ObjectPanel.Visible = False
                        MemberOfPanel.Visible = False
                        SecurityPanel.Visible = False
                    End Try
                    cambioslog = cambioslog & vbCrLf & "TEléfono del usuario:" & TelephoneTextBox.Text
                Else
                    ClearUserProperty(Usuario, "telephoneNumber")
                    cambioslog = cambioslog & vbCrLf & "teléfono del usuario borrado"
                End If
            End If

            ' The web address is stored in wWWHomePage exactly as typed, with no format check
            ' here. An emptied box clears the attribute outside any local Try.
            If Not WebTextBox.Text = web Then
                If Not WebTextBox.Text = "" Then
                    Try
                        SetUserProperty(Usuario, "wWWHomePage", WebTextBox.Text)
                    Catch ex As Exception
                        cambiosrealizados = True
                        MsgBox("Error al intentar asignar la web al usuario " & ex.Message)
                        cambioslog = cambioslog & vbCrLf & "Error: al intentar asignar la web al usuario " & ex.Message
                        'Mostrar Panel General
                        GeneralPanel.Visible = True
                        GeneralPanel.Dock = DockStyle.Fill
                        'Ocultar otros paneles
                        AccountPanel.Visible = False
                        ProfilePanel.Visible = False
                        ExchGneralPanel.Visible = False
                        EchMailPanel.Visible = False
                        EchGenFeaturesPanel.Visible = False
                        ExchAdvFeaturesPanel.Visible = False
                        ObjectPanel.Visible = False
                        MemberOfPanel.Visible = False
                        SecurityPanel.Visible = False
                    End Try
                    cambioslog = cambioslog & vbCrLf & "Web del usuario:" & WebTextBox.Text
                Else
                    ClearUserProperty(Usuario, "wWWHomePage")
                    cambioslog = cambioslog & vbCrLf & "web del usuario borrado"
                End If
            End If

            'Account Panel

            If Not expira = AcExEofRadioButton.Checked Or datechange Then 'El usuario va a expirar o el momento en que expira ha cambiado
                ' Entered when the end-of radio button no longer matches the stored expira flag,
                ' or when datechange is set. In Visual Basic, Not binds after the comparison, so
                ' the test reads as (Not (expira = Checked)) Or datechange. The Never radio button
                ' then decides whether an expiration is set or removed.
                If Not AcExNeverRadioButton.Checked Then
                    Try
                        ' The picker value carries both date and time. Date.Compare against Today,
                        ' which is midnight of the current day, accepts it only when it is
                        ' strictly later. A picked date of tomorrow passes and SetExpirationTime
                        ' is called, while yesterday only shows a message and writes nothing. The
                        ' log line and the expira update after End Try run in both cases.
                        Dim CambioFecha As Date = ExDateTimePicker.Value
                        If Date.Compare(CambioFecha, Today) > 0 Then
                            SetExpirationTime(Usuario, CambioFecha)
                        Else
                            MsgBox("La fecha en la que la cuenta puede expirar debe ser por lo menos mañana")
                        End If
                    Catch ex As Exception When Date.Compare(ExDateTimePicker.Value, Date.Today) < 0 ' La fecha no puede ser anterior a hoy
                        cambiosrealizados = True
                        MsgBox("La fecha debe ser posterior a la fecha de hoy " & ex.Message)
                        cambioslog = cambioslog & vbCrLf & "Error: La fecha debe ser posterior a la fecha de hoy " & ex.Message
                        'mostramos panel account
                        GeneralPanel.Visible = False
                        AccountPanel.Dock = DockStyle.Fill
                        AccountPanel.Visible = True
                        'Ocultar otros paneles
                        ProfilePanel.Visible = False
                        ExchGneralPanel.Visible = False
                        EchMailPanel.Visible = False
                        EchGenFeaturesPanel.Visible = False
                        ExchAdvFeaturesPanel.Visible = False
                        ObjectPanel.Visible = False
                        MemberOfPanel.Visible = False
                        SecurityPanel.Visible = False
                    Catch ex As Exception 'Cualquier otro error
                        cambiosrealizados = True
                        MsgBox("Error al establecer la fecha de expiración de la cuenta del usuario " & ex.Message)
                        cambioslog = cambioslog & vbCrLf & "Error: al establecer la fecha de expiración de la cuenta del usuario " & ex.Message
                        'mostramos panel account
                        GeneralPanel.Visible = False
                        AccountPanel.Dock = DockStyle.Fill
                        AccountPanel.Visible = True
                        'Ocultar otros paneles
                        ProfilePanel.Visible = False
                        ExchGneralPanel.Visible = False
                        EchMailPanel.Visible = False
                        EchGenFeaturesPanel.Visible = False
                        ExchAdvFeaturesPanel.Visible = False
                        ObjectPanel.Visible = False
                        MemberOfPanel.Visible = False
                        SecurityPanel.Visible = False
                    End Try
                    cambioslog = cambioslog & vbCrLf & "La cuenta expira el:" & ExDateTimePicker.Value.ToString
                    ' expira now mirrors the end-of choice, so on a later click this block is
                    ' entered again only when the radio buttons disagree with it or datechange is
                    ' set.
                    expira = True

                Else
                    Try
                        ' Choosing Never removes the expiration through RemoveExpirationTime, and
                        ' expira becomes False after End Try even if the removal failed.
                        RemoveExpirationTime(Usuario)
                    Catch ex As Exception
                        cambiosrealizados = True
                        MsgBox("Error al eliminar la fecha en la que expira la cuenta " & ex.Message)
                        cambioslog = cambioslog & vbCrLf & "Error: al eliminar la fecha en la que expira la cuenta " & ex.Message
                        'mostramos panel account
                        GeneralPanel.Visible = False
                        AccountPanel.Dock = DockStyle.Fill
                        AccountPanel.Visible = True
                        'Ocultar otros paneles
                        ProfilePanel.Visible = False
                        ExchGneralPanel.Visible = False
                        EchMailPanel.Visible = False
                        EchGenFeaturesPanel.Visible = False
                        ExchAdvFeaturesPanel.Visible = False
                        ObjectPanel.Visible = False
                        MemberOfPanel.Visible = False
                        SecurityPanel.Visible = False
                    End Try
                    cambioslog = cambioslog & vbCrLf & "La cuenta no expira"
                    expira = False
                End If
            End If

            ' Item 3 of OptionsCheckedListBox is the account-disabled option, and the block runs
            ' only when its check state differs from the deshabilitada snapshot. A checked item
            ' disables through GenericClass.DisableAccount and an unchecked one enables through
            ' EnableAccount. The snapshot is updated after End Try even when the call failed.
            If Not deshabilitada = OptionsCheckedListBox.GetItemChecked(3) Then

                If OptionsCheckedListBox.GetItemChecked(3) Then 'Still checked so user should be disabled
                    Try
                        GenericClass.DisableAccount(Usuario)
                    Catch ex As Exception
                        cambiosrealizados = True
                        MsgBox("Error al deshabilitar el usuario " & ex.Message)
                        cambioslog = cambioslog & vbCrLf & "Error: al deshabilitar el usuario " & ex.Message
                        'mostramos panel account
                        GeneralPanel.Visible = False
                        AccountPanel.Dock = DockStyle.Fill
                        AccountPanel.Visible = True
                        'Ocultar otros paneles
                        ProfilePanel.Visible = False
                        ExchGneralPanel.Visible = False
                        EchMailPanel.Visible = False
                        EchGenFeaturesPanel.Visible = False
                        ExchAdvFeaturesPanel.Visible = False
                        ObjectPanel.Visible = False
                        MemberOfPanel.Visible = False
                        SecurityPanel.Visible = False
                    End Try
                    cambioslog = cambioslog & vbCrLf & "Cuenta deshabilitada"
                    deshabilitada = True
                Else
                    Try
                        EnableAccount(Usuario)
                    Catch ex As Exception
                        cambiosrealizados = True
                        MsgBox("Error al habilitar el usuario " & ex.Message)
                        cambioslog = cambioslog & vbCrLf & "Error: al habilitar el usuario " & ex.Message
                        'mostramos panel account
                        GeneralPanel.Visible = False
                        AccountPanel.Dock = DockStyle.Fill
                        AccountPanel.Visible = True
                        'Ocultar otros paneles
                        ProfilePanel.Visible = False
                        ExchGneralPanel.Visible = False
                        EchMailPanel.Visible = False
                        EchGenFeaturesPanel.Visible = False
                        ExchAdvFeaturesPanel.Visible = False
                        ObjectPanel.Visible = False
                        MemberOfPanel.Visible = False
                        SecurityPanel.Visible = False
                    End Try
                    cambioslog = cambioslog & vbCrLf & "Cuenta habilitada"
                    deshabilitada = False
                End If
            End If

            ' Item 2 is the password-never-expires option, compared with passNoexpira. Both
            ' branches hand the helpers a directory entry obtained from getUserDirectoryEntry for
            ' the current Usuario, rather than the login name used by most other writes.
            If Not OptionsCheckedListBox.GetItemChecked(2) = passNoexpira Then 'Algo ha cambiado

                If OptionsCheckedListBox.GetItemChecked(2) Then 'Not expire selected
                    Try
                        DontExpirePassword(UserClass.getUserDirectoryEntry(Usuario))
                    Catch ex As Exception
                        cambiosrealizados = True
                        MsgBox("Error al establecer que el password de la cuenta no expire " & ex.Message)
                        cambioslog = cambioslog & vbCrLf & "Error: al establecer que el password de la cuenta no expire " & ex.Message
                        'mostramos panel account
                        GeneralPanel.Visible = False
                        AccountPanel.Dock = DockStyle.Fill
                        AccountPanel.Visible = True
                        'Ocultar otros paneles
                        ProfilePanel.Visible = False
                        ExchGneralPanel.Visible = False
                        EchMailPanel.Visible = False
                        EchGenFeaturesPanel.Visible = False
                        ExchAdvFeaturesPanel.Visible = False
                        ObjectPanel.Visible = False
                        MemberOfPanel.Visible = False
                        SecurityPanel.Visible = False
                    End Try
                    cambioslog = cambioslog & vbCrLf & "password de la cuenta no expira"
                    passNoexpira = True
                Else
                    Try
                        PasswordExpires(getUserDirectoryEntry(Usuario))
                    Catch ex As Exception
                        cambiosrealizados = True
                        MsgBox("Error al establecer que el password de la cuente expire " & ex.Message)
                        cambioslog = cambioslog & vbCrLf & "Error al establecer que el password de la cuente expire " & ex.Message
                        'mostramos panel account
                        GeneralPanel.Visible = False
                        AccountPanel.Dock = DockStyle.Fill
                        AccountPanel.Visible = True
                        'Ocultar otros paneles
                        ProfilePanel.Visible = False
                        ExchGneralPanel.Visible = False
                        EchMailPanel.Visible = False
                        EchGenFeaturesPanel.Visible = False
                        ExchAdvFeaturesPanel.Visible = False
                        ObjectPanel.Visible = False
                        MemberOfPanel.Visible = False
                        SecurityPanel.Visible = False
                    End Try
                    cambioslog = cambioslog & vbCrLf & "Password de la cuenta expira"
                    passNoexpira = False
                End If
            End If

            ' Item 1 is the cannot-change-password option, compared with denychpass.
            ' DenyChangePassword and AllowPasswordDenied both receive the account's directory
            ' entry, and denychpass is flipped after End Try in either branch.
            If Not denychpass = OptionsCheckedListBox.GetItemChecked(1) Then 'Denegar el cambio de password

                If OptionsCheckedListBox.GetItemChecked(1) Then ' Not Allow
                    Try
                        DenyChangePassword(UserClass.getUserDirectoryEntry(Usuario))
                    Catch ex As Exception
                        cambiosrealizados = True
                        MsgBox("Se ha producido un error al denegar el cambio de password al usuario " & ex.Message)
                        cambioslog = cambioslog & vbCrLf & "Error: Se ha producido un error al denegar el cambio de password al usuario " & ex.Message
                        'mostramos panel account
                        GeneralPanel.Visible = False
                        AccountPanel.Dock = DockStyle.Fill
                        AccountPanel.Visible = True
                        'Ocultar otros paneles
                        ProfilePanel.Visible = False
                        ExchGneralPanel.Visible = False
                        EchMailPanel.Visible = False
                        EchGenFeaturesPanel.Visible = False
                        ExchAdvFeaturesPanel.Visible = False
                        ObjectPanel.Visible = False
                        MemberOfPanel.Visible = False
                        SecurityPanel.Visible = False
                    End Try
                    denychpass = True
                    cambioslog = cambioslog & vbCrLf & "El usuario no puede cambiar el password"
                Else
                    Try
                        AllowPasswordDenied(getUserDirectoryEntry(Usuario))
                    Catch ex As Exception
                        cambiosrealizados = True
                        MsgBox("Se ha producido un error al permitir el cambio de password al usuario " & ex.Message)
                        cambioslog = cambioslog & vbCrLf & "Error: Se ha producido un error al permitir el cambio de password al usuario " & ex.Message
                        'mostramos panel account
                        GeneralPanel.Visible = False
                        AccountPanel.Dock = DockStyle.Fill
                        AccountPanel.Visible = True
                        'Ocultar otros paneles
                        ProfilePanel.Visible = False
                        ExchGneralPanel.Visible = False
                        EchMailPanel.Visible = False
                        EchGenFeaturesPanel.Visible = False
                        ExchAdvFeaturesPanel.Visible = False
                        ObjectPanel.Visible = False
                        MemberOfPanel.Visible = False
                        SecurityPanel.Visible = False
                    End Try
                    cambioslog = cambioslog & vbCrLf & "El usuario puede cambiar el password"
                    denychpass = False
                End If
            End If

            ' Item 0 is the must-change-at-next-logon option, applied by writing pwdLastSet
            ' through SetUserPropertyInt. In Active Directory a written value of 0 forces a
            ' password change at the next logon. A value of -1 sets the attribute to the current
            ' time, which lifts that requirement.
            If Not chpassnextlog = OptionsCheckedListBox.GetItemChecked(0) Then

                If OptionsCheckedListBox.GetItemChecked(0) Then
                    Dim chpsnextlog As Long = 0
                    cambioslog = cambioslog & vbCrLf & "El usuario tiene que cambiar el password en el siguiente acceso"
                    Try
                        SetUserPropertyInt(Usuario, "pwdLastSet", chpsnextlog)
                    Catch ex As Exception
                        cambiosrealizados = True
                        MsgBox("Error al establecer que el usuario tenga que cambiar el password en el siguiente acceso " & ex.Message)
                        cambioslog = cambioslog & vbCrLf & "Error: al establecer que el usuario tenga que cambiar el password en el siguiente acceso " & ex.Message
                        'mostramos panel account
                        GeneralPanel.Visible = False
                        AccountPanel.Dock = DockStyle.Fill
                        AccountPanel.Visible = True
                        'Ocultar otros paneles
                        ProfilePanel.Visible = False
                        ExchGneralPanel.Visible = False
                        EchMailPanel.Visible = False
                        EchGenFeaturesPanel.Visible = False
                        ExchAdvFeaturesPanel.Visible = False
                        ObjectPanel.Visible = False
                        MemberOfPanel.Visible = False
                        SecurityPanel.Visible = False
                    End Try

                    chpassnextlog = True
                Else
                    ' The -1 is held in a Long to match the 0 of the other branch, so both go
                    ' through the same SetUserPropertyInt call. chpassnextlog is flipped after End
                    ' Try even if the write failed.
                    Dim chpsnextlog As Long = -1
                    cambioslog = cambioslog & vbCrLf & "El usuario no tiene que cambiar el password en el siguiente acceso"
                    Try
                        SetUserPropertyInt(Usuario, "pwdLastSet", chpsnextlog)
                    Catch ex As Exception
                        cambiosrealizados = True
                        MsgBox("Error al eliminar que el usuario tenga que cambiar el password en el siguiente acceso " & ex.Message)
                        cambioslog = cambioslog & vbCrLf & "Error: al eliminar que el usuario tenga que cambiar el password en el siguiente acceso " & ex.Message
                        'mostramos panel account
                        GeneralPanel.Visible = False
                        AccountPanel.Dock = DockStyle.Fill
                        AccountPanel.Visible = True
                        'Ocultar otros paneles
                        ProfilePanel.Visible = False
                        ExchGneralPanel.Visible = False
                        EchMailPanel.Visible = False
                        EchGenFeaturesPanel.Visible = False
                        ExchAdvFeaturesPanel.Visible = False
                        ObjectPanel.Visible = False
                        MemberOfPanel.Visible = False
                        SecurityPanel.Visible = False
                    End Try

                    chpassnextlog = False
                End If
            End If

            If Not locked = LockedCheckBox.Checked Then

                ' Unlocking is the only action here. The call happens only when the locked state
                ' changed, the checkbox is enabled and it is now clear. Checking the box never
                ' locks an account, and locked is not updated in this handler, so the snapshot
                ' keeps its old value.
                If LockedCheckBox.Enabled And Not LockedCheckBox.Checked Then
                    cambioslog = cambioslog & vbCrLf & "El usuario se ha desbloqueado"
                    Try
                        UnlockUser(Usuario)
                    Catch ex As Exception
                        cambiosrealizados = True
                        MsgBox("Error al desbloquear el usuario " & ex.Message)
                        cambioslog = cambioslog & vbCrLf & "Error: al desbloquear el usuario " & ex.Message
                        'mostramos panel account
                        GeneralPanel.Visible = False
                        AccountPanel.Dock = DockStyle.Fill
                        AccountPanel.Visible = True
                        'Ocultar otros paneles
                        ProfilePanel.Visible = False
                        ExchGneralPanel.Visible = False
                        EchMailPanel.Visible = False
                        EchGenFeaturesPanel.Visible = False
                        ExchAdvFeaturesPanel.Visible = False
                        ObjectPanel.Visible = False
                        MemberOfPanel.Visible = False
                        SecurityPanel.Visible = False
                    End Try
                End If
            End If

            'Profile Panel

            If perfilpath = True Then
                ' Profile, script and home paths are driven by change flags rather than snapshots.
                ' A non-empty path must pass AddressCheck in "local" mode before it is stored, and
                ' an empty box clears the attribute.
                If Not DirpefilTextBox.Text = "" Then

                    ' A path refused by AddressCheck is not written. The box is emptied and
                    ' perfilpath reset, so the refused text is gone and the user has to type the
                    ' path again.
                    If AddressCheck(DirpefilTextBox.Text, "local") Then
                        Try
                            SetUserProperty(Usuario, "profilePath", DirpefilTextBox.Text)
                        Catch ex As Exception When DirpefilTextBox.Text = "" 'La dirección no puede ser ""
                            cambiosrealizados = True
                            MsgBox("La dirección del perfíl no puede ser un campo vacío " & ex.Message)
                            cambioslog = cambioslog & vbCrLf & "Error: La dirección del perfíl no puede ser un campo vacío " & ex.Message
                            'mostramos panel perfil
                            GeneralPanel.Visible = False
                            ProfilePanel.Dock = DockStyle.Fill
                            AccountPanel.Visible = False
                            ProfilePanel.Visible = True
                            'Ocultar otros paneles
                            ExchGneralPanel.Visible = False
                            EchMailPanel.Visible = False
                            EchGenFeaturesPanel.Visible = False
                            ExchAdvFeaturesPanel.Visible = False
                            ObjectPanel.Visible = False
                            MemberOfPanel.Visible = False
                            SecurityPanel.Visible = False
                        Catch ex As Exception 'Cualquier otro error
                            cambiosrealizados = True
                            MsgBox("Error al asignar la dirección del perfíl " & ex.Message)
                            cambioslog = cambioslog & vbCrLf & "Error: al asignar la dirección del perfíl " & ex.Message
                            'mostramos panel perfil
                            GeneralPanel.Visible = False
                            ProfilePanel.Dock = DockStyle.Fill
                            AccountPanel.Visible = False
                            ProfilePanel.Visible = True
                            'Ocultar otros paneles
                            ExchGneralPanel.Visible = False
                            EchMailPanel.Visible = False
                            EchGenFeaturesPanel.Visible = False
                            ExchAdvFeaturesPanel.Visible = False
                            ObjectPanel.Visible = False
                            MemberOfPanel.Visible = False
                            SecurityPanel.Visible = False
                        End Try

                        cambioslog = cambioslog & vbCrLf & "Cambio en la dirección del perfíl" & DirpefilTextBox.Text
                        perfilpath = False
                    Else
                        MsgBox("La dirección del perfil no se ha asignado porque no tiene el formato adecuado")
                        DirpefilTextBox.Text = ""
                        cambioslog = cambioslog & vbCrLf & "Error: al asignar la dirección del perfíl, no tiene el formato adecuado "
                        perfilpath = False
                    End If
                Else
                    ' An emptied box clears profilePath outright, outside any local Try, and adds
                    ' no log line. An exception here goes to the outer handler.
                    ClearUserProperty(Usuario, "profilePath")
                    perfilpath = False
                End If
            End If

            ' scriptPath follows exactly the same rule as the profile path: a non-empty path is
            ' checked as "local" and then written, a refused path empties the box, and an empty
            ' box clears the attribute. The flag is reset in every branch.
            If scriptpath = True Then

                If Not scriptdirTextBox.Text = "" Then
                    If AddressCheck(scriptdirTextBox.Text, "local") Then
                        Try
                            SetUserProperty(Usuario, "scriptPath", scriptdirTextBox.Text)
                        Catch ex As Exception When scriptdirTextBox.Text = "" 'La dirección no puede ser ""
                            cambiosrealizados = True
                            MsgBox("La dirección del script no puede ser un campo vacío " & ex.Message)
                            cambioslog = cambioslog & vbCrLf & "Error: La dirección del script no puede ser un campo vacío " & ex.Message
                            'mostramos panel perfil
                            GeneralPanel.Visible = False
                            ProfilePanel.Dock = DockStyle.Fill
                            AccountPanel.Visible = False
                            ProfilePanel.Visible = True
                            'Ocultar otros paneles
                            ExchGneralPanel.Visible = False
                            EchMailPanel.Visible = False
                            EchGenFeaturesPanel.Visible = False
                            ExchAdvFeaturesPanel.Visible = False
                            ObjectPanel.Visible = False
                            MemberOfPanel.Visible = False
                            SecurityPanel.Visible = False
                        Catch ex As Exception 'Cualquier otro error
                            cambiosrealizados = True
                            MsgBox("Error al asignar la dirección del perfíl " & ex.Message)
                            cambioslog = cambioslog & vbCrLf & "Error al asignar la dirección del perfíl " & ex.Message
                            'mostramos panel perfil
                            GeneralPanel.Visible = False
                            ProfilePanel.Dock = DockStyle.Fill
                            AccountPanel.Visible = False
                            ProfilePanel.Visible = True
                            'Ocultar otros paneles
                            ExchGneralPanel.Visible = False
                            EchMailPanel.Visible = False
                            EchGenFeaturesPanel.Visible = False
                            ExchAdvFeaturesPanel.Visible = False
                            ObjectPanel.Visible = False
                            MemberOfPanel.Visible = False
                            SecurityPanel.Visible = False
                        End Try

                        cambioslog = cambioslog & vbCrLf & "Cambio en la dirección del script" & scriptdirTextBox.Text
                        scriptpath = False
                    Else
                        MsgBox("La dirección del script de logon no se ha asignado porque no tiene el formato adecuado")
                        scriptdirTextBox.Text = ""
                        scriptpath = False
                        cambioslog = cambioslog & vbCrLf & "Error: al asignar la dirección del script de logon, no tiene el formato adecuado "
                    End If
                Else
                    ClearUserProperty(Usuario, "scriptPath")
                    scriptpath = False
                End If
            End If

            ' Either home flag triggers the whole home section. It handles the local path box,
            ' then the connected-drive boxes, then, if both boxes are empty, clears the home
            ' settings. Both flags are reset at the end of the section whatever happened inside
            ' it.
            If Hlocpath = True Or HConnectPath = True Then
                Dim homeRechazada As Boolean = False

                If Not HlocPathTextBox.Text = "" Then
                    If AddressCheck(HlocPathTextBox.Text, "local") Then
                        cambioslog = cambioslog & vbCrLf & "Cambio en la dirección del directorio home" & HlocPathTextBox.Text
                        Try
                            ' A local home is a path with no mapped drive, so homeDrive is cleared
                            ' right after homeDirectory is set. If the set throws, the clear is
                            ' skipped and homeDrive keeps its previous value.
                            SetUserProperty(Usuario, "homeDirectory", HlocPathTextBox.Text)
                            ClearUserProperty(Usuario, "homeDrive")
                        Catch ex As Exception When HlocPathTextBox.Text = "" 'La dirección no puede ser ""
                            cambiosrealizados = True
                            MsgBox("La dirección del script no puede ser un campo vacío " & ex.Message)
                            cambioslog = cambioslog & vbCrLf & "Error: La dirección del script no puede ser un campo vacío " & ex.Message
                            'mostramos panel perfil
                            GeneralPanel.Visible = False
                            ProfilePanel.Dock = DockStyle.Fill
                            AccountPanel.Visible = False
                            ProfilePanel.Visible = True
                            'Ocultar otros paneles
                            ExchGneralPanel.Visible = False
                            EchMailPanel.Visible = False
                            EchGenFeaturesPanel.Visible = False
                            ExchAdvFeaturesPanel.Visible = False
                            ObjectPanel.Visible = False
                            MemberOfPanel.Visible = False
                            SecurityPanel.Visible = False
                        Catch ex As Exception 'Cualquier otro error
                            cambiosrealizados = True
                            MsgBox("Error al asignar la dirección del perfíl " & ex.Message)
                            cambioslog = cambioslog & vbCrLf & "Error: al asignar la dirección del perfíl " & ex.Message
                            'mostramos panel perfil
                            GeneralPanel.Visible = False
                            ProfilePanel.Dock = DockStyle.Fill
                            AccountPanel.Visible = False
                            ProfilePanel.Visible = True
                            'Ocultar otros paneles
                            ExchGneralPanel.Visible = False
                            EchMailPanel.Visible = False
                            EchGenFeaturesPanel.Visible = False
                            ExchAdvFeaturesPanel.Visible = False
                            ObjectPanel.Visible = False
                            MemberOfPanel.Visible = False
                            SecurityPanel.Visible = False
                        End Try
                        Hlocpath = False
                    Else
                        MsgBox("La dirección de la Home no se ha asignado porque no tiene el formato adecuado")
                        HlocPathTextBox.Text = ""
                        homeRechazada = True
                        Hlocpath = False
                        cambioslog = cambioslog & vbCrLf & "Error: al asignar la dirección de la Home, no tiene el formato adecuado "
                    End If
                Else
                    Hlocpath = False
                End If

                ' The connected home uses TextBox3 for the network path and HConnComboBox1 for the
                ' drive. The format check runs on the drive text joined to the path in "shared"
                ' mode, while only TextBox3 is stored in homeDirectory. When both the local box
                ' and TextBox3 hold text, this write comes second, so its value is the one left in
                ' homeDirectory.
                If Not TextBox3.Text = "" Then
                    If AddressCheck(HConnComboBox1.Text & TextBox3.Text, "shared") Then
                        cambioslog = cambioslog & vbCrLf & "Cambio en la dirección del directorio home" & TextBox3.Text
                        Try
                            SetUserProperty(Usuario, "homeDirectory", TextBox3.Text)
                        Catch ex As Exception When TextBox3.Text = "" 'El nombre no puede ser ""
                            cambiosrealizados = True
                            MsgBox("La dirección de la home no puede ser un campo vacío " & ex.Message)
                            cambioslog = cambioslog & vbCrLf & "Error: La dirección de la home no puede ser un campo vacío " & ex.Message
                            'mostramos panel perfil
                            GeneralPanel.Visible = False
                            ProfilePanel.Dock = DockStyle.Fill
                            AccountPanel.Visible = False
                            ProfilePanel.Visible = True
                            'Ocultar otros paneles
                            ExchGneralPanel.Visible = False
                            EchMailPanel.Visible = False
                            EchGenFeaturesPanel.Visible = False
                            ExchAdvFeaturesPanel.Visible = False
                            ObjectPanel.Visible = False
                            MemberOfPanel.Visible = False
                            SecurityPanel.Visible = False
                        Catch ex As Exception
                            MsgBox("Error al asignar la dirección de la home " & ex.Message)
                            cambioslog = cambioslog & vbCrLf & "Error: al asignar la dirección de la home " & ex.Message
                            cambiosrealizados = True
                            GeneralPanel.Visible = False
                            ProfilePanel.Dock = DockStyle.Fill
                            AccountPanel.Visible = False
                            ProfilePanel.Visible = True
                            'Ocultar otros paneles
                            ExchGneralPanel.Visible = False
                            EchMailPanel.Visible = False
                            EchGenFeaturesPanel.Visible = False
                            ExchAdvFeaturesPanel.Visible = False
                            ObjectPanel.Visible = False
                            MemberOfPanel.Visible = False
                            SecurityPanel.Visible = False
                        End Try

                        Try
                            ' An empty drive choice stops before homeDrive is written, but after
                            ' homeDirectory was already set above. The user is asked to pick a
                            ' drive, and cambiosrealizados keeps the form open; no log line is
                            ' added for this case.
                            If HConnComboBox1.Text = "" Then
                                MsgBox("Elija la unidad que conectar")
                                cambiosrealizados = True
                            Else
                                UserClass.SetUserProperty(Usuario, "homeDrive", HConnComboBox1.Text)
                                ' isDirectory is tested on the drive text plus the path. A missing
                                ' folder only produces a warning: the account has already been
                                ' updated, and the folder has to be created by hand.
                                If Not isDirectory(HConnComboBox1.Text & TextBox3.Text) Then
                                    MsgBox("La dirección a la que se quiere asignar la dirección home no existe, no obstante, la cuenta de usuario se ha actualizado y la dirección se deberá crear de manera manual")
                                End If
                            End If

                        Catch ex As Exception When HConnComboBox1.Text = "" 'El nombre de la unidad no puede ser ""
                            cambiosrealizados = True
                            MsgBox("La unidad de la home no puede ser un campo vacío " & ex.Message)
                            cambioslog = cambioslog & vbCrLf & "Error: La unidad de la home no puede ser un campo vacío " & ex.Message
                            'mostramos panel perfil
                            GeneralPanel.Visible = False
                            ProfilePanel.Dock = DockStyle.Fill
                            AccountPanel.Visible = False
                            ProfilePanel.Visible = True
                            'Ocultar otros paneles
                            ExchGneralPanel.Visible = False
                            EchMailPanel.Visible = False
                            EchGenFeaturesPanel.Visible = False
                            ExchAdvFeaturesPanel.Visible = False
                            ObjectPanel.Visible = False
                            MemberOfPanel.Visible = False
                            SecurityPanel.Visible = False
                        Catch ex As Exception 'Cualquier otro error
                            cambiosrealizados = True
                            MsgBox("Error al asignar la unidad de la home " & ex.Message)
                            cambioslog = cambioslog & vbCrLf & "Error: al asignar la unidad de la home " & ex.Message
                            'mostramos panel perfil
                            GeneralPanel.Visible = False
                            ProfilePanel.Dock = DockStyle.Fill
                            AccountPanel.Visible = False
                            ProfilePanel.Visible = True
                            'Ocultar otros paneles
                            ExchGneralPanel.Visible = False
                            EchMailPanel.Visible = False
                            EchGenFeaturesPanel.Visible = False
                            ExchAdvFeaturesPanel.Visible = False
                            ObjectPanel.Visible = False
                            MemberOfPanel.Visible = False
                            SecurityPanel.Visible = False
                        End Try

                    Else
                        MsgBox("La dirección de la Home no se ha asignado porque no tiene el formato adecuado")
                        TextBox3.Text = ""
                        homeRechazada = True
                        HConnectPath = False
                        cambioslog = cambioslog & vbCrLf & "Error: al asignar la dirección de la Home, no tiene el formato adecuado "
                    End If
                Else
                    HConnectPath = False
                End If

                ' When both home boxes are empty, homeDirectory and homeDrive are both cleared. A
                ' path refused above empties its box but keeps the stored home.
                If TextBox3.Text = "" And HlocPathTextBox.Text = "" And Not homeRechazada Then
                    cambioslog = cambioslog & vbCrLf & "Borrada la dirección del directorio home"
                    Try
                        ClearUserProperty(Usuario, "homeDirectory")
                        ClearUserProperty(Usuario, "homeDrive")
                    Catch ex As Exception 'Cualquier otro error
                        cambiosrealizados = True
                        MsgBox("Error al asignar la dirección de la home " & ex.Message)
                        cambioslog = cambioslog & vbCrLf & "Error: al asignar la dirección de la home " & ex.Message
                        'mostramos panel perfil
                        GeneralPanel.Visible = False
                        ProfilePanel.Dock = DockStyle.Fill
                        AccountPanel.Visible = False
                        ProfilePanel.Visible = True
                        'Ocultar otros paneles
                        ExchGneralPanel.Visible = False
                        EchMailPanel.Visible = False
                        EchGenFeaturesPanel.Visible = False
                        ExchAdvFeaturesPanel.Visible = False
                        ObjectPanel.Visible = False
                        MemberOfPanel.Visible = False
                        SecurityPanel.Visible = False
                    End Try

                End If
                ' Resetting both flags here, rather than only after a success, means a failed home
                ' write is not retried on the next click unless something sets a flag again.
                HConnectPath = False
                Hlocpath = False

            End If

            'Exchange General Panel
            If Not aliasEx = AliasTextBox.Text Then

                ' mailNickName is written when the alias changed and is non-empty, and cleared
                ' when the box is emptied. The clear runs outside any local Try, and the aliasEx
                ' snapshot is not updated in this handler.
                If Not AliasTextBox.Text = "" Then
                    cambioslog = cambioslog & vbCrLf & "Cambio en el nick del correo" & AliasTextBox.Text
                    Try
                        SetUserProperty(Usuario, "mailNickName", AliasTextBox.Text)

                    Catch ex As Exception When AliasTextBox.Text = "" 'El nick no puede ser ""
                        cambiosrealizados = True
                        MsgBox("El nick del mail no puede ser un campo vacío " & ex.Message)
                        cambioslog = cambioslog & vbCrLf & "Error: El nick del mail no puede ser un campo vacío " & ex.Message
                        'Mostrar Panel Exchange General 
                        GeneralPanel.Visible = False
                        ExchGneralPanel.Dock = DockStyle.Fill
                        AccountPanel.Visible = False
                        ProfilePanel.Visible = False
                        ExchGneralPanel.Visible = True
                        EchMailPanel.Visible = False
                        EchGenFeaturesPanel.Visible = False
                        ExchAdvFeaturesPanel.Visible = False
                        ObjectPanel.Visible = False
                        MemberOfPanel.Visible = False
                        SecurityPanel.Visible = False
                    Catch ex As Exception 'Cualquier otro error
                        cambiosrealizados = True
                        MsgBox("Error al asignar el nick del mail " & ex.Message)
                        cambioslog = cambioslog & vbCrLf & "Error: al asignar el nick del mail " & ex.Message
                        'Mostrar Panel Exchange General 
                        GeneralPanel.Visible = False
                        ExchGneralPanel.Dock = DockStyle.Fill
                        AccountPanel.Visible = False
                        ProfilePanel.Visible = False
                        ExchGneralPanel.Visible = True
                        EchMailPanel.Visible = False
                        EchGenFeaturesPanel.Visible = False
                        ExchAdvFeaturesPanel.Visible = False
                        ObjectPanel.Visible = False
                        MemberOfPanel.Visible = False
                        SecurityPanel.Visible = False
                    End Try

                Else
                    ClearUserProperty(Usuario, "mailNickName")
                End If
            End If

            ' Rebuilds proxyAddresses from scratch. The existing values are read, the attribute is
            ' cleared, the non-SMTP entries are put back first, and then every address in
            ' emailListView is appended with an SMTP or smtp prefix. SMTPCount is the running
            ' insert position shared by both loops, so the final order is the kept non-SMTP
            ' entries followed by the list view addresses in display order.
            If emaillistchange = True Then
                Dim SMTPCount = 0

                ' Read before the clear below. Reversing the two calls would lose every non-SMTP
                ' address, since they are restored only from this copy.
                Dim ProxyAddresses As Object() = GetUserPropertyObject(Usuario, "proxyAddresses")

                Try
                    ClearUserProperty(Usuario, "proxyAddresses")
                Catch ex As Exception
                    cambiosrealizados = True
                    MsgBox("Error al eliminar las cuentas de correo del usuario para agregar las nuevas " & ex.Message)
                    cambioslog = cambioslog & vbCrLf & "Error: al eliminar las cuentas de correo del usuario para agregar las nuevas " & ex.Message
                    'Mostrar Panel Exchange Mail
                    GeneralPanel.Visible = False
                    EchMailPanel.Dock = DockStyle.Fill
                    AccountPanel.Visible = False
                    ProfilePanel.Visible = False
                    ExchGneralPanel.Visible = False
                    EchMailPanel.Visible = True
                    EchGenFeaturesPanel.Visible = False
                    ExchAdvFeaturesPanel.Visible = False
                    ObjectPanel.Visible = False
                    MemberOfPanel.Visible = False
                    SecurityPanel.Visible = False
                End Try

                cambioslog = cambioslog & vbCrLf & "Cambio en las direcciones de correo"

                For M = 0 To ProxyAddresses.Length - 1
                    ' The prefix is the text before the first colon, compared exactly with the two
                    ' spellings "smtp" and "SMTP". Primary and secondary SMTP entries are both
                    ' dropped here because the list view supplies them again. For example, an
                    ' entry "SIP:x" is re-inserted while "smtp:x" is skipped. ProxyAddresses is an
                    ' Object array, so Split is a late-bound call on each element.
                    If Not ProxyAddresses(M).split(":")(0) = "smtp" And Not ProxyAddresses(M).split(":")(0) = "SMTP" Then
                        Try
                            SetUserPropertyInsert(Usuario, "proxyAddresses", ProxyAddresses(M), SMTPCount)
                        Catch ex As Exception When ProxyAddresses(M) = "" 'El nombre no puede ser ""
                            cambiosrealizados = True
                            MsgBox("Error, El mail no smtp de la posición " & M & "es un string vacio" & ex.Message)
                            cambioslog = cambioslog & vbCrLf & "Error: El mail no smtp de la posición " & M & "es un string vacio" & ex.Message
                            'Mostrar Panel Exchange Mail
                            GeneralPanel.Visible = False
                            EchMailPanel.Dock = DockStyle.Fill
                            AccountPanel.Visible = False
                            ProfilePanel.Visible = False
                            ExchGneralPanel.Visible = False
                            EchMailPanel.Visible = True
                            EchGenFeaturesPanel.Visible = False
                            ExchAdvFeaturesPanel.Visible = False
                            ObjectPanel.Visible = False
                            MemberOfPanel.Visible = False
                            SecurityPanel.Visible = False
                        Catch ex As Exception 'Cualquier otro error
                            cambiosrealizados = True
                            MsgBox("Error al insertar el mail no smtp de la posición " & M & ex.Message)
                            cambioslog = cambioslog & vbCrLf & "Error: al insertar el mail no smtp de la posición " & M & ex.Message
                            'Mostrar Panel Exchange Mail
                            GeneralPanel.Visible = False
                            EchMailPanel.Dock = DockStyle.Fill
                            AccountPanel.Visible = False
                            ProfilePanel.Visible = False
                            ExchGneralPanel.Visible = False
                            EchMailPanel.Visible = True
                            EchGenFeaturesPanel.Visible = False
                            ExchAdvFeaturesPanel.Visible = False
                            ObjectPanel.Visible = False
                            MemberOfPanel.Visible = False
                            SecurityPanel.Visible = False
                        End Try
                        ' SMTPCount advances even when the insert threw, so positions follow the
                        ' number of attempts rather than the number of successful inserts.
                        SMTPCount = SMTPCount + 1
                    End If
                Next


                emailListView.Refresh()

                ' Every row of the list view is logged with its index before it is written, so the
                ' log lists the intended addresses even when an insert fails.
                For m = 0 To emailListView.Items.Count - 1
                    cambioslog = cambioslog & vbCrLf & "dirección de correo" & m & ":" & emailListView.Items.Item(m).Text

                    ' ForeColor marks each row's role. MediumTurquoise is the primary address: it
                    ' is stored with the uppercase "SMTP:" prefix and copied to the mail attribute
                    ' and emailTextBox. Black and any other color are stored as secondary "smtp:"
                    ' entries; the uppercase prefix is what marks the primary address in
                    ' proxyAddresses.
                    If emailListView.Items(m).ForeColor = Color.MediumTurquoise Then
                        Try
                            SetUserPropertyInsert(Usuario, "proxyAddresses", "SMTP:" & emailListView.Items.Item(m).Text, SMTPCount)
                        Catch ex As Exception When emailListView.Items.Item(m).Text = "" 'El primer smtp puede ser ""
                            cambiosrealizados = True
                            MsgBox("Error, El mail smtp primario de la posición " & m & "es un string vacio" & ex.Message)
                            cambioslog = cambioslog & vbCrLf & "Error: El mail smtp primario de la posición " & m & "es un string vacio" & ex.Message
                            'Mostrar Panel Exchange Mail
                            GeneralPanel.Visible = False
                            EchMailPanel.Dock = DockStyle.Fill
                            AccountPanel.Visible = False
                            ProfilePanel.Visible = False
                            ExchGneralPanel.Visible = False
                            EchMailPanel.Visible = True
                            EchGenFeaturesPanel.Visible = False
                            ExchAdvFeaturesPanel.Visible = False
                            ObjectPanel.Visible = False
                            MemberOfPanel.Visible = False
                            SecurityPanel.Visible = False
                        Catch ex As Exception 'Cualquier otro error
                            cambiosrealizados = True
                            MsgBox("Error al insertar el mail smtp primario de la posición " & m & ex.Message)
                            cambioslog = cambioslog & vbCrLf & "Error: al insertar el mail smtp primario de la posición " & m & ex.Message
                            'Mostrar Panel Exchange Mail
                            GeneralPanel.Visible = False
                            EchMailPanel.Dock = DockStyle.Fill
                            AccountPanel.Visible = False
                            ProfilePanel.Visible = False
                            ExchGneralPanel.Visible = False
                            EchMailPanel.Visible = True
                            EchGenFeaturesPanel.Visible = False
                            ExchAdvFeaturesPanel.Visible = False
                            ObjectPanel.Visible = False
                            MemberOfPanel.Visible = False
                            SecurityPanel.Visible = False
                        End Try
                        ' Copying the primary address into emailTextBox and the mail attribute
                        ' keeps them in step with proxyAddresses. This runs after the
                        ' General-panel email write, so when both changed, the list view's primary
                        ' address is the one that remains. If two rows are turquoise, each is
                        ' written in turn and the later one is left in mail.
                        emailTextBox.Text = emailListView.Items.Item(m).Text

                        Try
                            SetUserProperty(Usuario, "mail", emailTextBox.Text)

                        Catch ex As Exception When emailListView.Items.Item(m).Text = "" 'El primer smtp puede ser ""
                            cambiosrealizados = True
                            MsgBox("Error, al actualizar el mail primario en el atributo mail con el mail smtp primario de la posición " & m & "es un string vacio" & ex.Message)
                            cambioslog = cambioslog & vbCrLf & "Error: al actualizar el mail primario en el atributo mail con el mail smtp primario de la posición " & m & "es un string vacio" & ex.Message
                            'Mostrar Panel Exchange Mail
                            GeneralPanel.Visible = False
                            EchMailPanel.Dock = DockStyle.Fill
                            AccountPanel.Visible = False
                            ProfilePanel.Visible = False
                            ExchGneralPanel.Visible = False
                            EchMailPanel.Visible = True
                            EchGenFeaturesPanel.Visible = False
                            ExchAdvFeaturesPanel.Visible = False
                            ObjectPanel.Visible = False
                            MemberOfPanel.Visible = False
                            SecurityPanel.Visible = False
                        Catch ex As Exception 'Cualquier otro error
                            cambiosrealizados = True
                            MsgBox("Error, al actualizar el mail primario en el atributo mail con el mail smtp primario de la posición " & m & "es un string vacio" & ex.Message)
                            cambioslog = cambioslog & vbCrLf & "Error: al actualizar el mail primario en el atributo mail con el mail smtp primario de la posición " & m & "es un string vacio" & ex.Message
                            'Mostrar Panel Exchange Mail
                            GeneralPanel.Visible = False
                            EchMailPanel.Dock = DockStyle.Fill
                            AccountPanel.Visible = False
                            ProfilePanel.Visible = False
                            ExchGneralPanel.Visible = False
                            EchMailPanel.Visible = True
                            EchGenFeaturesPanel.Visible = False
                            ExchAdvFeaturesPanel.Visible = False
                            ObjectPanel.Visible = False
                            MemberOfPanel.Visible = False
                            SecurityPanel.Visible = False
                        End Try
                        SMTPCount = SMTPCount + 1
                    Else
                        ' Black rows and rows of any other color both take the same "smtp:"
                        ' insert, in two separate branches.
                        If emailListView.Items(m).ForeColor = Color.Black Then
                            Try
                                SetUserPropertyInsert(Usuario, "proxyAddresses", "smtp:" & emailListView.Items.Item(m).Text, SMTPCount)

                            Catch ex As Exception When emailListView.Items.Item(m).Text = "" 'El smtp puede pasar a secundario
                                cambiosrealizados = True
                                MsgBox("Error, El mail smtp de la posición " & m & "es un string vacio" & ex.Message)
                                cambioslog = cambioslog & vbCrLf & "Error: El mail smtp de la posición " & m & "es un string vacio" & ex.Message
                                'Mostrar Panel Exchange Mail
                                GeneralPanel.Visible = False
                                EchMailPanel.Dock = DockStyle.Fill
                                AccountPanel.Visible = False
                                ProfilePanel.Visible = False
                                ExchGneralPanel.Visible = False
                                EchMailPanel.Visible = True
                                EchGenFeaturesPanel.Visible = False
                                ExchAdvFeaturesPanel.Visible = False
                                ObjectPanel.Visible = False
                                MemberOfPanel.Visible = False
                                SecurityPanel.Visible = False
                            Catch ex As Exception 'Cualquier otro error
                                cambiosrealizados = True
                                MsgBox("Error al insertar el mail smtp de la posición " & m & ex.Message)
                                cambioslog = cambioslog & vbCrLf & "Error: al insertar el mail smtp de la posición " & m & ex.Message
                                'Mostrar Panel Exchange Mail
                                GeneralPanel.Visible = False
                                EchMailPanel.Dock = DockStyle.Fill
                                AccountPanel.Visible = False
                                ProfilePanel.Visible = False
                                ExchGneralPanel.Visible = False
                                EchMailPanel.Visible = True
                                EchGenFeaturesPanel.Visible = False
                                ExchAdvFeaturesPanel.Visible = False
                                ObjectPanel.Visible = False
                                MemberOfPanel.Visible = False
                                SecurityPanel.Visible = False
                            End Try
                            SMTPCount = SMTPCount + 1

                        Else

                            Try
                                SetUserPropertyInsert(Usuario, "proxyAddresses", "smtp:" & emailListView.Items.Item(m).Text, SMTPCount)

                            Catch ex As Exception When emailListView.Items.Item(m).Text = "" 'El email nuevo puede estar vacio
                                cambiosrealizados = True
                                MsgBox("Error, El mail smtp de la posición " & m & "es un string vacio" & ex.Message)
                                cambioslog = cambioslog & vbCrLf & "Error: El mail smtp de la posición " & m & "es un string vacio" & ex.Message
                                'Mostrar Panel Exchange Mail
                                GeneralPanel.Visible = False
                                EchMailPanel.Dock = DockStyle.Fill
                                AccountPanel.Visible = False
                                ProfilePanel.Visible = False
                                ExchGneralPanel.Visible = False
                                EchMailPanel.Visible = True
                                EchGenFeaturesPanel.Visible = False
                                ExchAdvFeaturesPanel.Visible = False
                                ObjectPanel.Visible = False
                                MemberOfPanel.Visible = False
                                SecurityPanel.Visible = False
                            Catch ex As Exception 'Cualquier otro error
                                cambiosrealizados = True
                                MsgBox("Error al insertar el mail smtp de la posición " & m & ex.Message)
                                cambioslog = cambioslog & vbCrLf & "Error: al insertar el mail smtp de la posición " & m & ex.Message
                                'Mostrar Panel Exchange Mail
                                GeneralPanel.Visible = False
                                EchMailPanel.Dock = DockStyle.Fill
                                AccountPanel.Visible = False
                                ProfilePanel.Visible = False
                                ExchGneralPanel.Visible = False
                                EchMailPanel.Visible = True
                                EchGenFeaturesPanel.Visible = False
                                ExchAdvFeaturesPanel.Visible = False
                                ObjectPanel.Visible = False
                                MemberOfPanel.Visible = False
                                SecurityPanel.Visible = False
                            End Try
                            SMTPCount = SMTPCount + 1
                        End If
                    End If
                Next m

                ' Reset only after the whole list has been written, including any failed inserts,
                ' so the next click does not rebuild proxyAddresses unless the list is edited
                ' again.
                emaillistchange = False
            End If

            ' Runs when any Exchange feature changed. It rewrites two things from
            ' ExchFeaturesListView: the msExchOmaAdminWirelessEnable number, from rows 1 to 3, and
            ' the three protocolSettings entries, from rows 5, 6 and 7. The row text is compared
            ' exactly with "Enabled", so any other text, including a different letter case, counts
            ' as disabled.
            If ExchOpGchange = True Then

                cambioslog = cambioslog & vbCrLf & "opciones Exchange"


                'Exchange Mail Panel

                '********************************************************************
                Dim servmoviles As String = ""
                ' ReDim with an upper bound of 3 gives indices 0 to 3. The loop fills 0 to 2, and
                ' the selection below reads only those three.
                Dim Protocolos As Integer()
                ReDim Protocolos(3)

                ' Row p goes to slot p-1, holding 0 for an enabled service and 1 for anything
                ' else.
                For p = 1 To 3

                    If ExchFeaturesListView.Items(p).SubItems(1).Text = "Enabled" Then 'El valor p-1 del vector Protocolos() es igual a 0 si están habilitados
                        Protocolos(p - 1) = 0
                    Else
                        Protocolos(p - 1) = 1
                    End If

                Next p
                'Protocolos(0) - WebMail
                'Protocolos(1) - ActiveSync
                'Protocolos(2) - Portable BlackBerry

                cambioslog = cambioslog & vbCrLf & "cambios en los servicios Móviles"


                ' The eight If blocks map the three slots to a value from 0 to 7, where a slot
                ' holding 1 adds 2 for slot 0, 4 for slot 1 and 1 for slot 2. For example, slot 0
                ' = 1, slot 1 = 0 and slot 2 = 1 give 2 + 1 = 3, and all three enabled give 0.
                ' Since each slot is 0 or 1, exactly one block matches.
                If Protocolos(0) = 0 And Protocolos(1) = 0 And Protocolos(2) = 0 Then
                    Try
                        SetUserPropertyInt(Usuario, "msExchOmaAdminWirelessEnable", 0)
                    Catch ex As Exception
                        MsgBox("Error al establecer los servicios móviles" & ex.Message)
                        cambioslog = cambioslog & vbCrLf & "Error: al establecer los servicios móviles" & ex.Message
                        cambiosrealizados = True
                        GeneralPanel.Visible = False
                        EchGenFeaturesPanel.Dock = DockStyle.Fill
                        AccountPanel.Visible = False
                        ProfilePanel.Visible = False
                        ExchGneralPanel.Visible = False
                        EchMailPanel.Visible = False
                        EchGenFeaturesPanel.Visible = True
                        ExchAdvFeaturesPanel.Visible = False
                        ObjectPanel.Visible = False
                        MemberOfPanel.Visible = False
                        SecurityPanel.Visible = False
                    End Try
                End If

                ' Only slot 2 is 1, so the value is 1.
                If Protocolos(0) = 0 And Protocolos(1) = 0 And Protocolos(2) = 1 Then
                    Try
                        SetUserPropertyInt(Usuario, "msExchOmaAdminWirelessEnable", 1)
                    Catch ex As Exception
                        MsgBox("Error al establecer los servicios móviles" & ex.Message)
                        cambioslog = cambioslog & vbCrLf & "Error: al establecer los servicios móviles" & ex.Message
                        cambiosrealizados = True
                        GeneralPanel.Visible = False
                        EchGenFeaturesPanel.Dock = DockStyle.Fill
                        AccountPanel.Visible = False
                        ProfilePanel.Visible = False
                        ExchGneralPanel.Visible = False
                        EchMailPanel.Visible = False
                        EchGenFeaturesPanel.Visible = True
                        ExchAdvFeaturesPanel.Visible = False
                        ObjectPanel.Visible = False
                        MemberOfPanel.Visible = False
                        SecurityPanel.Visible = False
                    End Try
                End If

                ' Only slot 0 is 1, so the value is 2.
                If Protocolos(0) = 1 And Protocolos(1) = 0 And Protocolos(2) = 0 Then
                    Try
                        SetUserPropertyInt(Usuario, "msExchOmaAdminWirelessEnable", 2)
                    Catch ex As Exception
                        MsgBox("Error al establecer los servicios móviles" & ex.Message)
                        cambioslog = cambioslog & vbCrLf & "Error: al establecer los servicios móviles" & ex.Message
                        cambiosrealizados = True
                        GeneralPanel.Visible = False
                        EchGenFeaturesPanel.Dock = DockStyle.Fill
                        AccountPanel.Visible = False
                        ProfilePanel.Visible = False
                        ExchGneralPanel.Visible = False
                        EchMailPanel.Visible = False
                        EchGenFeaturesPanel.Visible = True
                        ExchAdvFeaturesPanel.Visible = False
                        ObjectPanel.Visible = False
                        MemberOfPanel.Visible = False
                        SecurityPanel.Visible = False
                    End Try
                End If

                If Protocolos(0) = 1 And Protocolos(1) = 0 And Protocolos(2) = 1 Then
                    Try
                        SetUserPropertyInt(Usuario, "msExchOmaAdminWirelessEnable", 3)
                    Catch ex As Exception
                        MsgBox("Error al establecer los servicios móviles" & ex.Message)
                        cambioslog = cambioslog & vbCrLf & "Error: al establecer los servicios móviles" & ex.Message
                        cambiosrealizados = True
                        GeneralPanel.Visible = False
                        EchGenFeaturesPanel.Dock = DockStyle.Fill
                        AccountPanel.Visible = False
                        ProfilePanel.Visible = False
                        ExchGneralPanel.Visible = False
                        EchMailPanel.Visible = False
                        EchGenFeaturesPanel.Visible = True
                        ExchAdvFeaturesPanel.Visible = False
                        ObjectPanel.Visible = False
                        MemberOfPanel.Visible = False
                        SecurityPanel.Visible = False
                    End Try
                End If

                ' Only slot 1 is 1, so the value is 4.
                If Protocolos(0) = 0 And Protocolos(1) = 1 And Protocolos(2) = 0 Then
                    Try
                        SetUserPropertyInt(Usuario, "msExchOmaAdminWirelessEnable", 4)
                    Catch ex As Exception
                        MsgBox("Error al establecer los servicios móviles" & ex.Message)
                        cambioslog = cambioslog & vbCrLf & "Error: al establecer los servicios móviles" & ex.Message
                        cambiosrealizados = True
                        GeneralPanel.Visible = False
                        EchGenFeaturesPanel.Dock = DockStyle.Fill
                        AccountPanel.Visible = False
                        ProfilePanel.Visible = False
                        ExchGneralPanel.Visible = False
                        EchMailPanel.Visible = False
                        EchGenFeaturesPanel.Visible = True
                        ExchAdvFeaturesPanel.Visible = False
                        ObjectPanel.Visible = False
                        MemberOfPanel.Visible = False
                        SecurityPanel.Visible = False
                    End Try
                End If

                If Protocolos(0) = 0 And Protocolos(1) = 1 And Protocolos(2) = 1 Then
                    Try
                        SetUserPropertyInt(Usuario, "msExchOmaAdminWirelessEnable", 5)
                    Catch ex As Exception
                        MsgBox("Error al establecer los servicios móviles" & ex.Message)
                        cambioslog = cambioslog & vbCrLf & "Error: al establecer los servicios móviles" & ex.Message
                        cambiosrealizados = True
                        GeneralPanel.Visible = False
                        EchGenFeaturesPanel.Dock = DockStyle.Fill
                        AccountPanel.Visible = False
                        ProfilePanel.Visible = False
                        ExchGneralPanel.Visible = False
                        EchMailPanel.Visible = False
                        EchGenFeaturesPanel.Visible = True
                        ExchAdvFeaturesPanel.Visible = False
                        ObjectPanel.Visible = False
                        MemberOfPanel.Visible = False
                        SecurityPanel.Visible = False
                    End Try
                End If

                If Protocolos(0) = 1 And Protocolos(1) = 1 And Protocolos(2) = 0 Then
                    Try
                        SetUserPropertyInt(Usuario, "msExchOmaAdminWirelessEnable", 6)
                    Catch ex As Exception
                        MsgBox("Error al establecer los servicios móviles" & ex.Message)
                        cambioslog = cambioslog & vbCrLf & "Error: al establecer los servicios móviles" & ex.Message
                        cambiosrealizados = True
                        GeneralPanel.Visible = False
                        EchGenFeaturesPanel.Dock = DockStyle.Fill
                        AccountPanel.Visible = False
                        ProfilePanel.Visible = False
                        ExchGneralPanel.Visible = False
                        EchMailPanel.Visible = False
                        EchGenFeaturesPanel.Visible = True
                        ExchAdvFeaturesPanel.Visible = False
                        ObjectPanel.Visible = False
                        MemberOfPanel.Visible = False
                        SecurityPanel.Visible = False
                    End Try
                End If

                ' All three slots are 1, so the value is 2 + 4 + 1 = 7.
                If Protocolos(0) = 1 And Protocolos(1) = 1 And Protocolos(2) = 1 Then
                    Try
                        SetUserPropertyInt(Usuario, "msExchOmaAdminWirelessEnable", 7)
                    Catch ex As Exception
                        MsgBox("Error al establecer los servicios móviles" & ex.Message)
                        cambioslog = cambioslog & vbCrLf & "Error: al establecer los servicios móviles" & ex.Message
                        cambiosrealizados = True
                        GeneralPanel.Visible = False
                        EchGenFeaturesPanel.Dock = DockStyle.Fill
                        AccountPanel.Visible = False
                        ProfilePanel.Visible = False
                        ExchGneralPanel.Visible = False
                        EchMailPanel.Visible = False
                        EchGenFeaturesPanel.Visible = True
                        ExchAdvFeaturesPanel.Visible = False
                        ObjectPanel.Visible = False
                        MemberOfPanel.Visible = False
                        SecurityPanel.Visible = False
                    End Try
                End If

                Try
                    ' protocolSettings is cleared before the three inserts, so the new entries
                    ' land at positions 0, 1 and 2 of an empty attribute. If the clear fails, the
                    ' inserts below still run.
                    SetUserPropertyRemove(Usuario, "protocolSettings")
                Catch ex As Exception When Usuario = "" 'No se sabe a que usuario se han de asignar los protocolos
                    MsgBox("No se sabe cual es el usuario al que eliminar los protocolos para asignarle nuevos " & ex.Message)
                    cambioslog = cambioslog & vbCrLf & "Error: No se sabe cual es el usuario al que eliminar los protocolos para asignarle nuevos " & ex.Message
                    cambiosrealizados = True
                    GeneralPanel.Visible = False
                    EchGenFeaturesPanel.Dock = DockStyle.Fill
                    AccountPanel.Visible = False
                    ProfilePanel.Visible = False
                    ExchGneralPanel.Visible = False
                    EchMailPanel.Visible = False
                    EchGenFeaturesPanel.Visible = True
                    ExchAdvFeaturesPanel.Visible = False
                    ObjectPanel.Visible = False
                    MemberOfPanel.Visible = False
                    SecurityPanel.Visible = False
                Catch ex As Exception 'Cualquier otro error
                    MsgBox("Error al eliminar los protocolos del usuario para asignar los nuevos " & ex.Message)
                    cambioslog = cambioslog & vbCrLf & "Error: al eliminar los protocolos del usuario para asignar los nuevos " & ex.Message
                    cambiosrealizados = True
                    GeneralPanel.Visible = False
                    EchGenFeaturesPanel.Dock = DockStyle.Fill
                    AccountPanel.Visible = False
                    ProfilePanel.Visible = False
                    ExchGneralPanel.Visible = False
                    EchMailPanel.Visible = False
                    EchGenFeaturesPanel.Visible = True
                    ExchAdvFeaturesPanel.Visible = False
                    ObjectPanel.Visible = False
                    MemberOfPanel.Visible = False
                    SecurityPanel.Visible = False
                End Try
                cambioslog = cambioslog & vbCrLf & "cambios en los Protocolos"

                Dim propietatsPOP3 As String 'String with the services for POP3

                'POP3 Protocol

                If ExchFeaturesListView.Items(6).SubItems(1).Text = "Enabled" Then 'El servicio está habilitado
                    ' Only the second §-separated field differs between the enabled and disabled
                    ' strings, 1 or 0. Every other field is written with the same fixed values
                    ' whatever was stored before, so other protocol options held on the account
                    ' are replaced by these.
                    propietatsPOP3 = "POP3§1§1§4§ISO-8859-1§0§§§" '"POP3§[Esta permitido]§[Esta en el esquema por defecto]§[IMAP Shared Folders]§[Conjunto de caracteres que se deben leer]§[Esta encriptado la conexión]§[Se han de enviar los mail bodies de los widows ...]
                Else 'El servicio está deshabilitado
                    propietatsPOP3 = "POP3§0§1§4§ISO-8859-1§0§§§" '"POP3§[No esta permitido]§[Esta en el esquema por defecto]§[IMAP Shared Folders]§[Conjunto de caracteres que se deben leer]§[Esta encriptado la conexión]§[Se han de enviar los mail bodies de los widows ...]
                End If

                Try
                    ' POP3 goes in at position 0, with IMAP4 and HTTP following at 1 and 2. A
                    ' failure in one insert is reported but does not stop the next.
                    SetUserPropertyInsert(Usuario, "protocolSettings", propietatsPOP3, 0)
                Catch ex As Exception When Usuario = "" 'No se sabe a que usuario se han de asignar los protocolos
                    MsgBox("No se sabe cual es el usuario al que se le van a asignar los protocolos " & ex.Message)
                    cambioslog = cambioslog & vbCrLf & "Error: No se sabe cual es el usuario al que se le van a asignar los protocolos " & ex.Message
                    cambiosrealizados = True
                    GeneralPanel.Visible = False
                    EchGenFeaturesPanel.Dock = DockStyle.Fill
                    AccountPanel.Visible = False
                    ProfilePanel.Visible = False
                    ExchGneralPanel.Visible = False
                    EchMailPanel.Visible = False
                    EchGenFeaturesPanel.Visible = True
                    ExchAdvFeaturesPanel.Visible = False
                    ObjectPanel.Visible = False
                    MemberOfPanel.Visible = False
                    SecurityPanel.Visible = False
                Catch ex As Exception 'Cualquier otro error
                    MsgBox("Error al asignar los protocolos al usuario " & ex.Message)
                    cambioslog = cambioslog & vbCrLf & "Error: al asignar los protocolos al usuario " & ex.Message
                    cambiosrealizados = True
                    GeneralPanel.Visible = False
                    EchGenFeaturesPanel.Dock = DockStyle.Fill
                    AccountPanel.Visible = False
                    ProfilePanel.Visible = False
                    ExchGneralPanel.Visible = False
                    EchMailPanel.Visible = False
                    EchGenFeaturesPanel.Visible = True
                    ExchAdvFeaturesPanel.Visible = False
                    ObjectPanel.Visible = False
                    MemberOfPanel.Visible = False
                    SecurityPanel.Visible = False
                End Try

                'IMAP4 Protocol

                Dim propietatsIMAP As String 'String with the services for IMAP4

                ' Row 7 of the features list drives IMAP4, and its string again differs between
                ' the two cases only in the second field.
                If ExchFeaturesListView.Items(7).SubItems(1).Text = "Enabled" Then 'El servicio está habilitado
                    propietatsIMAP = "IMAP4§1§1§4§ISO-8859-1§0§1§0§0" '"IMAP4§[Esta permitido]§[Esta en el esquema por defecto]§[IMAP Shared Folders]§[Conjunto de caracteres que se deben leer]§[Esta encriptado la conexión]§[Esta activada la exploración de mails...]§[Se han de enviar los mail bodies de los widows ...]§[Se ha de quitar el formato del los attachment...]
                Else
                    propietatsIMAP = "IMAP4§0§1§4§ISO-8859-1§0§1§0§0" '"IMAP4§[No Esta permitido]§[Esta en el esquema por defecto]§[IMAP Shared Folders]§[Conjunto de caracteres que se deben leer]§[Esta encriptado la conexión]§[Esta activada la exploración de mails...]§[Se han de enviar los mail bodies de los widows ...]§[Se ha de quitar el formato del los attachment...]
                End If

                Try
                    SetUserPropertyInsert(Usuario, "protocolSettings", propietatsIMAP, 1)
                Catch ex As Exception When Usuario = "" 'No se sabe a que usuario se han de asignar los protocolos
                    MsgBox("No se sabe cual es el usuario al que se le van a asignar los protocolos " & ex.Message)
                    cambioslog = cambioslog & vbCrLf & "Error: No se sabe cual es el usuario al que se le van a asignar los protocolos " & ex.Message
                    cambiosrealizados = True
                    GeneralPanel.Visible = False
                    EchGenFeaturesPanel.Dock = DockStyle.Fill
                    AccountPanel.Visible = False
                    ProfilePanel.Visible = False
                    ExchGneralPanel.Visible = False
                    EchMailPanel.Visible = False
                    EchGenFeaturesPanel.Visible = True
                    ExchAdvFeaturesPanel.Visible = False
                    ObjectPanel.Visible = False
                    MemberOfPanel.Visible = False
                    SecurityPanel.Visible = False
                Catch ex As Exception 'Cualquier otro error
                    MsgBox("Error al asignar los protocolos al usuario " & ex.Message)
                    cambioslog = cambioslog & vbCrLf & "Error: al asignar los protocolos al usuario " & ex.Message
                    cambiosrealizados = True
                    GeneralPanel.Visible = False
                    EchGenFeaturesPanel.Dock = DockStyle.Fill
                    AccountPanel.Visible = False
                    ProfilePanel.Visible = False
                    ExchGneralPanel.Visible = False
                    EchMailPanel.Visible = False
                    EchGenFeaturesPanel.Visible = True
                    ExchAdvFeaturesPanel.Visible = False
                    ObjectPanel.Visible = False
                    MemberOfPanel.Visible = False
                    SecurityPanel.Visible = False
                End Try

                'HTTP Protocol

                Dim propietatsHTTP As String 'String with the services for HTTP

                ' Row 5 drives HTTP, written at position 2 after POP3 and IMAP4.
                If ExchFeaturesListView.Items(5).SubItems(1).Text = "Enabled" Then 'El servicio está habilitado
                    propietatsHTTP = "HTTP§1§1§§§§§§" '"HTTP§[Esta permitido]§[Esta en el esquema por defecto]§[Configuraciones IIS]§[Esta encriptado la conexión]§[Carácter separados de barra]§[Ruta del recurso]§[Carácteres entre comillas]" 
                Else
                    propietatsHTTP = "HTTP§0§1§§§§§§" '"HTTP§[No Esta permitido]§[Esta en el esquema por defecto]§[Configuraciones IIS]§[Esta encriptado la conexión]§[Carácter separados de barra]§[Ruta del recurso]§[Carácteres entre comillas]"
                End If

                Try
                    SetUserPropertyInsert(Usuario, "protocolSettings", propietatsHTTP, 2)
                Catch ex As Exception When Usuario = "" 'No se sabe a que usuario se han de asignar los protocolos
                    MsgBox("No se sabe cual es el usuario al que se le van a asignar los protocolos " & ex.Message)
                    cambioslog = cambioslog & vbCrLf & "Error: No se sabe cual es el usuario al que se le van a asignar los protocolos " & ex.Message
                    cambiosrealizados = True
                    GeneralPanel.Visible = False
                    EchGenFeaturesPanel.Dock = DockStyle.Fill
                    AccountPanel.Visible = False
                    ProfilePanel.Visible = False
                    ExchGneralPanel.Visible = False
                    EchMailPanel.Visible = False
                    EchGenFeaturesPanel.Visible = True
                    ExchAdvFeaturesPanel.Visible = False
                    ObjectPanel.Visible = False
                    MemberOfPanel.Visible = False
                    SecurityPanel.Visible = False
                Catch ex As Exception 'Cualquier otro error
                    MsgBox("Error al asignar los protocolos al usuario " & ex.Message)
                    cambioslog = cambioslog & vbCrLf & "Error: al asignar los protocolos al usuario " & ex.Message
                    cambiosrealizados = True
                    GeneralPanel.Visible = False
                    EchGenFeaturesPanel.Dock = DockStyle.Fill
                    AccountPanel.Visible = False
                    ProfilePanel.Visible = False
                    ExchGneralPanel.Visible = False
                    EchMailPanel.Visible = False
                    EchGenFeaturesPanel.Visible = True
                    ExchAdvFeaturesPanel.Visible = False
                    ObjectPanel.Visible = False
                    MemberOfPanel.Visible = False
                    SecurityPanel.Visible = False
                End Try

            End If

            'Exchange Advanced Features

            If Not SimpleDisplayNameTextBox.Text = displayNameP Then
                ' displayNamePrintable follows the write-or-clear rule: it is written when it
                ' changed and is non-empty, and cleared when emptied. The clear runs outside any
                ' local Try.
                If Not SimpleDisplayNameTextBox.Text = "" Then
                    cambioslog = cambioslog & vbCrLf & "displayNamePrintable del usuario:" & SimpleDisplayNameTextBox.Text
                    Try
                        SetUserProperty(Usuario, "displayNamePrintable", SimpleDisplayNameTextBox.Text)

                    Catch ex As Exception When SimpleDisplayNameTextBox.Text = "" 'El simple display no puede ser ""
                        MsgBox("El simple display no puede ser un campo vacio " & ex.Message)
                        cambioslog = cambioslog & vbCrLf & "Error: El simple display no puede ser un campo vacio " & ex.Message
                        cambiosrealizados = True
                        GeneralPanel.Visible = False
                        ExchAdvFeaturesPanel.Dock = DockStyle.Fill
                        AccountPanel.Visible = False
                        ProfilePanel.Visible = False
                        ExchGneralPanel.Visible = False
                        EchMailPanel.Visible = False
                        EchGenFeaturesPanel.Visible = False
                        ExchAdvFeaturesPanel.Visible = True
                        ObjectPanel.Visible = False
                        MemberOfPanel.Visible = False
                        SecurityPanel.Visible = False
                    Catch ex As Exception 'Cualquier otro error
                        MsgBox("Error al asignar el simple display al usuario " & ex.Message)
                        cambioslog = cambioslog & vbCrLf & "Error: al asignar el simple display al usuario " & ex.Message
                        cambiosrealizados = True
                        GeneralPanel.Visible = False
                        ExchAdvFeaturesPanel.Dock = DockStyle.Fill
                        AccountPanel.Visible = False
                        ProfilePanel.Visible = False
                        ExchGneralPanel.Visible = False
                        EchMailPanel.Visible = False
                        EchGenFeaturesPanel.Visible = False
                        ExchAdvFeaturesPanel.Visible = True
                        ObjectPanel.Visible = False
                        MemberOfPanel.Visible = False
                        SecurityPanel.Visible = False
                    End Try
                Else
                    ClearUserProperty(Usuario, "displayNamePrintable")
                End If
            End If


            ' msExchHideFromAddressLists is written as a Boolean in both directions rather than
            ' cleared, so unchecking stores False explicitly. The hidefromadress snapshot is not
            ' updated in this handler.
            If Not HideEchCheckBox.Checked = hidefromadress Then
                If HideEchCheckBox.Checked Then
                    cambioslog = cambioslog & vbCrLf & "Esconder la dirección de correo entre los destinatarios del mail"
                    Try
                        SetUserPropertyBool(Usuario, "msExchHideFromAddressLists", True)

                    Catch ex As Exception
                        MsgBox("Error al extablecer que la dirección de correo se esconda entre los destinatarios del mail " & ex.Message)
                        cambioslog = cambioslog & vbCrLf & "Error: al extablecer que la dirección de correo se esconda entre los destinatarios del mail " & ex.Message
                        cambiosrealizados = True
                        GeneralPanel.Visible = False
                        ExchAdvFeaturesPanel.Dock = DockStyle.Fill
                        AccountPanel.Visible = False
                        ProfilePanel.Visible = False
                        ExchGneralPanel.Visible = False
                        EchMailPanel.Visible = False
                        EchGenFeaturesPanel.Visible = False
                        ExchAdvFeaturesPanel.Visible = True
                        ObjectPanel.Visible = False
                        MemberOfPanel.Visible = False
                        SecurityPanel.Visible = False
                    End Try

                Else
                    cambioslog = cambioslog & vbCrLf & "Deajr de esconder la dirección de correo entre los destinatarios del mail"
                    Try
                        SetUserPropertyBool(Usuario, "msExchHideFromAddressLists", False)

                    Catch ex As Exception
                        MsgBox("Error al extablecer que la dirección de correo no se esconda entre los destinatarios del mail " & ex.Message)
                        cambioslog = cambioslog & vbCrLf & "Error: al extablecer que la dirección de correo no se esconda entre los destinatarios del mail " & ex.Message
                        cambiosrealizados = True
                        GeneralPanel.Visible = False
                        ExchAdvFeaturesPanel.Dock = DockStyle.Fill
                        AccountPanel.Visible = False
                        ProfilePanel.Visible = False
                        ExchGneralPanel.Visible = False
                        EchMailPanel.Visible = False
                        EchGenFeaturesPanel.Visible = False
                        ExchAdvFeaturesPanel.Visible = True
                        ObjectPanel.Visible = False
                        MemberOfPanel.Visible = False
                        SecurityPanel.Visible = False
                    End Try

                End If
            End If

            If Not ALtaPX400CheckBox.Checked = downgradeX400 Then

                cambioslog = cambioslog & vbCrLf & "Quitar prioridad a X400"
                Try
                    ' x400downgrad receives the checkbox state directly, so one call handles both
                    ' checking and unchecking. The log line before it reads the same in either
                    ' direction.
                    x400downgrad(Usuario, ALtaPX400CheckBox.Checked)

                Catch ex As Exception
                    MsgBox("Error al establecer la prioridad de X400 " & ex.Message)
                    cambioslog = cambioslog & vbCrLf & "Error: al establecer la prioridad de X400 " & ex.Message
                    cambiosrealizados = True
                    GeneralPanel.Visible = False
                    ExchAdvFeaturesPanel.Dock = DockStyle.Fill
                    AccountPanel.Visible = False
                    ProfilePanel.Visible = False
                    ExchGneralPanel.Visible = False
                    EchMailPanel.Visible = False
                    EchGenFeaturesPanel.Visible = False
                    ExchAdvFeaturesPanel.Visible = True
                    ObjectPanel.Visible = False
                    MemberOfPanel.Visible = False
                    SecurityPanel.Visible = False
                End Try
            End If


            'Member Of Panel

            If groupslviewchanged = True Then
                cambioslog = cambioslog & vbCrLf & "cambios en los grupos de los que es miembro el usuario"
                ' Member Of is applied as remove-all-then-add. The primary group is identified
                ' from primaryGroupID, the user is removed from every other current group, and
                ' then added to every group in GroupsListView except the primary one. The primary
                ' group is skipped both ways because in Active Directory that membership comes
                ' from primaryGroupID, not from the group's member list.
                Dim valorDN As String = GetUserPropertyRefresh(Usuario, "primaryGroupID")

                ' GetPrimaryGroup turns the id read through GetUserPropertyRefresh into the name
                ' that is compared with the names from GetUserGroups and with the first column of
                ' GroupsListView.
                Dim primaryGrupN As String = GetPrimaryGroup(valorDN, Usuario)

                Dim primaryUserGroups() As String = GetUserGroups(Usuario)

                Try
                    ' Removal stops at the first exception, because the whole loop sits inside the
                    ' Try. Groups after the failing one stay as they were, while the add loop
                    ' below still runs.
                    For k = 0 To primaryUserGroups.Count - 1

                        If Not primaryUserGroups(k) = primaryGrupN Then
                            RemoveUserMemberOfGroup(Usuario, primaryUserGroups(k))
                        End If

                    Next
                Catch ex As System.AccessViolationException
                    ' The four access-related exception types share one message and panel switch;
                    ' any other exception reaches the last general handler.
                    MsgBox("Error, por falta de permisos, al eliminar los grupos de los que es miembro el usuario para posteriormente insertar los nuevos" & ex.Message)
                    cambioslog = cambioslog & vbCrLf & "Error por falta de permisos: al eliminar los grupos de los que es miembro el equipo para posteriormente insertar los nuevos" & ex.Message
                    cambiosrealizados = True
                    GeneralPanel.Visible = False
                    MemberOfPanel.Dock = DockStyle.Fill
                    AccountPanel.Visible = False
                    ProfilePanel.Visible = False
                    ExchGneralPanel.Visible = False
                    EchMailPanel.Visible = False
                    EchGenFeaturesPanel.Visible = False
                    ExchAdvFeaturesPanel.Visible = False
                    ObjectPanel.Visible = False
                    MemberOfPanel.Visible = True
                    SecurityPanel.Visible = False
                Catch ex As System.FieldAccessException
                    MsgBox("Error, por falta de permisos, al eliminar los grupos de los que es miembro el usuario para posteriormente insertar los nuevos" & ex.Message)
                    cambioslog = cambioslog & vbCrLf & "Error por falta de permisos: al eliminar los grupos de los que es miembro el equipo para posteriormente insertar los nuevos" & ex.Message
                    cambiosrealizados = True
                    GeneralPanel.Visible = False
                    MemberOfPanel.Dock = DockStyle.Fill
                    AccountPanel.Visible = False
                    ProfilePanel.Visible = False
                    ExchGneralPanel.Visible = False
                    EchMailPanel.Visible = False
                    EchGenFeaturesPanel.Visible = False
                    ExchAdvFeaturesPanel.Visible = False
                    ObjectPanel.Visible = False
                    MemberOfPanel.Visible = True
                    SecurityPanel.Visible = False
                Catch ex As System.MemberAccessException
                    MsgBox("Error, por falta de permisos, al eliminar los grupos de los que es miembro el usuario para posteriormente insertar los nuevos" & ex.Message)
                    cambioslog = cambioslog & vbCrLf & "Error por falta de permisos: al eliminar los grupos de los que es miembro el equipo para posteriormente insertar los nuevos" & ex.Message
                    cambiosrealizados = True
                    GeneralPanel.Visible = False
                    MemberOfPanel.Dock = DockStyle.Fill
                    AccountPanel.Visible = False
                    ProfilePanel.Visible = False
                    ExchGneralPanel.Visible = False
                    EchMailPanel.Visible = False
                    EchGenFeaturesPanel.Visible = False
                    ExchAdvFeaturesPanel.Visible = False
                    ObjectPanel.Visible = False
                    MemberOfPanel.Visible = True
                    SecurityPanel.Visible = False
                Catch ex As System.UnauthorizedAccessException
                    MsgBox("Error, por falta de permisos, al eliminar los grupos de los que es miembro el usuario para posteriormente insertar los nuevos" & ex.Message)
                    cambioslog = cambioslog & vbCrLf & "Error por falta de permisos: al eliminar los grupos de los que es miembro el equipo para posteriormente insertar los nuevos" & ex.Message
                    cambiosrealizados = True
                    GeneralPanel.Visible = False
                    MemberOfPanel.Dock = DockStyle.Fill
                    AccountPanel.Visible = False
                    ProfilePanel.Visible = False
                    ExchGneralPanel.Visible = False
                    EchMailPanel.Visible = False
                    EchGenFeaturesPanel.Visible = False
                    ExchAdvFeaturesPanel.Visible = False
                    ObjectPanel.Visible = False
                    MemberOfPanel.Visible = True
                    SecurityPanel.Visible = False
                Catch ex As Exception
                    MsgBox("Error al eliminar los grupos de los que es miembro el usuario para posteriormente insertar los nuevos" & ex.Message)
                    cambioslog = cambioslog & vbCrLf & "Error: al eliminar los grupos de los que es miembro el equipo para posteriormente insertar los nuevos" & ex.Message
                    cambiosrealizados = True
                    GeneralPanel.Visible = False
                    MemberOfPanel.Dock = DockStyle.Fill
                    AccountPanel.Visible = False
                    ProfilePanel.Visible = False
                    ExchGneralPanel.Visible = False
                    EchMailPanel.Visible = False
                    EchGenFeaturesPanel.Visible = False
                    ExchAdvFeaturesPanel.Visible = False
                    ObjectPanel.Visible = False
                    MemberOfPanel.Visible = True
                    SecurityPanel.Visible = False
                End Try


                ' Every listed group except the primary is added, including groups the user
                ' already belonged to before the click, because the loop above removed those
                ' memberships.
                For m = 0 To GroupsListView.Items.Count - 1

                    If Not GroupsListView.Items.Item(m).SubItems(0).Text = primaryGrupN Then
                        ' strGroupNDN is used only by the filtered handler further down, which
                        ' picks a different message when the group name could not be resolved to a
                        ' DN.
                        Dim strGroupNDN As String = GetDN(GroupsListView.Items.Item(m).SubItems(0).Text)

                        Dim strGroupN As String = GroupsListView.Items.Item(m).SubItems(0).Text

                        ' The new List is replaced at once by the result of GetGroupMembers. Only
                        ' its Count is used, converted with CStr, as the insert position, so the
                        ' user is appended after the current members; a group with 12 members gets
                        ' position "12".
                        Dim strMembersAll As New List(Of String) 'Obtain current membership
                        strMembersAll = GetGroupMembers(strGroupN)

                        Try
                            ' GetDN(Usuario) is looked up again for each group rather than reusing
                            ' dn, so it reflects the login as it stands after any change earlier
                            ' in the handler.
                            SetGroupPropertyInsert(strGroupN, "member", GetDN(Usuario), CStr(strMembersAll.Count))
                        Catch ex As System.AccessViolationException
                            MsgBox("Error, por falta de permisos, al añadir el usuario al grupo " & strGroupN & " " & ex.Message)
                            cambioslog = cambioslog & vbCrLf & "Error, por falta de permisos, al añadir el usuario al grupo " & strGroupN & " " & ex.Message
                            cambiosrealizados = True
                            GeneralPanel.Visible = False
                            MemberOfPanel.Dock = DockStyle.Fill
                            AccountPanel.Visible = False
                            ProfilePanel.Visible = False
                            ExchGneralPanel.Visible = False
                            EchMailPanel.Visible = False
                            EchGenFeaturesPanel.Visible = False
                            ExchAdvFeaturesPanel.Visible = False
                            ObjectPanel.Visible = False
                            MemberOfPanel.Visible = True
                            SecurityPanel.Visible = False
                        Catch ex As System.FieldAccessException
                            MsgBox("Error, por falta de permisos, al añadir el usuario al grupo " & strGroupN & " " & ex.Message)
                            cambioslog = cambioslog & vbCrLf & "Error, por falta de permisos, al añadir el usuario al grupo " & strGroupN & " " & ex.Message
                            cambiosrealizados = True
                            GeneralPanel.Visible = False
                            MemberOfPanel.Dock = DockStyle.Fill
                            AccountPanel.Visible = False
                            ProfilePanel.Visible = False
                            ExchGneralPanel.Visible = False
                            EchMailPanel.Visible = False
                            EchGenFeaturesPanel.Visible = False
                            ExchAdvFeaturesPanel.Visible = False
                            ObjectPanel.Visible = False
                            MemberOfPanel.Visible = True
                            SecurityPanel.Visible = False
                        Catch ex As System.MemberAccessException
                            MsgBox("Error, por falta de permisos, al eliminar los grupos de los que es miembro el usuario para posteriormente insertar los nuevos" & ex.Message)
                            cambioslog = cambioslog & vbCrLf & "Error por falta de permisos: al eliminar los grupos de los que es miembro el equipo para posteriormente insertar los nuevos" & ex.Message
                            cambiosrealizados = True
                            GeneralPanel.Visible = False
                            MemberOfPanel.Dock = DockStyle.Fill
                            AccountPanel.Visible = False
                            ProfilePanel.Visible = False
                            ExchGneralPanel.Visible = False
                            EchMailPanel.Visible = False
                            EchGenFeaturesPanel.Visible = False
                            ExchAdvFeaturesPanel.Visible = False
                            ObjectPanel.Visible = False
                            MemberOfPanel.Visible = True
                            SecurityPanel.Visible = False
                        Catch ex As System.UnauthorizedAccessException
                            MsgBox("Error, por falta de permisos, al eliminar los grupos de los que es miembro el usuario para posteriormente insertar los nuevos" & ex.Message)
                            cambioslog = cambioslog & vbCrLf & "Error por falta de permisos: al eliminar los grupos de los que es miembro el equipo para posteriormente insertar los nuevos" & ex.Message
                            cambiosrealizados = True
                            GeneralPanel.Visible = False
                            MemberOfPanel.Dock = DockStyle.Fill
                            AccountPanel.Visible = False
                            ProfilePanel.Visible = False
                            ExchGneralPanel.Visible = False
                            EchMailPanel.Visible = False
                            EchGenFeaturesPanel.Visible = False
                            ExchAdvFeaturesPanel.Visible = False
                            ObjectPanel.Visible = False
                            MemberOfPanel.Visible = True
                            SecurityPanel.Visible = False
                        Catch ex As Exception When strGroupNDN = "" 'El grupo no puede estar vacío
                            MsgBox("Error el Grupo al que se quiere añadir el usuario no pude ser vacío " & ex.Message)
                            cambioslog = cambioslog & vbCrLf & "Error: el Grupo al que se quiere añadir el usuario no pude ser vacío " & ex.Message
                            cambiosrealizados = True
                            GeneralPanel.Visible = False
                            MemberOfPanel.Dock = DockStyle.Fill
                            AccountPanel.Visible = False
                            ProfilePanel.Visible = False
                            ExchGneralPanel.Visible = False
                            EchMailPanel.Visible = False
                            EchGenFeaturesPanel.Visible = False
                            ExchAdvFeaturesPanel.Visible = False
                            ObjectPanel.Visible = False
                            MemberOfPanel.Visible = True
                            SecurityPanel.Visible = False
                        Catch ex As Exception
                            MsgBox("Error al añadir el usuario al grupo " & strGroupN)
                            cambioslog = cambioslog & vbCrLf & "Error: al añadir el usuario al grupo " & GroupsListView.Items.Item(m).SubItems(0).Text & ex.Message
                            cambiosrealizados = True
                            GeneralPanel.Visible = False
                            MemberOfPanel.Dock = DockStyle.Fill
                            AccountPanel.Visible = False
                            ProfilePanel.Visible = False
                            ExchGneralPanel.Visible = False
                            EchMailPanel.Visible = False
                            EchGenFeaturesPanel.Visible = False
                            ExchAdvFeaturesPanel.Visible = False
                            ObjectPanel.Visible = False
                            MemberOfPanel.Visible = True
                            SecurityPanel.Visible = False
                        End Try


                    End If

                Next
                groupslviewchanged = False
            End If


            'Security panel
            Dim usuariodel As String = ""
            ' Applies mailbox permissions for users newly added to UsersGroupsListView. A user
            ' whose name already appears among the DACL names from MailClass.GetDaclNamesNT is
            ' skipped here, because the permisChange block handles changes for entries that
            ' already exist.
            If usersadd = True Then
                cambioslog = cambioslog & vbCrLf & "Cambios en la seguridad"
                'si se ha añadido un usuario para que tenga permisos sobre el mailbox
                '***********************************************************
                Dim AddSeguretat As Boolean

                Dim nombresDacl = MailClass.GetDaclNamesNT(Usuario) 'No se está utilizando el SAMName del usuario


                For w = 0 To UsersGroupsListView.Items.Count - 1
                    AddSeguretat = False

                    ' Linear scan over the DACL names: AddSeguretat ends True if any name equals
                    ' the row text exactly.
                    For m = 0 To nombresDacl.Count - 1

                        If nombresDacl(m) = UsersGroupsListView.Items.Item(w).Text Then
                            AddSeguretat = True

                        End If

                    Next
                    If AddSeguretat = False Then

                        For q = 0 To TodosPermisos.Count - 1 'Tenim que fer el mateix porqué pot ni haver varis permissos por cada user

                            If TodosPermisos.Item(q).usuario = UsersGroupsListView.Items.Item(w).Text Then


                                ' z runs from 0 to 27, one step per permission row, and
                                ' PermisListView row z supplies the permission name. perms(z) and
                                ' PermisListView must therefore hold the same 28 permissions in
                                ' the same order. The log line sits inside this loop, so each
                                ' applied entry adds 28 identical lines.
                                For z = 0 To 27
                                    cambioslog = cambioslog & vbCrLf & "Añadir permisos al usuario" & UsersGroupsListView.Items.Item(w).Text

                                    ' Allow takes precedence: when a row has both allow and deny
                                    ' set, only the Allow ACE is added and the deny flag is not
                                    ' looked at.
                                    If TodosPermisos.Item(q).perms(z).allow = True Then
                                        Try
                                            MailClass.AddAceToDaclUserNT(UsersGroupsListView.Items.Item(w).Text, dn, PermisListView.Items(z).SubItems(0).Text, "Allow")
                                        Catch ex As Exception
                                            MsgBox("Error al asignar permisos para el usuario a " & UsersGroupsListView.Items.Item(w).Text & ex.Message)
                                            cambioslog = cambioslog & vbCrLf & "Error: al asignar permisos para el usuario a " & UsersGroupsListView.Items.Item(w).Text & ex.Message
                                            cambiosrealizados = True
                                            GeneralPanel.Visible = False
                                            SecurityPanel.Dock = DockStyle.Fill
                                            AccountPanel.Visible = False
                                            ProfilePanel.Visible = False
                                            ExchGneralPanel.Visible = False
                                            EchMailPanel.Visible = False
                                            EchGenFeaturesPanel.Visible = False
                                            ExchAdvFeaturesPanel.Visible = False
                                            ObjectPanel.Visible = False
                                            MemberOfPanel.Visible = False
                                            SecurityPanel.Visible = True
                                        End Try
                                    Else

                                        If TodosPermisos.Item(q).perms(z).deny = True Then

                                            Try
                                                MailClass.AddAceToDaclUserNT(UsersGroupsListView.Items.Item(w).Text, dn, PermisListView.Items(z).SubItems(0).Text, "deny")
                                            Catch ex As Exception
                                                MsgBox("Error al asignar permisos para el usuario a " & UsersGroupsListView.Items.Item(w).Text & ex.Message)
                                                cambioslog = cambioslog & vbCrLf & "Error: al asignar permisos para el usuario a " & UsersGroupsListView.Items.Item(w).Text & ex.Message
                                                cambiosrealizados = True
                                                GeneralPanel.Visible = False
                                                SecurityPanel.Dock = DockStyle.Fill
                                                AccountPanel.Visible = False
                                                ProfilePanel.Visible = False
                                                ExchGneralPanel.Visible = False
                                                EchMailPanel.Visible = False
                                                EchGenFeaturesPanel.Visible = False
                                                ExchAdvFeaturesPanel.Visible = False
                                                ObjectPanel.Visible = False
                                                MemberOfPanel.Visible = False
                                                SecurityPanel.Visible = True
                                            End Try
                                        End If
                                    End If
                                Next
                                usuariodel = TodosPermisos.Item(q).usuario

                            End If

                        Next

                    End If
                Next
                usersadd = False
            End If
            '*****************************************************************************
            If permisChange = True Then
                cambioslog = cambioslog & vbCrLf & "Cambios en la seguridad"

                ' For every user already present in the DACL whose entry is marked modificado,
                ' each of the 28 permission rows is compared with what the ACL holds now. Only the
                ' differences are added or removed.
                Dim nombresDacl = MailClass.GetDaclNamesNT(Usuario)

                Dim UserHaMP As Boolean = False
                Dim USerIndex As Integer

                ' Declared with two elements; the result of GetAcePermissionUserNT replaces it,
                ' with element 0 telling whether an Allow ACE exists and element 1 whether a Deny
                ' ACE exists.
                Dim ExistentActions(1) As Boolean

                For l = 0 To TodosPermisos.Count - 1 'Loop that checks that the user has the permisions
                    USerIndex = 0
                    UserHaMP = False

                    For m = 0 To nombresDacl.Count - 1
                        If TodosPermisos(l).usuario = nombresDacl(m) Then 'Asigning index for the user if there exist
                            UserHaMP = True
                            ' USerIndex is set to l, the same entry, so the perms read below
                            ' always come from this user's own entry. Exit For stops at the first
                            ' matching DACL name.
                            USerIndex = l
                            Exit For
                        End If
                    Next

                    ' Entries not marked modificado, and entries whose user is not yet in the
                    ' DACL, are left untouched here; new users are handled by the usersadd block.
                    If UserHaMP = True And TodosPermisos(l).modificado = True Then 'If the user has permissions we have to check what permissions has modified
                        For z = 0 To 27

                            ' Queried for each row before any change is made, so each decision
                            ' compares the desired flag with the ACL as it stands at that moment.
                            ExistentActions = MailClass.GetAcePermissionUserNT(TodosPermisos(l).usuario, dn, PermisListView.Items(z).SubItems(0).Text)

                            ' Worked case: desired allow True with no existing Allow adds an Allow
                            ' ACE; desired allow False with an existing Allow removes it; equal
                            ' values do nothing. Deny is handled the same way on its own, so a row
                            ' can end with both an Allow and a Deny ACE.
                            If TodosPermisos(USerIndex).perms(z).allow = True Then 'Permisos por Allow añadidos

                                If ExistentActions(0) = False Then 'Antes no había permisos de allow
                                    cambioslog = cambioslog & vbCrLf & "Añadir permisos al usuario" & TodosPermisos(l).usuario
                                    Try
                                        MailClass.AddAceToDaclUserNT(TodosPermisos(l).usuario, dn, PermisListView.Items(z).SubItems(0).Text, "Allow")
                                    Catch ex As Exception
                                        MsgBox("Error al asignar permisos para el usuario a " & TodosPermisos(l).usuario & ex.Message)
                                        cambioslog = cambioslog & vbCrLf & "Error: al asignar permisos para el usuario a " & TodosPermisos(l).usuario & ex.Message
                                        cambiosrealizados = True
                                        GeneralPanel.Visible = False
                                        SecurityPanel.Dock = DockStyle.Fill
                                        AccountPanel.Visible = False
                                        ProfilePanel.Visible = False
                                        ExchGneralPanel.Visible = False
                                        EchMailPanel.Visible = False
                                        EchGenFeaturesPanel.Visible = False
                                        ExchAdvFeaturesPanel.Visible = False
                                        ObjectPanel.Visible = False
                                        MemberOfPanel.Visible = False
                                        SecurityPanel.Visible = True
                                    End Try
                                End If
                            End If

                            'Se está quitando un allow que estaba, hay que quitarlo
                            If TodosPermisos(USerIndex).perms(z).allow = False Then 'Ha dejado de estar marcado el Allow

                                ' Removal is attempted only when the ACL currently holds an Allow
                                ' for this permission, so unchecking a box that was never granted
                                ' makes no call.
                                If ExistentActions(0) = True Then
                                    cambioslog = cambioslog & vbCrLf & "Quitar permisos al usuario" & TodosPermisos(l).usuario

                                    Try
                                        MailClass.RemoveAceFromDaclUserNT(TodosPermisos(l).usuario, dn, PermisListView.Items(z).SubItems(0).Text, "Allow")
                                    Catch ex As Exception
                                        MsgBox("Error al quitar permisos para el usuario a " & TodosPermisos(l).usuario & ex.Message)
                                        cambioslog = cambioslog & vbCrLf & "Error: al quitar permisos para el usuario a " & TodosPermisos(l).usuario & ex.Message
                                        cambiosrealizados = True
                                        GeneralPanel.Visible = False
                                        SecurityPanel.Dock = DockStyle.Fill
                                        AccountPanel.Visible = False
                                        ProfilePanel.Visible = False
                                        ExchGneralPanel.Visible = False
                                        EchMailPanel.Visible = False
                                        EchGenFeaturesPanel.Visible = False
                                        ExchAdvFeaturesPanel.Visible = False
                                        ObjectPanel.Visible = False
                                        MemberOfPanel.Visible = False
                                        SecurityPanel.Visible = True
                                    End Try
                                End If

                            End If

                            ' Deny is compared with element 1 of ExistentActions, independently of
                            ' what happened to Allow for the same row.
                            If TodosPermisos(USerIndex).perms(z).deny = True Then 'Permisos por Deny añadidos

                                If ExistentActions(1) = False Then 'Antes no había permisos de deny
                                    cambioslog = cambioslog & vbCrLf & "Añadir permisos al usuario" & TodosPermisos(l).usuario
                                    Try
                                        MailClass.AddAceToDaclUserNT(TodosPermisos(l).usuario, dn, PermisListView.Items(z).SubItems(0).Text, "deny")
                                    Catch ex As Exception
                                        MsgBox("Error al asignar permisos para el usuario a " & TodosPermisos(l).usuario & ex.Message)
                                        cambioslog = cambioslog & vbCrLf & "Error: al asignar permisos para el usuario a " & TodosPermisos(l).usuario & ex.Message
                                        cambiosrealizados = True
                                        GeneralPanel.Visible = False
                                        SecurityPanel.Dock = DockStyle.Fill
                                        AccountPanel.Visible = False
                                        ProfilePanel.Visible = False
                                        ExchGneralPanel.Visible = False
                                        EchMailPanel.Visible = False
                                        EchGenFeaturesPanel.Visible = False
                                        ExchAdvFeaturesPanel.Visible = False
                                        ObjectPanel.Visible = False
                                        MemberOfPanel.Visible = False
                                        SecurityPanel.Visible = True
                                    End Try
                                End If
                            End If


                            If TodosPermisos(USerIndex).perms(z).deny = False Then 'Ha dejado de estar marcado el Deny

                                If ExistentActions(1) = True Then
                                    cambioslog = cambioslog & vbCrLf & "Añadir permisos al usuario" & TodosPermisos(l).usuario

                                    Try
                                        MailClass.RemoveAceFromDaclUserNT(TodosPermisos(l).usuario, dn, PermisListView.Items(z).SubItems(0).Text, "deny")
                                    Catch ex As Exception
                                        MsgBox("Error al quitar permisos para el usuario a " & TodosPermisos(l).usuario & ex.Message)
                                        cambioslog = cambioslog & vbCrLf & "Error: al quitar permisos para el usuario a " & TodosPermisos(l).usuario & ex.Message
                                        cambiosrealizados = True
                                        GeneralPanel.Visible = False
                                        SecurityPanel.Dock = DockStyle.Fill
                                        AccountPanel.Visible = False
                                        ProfilePanel.Visible = False
                                        ExchGneralPanel.Visible = False
                                        EchMailPanel.Visible = False
                                        EchGenFeaturesPanel.Visible = False
                                        ExchAdvFeaturesPanel.Visible = False
                                        ObjectPanel.Visible = False
                                        MemberOfPanel.Visible = False
                                        SecurityPanel.Visible = True
                                    End Try
                                End If

                            End If
                        Next
                    End If

                Next
                permisChange = False
            End If

            '*****************************************************************************
            'Si se ha quitado a un usuario de permisos sobre un buzón. No se quitan sólo los permisos que tiene añadidos en la dialog box
            If usersremove = True Then
                ' Removes every permission of each user in UsersToRemove, but only when some DACL
                ' name contains that user's text. Contains is a substring test, so a DACL name
                ' with a domain prefix, such as "DOM\abc", still matches the bare name "abc".
                Dim nombresDacl = MailClass.GetDaclNamesNT(Usuario)

                Dim existe As Boolean
                Dim posicion As Integer

                For l = 0 To UsersToRemove.Count - 1
                    existe = False
                    For m = 0 To nombresDacl.Count - 1

                        If nombresDacl(m).Contains(UsersToRemove(l)) Then
                            existe = True

                        End If

                    Next

                    If existe = True Then
                        cambioslog = cambioslog & vbCrLf & "Quitar todos los permisos al usuario" & UsersToRemove(l)

                        For k = 0 To TodosPermisos.Count - 1 'Tenim que fer el mateix porqué pot ni haver varis permissos por cada user
                            If TodosPermisos(k).usuario = UsersToRemove(l) Then
                                posicion = k

                            End If
                        Next

                        Try
                            ' RemoveAces receives the user to remove and Usuario, the login of the
                            ' account being edited, rather than dn.
                            MailClass.RemoveAces(UsersToRemove(l), Usuario)

                        Catch ex As Exception
                            MsgBox("Error al quitar todos los permisos para el usuario a " & UsersToRemove(l) & ex.Message)
                            cambioslog = cambioslog & vbCrLf & "Error: al quitar todos los permisos para el usuario a " & UsersToRemove(l) & ex.Message
                            cambiosrealizados = True
                            GeneralPanel.Visible = False
                            SecurityPanel.Dock = DockStyle.Fill
                            AccountPanel.Visible = False
                            ProfilePanel.Visible = False
                            ExchGneralPanel.Visible = False
                            EchMailPanel.Visible = False
                            EchGenFeaturesPanel.Visible = False
                            ExchAdvFeaturesPanel.Visible = False
                            ObjectPanel.Visible = False
                            MemberOfPanel.Visible = False
                            SecurityPanel.Visible = True
                        End Try
                        ' AndAlso checks the index first. If no entry matched, posicion still
                        ' holds a value from an earlier user or its initial 0, and the name test
                        ' prevents removing someone else's entry. Only one entry is removed even
                        ' when several share the name.
                        If posicion < TodosPermisos.Count AndAlso TodosPermisos(posicion).usuario = UsersToRemove(l) Then TodosPermisos.RemoveAt(posicion)
                    End If
                Next
                usersremove = False
            End If
            '*****************************************************************************


            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", cambioslog, False, MessageBoxIcon.Information)

            ' By this point the change log has been written to the Log path under the application
            ' folder, whether or not any step failed.
            Me.Cursor = Cursors.Default
            ' Closing only when no step failed leaves the form open with the failing panel shown.
            ' Because snapshots and flags were updated above, a second Accept repeats only the
            ' sections that still differ or whose flags are still set.
            If Not cambiosrealizados Then

                Me.Close()

            End If

        Catch ex As Exception
            ' Anything thrown outside the local handlers, such as the ClearUserProperty calls or
            ' the list and group lookups, is logged here with its message. The bare End statement
            ' that follows then terminates the whole application at once, without closing forms
            ' normally.
            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", String.Format("Error  – ‘{0}’", ex.Message), False, MessageBoxIcon.Information)
            End
        End Try

    End Sub

End Class
