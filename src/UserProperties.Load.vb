' Fills a user properties form from one directory account, named by Usuario, as the form loads,
' reading attributes through the UserClass, groupclass and GenericClass helpers into text boxes,
' check lists, list views and labels spread over ten panels. Reads are grouped into Try blocks. A
' failure shows a message box, appends a line to mensaj and makes one panel, fixed per section,
' the only visible one, and then loading goes on. A later failure therefore overrides the panel
' picked by an earlier one. Mailbox fields are filled only when homeMDB is set, loaded values are
' also copied into form-level fields, and the collected text is logged when hayerror is set.
Partial Public Class UserProperties
    Inherits System.Windows.Forms.Form

#Region "Public Methods"
    ''' <summary>
    ''' Usuario must already name the account before the form loads, because every lookup passes it.
    ''' The sections run in a fixed order and each one writes its own controls and cached fields.
    ''' hayerror records whether a section that sets it has failed, and mensaj gathers the text that
    ''' is written to the log at the end.
    ''' </summary>
    Private Sub UserProperties_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Starts as Nothing, which concatenation treats as empty, so the logged text begins with a
        ' line break before the first message.
        Dim mensaj As String
        Dim hayerror As Boolean = False

        ' Default layout: only the general panel shows, and it fills the form. Each catch below
        ' repeats this block with its own panel, so the panel left visible at the end belongs to
        ' the last failing section, or is this one if nothing failed.
        GeneralPanel.Visible = True
        GeneralPanel.Dock = DockStyle.Fill
        AccountPanel.Visible = False
        ProfilePanel.Visible = False
        ExchGneralPanel.Visible = False
        EchMailPanel.Visible = False
        EchGenFeaturesPanel.Visible = False
        ExchAdvFeaturesPanel.Visible = False
        ObjectPanel.Visible = False
        MemberOfPanel.Visible = False
        SecurityPanel.Visible = False

        ' Raised before any read takes place. Nothing in this method lowers it again, while
        ' primera is cleared only after the last section has run.
        PrimeraSeguridad = True

        Try
            ' GetUserProperty takes the account and a directory attribute name; givenName holds
            ' the first name.
            FirstNameTextBox.Text = UserClass.GetUserProperty(Usuario, "givenName")
        Catch ex As Exception
            hayerror = True
            ' MsgBox is modal, so a failing section pauses loading until the box is dismissed. The
            ' same text, with the account name added, is appended to mensaj for the log.
            MsgBox("Error al intentar cargar el nombre del usuario " & ex.Message)
            mensaj = mensaj & vbCrLf & "Error al intentar cargar el nombre del usuario " & Usuario & ex.Message
            ' Re-applies the default layout, so a first-name failure leaves the general panel in
            ' front unless a later section fails too.
            GeneralPanel.Visible = True
            GeneralPanel.Dock = DockStyle.Fill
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

        ' Cached copy of the first name, taken from the box after the Try, so a failed read caches
        ' whatever text the box already held. The text fields below are cached the same way right
        ' after their own Try.
        firstname = FirstNameTextBox.Text

        Try
            ' The sn attribute holds the surname.
            LastNameTextBox.Text = UserClass.GetUserProperty(Usuario, "sn")
        Catch ex As Exception
            hayerror = True
            MsgBox("Error al intentar cargar los apellidos del usuario " & ex.Message)
            mensaj = mensaj & vbCrLf & "Error al intentar cargar los apellidos del usuario " & Usuario & ex.Message
            GeneralPanel.Visible = True
            GeneralPanel.Dock = DockStyle.Fill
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

        lastname = LastNameTextBox.Text

        Try
            ' The cn attribute is read twice, once for the box and once for the heading label. If
            ' the first read throws, the label keeps its previous text.
            FullNameTextBox.Text = UserClass.GetUserProperty(Usuario, "cn")
            NameLabel.Text = UserClass.GetUserProperty(Usuario, "cn")
        Catch ex As Exception
            ' This catch leaves hayerror unchanged, so its text reaches the log only when some
            ' other section sets the flag.
            MsgBox("Error al intentar cargar el nombre completo del usuario " & ex.Message)
            mensaj = mensaj & vbCrLf & "Error al intentar cargar el nombre completo del usuario " & Usuario & ex.Message
            GeneralPanel.Visible = True
            GeneralPanel.Dock = DockStyle.Fill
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

        fullname = FullNameTextBox.Text

        Try
            ' The display name follows the same read, cache and general-panel pattern.
            DisplayNameTextBox.Text = UserClass.GetUserProperty(Usuario, "DisplayName")
        Catch ex As Exception
            hayerror = True
            MsgBox("Error al intentar cargar el nombre de display del usuario " & ex.Message)
            mensaj = mensaj & vbCrLf & "Error al intentar cargar el nombre de display del usuario " & Usuario & ex.Message
            GeneralPanel.Visible = True
            GeneralPanel.Dock = DockStyle.Fill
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

        displayname = DisplayNameTextBox.Text

        Try
            ' The mail attribute is cached in emailG. The mailbox section reads it again to decide
            ' whether to list proxy addresses.
            emailTextBox.Text = UserClass.GetUserProperty(Usuario, "mail")
        Catch ex As Exception
            ' Like the cn section, this catch leaves hayerror unchanged.
            MsgBox("Error al intentar cargar el email del usuario " & ex.Message)
            mensaj = mensaj & vbCrLf & "Error al intentar cargar el email del usuario " & Usuario & ex.Message
            GeneralPanel.Visible = True
            GeneralPanel.Dock = DockStyle.Fill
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

        emailG = emailTextBox.Text

        Try
            ' sAMAccountName is the pre-domain logon name. The disabled check below reads it again
            ' rather than using this box.
            LogonNameTextBox.Text = UserClass.GetUserProperty(Usuario, "sAMAccountName")
        Catch ex As Exception
            hayerror = True
            MsgBox("Error al intentar cargar el nombre de login del usuario " & ex.Message)
            mensaj = mensaj & vbCrLf & "Error al intentar cargar el nombre de login del usuario " & Usuario & ex.Message
            GeneralPanel.Visible = True
            GeneralPanel.Dock = DockStyle.Fill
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

        logonname = LogonNameTextBox.Text

        Try

            ' Only the part after "@" of userPrincipalName is shown, prefixed with "@", in the
            ' domain box.
            Dim dominioconusuario As String = UserClass.GetUserProperty(Usuario, "userPrincipalName")
            ' An empty value skips the split, so LogonDomainTextBox and domain keep what they held
            ' before.
            If dominioconusuario <> "" Then
                Dim dominioarray() As String = dominioconusuario.Split("@")
                LogonDomainTextBox.Text = "@" & dominioarray(1)
                domain = LogonDomainTextBox.Text
            End If

        Catch ex As Exception
            hayerror = True
            MsgBox("Error al intentar cargar el nombre con dominio del usuario " & ex.Message)
            mensaj = mensaj & vbCrLf & "Error al intentar cargar el nombre con dominio del usuario " & Usuario & ex.Message
            GeneralPanel.Visible = True
            GeneralPanel.Dock = DockStyle.Fill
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

        Try
            ' Office, description, telephone and web page each follow the same read, cache and
            ' general-panel-on-failure pattern.
            OfficeTextBox.Text = UserClass.GetUserProperty(Usuario, "physicalDeliveryOfficeName")
        Catch ex As Exception
            hayerror = True
            MsgBox("Error al intentar cargar la oficina del usuario " & ex.Message)
            mensaj = mensaj & vbCrLf & "Error al intentar cargar la oficina del usuario " & Usuario & ex.Message
            GeneralPanel.Visible = True
            GeneralPanel.Dock = DockStyle.Fill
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

        office = OfficeTextBox.Text

        Try
            DescriptionTextBox.Text = UserClass.GetUserProperty(Usuario, "description")
        Catch ex As Exception
            hayerror = True
            MsgBox("Error al intentar cargar la descripción del usuario " & ex.Message)
            mensaj = mensaj & vbCrLf & "Error al intentar cargar la descripción del usuario " & Usuario & ex.Message
            GeneralPanel.Visible = True
            GeneralPanel.Dock = DockStyle.Fill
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

        description = DescriptionTextBox.Text

        Try
            TelephoneTextBox.Text = UserClass.GetUserProperty(Usuario, "telephoneNumber")
        Catch ex As Exception
            hayerror = True
            MsgBox("Error al intentar cargar el teléfono del usuario " & ex.Message)
            mensaj = mensaj & vbCrLf & "Error al intentar cargar el teléfono del usuario " & Usuario & ex.Message
            GeneralPanel.Visible = True
            GeneralPanel.Dock = DockStyle.Fill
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

        telephone = TelephoneTextBox.Text

        Try
            WebTextBox.Text = UserClass.GetUserProperty(Usuario, "wWWHomePage")
        Catch ex As Exception
            hayerror = True
            MsgBox("Error al intentar cargar la web del usuario " & ex.Message)
            mensaj = mensaj & vbCrLf & "Error al intentar cargar la web del usuario " & Usuario & ex.Message
            GeneralPanel.Visible = True
            GeneralPanel.Dock = DockStyle.Fill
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

        web = WebTextBox.Text

        Try
            ' isDisabled is passed the sAMAccountName, read fresh, not Usuario. The answer is
            ' mirrored in deshabilitada and item 3 of the options list, so the item order of
            ' OptionsCheckedListBox must stay as designed.
            If UserClass.isDisabled(UserClass.GetUserProperty(Usuario, "sAMAccountName")) = True Then
                deshabilitada = True
                OptionsCheckedListBox.SetItemChecked(3, True)
            Else
                deshabilitada = False
                OptionsCheckedListBox.SetItemChecked(3, False)
            End If
        Catch ex As Exception
            ' From here on, the account-related sections show the account panel when they fail.
            ' This one leaves hayerror unchanged.
            MsgBox("Error al intentar conocer si el usuario está deshabilitado " & ex.Message)
            mensaj = mensaj & vbCrLf & "Error al intentar conocer si el usuario está deshabilitado " & Usuario & ex.Message
            GeneralPanel.Visible = False
            AccountPanel.Dock = DockStyle.Fill
            AccountPanel.Visible = True
            ProfilePanel.Visible = False
            ExchGneralPanel.Visible = False
            EchMailPanel.Visible = False
            EchGenFeaturesPanel.Visible = False
            ExchAdvFeaturesPanel.Visible = False
            ObjectPanel.Visible = False
            MemberOfPanel.Visible = False
            SecurityPanel.Visible = False
        End Try

        Try
            ' ExpirePassword receives the account's DirectoryEntry. A True result checks item 2
            ' and sets passNoexpira, and False clears both.
            If UserClass.ExpirePassword(UserClass.getUserDirectoryEntry(Usuario)) = True Then
                passNoexpira = True
                OptionsCheckedListBox.SetItemChecked(2, True)
            Else
                passNoexpira = False
                OptionsCheckedListBox.SetItemChecked(2, False)
            End If
        Catch ex As Exception
            hayerror = True
            MsgBox("Error al intentar conocer si el password del usuario expirará " & ex.Message)
            mensaj = mensaj & vbCrLf & "Error al intentar conocer si el password del usuario expirará " & Usuario & ex.Message
            GeneralPanel.Visible = False
            AccountPanel.Dock = DockStyle.Fill
            AccountPanel.Visible = True
            ProfilePanel.Visible = False
            ExchGneralPanel.Visible = False
            EchMailPanel.Visible = False
            EchGenFeaturesPanel.Visible = False
            ExchAdvFeaturesPanel.Visible = False
            ObjectPanel.Visible = False
            MemberOfPanel.Visible = False
            SecurityPanel.Visible = False
        End Try

        Try
            ' While the account is locked, the check box is enabled and ticked. Otherwise it is
            ' disabled and its Checked state stays as the designer left it.
            If UserClass.isUserlocked(Usuario) = True Then
                LockedCheckBox.Enabled = True
                LockedCheckBox.Checked = True
                locked = True
            Else
                LockedCheckBox.Enabled = False
                locked = False
            End If
        Catch ex As Exception
            hayerror = True
            MsgBox("Error al intentar conocer si el usuario está bloqueado " & ex.Message)
            mensaj = mensaj & vbCrLf & "Error al intentar conocer si el usuario está bloqueado " & Usuario & ex.Message
            GeneralPanel.Visible = False
            AccountPanel.Dock = DockStyle.Fill
            AccountPanel.Visible = True
            ProfilePanel.Visible = False
            ExchGneralPanel.Visible = False
            EchMailPanel.Visible = False
            EchGenFeaturesPanel.Visible = False
            ExchAdvFeaturesPanel.Visible = False
            ObjectPanel.Visible = False
            MemberOfPanel.Visible = False
            SecurityPanel.Visible = False
        End Try

        Try
            ' In the directory, a pwdLastSet of 0 means the password must be changed at next
            ' logon. That value checks item 0 and sets chpassnextlog, and any other value clears
            ' both.
            If UserClass.GetUserPropertyInt(Usuario, "pwdLastSet") = 0 Then
                OptionsCheckedListBox.SetItemChecked(0, True)
                chpassnextlog = True
            Else
                OptionsCheckedListBox.SetItemChecked(0, False)
                chpassnextlog = False
            End If
        Catch ex As Exception
            hayerror = True
            MsgBox("Error al intentar conocer si el usuario está bloqueado " & ex.Message)
            mensaj = mensaj & vbCrLf & "Error al intentar conocer si el usuario está bloqueado " & Usuario & ex.Message
            GeneralPanel.Visible = False
            AccountPanel.Dock = DockStyle.Fill
            AccountPanel.Visible = True
            ProfilePanel.Visible = False
            ExchGneralPanel.Visible = False
            EchMailPanel.Visible = False
            EchGenFeaturesPanel.Visible = False
            ExchAdvFeaturesPanel.Visible = False
            ObjectPanel.Visible = False
            MemberOfPanel.Visible = False
            SecurityPanel.Visible = False
        End Try

        Try
            ' ChangePasswordDenied also works on the DirectoryEntry. Its result drives item 1 and
            ' denychpass, and this catch leaves hayerror unchanged.
            If UserClass.ChangePasswordDenied(UserClass.getUserDirectoryEntry(Usuario)) = True Then
                OptionsCheckedListBox.SetItemChecked(1, True)
                denychpass = True
            Else
                OptionsCheckedListBox.SetItemChecked(1, False)
                denychpass = False
            End If
        Catch ex As Exception
            MsgBox("Error al intentar conocer si el usuario no puede cambiar el password " & ex.Message)
            mensaj = mensaj & vbCrLf & "Error al intentar conocer si el usuario no puede cambiar el password " & Usuario & ex.Message
            GeneralPanel.Visible = False
            AccountPanel.Dock = DockStyle.Fill
            AccountPanel.Visible = True
            ProfilePanel.Visible = False
            ExchGneralPanel.Visible = False
            EchMailPanel.Visible = False
            EchGenFeaturesPanel.Visible = False
            ExchAdvFeaturesPanel.Visible = False
            ObjectPanel.Visible = False
            MemberOfPanel.Visible = False
            SecurityPanel.Visible = False
        End Try

        Try
            ' The test below compares this value to a fixed date, so whatever GetExpirationTime
            ' returns for Never or a failed read must fall on or before that date.
            Dim expirationdate As Date = UserClass.GetExpirationTime(Usuario)
            ' A set date, even one already passed, selects the end-of date option and shows that
            ' date. Never is 1/1/1970 (less the two hours) and a failed read is 1/1/0001; both
            ' select Never and leave the picker disabled. expira is set only in the first case.
            If expirationdate > #1/1/1970# Then
                AcExNeverRadioButton.Checked = False
                AcExEofRadioButton.Checked = True
                expira = True
                ExDateTimePicker.Enabled = True
                ' The expiration is read from the directory a second time for the picker. A date
                ' outside the picker's MinDate to MaxDate range throws, and the account-panel
                ' catch handles it.
                ExDateTimePicker.Value = UserClass.GetExpirationTime(Usuario)
            Else
                AcExNeverRadioButton.Checked = True
                ExDateTimePicker.Text = ""
                ExDateTimePicker.Enabled = False
            End If
        Catch ex As Exception
            hayerror = True
            MsgBox("Error al intentar conocer la fecha en la que expira la cuenta de usuario " & ex.Message)
            mensaj = mensaj & vbCrLf & "Error al intentar conocer la fecha en la que expira la cuenta de usuario " & Usuario & ex.Message
            GeneralPanel.Visible = False
            AccountPanel.Dock = DockStyle.Fill
            AccountPanel.Visible = True
            ProfilePanel.Visible = False
            ExchGneralPanel.Visible = False
            EchMailPanel.Visible = False
            EchGenFeaturesPanel.Visible = False
            ExchAdvFeaturesPanel.Visible = False
            ObjectPanel.Visible = False
            MemberOfPanel.Visible = False
            SecurityPanel.Visible = False
        End Try

        Try
            ' The profile path and logon script path both show the profile panel when they fail.
            DirpefilTextBox.Text = UserClass.GetUserProperty(Usuario, "profilePath")
        Catch ex As Exception
            hayerror = True
            MsgBox("Error al asignar la dirección del perfíl " & ex.Message)
            mensaj = mensaj & vbCrLf & "Error al asignar la dirección del perfíl " & Usuario & ex.Message
            GeneralPanel.Visible = False
            ProfilePanel.Dock = DockStyle.Fill
            AccountPanel.Visible = False
            ProfilePanel.Visible = True
            ExchGneralPanel.Visible = False
            EchMailPanel.Visible = False
            EchGenFeaturesPanel.Visible = False
            ExchAdvFeaturesPanel.Visible = False
            ObjectPanel.Visible = False
            MemberOfPanel.Visible = False
            SecurityPanel.Visible = False

        End Try

        Try
            scriptdirTextBox.Text = UserClass.GetUserProperty(Usuario, "scriptPath")
        Catch ex As Exception
            hayerror = True
            MsgBox("Error al asignar la dirección del perfíl " & ex.Message)
            mensaj = mensaj & vbCrLf & "Error al asignar la dirección del perfíl " & Usuario & ex.Message
            GeneralPanel.Visible = False
            ProfilePanel.Dock = DockStyle.Fill
            AccountPanel.Visible = False
            ProfilePanel.Visible = True
            ExchGneralPanel.Visible = False
            EchMailPanel.Visible = False
            EchGenFeaturesPanel.Visible = False
            ExchAdvFeaturesPanel.Visible = False
            ObjectPanel.Visible = False
            MemberOfPanel.Visible = False
            SecurityPanel.Visible = False

        End Try

        Dim i As Integer
        Try
            ' An empty homeDrive means the home folder is a local path: homeDirectory goes to the
            ' local path box and the drive controls are disabled. Otherwise the connect option is
            ' chosen, homeDirectory goes to TextBox3, and the drive combo is set below.
            If UserClass.GetUserProperty(Usuario, "homeDrive") = "" Then
                HlocPathTextBox.Text = UserClass.GetUserProperty(Usuario, "homeDirectory")
                LocalPathRadioButton.Checked = True
                HConnComboBox1.Enabled = False
                TextBox3.Enabled = False
            Else

                HConnectRadioButton.Checked = True
                TextBox3.Text = UserClass.GetUserProperty(Usuario, "homeDirectory")
                Dim letra As String = UserClass.GetUserProperty(Usuario, "homeDrive")

                ' Selects the combo item equal to the stored homeDrive. With no match the
                ' selection stays as it was. The loop does not stop early, so the last equal item
                ' wins.
                For i = 0 To HConnComboBox1.Items.Count - 1
                    If HConnComboBox1.Items.Item(i) = letra Then
                        HConnComboBox1.SelectedIndex = i
                    End If
                Next

                ' Only the controls of the option not chosen are disabled. Those of the chosen
                ' option keep their designer state.
                HlocPathTextBox.Enabled = False
            End If
        Catch ex As Exception
            hayerror = True
            MsgBox("Error al asignar la dirección del perfíl " & ex.Message)
            mensaj = mensaj & vbCrLf & "Error al asignar la dirección del perfíl " & Usuario & ex.Message
            GeneralPanel.Visible = False
            ProfilePanel.Dock = DockStyle.Fill
            AccountPanel.Visible = False
            ProfilePanel.Visible = True
            ExchGneralPanel.Visible = False
            EchMailPanel.Visible = False
            EchGenFeaturesPanel.Visible = False
            ExchAdvFeaturesPanel.Visible = False
            ObjectPanel.Visible = False
            MemberOfPanel.Visible = False
            SecurityPanel.Visible = False
        End Try

        Try

            ' A non-empty homeMDB marks the account as having a mailbox, and everything down to
            ' the end of this If depends on it. An empty value leaves tieneMAilbox and every mail
            ' control as they were.
            Dim dnbuz As String = UserClass.GetUserProperty(Usuario, "homeMDB")
            If dnbuz <> "" Then
                tieneMAilbox = True
                ' The mailbox location is a comma-separated distinguished name. For "CN=Store
                ' A,CN=Group 1,CN=InformationStore,CN=SRV1,CN=Servers,..." the first two parts
                ' give "Store A" and "Group 1". Replace strips every "CN=" in a part, not just a
                ' leading one.
                Dim DNbuzonarray() As String = dnbuz.Split(",")
                Dim nombrebuz As String = DNbuzonarray(0).Replace("CN=", "")
                Dim nombreEventStore As String = DNbuzonarray(1).Replace("CN=", "")
                Dim nombreservidor As String

                ' The server is the part just before "CN=Servers", so in the example it is "SRV1".
                ' If that part appears more than once, the last match wins.
                For i = 2 To DNbuzonarray.Length - 1
                    If DNbuzonarray(i) = "CN=Servers" Then
                        nombreservidor = DNbuzonarray(i - 1).Replace("CN=", "")
                    End If
                Next

                ' The example gives "SRV1/Group 1/Store A". Without a "CN=Servers" part,
                ' nombreservidor stays Nothing and the text starts with "/". A DN with fewer than
                ' two parts throws at index 1 and reaches the outer catch.
                MailboxSTextBox.Text = nombreservidor & "/" & nombreEventStore & "/" & nombrebuz

                Try
                    ' The alias has its own Try, so a failure here shows the mail general panel
                    ' and lets the rest of the mailbox section run. This catch leaves hayerror
                    ' unchanged.
                    AliasTextBox.Text = UserClass.GetUserProperty(Usuario, "mailNickname")
                    aliasEx = AliasTextBox.Text
                Catch ex As Exception
                    MsgBox("Error al asignar al obtener el alias del correo del usuario " & ex.Message)
                    mensaj = mensaj & vbCrLf & "Error al asignar al obtener el alias del correo del usuario " & Usuario & ex.Message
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

                Try
                    Dim arrdir() As String
                    ' proxyAddresses is multi-valued and comes back as an object array. If it is
                    ' Nothing, reading its Length throws and the mail-panel catch runs.
                    Dim colection() As Object = UserClass.GetUserPropertyObject(Usuario, "proxyAddresses")
                    Dim mail As String = UserClass.GetUserProperty(Usuario, "mail")

                    emailListView.ShowItemToolTips = True
                    emailListView.View = View.Details
                    ' The columns are cleared and rebuilt so the list has exactly one column,
                    ' whatever the designer defined.
                    emailListView.Columns.Clear()
                    emailListView.Columns.Add("dirección", 300)
                    emailListView.Items.Clear()

                    ' Addresses are listed only when the mail attribute is set, even if
                    ' proxyAddresses has entries.
                    If mail <> "" Then
                        For idx As Integer = 0 To colection.Length - 1
                            arrdir = colection(idx).split(":")

                            ' Lower-case smtp entries are added as plain text items in the default
                            ' colour.
                            If arrdir(0) = "smtp" Then
                                arrdir(0) = arrdir(0) & ":"
                                TempNode = New System.Windows.Forms.ListViewItem(arrdir)
                                emailListView.Items.Add(arrdir(1))
                            End If

                            ' Under the usual proxyAddresses convention, the upper-case prefix
                            ' marks the primary address, which is drawn in a different colour.
                            If arrdir(0) = "SMTP" Then
                                arrdir(0) = arrdir(0) & ":"
                                TempNode = New System.Windows.Forms.ListViewItem(arrdir(1))
                                TempNode.ForeColor = Color.MediumTurquoise
                                emailListView.Items.Add(TempNode)
                            End If
                        Next
                    End If

                Catch ex As Exception
                    hayerror = True
                    MsgBox("Error al obtener las cuentas de correo del usuario " & ex.Message)
                    mensaj = mensaj & vbCrLf & "Error al obtener las cuentas de correo del usuario " & Usuario & ex.Message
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

                ' Both enable and disable labels are greyed out once the account is known to have
                ' a mailbox.
                EchEnableLabel.Enabled = False
                ExchDisableLabel.Enabled = False

                ExchFeaturesListView.ShowItemToolTips = True
                ExchFeaturesListView.View = View.Details
                ' Clear removes columns as well as items, so the two columns are added again
                ' straight after.
                ExchFeaturesListView.Clear()
                ExchFeaturesListView.Columns.Add("Características", 270)
                ExchFeaturesListView.Columns.Add("status", 100)
                ExchFeaturesListView.Items.Clear()
                ' Servmovil holds one flag per mobile feature, where 1 shows as Disabled in the
                ' rows built below. It starts as zeros, so an attribute outside 0 to 7, or a
                ' failed read, shows all three features as Enabled.
                Dim Servmovil(3) As Integer

                Try

                    ' The eight cases read the attribute as bits: value 2 sets flag 0, value 4
                    ' sets flag 1 and value 1 sets flag 2. For 5 (4 + 1) the flags become 0, 1, 1,
                    ' so Outlook Mobile Access shows Enabled and the other two show Disabled. The
                    ' attribute is read again for each comparison.
                    If UserClass.GetUserPropertyInteger(Usuario, "msExchOmaAdminWirelessEnable") = 0 Then
                        Servmovil(0) = 0
                        Servmovil(1) = 0
                        Servmovil(2) = 0
                    End If

                    If UserClass.GetUserPropertyInteger(Usuario, "msExchOmaAdminWirelessEnable") = 1 Then
                        Servmovil(0) = 0
                        Servmovil(1) = 0
                        Servmovil(2) = 1
                    End If

                    If UserClass.GetUserPropertyInteger(Usuario, "msExchOmaAdminWirelessEnable") = 2 Then
                        Servmovil(0) = 1
                        Servmovil(1) = 0
                        Servmovil(2) = 0
                    End If

                    If UserClass.GetUserPropertyInteger(Usuario, "msExchOmaAdminWirelessEnable") = 3 Then
                        Servmovil(0) = 1
                        Servmovil(1) = 0
                        Servmovil(2) = 1
                    End If

                    If UserClass.GetUserPropertyInteger(Usuario, "msExchOmaAdminWirelessEnable") = 4 Then
                        Servmovil(0) = 0
                        Servmovil(1) = 1
                        Servmovil(2) = 0
                    End If

                    If UserClass.GetUserPropertyInteger(Usuario, "msExchOmaAdminWirelessEnable") = 5 Then
                        Servmovil(0) = 0
                        Servmovil(1) = 1
                        Servmovil(2) = 1
                    End If

                    If UserClass.GetUserPropertyInteger(Usuario, "msExchOmaAdminWirelessEnable") = 6 Then
                        Servmovil(0) = 1
                        Servmovil(1) = 1
                        Servmovil(2) = 0
                    End If

                    If UserClass.GetUserPropertyInteger(Usuario, "msExchOmaAdminWirelessEnable") = 7 Then
                        Servmovil(0) = 1
                        Servmovil(1) = 1
                        Servmovil(2) = 1
                    End If
                Catch ex As Exception
                    MsgBox("Error al establecer el estado de los servicios móviles que adminite el correo " & ex.Message)
                    mensaj = mensaj & vbCrLf & "Error al establecer el estado de los servicios móviles que adminite el correo " & Usuario & ex.Message
                    hayerror = True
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

                ' Rows are added in a fixed order: index 0 is this heading, 1 to 3 the mobile
                ' features, 4 the protocol heading, 5 web access, 6 POP3 and 7 IMAP4. The protocol
                ' loop below writes by these indexes, so the order must not change.
                Dim Servmovilarr(1) As String
                Servmovilarr(0) = "Servicios Móviles"
                Servmovilarr(1) = ""
                TempNode = New System.Windows.Forms.ListViewItem(Servmovilarr)
                ExchFeaturesListView.Items.Add(TempNode)

                ' A flag of 0 shows Enabled and 1 shows Disabled. The next two rows use the same
                ' rule with flags 1 and 2.
                If Servmovil(0) = 0 Then
                    Dim Omtar(1) As String
                    Omtar(0) = "  Outlook Mobile Access"
                    Omtar(1) = "Enabled"
                    TempNode = New System.Windows.Forms.ListViewItem(Omtar)
                    ExchFeaturesListView.Items.Add(TempNode)
                Else
                    Dim Omtar(1) As String
                    Omtar(0) = "  Outlook Mobile Access"
                    Omtar(1) = "Disabled"
                    TempNode = New System.Windows.Forms.ListViewItem(Omtar)
                    ExchFeaturesListView.Items.Add(TempNode)
                End If

                If Servmovil(1) = 0 Then
                    Dim Usint(1) As String
                    Usint(0) = "  User Initiated Synchronization"
                    Usint(1) = "Enabled"
                    TempNode = New System.Windows.Forms.ListViewItem(Usint)
                    ExchFeaturesListView.Items.Add(TempNode)
                Else
                    Dim Usint(1) As String
                    Usint(0) = "  User Initiated Synchronization"
                    Usint(1) = "Disabled"
                    TempNode = New System.Windows.Forms.ListViewItem(Usint)
                    ExchFeaturesListView.Items.Add(TempNode)
                End If

                If Servmovil(2) = 0 Then
                    Dim utdn(1) As String
                    utdn(0) = "  Up-To-Date Notifications"
                    utdn(1) = "Enabled"
                    TempNode = New System.Windows.Forms.ListViewItem(utdn)
                    ExchFeaturesListView.Items.Add(TempNode)
                Else
                    Dim utdn(1) As String
                    utdn(0) = "  Up-To-Date Notifications"
                    utdn(1) = "Disabled"
                    TempNode = New System.Windows.Forms.ListViewItem(utdn)
                    ExchFeaturesListView.Items.Add(TempNode)
                End If

                Dim protocolos() As String = {"Protocolos", ""}
                TempNode = New System.Windows.Forms.ListViewItem(protocolos)
                ExchFeaturesListView.Items.Add(TempNode)

                ' The three protocol rows start as Enabled and change only when a matching
                ' protocolSettings entry is found.
                Dim OWaccess(1) As String
                OWaccess(0) = "  Outlook Web Access"
                OWaccess(1) = "Enabled"
                TempNode = New System.Windows.Forms.ListViewItem(OWaccess)
                ExchFeaturesListView.Items.Add(TempNode)

                Dim pop3(1) As String
                pop3(0) = "  POP3"
                pop3(1) = "Enabled"
                TempNode = New System.Windows.Forms.ListViewItem(pop3)
                ExchFeaturesListView.Items.Add(TempNode)

                Dim Imap4(1) As String
                Imap4(0) = "  IMAP4"
                Imap4(1) = "Enabled"
                TempNode = New System.Windows.Forms.ListViewItem(Imap4)
                ExchFeaturesListView.Items.Add(TempNode)


                Try
                    ' Each value is compared whole against six strings. Strings that differ only
                    ' in their second §-separated field set the row at index 5, 6 or 7 to Disabled
                    ' for 0 and Enabled for 1. Any other value leaves its row unchanged, and a
                    ' Nothing result skips the loop.
                    Dim protocolosarray() As Object = UserClass.GetUserPropertyObject(Usuario, "protocolSettings")

                    If Not protocolosarray Is Nothing Then
                        For i = 0 To protocolosarray.Length - 1

                            If protocolosarray(i) = "POP3§0§1§4§ISO-8859-1§0§§§" Then
                                ExchFeaturesListView.Items.Item(6).SubItems(1).Text = "Disabled"
                            ElseIf protocolosarray(i) = "IMAP4§0§1§4§ISO-8859-1§0§1§0§0" Then
                                ExchFeaturesListView.Items.Item(7).SubItems(1).Text = "Disabled"
                            ElseIf protocolosarray(i) = "HTTP§0§1§§§§§§" Then
                                ExchFeaturesListView.Items.Item(5).SubItems(1).Text = "Disabled"
                            ElseIf protocolosarray(i) = "POP3§1§1§4§ISO-8859-1§0§§§" Then
                                ExchFeaturesListView.Items.Item(6).SubItems(1).Text = "Enabled"
                            ElseIf protocolosarray(i) = "IMAP4§1§1§4§ISO-8859-1§0§1§0§0" Then
                                ExchFeaturesListView.Items.Item(7).SubItems(1).Text = "Enabled"
                            ElseIf protocolosarray(i) = "HTTP§1§1§§§§§§" Then
                                ExchFeaturesListView.Items.Item(5).SubItems(1).Text = "Enabled"
                            End If
                        Next


                    End If

                Catch ex As Exception
                    MsgBox("Error al establecer el estado de los protocolos que adminite el correo " & ex.Message)
                    mensaj = mensaj & vbCrLf & "Error al establecer el estado de los protocolos que adminite el correo " & Usuario & ex.Message
                    hayerror = True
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

                ' This read and the ones after it have no Try of their own. A failure jumps to the
                ' outer catch, skips the remaining mailbox lines and shows the mail general panel.
                SimpleDisplayNameTextBox.Text = UserClass.GetUserProperty(Usuario, "displayNamePrintable")

                displayNameP = SimpleDisplayNameTextBox.Text
                ' The hide-from-address-lists flag is read as a Boolean and cached in
                ' hidefromadress.
                HideEchCheckBox.Checked = UserClass.GetUserPropertyBool(Usuario, "msExchHideFromAddressLists")
                hidefromadress = HideEchCheckBox.Checked

                ' The x400 downgrade state comes from its own UserClass helper and is cached in
                ' downgradeX400.
                ALtaPX400CheckBox.Checked = UserClass.x400downgraded(Usuario)

                downgradeX400 = ALtaPX400CheckBox.Checked


                ' The administrative group is the third "/" part of legacyExchangeDN. For
                ' "/o=Org/ou=Group A/cn=Recipients/cn=jdoe" the parts are "", "o=Org", "ou=Group
                ' A" and so on, so the label shows "Group A". Fewer than three parts throws at
                ' index 2.
                Dim dname As String = UserClass.GetUserProperty(Usuario, "legacyExchangeDN")
                Dim dname1() As String = dname.Split("/")
                Dim administrativegrouparr As String = dname1(2).Replace("ou=", "")
                AdministrativeGroupLabel.Text = administrativegrouparr


            End If


        Catch ex As Exception
            ' Handles failures from homeMDB, the DN parsing and the unguarded reads. Panels picked
            ' by the nested catches stay in front unless this catch runs afterwards.
            hayerror = True
            MsgBox("Error al intentar obtener los datos que establecen si el usuario tiene buzón de correo " & ex.Message)
            mensaj = mensaj & vbCrLf & "Error al intentar obtener los datos que establecen si el usuario tiene buzón de correo " & Usuario & ex.Message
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

        GroupsListView.ShowItemToolTips = True
        GroupsListView.View = View.Details
        ' Clear removes both columns and items, and the two columns are then recreated.
        GroupsListView.Clear()
        GroupsListView.Columns.Add("Name", 150)
        GroupsListView.Columns.Add("Active Directory Folder", 250)
        GroupsListView.Items.Clear()
        Dim j As Integer
        Dim groupid As String
        Dim prigroupid, pgname As String

        Try
            ' primaryGroupID is read with the Refresh variant. GetPrimaryGroup turns that id into
            ' the name that the loop further down compares with each row.
            groupid = UserClass.GetUserPropertyRefresh(Usuario, "primaryGroupID")
            prigroupid = UserClass.GetPrimaryGroup(groupid, Usuario)
            ' GetUserGroups returns group names. If it returns Nothing, reading Length throws and
            ' the member-of panel is shown.
            Dim arrgr() As String = UserClass.GetUserGroups(Usuario)

            If arrgr.Length > 0 Then
                For j = 0 To arrgr.Length - 1
                    Dim arrgroup(1) As String
                    arrgroup(0) = arrgr(j)
                    ' getGroupadress returns the group's path, and its folder part fills the
                    ' second column.
                    pgname = groupclass.getGroupadress(arrgr(j))
                    ' The trailing "/" plus the group name is removed from the group's
                    ' path, leaving its containing folder. For example, "dom/Users/Admins" becomes
                    ' "dom/Users".
                    If pgname.EndsWith("/" & arrgr(j), StringComparison.Ordinal) Then
                        arrgroup(1) = pgname.Substring(0, pgname.Length - arrgr(j).Length - 1)
                    Else
                        arrgroup(1) = pgname
                    End If
                    TempNode = New System.Windows.Forms.ListViewItem(arrgroup)
                    GroupsListView.Items.Add(TempNode)
                Next
            End If

            ' Colours every row whose name equals the primary group name. With no match, no row is
            ' coloured.
            For j = 0 To GroupsListView.Items.Count - 1
                If GroupsListView.Items(j).SubItems(0).Text = prigroupid Then
                    GroupsListView.Items(j).ForeColor = Color.MediumTurquoise
                End If
            Next

        Catch ex As Exception
            MsgBox("Error al obtener los grupos de los que es miembro el usuario " & ex.Message)
            mensaj = mensaj & vbCrLf & "Error al obtener los grupos de los que es miembro el usuario " & Usuario & ex.Message
            hayerror = True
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

        Try
            ' From here on, failures show the object panel. The canonical name is read with the
            ' Refresh variant, like primaryGroupID.
            canonicoTextBox.Text = UserClass.GetUserPropertyRefresh(Usuario, "canonicalName")
        Catch ex As Exception
            MsgBox("Error al obtener el nombre canónico del usuario " & ex.Message)
            mensaj = mensaj & vbCrLf & "Error al obtener el nombre canónico del usuario " & Usuario & ex.Message
            hayerror = True
            GeneralPanel.Visible = False
            ObjectPanel.Dock = DockStyle.Fill
            AccountPanel.Visible = False
            ProfilePanel.Visible = False
            ExchGneralPanel.Visible = False
            EchMailPanel.Visible = False
            EchGenFeaturesPanel.Visible = False
            ExchAdvFeaturesPanel.Visible = False
            ObjectPanel.Visible = True
            MemberOfPanel.Visible = False
            SecurityPanel.Visible = False
        End Try

        Try
            ' The object class text comes from GetUserPropertyOIdentifier and is shown as
            ' returned.
            ObjClassLabel.Text = UserClass.GetUserPropertyOIdentifier(Usuario, "objectClass")
        Catch ex As Exception
            MsgBox("Error al obtener la clase del objeto del usuario " & ex.Message)
            mensaj = mensaj & vbCrLf & "Error al obtener la clase del objeto del usuario " & Usuario & ex.Message
            hayerror = True
            GeneralPanel.Visible = False
            ObjectPanel.Dock = DockStyle.Fill
            AccountPanel.Visible = False
            ProfilePanel.Visible = False
            ExchGneralPanel.Visible = False
            EchMailPanel.Visible = False
            EchGenFeaturesPanel.Visible = False
            ExchAdvFeaturesPanel.Visible = False
            ObjectPanel.Visible = True
            MemberOfPanel.Visible = False
            SecurityPanel.Visible = False
        End Try


        Try
            ' The creation time comes from the generic helper, not UserClass.
            Dim whencre As Date = GenericClass.GetDateProperty(Usuario, "WhenCreated")
            Dim t As TimeZone = TimeZone.CurrentTimeZone
            ' The stored time is converted to the local zone, using the zone's actual offset for
            ' that date.
            whencre = t.ToLocalTime(whencre)
            ' The Date is turned into label text in the current culture's date format.
            WhenCreatedLabel.Text = whencre
        Catch ex As Exception
            MsgBox("Error al obtener la fecha de creación del usuario " & ex.Message)
            mensaj = mensaj & vbCrLf & "Error al obtener la fecha de creación del usuario " & Usuario & ex.Message
            hayerror = True
            GeneralPanel.Visible = False
            ObjectPanel.Dock = DockStyle.Fill
            AccountPanel.Visible = False
            ProfilePanel.Visible = False
            ExchGneralPanel.Visible = False
            EchMailPanel.Visible = False
            EchGenFeaturesPanel.Visible = False
            ExchAdvFeaturesPanel.Visible = False
            ObjectPanel.Visible = True
            MemberOfPanel.Visible = False
            SecurityPanel.Visible = False
        End Try

        Try
            ' Converted to the local zone like the creation time above.
            Dim wchanged As Date = GenericClass.GetDateProperty(Usuario, "WhenChanged")
            Dim t As TimeZone = TimeZone.CurrentTimeZone
            wchanged = t.ToLocalTime(wchanged)
            WhenChangedLabel.Text = wchanged
        Catch ex As Exception
            MsgBox("Error al obtener la fecha de modificación del usuario " & ex.Message)
            mensaj = mensaj & vbCrLf & "Error al obtener la fecha de modificación del usuario " & Usuario & ex.Message
            hayerror = True
            GeneralPanel.Visible = False
            ObjectPanel.Dock = DockStyle.Fill
            AccountPanel.Visible = False
            ProfilePanel.Visible = False
            ExchGneralPanel.Visible = False
            EchMailPanel.Visible = False
            EchGenFeaturesPanel.Visible = False
            ExchAdvFeaturesPanel.Visible = False
            ObjectPanel.Visible = True
            MemberOfPanel.Visible = False
            SecurityPanel.Visible = False
        End Try

        Try
            ' The update sequence numbers for the last change and for creation are shown as text,
            ' exactly as returned by GetUserPropertyLargeInterval.
            uSNChangedLabel.Text = UserClass.GetUserPropertyLargeInterval(Usuario, "uSNChanged")
        Catch ex As Exception
            MsgBox("Error al obtener la fecha de modificación de USN del usuario " & ex.Message)
            mensaj = mensaj & vbCrLf & "Error al obtener la fecha de modificación de USN del usuario " & Usuario & ex.Message
            hayerror = True
            GeneralPanel.Visible = False
            ObjectPanel.Dock = DockStyle.Fill
            AccountPanel.Visible = False
            ProfilePanel.Visible = False
            ExchGneralPanel.Visible = False
            EchMailPanel.Visible = False
            EchGenFeaturesPanel.Visible = False
            ExchAdvFeaturesPanel.Visible = False
            ObjectPanel.Visible = True
            MemberOfPanel.Visible = False
            SecurityPanel.Visible = False
        End Try

        Try
            uSNCreatedLabel.Text = UserClass.GetUserPropertyLargeInterval(Usuario, "usNCreated")
        Catch ex As Exception
            MsgBox("Error al obtener la fecha de creación de USN del usuario " & ex.Message)
            mensaj = mensaj & vbCrLf & "Error al obtener la fecha de creación de USN del usuario " & Usuario & ex.Message
            hayerror = True
            GeneralPanel.Visible = False
            ObjectPanel.Dock = DockStyle.Fill
            AccountPanel.Visible = False
            ProfilePanel.Visible = False
            ExchGneralPanel.Visible = False
            EchMailPanel.Visible = False
            EchGenFeaturesPanel.Visible = False
            ExchAdvFeaturesPanel.Visible = False
            ObjectPanel.Visible = True
            MemberOfPanel.Visible = False
            SecurityPanel.Visible = False
        End Try

        ' Cleared only after every section has run, whether or not any of them failed.
        primera = False

        ' Runs only when hayerror is set. GenericClass.Log then receives the Log path under the
        ' application folder, the collected text, False and the Asterisk icon.
        If hayerror = True Then GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", mensaj, False, MessageBoxIcon.Asterisk)

        ' The form opens with Accept and Apply disabled, leaving Cancel as the only enabled button
        ' of the three.
        AcceptButton.Enabled = False
        CancelButton.Enabled = True
        ApplyButton.Enabled = False

    End Sub

#End Region

End Class
