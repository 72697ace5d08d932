Imports System.Reflection

Public Class TreeTests

    ''' <summary>
    ''' The top organisational unit the tests work in, directly under the domain root
    ''' DC=corp,DC=example.
    ''' </summary>
    Private Const Empresa As String = "OU=Empresa,DC=corp,DC=example"
    ''' <summary>
    ''' A second OU inside Empresa. The wizard tests that say "(nested)" create their objects here,
    ''' so the resulting DN must carry both OU parts.
    ''' </summary>
    Private Const Madrid As String = "OU=Madrid,OU=Empresa,DC=corp,DC=example"

    ' The tree lists the containers, the grid a container's objects with the icon of each
    ' user's state, F5, the menu and the button reload it, and the name header sorts it.
    Public Sub BrowseShowsContainersObjectsIconsRefreshesAndSorts()
        Ui.OnShown(Of Arbol)(Sub(a)
                                 ' Nodes(0) is the root of the tree. Its text is the domain in
                                 ' dotted form, built from the two DC parts of the root DN.
                                 Dim root = a.TreeView1.Nodes(0)
                                 Same("corp.example", root.Text, "root node")
                                 Holds(root.Nodes.ContainsKey(Empresa) And root.Nodes.ContainsKey("CN=Users,DC=corp,DC=example"), "containers under the root")
                                 ' Every check below depends on Empresa being the selected
                                 ' container. The child node, the label and the grid are all read
                                 ' after this selection.
                                 Ui.Container(a, Empresa)
                                 Holds(a.TreeView1.SelectedNode.Nodes.ContainsKey(Madrid), "OU under Empresa")
                                 ' The label holds the container's DN followed by its object
                                 ' count. Nine matches the nine names expected on the next line
                                 ' and the nine icon indexes after it.
                                 Same(Empresa & " 9", a.Label1.Text, "container info")
                                 Same("Madrid Ana Garcia Luis Martin Pedro Lopez Marta Ruiz Ventas Todos Soporte FS01", Names(a), "objects")
                                 ' The icon indexes are read in the same row order as the names.
                                 ' Each number lines up with the object at that position on the
                                 ' line above.
                                 Same("3 12 12 13 14 17 17 17 15", Icons(a), "icons (disabled Pedro, locked Marta)")
                                 ' Three different refresh paths go into one array, so the loop
                                 ' index picks a different one on each pass: the F5 key on the
                                 ' form, the menu item and the toolbar button.
                                 Dim refreshes As Action() = {
                                     Sub() GetType(Form).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(a, New Object() {New KeyEventArgs(Keys.F5)}),
                                     Sub() a.ActualizarToolStripMenuItem.PerformClick(),
                                     Sub() a.RefreshToolStripButton.PerformClick()}
                                 ' cdiaz is moved before each refresh, so the grid changes only if
                                 ' that refresh reloads it. Pass 0 moves him to Empresa (present),
                                 ' pass 1 to Madrid (absent) and pass 2 back to Empresa (present).
                                 For i = 0 To 2
                                     GenericClass.MoveTo("cdiaz", If(i Mod 2 = 0, Empresa, Madrid))
                                     ' The F5 entry calls the protected Control.OnKeyDown through
                                     ' reflection on the form itself. This raises the form's
                                     ' KeyDown with F5 without a real key press.
                                     refreshes(i)()
                                     Same(i Mod 2 = 0, Names(a).Contains("Carlos Diaz"), "grid reloaded by refresh " & i)
                                 Next
                                 ' A row index of -1 marks the click as landing on the column
                                 ' header, not on a cell. Column 0 is the one whose cell Icons
                                 ' samples.
                                 Dim header As New DataGridViewCellMouseEventArgs(0, -1, 5, 5, New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
                                 Dim click = Sub() GetType(DataGridView).GetMethod("OnColumnHeaderMouseClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(a.DataGridView1, New Object() {header})
                                 click()
                                 ' The order is by the object's name text, alphabetically. OUs,
                                 ' users, groups and the computer are mixed together rather than
                                 ' kept in their original grouping.
                                 Same("Ana Garcia Carlos Diaz FS01 Luis Martin Madrid Marta Ruiz Pedro Lopez Soporte Todos Ventas", Names(a), "sorted by name")
                                 click()
                                 Same("Ventas Todos Soporte Pedro Lopez Marta Ruiz Madrid Luis Martin FS01 Carlos Diaz Ana Garcia", Names(a), "sorted by name, descending")
                                 a.Close()
                             End Sub)
        Ui.Open(0)
    End Sub

    ' The search button finds an object under the selected container and opens its properties.
    Public Sub SearchFindsUnderTheContainerAndOpensProperties()
        ' Both strings start empty and are filled only inside the Buscador handler. If that
        ' handler never runs, the checks at the end compare against an empty string.
        Dim found As String = "", opened As String = ""
        Ui.OnShown(Of Arbol)(Sub(a)
                                 Ui.Container(a, Empresa)
                                 ' The search is started with Empresa selected. Carlos Diaz is
                                 ' only found if the search covers that container.
                                 a.SearchToolStripButton.PerformClick()
                             End Sub)
        Ui.OnShown(Of Buscador)(Sub(b)
                                    Try
                                        b.NombreTextBox.Text = "Carl"
                                        b.BuscarButton.PerformClick()
                                        ' Each result is written as its name, a slash and the text
                                        ' of its second column. The expected "Carlos Diaz/PERSON"
                                        ' means one row whose type column reads PERSON.
                                        found = String.Join(" ", b.ResultadosListView.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text & "/" & i.SubItems(1).Text))
                                        b.ResultadosListView.Items(0).Selected = True
                                        ' A row is selected first because Aceptar with nothing
                                        ' picked is refused, as the last search test shows.
                                        b.AcceptButton.PerformClick()
                                        ' Single requires exactly one UserProperties window to be
                                        ' open. The logon name on it identifies which object
                                        ' Aceptar opened.
                                        opened = Application.OpenForms.OfType(Of UserProperties)().Single().LogonNameTextBox.Text
                                    Finally
                                        CloseArbol()
                                    End Try
                                End Sub)
        ' found and opened, captured by the handlers above, are only checked after this call.
        Ui.Open(0)
        Same("Carlos Diaz/PERSON", found, "found under the container")
        Same("cdiaz", opened, "properties opened")
    End Sub

    ' The new user wizard creates the user in the (nested) container, with must-change-password
    ' and a mailbox.
    Public Sub NewUserWizardCreatesUserWithMailbox()
        Ui.OnShown(Of Arbol)(Sub(a)
                                 Ui.Container(a, Madrid)
                                 ' Madrid is selected before the button is pressed. The DN check
                                 ' below therefore expects the user under both OUs.
                                 a.NewUserStripButton.PerformClick()
                             End Sub)
        Ui.OnShown(Of NuevoUsuario)(Sub(w)
                                        Try
                                            w.FirstNameTextBox.Text = "Elena"
                                            w.LastNameTextBox.Text = "Sanz"
                                            w.LogonNameTextBox.Text = "esanz"
                                            w.NextButton.PerformClick()
                                            w.PasswordTextBox.Text = "Secreto.2024"
                                            w.ConfirmPasswordTextBox.Text = "Secreto.2024"
                                            w.PassChangeCheckBox.Checked = True
                                            w.NextButton.PerformClick()
                                            w.MailBoxCheckBox.Checked = True
                                            w.AliasTextBox.Text = "elena.sanz"
                                            ' Index 0 is taken in both combos. The mailbox store
                                            ' expected below is the one on FS01.
                                            w.ServerComboBox.SelectedIndex = 0
                                            w.MailboxStoreComboBox.SelectedIndex = 0
                                            w.NextButton.PerformClick()
                                            w.NextButton.PerformClick()
                                            Holds(Not w.Visible, "wizard closed after Finalizar")
                                        Finally
                                            CloseArbol()
                                        End Try
                                    End Sub)
        Dim log = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Log")
        ' The log's current length is saved first. The later check reads only the text appended by
        ' this run, and a missing log counts as length 0.
        Dim logged = If(File.Exists(log), File.ReadAllText(log).Length, 0)
        Ui.Open(0)
        Same("CN=Elena Sanz," & Madrid, UserClass.GetUserProperty("esanz", "distinguishedName"), "user created in the container")
        Holds(Not UserClass.isDisabled("esanz"), "account enabled")
        ' In Active Directory, a pwdLastSet of 0 forces a password change at next logon. That is
        ' what the ticked PassChangeCheckBox should produce.
        Same(0L, UserClass.GetUserPropertyInt("esanz", "pwdLastSet"), "must change password")
        Holds(UserClass.GetUserProperty("esanz", "homeMDB").StartsWith("CN=Mailbox Store (FS01),"), "mailbox store: " & UserClass.GetUserProperty("esanz", "homeMDB"))
        Same("elena.sanz", UserClass.GetUserProperty("esanz", "mailNickname"), "alias")
        ' Substring(logged) skips everything the log held before this run. An older "Home del
        ' buzón" line therefore cannot make the check pass.
        Holds(File.ReadAllText(log).Substring(logged).Contains("Home del buzón:CN=Mailbox Store (FS01),"), "store logged")
        Same(0, Ui.Messages.Count, "no messages: " & String.Join(" | ", Ui.Messages))
    End Sub

    ' The new group wizard creates a domain local security group, mail-enabled, in the (nested)
    ' container.
    Public Sub NewGroupWizardCreatesMailEnabledGroup()
        Ui.OnShown(Of Arbol)(Sub(a)
                                 Ui.Container(a, Madrid)
                                 a.NewGroupToolStripButton.PerformClick()
                             End Sub)
        Ui.OnShown(Of NuevoGrupo)(Sub(w)
                                      Try
                                          w.GroupNameTextBox.Text = "Compras"
                                          ' For groups, the first Next leads to the mail page, the
                                          ' second to the summary, and the third finishes.
                                          w.NextButton.PerformClick()
                                          w.MailCheckBox.Checked = True
                                          w.AliasTextBox.Text = "compras"
                                          w.AdminGroupComboBox.SelectedIndex = 0
                                          w.NextButton.PerformClick()
                                          w.NextButton.PerformClick()
                                          Holds(Not w.Visible, "wizard closed after Finalizar")
                                      Finally
                                          CloseArbol()
                                      End Try
                                  End Sub)
        Ui.Open(0)
        Same("CN=Compras," & Madrid, groupClass.GetGroupProperty("Compras", "distinguishedName"), "group created in the container")
        ' In AD's groupType flags, &H80000000 (security) Or &H4 (domain local) gives &H80000004.
        ' Read as a signed 32-bit value, that is -2147483644.
        Same(-2147483644, groupClass.GetGroupPropertyInteger("Compras", "groupType"), "domain local security group")
        Same("compras", groupClass.GetGroupProperty("Compras", "mailNickname"), "alias")
        ' legacyExchangeDN is built from the organisation, the administrative group picked at
        ' index 0, and the alias "compras".
        Same("/o=Corp/ou=First Administrative Group/cn=Recipients/cn=compras", groupClass.GetGroupProperty("Compras", "legacyExchangeDN"), "mail-enabled")
        Same(0, Ui.Messages.Count, "no messages: " & String.Join(" | ", Ui.Messages))
    End Sub

    ' The group wizard's mail fields stay usable when mail was ticked before going Back and Next.
    Public Sub NewGroupWizardKeepsMailFieldsAfterBack()
        Dim enabled As Boolean
        Ui.OnShown(Of Arbol)(Sub(a)
                                 Ui.Container(a, Empresa)
                                 a.NewGroupToolStripButton.PerformClick()
                             End Sub)
        Ui.OnShown(Of NuevoGrupo)(Sub(w)
                                      Try
                                          w.GroupNameTextBox.Text = "Compras"
                                          w.NextButton.PerformClick()
                                          w.MailCheckBox.Checked = True
                                          ' The mail box is ticked, then the wizard goes Back to
                                          ' the name page and Next again. The mail page is thus
                                          ' shown a second time with the box already ticked.
                                          w.BackButton.PerformClick()
                                          w.NextButton.PerformClick()
                                          ' Both fields must be enabled. Using And means both
                                          ' properties are read either way.
                                          enabled = w.AliasTextBox.Enabled And w.AdminGroupComboBox.Enabled
                                      Finally
                                          CloseArbol()
                                      End Try
                                  End Sub)
        Ui.Open(0)
        Holds(enabled, "alias and administrative group enabled")
    End Sub

    ' The new computer wizard creates an enabled computer in the (nested) container, with its
    ' netboot GUID, and gives the account picked with "change" full control over it.
    Public Sub NewComputerWizardCreatesComputerForThePickedAdmin()
        Const Guid As String = "0123456789abcdef0123456789ABCDEF"
        Dim shown As String = ""
        Ui.OnShown(Of Arbol)(Sub(a)
                                 Ui.Container(a, Madrid)
                                 a.NewCompToolStripButton.PerformClick()
                             End Sub)
        ' This handler fills the account picker. It searches for "lmart", takes the first result
        ' and accepts it, so the wizard gets Luis Martin as its account.
        Ui.OnShown(Of Añadir)(Sub(p)
                                  p.SearchTextBox.Text = "lmart"
                                  p.SearchButton.PerformClick()
                                  p.ObjectsListView.Items(0).Selected = True
                                  p.AcceptButton.PerformClick()
                              End Sub)
        Ui.OnShown(Of NuevoEquipo)(Sub(w)
                                       Try
                                           w.NameTextBox.Text = "PC02"
                                           ' "change" opens the Añadir picker. Its pick is written
                                           ' back into UserMTextBox, which is read on the next
                                           ' line.
                                           w.ChangeButton.PerformClick()
                                           ' The expected text "corp.example/Empresa/Luis Martin"
                                           ' is the domain, then the OU, then the account name.
                                           shown = w.UserMTextBox.Text
                                           w.NextButton.PerformClick()
                                           w.ManagedByCheckBox.Checked = True
                                           w.GuidTextBox.Text = Guid
                                           w.NextButton.PerformClick()
                                           w.NextButton.PerformClick()
                                           Holds(Not w.Visible, "wizard closed after Finalizar")
                                       Finally
                                           CloseArbol()
                                       End Try
                                   End Sub)
        Ui.Open(0)
        Same("corp.example/Empresa/Luis Martin", shown, "picked account shown")
        Dim dn = "CN=PC02," & Madrid
        ' Computer accounts are looked up by name plus "$": "PC02" is found as "PC02$".
        Same(dn, GenericClass.GetDN("PC02$"), "computer created in the container")
        Holds(Not GenericClass.isDisabled("PC02$"), "account enabled")
        ' Only the first element of the returned array is checked, for the "Control total" right
        ' of lmartin on the new computer's DN.
        Holds(MailClass.GetAcePermissionComputerNT("lmartin", dn, "Control total")(0), "picked account has full control")
        Dim netboot = New DirectoryServices.DirectoryEntry("LDAP://localhost/" & dn).Properties("netbootGUID").Value
        ' New Guid(Byte()) reads the first three fields of the stored bytes little-endian. Both
        ' sides go through ToString, so the stored bytes must match what the 32-digit string
        ' parses to.
        Same(New System.Guid(Guid).ToString(), New System.Guid(DirectCast(netboot, Byte())).ToString(), "netbootGUID")
        Same(0, Ui.Messages.Count, "no messages: " & String.Join(" | ", Ui.Messages))
    End Sub

    ' Back from the managed page leaves Next usable for the valid name, and a second "change"
    ' that is cancelled keeps the account picked before, which then gets full control.
    Public Sub NewComputerWizardKeepsNameAndPickOnBackAndCancel()
        Dim nextOnName As Boolean
        Ui.OnShown(Of Arbol)(Sub(a)
                                 Ui.Container(a, Madrid)
                                 a.NewCompToolStripButton.PerformClick()
                             End Sub)
        Ui.OnShown(Of Añadir)(Sub(p)
                                  p.SearchTextBox.Text = "lmart"
                                  p.SearchButton.PerformClick()
                                  p.ObjectsListView.Items(0).Selected = True
                                  p.AcceptButton.PerformClick()
                              End Sub)
        Ui.OnShown(Of Añadir)(Sub(p) p.CancelButton.PerformClick())
        Ui.OnShown(Of NuevoEquipo)(Sub(w)
                                       Try
                                           w.NameTextBox.Text = "PC02"
                                           w.ChangeButton.PerformClick()
                                           w.ChangeButton.PerformClick()
                                           w.NextButton.PerformClick()
                                           w.ManagedByCheckBox.Checked = True
                                           w.BackButton.PerformClick()
                                           ' Read right after Back, before any edit. "PC02" is
                                           ' still in the box, so Next should already be enabled
                                           ' for it.
                                           nextOnName = w.NextButton.Enabled
                                           w.NextButton.PerformClick()
                                           ' Managed-by is unticked before finishing. The
                                           ' full-control check below therefore shows that the
                                           ' picked account gets its rights even without this box.
                                           w.ManagedByCheckBox.Checked = False
                                           w.NextButton.PerformClick()
                                           w.NextButton.PerformClick()
                                           Holds(Not w.Visible, "wizard closed after Finalizar: " & String.Join(" | ", Ui.Messages))
                                       Finally
                                           CloseArbol()
                                       End Try
                                   End Sub)
        Ui.Open(0)
        Holds(nextOnName, "Next enabled on the name page after Back")
        ' Same right as in the previous computer test, but the account here comes from the first
        ' pick. The cancelled second pick did not replace it.
        Holds(MailClass.GetAcePermissionComputerNT("lmartin", "CN=PC02," & Madrid, "Control total")(0), "picked account has full control")
        Same(0, Ui.Messages.Count, "no messages: " & String.Join(" | ", Ui.Messages))
    End Sub

    ' Flags: never expires, cannot change and disabled, with no mailbox; must-change is
    ' unticked when never-expires is ticked, and the password is set as changed now.
    Public Sub NewUserWizardSetsPasswordAndAccountFlags()
        Ui.OnShown(Of Arbol)(Sub(a)
                                 Ui.Container(a, Empresa)
                                 ' The wizard is opened from the menu item rather than the toolbar
                                 ' button, so this path is covered too.
                                 a.UsuarioToolStripMenuItem.PerformClick()
                             End Sub)
        Ui.OnShown(Of NuevoUsuario)(Sub(w)
                                        Try
                                            w.FirstNameTextBox.Text = "Jorge"
                                            w.LastNameTextBox.Text = "Vidal"
                                            w.LogonNameTextBox.Text = "jvidal"
                                            w.NextButton.PerformClick()
                                            w.PasswordTextBox.Text = "Secreto.2024"
                                            w.ConfirmPasswordTextBox.Text = "Secreto.2024"
                                            w.PassChangeCheckBox.Checked = True
                                            w.NeverExpiresPassCheckBox.Checked = True
                                            Holds(Not w.PassChangeCheckBox.Checked, "must-change unticked by never-expires")
                                            w.CannotPassCheckBox.Checked = True
                                            w.DisabledAccountCheckBox.Checked = True
                                            w.NextButton.PerformClick()
                                            w.NextButton.PerformClick()
                                            w.NextButton.PerformClick()
                                        Finally
                                            CloseArbol()
                                        End Try
                                    End Sub)
        Ui.Open(0)
        Same("CN=Jorge Vidal," & Empresa, UserClass.GetUserProperty("jvidal", "distinguishedName"), "user created")
        ' Masking with &H10002 keeps only two bits of userAccountControl: &H10000 (password never
        ' expires) and &H2 (account disabled). Both must be set.
        Same(&H10002, UserClass.GetUserPropertyInteger("jvidal", "userAccountControl") And &H10002, "never expires and disabled")
        Holds(UserClass.ChangePasswordDenied(UserClass.getUserDirectoryEntry("jvidal")), "cannot change password")
        Holds(UserClass.GetUserPropertyInt("jvidal", "pwdLastSet") > 0, "password set as changed")
        Same("", UserClass.GetUserProperty("jvidal", "homeMDB"), "no mailbox")
    End Sub

    ' Nothing is created at the domain root: the three toolbar buttons refuse and open no wizard.
    Public Sub CreatingAtTheDomainRootIsRefused()
        Dim opened As Integer = -1
        ' No container is chosen in this test, unlike the others. The three buttons are pressed
        ' with the tree as Arbol opens it.
        Ui.OnShown(Of Arbol)(Sub(a)
                                 a.NewUserStripButton.PerformClick()
                                 a.NewGroupToolStripButton.PerformClick()
                                 a.NewCompToolStripButton.PerformClick()
                                 ' Only visible owned windows are counted. A wizard that opened
                                 ' and then closed itself does not count.
                                 opened = a.OwnedForms.Count(Function(x) x.Visible)
                                 CloseArbol()
                             End Sub)
        Ui.Open(0)
        Same(0, opened, "wizards opened")
        ' One identical message per button, in button order: user, group, computer.
        Same("No se puede crear en la raíz|No se puede crear en la raíz|No se puede crear en la raíz", String.Join("|", Ui.Messages), "messages")
    End Sub

    ' The new user wizard refuses a taken logon name, a name with a forbidden character,
    ' mismatched passwords and, on Finalizar, a password the domain's policy rejects (no user is
    ' left behind and the wizard goes back to the name page).
    Public Sub NewUserWizardRefusesTakenAndBadNamesAndPasswords()
        Dim pages As New List(Of String)
        Ui.OnShown(Of Arbol)(Sub(a)
                                 Ui.Container(a, Empresa)
                                 a.NewUserStripButton.PerformClick()
                             End Sub)
        Ui.OnShown(Of NuevoUsuario)(Sub(w)
                                        Try
                                            ' Only one panel is expected to be visible at a time.
                                            ' The nested If checks them in page order and falls
                                            ' back to "resume" when none of the first three is
                                            ' visible.
                                            Dim page = Sub() pages.Add(If(w.NamePanel.Visible, "name", If(w.PasswordPanel.Visible, "password", If(w.MailPanel.Visible, "mail", "resume"))))
                                            w.FirstNameTextBox.Text = "Elena"
                                            ' "agarcia" is already taken, so Next is refused with
                                            ' the first message and the wizard stays on the name
                                            ' page.
                                            w.LogonNameTextBox.Text = "agarcia"
                                            w.NextButton.PerformClick()
                                            ' The comma makes the name invalid, and this gives the
                                            ' second message. The page() call below records
                                            ' "name".
                                            w.LogonNameTextBox.Text = "e,sanz"
                                            w.NextButton.PerformClick()
                                            page()
                                            w.LogonNameTextBox.Text = "esanz"
                                            w.NextButton.PerformClick()
                                            w.PasswordTextBox.Text = "Secreto.2024"
                                            ' The two boxes differ in one digit. Next is refused
                                            ' with the third message, both boxes are cleared, and
                                            ' the wizard stays on the password page.
                                            w.ConfirmPasswordTextBox.Text = "Secreto.2025"
                                            w.NextButton.PerformClick()
                                            page()
                                            Same("", w.PasswordTextBox.Text & w.ConfirmPasswordTextBox.Text, "password boxes cleared")
                                            w.PasswordTextBox.Text = "abc"
                                            w.ConfirmPasswordTextBox.Text = "abc"
                                            w.NextButton.PerformClick()
                                            w.NextButton.PerformClick()
                                            w.NextButton.PerformClick()
                                            ' After the policy refusal the wizard is back on the
                                            ' name page, which completes "name password name".
                                            page()
                                        Finally
                                            CloseArbol()
                                        End Try
                                    End Sub)
        Ui.Open(0)
        Same("name password name", String.Join(" ", pages), "pages after each refusal")
        ' Four messages: two name refusals, one mismatch and one policy refusal. No other message
        ' may appear anywhere in the run.
        Same(4, Ui.Messages.Count, "messages: " & String.Join(" | ", Ui.Messages))
        Holds(Ui.Messages(0).StartsWith("El nombre de usuario ya existe"), "taken name refused")
        Holds(Ui.Messages(1).StartsWith("El formato de los nombres no es el adecuado"), "bad name refused")
        Holds(Ui.Messages(2).StartsWith("Las contraseñas no coinciden"), "mismatch refused")
        Same("El usuario no cumple con los requisitos de seguridad para las contraseñas", Ui.Messages(3), "weak password refused")
        ' Whatever Finalizar tried before the refusal, no esanz account may remain.
        Holds(Not UserClass.UserExists("esanz"), "no user left behind")
    End Sub

    ' A password the domain refuses on Finalizar leaves the new user wizard on the name page alone,
    ' not under the summary page.
    Public Sub NewUserWizardRefusalShowsOnlyTheNamePage()
        Dim summaryShown As Boolean = True
        Ui.OnShown(Of Arbol)(Sub(a)
                                 Ui.Container(a, Empresa)
                                 a.NewUserStripButton.PerformClick()
                             End Sub)
        Ui.OnShown(Of NuevoUsuario)(Sub(w)
                                        Try
                                            w.FirstNameTextBox.Text = "Elena"
                                            w.LogonNameTextBox.Text = "esanz"
                                            w.NextButton.PerformClick()
                                            w.PasswordTextBox.Text = "abc"
                                            w.ConfirmPasswordTextBox.Text = "abc"
                                            w.NextButton.PerformClick()
                                            w.NextButton.PerformClick()
                                            w.NextButton.PerformClick()
                                            ' Read right after the refused Finalizar. Only the
                                            ' summary panel is checked, alongside the name page
                                            ' the previous test already expects.
                                            summaryShown = w.ResumePanel.Visible
                                        Finally
                                            CloseArbol()
                                        End Try
                                    End Sub)
        Ui.Open(0)
        Holds(Not summaryShown, "summary page hidden after the refusal")
    End Sub

    ' The group wizard refuses a name any user, group or computer has and a forbidden character;
    ' the computer wizard refuses a taken name, a name with other than letters, digits and "-",
    ' and goes on from the managed page only with a 32-digit hex GUID.
    Public Sub GroupAndComputerWizardsRefuseTakenAndBadNames()
        Dim pages As New List(Of String), guidAccepted As New List(Of Boolean)
        Ui.OnShown(Of Arbol)(Sub(a)
                                 Ui.Container(a, Empresa)
                                 a.NewGroupToolStripButton.PerformClick()
                             End Sub)
        Ui.OnShown(Of NuevoGrupo)(Sub(w)
                                      Try
                                          ' The first three names already belong to a user, a
                                          ' group and a computer from Empresa's grid. Each gives
                                          ' the "ya existe" message; the slash in the last name
                                          ' gives the format message.
                                          For Each name In {"Marta Ruiz", "Todos", "FS01", "Compras/Ventas"}
                                              w.GroupNameTextBox.Text = name
                                              w.NextButton.PerformClick()
                                          Next
                                          ' After four refused Nexts, the wizard must still be on
                                          ' its name page.
                                          pages.Add(If(w.NamePanel.Visible, "name", "other"))
                                      Finally
                                          w.Close()
                                          ' Arbol is still open with Empresa selected, so the
                                          ' computer wizard opens under the same container after
                                          ' the group wizard closes.
                                          WindowsApplication1.My.MyProject.Forms.Arbol.NewCompToolStripButton.PerformClick()
                                      End Try
                                  End Sub)
        Ui.OnShown(Of NuevoEquipo)(Sub(w)
                                       Try
                                           ' "Ventas" is taken by a group, which gives the
                                           ' taken-name message. "PC_03" has an underscore, which
                                           ' gives the format message.
                                           For Each name In {"Ventas", "PC_03"}
                                               w.NameTextBox.Text = name
                                               w.NextButton.PerformClick()
                                           Next
                                           pages.Add(If(w.NamePanel.Visible, "name", "other"))
                                           w.NameTextBox.Text = "PC03"
                                           w.NextButton.PerformClick()
                                           w.ManagedByCheckBox.Checked = True
                                           ' Too short at 16 digits, then 32 characters with a
                                           ' non-hex "g", then 32 valid hex digits. Only the last
                                           ' should enable Next.
                                           For Each guid In {"0123456789abcdef", "0123456789abcdef0123456789abcdeg", "0123456789abcdef0123456789abcdef"}
                                               w.GuidTextBox.Text = guid
                                               ' Enabled is read right after the text is set, with
                                               ' no click. Next must therefore follow the GUID box
                                               ' as it is typed.
                                               guidAccepted.Add(w.NextButton.Enabled)
                                           Next
                                       Finally
                                           CloseArbol()
                                       End Try
                                   End Sub)
        Ui.Open(0)
        Same("name name", String.Join(" ", pages), "wizards stay on the name page")
        Same("False False True", String.Join(" ", guidAccepted), "GUIDs accepted")
        ' Six messages: four from the group wizard and two from the computer wizard. The GUID
        ' checks only toggle Next and add none.
        Same(6, Ui.Messages.Count, "messages: " & String.Join(" | ", Ui.Messages))
        Holds(Ui.Messages.Take(3).All(Function(m) m.StartsWith("El nombre de grupo ya existe")), "taken group names refused")
        Holds(Ui.Messages(3).StartsWith("El formato del nombre no es el adecuado"), "bad group name refused")
        Holds(Ui.Messages(4).StartsWith("El nombre de equipo ya existe"), "taken computer name refused")
        Holds(Ui.Messages(5).StartsWith("El nombre de equipo no tiene el formato adecuado"), "bad computer name refused")
    End Sub

    ' The search looks only under the selected container, and Aceptar with nothing picked opens
    ' nothing.
    Public Sub SearchStaysInTheContainerAndNeedsAPick()
        Ui.OnShown(Of Arbol)(Sub(a)
                                 Ui.Container(a, Madrid)
                                 a.SearchToolStripButton.PerformClick()
                             End Sub)
        Ui.OnShown(Of Buscador)(Sub(b)
                                    Try
                                        b.NombreTextBox.Text = "Ana"
                                        b.BuscarButton.PerformClick()
                                        ' Aceptar is pressed with an empty result list. This gives
                                        ' the second message, and the window must stay open.
                                        b.AcceptButton.PerformClick()
                                        Holds(b.Visible, "search window still open")
                                    Finally
                                        CloseArbol()
                                    End Try
                                End Sub)
        Ui.Open(0)
        Same("No se ha encontrado ningún elemento|Seleccione un elemento de la lista", String.Join("|", Ui.Messages), "messages")
    End Sub

    ' Closes the windows Arbol owns, then Arbol: the last step ends so, also when a check in it
    ' fails, so that the run does not wait.
    Private Shared Sub CloseArbol()
        Dim a = WindowsApplication1.My.MyProject.Forms.Arbol
        ' The owned windows are closed before Arbol, so no wizard or search window is left open
        ' once Arbol closes.
        For Each f In a.OwnedForms
            f.Close()
        Next
        a.Close()
    End Sub

    ' The grid's object names in row order.
    Private Function Names(a As Arbol) As String
        ' The HiddenName column holds each object's name. Rows are read in display order, so after
        ' a header click the string follows the sort.
        Return String.Join(" ", a.DataGridView1.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells("HiddenName").Value)))
    End Function

    ' The image index each row's icon cell paints: the image list gets one colour per index and
    ' the grid is painted.
    Private Function Icons(a As Arbol) As String
        ' Image i is replaced by a flat square whose red value is i*10. For example, index 12
        ' becomes red 120, and 120 \ 10 gives 12 back. FromArgb allows red only up to 255, so this
        ' works for at most 26 images.
        For i = 0 To a.ContainerImageList.Images.Count - 1
            Dim b As New System.Drawing.Bitmap(16, 16)
            Using g = System.Drawing.Graphics.FromImage(b)
                g.Clear(System.Drawing.Color.FromArgb(i * 10, 0, 0))
            End Using
            a.ContainerImageList.Images(i) = b
        Next
        Dim shot As New System.Drawing.Bitmap(a.DataGridView1.Width, a.DataGridView1.Height)
        ' The whole grid is painted into a bitmap, so each row's icon can be read back as pixels.
        a.DataGridView1.DrawToBitmap(shot, New System.Drawing.Rectangle(0, 0, shot.Width, shot.Height))
        Return String.Join(" ", a.DataGridView1.Rows.Cast(Of DataGridViewRow)().Select(Function(r)
                                                                                             Dim cell = a.DataGridView1.GetCellDisplayRectangle(0, r.Index, False)
                                                                                             ' The pixel sampled is 6 points into column 0's
                                                                                             ' cell. Its red value divided by 10 returns the
                                                                                             ' image index painted there.
                                                                                             Return CStr(shot.GetPixel(cell.X + 6, cell.Y + 6).R \ 10)
                                                                                         End Function))
    End Function

    ' Unlock: the row action unlocks a locked user.
    Public Sub UnlockRowActionUnlocksTheUser()
        ' The seed user must start locked, or the final check could pass without the menu action
        ' doing anything.
        Holds(UserClass.isUserlocked("mruiz"), "seed user locked")
        Ui.OnShown(Of Arbol)(Sub(a)
                                 Ui.Container(a, Empresa)
                                 ' The "Desbloquear" action is chosen from the row menu of Marta
                                 ' Ruiz, the user whose logon name mruiz is checked before and
                                 ' after.
                                 Ui.RowMenu(a, "Marta Ruiz", "Desbloquear")
                                 a.Close()
                             End Sub)
        Ui.Open(0)
        Holds(Not UserClass.isUserlocked("mruiz"), "user unlocked")
    End Sub

End Class
