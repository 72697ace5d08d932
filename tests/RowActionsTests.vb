''' <summary>
''' Exercises the row actions of Arbol's grid: properties, context menus, move, delete, enable and
''' disable, password reset, rename, copy and the Exchange task wizard. Each test first hands
''' Ui.OnShown the steps for every window its action will show, in the order those windows appear,
''' and then runs the action from the row menu inside InEmpresa. After Arbol closes, it checks the
''' results through GenericClass, UserClass and groupClass with Same and Holds, and reads
''' Ui.Messages for the message boxes raised. Some tests first edit the directory's LDIF file at
''' Stubs.DirectoryStore.FilePath or its LDAP entries, then reload it, so that the windows read the
''' changed data.
''' </summary>
Public Class RowActionsTests

    ''' <summary>
    ''' DN of the container InEmpresa opens; most expected DNs are built from it, e.g. "CN=Luis
    ''' Martin," &amp; Empresa.
    ''' </summary>
    Private Const Empresa As String = "OU=Empresa,DC=corp,DC=example"
    ''' <summary>
    ''' Madrid sits directly under Empresa, so Mover reaches it in two tree steps: the Empresa node,
    ''' then its Madrid child.
    ''' </summary>
    Private Const Madrid As String = "OU=Madrid,OU=Empresa,DC=corp,DC=example"

    ' Runs the steps on Arbol with OU=Empresa selected, then closes Arbol.
    Private Sub InEmpresa(steps As Action(Of Arbol))
        ' The steps run inside Arbol's shown handler, so every row action and every window it
        ' opens happens while Arbol is up.
        Ui.OnShown(Of Arbol)(Sub(a)
                                 Ui.Container(a, Empresa)
                                 steps(a)
                                 ' Closing Arbol here lets Ui.Open below return; a step that
                                 ' throws skips this Close.
                                 a.Close()
                             End Sub)
        ' Index 0 is passed to Ui.Open; the Arbol handler above must already be given to
        ' Ui.OnShown by then.
        Ui.Open(0)
    End Sub

    ' Keeps what a window showed and closes it.
    Private Sub Closed(f As Form, shown As List(Of String), text As String)
        ' The text is recorded before Close, while the window's controls still hold their values.
        shown.Add(text)
        f.Close()
    End Sub

    ' A click in the Allow column of a permissions grid's second row.
    Private Sub ClickAllow(lv As ListView)
        ' The grid's MouseUp handler takes the row from FocusedItem, so it must be set before the
        ' event is raised.
        lv.FocusedItem = lv.Items(1)
        ' Control.OnMouseUp is protected, so it is invoked through reflection; it raises MouseUp
        ' with the ListView as sender, as a real click would, with X = 310 chosen to fall in the
        ' Allow column.
        GetType(Control).GetMethod("OnMouseUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(lv, {New MouseEventArgs(MouseButtons.Left, 1, 310, 5, 0)})
    End Sub

    ' Lets the windows shown by a step run their own steps (up to ten seconds).
    Private Sub WaitUntil(condition As Func(Of Boolean), Optional seconds As Double = 10)
        ' The deadline is fixed once, so a condition that never holds costs at most `seconds` (10
        ' by default) and the caller then goes on to fail its own check.
        Dim t = Now.AddSeconds(seconds)
        While Not condition() AndAlso Now < t
            ' DoEvents pumps the message queue so windows opened by the row menu can show and run
            ' their steps; the 10 ms sleep keeps the loop from spinning.
            Application.DoEvents() : Threading.Thread.Sleep(10)
        End While
    End Sub

    ' Properties: the row's own properties window opens for a user, a group and a computer.
    Public Sub PropertiesOpensTheRowsWindow()
        ' Each handler adds one entry, so the list order is the order in which the three windows
        ' closed.
        Dim shown As New List(Of String)
        Ui.OnShown(Of UserProperties)(Sub(f) Closed(f, shown, f.FirstNameTextBox.Text))
        Ui.OnShown(Of PropiedadesGrupo)(Sub(f) Closed(f, shown, f.NameTextBox.Text))
        Ui.OnShown(Of PropiedadesEquipo)(Sub(f) Closed(f, shown, f.NameTextBox.Text))
        InEmpresa(Sub(a)
                      Ui.RowMenu(a, "Luis Martin", "Propiedades")
                      Ui.RowMenu(a, "Ventas", "Propiedades")
                      Ui.RowMenu(a, "FS01", "Propiedades")
                      ' Waiting for all three entries keeps Arbol open until every window has run;
                      ' the expected "Luis|Ventas|FS01" takes the user's first name, not its CN.
                      WaitUntil(Function() shown.Count = 3)
                  End Sub)
        Same("Luis|Ventas|FS01", String.Join("|", shown), "windows shown")
    End Sub

    ' Properties of a group and a computer whose DACL lists no one open with no trustee shown; a
    ' click on a right edits nothing, and an edit in the group's window enables Aplicar.
    Public Sub PropertiesOfObjectsWithAnEmptyDaclOpen()
        ' The LDIF is edited as text before any window reads it, and the change takes effect only
        ' after the Reload below.
        Dim text = File.ReadAllText(Stubs.DirectoryStore.FilePath)
        For Each cn In {"Ventas", "FS01"}
            ' The search for "D:(" starts at the entry's own dn line, so it finds that object's
            ' DACL. The + 2 points just past "D:", so the remove keeps the "D:" prefix and drops
            ' every ACE up to the line end, e.g. "D:(A;;...)(A;;...)" becomes "D:".
            Dim i = text.IndexOf("D:(", text.IndexOf("dn: CN=" & cn & ",")) + 2
            text = text.Remove(i, text.IndexOf(vbLf, i) - i)
        Next
        File.WriteAllText(Stubs.DirectoryStore.FilePath, text)
        Stubs.DirectoryStore.Reload()
        Dim shown As New List(Of String)
        Ui.OnShown(Of PropiedadesGrupo)(Sub(f)
                                             ' Apply's state is read before any edit; the expected
                                             ' "False" shows that opening the window alone enables
                                             ' nothing.
                                             Dim untouched = f.ApplyButton.Enabled
                                             ' With no trustee listed this click has no trustee to
                                             ' edit; the later checks expect no error and a
                                             ' trustee count of 0.
                                             ClickAllow(f.PermisListView)
                                             ' Appending to the alias is the one edit; the
                                             ' expected "True" for ApplyButton.Enabled comes from
                                             ' it.
                                             f.AliasTextBox.Text &= "x"
                                             Closed(f, shown, f.NameTextBox.Text & f.UsersGroupsListView.Items.Count & " " & untouched & " " & f.ApplyButton.Enabled)
                                         End Sub)
        Ui.OnShown(Of PropiedadesEquipo)(Sub(f)
                                              ' The computer window's security panel is opened
                                              ' first, whereas the group's grid is clicked
                                              ' directly.
                                              f.SecurityStripButton.PerformClick()
                                              ClickAllow(f.PermisListView)
                                              Closed(f, shown, f.NameTextBox.Text & f.UsersGroupsListView.Items.Count)
                                          End Sub)
        InEmpresa(Sub(a)
                      Ui.RowMenu(a, "Ventas", "Propiedades")
                      Ui.RowMenu(a, "FS01", "Propiedades")
                      WaitUntil(Function() shown.Count = 2)
                  End Sub)
        Ui.Check()
        ' "Ventas0 False True" is the name, the trustee count, then Apply before and after the
        ' edit; "FS010" is the name followed by a count of 0.
        Same("Ventas0 False True|FS010", String.Join("|", shown), "windows shown")
    End Sub

    ' A right click on a row opens that row's own menu, its items drawn on it each time it
    ' opens, and an item chosen there does its job.
    Public Sub RightClickOnARowOpensItsMenu()
        Dim menus As New List(Of String)
        InEmpresa(Sub(a)
                      ' Pedro Lopez is opened twice, so the second menu must show the same items
                      ' as the first, not a count that grows or shrinks.
                      For Each cn In {"Pedro Lopez", "Ventas", "FS01", "Pedro Lopez"}
                          Dim m = Ui.RightClick(a, cn)
                          ' GetCurrentParent being the menu itself for each item shows the items
                          ' sit on the menu that is now open, not on another strip.
                          Holds(m.Visible AndAlso m.Items.Cast(Of ToolStripItem)().All(Function(i) i.GetCurrentParent() Is m), cn & "'s menu shown with its items")
                          menus.Add(cn & ":" & m.Items.Count)
                          ' Each menu is closed before the next right click so only one is open at
                          ' a time.
                          m.Close()
                      Next
                      ' The grid's own menu request, as Windows raises it, for a row that is not the selected one.
                      Dim args As New DataGridViewCellContextMenuStripNeededEventArgs(0, a.DataGridView1.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells("HiddenName").Value) = "Ventas").Index)
                      ' OnCellContextMenuStripNeeded is protected; invoking it raises
                      ' CellContextMenuStripNeeded, and the handler's chosen menu is read back
                      ' from args.ContextMenuStrip.
                      GetType(DataGridView).GetMethod("OnCellContextMenuStripNeeded", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(a.DataGridView1, New Object() {args})
                      ' This count must equal the right-click count for Ventas (6), so both paths
                      ' yield the same menu.
                      menus.Add("Ventas:" & args.ContextMenuStrip.Items.Count)
                      ' Pedro Lopez is enabled through the menu item, which the isDisabled check
                      ' after Arbol closes confirms.
                      Ui.RowMenu(a, "Pedro Lopez", "Habilitar")
                  End Sub)
        Same("Pedro Lopez:10|Ventas:6|FS01:7|Pedro Lopez:10|Ventas:6", String.Join("|", menus), "menus shown")
        Holds(Not UserClass.isDisabled("plopez"), "Pedro Lopez enabled")
    End Sub

    ' Move: Mover moves the object into the container picked in its tree, each time it is chosen
    ' in one run, with its Aceptar in its client area.
    Public Sub MoveRowActionMovesTheObject()
        Dim inView As New List(Of Boolean)
        ' Each array is the chain of node keys from the root for one Mover window: Empresa then
        ' Madrid for the first move, Users for the second.
        For Each dns In {({Empresa, Madrid}), ({"CN=Users,DC=corp,DC=example"})}
            ' Each loop pass hands Ui.OnShown its own handler, and since VB gives every pass its
            ' own dns, the first handler walks the first chain and the second handler the second.
            Ui.OnShown(Of Mover)(Sub(f)
                                     ' True only if the whole Aceptar button, in screen
                                     ' coordinates, lies inside the form's client area.
                                     inView.Add(f.RectangleToScreen(f.ClientRectangle).Contains(f.AcceptButton.RectangleToScreen(f.AcceptButton.ClientRectangle)))
                                     f.TreeView1.SelectedNode = f.TreeView1.Nodes(0)
                                     For Each dn In dns
                                         ' Nodes(dn) looks the child up by key, so node keys are
                                         ' DNs; an absent key yields Nothing and the next step
                                         ' throws.
                                         f.TreeView1.SelectedNode = f.TreeView1.SelectedNode.Nodes(dn)
                                     Next
                                     f.AcceptButton.PerformClick()
                                 End Sub)
        Next
        InEmpresa(Sub(a)
                      Ui.RowMenu(a, "Luis Martin", "Mover")
                      Ui.RowMenu(a, "Ventas", "Mover")
                  End Sub)
        ' One True per Mover window, so both openings are checked.
        Same("True True", String.Join(" ", inView), "Aceptar in view each time")
        Same("CN=Luis Martin," & Madrid, GenericClass.GetDN("lmartin"), "new DN")
        ' Ventas can still be found by that name after the move, because GetDN takes the account
        ' name, not the DN.
        Same("CN=Ventas,CN=Users,DC=corp,DC=example", GenericClass.GetDN("Ventas"), "second move")
    End Sub

    ' Move: in a tree longer than Mover shows, a container scrolled to the top is a destination
    ' like any other.
    Public Sub MoveIntoTheContainerAtTheTopOfTheTree()
        Dim top = ""
        ' Twenty extra OUs under the domain root make the tree taller than Mover's view, so a node
        ' can be scrolled to the top.
        Using root As New System.DirectoryServices.DirectoryEntry("LDAP://localhost/DC=corp,DC=example")
            For i = 1 To 20
                root.Children.Add("OU=Zona" & i, "organizationalUnit").CommitChanges()
            Next
        End Using
        Ui.OnShown(Of Mover)(Sub(f)
                                 f.TreeView1.SelectedNode = f.TreeView1.Nodes(0).Nodes(Empresa)
                                 f.TreeView1.SelectedNode = f.TreeView1.SelectedNode.Nodes(Madrid)
                                 ' Setting TopNode scrolls the tree so Madrid is the first visible
                                 ' row; the move must still land there.
                                 f.TreeView1.TopNode = f.TreeView1.SelectedNode
                                 top = f.TreeView1.TopNode.Text
                                 f.AcceptButton.PerformClick()
                                 ' The close is needed only if Aceptar left the window open, so
                                 ' Arbol's step can return either way.
                                 If f.Visible Then f.Close()
                             End Sub)
        InEmpresa(Sub(a) Ui.RowMenu(a, "Luis Martin", "Mover"))
        Same("Madrid", top, "container at the top of the tree")
        Same("CN=Luis Martin," & Madrid, GenericClass.GetDN("lmartin"), "new DN")
        ' Any message box at all, for example an error about the scrolled node, fails the test.
        Same("", String.Join(" | ", Ui.Messages), "message boxes")
    End Sub

    ' Delete: a user, once disabled, is deleted with its mailbox.
    Public Sub DeleteRowActionDeletesTheUserAndMailbox()
        ' Confirms the delete warning when it appears.
        Ui.OnShown(Of EliminarAviso)(Sub(f) f.AcceptButton.PerformClick())
        InEmpresa(Sub(a)
                      ' Disabling comes first: DeleteNeedsADisabledAccountButNotForAGroup shows
                      ' that an enabled user is refused.
                      Ui.RowMenu(a, "Ana Garcia", "Deshabilitar")
                      Ui.RowMenu(a, "Ana Garcia", "Eliminar")
                  End Sub)
        ' An empty DN means the account no longer exists.
        Same("", GenericClass.GetDN("agarcia"), "user left")
        Same("", String.Join(" | ", Ui.Messages), "errors shown")
    End Sub

    ' Enable/Disable: the account is disabled and enabled again; the other flags stay.
    Public Sub DisableAndEnableKeepTheOtherFlags()
        Dim flags As New List(Of String)
        Ui.OnShown(Of Arbol)(Sub(a)
                                 ' Carlos Diaz lives in Madrid, so this test opens that container
                                 ' itself instead of using InEmpresa.
                                 Ui.Container(a, Madrid)
                                 Ui.RowMenu(a, "Carlos Diaz", "Deshabilitar")
                                 flags.Add(UserClass.GetUserProperty("cdiaz", "userAccountControl"))
                                 Ui.RowMenu(a, "Carlos Diaz", "Habilitar")
                                 flags.Add(UserClass.GetUserProperty("cdiaz", "userAccountControl"))
                                 a.Close()
                             End Sub)
        Ui.Open(0)
        ' userAccountControl values after disable and after enable: they differ only by 2, the
        ' account-disabled bit, so every other bit is unchanged.
        Same("66050 66048", String.Join(" ", flags), "userAccountControl after disable, enable")
    End Sub

    Private Function PasswordSetAgo(logon As String) As TimeSpan
        ' pwdLastSet holds a Windows file time, so FromFileTimeUtc converts it and the result is
        ' how long ago the password was last set.
        Return Date.UtcNow - Date.FromFileTimeUtc(UserClass.GetUserPropertyInt(logon, "pwdLastSet"))
    End Function

    ' Reset password: a mismatched confirmation is refused (nothing set), then the directory sets
    ' the new password (pwdLastSet is now).
    Public Sub ResetPasswordRefusesMismatchThenSetsThePassword()
        Dim afterMismatch As TimeSpan
        ' One dialog receives both attempts: first a mismatch, then a match, without being
        ' reopened.
        Ui.OnShown(Of ResetPassword)(Sub(f)
                                          f.PasswordTextBox.Text = "Nueva.Clave1"
                                          f.ConfirmPasswordTextBox.Text = "Nueva.Clave2"
                                          f.AcceptButton.PerformClick()
                                          ' Measured between the two attempts, so it shows what
                                          ' the refused attempt left in the directory.
                                          afterMismatch = PasswordSetAgo("lmartin")
                                          f.PasswordTextBox.Text = "Nueva.Clave1"
                                          f.ConfirmPasswordTextBox.Text = "Nueva.Clave1"
                                          f.AcceptButton.PerformClick()
                                      End Sub)
        InEmpresa(Sub(a) Ui.RowMenu(a, "Luis Martin", "Reseteo Contraseña"))
        ' The first message must report the mismatch, and more than a day since pwdLastSet means
        ' the refused attempt left the old value in place.
        Holds(Ui.Messages(0).Contains("no coinciden") AndAlso afterMismatch.TotalDays > 1, "mismatch refused")
        ' Under one minute means the second Aceptar set the password while this test ran.
        Holds(PasswordSetAgo("lmartin").TotalMinutes < 1, "password set now: " & String.Join(" | ", Ui.Messages))
    End Sub

    ' Rename user: NuevoNombreUsuario changes the logon name, names and full name (the CN).
    Public Sub RenameUserRenamesLogonAndFullName()
        Ui.OnShown(Of NuevoNombreUsuario)(Sub(f)
                                               f.UserLogNameTextBox.Text = "lmartin2"
                                               f.SurNameTextBox.Text = "Martin Gil"
                                               f.FullNameTextBox.Text = "Luis Martin Gil"
                                               f.AcceptButton.PerformClick()
                                           End Sub)
        InEmpresa(Sub(a) Ui.RowMenu(a, "Luis Martin", "Cambiar nombre"))
        ' The new CN is the full name typed, and GetDN finds the account under the new logon name.
        Same("CN=Luis Martin Gil," & Empresa, GenericClass.GetDN("lmartin2"), "new DN")
        ' The UPN is built from the new logon name plus the domain suffix.
        Same("lmartin2@corp.example Martin Gil", UserClass.GetUserProperty("lmartin2", "userPrincipalName") & " " & UserClass.GetUserProperty("lmartin2", "sn"), "UPN and surname")
    End Sub

    ' Rename user: a logon name with a forbidden character is refused and the dialog stays open.
    Public Sub RenameUserRefusesABadLogonNameAndStaysOpen()
        Dim open As Boolean
        Ui.OnShown(Of NuevoNombreUsuario)(Sub(f)
                                               ' Only the logon name is changed; the comma in it
                                               ' makes Aceptar refuse.
                                               f.UserLogNameTextBox.Text = "lmartin,2"
                                               f.AcceptButton.PerformClick()
                                               ' Read straight after Aceptar: True means the
                                               ' refusal kept the dialog up.
                                               open = f.Visible
                                               ' Closing it by hand lets the row menu, and then
                                               ' InEmpresa, finish.
                                               f.Close()
                                           End Sub)
        InEmpresa(Sub(a) Ui.RowMenu(a, "Luis Martin", "Cambiar nombre"))
        Holds(open, "dialog left open")
    End Sub

    ' NuevoNombre: the name typed, Aceptar, and the window closed if Aceptar left it open.
    Private Sub TypeName(f As NuevoNombre, name As String)
        f.NombreTextBox.Text = name
        f.AcceptButton.PerformClick()
        ' A refused name leaves the window open; closing it means a refusal cannot hold up the
        ' next rename.
        If f.Visible Then f.Close()
    End Sub

    ' Rename group/computer: NuevoNombre renames a group (a space is allowed) and a computer.
    Public Sub RenameGroupAndComputer()
        ' Two handlers for two NuevoNombre windows in turn: the first answers the group's rename,
        ' the second the computer's.
        Ui.OnShown(Of NuevoNombre)(Sub(f) TypeName(f, "Ventas Sur"))
        Ui.OnShown(Of NuevoNombre)(Sub(f) TypeName(f, "FS02"))
        InEmpresa(Sub(a)
                      Ui.RowMenu(a, "Ventas", "Cambiar nombre")
                      Ui.RowMenu(a, "FS01", "Cambiar nombre")
                  End Sub)
        ' The CN changes while the account name stays, so the group is still found as "Ventas".
        Same("CN=Ventas Sur," & Empresa, GenericClass.GetDN("Ventas"), "group DN")
        ' The computer is looked up by its account name with the trailing "$", which the rename
        ' leaves as it was.
        Same("CN=FS02," & Empresa, GenericClass.GetDN("FS01$"), "computer DN")
    End Sub

    ' Copy: a user, a group and a computer are copied into the current container; each user copy
    ' gets a password of its own.
    Public Sub CopyMakesACopyOfEachKind()
        Dim before = 0, after = 0
        InEmpresa(Sub(a)
                      ' Rows are counted in the same container before and after, so the four
                      ' copies must each add one visible row.
                      before = a.DataGridView1.Rows.Count
                      Ui.RowMenu(a, "Ana Garcia", "Copiar")
                      Ui.RowMenu(a, "Luis Martin", "Copiar")
                      Ui.RowMenu(a, "Ventas", "Copiar")
                      Ui.RowMenu(a, "FS01", "Copiar")
                      after = a.DataGridView1.Rows.Count
                  End Sub)
        Same(before + 4, after, "rows after copying")
        Dim ldif = File.ReadAllText(Stubs.DirectoryStore.FilePath)
        ' Matches the copy's dn line and then, lazily, only lines that do not start a new entry,
        ' up to its "unicodePwd::" line, and captures the value encoded after it.
        Dim password = Function(cn As String) Text.RegularExpressions.Regex.Match(ldif, "dn: CN=" & cn & ",(?:(?!dn: ).*\n)*?unicodePwd:: (\S+)").Groups(1).Value
        ' Two users copied in one run must end up with different stored password values.
        Holds(password("Copia de Ana Garcia") <> password("Copia de Luis Martin"), "passwords of the copies differ")
        ' The copies are looked up as "Copia de" plus the source's account name, and each keeps
        ' its source's description.
        Same("Comercial|Departamento de ventas|Servidor de ficheros y correo", UserClass.GetUserProperty("Copia de lmartin", "description") & "|" & groupClass.GetGroupProperty("Copia de Ventas", "description") & "|" & GenericClass.GetComputerProperty("Copia de FS01$", "description"), "copies' descriptions")
    End Sub

    ' Copy of a computer whose copy cannot be created (a group holds its name) stops there.
    Public Sub CopyOfAComputerThatCannotBeCreatedStops()
        InEmpresa(Sub(a)
                      ' A group named like the computer's copy is created first, so the copy of
                      ' FS01 clashes with it.
                      groupClass.CreateGroup("Copia de FS01", "Global", "Security", Empresa)
                      Ui.RowMenu(a, "FS01", "Copiar")
                  End Sub)
        ' Exactly one message, so the copy stops after its first error.
        Same("Error al crear al equipo.", String.Join("|", Ui.Messages), "messages")
    End Sub

    ' Copy of a user whose copy cannot be created (its container is gone) stops there.
    Public Sub CopyOfAUserThatCannotBeCreatedStops()
        ' Called directly, bypassing Arbol, with an OU the seed lacks as the target container.
        UserClass.CopyUser("agarcia", "OU=Sevilla," & Empresa)
        Holds(Ui.Messages.Count = 1 AndAlso Ui.Messages(0).StartsWith("Error al crear el usuario "), "messages: " & String.Join("|", Ui.Messages))
    End Sub

    ''' <summary>
    ''' DN of the seed's mailbox store; the move tests derive the archive store's DN from it by
    ''' swapping "Mailbox Store" for "Archive Store".
    ''' </summary>
    Private Const Store As String = "CN=Mailbox Store (FS01),CN=First Storage Group,CN=InformationStore,CN=FS01,CN=Servers,CN=First Administrative Group,CN=Administrative Groups,CN=Corp,CN=Microsoft Exchange,CN=Services,CN=Configuration,DC=corp,DC=example"

    ' Opens the row's Exchange tasks, picks the task and runs the given panel steps; a wizard left
    ' open by a failed step is closed.
    Private Sub ExchangeTask(cn As String, task As String, steps As Action(Of TareasExch))
        Ui.OnShown(Of TareasExch)(Sub(f)
                                       ' The task is picked by its list text, and Next opens its
                                       ' first panel before the steps run.
                                       f.TareasListView.Items.Cast(Of ListViewItem)().First(Function(x) x.Text = task).Selected = True
                                       f.NextButton.PerformClick()
                                       steps(f)
                                       ' Closing when still visible means a step that stopped
                                       ' early cannot leave the wizard blocking the Arbol step.
                                       If f.Visible Then f.Close()
                                   End Sub)
        InEmpresa(Sub(a) Ui.RowMenu(a, cn, "Tareas Exchange"))
    End Sub

    Private Function Items(c As ComboBox) As String
        ' Joins the items' ToString values with commas in list order, e.g. "FS01" for a
        ' single-server list.
        Return String.Join(",", c.Items.Cast(Of Object)())
    End Function

    ' A user without a mailbox gets one in the store picked from the seed's server.
    Public Sub ExchangeTaskCreatesAMailbox()
        Dim listed As String = ""
        ExchangeTask("Luis Martin", "Crear Buzón", Sub(f)
                                                         ' Servers are read before one is chosen, and the
                                                         ' stores are read after, since picking the server is
                                                         ' what fills the store list.
                                                         listed = Items(f.ServerComboBox)
                                                         f.ServerComboBox.SelectedItem = "FS01"
                                                         listed &= " " & Items(f.MailboxStoreComboBox)
                                                         f.MailboxStoreComboBox.SelectedItem = "First Storage Group/Mailbox Store (FS01)"
                                                         f.AliasTextBox.Text = "luis.martin"
                                                         f.NextButton.PerformClick()
                                                         ' Two Next clicks run the remaining panels, which
                                                         ' creates the mailbox.
                                                         f.NextButton.PerformClick()
                                                     End Sub)
        Same("FS01 First Storage Group/Mailbox Store (FS01),First Storage Group/Archive Store (FS01)", listed, "servers and stores listed")
        Same(Store, UserClass.GetUserProperty("lmartin", "homeMDB"), "homeMDB")
        Same("luis.martin", UserClass.GetUserProperty("lmartin", "mailNickname"), "alias")
    End Sub

    ' A mailbox is moved to the server's other store.
    Public Sub ExchangeTaskMovesTheMailbox()
        Dim listed As String = ""
        ExchangeTask("Ana Garcia", "Mover Buzón", Sub(f)
                                                        ' The current store appears as server/group/store,
                                                        ' in front of the server list.
                                                        listed = f.ActualMailboxTextBox.Text & " " & Items(f.ServerMComboBox)
                                                        f.ServerMComboBox.SelectedItem = "FS01"
                                                        listed &= " " & Items(f.MailboxMComboBox)
                                                        ' Index 0 is the only store offered: the expected
                                                        ' list leaves out the current store.
                                                        f.MailboxMComboBox.SelectedIndex = 0
                                                        f.NextButton.PerformClick()
                                                        f.NextButton.PerformClick()
                                                        ' The move needs three Next clicks, one more than
                                                        ' creation.
                                                        f.NextButton.PerformClick()
                                                    End Sub)
        Same("FS01/First Storage Group/Mailbox Store (FS01) FS01 First Storage Group/Archive Store (FS01)", listed, "current store, servers and stores listed")
        Same(Store.Replace("Mailbox Store", "Archive Store"), UserClass.GetUserProperty("agarcia", "homeMDB"), "homeMDB")
    End Sub

    ' A store whose name holds the current store's name is offered as the move's target.
    Public Sub ExchangeTaskOffersAStoreNamedLikeTheCurrentOne()
        Dim listed As String = ""
        ExchangeTask("Ana Garcia", "Mover Buzón", Sub(f)
                                                        ' The archive store is renamed so its name contains
                                                        ' the current store's name; this happens before the
                                                        ' server is picked, so the list reads the new name.
                                                        Call New DirectoryServices.DirectoryEntry("LDAP://localhost/" & Store.Replace("Mailbox Store", "Archive Store")).Rename("CN=Mailbox Store (FS01) 2")
                                                        f.ServerMComboBox.SelectedItem = "FS01"
                                                        listed = Items(f.MailboxMComboBox)
                                                    End Sub)
        ' The renamed store is still listed, and the current store still is not.
        Same("First Storage Group/Mailbox Store (FS01) 2", listed, "stores listed")
    End Sub

    ' The user's mailbox is deleted.
    Public Sub ExchangeTaskDeletesTheMailbox()
        ExchangeTask("Ana Garcia", "Eliminar Buzón", Sub(f)
                                                           f.NextButton.PerformClick()
                                                           f.NextButton.PerformClick()
                                                       End Sub)
        ' Both attributes must be empty, so their concatenation is "".
        Same("", UserClass.GetUserProperty("agarcia", "homeMDB") & UserClass.GetUserProperty("agarcia", "legacyExchangeDN"), "mailbox attributes")
    End Sub

    ' A group gets mail in the administrative group picked from the seed.
    Public Sub ExchangeTaskMailEnablesAGroup()
        Dim listed As String = ""
        ExchangeTask("Soporte", "Establecer correo", Sub(f)
                                                           listed = Items(f.AdminGroupComboBox)
                                                           ' Index 0 is the only administrative group listed.
                                                           f.AdminGroupComboBox.SelectedIndex = 0
                                                           f.AliasSinBuzonTextBox.Text = "soporte"
                                                           f.NextButton.PerformClick()
                                                           f.NextButton.PerformClick()
                                                       End Sub)
        Same("First Administrative Group", listed, "administrative groups listed")
        ' legacyExchangeDN is built from the administrative group and the alias typed.
        Same("/o=Corp/ou=First Administrative Group/cn=Recipients/cn=soporte", groupClass.GetGroupProperty("Soporte", "legacyExchangeDN"), "legacyExchangeDN")
        Same("soporte", groupClass.GetGroupProperty("Soporte", "mailNickname"), "alias")
    End Sub

    ' A user given a mailbox and a group given mail open their properties without an
    ' error, list the address stamped from the alias and save one more with Aceptar.
    Public Sub MailEnabledRecipientsTakeAddresses()
        ' The alias is left as it was here, so the address listed later comes from the default
        ' alias "lmartin".
        ExchangeTask("Luis Martin", "Crear Buzón", Sub(f)
                                                         f.ServerComboBox.SelectedItem = "FS01"
                                                         f.MailboxStoreComboBox.SelectedIndex = 0
                                                         f.NextButton.PerformClick()
                                                         f.NextButton.PerformClick()
                                                     End Sub)
        ExchangeTask("Ventas", "Establecer correo", Sub(f)
                                                          f.AdminGroupComboBox.SelectedIndex = 0
                                                          f.AliasSinBuzonTextBox.Text = "ventas"
                                                          f.NextButton.PerformClick()
                                                          f.NextButton.PerformClick()
                                                      End Sub)
        Dim shown As New List(Of String)
        ' Two email dialogs answered in turn: the first for the user's window, the second for the
        ' group's.
        For Each address In {"luis@corp.example", "comercial@corp.example"}
            Dim a = address
            Ui.OnShown(Of email)(Sub(d)
                                     d.mailTextBox.Text = a
                                     d.AcceptButton.PerformClick()
                                 End Sub)
        Next
        Ui.OnShown(Of UserProperties)(Sub(f)
                                          f.DireccionesDeCorreoToolStripMenuItem.PerformClick()
                                          shown.Add(String.Join(",", f.emailListView.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text)))
                                          f.NewmailButton.PerformClick()
                                          f.AcceptButton.PerformClick()
                                      End Sub)
        Ui.OnShown(Of PropiedadesGrupo)(Sub(f)
                                            f.DireccionesDeCorreoToolStripMenuItem.PerformClick()
                                            shown.Add(String.Join(",", f.emailListView.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text)))
                                            f.NewmailButton.PerformClick()
                                            f.AcceptButton.PerformClick()
                                        End Sub)
        InEmpresa(Sub(a)
                      Ui.RowMenu(a, "Luis Martin", "Propiedades")
                      ' Waiting here lets the user's window finish before the group's opens, so
                      ' each email answer reaches the right window.
                      WaitUntil(Function() shown.Count = 1)
                      Ui.RowMenu(a, "Ventas", "Propiedades")
                      WaitUntil(Function() shown.Count = 2)
                  End Sub)
        ' Each window lists only the address stamped from its alias at the moment it opens.
        Same("lmartin@corp.example|ventas@corp.example", String.Join("|", shown), "addresses listed")
        ' The added address is stored as a lowercase "smtp:" entry, which marks a secondary
        ' address.
        Holds(CType(UserClass.GetUserPropertyObject("lmartin", "proxyAddresses"), Object()).Contains("smtp:luis@corp.example"), "user's new address saved")
        Holds(CType(groupClass.GetGroupPropertyObject("Ventas", "proxyAddresses"), Object()).Contains("smtp:comercial@corp.example"), "group's new address saved")
        Same("", String.Join(" | ", Ui.Messages), "message boxes")
    End Sub

    ' A mail-enabled group loses its mail.
    Public Sub ExchangeTaskMailDisablesAGroup()
        ExchangeTask("Todos", "Eliminar correo", Sub(f)
                                                       f.NextButton.PerformClick()
                                                       f.NextButton.PerformClick()
                                                   End Sub)
        ' Both attributes must be empty once mail is removed.
        Same("", groupClass.GetGroupProperty("Todos", "legacyExchangeDN") & groupClass.GetGroupProperty("Todos", "mailNickname"), "mail attributes")
    End Sub

    ' Rules: an enabled user cannot be deleted; a group needs no such step.
    Public Sub DeleteNeedsADisabledAccountButNotForAGroup()
        ' Two confirmation handlers, so each Eliminar that reaches the warning dialog finds one.
        Ui.OnShown(Of EliminarAviso)(Sub(f) f.AcceptButton.PerformClick())
        Ui.OnShown(Of EliminarAviso)(Sub(f) f.AcceptButton.PerformClick())
        InEmpresa(Sub(a)
                      Ui.RowMenu(a, "Luis Martin", "Eliminar")
                      Ui.RowMenu(a, "Soporte", "Eliminar")
                  End Sub)
        ' The one message is the user's refusal; the group's deletion raises none.
        Same("Para poder eliminar Luis Martin debe estar deshabilitado", String.Join(" | ", Ui.Messages), "messages")
        Holds(GenericClass.GetDN("lmartin") <> "" AndAlso GenericClass.GetDN("Soporte") = "", "user kept, group deleted")
    End Sub

    ' Rules: a computer name with a space is refused; closing NuevoNombre without
    ' Aceptar renames nothing, not even to the name typed for the previous object.
    Public Sub RenameRefusesABadComputerNameAndCloseRenamesNothing()
        ' A group name with a space is accepted; the computer's "FS 02" is refused, and TypeName
        ' then closes that window without a save.
        Ui.OnShown(Of NuevoNombre)(Sub(f) TypeName(f, "Soporte TI"))
        Ui.OnShown(Of NuevoNombre)(Sub(f) TypeName(f, "FS 02"))
        InEmpresa(Sub(a)
                      Ui.RowMenu(a, "Soporte", "Cambiar nombre")
                      Ui.RowMenu(a, "FS01", "Cambiar nombre")
                  End Sub)
        ' Exactly one message, and it concerns the computer name, so the group rename went through
        ' without a complaint.
        Holds(Ui.Messages.Count = 1 AndAlso Ui.Messages(0).Contains("nombre de equipo"), "computer name refused: " & String.Join(" | ", Ui.Messages))
        ' FS01 keeps its CN: neither the refused name nor "Soporte TI", typed for the previous
        ' object, is applied.
        Same("CN=FS01," & Empresa, GenericClass.GetDN("FS01$"), "computer DN")
    End Sub

    ' Rules: Exchange tasks are refused for a disabled user.
    Public Sub ExchangeTasksRefusedForADisabledUser()
        ' If the wizard opens anyway it is closed at once, so the test ends and the message check
        ' decides.
        Ui.OnShown(Of TareasExch)(Sub(f) f.Close())
        InEmpresa(Sub(a) Ui.RowMenu(a, "Pedro Lopez", "Tareas Exchange"))
        Same("No se pueden realizar tareas relacionadas con Exchange cuando el usuario está deshabilitado", String.Join(" | ", Ui.Messages), "messages")
    End Sub

    ' A double-click on a container row opens it once; on a user row it opens one
    ' properties window.
    Public Sub DoubleClickOpensAContainerOrPropertiesOnce()
        Dim opened = 0
        Dim node As String = ""
        InEmpresa(Sub(a)
                      Dim dblClick = Sub(rdn As String)
                                         ' Rows are found by the start of their distinguishedName,
                                         ' e.g. "OU=Madrid," for the Madrid container.
                                         Dim row = a.DataGridView1.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells("distinguishedName").Value).StartsWith(rdn & ","))
                                         Dim e As New DataGridViewCellEventArgs(0, row.Index)
                                         ' OnCellDoubleClick is protected; invoking it raises
                                         ' CellDoubleClick for column 0 of that row, as a real
                                         ' double-click does.
                                         GetType(DataGridView).GetMethod("OnCellDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(a.DataGridView1, New Object() {e})
                                     End Sub
                      Try
                          dblClick("CN=Luis Martin")
                          dblClick("OU=Madrid")
                          ' The selected tree node's Name is its DN, compared below with Madrid.
                          node = a.TreeView1.SelectedNode.Name
                      Finally
                          ' The properties windows are counted and closed in Finally, so none
                          ' stays open even if a double-click throws.
                          Dim windows = Application.OpenForms.OfType(Of UserProperties)().ToList()
                          opened = windows.Count
                          windows.ForEach(Sub(w) w.Close())
                      End Try
                  End Sub)
        ' Exactly one window: a single double-click must not open the user's properties twice.
        Same(1, opened, "properties windows")
        Same(Madrid, node, "container opened")
    End Sub

End Class
