Imports System.DirectoryServices

Partial Public Class UserProperties
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs when Apply is clicked and sends the dialog's edits to the directory, page by page in a
    ''' fixed order: General, Account, Profile, Exchange general, e-mail addresses, Exchange
    ''' features, Exchange advanced, Member Of and Security. Each step compares a control with a
    ''' cached form field, or checks a change flag. It sends only what differs, through UserClass,
    ''' GenericClass, groupClass, WMIClass or MailClass. It then updates that cache or resets that
    ''' flag, so a later click skips the steps that are already in line with the dialog.
    ''' </summary>
    Private Sub ApplyButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ApplyButton.Click
        ' Inner Try blocks guard most directory writes, but several calls have none of their own.
        ' These are the GetDN lookups, the clears for emptied boxes, the reads that open the
        ' e-mail, group and security blocks, and the final log write. An exception from any of
        ' them skips every later step and goes to the outer Catch at the end.
        Try
            ' The default cursor is restored only at the end of the Try. The error path ends the
            ' program without restoring it.
            Me.Cursor = Cursors.WaitCursor
            Dim Cambios As String
            ' Cambios collects one line per step, joined with vbCrLf, and is written to the log
            ' file only at the end.
            Cambios = "-------Cambios en las propiedades de usuario-------" + vbCrLf + "Datos cambiados al darle al botón aplicar"
            ' DN is taken before any change and is used by the security steps at the end. It is
            ' looked up again after the full-name rename.
            Dim DN As String = GenericClass.GetDN(Usuario)
            ' The login name logged here is the one in use before any logon name change later in
            ' this method.
            Cambios = Cambios + vbCrLf + "Nombre de login del usuario:" + Usuario
            ' Si ha cambiado el valor del campo de nombre 
            If FirstNameTextBox.Text() <> firstname Then
                ' Each field is compared with its cached value, here firstname. Only a different
                ' text is sent, and the cache takes the new text afterwards, so the next Apply
                ' skips it. For this field an empty box means no change: the attribute is neither
                ' written nor cleared, and the cache keeps its old value.
                If FirstNameTextBox.Text() <> "" Then
                    ' Every error handler in this method follows the same pattern. It shows a
                    ' message, appends an "Error:" line to Cambios, sets falloAlAplicar to True, and
                    ' shows only the page that holds the field, docked to fill. The method then
                    ' carries on with the next step, so one failure never stops the rest, and the
                    ' page left visible belongs to the last failure. A Catch ... When filter is
                    ' evaluated when the exception arrives, so the text box value at that moment
                    ' decides which handler runs.
                    Try
                        ' Usuario, the login name, is the key UserClass uses to find the user for
                        ' each attribute write in this method. The box text is passed exactly as
                        ' typed, with no trimming, so a trailing space on its own counts as a
                        ' change and is written.
                        UserClass.SetUserProperty(Usuario, "givenName", FirstNameTextBox.Text())
                    Catch excep As Exception When FirstNameTextBox.Text() = ""
                        falloAlAplicar = True
                        ' MsgBox is modal, so the rest of Apply waits until the user closes the
                        ' message. Several failures in one click therefore show several boxes, one
                        ' after another.
                        MsgBox("El nombre debe tener algún valor " + excep.Message)
                        Cambios = Cambios + vbCrLf + "Error: El nombre debe tener algún valor " + excep.Message
                        Me.GeneralPanel.Visible = True
                        Me.GeneralPanel.Dock = DockStyle.Fill
                        Me.AccountPanel.Visible = False
                        Me.ProfilePanel.Visible = False
                        Me.ExchGneralPanel.Visible = False
                        Me.EchMailPanel.Visible = False
                        Me.EchGenFeaturesPanel.Visible = False
                        Me.ExchAdvFeaturesPanel.Visible = False
                        Me.ObjectPanel.Visible = False
                        Me.MemberOfPanel.Visible = False
                        Me.SecurityPanel.Visible = False
                    Catch excep As Exception
                        falloAlAplicar = True
                        MsgBox("Error al intentar asignar el nombre al usuario " + excep.Message)
                        Cambios = Cambios + vbCrLf + "Error: al intentar asignar el nombre al usuario " + excep.Message
                        Me.GeneralPanel.Visible = True
                        Me.GeneralPanel.Dock = DockStyle.Fill
                        Me.AccountPanel.Visible = False
                        Me.ProfilePanel.Visible = False
                        Me.ExchGneralPanel.Visible = False
                        Me.EchMailPanel.Visible = False
                        Me.EchGenFeaturesPanel.Visible = False
                        Me.ExchAdvFeaturesPanel.Visible = False
                        Me.ObjectPanel.Visible = False
                        Me.MemberOfPanel.Visible = False
                        Me.SecurityPanel.Visible = False
                    End Try
                    ' The cache takes the new text after the attempt, whatever its outcome.
                    firstname = FirstNameTextBox.Text()
                    ' This line is appended after the attempt. When the write failed, the log
                    ' shows the Error line followed by this one, which still reports the new name.
                    Cambios = Cambios + vbCrLf + "Nombre del usuario:" + FirstNameTextBox.Text
                End If
            End If
            ' The surname follows the same rules as the first name, using attribute sn and cache
            ' lastname. For example, with lastname holding "A" and the box holding "B", sn is
            ' written as "B" and lastname becomes "B". With the box emptied, nothing is written
            ' and lastname stays "A".
            If LastNameTextBox.Text() <> lastname Then
                If LastNameTextBox.Text() <> "" Then
                    Try
                        UserClass.SetUserProperty(Usuario, "sn", LastNameTextBox.Text())
                    Catch excep As Exception When LastNameTextBox.Text() = ""
                        falloAlAplicar = True
                        MsgBox("Los apellidos deben tener algún valor " + excep.Message)
                        Cambios = Cambios + vbCrLf + "Error: Los apellidos deben tener algún valor " + excep.Message
                        Me.GeneralPanel.Visible = True
                        Me.GeneralPanel.Dock = DockStyle.Fill
                        Me.AccountPanel.Visible = False
                        Me.ProfilePanel.Visible = False
                        Me.ExchGneralPanel.Visible = False
                        Me.EchMailPanel.Visible = False
                        Me.EchGenFeaturesPanel.Visible = False
                        Me.ExchAdvFeaturesPanel.Visible = False
                        Me.ObjectPanel.Visible = False
                        Me.MemberOfPanel.Visible = False
                        Me.SecurityPanel.Visible = False
                    Catch excep As Exception
                        falloAlAplicar = True
                        MsgBox("Error al intentar asignar los apellidos al usuario " + excep.Message)
                        Cambios = Cambios + vbCrLf + "Error: al intentar asignar los apellidos al usuario " + excep.Message
                        Me.GeneralPanel.Visible = True
                        Me.GeneralPanel.Dock = DockStyle.Fill
                        Me.AccountPanel.Visible = False
                        Me.ProfilePanel.Visible = False
                        Me.ExchGneralPanel.Visible = False
                        Me.EchMailPanel.Visible = False
                        Me.EchGenFeaturesPanel.Visible = False
                        Me.ExchAdvFeaturesPanel.Visible = False
                        Me.ObjectPanel.Visible = False
                        Me.MemberOfPanel.Visible = False
                        Me.SecurityPanel.Visible = False
                    End Try
                    ' lastname takes the box text whether or not the sn write succeeded. A failed
                    ' surname is therefore not tried again until the box is edited to a different
                    ' value.
                    lastname = LastNameTextBox.Text()
                    Cambios = Cambios + vbCrLf + "Apellido del usuario:" + LastNameTextBox.Text
                End If
            End If
            ' The full name goes through GenericClass.Rename instead of a single attribute write,
            ' and it is compared with the cache fullname. An emptied box leaves both the object
            ' and fullname as they were.
            If FullNameTextBox.Text() <> fullname Then
                ' Si el nuevo nombre completo no es una cadena vacía se cambia
                If FullNameTextBox.Text() <> "" Then
                    ' Unlike the first and last names, the full name is logged before the attempt.
                    ' A failed rename therefore shows this line first and its Error line after it.
                    Cambios = Cambios + vbCrLf + "Nombre completo:" + FullNameTextBox.Text()
                    Try
                        ' Rename is given the new full name and the object type "User". The cn is
                        ' then read back to label the form.
                        GenericClass.Rename(Usuario, FullNameTextBox.Text, "User")
                        ' If Rename throws, this read is skipped. NameLabel still takes the box
                        ' text after the Try, so the label shows the new name even when the rename
                        ' failed.
                        NameLabel.Text = UserClass.GetUserProperty(Usuario, "cn")
                    Catch excep As Exception When FullNameTextBox.Text = ""
                        falloAlAplicar = True
                        MsgBox("El nuevo nombre completo debe tener algún valor " + excep.Message)
                        Cambios = Cambios + vbCrLf + "Error: El nuevo nombre completo debe tener algún valor " + excep.Message
                        Me.GeneralPanel.Visible = True
                        Me.GeneralPanel.Dock = DockStyle.Fill
                        Me.AccountPanel.Visible = False
                        Me.ProfilePanel.Visible = False
                        Me.ExchGneralPanel.Visible = False
                        Me.EchMailPanel.Visible = False
                        Me.EchGenFeaturesPanel.Visible = False
                        Me.ExchAdvFeaturesPanel.Visible = False
                        Me.ObjectPanel.Visible = False
                        Me.MemberOfPanel.Visible = False
                        Me.SecurityPanel.Visible = False
                    Catch excep As Exception
                        falloAlAplicar = True
                        MsgBox("Error al renombrar al usuario " + excep.Message)
                        Cambios = Cambios + vbCrLf + "Error: al renombrar al usuario " + excep.Message
                        Me.GeneralPanel.Visible = True
                        Me.GeneralPanel.Dock = DockStyle.Fill
                        Me.AccountPanel.Visible = False
                        Me.ProfilePanel.Visible = False
                        Me.ExchGneralPanel.Visible = False
                        Me.EchMailPanel.Visible = False
                        Me.EchGenFeaturesPanel.Visible = False
                        Me.ExchAdvFeaturesPanel.Visible = False
                        Me.ObjectPanel.Visible = False
                        Me.MemberOfPanel.Visible = False
                        Me.SecurityPanel.Visible = False
                    End Try
                    ' fullname takes the new text on every path, and the DN lookup that follows
                    ' also runs after a failed rename.
                    fullname = FullNameTextBox.Text()
                    ' NameLabel is then set from the text box, replacing the value read back from
                    ' cn.
                    NameLabel.Text = FullNameTextBox.Text()
                    ' The DN is fetched again after the rename so that the permission steps at the
                    ' end address the object under its new name.
                    DN = GenericClass.GetDN(Usuario)
                End If

            End If
            ' displayName follows the same pattern as givenName. It is compared with displayname,
            ' written only when the box is not empty, and logged after the attempt.
            If DisplayNameTextBox.Text() <> displayname Then
                ' Si el nuevo DisplayName no es una cadena vacía se cambia
                If DisplayNameTextBox.Text() <> "" Then
                    Try

                        ' "DisplayName" is passed with this capitalisation. LDAP attribute names
                        ' are not case-sensitive, so it addresses displayName.
                        UserClass.SetUserProperty(Usuario, "DisplayName", DisplayNameTextBox.Text())

                    Catch excep As Exception When DisplayNameTextBox.Text() = ""
                        falloAlAplicar = True
                        MsgBox("El nombre de display debe tener algún valor " + excep.Message)
                        Cambios = Cambios + vbCrLf + "Error: El nombre de display debe tener algún valor " + excep.Message
                        Me.GeneralPanel.Visible = True
                        Me.GeneralPanel.Dock = DockStyle.Fill
                        Me.AccountPanel.Visible = False
                        Me.ProfilePanel.Visible = False
                        Me.ExchGneralPanel.Visible = False
                        Me.EchMailPanel.Visible = False
                        Me.EchGenFeaturesPanel.Visible = False
                        Me.ExchAdvFeaturesPanel.Visible = False
                        Me.ObjectPanel.Visible = False
                        Me.MemberOfPanel.Visible = False
                        Me.SecurityPanel.Visible = False
                    Catch excep As Exception
                        falloAlAplicar = True
                        MsgBox("Error al intentar asignar el nombre de display al usuario " + excep.Message)
                        Cambios = Cambios + vbCrLf + "Error: al intentar asignar el nombre de display al usuario " + excep.Message
                        Me.GeneralPanel.Visible = True
                        Me.GeneralPanel.Dock = DockStyle.Fill
                        Me.AccountPanel.Visible = False
                        Me.ProfilePanel.Visible = False
                        Me.ExchGneralPanel.Visible = False
                        Me.EchMailPanel.Visible = False
                        Me.EchGenFeaturesPanel.Visible = False
                        Me.ExchAdvFeaturesPanel.Visible = False
                        Me.ObjectPanel.Visible = False
                        Me.MemberOfPanel.Visible = False
                        Me.SecurityPanel.Visible = False
                    End Try
                    ' As with the names above, displayname is updated even after a failed write.
                    displayname = DisplayNameTextBox.Text()
                    Cambios = Cambios + vbCrLf + "Nombre de display del usuario:" + DisplayNameTextBox.Text
                End If
            End If
            ' The General page e-mail box drives the mail attribute. The e-mail list block further
            ' down can write mail again from the primary address row. That block runs later, so
            ' its value is the one left when both steps run in one click.
            If emailTextBox.Text() <> emailG Then
                ' Si es el mail primario no puede ser una cadena vacía
                If emailTextBox.Text <> "" Then
                    ' This line is logged before the attempt, so the log can list an address that
                    ' the directory then refuses.
                    Cambios = Cambios + vbCrLf + "email:" + emailTextBox.Text()
                    Try
                        UserClass.SetUserProperty(Usuario, "mail", emailTextBox.Text())
                        ' Unlike the other fields, emailG is updated only when the write
                        ' succeeded, so a failed address is tried again on the next Apply.
                        emailG = emailTextBox.Text
                    Catch excep As Exception When emailTextBox.Text() = ""
                        falloAlAplicar = True
                        MsgBox("El campo email debe tener algún valor " + excep.Message)
                        Cambios = Cambios + vbCrLf + "Error: El campo email debe tener algún valor " + excep.Message
                        Me.GeneralPanel.Visible = True
                        Me.GeneralPanel.Dock = DockStyle.Fill
                        Me.AccountPanel.Visible = False
                        Me.ProfilePanel.Visible = False
                        Me.ExchGneralPanel.Visible = False
                        Me.EchMailPanel.Visible = False
                        Me.EchGenFeaturesPanel.Visible = False
                        Me.ExchAdvFeaturesPanel.Visible = False
                        Me.ObjectPanel.Visible = False
                        Me.MemberOfPanel.Visible = False
                        Me.SecurityPanel.Visible = False
                    Catch excep As Exception
                        falloAlAplicar = True
                        MsgBox("Error al intentar asignar el email al usuario " + excep.Message)
                        Cambios = Cambios + vbCrLf + "Error: al intentar asignar el email al usuario " + excep.Message
                        Me.GeneralPanel.Visible = True
                        Me.GeneralPanel.Dock = DockStyle.Fill
                        Me.AccountPanel.Visible = False
                        Me.ProfilePanel.Visible = False
                        Me.ExchGneralPanel.Visible = False
                        Me.EchMailPanel.Visible = False
                        Me.EchGenFeaturesPanel.Visible = False
                        Me.ExchAdvFeaturesPanel.Visible = False
                        Me.ObjectPanel.Visible = False
                        Me.MemberOfPanel.Visible = False
                        Me.SecurityPanel.Visible = False
                    End Try

                End If
            End If
            ' An empty box is ignored, as for the names above. Besides writing two attributes,
            ' this step changes Usuario. Usuario is a form field, so later clicks also look the
            ' user up under the new name.
            If LogonNameTextBox.Text() <> logonname Then
                ' El nombre de login no puede ser una cadena vacía
                If LogonNameTextBox.Text() <> "" Then
                    Cambios = Cambios + vbCrLf + "nombre de login:" + LogonNameTextBox.Text()
                    Try
                        ' Usuario still holds the old login name when sAMAccountName is written.
                        ' Usuario then switches to the new name, so the userPrincipalName write
                        ' and every later step in this method look the user up under that name.
                        ' The UPN is the new login name, then "@", then Settings.userDNSDomain.
                        UserClass.SetUserProperty(Usuario, "sAMAccountName", LogonNameTextBox.Text())
                        ' This assignment follows the sAMAccountName write inside the Try. A
                        ' failed write therefore leaves both Usuario and logonname on the old
                        ' name, and the next click compares the box with the old logonname and
                        ' tries again.
                        Usuario = LogonNameTextBox.Text
                        ' logonname is set before the userPrincipalName write. If only that second
                        ' write throws, the cache already holds the new name and the next click
                        ' does not retry the principal name.
                        logonname = LogonNameTextBox.Text()
                        ' With a new login name L and Settings.userDNSDomain D, the value written
                        ' is L@D. The domain part comes from the application settings, not from
                        ' the user's current principal name.
                        UserClass.SetUserProperty(Usuario, "userPrincipalName", LogonNameTextBox.Text + "@" + Settings.userDNSDomain)
                    Catch excep As Exception When LogonNameTextBox.Text() = ""
                        falloAlAplicar = True
                        MsgBox("El nombre de login debe tener algún valor " + excep.Message)
                        Cambios = Cambios + vbCrLf + "Error: El nombre de login debe tener algún valor " + excep.Message
                        Me.GeneralPanel.Visible = True
                        Me.GeneralPanel.Dock = DockStyle.Fill
                        Me.AccountPanel.Visible = False
                        Me.ProfilePanel.Visible = False
                        Me.ExchGneralPanel.Visible = False
                        Me.EchMailPanel.Visible = False
                        Me.EchGenFeaturesPanel.Visible = False
                        Me.ExchAdvFeaturesPanel.Visible = False
                        Me.ObjectPanel.Visible = False
                        Me.MemberOfPanel.Visible = False
                        Me.SecurityPanel.Visible = False
                    Catch excep As Exception
                        falloAlAplicar = True
                        MsgBox("Error al intentar asignar el nombre de Login al usuario " + excep.Message)
                        Cambios = Cambios + vbCrLf + "Error: al intentar asignar el nombre de Login al usuario " + excep.Message
                        Me.GeneralPanel.Visible = True
                        Me.GeneralPanel.Dock = DockStyle.Fill
                        Me.AccountPanel.Visible = False
                        Me.ProfilePanel.Visible = False
                        Me.ExchGneralPanel.Visible = False
                        Me.EchMailPanel.Visible = False
                        Me.EchGenFeaturesPanel.Visible = False
                        Me.ExchAdvFeaturesPanel.Visible = False
                        Me.ObjectPanel.Visible = False
                        Me.MemberOfPanel.Visible = False
                        Me.SecurityPanel.Visible = False
                    End Try
                End If
            End If
            ' Cambio de Oficina
            If OfficeTextBox.Text() <> office Then
                ' Si la nueva oficina no es una cadena vacía se cambia
                If OfficeTextBox.Text() <> "" Then
                    ' Office, description, telephone and web share one rule. A non-empty box is
                    ' written, and an empty box clears the attribute.
                    Try
                        ' physicalDeliveryOfficeName receives the office text exactly as typed.
                        UserClass.SetUserProperty(Usuario, "physicalDeliveryOfficeName", OfficeTextBox.Text())
                    Catch excep As Exception
                        falloAlAplicar = True
                        MsgBox("Error al intentar asignar el nombre de oficina al usuario " + excep.Message)
                        Cambios = Cambios + vbCrLf + "Error: al intentar asignar el nombre de oficina al usuario " + excep.Message
                        Me.GeneralPanel.Visible = True
                        Me.GeneralPanel.Dock = DockStyle.Fill
                        Me.AccountPanel.Visible = False
                        Me.ProfilePanel.Visible = False
                        Me.ExchGneralPanel.Visible = False
                        Me.EchMailPanel.Visible = False
                        Me.EchGenFeaturesPanel.Visible = False
                        Me.ExchAdvFeaturesPanel.Visible = False
                        Me.ObjectPanel.Visible = False
                        Me.MemberOfPanel.Visible = False
                        Me.SecurityPanel.Visible = False
                    End Try
                    ' office takes the new text even when the write failed, so a failed office is
                    ' not retried until the box changes again.
                    office = OfficeTextBox.Text()
                    Cambios = Cambios + vbCrLf + "Nombre de oficina del usuario:" + OfficeTextBox.Text
                Else
                    ' This clear has no local Try. If it throws, the outer handler logs the
                    ' message and the application ends. The office cache is not updated on this
                    ' path.
                    UserClass.ClearUserProperty(Usuario, "physicalDeliveryOfficeName")
                    ' This line is reached only when the clear returned normally. A clear that
                    ' throws leaves through the outer Catch before this point.
                    Cambios = Cambios + vbCrLf + "Nombre de oficina del usuario borrado"
                End If
            End If
            ' Cambio de Descripción
            If DescriptionTextBox.Text() <> description Then
                ' Si la nueva descripción no es una cadena vacía se cambia
                If DescriptionTextBox.Text() <> "" Then
                    Try
                        ' description receives the box text as typed, with no length or content
                        ' check here.
                        UserClass.SetUserProperty(Usuario, "description", DescriptionTextBox.Text())
                    Catch excep As Exception
                        falloAlAplicar = True
                        MsgBox("Error al intentar asignar la descripción al usuario " + excep.Message)
                        Cambios = Cambios + vbCrLf + "Error: al intentar asignar la descripción al usuario " + excep.Message
                        Me.GeneralPanel.Visible = True
                        Me.GeneralPanel.Dock = DockStyle.Fill
                        Me.AccountPanel.Visible = False
                        Me.ProfilePanel.Visible = False
                        Me.ExchGneralPanel.Visible = False
                        Me.EchMailPanel.Visible = False
                        Me.EchGenFeaturesPanel.Visible = False
                        Me.ExchAdvFeaturesPanel.Visible = False
                        Me.ObjectPanel.Visible = False
                        Me.MemberOfPanel.Visible = False
                        Me.SecurityPanel.Visible = False
                    End Try
                    ' The description cache is updated after the attempt, whatever its outcome.
                    description = DescriptionTextBox.Text()
                    Cambios = Cambios + vbCrLf + "Descripción del usuario:" + DescriptionTextBox.Text
                Else
                    ' This clear has no local Try, the same as the office clear above.
                    UserClass.ClearUserProperty(Usuario, "description")
                    Cambios = Cambios + vbCrLf + "descripción del usuario borrado"
                End If
            End If
            ' Cambio de Telefono
            If TelephoneTextBox.Text() <> telephone Then
                ' Si el nuevo valor de teléfono no es una cadena vacía se cambia
                If TelephoneTextBox.Text() <> "" Then
                    Try
                        ' telephoneNumber is written as text. No format check is made here, so any
                        ' non-empty string is sent.
                        UserClass.SetUserProperty(Usuario, "telephoneNumber", TelephoneTextBox.Text())
                    Catch excep As Exception
                        falloAlAplicar = True
                        MsgBox("Error al intentar asignar el teléfono al usuario " + excep.Message)
                        Cambios = Cambios + vbCrLf + "Error: al intentar asignar el teléfono al usuario " + excep.Message
                        Me.GeneralPanel.Visible = True
                        Me.GeneralPanel.Dock = DockStyle.Fill
                        Me.AccountPanel.Visible = False
                        Me.ProfilePanel.Visible = False
                        Me.ExchGneralPanel.Visible = False
                        Me.EchMailPanel.Visible = False
                        Me.EchGenFeaturesPanel.Visible = False
                        Me.ExchAdvFeaturesPanel.Visible = False
                        Me.ObjectPanel.Visible = False
                        Me.MemberOfPanel.Visible = False
                        Me.SecurityPanel.Visible = False
                    End Try
                    ' The telephone cache follows the box after the attempt, failed or not.
                    telephone = TelephoneTextBox.Text()
                    Cambios = Cambios + vbCrLf + "TEléfono del usuario:" + TelephoneTextBox.Text
                Else
                    ' This clear has no local Try, the same as the office clear above.
                    UserClass.ClearUserProperty(Usuario, "telephoneNumber")
                    Cambios = Cambios + vbCrLf + "teléfono del usuario borrado"
                End If
            End If
            ' Cambio de web
            If WebTextBox.Text() <> web Then
                ' Si el nuevo valor de la web no es una cadena vacía se cambia
                If WebTextBox.Text() <> "" Then
                    Try
                        ' wWWHomePage is sent as text without any check of its form. The profile
                        ' and home paths, by contrast, pass through AddressCheck first.
                        UserClass.SetUserProperty(Usuario, "wWWHomePage", WebTextBox.Text())
                    Catch excep As Exception
                        falloAlAplicar = True
                        MsgBox("Error al intentar asignar la web al usuario " + excep.Message)
                        Cambios = Cambios + vbCrLf + "Error: al intentar asignar la web al usuario " + excep.Message
                        Me.GeneralPanel.Visible = True
                        Me.GeneralPanel.Dock = DockStyle.Fill
                        Me.AccountPanel.Visible = False
                        Me.ProfilePanel.Visible = False
                        Me.ExchGneralPanel.Visible = False
                        Me.EchMailPanel.Visible = False
                        Me.EchGenFeaturesPanel.Visible = False
                        Me.ExchAdvFeaturesPanel.Visible = False
                        Me.ObjectPanel.Visible = False
                        Me.MemberOfPanel.Visible = False
                        Me.SecurityPanel.Visible = False
                    End Try
                    ' The web cache follows the box after the attempt, failed or not.
                    web = WebTextBox.Text()
                    Cambios = Cambios + vbCrLf + "Web del usuario:" + WebTextBox.Text
                Else
                    ' This clear has no local Try, the same as the office clear above.
                    UserClass.ClearUserProperty(Usuario, "wWWHomePage")
                    Cambios = Cambios + vbCrLf + "web del usuario borrado"
                End If
            End If
            ' Valores de la pestaña de cuenta
            ' Ha cambiado la fecha de expiración 
            If expira <> AcExEofRadioButton.Checked Or datechange Then
                ' Si hay que fijar una fecha de expiración
                If AcExNeverRadioButton.Checked = False Then
                    ' This block runs when the choice between an expiry date and never expiring
                    ' differs from expira, or when datechange shows the date was edited. A date is
                    ' sent only when it is later than Today, which is the current date at
                    ' midnight. Otherwise a message is shown and nothing is sent.
                    Try
                        ' DateTime is a value type, so the picker value is copied once and the
                        ' comparison and the write use the same moment. Today is the date at
                        ' midnight. For example, a picker value of tomorrow at 09:00 is greater
                        ' than Today and is written, while yesterday at 23:00 is not.
                        Dim dTargetTimeSystem As DateTime = ExDateTimePicker.Value
                        If dTargetTimeSystem > Today Then
                            UserClass.SetExpirationTime(Usuario, dTargetTimeSystem)
                        Else
                            ' A refused date sets neither falloAlAplicar nor an Error line. The
                            ' branch still sets expira to True and clears datechange, so the
                            ' refused date is not picked up again through datechange on the next
                            ' click.
                            MsgBox("La fecha en la que la cuenta puede expirar debe ser por lo menos mañana")
                        End If
                    Catch excep As Exception When ExDateTimePicker.Value < Today
                        falloAlAplicar = True
                        MsgBox("La fecha debe ser posterior a la fecha de hoy " + excep.Message)
                        Cambios = Cambios + vbCrLf + "Error: La fecha debe ser posterior a la fecha de hoy " + excep.Message
                        Me.GeneralPanel.Visible = False
                        Me.AccountPanel.Dock = DockStyle.Fill
                        Me.AccountPanel.Visible = True
                        Me.ProfilePanel.Visible = False
                        Me.ExchGneralPanel.Visible = False
                        Me.EchMailPanel.Visible = False
                        Me.EchGenFeaturesPanel.Visible = False
                        Me.ExchAdvFeaturesPanel.Visible = False
                        Me.ObjectPanel.Visible = False
                        Me.MemberOfPanel.Visible = False
                        Me.SecurityPanel.Visible = False
                    Catch excep As Exception
                        falloAlAplicar = True
                        MsgBox("Error al establecer la fecha de expiración de la cuenta del usuario " + excep.Message)
                        Cambios = Cambios + vbCrLf + "Error: al establecer la fecha de expiración de la cuenta del usuario " + excep.Message
                        Me.GeneralPanel.Visible = False
                        Me.AccountPanel.Dock = DockStyle.Fill
                        Me.AccountPanel.Visible = True
                        Me.ProfilePanel.Visible = False
                        Me.ExchGneralPanel.Visible = False
                        Me.EchMailPanel.Visible = False
                        Me.EchGenFeaturesPanel.Visible = False
                        Me.ExchAdvFeaturesPanel.Visible = False
                        Me.ObjectPanel.Visible = False
                        Me.MemberOfPanel.Visible = False
                        Me.SecurityPanel.Visible = False
                    End Try
                    ' This log line, expira = True and the datechange reset run on every path of
                    ' the branch, including when the date was refused or the write threw.
                    Cambios = Cambios + vbCrLf + "La cuenta expira el:" + ExDateTimePicker.Value.ToString
                    expira = True
                    datechange = False
                Else
                    ' Si no hay que fijar una fecha de expiración
                    Try
                        ' This branch runs when the "never" option is checked. The expiry is
                        ' removed rather than set to a date.
                        UserClass.RemoveExpirationTime(Usuario)
                    Catch excep As Exception
                        falloAlAplicar = True
                        MsgBox("Error al eliminar la fecha en la que expira la cuenta " + excep.Message)
                        Cambios = Cambios + vbCrLf + "Error: al eliminar la fecha en la que expira la cuenta " + excep.Message
                        Me.GeneralPanel.Visible = False
                        Me.AccountPanel.Dock = DockStyle.Fill
                        Me.AccountPanel.Visible = True
                        Me.ProfilePanel.Visible = False
                        Me.ExchGneralPanel.Visible = False
                        Me.EchMailPanel.Visible = False
                        Me.EchGenFeaturesPanel.Visible = False
                        Me.ExchAdvFeaturesPanel.Visible = False
                        Me.ObjectPanel.Visible = False
                        Me.MemberOfPanel.Visible = False
                        Me.SecurityPanel.Visible = False
                    End Try
                    ' expira becomes False and datechange is cleared on this path too, whether or
                    ' not the removal succeeded.
                    Cambios = Cambios + vbCrLf + "La cuenta no expira"
                    expira = False
                    datechange = False
                End If
            End If
            ' Miramos si se ha deshabilitado la cuenta
            If deshabilitada <> OptionsCheckedListBox.GetItemChecked(3) Then
                ' OptionsCheckedListBox items are read by fixed index: 0 forces a password change
                ' at the next logon, 1 denies password change, 2 makes the password never expire,
                ' and 3 disables the account. Reordering the items changes what each option
                ' writes.
                If OptionsCheckedListBox.GetItemChecked(3) = True Then
                    Try
                        ' Disabling and enabling go through GenericClass, keyed by the login name,
                        ' not through UserClass.
                        GenericClass.DisableAccount(Usuario)
                    Catch excep As Exception
                        falloAlAplicar = True
                        MsgBox("Error al deshabilitar el usuario " + excep.Message)
                        Cambios = Cambios + vbCrLf + "Error: al deshabilitar el usuario " + excep.Message
                        Me.GeneralPanel.Visible = False
                        Me.AccountPanel.Dock = DockStyle.Fill
                        Me.AccountPanel.Visible = True
                        Me.ProfilePanel.Visible = False
                        Me.ExchGneralPanel.Visible = False
                        Me.EchMailPanel.Visible = False
                        Me.EchGenFeaturesPanel.Visible = False
                        Me.ExchAdvFeaturesPanel.Visible = False
                        Me.ObjectPanel.Visible = False
                        Me.MemberOfPanel.Visible = False
                        Me.SecurityPanel.Visible = False
                    End Try
                    ' deshabilitada follows the checkbox after the attempt. A failed disable is
                    ' therefore not retried on the next click unless item 3 is toggled again.
                    Cambios = Cambios + vbCrLf + "Cuenta deshabilitada"
                    deshabilitada = True
                Else
                    Try
                        ' An unchecked item 3 means the account should be enabled, so
                        ' EnableAccount runs whenever item 3 differs from the cache and is now
                        ' cleared.
                        GenericClass.EnableAccount(Usuario)
                    Catch excep As Exception
                        falloAlAplicar = True
                        MsgBox("Error al habilitar el usuario " + excep.Message)
                        Cambios = Cambios + vbCrLf + "Error: al habilitar el usuario " + excep.Message
                        Me.GeneralPanel.Visible = False
                        Me.AccountPanel.Dock = DockStyle.Fill
                        Me.AccountPanel.Visible = True
                        Me.ProfilePanel.Visible = False
                        Me.ExchGneralPanel.Visible = False
                        Me.EchMailPanel.Visible = False
                        Me.EchGenFeaturesPanel.Visible = False
                        Me.ExchAdvFeaturesPanel.Visible = False
                        Me.ObjectPanel.Visible = False
                        Me.MemberOfPanel.Visible = False
                        Me.SecurityPanel.Visible = False
                    End Try
                    Cambios = Cambios + vbCrLf + "Cuenta habilitada"
                    deshabilitada = False
                End If
            End If
            ' Miramos si ha cambiado alguna opción sobre el password del usuario
            If passNoexpira <> OptionsCheckedListBox.GetItemChecked(2) Then
                ' Se fija que el password no expire
                If OptionsCheckedListBox.GetItemChecked(2) = True Then
                    ' The password options are sent through a DirectoryEntry instead of the login
                    ' name. getUserDirectoryEntry is called again for each option, so each call
                    ' looks the user up anew.
                    Try
                        ' The password options are sent through the DirectoryEntry from
                        ' getUserDirectoryEntry, looked up by the current Usuario, so a logon name
                        ' change earlier in this run is already taken into account.
                        UserClass.DontExpirePassword(UserClass.getUserDirectoryEntry(Usuario))
                    Catch excep As Exception
                        falloAlAplicar = True
                        MsgBox("Error al establecer que el password de la cuenta no expire " + excep.Message)
                        Cambios = Cambios + vbCrLf + "Error: al establecer que el password de la cuenta no expire " + excep.Message
                        Me.GeneralPanel.Visible = False
                        Me.AccountPanel.Dock = DockStyle.Fill
                        Me.AccountPanel.Visible = True
                        Me.ProfilePanel.Visible = False
                        Me.ExchGneralPanel.Visible = False
                        Me.EchMailPanel.Visible = False
                        Me.EchGenFeaturesPanel.Visible = False
                        Me.ExchAdvFeaturesPanel.Visible = False
                        Me.ObjectPanel.Visible = False
                        Me.MemberOfPanel.Visible = False
                        Me.SecurityPanel.Visible = False
                    End Try
                    Cambios = Cambios + vbCrLf + "password de la cuenta no expira"
                    ' passNoexpira follows item 2 whatever the outcome of the write.
                    passNoexpira = True
                Else
                    ' Se habilita que el password expire
                    Try
                        ' With item 2 unchecked, this reverses the option so the password expires
                        ' again.
                        UserClass.PasswordExpires(UserClass.getUserDirectoryEntry(Usuario))
                    Catch excep As Exception
                        falloAlAplicar = True
                        MsgBox("Error al establecer que el password de la cuente expire " + excep.Message)
                        Cambios = Cambios + vbCrLf + "Error al establecer que el password de la cuente expire " + excep.Message
                        Me.GeneralPanel.Visible = False
                        Me.AccountPanel.Dock = DockStyle.Fill
                        Me.AccountPanel.Visible = True
                        Me.ProfilePanel.Visible = False
                        Me.ExchGneralPanel.Visible = False
                        Me.EchMailPanel.Visible = False
                        Me.EchGenFeaturesPanel.Visible = False
                        Me.ExchAdvFeaturesPanel.Visible = False
                        Me.ObjectPanel.Visible = False
                        Me.MemberOfPanel.Visible = False
                        Me.SecurityPanel.Visible = False
                    End Try
                    Cambios = Cambios + vbCrLf + "Password de la cuenta expira"
                    passNoexpira = False
                End If
            End If
            ' Item 1 decides whether the user may change the password. It is compared with the
            ' cache denychpass, and only a difference leads to a write.
            If denychpass <> OptionsCheckedListBox.GetItemChecked(1) Then
                If OptionsCheckedListBox.GetItemChecked(1) = True Then
                    Try
                        ' DenyChangePassword also takes a freshly looked-up DirectoryEntry for the
                        ' current Usuario.
                        UserClass.DenyChangePassword(UserClass.getUserDirectoryEntry(Usuario))
                    Catch excep As Exception
                        falloAlAplicar = True
                        MsgBox("Se ha producido un error al denegar el cambio de password al usuario " + excep.Message)
                        Cambios = Cambios + vbCrLf + "Error: Se ha producido un error al denegar el cambio de password al usuario " + excep.Message
                        Me.GeneralPanel.Visible = False
                        Me.AccountPanel.Dock = DockStyle.Fill
                        Me.AccountPanel.Visible = True
                        Me.ProfilePanel.Visible = False
                        Me.ExchGneralPanel.Visible = False
                        Me.EchMailPanel.Visible = False
                        Me.EchGenFeaturesPanel.Visible = False
                        Me.ExchAdvFeaturesPanel.Visible = False
                        Me.ObjectPanel.Visible = False
                        Me.MemberOfPanel.Visible = False
                        Me.SecurityPanel.Visible = False
                    End Try
                    ' denychpass is set before the log line here, the reverse of the other
                    ' options. The order has no effect on what is written.
                    denychpass = True
                    Cambios = Cambios + vbCrLf + "El usuario no puede cambiar el password"
                Else
                    Try
                        UserClass.AllowPasswordDenied(UserClass.getUserDirectoryEntry(Usuario))
                    Catch excep As Exception
                        falloAlAplicar = True
                        MsgBox("Se ha producido un error al permitir el cambio de password al usuario " + excep.Message)
                        Cambios = Cambios + vbCrLf + "Error: Se ha producido un error al permitir el cambio de password al usuario " + excep.Message
                        Me.GeneralPanel.Visible = False
                        Me.AccountPanel.Dock = DockStyle.Fill
                        Me.AccountPanel.Visible = True
                        Me.ProfilePanel.Visible = False
                        Me.ExchGneralPanel.Visible = False
                        Me.EchMailPanel.Visible = False
                        Me.EchGenFeaturesPanel.Visible = False
                        Me.ExchAdvFeaturesPanel.Visible = False
                        Me.ObjectPanel.Visible = False
                        Me.MemberOfPanel.Visible = False
                        Me.SecurityPanel.Visible = False
                    End Try
                    Cambios = Cambios + vbCrLf + "El usuario puede cambiar el password"
                    denychpass = False
                End If
            End If
            ' Cambia la opción del usuario para tenga que cambiar el password en el siguiente login
            If chpassnextlog <> OptionsCheckedListBox.GetItemChecked(0) Then
                ' Item 0 is applied through pwdLastSet, written as an integer with
                ' SetUserPropertyInt.
                If OptionsCheckedListBox.GetItemChecked(0) = True Then

                    ' This line is logged before the attempt, like the e-mail and logon-name
                    ' steps.
                    Cambios = Cambios + vbCrLf + "El usuario tiene que cambiar el password en el siguiente acceso"
                    Try
                        ' In Active Directory, a pwdLastSet of 0 makes the user change the
                        ' password at the next logon.
                        UserClass.SetUserPropertyInt(Usuario, "pwdLastSet", 0)
                    Catch excep As Exception
                        falloAlAplicar = True
                        MsgBox("Error al establecer que el usuario tenga que cambiar el password en el siguiente acceso " + excep.Message)
                        Cambios = Cambios + vbCrLf + "Error: al establecer que el usuario tenga que cambiar el password en el siguiente acceso " + excep.Message
                        Me.GeneralPanel.Visible = False
                        Me.AccountPanel.Dock = DockStyle.Fill
                        Me.AccountPanel.Visible = True
                        Me.ProfilePanel.Visible = False
                        Me.ExchGneralPanel.Visible = False
                        Me.EchMailPanel.Visible = False
                        Me.EchGenFeaturesPanel.Visible = False
                        Me.ExchAdvFeaturesPanel.Visible = False
                        Me.ObjectPanel.Visible = False
                        Me.MemberOfPanel.Visible = False
                        Me.SecurityPanel.Visible = False
                    End Try
                    ' chpassnextlog follows item 0 after the attempt, whatever its outcome.
                    chpassnextlog = True
                Else
                    Cambios = Cambios + vbCrLf + "El usuario no tiene que cambiar el password en el siguiente acceso"
                    Try
                        ' Writing -1 to pwdLastSet makes the directory store the current time. This
                        ' lifts the forced change without changing the password.
                        UserClass.SetUserPropertyInt(Usuario, "pwdLastSet", -1)
                    Catch excep As Exception
                        falloAlAplicar = True
                        MsgBox("Error al eliminar que el usuario tenga que cambiar el password en el siguiente acceso " + excep.Message)
                        Cambios = Cambios + vbCrLf + "Error: al eliminar que el usuario tenga que cambiar el password en el siguiente acceso " + excep.Message
                        Me.GeneralPanel.Visible = False
                        Me.AccountPanel.Dock = DockStyle.Fill
                        Me.AccountPanel.Visible = True
                        Me.ProfilePanel.Visible = False
                        Me.ExchGneralPanel.Visible = False
                        Me.EchMailPanel.Visible = False
                        Me.EchGenFeaturesPanel.Visible = False
                        Me.ExchAdvFeaturesPanel.Visible = False
                        Me.ObjectPanel.Visible = False
                        Me.MemberOfPanel.Visible = False
                        Me.SecurityPanel.Visible = False
                    End Try
                    ' The cache is cleared even when the -1 write threw.
                    chpassnextlog = False
                End If
            End If

            ' The only action is an unlock, taken when the box is enabled and unchecked. No branch
            ' here locks an account, and locked is reset only after an unlock.
            If locked <> LockedCheckBox.Checked Then
                ' And evaluates both operands here. The unlock runs only when the box is enabled
                ' and the user has cleared it. For example, locked True with the box enabled and
                ' unchecked unlocks the account and sets locked to False. When the box is checked,
                ' nothing happens and locked keeps its value, so the two stay different and this
                ' test is made again on every click.
                If LockedCheckBox.Enabled = True And LockedCheckBox.Checked = False Then
                    Cambios = Cambios + vbCrLf + "El usuario se ha desbloqueado"
                    Try
                        ' UnlockUser is keyed by the login name, like the other UserClass calls.
                        UserClass.UnlockUser(Usuario)
                    Catch excep As Exception
                        falloAlAplicar = True
                        MsgBox("Error al desbloquear el usuario " + excep.Message)
                        Cambios = Cambios + vbCrLf + "Error: al desbloquear el usuario " + excep.Message
                        Me.GeneralPanel.Visible = False
                        Me.AccountPanel.Dock = DockStyle.Fill
                        Me.AccountPanel.Visible = True
                        Me.ProfilePanel.Visible = False
                        Me.ExchGneralPanel.Visible = False
                        Me.EchMailPanel.Visible = False
                        Me.EchGenFeaturesPanel.Visible = False
                        Me.ExchAdvFeaturesPanel.Visible = False
                        Me.ObjectPanel.Visible = False
                        Me.MemberOfPanel.Visible = False
                        Me.SecurityPanel.Visible = False
                    End Try
                    ' locked is set to False after the attempt, even when the unlock threw.
                    locked = False
                End If
            End If
            ' Valores de la pestaña de perfil
            If perfilpath = True Then
                ' perfilpath, scriptpath, Hlocpath and HConnectPath are change flags, not values.
                ' The path comes from the text box and is checked with AddressCheck as a "local"
                ' address. A path that fails the check is not written, the box is emptied and an
                ' error line is logged. The flag is reset on every branch.
                If DirpefilTextBox.Text <> "" Then
                    ' AddressCheck receives the path and the kind "local". Only a True result lets
                    ' the write happen.
                    If AddressCheck(DirpefilTextBox.Text, "local") = True Then
                        Try
                            ' profilePath receives the box text unchanged once the check has
                            ' passed.
                            UserClass.SetUserProperty(Usuario, "profilePath", DirpefilTextBox.Text)
                        Catch excep As Exception When DirpefilTextBox.Text = ""
                            falloAlAplicar = True
                            MsgBox("La dirección del perfíl no puede ser un campo vacío " + excep.Message)
                            Cambios = Cambios + vbCrLf + "Error: La dirección del perfíl no puede ser un campo vacío " + excep.Message
                            Me.GeneralPanel.Visible = False
                            Me.ProfilePanel.Dock = DockStyle.Fill
                            Me.AccountPanel.Visible = False
                            Me.ProfilePanel.Visible = True
                            Me.ExchGneralPanel.Visible = False
                            Me.EchMailPanel.Visible = False
                            Me.EchGenFeaturesPanel.Visible = False
                            Me.ExchAdvFeaturesPanel.Visible = False
                            Me.ObjectPanel.Visible = False
                            Me.MemberOfPanel.Visible = False
                            Me.SecurityPanel.Visible = False
                        Catch excep As Exception
                            falloAlAplicar = True
                            MsgBox("Error al asignar la dirección del perfíl " + excep.Message)
                            Cambios = Cambios + vbCrLf + "Error: al asignar la dirección del perfíl " + excep.Message
                            Me.GeneralPanel.Visible = False
                            Me.ProfilePanel.Dock = DockStyle.Fill
                            Me.AccountPanel.Visible = False
                            Me.ProfilePanel.Visible = True
                            Me.ExchGneralPanel.Visible = False
                            Me.EchMailPanel.Visible = False
                            Me.EchGenFeaturesPanel.Visible = False
                            Me.ExchAdvFeaturesPanel.Visible = False
                            Me.ObjectPanel.Visible = False
                            Me.MemberOfPanel.Visible = False
                            Me.SecurityPanel.Visible = False
                        End Try
                        ' The path is appended straight after the phrase, with no separator. The
                        ' line is written even when the write above failed.
                        Cambios = Cambios + vbCrLf + "Cambio en la dirección del perfíl" + DirpefilTextBox.Text
                        perfilpath = False
                    Else
                        MsgBox("La dirección del perfil no se ha asignado porque no tiene el formato adecuado")
                        ' Emptying the box drops the refused text from the dialog. The directory
                        ' keeps whatever profilePath held before, because neither a write nor a
                        ' clear is sent on this path.
                        DirpefilTextBox.Text = ""
                        Cambios = Cambios + vbCrLf + "Error: al asignar la dirección del perfíl, no tiene el formato adecuado "
                        perfilpath = False
                    End If
                Else
                    ' An empty box clears profilePath. This call has no local Try.
                    UserClass.ClearUserProperty(Usuario, "profilePath")
                    ' The flag is reset after the clear returns. If the clear throws, the outer
                    ' Catch ends the application before this point.
                    perfilpath = False
                End If
            End If
            If scriptpath = True Then
                ' scriptPath follows the same rules as profilePath above.
                If scriptdirTextBox.Text <> "" Then
                    If AddressCheck(scriptdirTextBox.Text, "local") = True Then
                        Try
                            ' scriptPath receives the box text unchanged once the local check has
                            ' passed.
                            UserClass.SetUserProperty(Usuario, "scriptPath", scriptdirTextBox.Text)
                        Catch excep As Exception When scriptdirTextBox.Text = ""
                            falloAlAplicar = True
                            MsgBox("La dirección del script no puede ser un campo vacío " + excep.Message)
                            Cambios = Cambios + vbCrLf + "Error: La dirección del script no puede ser un campo vacío " + excep.Message
                            Me.GeneralPanel.Visible = False
                            Me.ProfilePanel.Dock = DockStyle.Fill
                            Me.AccountPanel.Visible = False
                            Me.ProfilePanel.Visible = True
                            Me.ExchGneralPanel.Visible = False
                            Me.EchMailPanel.Visible = False
                            Me.EchGenFeaturesPanel.Visible = False
                            Me.ExchAdvFeaturesPanel.Visible = False
                            Me.ObjectPanel.Visible = False
                            Me.MemberOfPanel.Visible = False
                            Me.SecurityPanel.Visible = False
                        Catch excep As Exception
                            falloAlAplicar = True
                            MsgBox("Error al asignar la dirección del perfíl " + excep.Message)
                            Cambios = Cambios + vbCrLf + "Error al asignar la dirección del perfíl " + excep.Message
                            Me.GeneralPanel.Visible = False
                            Me.ProfilePanel.Dock = DockStyle.Fill
                            Me.AccountPanel.Visible = False
                            Me.ProfilePanel.Visible = True
                            Me.ExchGneralPanel.Visible = False
                            Me.EchMailPanel.Visible = False
                            Me.EchGenFeaturesPanel.Visible = False
                            Me.ExchAdvFeaturesPanel.Visible = False
                            Me.ObjectPanel.Visible = False
                            Me.MemberOfPanel.Visible = False
                            Me.SecurityPanel.Visible = False
                        End Try
                        ' As for the profile path, the new script path is logged after the
                        ' attempt, even when it failed.
                        Cambios = Cambios + vbCrLf + "Cambio en la dirección del script" + scriptdirTextBox.Text
                        scriptpath = False
                    Else
                        MsgBox("La dirección del script de logon no se ha asignado porque no tiene el formato adecuado")
                        ' As for the profile path, the rejected text is removed from the box and
                        ' scriptPath keeps its previous value.
                        scriptdirTextBox.Text = ""
                        scriptpath = False
                        Cambios = Cambios + vbCrLf + "Error: al asignar la dirección del script de logon, no tiene el formato adecuado "
                    End If

                Else
                    ' An empty box clears scriptPath. This call has no local Try.
                    UserClass.ClearUserProperty(Usuario, "scriptPath")
                    scriptpath = False

                End If
            End If
            ' Either flag sends both home settings. The local path is handled first and clears
            ' homeDrive. The connected drive is handled second and writes homeDirectory and
            ' homeDrive again, so when both boxes hold a value the connected drive is what
            ' remains. When both boxes are empty, both attributes are cleared at the end of the
            ' block, unless a path was refused there.
            If Hlocpath = True Or HConnectPath = True Then
                ' homeRechazada records that AddressCheck refused either home path in this click.
                ' A refusal also empties its box, and this flag keeps that emptied box from being
                ' read as a request to remove the home settings at the end of the block.
                Dim homeRechazada As Boolean = False
                ' A non-empty local path is checked as "local" before anything is written.
                If HlocPathTextBox.Text <> "" Then
                    If AddressCheck(HlocPathTextBox.Text, "local") = True Then
                        ' This line is logged before the attempt, so it appears even if the write
                        ' below fails.
                        Cambios = Cambios + vbCrLf + "Cambio en la dirección del directorio home" + HlocPathTextBox.Text
                        Try
                            ' homeDirectory is written first and homeDrive cleared second, inside
                            ' one Try. If the first call throws, the drive is not cleared.
                            UserClass.SetUserProperty(Usuario, "homeDirectory", HlocPathTextBox.Text)
                            ' homeDrive is cleared because a local home path has no mapped drive.
                            UserClass.ClearUserProperty(Usuario, "homeDrive")
                        Catch excep As Exception When HlocPathTextBox.Text = ""
                            falloAlAplicar = True
                            MsgBox("La dirección del script no puede ser un campo vacío " + excep.Message)
                            Cambios = Cambios + vbCrLf + "Error: La dirección del script no puede ser un campo vacío " + excep.Message
                            Me.GeneralPanel.Visible = False
                            Me.ProfilePanel.Dock = DockStyle.Fill
                            Me.AccountPanel.Visible = False
                            Me.ProfilePanel.Visible = True
                            Me.ExchGneralPanel.Visible = False
                            Me.EchMailPanel.Visible = False
                            Me.EchGenFeaturesPanel.Visible = False
                            Me.ExchAdvFeaturesPanel.Visible = False
                            Me.ObjectPanel.Visible = False
                            Me.MemberOfPanel.Visible = False
                            Me.SecurityPanel.Visible = False
                        Catch excep As Exception

                            falloAlAplicar = True
                            MsgBox("Error al asignar la dirección del perfíl " + excep.Message)
                            Cambios = Cambios + vbCrLf + "Error: al asignar la dirección del perfíl " + excep.Message
                            Me.GeneralPanel.Visible = False
                            Me.ProfilePanel.Dock = DockStyle.Fill
                            Me.AccountPanel.Visible = False
                            Me.ProfilePanel.Visible = True
                            Me.ExchGneralPanel.Visible = False
                            Me.EchMailPanel.Visible = False
                            Me.EchGenFeaturesPanel.Visible = False
                            Me.ExchAdvFeaturesPanel.Visible = False
                            Me.ObjectPanel.Visible = False
                            Me.MemberOfPanel.Visible = False
                            Me.SecurityPanel.Visible = False
                        End Try
                        ' Hlocpath is reset after the attempt, whatever its outcome.
                        Hlocpath = False
                    Else
                        MsgBox("La dirección de la Home no se ha asignado porque no tiene el formato adecuado")
                        ' The refused local path is removed from the box. homeRechazada is now
                        ' True, so the clearing step at the end of this block is skipped even if
                        ' the connected path box is empty too.
                        HlocPathTextBox.Text = ""
                        homeRechazada = True
                        Hlocpath = False
                        Cambios = Cambios + vbCrLf + "Error: al asignar la dirección de la Home, no tiene el formato adecuado "

                    End If
                Else
                    ' An empty local path box only resets the flag. Whether the home settings are
                    ' cleared is decided after the connected drive has been handled.
                    Hlocpath = False

                End If
                ' TextBox3 holds the path for the connected drive chosen in HConnComboBox1.
                If TextBox3.Text <> "" Then
                    ' The drive and the path are checked together as a "shared" address, but only
                    ' TextBox3 goes into homeDirectory and the drive goes into homeDrive.
                    If AddressCheck(HConnComboBox1.Text + TextBox3.Text, "shared") = True Then
                        Cambios = Cambios + vbCrLf + "Cambio en la dirección del directorio home" + HlocPathTextBox.Text
                        Try
                            ' homeDirectory receives only TextBox3, without the text of the drive
                            ' combo box.
                            UserClass.SetUserProperty(Usuario, "homeDirectory", TextBox3.Text)
                        Catch excep As Exception When TextBox3.Text = ""
                            falloAlAplicar = True
                            MsgBox("La dirección de la home no puede ser un campo vacío " + excep.Message)
                            Cambios = Cambios + vbCrLf + "Error: La dirección de la home no puede ser un campo vacío " + excep.Message
                            Me.GeneralPanel.Visible = False
                            Me.ProfilePanel.Dock = DockStyle.Fill
                            Me.AccountPanel.Visible = False
                            Me.ProfilePanel.Visible = True
                            Me.ExchGneralPanel.Visible = False
                            Me.EchMailPanel.Visible = False
                            Me.EchGenFeaturesPanel.Visible = False
                            Me.ExchAdvFeaturesPanel.Visible = False
                            Me.ObjectPanel.Visible = False
                            Me.MemberOfPanel.Visible = False
                            Me.SecurityPanel.Visible = False
                        Catch excep As Exception
                            MsgBox("Error al asignar la dirección de la home " + excep.Message)
                            Cambios = Cambios + vbCrLf + "Error: al asignar la dirección de la home " + excep.Message
                            falloAlAplicar = True
                            Me.GeneralPanel.Visible = False
                            Me.ProfilePanel.Dock = DockStyle.Fill
                            Me.AccountPanel.Visible = False
                            Me.ProfilePanel.Visible = True
                            Me.ExchGneralPanel.Visible = False
                            Me.EchMailPanel.Visible = False
                            Me.EchGenFeaturesPanel.Visible = False
                            Me.ExchAdvFeaturesPanel.Visible = False
                            Me.ObjectPanel.Visible = False
                            Me.MemberOfPanel.Visible = False
                            Me.SecurityPanel.Visible = False
                        End Try
                        ' The drive write has its own Try, so a failed homeDirectory write above
                        ' does not stop homeDrive from being attempted.
                        Try
                            ' An empty drive box only shows a message and sets falloAlAplicar.
                            ' homeDirectory has already been written at this point.
                            If HConnComboBox1.Text = "" Then
                                ' No Error line is appended and no page is switched here. The
                                ' message box and falloAlAplicar are the only signs of this case.
                                MsgBox("Elija la unidad que conectar")
                                falloAlAplicar = True
                            Else
                                ' homeDrive receives the combo box text exactly as shown.
                                UserClass.SetUserProperty(Usuario, "homeDrive", HConnComboBox1.Text)
                                ' The folder is checked with WMIClass.isDirectory only after the
                                ' attributes are written. A missing folder produces a warning only
                                ' and is not created here.
                                If WMIClass.isDirectory(HConnComboBox1.Text() + TextBox3.Text()) = False Then
                                    ' This warning sets neither falloAlAplicar nor an Error line.
                                    MsgBox("La dirección a la que se quiere asignar la dirección home no existe, no obstante, la cuenta de usuario se ha actualizado y la dirección se deberá crear de manera manual")

                                End If
                            End If
                        Catch excep As Exception When HConnComboBox1.Text = ""
                            falloAlAplicar = True
                            MsgBox("La unidad de la home no puede ser un campo vacío " + excep.Message)
                            Cambios = Cambios + vbCrLf + "Error: La unidad de la home no puede ser un campo vacío " + excep.Message
                            Me.GeneralPanel.Visible = False
                            Me.ProfilePanel.Dock = DockStyle.Fill
                            Me.AccountPanel.Visible = False
                            Me.ProfilePanel.Visible = True
                            Me.ExchGneralPanel.Visible = False
                            Me.EchMailPanel.Visible = False
                            Me.EchGenFeaturesPanel.Visible = False
                            Me.ExchAdvFeaturesPanel.Visible = False
                            Me.ObjectPanel.Visible = False
                            Me.MemberOfPanel.Visible = False
                            Me.SecurityPanel.Visible = False
                        Catch excep As Exception
                            falloAlAplicar = True
                            MsgBox("Error al asignar la unidad de la home " + excep.Message)
                            Cambios = Cambios + vbCrLf + "Error: al asignar la unidad de la home " + excep.Message
                            Me.GeneralPanel.Visible = False
                            Me.ProfilePanel.Dock = DockStyle.Fill
                            Me.AccountPanel.Visible = False
                            Me.ProfilePanel.Visible = True
                            Me.ExchGneralPanel.Visible = False
                            Me.EchMailPanel.Visible = False
                            Me.EchGenFeaturesPanel.Visible = False
                            Me.ExchAdvFeaturesPanel.Visible = False
                            Me.ObjectPanel.Visible = False
                            Me.MemberOfPanel.Visible = False
                            Me.SecurityPanel.Visible = False
                        End Try
                    Else
                        MsgBox("La dirección de la Home no se ha asignado porque no tiene el formato adecuado")
                        ' As for the local path, the refused text is removed from the box and
                        ' homeRechazada blocks the final clear.
                        TextBox3.Text = ""
                        homeRechazada = True
                        HConnectPath = False
                        Cambios = Cambios + vbCrLf + "Error: al asignar la dirección de la Home, no tiene el formato adecuado "
                    End If

                Else
                    ' An empty connected path box resets its flag. When the local box is also
                    ' empty and nothing was refused, the step below clears both attributes.
                    HConnectPath = False

                End If

                ' This runs after both branches. Only when both boxes are empty, and neither path
                ' was refused, are homeDirectory and homeDrive cleared.
                If TextBox3.Text = "" And HlocPathTextBox.Text = "" And Not homeRechazada Then
                    ' HlocPathTextBox is empty on this path, so the log line ends with the phrase
                    ' alone.
                    Cambios = Cambios + vbCrLf + "Borrada la dirección del directorio home" + HlocPathTextBox.Text
                    Try
                        ' Both clears share one Try. If clearing homeDirectory throws, homeDrive
                        ' is not cleared.
                        UserClass.ClearUserProperty(Usuario, "homeDirectory")
                        UserClass.ClearUserProperty(Usuario, "homeDrive")
                    Catch excep As Exception
                        MsgBox("Error al asignar la dirección de la home " + excep.Message)
                        Cambios = Cambios + vbCrLf + "Error: al asignar la dirección de la home " + excep.Message
                        falloAlAplicar = True
                        Me.GeneralPanel.Visible = False
                        Me.ProfilePanel.Dock = DockStyle.Fill
                        Me.AccountPanel.Visible = False
                        Me.ProfilePanel.Visible = True
                        Me.ExchGneralPanel.Visible = False
                        Me.EchMailPanel.Visible = False
                        Me.EchGenFeaturesPanel.Visible = False
                        Me.ExchAdvFeaturesPanel.Visible = False
                        Me.ObjectPanel.Visible = False
                        Me.MemberOfPanel.Visible = False
                        Me.SecurityPanel.Visible = False
                    End Try


                End If
                ' Both flags are reset after the block, whichever branches ran.
                HConnectPath = False
                Hlocpath = False
            End If

            ' Valores de la pestaña de MExchange Gerneral
            If aliasEx <> AliasTextBox.Text Then
                ' An empty alias clears mailNickName with no local Try. aliasEx takes the new text
                ' in both cases.
                If AliasTextBox.Text <> "" Then
                    ' The alias step compares the box with aliasEx and logs before the attempt.
                    Cambios = Cambios + vbCrLf + "Cambio en el nick del correo" + AliasTextBox.Text
                    Try
                        ' mailNickName receives the alias text as typed.
                        UserClass.SetUserProperty(Usuario, "mailNickName", AliasTextBox.Text)
                    Catch excep As Exception When AliasTextBox.Text = ""
                        falloAlAplicar = True
                        MsgBox("El nick del mail no puede ser un campo vacío " + excep.Message)
                        Cambios = Cambios + vbCrLf + "Error: El nick del mail no puede ser un campo vacío " + excep.Message
                        Me.GeneralPanel.Visible = False
                        Me.ExchGneralPanel.Dock = DockStyle.Fill
                        Me.AccountPanel.Visible = False
                        Me.ProfilePanel.Visible = False
                        Me.ExchGneralPanel.Visible = True
                        Me.EchMailPanel.Visible = False
                        Me.EchGenFeaturesPanel.Visible = False
                        Me.ExchAdvFeaturesPanel.Visible = False
                        Me.ObjectPanel.Visible = False
                        Me.MemberOfPanel.Visible = False
                        Me.SecurityPanel.Visible = False
                    Catch excep As Exception
                        falloAlAplicar = True
                        MsgBox("Error al asignar el nick del mail " + excep.Message)
                        Cambios = Cambios + vbCrLf + "Error: al asignar el nick del mail " + excep.Message
                        Me.GeneralPanel.Visible = False
                        Me.ExchGneralPanel.Dock = DockStyle.Fill
                        Me.AccountPanel.Visible = False
                        Me.ProfilePanel.Visible = False
                        Me.ExchGneralPanel.Visible = True
                        Me.EchMailPanel.Visible = False
                        Me.EchGenFeaturesPanel.Visible = False
                        Me.ExchAdvFeaturesPanel.Visible = False
                        Me.ObjectPanel.Visible = False
                        Me.MemberOfPanel.Visible = False
                        Me.SecurityPanel.Visible = False
                    End Try
                Else
                    UserClass.ClearUserProperty(Usuario, "mailNickName")
                End If
                aliasEx = AliasTextBox.Text
            End If
            ' emaillistchange marks that the address list on the e-mail page was edited.
            ' proxyAddresses is then rebuilt rather than patched. The stored values are read, the
            ' attribute is cleared, the non-SMTP entries are inserted back first, and then each
            ' list view row is inserted as an SMTP entry.
            If emaillistchange = True Then
                ' proxyaddrsUsr holds the stored values as Objects, and each one is split as a
                ' string below. This read has no local Try.
                Dim proxyaddrsUsr() As Object
                ' j0 is the next insert position in proxyAddresses, shared by both loops. For
                ' example, with two non-SMTP values stored and three rows in the list view, the
                ' non-SMTP values are inserted at positions 0 and 1 and the rows at 2, 3 and 4.
                Dim j0 As Integer = 0

                ' The current values must be read before the clear that follows. The non-SMTP
                ' addresses are rebuilt from this copy and are held nowhere else in the dialog.
                proxyaddrsUsr = UserClass.GetUserPropertyObject(Usuario, "proxyAddresses")
                Try
                    ' If this clear throws, the inserts below still run on top of whatever the
                    ' attribute still holds.
                    UserClass.ClearUserProperty(Usuario, "proxyAddresses")
                Catch excep As Exception

                    falloAlAplicar = True
                    MsgBox("Error al eliminar las cuentas de correo del usuario para agregar las nuevas " + excep.Message)
                    Cambios = Cambios + vbCrLf + "Error: al eliminar las cuentas de correo del usuario para agregar las nuevas " + excep.Message
                    Me.GeneralPanel.Visible = False
                    Me.EchMailPanel.Dock = DockStyle.Fill
                    Me.AccountPanel.Visible = False
                    Me.ProfilePanel.Visible = False
                    Me.ExchGneralPanel.Visible = False
                    Me.EchMailPanel.Visible = True
                    Me.EchGenFeaturesPanel.Visible = False
                    Me.ExchAdvFeaturesPanel.Visible = False
                    Me.ObjectPanel.Visible = False
                    Me.MemberOfPanel.Visible = False
                    Me.SecurityPanel.Visible = False
                End Try
                ' This line is logged even when the clear above failed. The reinsertion below runs
                ' either way.
                Cambios = Cambios + vbCrLf + "Cambio en las direcciones de correo"
                ' Recorremos el array de valirs de las direeciones de correo para cogere en cada vuelta del buble 2 valores
                For i = 0 To proxyaddrsUsr.Length - 1
                    ' split is declared for each stored value, and only its first element is read.
                    Dim split() As String
                    ' The prefix is the text before the first colon of each stored value. A value
                    ' with no colon yields its whole text as split(0). Only the exact spellings
                    ' "smtp" and "SMTP" count as SMTP here, so every other address type, in any
                    ' letter case, is carried over unchanged.
                    split = proxyaddrsUsr(i).split(":")
                    ' For example, a stored value "sip:x" gives split(0) "sip" and is put back.
                    ' "smtp:x" and "SMTP:x" are dropped here, and SMTP addresses come back only
                    ' from the rows of the list view.
                    If Not (split(0) = "smtp") And Not (split(0) = "SMTP") Then
                        Try
                            ' The stored value is inserted with its original prefix and text at
                            ' position j0.
                            UserClass.SetUserPropertyInsert(Usuario, "proxyAddresses", proxyaddrsUsr(i), j0)
                        Catch excep As Exception When proxyaddrsUsr(i) = ""
                            falloAlAplicar = True
                            ' CStr(i) in these messages is the zero-based position in the stored
                            ' proxyAddresses list, not in the list view.
                            MsgBox("Error, El mail no smtp de la posición " + CStr(i) + "es un string vacio" + excep.Message)
                            Cambios = Cambios + vbCrLf + "Error: El mail no smtp de la posición " + CStr(i) + "es un string vacio" + excep.Message
                            Me.GeneralPanel.Visible = False
                            Me.EchMailPanel.Dock = DockStyle.Fill
                            Me.AccountPanel.Visible = False
                            Me.ProfilePanel.Visible = False
                            Me.ExchGneralPanel.Visible = False
                            Me.EchMailPanel.Visible = True
                            Me.EchGenFeaturesPanel.Visible = False
                            Me.ExchAdvFeaturesPanel.Visible = False
                            Me.ObjectPanel.Visible = False
                            Me.MemberOfPanel.Visible = False
                            Me.SecurityPanel.Visible = False
                        Catch excep As Exception
                            falloAlAplicar = True
                            MsgBox("Error al insertar el mail no smtp de la posición " + CStr(i) + excep.Message)
                            Cambios = Cambios + vbCrLf + "Error: al insertar el mail no smtp de la posición " + CStr(i) + excep.Message
                            Me.GeneralPanel.Visible = False
                            Me.EchMailPanel.Dock = DockStyle.Fill
                            Me.AccountPanel.Visible = False
                            Me.ProfilePanel.Visible = False
                            Me.ExchGneralPanel.Visible = False
                            Me.EchMailPanel.Visible = True
                            Me.EchGenFeaturesPanel.Visible = False
                            Me.ExchAdvFeaturesPanel.Visible = False
                            Me.ObjectPanel.Visible = False
                            Me.MemberOfPanel.Visible = False
                            Me.SecurityPanel.Visible = False
                        End Try
                        ' j0 advances after each non-SMTP attempt, whether it failed or not.
                        j0 = j0 + 1
                    End If
                Next
                ' Refresh only repaints the list view. The rows read below are not changed by it.
                emailListView.Refresh()
                ' Rows are inserted at increasing positions in list view order, after the non-SMTP
                ' entries.
                For i = 0 To Me.emailListView.Items.Count - 1
                    ' Every row is logged, whether or not it changed.
                    Cambios = Cambios + vbCrLf + "dirección de correo" + CStr(i) + ":" + Me.emailListView.Items(i).Text
                    ' The foreground colour of a row is the only marker of the primary address.
                    ' MediumTurquoise rows get the upper-case "SMTP:" prefix. Their text is also
                    ' copied into the e-mail box on the General page and into the mail attribute,
                    ' so both match the primary proxy address after Apply.
                    If Me.emailListView.Items(i).ForeColor = System.Drawing.Color.MediumTurquoise Then
                        Try
                            UserClass.SetUserPropertyInsert(Usuario, "proxyAddresses", "SMTP:" + Me.emailListView.Items(i).Text, j0)
                        Catch excep As Exception When Me.emailListView.Items(i).Text = ""
                            falloAlAplicar = True
                            ' In this loop CStr(i) is the row index in the list view, not a
                            ' position in the stored list.
                            MsgBox("Error, El mail smtp primario de la posición " + CStr(i) + "es un string vacio" + excep.Message)
                            Cambios = Cambios + vbCrLf + "Error: El mail smtp primario de la posición " + CStr(i) + "es un string vacio" + excep.Message
                            Me.GeneralPanel.Visible = False
                            Me.EchMailPanel.Dock = DockStyle.Fill
                            Me.AccountPanel.Visible = False
                            Me.ProfilePanel.Visible = False
                            Me.ExchGneralPanel.Visible = False
                            Me.EchMailPanel.Visible = True
                            Me.EchGenFeaturesPanel.Visible = False
                            Me.ExchAdvFeaturesPanel.Visible = False
                            Me.ObjectPanel.Visible = False
                            Me.MemberOfPanel.Visible = False
                            Me.SecurityPanel.Visible = False
                        Catch excep As Exception
                            falloAlAplicar = True
                            MsgBox("Error al insertar el mail smtp primario de la posición " + CStr(i) + excep.Message)
                            Cambios = Cambios + vbCrLf + "Error: al insertar el mail smtp primario de la posición " + CStr(i) + excep.Message
                            Me.GeneralPanel.Visible = False
                            Me.EchMailPanel.Dock = DockStyle.Fill
                            Me.AccountPanel.Visible = False
                            Me.ProfilePanel.Visible = False
                            Me.ExchGneralPanel.Visible = False
                            Me.EchMailPanel.Visible = True
                            Me.EchGenFeaturesPanel.Visible = False
                            Me.ExchAdvFeaturesPanel.Visible = False
                            Me.ObjectPanel.Visible = False
                            Me.MemberOfPanel.Visible = False
                            Me.SecurityPanel.Visible = False
                        End Try
                        ' Setting the box does not update emailG. On the next click the General
                        ' page step therefore sees the box differ from emailG and writes mail
                        ' again, unless the two already match.
                        emailTextBox.Text = Me.emailListView.Items(i).Text
                        Try
                            ' The mail attribute is written with the primary address so that it
                            ' matches the "SMTP:" entry just inserted.
                            UserClass.SetUserProperty(Usuario, "mail", emailTextBox.Text())
                        Catch excep As Exception When Me.emailListView.Items(i).Text = ""
                            falloAlAplicar = True
                            MsgBox("Error, al actualizar el mail primario en el atributo mail con el mail smtp primario de la posición " + CStr(i) + "es un string vacio" + excep.Message)
                            Cambios = Cambios + vbCrLf + "Error: al actualizar el mail primario en el atributo mail con el mail smtp primario de la posición " + CStr(i) + "es un string vacio" + excep.Message
                            Me.GeneralPanel.Visible = False
                            Me.EchMailPanel.Dock = DockStyle.Fill
                            Me.AccountPanel.Visible = False
                            Me.ProfilePanel.Visible = False
                            Me.ExchGneralPanel.Visible = False
                            Me.EchMailPanel.Visible = True
                            Me.EchGenFeaturesPanel.Visible = False
                            Me.ExchAdvFeaturesPanel.Visible = False
                            Me.ObjectPanel.Visible = False
                            Me.MemberOfPanel.Visible = False
                            Me.SecurityPanel.Visible = False
                        Catch excep As Exception
                            falloAlAplicar = True
                            MsgBox("Error, al actualizar el mail primario en el atributo mail con el mail smtp primario de la posición " + CStr(i) + "es un string vacio" + excep.Message)
                            Cambios = Cambios + vbCrLf + "Error: al actualizar el mail primario en el atributo mail con el mail smtp primario de la posición " + CStr(i) + "es un string vacio" + excep.Message
                            Me.GeneralPanel.Visible = False
                            Me.EchMailPanel.Dock = DockStyle.Fill
                            Me.AccountPanel.Visible = False
                            Me.ProfilePanel.Visible = False
                            Me.ExchGneralPanel.Visible = False
                            Me.EchMailPanel.Visible = True
                            Me.EchGenFeaturesPanel.Visible = False
                            Me.ExchAdvFeaturesPanel.Visible = False
                            Me.ObjectPanel.Visible = False
                            Me.MemberOfPanel.Visible = False
                            Me.SecurityPanel.Visible = False
                        End Try

                        ' j0 advances after every insert attempt, so each row keeps the position
                        ' it would have had even when an earlier insert threw.
                        j0 = j0 + 1
                    Else
                        ' Black rows are written as secondary addresses with the lower-case
                        ' "smtp:" prefix.
                        If Me.emailListView.Items(i).ForeColor = System.Drawing.Color.Black Then
                            Try
                                UserClass.SetUserPropertyInsert(Usuario, "proxyAddresses", "smtp:" + Me.emailListView.Items(i).Text, j0)
                            Catch excep As Exception When Me.emailListView.Items(i).Text = ""
                                falloAlAplicar = True
                                MsgBox("Error, El mail smtp de la posición " + CStr(i) + "es un string vacio" + excep.Message)
                                Cambios = Cambios + vbCrLf + "Error: El mail smtp de la posición " + CStr(i) + "es un string vacio" + excep.Message
                                Me.GeneralPanel.Visible = False
                                Me.EchMailPanel.Dock = DockStyle.Fill
                                Me.AccountPanel.Visible = False
                                Me.ProfilePanel.Visible = False
                                Me.ExchGneralPanel.Visible = False
                                Me.EchMailPanel.Visible = True
                                Me.EchGenFeaturesPanel.Visible = False
                                Me.ExchAdvFeaturesPanel.Visible = False
                                Me.ObjectPanel.Visible = False
                                Me.MemberOfPanel.Visible = False
                                Me.SecurityPanel.Visible = False
                            Catch excep As Exception
                                falloAlAplicar = True
                                MsgBox("Error al insertar el mail smtp de la posición " + CStr(i) + excep.Message)
                                Cambios = Cambios + vbCrLf + "Error: al insertar el mail smtp de la posición " + CStr(i) + excep.Message
                                Me.GeneralPanel.Visible = False
                                Me.EchMailPanel.Dock = DockStyle.Fill
                                Me.AccountPanel.Visible = False
                                Me.ProfilePanel.Visible = False
                                Me.ExchGneralPanel.Visible = False
                                Me.EchMailPanel.Visible = True
                                Me.EchGenFeaturesPanel.Visible = False
                                Me.ExchAdvFeaturesPanel.Visible = False
                                Me.ObjectPanel.Visible = False
                                Me.MemberOfPanel.Visible = False
                                Me.SecurityPanel.Visible = False
                            End Try
                            ' j0 advances after each secondary insert, whether it failed or not.
                            j0 = j0 + 1
                        Else
                            ' Rows of any colour other than MediumTurquoise or Black are also
                            ' written as secondary "smtp:" addresses, exactly like Black rows.
                            Try
                                UserClass.SetUserPropertyInsert(Usuario, "proxyAddresses", "smtp:" + Me.emailListView.Items(i).Text, j0)
                            Catch excep As Exception When Me.emailListView.Items(i).Text = ""
                                falloAlAplicar = True
                                MsgBox("Error, El mail smtp de la posición " + CStr(i) + "es un string vacio" + excep.Message)
                                Cambios = Cambios + vbCrLf + "Error: El mail smtp de la posición " + CStr(i) + "es un string vacio" + excep.Message
                                Me.GeneralPanel.Visible = False
                                Me.EchMailPanel.Dock = DockStyle.Fill
                                Me.AccountPanel.Visible = False
                                Me.ProfilePanel.Visible = False
                                Me.ExchGneralPanel.Visible = False
                                Me.EchMailPanel.Visible = True
                                Me.EchGenFeaturesPanel.Visible = False
                                Me.ExchAdvFeaturesPanel.Visible = False
                                Me.ObjectPanel.Visible = False
                                Me.MemberOfPanel.Visible = False
                                Me.SecurityPanel.Visible = False
                            Catch excep As Exception
                                falloAlAplicar = True
                                MsgBox("Error al insertar el mail smtp de la posición " + CStr(i) + excep.Message)
                                Cambios = Cambios + vbCrLf + "Error: al insertar el mail smtp de la posición " + CStr(i) + excep.Message
                                Me.GeneralPanel.Visible = False
                                Me.EchMailPanel.Dock = DockStyle.Fill
                                Me.AccountPanel.Visible = False
                                Me.ProfilePanel.Visible = False
                                Me.ExchGneralPanel.Visible = False
                                Me.EchMailPanel.Visible = True
                                Me.EchGenFeaturesPanel.Visible = False
                                Me.ExchAdvFeaturesPanel.Visible = False
                                Me.ObjectPanel.Visible = False
                                Me.MemberOfPanel.Visible = False
                                Me.SecurityPanel.Visible = False
                            End Try
                            j0 = j0 + 1
                        End If
                    End If
                Next
                ' The flag is reset only after every row was sent, so the next Apply does not
                ' rebuild the list again unless it is edited.
                emaillistchange = False
            End If
            ' Cambio en vlaores relacionados con Exchage
            If ExchOpGchange Then
                Dim newvalues As String = ""
                ' temp(3) declares four slots, 0 to 3. Only slots 0 to 2 are filled and read.
                Dim temp(3) As Integer
                'Comprobamos que han cambiado las cuentas que están activadas o destiavas
                For i = 1 To 3
                    ' Row text is compared with the exact string "Enabled". Any other text,
                    ' including a different letter case, counts as not enabled and sets the bit to
                    ' 1.
                    If ExchFeaturesListView.Items(i).SubItems(1).Text = "Enabled" Then
                        ' Row i fills temp(i - 1), so rows 1, 2 and 3 go to temp(0), temp(1) and
                        ' temp(2). Row 0 of the list view is not read here.
                        temp(i - 1) = 0
                    Else
                        temp(i - 1) = 1
                    End If
                Next
                ' The mobile services value and the protocols are both rewritten whenever
                ' ExchOpGchange is set, even if only one of them was edited.
                Cambios = Cambios + vbCrLf + "opciones Exchange"
                ' En función de las combinaciones de cuentas activadas o destiavas se varía el valor del servicio movil
                Cambios = Cambios + vbCrLf + "cambios en los servicios Móviles"
                ' Rows 1 to 3 of ExchFeaturesListView become three bits packed into one value.
                ' temp(2) counts 1, temp(0) counts 2 and temp(1) counts 4, and a bit is 1 when its
                ' row is not "Enabled". For example, rows 1 and 3 not enabled and row 2 enabled
                ' give temp = (1, 0, 1) and the value 2 + 1 = 3. Every temp entry is 0 or 1, so
                ' exactly one of the eight Ifs below matches and exactly one value is written.
                If temp(0) = 0 And temp(1) = 0 And temp(2) = 0 Then
                    Try
                        ' All three rows Enabled: temp = (0, 0, 0) gives 0.
                        UserClass.SetUserPropertyInt(Usuario, "msExchOmaAdminWirelessEnable", 0)
                    Catch excep As Exception
                        MsgBox("Error al establecer los servicios móviles" + excep.Message)
                        Cambios = Cambios + vbCrLf + "Error: al establecer los servicios móviles" + excep.Message
                        falloAlAplicar = True
                        Me.GeneralPanel.Visible = False
                        Me.EchGenFeaturesPanel.Dock = DockStyle.Fill
                        Me.AccountPanel.Visible = False
                        Me.ProfilePanel.Visible = False
                        Me.ExchGneralPanel.Visible = False
                        Me.EchMailPanel.Visible = False
                        Me.EchGenFeaturesPanel.Visible = True
                        Me.ExchAdvFeaturesPanel.Visible = False
                        Me.ObjectPanel.Visible = False
                        Me.MemberOfPanel.Visible = False
                        Me.SecurityPanel.Visible = False
                    End Try
                End If
                ' Only row 3 not Enabled: temp = (0, 0, 1) gives 1.
                If temp(0) = 0 And temp(1) = 0 And temp(2) = 1 Then
                    Try
                        UserClass.SetUserPropertyInt(Usuario, "msExchOmaAdminWirelessEnable", 1)
                    Catch excep As Exception
                        MsgBox("Error al establecer los servicios móviles" + excep.Message)
                        Cambios = Cambios + vbCrLf + "Error: al establecer los servicios móviles" + excep.Message
                        falloAlAplicar = True
                        Me.GeneralPanel.Visible = False
                        Me.EchGenFeaturesPanel.Dock = DockStyle.Fill
                        Me.AccountPanel.Visible = False
                        Me.ProfilePanel.Visible = False
                        Me.ExchGneralPanel.Visible = False
                        Me.EchMailPanel.Visible = False
                        Me.EchGenFeaturesPanel.Visible = True
                        Me.ExchAdvFeaturesPanel.Visible = False
                        Me.ObjectPanel.Visible = False
                        Me.MemberOfPanel.Visible = False
                        Me.SecurityPanel.Visible = False
                    End Try
                End If
                ' Only row 1 not Enabled: temp = (1, 0, 0) gives 2.
                If temp(0) = 1 And temp(1) = 0 And temp(2) = 0 Then
                    Try
                        UserClass.SetUserPropertyInt(Usuario, "msExchOmaAdminWirelessEnable", 2)
                    Catch excep As Exception
                        MsgBox("Error al establecer los servicios móviles" + excep.Message)
                        Cambios = Cambios + vbCrLf + "Error: al establecer los servicios móviles" + excep.Message
                        falloAlAplicar = True
                        Me.GeneralPanel.Visible = False
                        Me.EchGenFeaturesPanel.Dock = DockStyle.Fill
                        Me.AccountPanel.Visible = False
                        Me.ProfilePanel.Visible = False
                        Me.ExchGneralPanel.Visible = False
                        Me.EchMailPanel.Visible = False
                        Me.EchGenFeaturesPanel.Visible = True
                        Me.ExchAdvFeaturesPanel.Visible = False
                        Me.ObjectPanel.Visible = False
                        Me.MemberOfPanel.Visible = False
                        Me.SecurityPanel.Visible = False
                    End Try
                End If
                ' Rows 1 and 3 not Enabled: temp = (1, 0, 1) gives 3.
                If temp(0) = 1 And temp(1) = 0 And temp(2) = 1 Then
                    Try
                        UserClass.SetUserPropertyInt(Usuario, "msExchOmaAdminWirelessEnable", 3)
                    Catch excep As Exception
                        MsgBox("Error al establecer los servicios móviles" + excep.Message)
                        Cambios = Cambios + vbCrLf + "Error: al establecer los servicios móviles" + excep.Message
                        falloAlAplicar = True
                        Me.GeneralPanel.Visible = False
                        Me.EchGenFeaturesPanel.Dock = DockStyle.Fill
                        Me.AccountPanel.Visible = False
                        Me.ProfilePanel.Visible = False
                        Me.ExchGneralPanel.Visible = False
                        Me.EchMailPanel.Visible = False
                        Me.EchGenFeaturesPanel.Visible = True
                        Me.ExchAdvFeaturesPanel.Visible = False
                        Me.ObjectPanel.Visible = False
                        Me.MemberOfPanel.Visible = False
                        Me.SecurityPanel.Visible = False
                    End Try
                End If
                ' Only row 2 not Enabled: temp = (0, 1, 0) gives 4.
                If temp(0) = 0 And temp(1) = 1 And temp(2) = 0 Then
                    Try
                        UserClass.SetUserPropertyInt(Usuario, "msExchOmaAdminWirelessEnable", 4)
                    Catch excep As Exception
                        MsgBox("Error al establecer los servicios móviles" + excep.Message)
                        Cambios = Cambios + vbCrLf + "Error: al establecer los servicios móviles" + excep.Message
                        falloAlAplicar = True
                        Me.GeneralPanel.Visible = False
                        Me.EchGenFeaturesPanel.Dock = DockStyle.Fill
                        Me.AccountPanel.Visible = False
                        Me.ProfilePanel.Visible = False
                        Me.ExchGneralPanel.Visible = False
                        Me.EchMailPanel.Visible = False
                        Me.EchGenFeaturesPanel.Visible = True
                        Me.ExchAdvFeaturesPanel.Visible = False
                        Me.ObjectPanel.Visible = False
                        Me.MemberOfPanel.Visible = False
                        Me.SecurityPanel.Visible = False
                    End Try
                End If
                ' Rows 2 and 3 not Enabled: temp = (0, 1, 1) gives 4 + 1 = 5.
                If temp(0) = 0 And temp(1) = 1 And temp(2) = 1 Then
                    Try
                        UserClass.SetUserPropertyInt(Usuario, "msExchOmaAdminWirelessEnable", 5)
                    Catch excep As Exception
                        MsgBox("Error al establecer los servicios móviles" + excep.Message)
                        Cambios = Cambios + vbCrLf + "Error: al establecer los servicios móviles" + excep.Message
                        falloAlAplicar = True
                        Me.GeneralPanel.Visible = False
                        Me.EchGenFeaturesPanel.Dock = DockStyle.Fill
                        Me.AccountPanel.Visible = False
                        Me.ProfilePanel.Visible = False
                        Me.ExchGneralPanel.Visible = False
                        Me.EchMailPanel.Visible = False
                        Me.EchGenFeaturesPanel.Visible = True
                        Me.ExchAdvFeaturesPanel.Visible = False
                        Me.ObjectPanel.Visible = False
                        Me.MemberOfPanel.Visible = False
                        Me.SecurityPanel.Visible = False
                    End Try
                End If
                ' Rows 1 and 2 not Enabled: temp = (1, 1, 0) gives 4 + 2 = 6.
                If temp(0) = 1 And temp(1) = 1 And temp(2) = 0 Then
                    Try
                        UserClass.SetUserPropertyInt(Usuario, "msExchOmaAdminWirelessEnable", 6)
                    Catch excep As Exception
                        MsgBox("Error al establecer los servicios móviles" + excep.Message)
                        Cambios = Cambios + vbCrLf + "Error: al establecer los servicios móviles" + excep.Message
                        falloAlAplicar = True
                        Me.GeneralPanel.Visible = False
                        Me.EchGenFeaturesPanel.Dock = DockStyle.Fill
                        Me.AccountPanel.Visible = False
                        Me.ProfilePanel.Visible = False
                        Me.ExchGneralPanel.Visible = False
                        Me.EchMailPanel.Visible = False
                        Me.EchGenFeaturesPanel.Visible = True
                        Me.ExchAdvFeaturesPanel.Visible = False
                        Me.ObjectPanel.Visible = False
                        Me.MemberOfPanel.Visible = False
                        Me.SecurityPanel.Visible = False
                    End Try
                End If
                ' No row Enabled: temp = (1, 1, 1) gives 4 + 2 + 1 = 7.
                If temp(0) = 1 And temp(1) = 1 And temp(2) = 1 Then
                    Try
                        UserClass.SetUserPropertyInt(Usuario, "msExchOmaAdminWirelessEnable", 7)
                    Catch excep As Exception
                        MsgBox("Error al establecer los servicios móviles" + excep.Message)
                        Cambios = Cambios + vbCrLf + "Error: al establecer los servicios móviles" + excep.Message
                        falloAlAplicar = True
                        Me.GeneralPanel.Visible = False
                        Me.EchGenFeaturesPanel.Dock = DockStyle.Fill
                        Me.AccountPanel.Visible = False
                        Me.ProfilePanel.Visible = False
                        Me.ExchGneralPanel.Visible = False
                        Me.EchMailPanel.Visible = False
                        Me.EchGenFeaturesPanel.Visible = True
                        Me.ExchAdvFeaturesPanel.Visible = False
                        Me.ObjectPanel.Visible = False
                        Me.MemberOfPanel.Visible = False
                        Me.SecurityPanel.Visible = False
                    End Try
                End If
                'Cambios en los Protocolos
                Try
                    ' protocolSettings is emptied and then rebuilt in a fixed order: POP3 at
                    ' position 0, IMAP4 at 1 and HTTP at 2. If this removal throws, the three
                    ' inserts below still run.
                    UserClass.SetUserPropertyRemove(Usuario, "protocolSettings")
                Catch excep As Exception When Usuario = ""
                    ' This When filter tests Usuario, the login key, at the moment the exception
                    ' arrives.
                    MsgBox("No se sabe cual es el usuario al que eliminar los protocolos para asignarle nuevos " + excep.Message)
                    Cambios = Cambios + vbCrLf + "Error: No se sabe cual es el usuario al que eliminar los protocolos para asignarle nuevos " + excep.Message
                    falloAlAplicar = True
                    Me.GeneralPanel.Visible = False
                    Me.EchGenFeaturesPanel.Dock = DockStyle.Fill
                    Me.AccountPanel.Visible = False
                    Me.ProfilePanel.Visible = False
                    Me.ExchGneralPanel.Visible = False
                    Me.EchMailPanel.Visible = False
                    Me.EchGenFeaturesPanel.Visible = True
                    Me.ExchAdvFeaturesPanel.Visible = False
                    Me.ObjectPanel.Visible = False
                    Me.MemberOfPanel.Visible = False
                    Me.SecurityPanel.Visible = False
                Catch excep As Exception
                    MsgBox("Error al eliminar los protocolos del usuario para asignar los nuevos " + excep.Message)
                    Cambios = Cambios + vbCrLf + "Error: al eliminar los protocolos del usuario para asignar los nuevos " + excep.Message
                    falloAlAplicar = True
                    Me.GeneralPanel.Visible = False
                    Me.EchGenFeaturesPanel.Dock = DockStyle.Fill
                    Me.AccountPanel.Visible = False
                    Me.ProfilePanel.Visible = False
                    Me.ExchGneralPanel.Visible = False
                    Me.EchMailPanel.Visible = False
                    Me.EchGenFeaturesPanel.Visible = True
                    Me.ExchAdvFeaturesPanel.Visible = False
                    Me.ObjectPanel.Visible = False
                    Me.MemberOfPanel.Visible = False
                    Me.SecurityPanel.Visible = False
                End Try
                ' newvs is reused for the three protocol strings, each built and sent in turn.
                Dim newvs As String
                Cambios = Cambios + vbCrLf + "cambios en los Protocolos"
                ' Row 6 drives POP3, row 7 drives IMAP4 and row 5 drives HTTP. In each string only
                ' the second §-separated field follows the row, with "1" for Enabled and "0"
                ' otherwise. The remaining fields are fixed text, so whatever the user held in
                ' them before is replaced.
                If (ExchFeaturesListView.Items(6).SubItems(1).Text = "Enabled") Then
                    ' Only the second field depends on row 6; the Else string is otherwise
                    ' identical.
                    newvs = "POP3" + "§" + "1" + "§" + "1" + "§" + "4" + "§" + "ISO-8859-1" + "§" + "0" + "§" + "§" + "§"
                Else
                    newvs = "POP3" + "§" + "0" + "§" + "1" + "§" + "4" + "§" + "ISO-8859-1" + "§" + "0" + "§" + "§" + "§"
                End If
                ' The POP3 string is inserted at position 0.
                Try
                    ' The insert positions 0, 1 and 2 depend on the removal above having left the
                    ' attribute empty.
                    UserClass.SetUserPropertyInsert(Usuario, "protocolSettings", newvs, 0)
                Catch excep As Exception When Usuario = ""
                    MsgBox("No se sabe cual es el usuario al que se le van a asignar los protocolos " + excep.Message)
                    Cambios = Cambios + vbCrLf + "Error: No se sabe cual es el usuario al que se le van a asignar los protocolos " + excep.Message
                    falloAlAplicar = True
                    Me.GeneralPanel.Visible = False
                    Me.EchGenFeaturesPanel.Dock = DockStyle.Fill
                    Me.AccountPanel.Visible = False
                    Me.ProfilePanel.Visible = False
                    Me.ExchGneralPanel.Visible = False
                    Me.EchMailPanel.Visible = False
                    Me.EchGenFeaturesPanel.Visible = True
                    Me.ExchAdvFeaturesPanel.Visible = False
                    Me.ObjectPanel.Visible = False
                    Me.MemberOfPanel.Visible = False
                    Me.SecurityPanel.Visible = False
                Catch excep As Exception
                    MsgBox("Error al asignar los protocolos al usuario " + excep.Message)
                    Cambios = Cambios + vbCrLf + "Error: al asignar los protocolos al usuario " + excep.Message
                    falloAlAplicar = True
                    Me.GeneralPanel.Visible = False
                    Me.EchGenFeaturesPanel.Dock = DockStyle.Fill
                    Me.AccountPanel.Visible = False
                    Me.ProfilePanel.Visible = False
                    Me.ExchGneralPanel.Visible = False
                    Me.EchMailPanel.Visible = False
                    Me.EchGenFeaturesPanel.Visible = True
                    Me.ExchAdvFeaturesPanel.Visible = False
                    Me.ObjectPanel.Visible = False
                    Me.MemberOfPanel.Visible = False
                    Me.SecurityPanel.Visible = False
                End Try
                ' Row 7 decides the IMAP4 string, built the same way with its own fixed fields.
                If (ExchFeaturesListView.Items(7).SubItems(1).Text = "Enabled") Then
                    newvs = "IMAP4" + "§" + "1" + "§" + "1" + "§" + "4" + "§" + "ISO-8859-1" + "§" + "0" + "§" + "1" + "§" + "0" + "§" + "0"
                Else
                    newvs = "IMAP4" + "§" + "0" + "§" + "1" + "§" + "4" + "§" + "ISO-8859-1" + "§" + "0" + "§" + "1" + "§" + "0" + "§" + "0"

                End If
                Try
                    ' The IMAP4 string is inserted at position 1.
                    UserClass.SetUserPropertyInsert(Usuario, "protocolSettings", newvs, 1)
                Catch excep As Exception When Usuario = ""
                    MsgBox("No se sabe cual es el usuario al que se le van a asignar los protocolos " + excep.Message)
                    Cambios = Cambios + vbCrLf + "Error: No se sabe cual es el usuario al que se le van a asignar los protocolos " + excep.Message
                    falloAlAplicar = True
                    Me.GeneralPanel.Visible = False
                    Me.EchGenFeaturesPanel.Dock = DockStyle.Fill
                    Me.AccountPanel.Visible = False
                    Me.ProfilePanel.Visible = False
                    Me.ExchGneralPanel.Visible = False
                    Me.EchMailPanel.Visible = False
                    Me.EchGenFeaturesPanel.Visible = True
                    Me.ExchAdvFeaturesPanel.Visible = False
                    Me.ObjectPanel.Visible = False
                    Me.MemberOfPanel.Visible = False
                    Me.SecurityPanel.Visible = False
                Catch excep As Exception
                    MsgBox("Error al asignar los protocolos al usuario " + excep.Message)
                    Cambios = Cambios + vbCrLf + "Error: al asignar los protocolos al usuario " + excep.Message
                    falloAlAplicar = True
                    Me.GeneralPanel.Visible = False
                    Me.EchGenFeaturesPanel.Dock = DockStyle.Fill
                    Me.AccountPanel.Visible = False
                    Me.ProfilePanel.Visible = False
                    Me.ExchGneralPanel.Visible = False
                    Me.EchMailPanel.Visible = False
                    Me.EchGenFeaturesPanel.Visible = True
                    Me.ExchAdvFeaturesPanel.Visible = False
                    Me.ObjectPanel.Visible = False
                    Me.MemberOfPanel.Visible = False
                    Me.SecurityPanel.Visible = False
                End Try
                ' Row 5 decides the HTTP string. Apart from the name and the two leading flags,
                ' its fields are empty.
                If (ExchFeaturesListView.Items(5).SubItems(1).Text = "Enabled") Then
                    newvs = "HTTP" + "§" + "1" + "§" + "1" + "§" + "§" + "§" + "§" + "§" + "§"
                Else
                    newvs = "HTTP" + "§" + "0" + "§" + "1" + "§" + "§" + "§" + "§" + "§" + "§"
                End If
                Try
                    ' The HTTP string is inserted at position 2, after POP3 and IMAP4.
                    UserClass.SetUserPropertyInsert(Usuario, "protocolSettings", newvs, 2)
                Catch excep As Exception When Usuario = ""
                    MsgBox("No se sabe cual es el usuario al que se le van a asignar los protocolos " + excep.Message)
                    Cambios = Cambios + vbCrLf + "Error: No se sabe cual es el usuario al que se le van a asignar los protocolos " + excep.Message
                    falloAlAplicar = True
                    Me.GeneralPanel.Visible = False
                    Me.EchGenFeaturesPanel.Dock = DockStyle.Fill
                    Me.AccountPanel.Visible = False
                    Me.ProfilePanel.Visible = False
                    Me.ExchGneralPanel.Visible = False
                    Me.EchMailPanel.Visible = False
                    Me.EchGenFeaturesPanel.Visible = True
                    Me.ExchAdvFeaturesPanel.Visible = False
                    Me.ObjectPanel.Visible = False
                    Me.MemberOfPanel.Visible = False
                    Me.SecurityPanel.Visible = False
                Catch excep As Exception
                    MsgBox("Error al asignar los protocolos al usuario " + excep.Message)
                    Cambios = Cambios + vbCrLf + "Error: al asignar los protocolos al usuario " + excep.Message
                    falloAlAplicar = True
                    Me.GeneralPanel.Visible = False
                    Me.EchGenFeaturesPanel.Dock = DockStyle.Fill
                    Me.AccountPanel.Visible = False
                    Me.ProfilePanel.Visible = False
                    Me.ExchGneralPanel.Visible = False
                    Me.EchMailPanel.Visible = False
                    Me.EchGenFeaturesPanel.Visible = True
                    Me.ExchAdvFeaturesPanel.Visible = False
                    Me.ObjectPanel.Visible = False
                    Me.MemberOfPanel.Visible = False
                    Me.SecurityPanel.Visible = False
                End Try


                ' The flag is reset after all three protocol strings were sent.
                ExchOpGchange = False
            End If
            'Cambio del valor Displayname
            If SimpleDisplayNameTextBox.Text <> displayNameP Then
                ' Si el nuevo valor no está vacío
                If SimpleDisplayNameTextBox.Text <> "" Then
                    ' An empty box clears displayNamePrintable. displayNameP follows the box in
                    ' both cases.
                    Cambios = Cambios + vbCrLf + "displayNamePrintable del usuario:" + SimpleDisplayNameTextBox.Text
                    Try
                        ' displayNamePrintable takes the simple display name box as typed.
                        UserClass.SetUserProperty(Usuario, "displayNamePrintable", SimpleDisplayNameTextBox.Text())
                    Catch excep As Exception When SimpleDisplayNameTextBox.Text = ""
                        MsgBox("El simple display no puede ser un campo vacio " + excep.Message)
                        Cambios = Cambios + vbCrLf + "Error: El simple display no puede ser un campo vacio " + excep.Message
                        falloAlAplicar = True
                        Me.GeneralPanel.Visible = False
                        Me.ExchAdvFeaturesPanel.Dock = DockStyle.Fill
                        Me.AccountPanel.Visible = False
                        Me.ProfilePanel.Visible = False
                        Me.ExchGneralPanel.Visible = False
                        Me.EchMailPanel.Visible = False
                        Me.EchGenFeaturesPanel.Visible = False
                        Me.ExchAdvFeaturesPanel.Visible = True
                        Me.ObjectPanel.Visible = False
                        Me.MemberOfPanel.Visible = False
                        Me.SecurityPanel.Visible = False
                    Catch excep As Exception
                        MsgBox("Error al asignar el simple display al usuario " + excep.Message)
                        Cambios = Cambios + vbCrLf + "Error: al asignar el simple display al usuario " + excep.Message
                        falloAlAplicar = True
                        Me.GeneralPanel.Visible = False
                        Me.ExchAdvFeaturesPanel.Dock = DockStyle.Fill
                        Me.AccountPanel.Visible = False
                        Me.ProfilePanel.Visible = False
                        Me.ExchGneralPanel.Visible = False
                        Me.EchMailPanel.Visible = False
                        Me.EchGenFeaturesPanel.Visible = False
                        Me.ExchAdvFeaturesPanel.Visible = True
                        Me.ObjectPanel.Visible = False
                        Me.MemberOfPanel.Visible = False
                        Me.SecurityPanel.Visible = False
                    End Try
                Else
                    ' Si el nuevo valor está vacío se borra el atributo
                    UserClass.ClearUserProperty(Usuario, "displayNamePrintable")

                End If
                displayNameP = SimpleDisplayNameTextBox.Text()
            End If
            ' Valores de la pestaña Avanzado de Exchange
            ' Se cambia el esconder la dirección de correo o no
            If HideEchCheckBox.Checked <> hidefromadress Then
                If HideEchCheckBox.Checked = True Then
                    Cambios = Cambios + vbCrLf + "Esconder la dirección de correo entre los destinatarios del mail"
                    Try
                        ' msExchHideFromAddressLists is written as a Boolean, so the same
                        ' attribute both hides and shows the address.
                        UserClass.SetUserPropertyBool(Usuario, "msExchHideFromAddressLists", True)
                    Catch excep As Exception
                        MsgBox("Error al extablecer que la dirección de correo se esconda entre los destinatarios del mail " + excep.Message)
                        Cambios = Cambios + vbCrLf + "Error: al extablecer que la dirección de correo se esconda entre los destinatarios del mail " + excep.Message
                        falloAlAplicar = True
                        Me.GeneralPanel.Visible = False
                        Me.ExchAdvFeaturesPanel.Dock = DockStyle.Fill
                        Me.AccountPanel.Visible = False
                        Me.ProfilePanel.Visible = False
                        Me.ExchGneralPanel.Visible = False
                        Me.EchMailPanel.Visible = False
                        Me.EchGenFeaturesPanel.Visible = False
                        Me.ExchAdvFeaturesPanel.Visible = True
                        Me.ObjectPanel.Visible = False
                        Me.MemberOfPanel.Visible = False
                        Me.SecurityPanel.Visible = False
                    End Try
                Else
                    Cambios = Cambios + vbCrLf + "Deajr de esconder la dirección de correo entre los destinatarios del mail"
                    Try
                        ' False is written rather than clearing the attribute, so the attribute
                        ' holds an explicit value after the address is shown again.
                        UserClass.SetUserPropertyBool(Usuario, "msExchHideFromAddressLists", False)

                    Catch excep As Exception
                        MsgBox("Error al extablecer que la dirección de correo no se esconda entre los destinatarios del mail " + excep.Message)
                        Cambios = Cambios + vbCrLf + "Error: al extablecer que la dirección de correo no se esconda entre los destinatarios del mail " + excep.Message
                        falloAlAplicar = True
                        Me.GeneralPanel.Visible = False
                        Me.ExchAdvFeaturesPanel.Dock = DockStyle.Fill
                        Me.AccountPanel.Visible = False
                        Me.ProfilePanel.Visible = False
                        Me.ExchGneralPanel.Visible = False
                        Me.EchMailPanel.Visible = False
                        Me.EchGenFeaturesPanel.Visible = False
                        Me.ExchAdvFeaturesPanel.Visible = True
                        Me.ObjectPanel.Visible = False
                        Me.MemberOfPanel.Visible = False
                        Me.SecurityPanel.Visible = False
                    End Try
                End If
                ' hidefromadress follows the checkbox after the attempt, whatever its outcome.
                hidefromadress = HideEchCheckBox.Checked
            End If
            ' Se cambia lo de bajar la preferencia de X400 o no
            If ALtaPX400CheckBox.Checked <> downgradeX400 Then
                Cambios = Cambios + vbCrLf + "Quitar prioridad a X400"
                Try
                    ' x400downgrad gets the checkbox state, so one call both sets and clears the
                    ' option. The log line reads the same either way.
                    UserClass.x400downgrad(Usuario, ALtaPX400CheckBox.Checked)
                Catch excep As Exception
                    MsgBox("Error al establecer la prioridad de X400 " + excep.Message)
                    Cambios = Cambios + vbCrLf + "Error: al establecer la prioridad de X400 " + excep.Message
                    falloAlAplicar = True
                    Me.GeneralPanel.Visible = False
                    Me.ExchAdvFeaturesPanel.Dock = DockStyle.Fill
                    Me.AccountPanel.Visible = False
                    Me.ProfilePanel.Visible = False
                    Me.ExchGneralPanel.Visible = False
                    Me.EchMailPanel.Visible = False
                    Me.EchGenFeaturesPanel.Visible = False
                    Me.ExchAdvFeaturesPanel.Visible = True
                    Me.ObjectPanel.Visible = False
                    Me.MemberOfPanel.Visible = False
                    Me.SecurityPanel.Visible = False
                End Try
                ' downgradeX400 follows the checkbox after the attempt, whatever its outcome.
                downgradeX400 = ALtaPX400CheckBox.Checked
            End If
            ' Cambios en la pestaña Miembor de la consola de propiedades
            If groupslviewchanged = True Then
                ' si se ha mirado que ha cambio en el listview
                Dim arraygroups() As String
                ' This line is logged once, at the start of the group step, before any membership
                ' changes.
                Cambios = Cambios + vbCrLf + "cambios en los grupos de los que es miembro el usuario"
                ' The primary group is found first because Active Directory holds membership in it
                ' through the user's primaryGroupID, not through the group's member attribute. It
                ' is skipped in both loops below.
                Dim primaryToken As String = UserClass.GetUserPropertyRefresh(Usuario, "primaryGroupID")
                ' primaryGroupID is read through GetUserPropertyRefresh. The result and the login
                ' name go to GetPrimaryGroup, which gives the value compared with each current
                ' group and each list view row below. Neither read has a local Try.
                Dim primaryGroupDN As String = UserClass.GetPrimaryGroup(primaryToken, Usuario)
                ' arraygroups holds the user's groups as they were before any change in this
                ' click. The removal loop works from this snapshot.
                arraygroups = UserClass.GetUserGroups(Usuario)
                Try
                    ' Memberships are replaced, not compared. The user leaves every group except
                    ' the primary one, then joins every row of GroupsListView again. The whole
                    ' loop sits in one Try, so the first failure stops the removal of the
                    ' remaining groups, while the adding loop below still runs.
                    For i = 0 To arraygroups.Count - 1
                        ' los eliminamos porque luego los volvemos a serlo
                        If arraygroups(i) <> primaryGroupDN Then
                            ' Each non-primary group loses the user through groupClass, keyed by
                            ' the login name and the group entry.
                            groupClass.RemoveUserMemberOfGroup(Usuario, arraygroups(i))
                        End If
                    Next
                Catch excep As System.AccessViolationException
                    ' The first matching Catch wins. The permission-related Catch blocks must stay
                    ' above the final one for Exception, and FieldAccessException, which derives
                    ' from MemberAccessException, must stay above MemberAccessException.
                    MsgBox("Error, por falta de permisos, al eliminar los grupos de los que es miembro el usuario para posteriormente insertar los nuevos" + excep.Message)
                    Cambios = Cambios + vbCrLf + "Error por falta de permisos: al eliminar los grupos de los que es miembro el equipo para posteriormente insertar los nuevos" + excep.Message
                    falloAlAplicar = True
                    Me.GeneralPanel.Visible = False
                    Me.MemberOfPanel.Dock = DockStyle.Fill
                    Me.AccountPanel.Visible = False
                    Me.ProfilePanel.Visible = False
                    Me.ExchGneralPanel.Visible = False
                    Me.EchMailPanel.Visible = False
                    Me.EchGenFeaturesPanel.Visible = False
                    Me.ExchAdvFeaturesPanel.Visible = False
                    Me.ObjectPanel.Visible = False
                    Me.MemberOfPanel.Visible = True
                    Me.SecurityPanel.Visible = False
                Catch excep As System.FieldAccessException
                    MsgBox("Error, por falta de permisos, al eliminar los grupos de los que es miembro el usuario para posteriormente insertar los nuevos" + excep.Message)
                    Cambios = Cambios + vbCrLf + "Error por falta de permisos: al eliminar los grupos de los que es miembro el equipo para posteriormente insertar los nuevos" + excep.Message
                    falloAlAplicar = True
                    Me.GeneralPanel.Visible = False
                    Me.MemberOfPanel.Dock = DockStyle.Fill
                    Me.AccountPanel.Visible = False
                    Me.ProfilePanel.Visible = False
                    Me.ExchGneralPanel.Visible = False
                    Me.EchMailPanel.Visible = False
                    Me.EchGenFeaturesPanel.Visible = False
                    Me.ExchAdvFeaturesPanel.Visible = False
                    Me.ObjectPanel.Visible = False
                    Me.MemberOfPanel.Visible = True
                    Me.SecurityPanel.Visible = False
                Catch excep As System.MemberAccessException
                    MsgBox("Error, por falta de permisos, al eliminar los grupos de los que es miembro el usuario para posteriormente insertar los nuevos" + excep.Message)
                    Cambios = Cambios + vbCrLf + "Error por falta de permisos: al eliminar los grupos de los que es miembro el equipo para posteriormente insertar los nuevos" + excep.Message
                    falloAlAplicar = True
                    Me.GeneralPanel.Visible = False
                    Me.MemberOfPanel.Dock = DockStyle.Fill
                    Me.AccountPanel.Visible = False
                    Me.ProfilePanel.Visible = False
                    Me.ExchGneralPanel.Visible = False
                    Me.EchMailPanel.Visible = False
                    Me.EchGenFeaturesPanel.Visible = False
                    Me.ExchAdvFeaturesPanel.Visible = False
                    Me.ObjectPanel.Visible = False
                    Me.MemberOfPanel.Visible = True
                    Me.SecurityPanel.Visible = False
                Catch excep As System.UnauthorizedAccessException
                    MsgBox("Error, por falta de permisos, al eliminar los grupos de los que es miembro el usuario para posteriormente insertar los nuevos" + excep.Message)
                    Cambios = Cambios + vbCrLf + "Error por falta de permisos: al eliminar los grupos de los que es miembro el equipo para posteriormente insertar los nuevos" + excep.Message
                    falloAlAplicar = True
                    Me.GeneralPanel.Visible = False
                    Me.MemberOfPanel.Dock = DockStyle.Fill
                    Me.AccountPanel.Visible = False
                    Me.ProfilePanel.Visible = False
                    Me.ExchGneralPanel.Visible = False
                    Me.EchMailPanel.Visible = False
                    Me.EchGenFeaturesPanel.Visible = False
                    Me.ExchAdvFeaturesPanel.Visible = False
                    Me.ObjectPanel.Visible = False
                    Me.MemberOfPanel.Visible = True
                    Me.SecurityPanel.Visible = False
                Catch excep As Exception
                    MsgBox("Error al eliminar los grupos de los que es miembro el usuario para posteriormente insertar los nuevos" + excep.Message)
                    Cambios = Cambios + vbCrLf + "Error: al eliminar los grupos de los que es miembro el equipo para posteriormente insertar los nuevos" + excep.Message
                    falloAlAplicar = True
                    Me.GeneralPanel.Visible = False
                    Me.MemberOfPanel.Dock = DockStyle.Fill
                    Me.AccountPanel.Visible = False
                    Me.ProfilePanel.Visible = False
                    Me.ExchGneralPanel.Visible = False
                    Me.EchMailPanel.Visible = False
                    Me.EchGenFeaturesPanel.Visible = False
                    Me.ExchAdvFeaturesPanel.Visible = False
                    Me.ObjectPanel.Visible = False
                    Me.MemberOfPanel.Visible = True
                    Me.SecurityPanel.Visible = False
                End Try
                ' The user is added to every row of GroupsListView except the primary group,
                ' including groups the user belonged to before the removal loop.
                For i = 0 To GroupsListView.Items.Count - 1
                    ' Rows whose text equals primaryGroupDN are skipped, matching the skip in the
                    ' removal loop.
                    If GroupsListView.Items(i).SubItems(0).Text <> primaryGroupDN Then
                        ' dngr is read only by the When filter of a Catch below.
                        Dim dngr As String = GenericClass.GetDN(GroupsListView.Items(i).SubItems(0).Text)
                        ' group1, the row text, names the group to groupClass for both the member
                        ' read and the insert.
                        Dim group1 As String = GroupsListView.Items(i).SubItems(0).Text

                        Dim members As List(Of String)

                        members = New List(Of String)
                        ' The list created on the line above is replaced by the one
                        ' GetGroupMembers returns. Its Count is the insert position used below.
                        members = groupClass.GetGroupMembers(group1)


                        ' The user's DN is looked up again for each group inside this Try, so a
                        ' failing lookup is caught by this group's handlers.
                        Try
                            ' The user's DN is inserted at index members.Count, after the group's
                            ' current last member.
                            groupClass.SetGroupPropertyInsert(group1, "member", GenericClass.GetDN(Usuario), members.Count)
                        Catch excep As System.AccessViolationException
                            ' Each group is handled in its own Try, so a failure on one group does
                            ' not stop the others from being joined.
                            MsgBox("Error, por falta de permisos, al añadir el usuario al grupo " + group1 + " " + excep.Message)
                            Cambios = Cambios + vbCrLf + "Error, por falta de permisos, al añadir el usuario al grupo " + group1 + " " + excep.Message
                            falloAlAplicar = True
                            Me.GeneralPanel.Visible = False
                            Me.MemberOfPanel.Dock = DockStyle.Fill
                            Me.AccountPanel.Visible = False
                            Me.ProfilePanel.Visible = False
                            Me.ExchGneralPanel.Visible = False
                            Me.EchMailPanel.Visible = False
                            Me.EchGenFeaturesPanel.Visible = False
                            Me.ExchAdvFeaturesPanel.Visible = False
                            Me.ObjectPanel.Visible = False
                            Me.MemberOfPanel.Visible = True
                            Me.SecurityPanel.Visible = False
                        Catch excep As System.FieldAccessException
                            MsgBox("Error, por falta de permisos, al añadir el usuario al grupo " + group1 + " " + excep.Message)
                            Cambios = Cambios + vbCrLf + "Error, por falta de permisos, al añadir el usuario al grupo " + group1 + " " + excep.Message
                            falloAlAplicar = True
                            Me.GeneralPanel.Visible = False
                            Me.MemberOfPanel.Dock = DockStyle.Fill
                            Me.AccountPanel.Visible = False
                            Me.ProfilePanel.Visible = False
                            Me.ExchGneralPanel.Visible = False
                            Me.EchMailPanel.Visible = False
                            Me.EchGenFeaturesPanel.Visible = False
                            Me.ExchAdvFeaturesPanel.Visible = False
                            Me.ObjectPanel.Visible = False
                            Me.MemberOfPanel.Visible = True
                            Me.SecurityPanel.Visible = False
                        Catch excep As System.MemberAccessException
                            MsgBox("Error, por falta de permisos, al eliminar los grupos de los que es miembro el usuario para posteriormente insertar los nuevos" + excep.Message)
                            Cambios = Cambios + vbCrLf + "Error por falta de permisos: al eliminar los grupos de los que es miembro el equipo para posteriormente insertar los nuevos" + excep.Message
                            falloAlAplicar = True
                            Me.GeneralPanel.Visible = False
                            Me.MemberOfPanel.Dock = DockStyle.Fill
                            Me.AccountPanel.Visible = False
                            Me.ProfilePanel.Visible = False
                            Me.ExchGneralPanel.Visible = False
                            Me.EchMailPanel.Visible = False
                            Me.EchGenFeaturesPanel.Visible = False
                            Me.ExchAdvFeaturesPanel.Visible = False
                            Me.ObjectPanel.Visible = False
                            Me.MemberOfPanel.Visible = True
                            Me.SecurityPanel.Visible = False
                        Catch excep As System.UnauthorizedAccessException
                            MsgBox("Error, por falta de permisos, al eliminar los grupos de los que es miembro el usuario para posteriormente insertar los nuevos" + excep.Message)
                            Cambios = Cambios + vbCrLf + "Error por falta de permisos: al eliminar los grupos de los que es miembro el equipo para posteriormente insertar los nuevos" + excep.Message
                            falloAlAplicar = True
                            Me.GeneralPanel.Visible = False
                            Me.MemberOfPanel.Dock = DockStyle.Fill
                            Me.AccountPanel.Visible = False
                            Me.ProfilePanel.Visible = False
                            Me.ExchGneralPanel.Visible = False
                            Me.EchMailPanel.Visible = False
                            Me.EchGenFeaturesPanel.Visible = False
                            Me.ExchAdvFeaturesPanel.Visible = False
                            Me.ObjectPanel.Visible = False
                            Me.MemberOfPanel.Visible = True
                            Me.SecurityPanel.Visible = False
                        Catch excep As Exception When dngr = ""
                            ' dngr is the DN lookup of the row text. This handler takes the
                            ' exception only when that lookup returned an empty string.
                            MsgBox("Error el Grupo al que se quiere añadir el usuario no pude ser vacío " + excep.Message)
                            Cambios = Cambios + vbCrLf + "Error: el Grupo al que se quiere añadir el usuario no pude ser vacío " + excep.Message
                            falloAlAplicar = True
                            Me.GeneralPanel.Visible = False
                            Me.MemberOfPanel.Dock = DockStyle.Fill
                            Me.AccountPanel.Visible = False
                            Me.ProfilePanel.Visible = False
                            Me.ExchGneralPanel.Visible = False
                            Me.EchMailPanel.Visible = False
                            Me.EchGenFeaturesPanel.Visible = False
                            Me.ExchAdvFeaturesPanel.Visible = False
                            Me.ObjectPanel.Visible = False
                            Me.MemberOfPanel.Visible = True
                            Me.SecurityPanel.Visible = False
                        Catch excep As Exception
                            MsgBox("Error al añadir el usuario al grupo " + group1)
                            Cambios = Cambios + vbCrLf + "Error: al añadir el usuario al grupo " + GroupsListView.Items(i).SubItems(0).Text + excep.Message
                            falloAlAplicar = True
                            Me.GeneralPanel.Visible = False
                            Me.MemberOfPanel.Dock = DockStyle.Fill
                            Me.AccountPanel.Visible = False
                            Me.ProfilePanel.Visible = False
                            Me.ExchGneralPanel.Visible = False
                            Me.EchMailPanel.Visible = False
                            Me.EchGenFeaturesPanel.Visible = False
                            Me.ExchAdvFeaturesPanel.Visible = False
                            Me.ObjectPanel.Visible = False
                            Me.MemberOfPanel.Visible = True
                            Me.SecurityPanel.Visible = False
                        End Try

                    End If
                Next
                ' The flag is reset after the add loop, so the next Apply does not rebuild
                ' memberships unless the list changes again.
                groupslviewchanged = False
            End If
            Dim currentuser As String = ""
            ' Cambios en los valores de Seguridad
            If usersadd = True Then
                Cambios = Cambios + vbCrLf + "Cambios en la seguridad"
                Dim usersnamesdacl As IList(Of String)
                Dim isindacl As Boolean
                ' GetDaclNamesNT takes the login name and returns the names already in the
                ' object's DACL, which decides who counts as new. This read has no local Try.
                usersnamesdacl = MailClass.GetDaclNamesNT(Usuario)
                ' The DACL names are read once, before the loop, so a user added in this loop is
                ' not seen as already present for later rows.
                For i = 0 To UsersGroupsListView.Items.Count - 1
                    ' isindacl is reset for each row and set when any DACL name equals the row
                    ' text.
                    isindacl = False
                    For j = 0 To usersnamesdacl.Count - 1
                        ' Names are matched by exact string equality.
                        If usersnamesdacl(j) = UsersGroupsListView.Items(i).Text Then
                            isindacl = True
                        End If
                    Next

                    ' Users already in the object's DACL are skipped here. Their edits are sent by
                    ' the permisChange block below.
                    If isindacl = False Then
                        For k = 0 To TodosPermisos.Count - 1
                            ' The match is by exact string equality with the row text. If more
                            ' than one entry matches, each of them is applied.
                            If TodosPermisos(k).usuario = UsersGroupsListView.Items(i).Text Then
                                ' There are 28 permissions, 0 to 27, one per row of
                                ' PermisListView, in the same order as perms. For a user new to
                                ' the DACL, each permission gets at most one entry: Allow when
                                ' allow is set, otherwise Deny when deny is set, otherwise
                                ' nothing. When both are set, only the Allow is written.
                                For g = 0 To 27
                                    ' This line sits inside the permission loop, so it is appended
                                    ' once per permission. That gives 28 identical lines for each
                                    ' added trustee, whether or not any checkbox is set.
                                    Cambios = Cambios + vbCrLf + "Añadir permisos al usuario" + UsersGroupsListView.Items(i).Text
                                    ' allow is tested first, and deny is considered only when
                                    ' allow is not set.
                                    If (TodosPermisos(k).perms(g).allow = True) Then
                                        Try
                                            ' DN identifies the object here, so a name set by a
                                            ' rename earlier in this run is used. The permission
                                            ' is named by the text of row g of PermisListView.
                                            MailClass.AddAceToDaclUserNT(UsersGroupsListView.Items(i).Text, DN, PermisListView.Items(g).SubItems(0).Text, "Allow")
                                        Catch excep As Exception
                                            falloAlAplicar = True
                                            MsgBox("Error al asignar permisos para el usuario a " + UsersGroupsListView.Items(i).Text + excep.Message)
                                            Cambios = Cambios + vbCrLf + "Error: al asignar permisos para el usuario a " + UsersGroupsListView.Items(i).Text + excep.Message
                                            Me.GeneralPanel.Visible = False
                                            Me.SecurityPanel.Dock = DockStyle.Fill
                                            Me.AccountPanel.Visible = False
                                            Me.ProfilePanel.Visible = False
                                            Me.ExchGneralPanel.Visible = False
                                            Me.EchMailPanel.Visible = False
                                            Me.EchGenFeaturesPanel.Visible = False
                                            Me.ExchAdvFeaturesPanel.Visible = False
                                            Me.ObjectPanel.Visible = False
                                            Me.MemberOfPanel.Visible = False
                                            Me.SecurityPanel.Visible = True
                                        End Try
                                    ElseIf (TodosPermisos(k).perms(g).deny = True) Then
                                        Try
                                            ' The kind is passed as "deny" in lower case here and
                                            ' "Allow" capitalised above. MailClass receives both
                                            ' strings as written.
                                            MailClass.AddAceToDaclUserNT(UsersGroupsListView.Items(i).Text, DN, PermisListView.Items(g).SubItems(0).Text, "deny")
                                        Catch excep As Exception
                                            falloAlAplicar = True
                                            MsgBox("Error al asignar permisos para el usuario a " + UsersGroupsListView.Items(i).Text + excep.Message)
                                            Cambios = Cambios + vbCrLf + "Error: al asignar permisos para el usuario a " + UsersGroupsListView.Items(i).Text + excep.Message
                                            Me.GeneralPanel.Visible = False
                                            Me.SecurityPanel.Dock = DockStyle.Fill
                                            Me.AccountPanel.Visible = False
                                            Me.ProfilePanel.Visible = False
                                            Me.ExchGneralPanel.Visible = False
                                            Me.EchMailPanel.Visible = False
                                            Me.EchGenFeaturesPanel.Visible = False
                                            Me.ExchAdvFeaturesPanel.Visible = False
                                            Me.ObjectPanel.Visible = False
                                            Me.MemberOfPanel.Visible = False
                                            Me.SecurityPanel.Visible = True
                                        End Try

                                    End If
                                Next
                                currentuser = TodosPermisos(k).usuario
                            End If

                        Next
                    End If

                Next
                ' The flag is reset after every row was handled, so the added users are not sent
                ' again.
                usersadd = False
            End If
            ' Cambios en los permisos al usuario
            If permisChange = True Then
                ' permisChange marks edits to trustees already in the DACL. Each entry flagged
                ' modificado is compared, permission by permission, with what the object holds.
                Cambios = Cambios + vbCrLf + "Cambios en la seguridad"
                Dim usersnamesdacl As IList(Of String)
                ' The DACL names are read by login name, while the per-permission reads and writes
                ' below use DN.
                usersnamesdacl = MailClass.GetDaclNamesNT(Usuario)
                Dim found As Boolean = False
                ' canPerms has two slots, 0 and 1. It is replaced by the array that
                ' GetAcePermissionUserNT returns for each permission.
                Dim canPerms(1) As Boolean
                ' Recorre la lista de permisos totales
                For k = 0 To TodosPermisos.Count - 1
                    ' k1 is set to k when the trustee is found, so inside the comparison block
                    ' both indexes point to the same entry.
                    Dim k1 As Integer = 0
                    found = False
                    ' Recorre los usuario que tienen permisos en el objeto
                    For j = 0 To usersnamesdacl.Count - 1
                        ' Comprueba que existe el usuario al que se han cambiado lop permisos, es decir, en la lista de permisos del objeto
                        If TodosPermisos(k).usuario = usersnamesdacl(j) Then
                            found = True
                            ' k1 guarda la posición del usuario
                            k1 = k
                            ' Exit For stops at the first DACL name that matches.
                            Exit For
                        End If
                    Next

                    ' Entries are compared only when found is True and the entry is flagged as
                    ' modificado.
                    If found = True And TodosPermisos(k).modificado = True Then
                        ' For example, with allow checked and no Allow entry on the object, an
                        ' Allow entry is added. With allow cleared and an Allow entry present,
                        ' that entry is removed. The Deny side is handled the same way and
                        ' independently, so one permission can lead to two calls.
                        For g = 0 To 27
                            ' canPerms(0) tells whether the object already has an Allow entry for
                            ' this permission, and canPerms(1) whether it has a Deny. Each is
                            ' compared with the dialog state and only the differences are sent: a
                            ' missing Allow or Deny is added, and one that is no longer checked is
                            ' removed.
                            canPerms = MailClass.GetAcePermissionUserNT(TodosPermisos(k).usuario, DN, PermisListView.Items(g).SubItems(0).Text)
                            'Si la propiedad allow está marcada
                            If TodosPermisos(k1).perms(g).allow = True Then
                                If canPerms(0) = False Then
                                    Cambios = Cambios + vbCrLf + "Añadir permisos al usuario" + TodosPermisos(k).usuario
                                    Try
                                        ' Allow is added only when the object lacks one, so an
                                        ' existing Allow entry is not duplicated.
                                        MailClass.AddAceToDaclUserNT(TodosPermisos(k).usuario, DN, PermisListView.Items(g).SubItems(0).Text, "Allow")
                                    Catch excep As Exception
                                        falloAlAplicar = True
                                        MsgBox("Error al asignar permisos para el usuario a " + TodosPermisos(k).usuario + excep.Message)
                                        Cambios = Cambios + vbCrLf + "Error: al asignar permisos para el usuario a " + TodosPermisos(k).usuario + excep.Message
                                        Me.GeneralPanel.Visible = False
                                        Me.SecurityPanel.Dock = DockStyle.Fill
                                        Me.AccountPanel.Visible = False
                                        Me.ProfilePanel.Visible = False
                                        Me.ExchGneralPanel.Visible = False
                                        Me.EchMailPanel.Visible = False
                                        Me.EchGenFeaturesPanel.Visible = False
                                        Me.ExchAdvFeaturesPanel.Visible = False
                                        Me.ObjectPanel.Visible = False
                                        Me.MemberOfPanel.Visible = False
                                        Me.SecurityPanel.Visible = True
                                    End Try
                                End If
                            End If
                            If TodosPermisos(k1).perms(g).allow = False Then
                                If canPerms(0) = True Then
                                    Cambios = Cambios + vbCrLf + "Quitar permisos al usuario" + TodosPermisos(k).usuario
                                    Try
                                        ' The Allow entry is removed only when the object has one
                                        ' and the dialog no longer checks it.
                                        MailClass.RemoveAceFromDaclUserNT(TodosPermisos(k).usuario, DN, PermisListView.Items(g).SubItems(0).Text, "Allow")
                                    Catch excep As Exception
                                        falloAlAplicar = True
                                        MsgBox("Error al quitar permisos para el usuario a " + TodosPermisos(k).usuario + excep.Message)
                                        Cambios = Cambios + vbCrLf + "Error: al quitar permisos para el usuario a " + TodosPermisos(k).usuario + excep.Message
                                        Me.GeneralPanel.Visible = False
                                        Me.SecurityPanel.Dock = DockStyle.Fill
                                        Me.AccountPanel.Visible = False
                                        Me.ProfilePanel.Visible = False
                                        Me.ExchGneralPanel.Visible = False
                                        Me.EchMailPanel.Visible = False
                                        Me.EchGenFeaturesPanel.Visible = False
                                        Me.ExchAdvFeaturesPanel.Visible = False
                                        Me.ObjectPanel.Visible = False
                                        Me.MemberOfPanel.Visible = False
                                        Me.SecurityPanel.Visible = True
                                    End Try

                                End If
                            End If
                            'Si se ha activado la propiedad a denegar
                            If TodosPermisos(k1).perms(g).deny = True Then
                                'Si en el sistrema está no denegar se marca a denegar
                                If canPerms(1) = False Then
                                    Cambios = Cambios + vbCrLf + "Añadir permisos al usuario" + TodosPermisos(k).usuario
                                    Try
                                        ' A Deny entry is added only when the object lacks one.
                                        MailClass.AddAceToDaclUserNT(TodosPermisos(k).usuario, DN, PermisListView.Items(g).SubItems(0).Text, "deny")
                                    Catch excep As Exception
                                        falloAlAplicar = True
                                        MsgBox("Error al asignar permisos para el usuario a " + TodosPermisos(k).usuario + excep.Message)
                                        Cambios = Cambios + vbCrLf + "Error: al asignar permisos para el usuario a " + TodosPermisos(k).usuario + excep.Message
                                        Me.GeneralPanel.Visible = False
                                        Me.SecurityPanel.Dock = DockStyle.Fill
                                        Me.AccountPanel.Visible = False
                                        Me.ProfilePanel.Visible = False
                                        Me.ExchGneralPanel.Visible = False
                                        Me.EchMailPanel.Visible = False
                                        Me.EchGenFeaturesPanel.Visible = False
                                        Me.ExchAdvFeaturesPanel.Visible = False
                                        Me.ObjectPanel.Visible = False
                                        Me.MemberOfPanel.Visible = False
                                        Me.SecurityPanel.Visible = True
                                    End Try

                                End If
                            End If
                            'Si se ha desmarcado la propiedad de denegar 
                            If Not TodosPermisos(k1).perms(g).deny = True Then
                                'Si el sistema lo tenía marcado a denegar se quita el deny
                                If canPerms(1) = True Then
                                    Cambios = Cambios + vbCrLf + "Añadir permisos al usuario" + TodosPermisos(k).usuario
                                    Try
                                        ' The Deny entry is removed only when the object has one
                                        ' and the dialog no longer checks it.
                                        MailClass.RemoveAceFromDaclUserNT(TodosPermisos(k).usuario, DN, PermisListView.Items(g).SubItems(0).Text, "deny")
                                    Catch excep As Exception
                                        falloAlAplicar = True
                                        MsgBox("Error al quitar permisos para el usuario a " + TodosPermisos(k).usuario + excep.Message)
                                        Cambios = Cambios + vbCrLf + "Error: al quitar permisos para el usuario a " + TodosPermisos(k).usuario + excep.Message
                                        Me.GeneralPanel.Visible = False
                                        Me.SecurityPanel.Dock = DockStyle.Fill
                                        Me.AccountPanel.Visible = False
                                        Me.ProfilePanel.Visible = False
                                        Me.ExchGneralPanel.Visible = False
                                        Me.EchMailPanel.Visible = False
                                        Me.EchGenFeaturesPanel.Visible = False
                                        Me.ExchAdvFeaturesPanel.Visible = False
                                        Me.ObjectPanel.Visible = False
                                        Me.MemberOfPanel.Visible = False
                                        Me.SecurityPanel.Visible = True
                                    End Try

                                End If
                            End If
                        Next
                        ' A new Permissions value replaces the entry, with the same usuario and
                        ' perms and modificado set to False. Later clicks skip this trustee until
                        ' it is flagged again.
                        Dim objtrans As New Permissions
                        objtrans.modificado = False
                        objtrans.usuario = TodosPermisos(k).usuario
                        objtrans.perms = TodosPermisos(k).perms
                        TodosPermisos(k) = objtrans
                    End If
                Next
                ' The flag is reset after every flagged entry was compared.
                permisChange = False
            End If

            'Aquí las propiedaes rmove, quita todos los permisos cuando se elimina la cuenta de correo
            If usersremove = True Then
                ' usersremove marks trustees taken off the Security page; their names are held in
                ' UsersToRemove. The DACL names are read once, by login name, with no local Try.
                Dim usersnamesdacl As IList(Of String)
                usersnamesdacl = MailClass.GetDaclNamesNT(Usuario)
                Dim found As Boolean
                ' recorremos el lvw usersgroups, con los usuarios que hemos elegido
                For i = 0 To UsersToRemove.Count - 1
                    ' found becomes True when any DACL name contains the name to remove, and
                    ' further matches leave it True.
                    found = False
                    For j = 0 To usersnamesdacl.Count - 1
                        ' Here a DACL name matches when it merely contains the name to remove,
                        ' unlike the exact comparisons in the two blocks above.
                        If usersnamesdacl(j).Contains(UsersToRemove(i)) Then
                            found = True
                        End If
                    Next
                    If found = True Then
                        ' Este bucle es para comprobar inicialmente que ya hay permisos creados para ese usuario y su posición en la lista de permisos
                        Cambios = Cambios + vbCrLf + "Quitar todos los permisos al usuario" + UsersToRemove(i)
                        ' pos has no initializer, so it holds 0 for the first name and can keep an
                        ' earlier value for later names. The check before RemoveAt compares the
                        ' name at pos, so an entry is removed only when it belongs to this
                        ' trustee.
                        Dim pos As Integer
                        For j = 0 To TodosPermisos.Count - 1
                            If TodosPermisos(j).usuario = UsersToRemove(i) Then
                                ' When several entries share the name, the last one matched wins.
                                pos = j
                            End If
                        Next

                        ' RemoveAces receives Usuario, the login name, where the other ACE calls
                        ' receive DN.
                        Try
                            ' Lo aplicamos al objeto
                            MailClass.RemoveAces(UsersToRemove(i), Usuario)
                        Catch excep As Exception
                            falloAlAplicar = True
                            MsgBox("Error al quitar todos los permisos para el usuario a " + UsersToRemove(i) + excep.Message)
                            Cambios = Cambios + vbCrLf + "Error: al quitar todos los permisos para el usuario a " + UsersToRemove(i) + excep.Message
                            Me.GeneralPanel.Visible = False
                            Me.SecurityPanel.Dock = DockStyle.Fill
                            Me.AccountPanel.Visible = False
                            Me.ProfilePanel.Visible = False
                            Me.ExchGneralPanel.Visible = False
                            Me.EchMailPanel.Visible = False
                            Me.EchGenFeaturesPanel.Visible = False
                            Me.ExchAdvFeaturesPanel.Visible = False
                            Me.ObjectPanel.Visible = False
                            Me.MemberOfPanel.Visible = False
                            Me.SecurityPanel.Visible = True
                        End Try
                        ' The trustee's own entry, if Quitar left one, is dropped after the attempt,
                        ' whether or not RemoveAces threw.
                        If pos < TodosPermisos.Count AndAlso TodosPermisos(pos).usuario = UsersToRemove(i) Then TodosPermisos.RemoveAt(pos)
                    End If
                Next
                ' The flag is reset after every name in UsersToRemove was handled.
                usersremove = False
            End If
            ' The whole log is written once, here. If the outer Catch runs instead, the lines
            ' gathered in Cambios are not written, only the exception message.
            GenericClass.Log(My.Application.Info.DirectoryPath + "\Log", Cambios, False, MessageBoxIcon.Information)
            ' Apply is disabled after every run, including runs where single steps failed. Those
            ' failures are reported only through the message boxes, the log lines and falloAlAplicar.
            Me.ApplyButton.Enabled = False
            Me.Cursor = Cursors.Default
            ' Arbol is told the properties dialog has finished only on this path. The outer Catch
            ' ends the program instead.
            Arbol.PropertiesClosed()

        Catch excep As Exception
            ' After this log line the End statement stops the whole application at once. The form
            ' is not closed through its normal events, the cursor is not reset, and no step after
            ' the failing one is applied.
            GenericClass.Log(My.Application.Info.DirectoryPath + "\Log", String.Format("Error – ‘{0}’", excep.Message), False, MessageBoxIcon.Information)
            End
        End Try

    End Sub
End Class
