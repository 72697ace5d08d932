''' <summary>
''' Tests the user properties window end to end through Ui. Each test first registers steps for the
''' windows it expects, by type, and then calls Props. Props starts the program, and the checks
''' after it read the directory back through UserClass and MailClass. Props opens the same user's
''' properties once per step from Arbol's row menu, so one step can save an edit and the next can
''' read it on a freshly opened window. Steps for the same window type run in the order they were
''' registered, one per showing. Quiet relies on Ui.Messages having been emptied by Ui.Reset.
''' </summary>
Public Class UserPropertiesTests

    ''' <summary>
    ''' DN of the container that holds the users under test. Ui.Container walks the tree down to it,
    ''' and tests append it to "CN=&lt;name&gt;," to build a user's DN.
    ''' </summary>
    Private Const Empresa As String = "OU=Empresa,DC=corp,DC=example"

    ' Opens the user's properties from Arbol's row menu once per step, closing each window after its
    ' step, then closes Arbol.
    Private Sub Props(cn As String, ParamArray steps As Action(Of UserProperties)())
        ' Stays Nothing until Arbol is shown. The UserProperties steps use it, and they can only
        ' run after the Arbol step, because that step is what opens the first properties window.
        Dim arbol As Arbol = Nothing
        ' Registered before the UserProperties steps. It opens the container and clicks
        ' "Propiedades" on the row whose distinguishedName starts with "CN=<cn>,", which shows the
        ' first properties window.
        Ui.OnShown(Of Arbol)(Sub(a)
                                 arbol = a
                                 Ui.Container(a, Empresa)
                                 Ui.RowMenu(a, cn, "Propiedades")
                             End Sub)
        ' One OnShown per step. Ui picks the earliest pending entry of the shown type, so step i
        ' runs on the i-th UserProperties window shown.
        For i = 0 To steps.Length - 1
            ' Copied into variables declared in the loop body, so each lambda keeps its own
            ' values. With two steps, the first gets last False and the second gets last True.
            Dim last = (i = steps.Length - 1), stepToRun = steps(i)
            Ui.OnShown(Of UserProperties)(Sub(f)
                                              ' A step's exception still passes through Finally.
                                              ' The chain therefore goes on or Arbol closes, and
                                              ' Ui's RunStep records the exception as Ui's
                                              ' failure.
                                              Try
                                                  stepToRun(f)
                                              Finally
                                                  ' Aceptar closes and disposes the window itself, so
                                                  ' only a window still alive is closed here.
                                                  If Not f.IsDisposed Then f.Close()
                                                  ' A step that is not last reopens the same user's
                                                  ' properties, which is how the next step reads what
                                                  ' was saved. The last step closes Arbol, and that
                                                  ' ends Ui.Open.
                                                  If last Then arbol.Close() Else Ui.RowMenu(arbol, cn, "Propiedades")
                                              End Try
                                          End Sub)
        Next
        ' Picks the first area in AdminTool's combo. The checks after Props rely on this call
        ' returning only after Arbol has closed, once every registered step has run.
        Ui.Open(0)
    End Sub

    ' General: office, telephone and description saved with Aplicar, shown on reopening.
    Public Sub GeneralPanelSavesAndShows()
        Dim shown = ""
        ' Two steps: the first edits and saves, the second reads the reopened window into shown.
        Props("Ana Garcia",
              Sub(f)
                  f.OfficeTextBox.Text = "Sevilla"
                  f.TelephoneTextBox.Text = "+34 955 000 000"
                  ' The description is emptied, so the expected shown text ends with an empty
                  ' field after the last bar.
                  f.DescriptionTextBox.Text = ""
                  ' Aplicar saves without closing; Props' Finally then closes the window.
                  f.ApplyButton.PerformClick()
              End Sub,
              Sub(f) shown = f.OfficeTextBox.Text & "|" & f.TelephoneTextBox.Text & "|" & f.DescriptionTextBox.Text)
        Same("Sevilla", UserClass.GetUserProperty("agarcia", "physicalDeliveryOfficeName"), "office")
        ' For example "Sevilla" & "|" & "+34 955 000 000" & "|" & "" gives the expected
        ' "Sevilla|+34 955 000 000|".
        Same("Sevilla|+34 955 000 000|", shown, "shown on reopening")
        Quiet()
    End Sub

    ' Account: cannot change password, never expires, disabled and an expiry date, saved with
    ' Aceptar (which closes the window), shown on reopening.
    Public Sub AccountPanelSavesAndShows()
        ' expiry is 30 days ahead, so it is in the future. closed stays False unless Aceptar
        ' disposed the window.
        Dim expiry = Date.Today.AddDays(30), closed = False, shown = ""
        Props("Ana Garcia",
              Sub(f)
                  f.AccountToolStripButton.PerformClick()
                  ' Items 1, 2 and 3 are the three options the checks below read back: cannot
                  ' change password, never expires and disabled.
                  For Each i In {1, 2, 3}
                      f.OptionsCheckedListBox.SetItemChecked(i, True)
                      ' Selecting the item after checking it mirrors a user's click, which both
                      ' checks and selects.
                      f.OptionsCheckedListBox.SelectedIndex = i
                  Next
                  f.AcExEofRadioButton.PerformClick()
                  f.ExDateTimePicker.Value = expiry
                  ' Aceptar saves and closes the window.
                  f.AcceptButton.PerformClick()
                  ' IsDisposed is True once Aceptar has closed the window, which the Holds below
                  ' expects.
                  closed = f.IsDisposed
              End Sub,
              Sub(f) shown = String.Join(" ", f.OptionsCheckedListBox.CheckedIndices.Cast(Of Integer)()) & " " & f.AcExEofRadioButton.Checked & " " & f.ExDateTimePicker.Value.Date)
        Holds(closed, "Aceptar closed the window")
        Holds(UserClass.isDisabled("agarcia"), "disabled")
        Holds(UserClass.ChangePasswordDenied(UserClass.getUserDirectoryEntry("agarcia")), "cannot change password")
        Holds(UserClass.ExpirePassword(UserClass.getUserDirectoryEntry("agarcia")), "password never expires")
        ' Only the date part is compared, so the time of day kept by the picker does not matter.
        Same(expiry, UserClass.GetExpirationTime("agarcia").Date, "account expires")
        ' The expected text and shown both turn a date into a string the same way, so they match
        ' in any culture.
        Same("1 2 3 True " & expiry, shown, "shown on reopening")
        Quiet()
    End Sub

    ' Account: an expiry date already passed is shown as that date, not as "never".
    Public Sub AccountPanelShowsAPastExpiry()
        Dim shown = ""
        ' Rewrites the stored accountExpires of the entry into another value in the per-process
        ' copy that Ui.Reset made. The seed file itself is left as it is.
        File.WriteAllText(Stubs.DirectoryStore.FilePath, File.ReadAllText(Stubs.DirectoryStore.FilePath).Replace("accountExpires: 134431488000000000", "accountExpires: 133957584000000000"))
        ' The store reads the edited file again; without this the window would see the old value.
        Stubs.DirectoryStore.Reload()
        ' Reads the account controls without switching panels: it only needs their values, not a
        ' visible panel.
        Props("Luis Martin", Sub(f) shown = f.AcExEofRadioButton.Checked & " " & f.ExDateTimePicker.Value.ToString("yyyy-MM-dd"))
        Same("True 2025-06-30", shown, "expiry shown")
        Quiet()
    End Sub

    ' Account: unchecking "Cuenta bloqueada" alone enables Aplicar and unlocks; "must change
    ' password" sets pwdLastSet to 0.
    Public Sub AccountPanelUnlocksAndForcesPasswordChange()
        Dim applyEnabled = False
        Props("Marta Ruiz",
              Sub(f)
                  f.AccountToolStripButton.PerformClick()
                  ' Only the lock box is changed before Aplicar's state is read, so applyEnabled
                  ' reflects that change alone.
                  f.LockedCheckBox.Checked = False
                  applyEnabled = f.ApplyButton.Enabled
                  ' Item 0 is "must change password". The check below expects pwdLastSet to be 0
                  ' after Aplicar.
                  f.OptionsCheckedListBox.SetItemChecked(0, True)
                  f.OptionsCheckedListBox.SelectedIndex = 0
                  f.ApplyButton.PerformClick()
              End Sub)
        Holds(applyEnabled, "unchecking the lock enables Aplicar")
        Holds(Not UserClass.isUserlocked("mruiz"), "unlocked")
        ' GetUserPropertyInt's value is widened to Long so it compares equal to 0L through
        ' Object.Equals.
        Same(0L, CLng(UserClass.GetUserPropertyInt("mruiz", "pwdLastSet")), "pwdLastSet")
        Quiet()
    End Sub

    ' Profile: profile path, logon script and a local home folder (which clears the home drive).
    Public Sub ProfilePanelSavesAndShows()
        Dim shown = ""
        Props("Ana Garcia",
              Sub(f)
                  f.ProfileToolStripButton.PerformClick()
                  f.DirpefilTextBox.Text = "C:\Perfiles\agarcia"
                  f.scriptdirTextBox.Text = "C:\Scripts\ventas"
                  ' Choosing the local home folder is what the check below expects to clear
                  ' homeDrive.
                  f.LocalPathRadioButton.Checked = True
                  f.HlocPathTextBox.Text = "D:\Home\agarcia"
                  f.ApplyButton.PerformClick()
              End Sub,
              Sub(f) shown = f.DirpefilTextBox.Text & "|" & f.scriptdirTextBox.Text & "|" & f.LocalPathRadioButton.Checked & "|" & f.HlocPathTextBox.Text)
        ' homeDrive is expected to read back as an empty string.
        Same("", UserClass.GetUserProperty("agarcia", "homeDrive"), "home drive cleared")
        Same("C:\Perfiles\agarcia|C:\Scripts\ventas|True|D:\Home\agarcia", shown, "shown on reopening")
        Quiet()
    End Sub

    ' A home drive typed into its box, with no item selected, is saved with Aplicar.
    Public Sub ProfileSavesATypedHomeDrive()
        Props("Ana Garcia",
              Sub(f)
                  f.ProfileToolStripButton.PerformClick()
                  ' Typed into the box's own text area (Mono's field), as the keyboard does.
                  f.HConnComboBox1.SelectedIndex = -1
                  ' Writes the combo's private text box, found by reflection. On a ComboBox
                  ' without a field named textbox_ctrl, GetField gives Nothing and this line
                  ' throws.
                  CType(GetType(ComboBox).GetField("textbox_ctrl", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f.HConnComboBox1), TextBox).Text = "K:"
                  ' TextBox3 holds the home path that goes with the drive.
                  f.TextBox3.Text = "\\FS01\Datos\ana"
                  f.ApplyButton.PerformClick()
              End Sub)
        ' Messages are not checked in this test.
        Same("K:", UserClass.GetUserProperty("agarcia", "homeDrive"), "home drive")
    End Sub

    ' Exchange general: the alias.
    Public Sub ExchangeGeneralSavesAlias()
        Dim shown = ""
        Props("Ana Garcia",
              Sub(f)
                  f.CaracteristicasDeExchangeToolStripMenuItem.PerformClick()
                  ' A Same inside a step throws inside the window. RunStep keeps the exception as
                  ' Ui's failure, and Ui.Check turns it into a test failure.
                  Same("FS01/First Storage Group/Mailbox Store (FS01)", f.MailboxSTextBox.Text, "mailbox store")
                  f.AliasTextBox.Text = "ana.garcia"
                  f.AcceptButton.PerformClick()
              End Sub,
              Sub(f) shown = f.AliasTextBox.Text)
        Same("ana.garcia", UserClass.GetUserProperty("agarcia", "mailNickname"), "mailNickname")
        Same("ana.garcia", shown, "shown on reopening")
        Quiet()
    End Sub

    ' E-mail addresses: a new address through the email dialog, made primary.
    Public Sub EmailAddressesAddAndSetPrimary()
        Dim shown = ""
        ' Registered before Props. It fills and accepts the e-mail dialog that NewmailButton opens
        ' inside the step.
        Ui.OnShown(Of email)(Sub(d)
                                 d.mailTextBox.Text = "ana@ventas.corp.example"
                                 d.AcceptButton.PerformClick()
                             End Sub)
        Props("Ana Garcia",
              Sub(f)
                  f.DireccionesDeCorreoToolStripMenuItem.PerformClick()
                  f.NewmailButton.PerformClick()
                  ' The newly added address is the last item of the list.
                  f.emailListView.Items.Cast(Of ListViewItem)().Last().Selected = True
                  f.OPrimarymailButton.PerformClick()
                  f.ApplyButton.PerformClick()
              End Sub,
              Sub(f) shown = String.Join(" ", f.emailListView.Items.Cast(Of ListViewItem)().Select(Function(i) If(i.ForeColor = Drawing.Color.MediumTurquoise, "*", "") & i.Text)))
        ' Three addresses are expected, with only the new one starred as primary.
        Same("agarcia@corp.example ana.garcia@corp.example *ana@ventas.corp.example", shown, "shown on reopening")
        Same("ana@ventas.corp.example", UserClass.GetUserProperty("agarcia", "mail"), "mail")
        ' The "SMTP:" prefix in capitals marks the primary address among the proxy addresses.
        Holds(CType(UserClass.GetUserPropertyObject("agarcia", "proxyAddresses"), Object()).Contains("SMTP:ana@ventas.corp.example"), "primary proxy address")
        Quiet()
    End Sub

    ' E-mail addresses: Modificar with no address selected changes none.
    Public Sub EditingWithNoAddressSelectedChangesNone()
        ' Registered in case Modificar opens the dialog. If it never does, the entry stays pending
        ' until Ui.Reset clears it.
        Ui.OnShown(Of email)(Sub(d)
                                 d.mailTextBox.Text = "ana@ventas.corp.example"
                                 d.AcceptButton.PerformClick()
                             End Sub)
        Props("Ana Garcia",
              Sub(f)
                  f.DireccionesDeCorreoToolStripMenuItem.PerformClick()
                  ' With no selection, Modificar has nothing to edit.
                  f.emailListView.SelectedItems.Clear()
                  f.EditmailButton.PerformClick()
                  f.ApplyButton.PerformClick()
              End Sub)
        ' Both seed addresses remain, with the capitalised prefix still on the first.
        Same("SMTP:agarcia@corp.example smtp:ana.garcia@corp.example", String.Join(" ", CType(UserClass.GetUserPropertyObject("agarcia", "proxyAddresses"), Object())), "addresses kept")
        Quiet()
    End Sub

    ' A click on Exchange, raised as Mono raises it (the button's Click), opens its menu for
    ' a user with a mailbox, whose items open their panels; a user without one is told so.
    Public Sub ExchangeButtonOpensItsMenu()
        Dim opened = "", addresses = False
        Props("Ana Garcia",
              Sub(f)
                  ' Raises the button's Click, not its drop-down arrow, as Mono does.
                  f.ExchangeToolStripSplitButton.PerformClick()
                  opened = f.ExchangeToolStripSplitButton.DropDown.Visible.ToString()
                  ' Clicking the menu item has to show the addresses panel; the next line checks
                  ' it is listed and visible.
                  f.ExchangeToolStripSplitButton.DropDownItems.Cast(Of ToolStripItem)().First(Function(i) i.Text = "Direcciones de correo").PerformClick()
                  addresses = f.emailListView.Items.Count > 0 AndAlso f.emailListView.Visible
              End Sub)
        ' A second full run of the program. The "no mailbox" box shown for this user is answered
        ' OK and its text kept in Ui.Messages.
        Props("Pedro Lopez",
              Sub(f)
                  f.ExchangeToolStripSplitButton.PerformClick()
                  opened &= " " & f.ExchangeToolStripSplitButton.DropDown.Visible.ToString()
              End Sub)
        ' "True" for the first user's opened menu, then "False" for the second user's.
        Same("True False", opened, "menu opened for Ana Garcia, Pedro Lopez")
        Holds(addresses, "addresses listed")
        Same("EL usuario no tiene buzón de correo", String.Join("|", Ui.Messages), "messages")
    End Sub

    ' Exchange features: OWA, POP3 and Outlook Mobile Access disabled.
    Public Sub ExchangeFeaturesSaveAndShow()
        Dim shown = ""
        Props("Ana Garcia",
              Sub(f)
                  f.OpcionesGeneralesToolStripMenuItem.PerformClick()
                  ' Items 1, 5 and 6 are the three features named in the header, disabled one at a
                  ' time through the link.
                  For Each i In {1, 5, 6}
                      ' Clearing first leaves exactly one item selected when the link acts.
                      f.ExchFeaturesListView.SelectedItems.Clear()
                      f.ExchFeaturesListView.Items(i).Selected = True
                      Link(f.ExchDisableLabel)
                  Next
                  f.ApplyButton.PerformClick()
              End Sub,
              Sub(f) shown = String.Join(" ", {1, 2, 3, 5, 6, 7}.Select(Function(i) f.ExchFeaturesListView.Items(i).SubItems(1).Text)))
        ' The stored value the disabled features are expected to produce.
        Same(2, UserClass.GetUserPropertyInteger("agarcia", "msExchOmaAdminWirelessEnable"), "msExchOmaAdminWirelessEnable")
        Same("Disabled Enabled Enabled Disabled Disabled Enabled", shown, "shown on reopening")
        Quiet()
    End Sub

    ' Exchange advanced: simple display name, hidden from address lists, X.400 downgrade.
    Public Sub ExchangeAdvancedSavesAndShows()
        Dim shown = ""
        Props("Ana Garcia",
              Sub(f)
                  f.OpcionesAvanzadasToolStripMenuItem.PerformClick()
                  ' The administrative group comes from the seed directory.
                  Same("First Administrative Group", f.AdministrativeGroupLabel.Text, "administrative group")
                  f.SimpleDisplayNameTextBox.Text = "Ana G"
                  f.HideEchCheckBox.Checked = True
                  f.ALtaPX400CheckBox.Checked = True
                  f.ApplyButton.PerformClick()
              End Sub,
              Sub(f) shown = f.SimpleDisplayNameTextBox.Text & " " & f.HideEchCheckBox.Checked & " " & f.ALtaPX400CheckBox.Checked)
        Same("Ana G True True", shown, "shown on reopening")
        Holds(UserClass.GetUserPropertyBool("agarcia", "msExchHideFromAddressLists"), "hidden from address lists")
        Quiet()
    End Sub

    ' Member Of: a group picked with Añadir is joined, a removed one left.
    Public Sub MemberOfAddsAndRemovesGroups()
        Dim shown = ""
        ' The picker step must be registered before AddMemberOfButton opens Añadir.
        Pick("Soporte")
        Props("Ana Garcia",
              Sub(f)
                  f.MemberOfToolStripButton.PerformClick()
                  f.AddMemberOfButton.PerformClick()
                  ' Ventas is the seed group being left; Domain Users stays.
                  f.GroupsListView.Items.Cast(Of ListViewItem)().First(Function(i) i.Text = "Ventas").Selected = True
                  f.RemoveMemberOfButton.PerformClick()
                  f.ApplyButton.PerformClick()
              End Sub,
              Sub(f) shown = String.Join(" ", f.GroupsListView.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text)))
        ' The expected groups are Domain Users and the newly joined Soporte, listed in that order.
        Same("Domain Users Soporte", String.Join(" ", UserClass.GetUserGroups("agarcia")), "groups")
        Same("Domain Users Soporte", shown, "shown on reopening")
        Quiet()
    End Sub

    ' Member Of: a group removed and added back before Aplicar is kept.
    Public Sub MemberOfKeepsAGroupAddedBackBeforeApply()
        ' Añadir re-picks Ventas after it was removed in the window, before anything is written.
        Pick("Ventas")
        Props("Ana Garcia",
              Sub(f)
                  f.MemberOfToolStripButton.PerformClick()
                  f.GroupsListView.Items.Cast(Of ListViewItem)().First(Function(i) i.Text = "Ventas").Selected = True
                  f.RemoveMemberOfButton.PerformClick()
                  f.AddMemberOfButton.PerformClick()
                  f.ApplyButton.PerformClick()
              End Sub)
        Same("Domain Users Ventas", String.Join(" ", UserClass.GetUserGroups("agarcia")), "groups")
        Quiet()
    End Sub

    ' Object: canonical name, class, creation and USNs; a saved change raises uSNChanged.
    Public Sub ObjectPanelShowsTheEntry()
        Dim shown = "", created = ""
        Props("Ana Garcia",
              Sub(f)
                  f.ObjectToolStripButton.PerformClick()
                  ' For example "corp.example/Empresa/Ana Garcia": the canonical name is the
                  ' domain, then the OU path, then the CN.
                  shown = f.canonicoTextBox.Text & "|" & f.ObjClassLabel.Text & "|" & f.uSNCreatedLabel.Text & "|" & f.uSNChangedLabel.Text
                  created = f.WhenCreatedLabel.Text
                  ' An edit is needed so that Aplicar writes something and the entry's uSNChanged
                  ' can rise.
                  f.WebTextBox.Text = "http://ventas.corp.example"
                  f.ApplyButton.PerformClick()
              End Sub,
              Sub(f) Holds(CLng(f.uSNChangedLabel.Text) > 4017, "uSNChanged raised: " & f.uSNChangedLabel.Text))
        Same("corp.example/Empresa/Ana Garcia|user|4017|4017", shown, "object panel")
        ' The stored creation time is UTC. The label is expected to show it converted to the local
        ' zone, formatted the way CStr formats a Date.
        Same(CStr(New Date(2023, 9, 15, 8, 30, 0, DateTimeKind.Utc).ToLocalTime()), created, "creation time in the local zone")
        Quiet()
    End Sub

    ' Security: a trustee picked with Añadir gets read rights on the user object.
    Public Sub SecurityAddsTrustee()
        Dim shown = ""
        ' Picked by Añadir when AddPButton opens it.
        Pick("lmartin")
        Props("Ana Garcia",
              Sub(f)
                  f.SecurityToolStripButton.PerformClick()
                  f.AddPButton.PerformClick()
                  f.ApplyButton.PerformClick()
              End Sub,
              Sub(f)
                  ' Switching to the Security panel fills its trustee list before it is read.
                  f.SecurityToolStripButton.PerformClick()
                  shown = String.Join(" ", f.UsersGroupsListView.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text))
              End Sub)
        ' Element 0 of the result tells whether the read right is allowed.
        Holds(MailClass.GetAcePermissionUserNT("lmartin", GenericClass.GetDN("agarcia"), "Lectura")(0), "read allowed")
        Holds(shown.Contains("lmartin"), "shown on reopening: " & shown)
        Quiet()
    End Sub

    ' Security: the same right ticked for each of two listed trustees is granted to each by Aplicar.
    Public Sub SecurityAppliesTheChangesOfEachTrustee()
        ' rights keeps, per trustee, the name of the right the grid's row 2 shows for that
        ' trustee.
        Dim trustees = {"Authenticated Users", "SELF"}, rights(1) As String
        Props("Ana Garcia",
              Sub(f)
                  f.SecurityToolStripButton.PerformClick()
                  For t = 0 To 1
                      f.UsersGroupsListView.SelectedItems.Clear()
                      f.UsersGroupsListView.Items.Cast(Of ListViewItem)().First(Function(x) x.Text = trustees(t)).Selected = True
                      ' Raises the list's Click, so the permission grid loads the selected
                      ' trustee's rights.
                      Click(f.UsersGroupsListView)
                      rights(t) = f.PermisListView.Items(2).Text
                      ' Clicks row 2 at x 320, the cell the test expects Aplicar to grant.
                      Cell(f.PermisListView, 2, 320)
                  Next
                  f.ApplyButton.PerformClick()
              End Sub)
        Dim ana = "CN=Ana Garcia," & Empresa
        ' Each trustee is checked against the right recorded while it was selected.
        Holds(MailClass.GetAcePermissionUserNT(trustees(0), ana, rights(0))(0) AndAlso MailClass.GetAcePermissionUserNT(trustees(1), ana, rights(1))(0), "each right allowed")
        Quiet()
    End Sub

    ' Delivery restrictions: sizes, authenticated senders only and "only from" a sender added
    ' through UsuarioA, saved with Aceptar and shown on reopening.
    Public Sub DeliveryRestrictionsSaveAndShow()
        Dim shown = ""
        ' The first delivery restrictions window edits the values. Its AddButton opens UsuarioA,
        ' answered by the step registered below.
        Ui.OnShown(Of RestriccionesEnvio)(Sub(d)
                                              d.SendKBRadioButton.Checked = True
                                              d.SendKBTextBox.Text = "2048"
                                              d.ReceiveKBRadioButton.Checked = True
                                              d.ReceiveKBTextBox.Text = "4096"
                                              d.AuthOnlyCheckBox.Checked = True
                                              d.OnlyFromRadioButton.Checked = True
                                              d.AddButton.PerformClick()
                                              d.AcceptButton.PerformClick()
                                          End Sub)
        ' Ui answers this window while the step above waits inside it, because steps run outside
        ' Ui's timer handler.
        Ui.OnShown(Of UsuarioA)(Sub(d)
                                    d.UsuTextBox.Text = "lmartin"
                                    d.AcceptButton.PerformClick()
                                End Sub)
        ' The second delivery restrictions window shown only reads back and closes.
        Ui.OnShown(Of RestriccionesEnvio)(Sub(d)
                                              shown = d.SendKBTextBox.Text & " " & d.ReceiveKBTextBox.Text & " " & d.AuthOnlyCheckBox.Checked & " " & d.OnlyFromRadioButton.Checked & " " & d.UsersListView.Items(0).Text
                                              d.Close()
                                          End Sub)
        ' Each of the two properties windows shows the Exchange panel and opens the dialog once.
        ' The first dialog gets the first registered step, the second gets the other.
        Props("Ana Garcia",
              Sub(f) Dialog(f.CaracteristicasDeExchangeToolStripMenuItem, f.DeliveryRestrictionsButton),
              Sub(f) Dialog(f.CaracteristicasDeExchangeToolStripMenuItem, f.DeliveryRestrictionsButton))
        Same(2048, UserClass.GetUserPropertyInteger("agarcia", "submissionContLength"), "submissionContLength")
        Same(4096, UserClass.GetUserPropertyInteger("agarcia", "delivContLength"), "delivContLength")
        ' The sender typed as lmartin is stored as its DN.
        Same("CN=Luis Martin,OU=Empresa,DC=corp,DC=example", UserClass.GetUserProperty("agarcia", "authOrig"), "authOrig")
        ' Both sizes, the two checks and the sender's name, read back from the dialog.
        Same("2048 4096 True True lmartin", shown, "shown on reopening")
        Quiet()
    End Sub

    ' Delivery options: a delegate picked with Añadir, forwarding to another mailbox and a
    ' recipient limit, saved with Aceptar and shown on reopening.
    Public Sub DeliveryOptionsSaveAndShow()
        Dim shown = ""
        Ui.OnShown(Of OpcionesEnvio)(Sub(d)
                                         ' Opens Añadir, which is answered by Pick("agarcia")
                                         ' below.
                                         d.AddButton.PerformClick()
                                         d.MaxRecipientsRadioButton.Checked = True
                                         d.MaxRecipientsTextBox.Text = "50"
                                         d.AcceptButton.PerformClick()
                                     End Sub)
        ' Registered after the dialog step but before Props. Only the order among steps of the
        ' same window type matters.
        Pick("agarcia")
        Ui.OnShown(Of OpcionesEnvio)(Sub(d)
                                         shown = d.UsersListView.Items(0).Text & " " & d.MaxRecipientsTextBox.Text
                                         d.Close()
                                     End Sub)
        Props("Ana Garcia",
              Sub(f) Dialog(f.CaracteristicasDeExchangeToolStripMenuItem, f.DeliveryOptionsButton),
              Sub(f) Dialog(f.CaracteristicasDeExchangeToolStripMenuItem, f.DeliveryOptionsButton))
        ' The delegate is stored as its DN.
        Same("CN=Ana Garcia,OU=Empresa,DC=corp,DC=example", UserClass.GetUserProperty("agarcia", "publicDelegates"), "publicDelegates")
        Same(50, UserClass.GetUserPropertyInteger("agarcia", "msExchRecipLimit"), "msExchRecipLimit")
        Same("agarcia 50", shown, "shown on reopening")
        Quiet()
    End Sub

    ' Delivery options: forwarding set with no copy-to-owner flag stored is shown without an error.
    Public Sub DeliveryOptionsShowForwardingWithoutCopyFlag()
        Dim shown = ""
        ' Forwarding is written straight into the directory, with no copy-to-owner flag.
        MailClass.SetForwardingAddress("CN=Ana Garcia," & Empresa, "CN=Luis Martin," & Empresa)
        Ui.OnShown(Of OpcionesEnvio)(Sub(d)
                                         ' The forwarding target is shown by its account name, and
                                         ' the copy box stays unchecked.
                                         shown = d.ForwardToTextBox.Text & " " & d.DeliverbothCheckBox.Checked
                                         d.Close()
                                     End Sub)
        Props("Ana Garcia", Sub(f) Dialog(f.CaracteristicasDeExchangeToolStripMenuItem, f.DeliveryOptionsButton))
        Same("lmartin False", shown, "shown")
        Quiet()
    End Sub

    ' Storage limits: own limits instead of the store's defaults.
    Public Sub StorageLimitsSaveAndShow()
        Dim shown = ""
        Ui.OnShown(Of LimitesAlmacenamiento)(Sub(d)
                                                 ' Raises the box's Click as a user would, rather
                                                 ' than setting Checked.
                                                 Click(d.DefaultLimitsCheckBox)
                                                 Click(d.WarningIssueCheckBox)
                                                 d.WarningIssueTextBox.Text = "90000"
                                                 Click(d.DeniedSendLimitCheckBox)
                                                 d.DeniedSendLimitTextBox.Text = "100000"
                                                 d.AcceptButton.PerformClick()
                                             End Sub)
        Ui.OnShown(Of LimitesAlmacenamiento)(Sub(d)
                                                 ' Expected "False 90000 100000 False": store
                                                 ' defaults off, both typed limits kept, the third
                                                 ' limit box unchecked.
                                                 shown = d.DefaultLimitsCheckBox.Checked & " " & d.WarningIssueTextBox.Text & " " & d.DeniedSendLimitTextBox.Text & " " & d.DeniedSendReciveLimitCheckBox.Checked
                                                 d.Close()
                                             End Sub)
        Props("Ana Garcia",
              Sub(f) Dialog(f.CaracteristicasDeExchangeToolStripMenuItem, f.StorageLimitsButton),
              Sub(f) Dialog(f.CaracteristicasDeExchangeToolStripMenuItem, f.StorageLimitsButton))
        ' The user no longer uses the store's defaults.
        Holds(Not UserClass.GetUserPropertyBool("agarcia", "mDBUseDefaults"), "store defaults not used")
        Same(90000, UserClass.GetUserPropertyInteger("agarcia", "mDBStorageQuota"), "mDBStorageQuota")
        Same("False 90000 100000 False", shown, "shown on reopening")
        Quiet()
    End Sub

    ' Mailbox rights (a window shown without waiting): a user picked with Añadir is given full
    ' mailbox access with Aplicar, shown on reopening, though the trustee shown before had that
    ' right inherited (greyed). A release right of the last column changes nothing.
    Public Sub MailboxRightsAddTrustee()
        Dim shown = ""
        Dim text = File.ReadAllText(Stubs.DirectoryStore.FilePath)
        ' Rewrites one ACE string in the copy of the seed, so that its trustee is shown with that
        ' right greyed, as the header describes.
        File.WriteAllText(Stubs.DirectoryStore.FilePath, text.Replace("(0;0x2;0x1;;;S-1-5-21-1004336348-1177238915-682003330-1102)", "(0;0x12;0x1;;;S-1-5-21-1004336348-1177238915-682003330-1102)"))
        Stubs.DirectoryStore.Reload()
        Pick("plopez")
        Props("Ana Garcia",
              Sub(f)
                  ' PermisosBuzon is shown without a modal loop, so the step goes on and reaches
                  ' it through the form's default instance.
                  Dialog(f.OpcionesAvanzadasToolStripMenuItem, f.MailboxRightsButton)
                  Dim d = WindowsApplication1.My.MyProject.Forms.PermisosBuzon
                  d.AddButton.PerformClick()
                  ' Row 4 at x 230 ticks the right for the added trustee.
                  Cell(d.UsersView, 4, 230)
                  ' The same row's last column, which the header says must change nothing.
                  Cell(d.UsersView, 4, 330)
                  d.ApplyButton.PerformClick()
                  d.Close()
                  f.MailboxRightsButton.PerformClick()
                  ' Fetched again, because closing disposed the previous default instance and VB's
                  ' My.Forms then creates a new one.
                  d = WindowsApplication1.My.MyProject.Forms.PermisosBuzon
                  shown = String.Join(" ", d.UsersListView.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text))
                  d.Close()
              End Sub)
        ' Element 0 tells whether full mailbox access is allowed to plopez on agarcia's mailbox.
        Holds(MailClass.GetAcePermission("plopez", "agarcia", "Acceso total al buzón")(0), "full mailbox access")
        Holds(shown.Contains("plopez"), "shown on reopening: " & shown)
        Quiet()
    End Sub

    ' Mailbox rights: a click on a right shown as allowed clears it, and Aplicar removes it.
    Public Sub MailboxRightsClickClearsAnAllowedRight()
        Props("Ana Garcia",
              Sub(f)
                  Dialog(f.OpcionesAvanzadasToolStripMenuItem, f.MailboxRightsButton)
                  Dim d = WindowsApplication1.My.MyProject.Forms.PermisosBuzon
                  d.UsersListView.Items.Cast(Of ListViewItem)().First(Function(i) i.Text = "lmartin").Selected = True
                  ' The same cell that grants the right in the test above clears it here, because
                  ' lmartin holds it.
                  Cell(d.UsersView, 4, 230)
                  d.ApplyButton.PerformClick()
                  d.Close()
              End Sub)
        Holds(Not MailClass.GetAcePermission("lmartin", "agarcia", "Acceso total al buzón")(0), "full mailbox access removed")
        Quiet()
    End Sub

    ' Mailbox rights: a trustee removed with Eliminar and then Aceptar loses its rights and is not
    ' listed on reopening.
    Public Sub MailboxRightsRemovedWithAceptar()
        Dim before = "", shown = ""
        Props("Ana Garcia",
              Sub(f)
                  Dialog(f.OpcionesAvanzadasToolStripMenuItem, f.MailboxRightsButton)
                  Dim d = WindowsApplication1.My.MyProject.Forms.PermisosBuzon
                  ' Recorded before removal to prove lmartin was listed at first.
                  before = String.Join(" ", d.UsersListView.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text))
                  ' Each pass clears the selection first, so only lmartin is selected when
                  ' Eliminar is clicked.
                  For Each n In {"SELF", "lmartin"}
                      d.UsersListView.SelectedItems.Clear()
                      d.UsersListView.Items.Cast(Of ListViewItem)().First(Function(i) i.Text = n).Selected = True
                  Next
                  d.RemoveButton.PerformClick()
                  ' Aceptar writes the removal and closes the window.
                  d.AcceptButton.PerformClick()
                  f.MailboxRightsButton.PerformClick()
                  d = WindowsApplication1.My.MyProject.Forms.PermisosBuzon
                  shown = String.Join(" ", d.UsersListView.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text))
                  d.Close()
              End Sub)
        Holds(before.Contains("lmartin") AndAlso Not shown.Contains("lmartin"), "listed before: " & before & ", on reopening: " & shown)
        ' The check reads the mailbox DACL itself, not only the list.
        Holds(Not MailClass.GetDaclNames("agarcia").Contains("lmartin"), "lmartin's rights removed")
        Quiet()
    End Sub

    ' Mailbox rights: a write of Aceptar that fails (the picked user was deleted meanwhile) keeps
    ' the window open with its rows; rights that cannot be read (the owner was deleted) are
    ' reported and the window closes.
    Public Sub MailboxRightsFailuresKeepRowsOrClose()
        Dim rows = "", stays = False, stillOpen = True
        ' Removes an entry from the directory through the LDAP path of its CN under Empresa.
        Dim delete = Sub(cn As String)
                         Dim entry As New DirectoryServices.DirectoryEntry("LDAP://localhost/CN=" & cn & "," & Empresa)
                         entry.Parent.Children.Remove(entry)
                     End Sub
        Pick("plopez")
        Props("Ana Garcia",
              Sub(f)
                  Dialog(f.OpcionesAvanzadasToolStripMenuItem, f.MailboxRightsButton)
                  Dim d = WindowsApplication1.My.MyProject.Forms.PermisosBuzon
                  d.AddButton.PerformClick()
                  Cell(d.UsersView, 4, 230)
                  ' The picked user is removed after being ticked, so Aceptar's write fails.
                  delete("Pedro Lopez")
                  d.AcceptButton.PerformClick()
                  ' For example "5 3": the rights rows and the trustees stay listed after the
                  ' failed write.
                  rows = d.UsersView.Items.Count & " " & d.UsersListView.Items.Count
                  stays = d.Visible
                  d.CancelButton.PerformClick()
                  ' With the owner gone, reopening the window cannot read its rights.
                  delete("Ana Garcia")
                  f.MailboxRightsButton.PerformClick()
                  ' Lets the reopened window report the error and close. Ui's timer answers the
                  ' message box meanwhile.
                  Ui.Pump()
                  ' True if any rights window is still visible.
                  stillOpen = Application.OpenForms.OfType(Of PermisosBuzon)().Any(Function(x) x.Visible)
              End Sub)
        Holds(stays, "window open after the failed write")
        Same("5 3", rows, "rights and trustees still listed")
        Holds(Not stillOpen, "window closed after the failed read")
        ' Only the last message is checked; earlier messages come from the failed write.
        Holds(Ui.Messages.Last().StartsWith("Error al obtener los objetos que poseen permisos sobre el buzón del usuario"), "messages: " & String.Join(" | ", Ui.Messages))
    End Sub

    ' Security of a user, group and computer (Aplicar on one object, Aceptar on another) and a
    ' mailbox's rights: the first shown trustee and one more removed, each clicked then Quitar or
    ' Eliminar. No error box; both are gone from the ACLs, the others stay.
    Public Sub SecurityRemovesTheFirstShownTrusteeAndOneMore()
        Dim shown = "", right = "", before = True
        ' Removes two trustees in turn: the one shown first in the list and the one named other.
        Dim quit = Sub(lv As ListView, b As Button, other As String)
                       ' Both names are taken before any removal, so Items(0) is the trustee that
                       ' was shown first.
                       For Each n In {lv.Items(0).Text, other}
                           lv.SelectedItems.Clear()
                           lv.Items.Cast(Of ListViewItem)().First(Function(i) i.Text = n).Selected = True
                           ' Raises the list's Click so the selection counts as a user's click
                           ' before Quitar or Eliminar.
                           Click(lv)
                           b.PerformClick()
                       Next
                   End Sub
        Props("Pedro Lopez",
              Sub(f)
                  ' The properties window is owned by Arbol, which opens every other window this
                  ' test uses.
                  Dim a = CType(f.Owner, Arbol)
                  Try
                      f.SecurityToolStripButton.PerformClick()
                      quit(f.UsersGroupsListView, f.RemovePButton, "Domain Admins")
                      f.ApplyButton.PerformClick()
                      Ui.RowMenu(a, "Ana Garcia", "Propiedades")
                      ' No step is registered for this properties window, so the step reaches it
                      ' through Arbol's owned windows.
                      Dim u = a.OwnedForms.OfType(Of UserProperties)().Last()
                      Dialog(u.OpcionesAvanzadasToolStripMenuItem, u.MailboxRightsButton)
                      Dim d = WindowsApplication1.My.MyProject.Forms.PermisosBuzon
                      quit(d.UsersListView, d.RemoveButton, "SELF")
                      d.ApplyButton.PerformClick()
                      d.Close()
                      u.SecurityToolStripButton.PerformClick()
                      ' Registering inside a step works, because Ui looks up pending steps each
                      ' time a window is shown.
                      Pick("cdiaz")
                      u.AddPButton.PerformClick()
                      quit(u.UsersGroupsListView, u.RemovePButton, "Domain Admins")
                      ' The label names the trustee whose rights the grid shows, and a tick goes to it.
                      shown = u.UGNameLabel.Text
                      ' Row 3's right of the trustee named by the label, read before the tick.
                      right = u.PermisListView.Items(3).Text
                      ' Records that the right was not allowed before the tick.
                      before = MailClass.GetAcePermissionUserNT(shown, GenericClass.GetDN("agarcia"), right)(0)
                      Cell(u.PermisListView, 3, 320)
                      u.AcceptButton.PerformClick()
                      For Each cn In {"Ventas", "Todos"}
                          Ui.RowMenu(a, cn, "Propiedades")
                          Dim g = a.OwnedForms.OfType(Of PropiedadesGrupo)().Last()
                          g.SecurityToolStripButton.PerformClick()
                          quit(g.UsersGroupsListView, g.RemovePButton, "Domain Admins")
                          If cn = "Ventas" Then g.ApplyButton.PerformClick() : g.Close() Else g.AcceptButton.PerformClick()
                      Next
                      For Each cn In {"FS01", "PC01"}
                          ' PC01 is in the Computers container, so the tree is moved there first;
                          ' FS01 is listed under Empresa.
                          If cn = "PC01" Then Ui.Container(a, "CN=Computers,DC=corp,DC=example")
                          Ui.RowMenu(a, cn, "Propiedades")
                          Dim c = a.OwnedForms.OfType(Of PropiedadesEquipo)().Last()
                          c.SecurityStripButton.PerformClick()
                          quit(c.UsersGroupsListView, c.RemovePButton, "Domain Admins")
                          If cn = "FS01" Then c.ApplyButton.PerformClick() : c.Close() Else c.AcceptButton.PerformClick()
                      Next
                  Finally
                      ' Arbol does not close while it owns an open window; a failed step leaves some.
                      a.OwnedForms.ToList().ForEach(Sub(w) w.Close())
                  End Try
              End Sub)
        ' No error box may have been shown during the whole run.
        Quiet()
        For Each o In {"plopez", "agarcia", "Ventas", "Todos", "FS01$", "PC01$"}
            Dim names = MailClass.GetDaclNamesNT(o)
            ' Each object must have lost both removed trustees and still list SYSTEM.
            Holds(Not names.Contains("Account Operators") AndAlso Not names.Contains("Domain Admins") AndAlso names.Contains("SYSTEM"), o & " lists: " & String.Join(",", names))
        Next
        Same("", String.Join(",", MailClass.GetDaclNames("agarcia")), "mailbox trustees left")
        ' The ticked right was not allowed before and is allowed after Aceptar.
        Holds(Not before AndAlso MailClass.GetAcePermissionUserNT(shown, GenericClass.GetDN("agarcia"), right)(0), right & " unticked, then allowed to " & shown)
    End Sub

    ' After the Security panel is opened twice, an edit still enables Aplicar; Cancelar drops it.
    Public Sub EditsEnableApplyAfterSecurityTwiceAndCancelDrops()
        Dim applyEnabled = False
        Props("Ana Garcia",
              Sub(f)
                  f.SecurityToolStripButton.PerformClick()
                  ' The Security panel is opened a second time before editing, the case this test
                  ' is about.
                  f.SecurityToolStripButton.PerformClick()
                  f.GeneralStripButton.PerformClick()
                  f.OfficeTextBox.Text = "Bilbao"
                  ' Read before Cancelar, which closes the window without saving.
                  applyEnabled = f.ApplyButton.Enabled
                  f.CancelButton.PerformClick()
              End Sub)
        Holds(applyEnabled, "Aplicar enabled")
        ' The seed value of the office is expected to be unchanged.
        Same("Madrid", UserClass.GetUserProperty("agarcia", "physicalDeliveryOfficeName"), "office kept")
        Quiet()
    End Sub

    ' Refused input: "must change password" with "never expires", an expiry date that is not in the
    ' future, a profile path and a home path (with Aplicar, then Aceptar) in the wrong form.
    ' Nothing of it is written, and the stored home stays.
    Public Sub AccountAndProfileRefuseWrongInput()
        Dim mustChange = True
        Dim wrongHome = "La dirección de la Home no se ha asignado porque no tiene el formato adecuado"
        Props("Ana Garcia",
              Sub(f)
                  f.AccountToolStripButton.PerformClick()
                  ' "Never expires" is checked first. Checking "must change password" after it is
                  ' refused with a message and leaves item 0 unchecked.
                  f.OptionsCheckedListBox.SetItemChecked(2, True)
                  f.OptionsCheckedListBox.SelectedIndex = 2
                  f.OptionsCheckedListBox.SetItemChecked(0, True)
                  f.OptionsCheckedListBox.SelectedIndex = 0
                  mustChange = f.OptionsCheckedListBox.GetItemChecked(0)
                  f.AcExEofRadioButton.PerformClick()
                  ' Today is refused, since the expiry must be at least tomorrow.
                  f.ExDateTimePicker.Value = Date.Today
                  f.DirpefilTextBox.Text = "\\FS01\Perfiles\ana"
                  ' A home path in a form the window refuses: one message with Aplicar here and
                  ' another with Aceptar in the next step.
                  f.TextBox3.Text = "\\FS01\Datos_ana"
                  f.ApplyButton.PerformClick()
              End Sub,
              Sub(f)
                  f.TextBox3.Text = "\\FS01\Datos_ana"
                  f.AcceptButton.PerformClick()
              End Sub)
        Holds(Not mustChange, "must change unchecked")
        ' Five messages in order: the conflict, the date, the profile path and the home path
        ' twice.
        Same("Has establecido que el password nunca expira." & vbCrLf & "El usuario no deberá cambiar el password al acceder la siguiente vez.|La fecha en la que la cuenta puede expirar debe ser por lo menos mañana|La dirección del perfil no se ha asignado porque no tiene el formato adecuado|" & wrongHome & "|" & wrongHome, String.Join("|", Ui.Messages), "messages")
        Same("\\FS01\Datos\agarcia H:", UserClass.GetUserProperty("agarcia", "homeDirectory") & " " & UserClass.GetUserProperty("agarcia", "homeDrive"), "home kept")
        Holds(UserClass.GetUserPropertyInt("agarcia", "pwdLastSet") <> 0, "no forced change")
        ' The stored expiry is expected to be earlier than today.
        Holds(UserClass.GetExpirationTime("agarcia") < Date.Today, "account does not expire")
        Same("\\FS01\Perfiles\agarcia", UserClass.GetUserProperty("agarcia", "profilePath"), "profile path kept")
    End Sub

    ' Refused list edits: an address used by another object, a malformed address, removing the
    ' primary address or the primary group, a group the user is in already.
    Public Sub ListsRefuseWrongEdits()
        ' The same dialog gets two refused entries: an address already used by another object,
        ' then one in the wrong form.
        Ui.OnShown(Of email)(Sub(d)
                                 d.mailTextBox.Text = "todos@corp.example"
                                 d.AcceptButton.PerformClick()
                                 d.mailTextBox.Text = "ana.corp"
                                 d.AcceptButton.PerformClick()
                             End Sub)
        Pick("Ventas")
        Props("Ana Garcia",
              Sub(f)
                  f.DireccionesDeCorreoToolStripMenuItem.PerformClick()
                  f.NewmailButton.PerformClick()
                  ' Item 0 is the primary address, whose removal is refused.
                  f.emailListView.Items(0).Selected = True
                  f.RemovemailButton.PerformClick()
                  f.MemberOfToolStripButton.PerformClick()
                  ' Item 0 of the groups is the primary group, whose removal is refused.
                  f.GroupsListView.Items(0).Selected = True
                  f.RemoveMemberOfButton.PerformClick()
                  ' Re-adding Ventas, which the user is already in, is refused.
                  f.AddMemberOfButton.PerformClick()
                  f.ApplyButton.PerformClick()
              End Sub)
        ' Each refusal is one message box, answered OK by default.
        Same("El email ya está siendo utilizado|El formato del mail no es el adecuado|No se puede eliminar la dirección de correo primaria|No se puede eliminar el grupo primario|El usuario ya pertenece a ese grupo", String.Join("|", Ui.Messages), "messages")
        Same("SMTP:agarcia@corp.example smtp:ana.garcia@corp.example", String.Join(" ", CType(UserClass.GetUserPropertyObject("agarcia", "proxyAddresses"), Object())), "addresses kept")
        Same("Domain Users Ventas", String.Join(" ", UserClass.GetUserGroups("agarcia")), "groups kept")
    End Sub

    ' Mobile features: disabling User Initiated Synchronization disables Up-To-Date Notifications,
    ' which cannot be enabled again without it.
    Public Sub UpToDateNotificationsNeedSynchronization()
        Props("Ana Garcia",
              Sub(f)
                  f.OpcionesGeneralesToolStripMenuItem.PerformClick()
                  ' Item 2 is User Initiated Synchronization; disabling it also disables item 3.
                  f.ExchFeaturesListView.Items(2).Selected = True
                  Link(f.ExchDisableLabel)
                  f.ExchFeaturesListView.SelectedItems.Clear()
                  f.ExchFeaturesListView.Items(3).Selected = True
                  ' Enabling item 3 without item 2 is refused with the message checked below.
                  Link(f.EchEnableLabel)
                  f.ApplyButton.PerformClick()
              End Sub)
        Same("Para habilitar Up-To-Date Notifications, User Initiated Synchronization debe estar habilitado", String.Join("|", Ui.Messages), "messages")
        ' The stored value the disabled pair is expected to produce.
        Same(5, UserClass.GetUserPropertyInteger("agarcia", "msExchOmaAdminWirelessEnable"), "msExchOmaAdminWirelessEnable")
    End Sub

    ' Security: an inherited Deny is shown greyed and cannot be changed; a release right of the
    ' last column changes nothing either. A trustee added next gets that cell black and clickable.
    Public Sub InheritedDenyIsGreyed()
        Dim text = File.ReadAllText(Stubs.DirectoryStore.FilePath)
        ' Finds the security descriptor line of Ana Garcia's entry, searching only after that
        ' entry's dn line.
        Dim i = text.IndexOf("nTSecurityDescriptor:", text.IndexOf("dn: CN=Ana Garcia,"))
        ' Moves to the end of that line.
        i = text.IndexOf(vbLf, i)
        ' Appends an ACE string to the descriptor value.
        File.WriteAllText(Stubs.DirectoryStore.FilePath, text.Insert(i, "(1;0x12;0x20014;;;S-1-5-32-548)"))
        Stubs.DirectoryStore.Reload()
        Dim shown = "", added = ""
        Pick("cdiaz")
        Props("Ana Garcia",
              Sub(f)
                  f.SecurityToolStripButton.PerformClick()
                  ' The trustee that owns the inserted ACE is listed first.
                  Same("Account Operators", f.UGNameLabel.Text, "first trustee shown")
                  ' Clicks row 1 in the column at x 360, then in the last column at x 395; neither
                  ' click may change the row.
                  Cell(f.PermisListView, 1, 360)
                  Cell(f.PermisListView, 1, 395)
                  ' Expected "DarkGray 254 False": the colour name, the code of the cell's mark,
                  ' and Aplicar's state.
                  shown = f.PermisListView.Items(1).SubItems(2).ForeColor.Name & " " & AscW(f.PermisListView.Items(1).SubItems(2).Text) & " " & f.ApplyButton.Enabled
                  ' Adds cdiaz through Pick; the grid then shows the added trustee's rights.
                  f.AddPButton.PerformClick()
                  Cell(f.PermisListView, 1, 360)
                  ' The same cell of the added trustee is drawn Black with the same mark after the
                  ' click.
                  added = f.PermisListView.Items(1).SubItems(2).ForeColor.Name & " " & AscW(f.PermisListView.Items(1).SubItems(2).Text)
              End Sub)
        Same("DarkGray 254 False", shown, "inherited deny")
        Same("Black 254", added, "deny of the added trustee")
        Quiet()
    End Sub

    ' Delivery restrictions: a missing size keeps the dialog open with nothing written; going from
    ' "only from" to "everyone except" moves the senders to the other list.
    Public Sub DeliveryRestrictionsRefuseMissingSizeAndSwapLists()
        Dim stayedOpen = False
        Ui.OnShown(Of RestriccionesEnvio)(Sub(d)
                                              d.SendKBRadioButton.Checked = True
                                              d.AuthOnlyCheckBox.Checked = True
                                              ' A size option with no size is refused, and the
                                              ' dialog stays open.
                                              d.AcceptButton.PerformClick()
                                              stayedOpen = d.Visible
                                              ' Going back to the default size lets the next
                                              ' Aceptar pass.
                                              d.SendDefaultRadioButton.Checked = True
                                              d.OnlyFromRadioButton.Checked = True
                                              d.AddButton.PerformClick()
                                              d.AcceptButton.PerformClick()
                                          End Sub)
        Ui.OnShown(Of UsuarioA)(Sub(d)
                                    d.UsuTextBox.Text = "lmartin"
                                    d.AcceptButton.PerformClick()
                                End Sub)
        Ui.OnShown(Of RestriccionesEnvio)(Sub(d)
                                              ' Choosing "everyone except" in the second dialog
                                              ' moves the saved sender to the other list.
                                              d.ExceptFromRadioButton.Checked = True
                                              d.AcceptButton.PerformClick()
                                          End Sub)
        Props("Ana Garcia",
              Sub(f) Dialog(f.CaracteristicasDeExchangeToolStripMenuItem, f.DeliveryRestrictionsButton),
              Sub(f) Dialog(f.CaracteristicasDeExchangeToolStripMenuItem, f.DeliveryRestrictionsButton))
        Holds(stayedOpen, "dialog stayed open")
        Same("Falta el tamaño máximo en KB de los mensajes", String.Join("|", Ui.Messages), "messages")
        ' The sender is now stored in unauthOrig, and authOrig is empty.
        Same("", UserClass.GetUserProperty("agarcia", "authOrig"), "authOrig")
        Same("CN=Luis Martin,OU=Empresa,DC=corp,DC=example", UserClass.GetUserProperty("agarcia", "unauthOrig"), "unauthOrig")
    End Sub

    ' Añadir: the next picker searches for the name and accepts it.
    Private Sub Pick(name As String)
        Ui.OnShown(Of Añadir)(Sub(p)
                                  p.SearchTextBox.Text = name
                                  ' Searches the directory for the name before choosing from the
                                  ' results.
                                  p.SearchButton.PerformClick()
                                  ' Picks the result whose text equals the name exactly. First
                                  ' throws when there is none, and that failure is kept by Ui.
                                  p.ObjectsListView.Items.Cast(Of ListViewItem)().First(Function(i) i.Text = name).Selected = True
                                  p.AcceptButton.PerformClick()
                              End Sub)
    End Sub

    ' Shows the Exchange panel that holds the button and clicks it.
    Private Sub Dialog(panel As ToolStripMenuItem, b As Button)
        ' The Exchange panel has to be shown before its button is clicked.
        panel.PerformClick()
        b.PerformClick()
    End Sub

    ' A user's click on a check box or radio button.
    Private Sub Click(c As Control)
        ' Invokes the protected OnClick by reflection. Invoke dispatches to the control's own
        ' override, which for a check box is what flips Checked.
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, {EventArgs.Empty})
    End Sub

    ' A click at x on the given row of a permissions grid.
    Private Sub Cell(lv As ListView, row As Integer, x As Integer)
        ' Sets the focused row, which tells the grid's handler which row was clicked.
        lv.FocusedItem = lv.Items(row)
        ' Raises the mouse-up at x, y 5 with the left button. The x value picks the column.
        GetType(Control).GetMethod("OnMouseUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(lv, {New MouseEventArgs(MouseButtons.Left, 1, x, 5, 0)})
    End Sub

    ' A click on a link label.
    Private Sub Link(l As LinkLabel)
        ' Raises the link's click event for its first link.
        GetType(LinkLabel).GetMethod("OnLinkClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(l, {New LinkLabelLinkClickedEventArgs(l.Links(0))})
    End Sub

    ' No message box was shown (errors of the program show one).
    Private Sub Quiet()
        ' Joins every kept message text; an empty join means no message box was shown.
        Same("", String.Join(" | ", Ui.Messages), "message boxes")
    End Sub

End Class
