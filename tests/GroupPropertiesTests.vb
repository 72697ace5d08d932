Public Class GroupPropertiesTests

    Private Const Empresa As String = "OU=Empresa,DC=corp,DC=example"

    ' Opens a group's properties from Arbol's row menu once per step (the CN of each opening in
    ' cns, the last one repeated); each window is closed after its step, Arbol after the last.
    Private Sub Props(cns As String, ParamArray steps() As Action(Of PropiedadesGrupo))
        Dim a As Arbol = Nothing
        Dim names = cns.Split(","c)
        Dim cn = Function(i As Integer) names(Math.Min(i, names.Length - 1))
        For i = 0 To steps.Length - 1
            Dim s = steps(i), n = i + 1
            Ui.OnShown(Of PropiedadesGrupo)(Sub(f)
                                                 Dim reopened = False
                                                 Try
                                                     s(f)
                                                     If Not f.IsDisposed Then f.Close()
                                                     If n < steps.Length Then Ui.RowMenu(a, cn(n), "Propiedades") : reopened = True
                                                 Finally
                                                     If Not f.IsDisposed Then f.Close()
                                                     If Not reopened Then a.Close()
                                                 End Try
                                             End Sub)
        Next
        Ui.OnShown(Of Arbol)(Sub(x)
                                 a = x
                                 Ui.Container(x, Empresa)
                                 Ui.RowMenu(x, cn(0), "Propiedades")
                             End Sub)
        Ui.Open(0)
    End Sub

    ' The next Añadir picker: searches for the name and accepts it.
    Private Sub Pick(name As String)
        Ui.OnShown(Of Añadir)(Sub(p)
                                  p.SearchTextBox.Text = name
                                  p.SearchButton.PerformClick()
                                  p.ObjectsListView.Items.Cast(Of ListViewItem)().First(Function(x) x.Text = name).Selected = True
                                  p.AcceptButton.PerformClick()
                              End Sub)
    End Sub

    ' Security panel: a click on a right's Allow cell, as the grid's MouseUp reads it (the row
    ' from the focused item, the column from X).
    Private Sub ClickRight(f As PropiedadesGrupo, row As Integer)
        f.PermisListView.FocusedItem = f.PermisListView.Items(row)
        Handler("PermisListView_MouseUp").Invoke(f, {f.PermisListView, New MouseEventArgs(MouseButtons.Left, 1, 320, 5, 0)})
    End Sub

    ' Security panel: a click on a trustee of the list.
    Private Sub ClickTrustee(f As PropiedadesGrupo, name As String)
        f.UsersGroupsListView.Items.Cast(Of ListViewItem)().First(Function(x) x.Text = name).Selected = True
        Handler("UsersGroupsListView_Click").Invoke(f, {f.UsersGroupsListView, EventArgs.Empty})
    End Sub

    ' Security panel: the rows whose Allow cell is ticked.
    Private Function AllowedRows(f As PropiedadesGrupo) As String
        Return String.Join(",", f.PermisListView.Items.Cast(Of ListViewItem)().Where(Function(x) x.SubItems(1).Text = ChrW(254)).Select(Function(x) x.Index))
    End Function

    Private Function Handler(name As String) As Reflection.MethodInfo
        Return GetType(PropiedadesGrupo).GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
    End Function

    Private Function Allowed(trustee As String, right As String) As Boolean
        Return MailClass.GetAcePermissionNT(trustee, GenericClass.GetDN("Ventas"), right)(0)
    End Function

    Private Function Items(l As ListView) As String
        Return String.Join(",", l.Items.Cast(Of ListViewItem)().Select(Function(x) x.Text).OrderBy(Function(x) x))
    End Function

    ' General: rename, description and mail saved with Aplicar (twice), in the directory and on reopening.
    Public Sub GeneralChangesAreSaved()
        Dim shown = ""
        Props("Ventas,Comercial",
              Sub(f)
                  f.NameTextBox.Text = "Comercial"
                  f.emailTextBox.Text = "comercial@corp.example"
                  f.ApplyButton.PerformClick()
                  ' A second Apply saves only what changed since the first.
                  f.DescriptionTextBox.Text = "Equipo comercial"
                  f.ApplyButton.PerformClick()
              End Sub,
              Sub(f) shown = f.NameTextBox.Text & " " & f.DescriptionTextBox.Text & " " & f.emailTextBox.Text)
        Same("CN=Comercial," & Empresa, GenericClass.GetDN("Comercial"), "renamed")
        Same("Equipo comercial", groupClass.GetGroupProperty("Comercial", "description"), "description")
        Same("comercial@corp.example", groupClass.GetGroupProperty("Comercial", "mail"), "mail")
        Same("Comercial Equipo comercial comercial@corp.example", shown, "shown on reopening")
        Same(0, Ui.Messages.Count, "messages: " & String.Join(" | ", Ui.Messages))
    End Sub

    ' Members: a user picked with Añadir added, a member removed, saved with Aceptar.
    Public Sub MembersChangesAreSaved()
        Dim shown = ""
        Pick("agarcia")
        Props("Soporte",
              Sub(f)
                  f.MembersToolStripButton.PerformClick()
                  f.AddButton.PerformClick()
                  f.MembersListView.Items.Cast(Of ListViewItem)().First(Function(x) x.Text = "lmartin").Selected = True
                  f.RemoveButton.PerformClick()
                  f.AcceptButton.PerformClick()
              End Sub,
              Sub(f) shown = Items(f.MembersListView))
        Same("agarcia,cdiaz", String.Join(",", groupClass.GetGroupMembers("Soporte").OrderBy(Function(x) x)), "members in the directory")
        Same("agarcia,cdiaz", shown, "members on reopening")
        Same(0, Ui.Messages.Count, "messages: " & String.Join(" | ", Ui.Messages))
    End Sub

    ' Member Of: a group picked with Añadir joined, saved with Aplicar.
    Public Sub MemberOfChangesAreSaved()
        Dim shown = ""
        Pick("Soporte")
        Props("Todos",
              Sub(f)
                  f.MemberOfToolStripButton.PerformClick()
                  f.AddMemberOfButton.PerformClick()
                  f.ApplyButton.PerformClick()
              End Sub,
              Sub(f) shown = Items(f.GroupsListView))
        Same("Soporte", String.Join(",", groupClass.GetGroupGroups("Todos")), "member of in the directory")
        Same("Soporte", shown, "member of on reopening")
        Same(0, Ui.Messages.Count, "messages: " & String.Join(" | ", Ui.Messages))
    End Sub

    ' Managed by: a user picked with Añadir becomes the manager who may change the members, saved with
    ' Aceptar. Quitar takes that right back from the former manager, with Aplicar and with Aceptar.
    Public Sub ManagerChangesAreSaved()
        Dim shown = "", saved = ""
        Dim clear = Sub(f As PropiedadesGrupo, save As Button)
                        f.ManagedByToolStripButton.PerformClick()
                        f.ClearButton.PerformClick()
                        save.PerformClick()
                    End Sub
        Pick("lmartin")
        Props("Ventas",
              Sub(f)
                  f.ManagedByToolStripButton.PerformClick()
                  f.changeButton.PerformClick()
                  f.ChangelistCheckBox.Checked = True
                  f.AcceptButton.PerformClick()
              End Sub,
              Sub(f)
                  shown = f.ManagerTextBox.Text & " " & f.ChangelistCheckBox.Checked
                  saved = groupClass.GetGroupProperty("Ventas", "managedBy") & " " & MailClass.managerCanChangeMembershipList("lmartin", "Ventas")
                  clear(f, f.ApplyButton)
              End Sub)
        Same("CN=Luis Martin," & Empresa & " True", saved, "managedBy and the right saved")
        Same("CN=Luis Martin," & Empresa & " True", shown, "shown on reopening")
        Holds(Not MailClass.managerCanChangeMembershipList("lmartin", "Ventas"), "right taken back with Aplicar")
        groupClass.SetGroupProperty("Ventas", "managedBy", "CN=Ana Garcia," & Empresa)
        MailClass.SetManagerCanChangeMembershipList("agarcia", "Ventas", True)
        Props("Ventas", Sub(f) clear(f, f.AcceptButton))
        Holds(Not MailClass.managerCanChangeMembershipList("agarcia", "Ventas"), "right taken back with Aceptar")
        Same(0, Ui.Messages.Count, "messages: " & String.Join(" | ", Ui.Messages))
    End Sub

    ' Exchange general: alias, display name, size limit and "only from" a sender picked with
    ' Añadir saved with Aplicar; then "authenticated senders only" alone with a second Aplicar.
    Public Sub ExchangeGeneralChangesAreSaved()
        Dim shown = ""
        Pick("agarcia")
        Props("Todos",
              Sub(f)
                  f.OpcionesGeneralesToolStripMenuItem.PerformClick()
                  f.AliasTextBox.Text = "plantilla"
                  f.DisplayNameTextBox.Text = "Toda la plantilla"
                  f.ReciveKBRadioButton.Checked = True
                  f.ReciveKBTextBox.Text = "2048"
                  f.OnlyFromRadioButton.Checked = True
                  f.AddExGenButton.PerformClick()
                  f.ApplyButton.PerformClick()
                  f.AuthentifiedOnlyCheckBox.Checked = True
                  f.ApplyButton.PerformClick()
              End Sub,
              Sub(f) shown = String.Join(" ", f.AliasTextBox.Text, f.DisplayNameTextBox.Text, f.ReciveKBTextBox.Text, f.AuthentifiedOnlyCheckBox.Checked, f.OnlyFromRadioButton.Checked, Items(f.UsersListView)))
        Same("plantilla", groupClass.GetGroupProperty("Todos", "mailNickname"), "alias")
        Same("Toda la plantilla", groupClass.GetGroupProperty("Todos", "displayName"), "display name")
        Same(2048, groupClass.GetGroupPropertyInteger("Todos", "delivContLength"), "size limit")
        Holds(groupClass.GetGroupPropertyBool("Todos", "msExchRequireAuthToSendTo"), "authenticated senders only")
        Same("CN=Ana Garcia," & Empresa, groupClass.GetGroupProperty("Todos", "authOrig"), "accepted sender")
        Same("plantilla Toda la plantilla 2048 True True agarcia", shown, "shown on reopening")
        Same(0, Ui.Messages.Count, "messages: " & String.Join(" | ", Ui.Messages))
    End Sub

    ' E-mail addresses: an address added with the email dialog and made primary, saved with
    ' Aceptar; the other kinds of address stay.
    Public Sub EmailAddressesAreSaved()
        Dim shown = ""
        Ui.OnShown(Of email)(Sub(d)
                                 d.mailTextBox.Text = "plantilla@corp.example"
                                 d.AcceptButton.PerformClick()
                             End Sub)
        Props("Todos",
              Sub(f)
                  f.ExchangeToolStripSplitButton.PerformClick()
                  Holds(f.ExchangeToolStripSplitButton.DropDown.Visible, "Exchange menu opened")
                  f.DireccionesDeCorreoToolStripMenuItem.PerformClick()
                  f.NewmailButton.PerformClick()
                  f.emailListView.Items.Cast(Of ListViewItem)().First(Function(x) x.Text = "plantilla@corp.example").Selected = True
                  f.OPrimarymailButton.PerformClick()
                  f.AcceptButton.PerformClick()
              End Sub,
              Sub(f) shown = Items(f.emailListView) & " primary " & f.emailListView.Items.Cast(Of ListViewItem)().Single(Function(x) x.ForeColor = Drawing.Color.MediumTurquoise).Text)
        Dim proxies = CType(groupClass.GetGroupPropertyObject("Todos", "proxyAddresses"), Object()).Cast(Of String)().OrderBy(Function(x) x)
        Same("SMTP:plantilla@corp.example smtp:todos@corp.example X400:c=US;a= ;p=Corp;o=Exchange;s=todos;", String.Join(" ", proxies), "proxyAddresses")
        Same("plantilla@corp.example,todos@corp.example primary plantilla@corp.example", shown, "shown on reopening")
        Same(0, Ui.Messages.Count, "messages: " & String.Join(" | ", Ui.Messages))
    End Sub

    ' Exchange advanced: simple display name, expansion server, hidden from address lists,
    ' out-of-office replies and delivery reports to the sender, saved with Aplicar.
    Public Sub ExchangeAdvancedChangesAreSaved()
        Dim shown = ""
        Props("Todos",
              Sub(f)
                  f.OpcionesAvanzadasToolStripMenuItem.PerformClick()
                  f.SimpleDisplayNameTextBox.Text = "TODOS"
                  f.ServerComboBox.SelectedItem = "FS01"
                  f.HideEchCheckBox.Checked = True
                  f.OutOfOfficeCheckBox.Checked = True
                  f.ReportOriginatorRadioButton.Checked = True
                  f.ApplyButton.PerformClick()
              End Sub,
              Sub(f) shown = String.Join(" ", f.SimpleDisplayNameTextBox.Text, f.ServerComboBox.Text, f.HideEchCheckBox.Checked, f.OutOfOfficeCheckBox.Checked, f.ReportOriginatorRadioButton.Checked))
        Same("TODOS", groupClass.GetGroupProperty("Todos", "displayNamePrintable"), "simple display name")
        Same("/o=Corp/ou=First Administrative Group/cn=Configuration/cn=Servers/cn=FS01", groupClass.GetGroupProperty("Todos", "msExchExpansionServerName"), "expansion server")
        Same("True True True False", String.Join(" ", {"msExchHideFromAddressLists", "oOFReplyToOriginator", "reportToOriginator", "reportToOwner"}.Select(Function(a) groupClass.GetGroupPropertyBool("Todos", a))), "flags")
        Same("TODOS FS01 True True True", shown, "shown on reopening")
        Same(0, Ui.Messages.Count, "messages: " & String.Join(" | ", Ui.Messages))
    End Sub

    ' Object: the read-only panel shows the directory's canonical name, class, creation and
    ' update sequence numbers; a saved change raises the latter.
    Public Sub ObjectPanelShowsTheDirectoryValues()
        Dim shown = "", changed = ""
        Props("Ventas",
              Sub(f)
                  f.ObjectToolStripButton.PerformClick()
                  shown = String.Join(" ", f.canonicoTextBox.Text, f.ObjClassLabel.Text, CDate(f.WhenCreatedLabel.Text).Date.ToString("yyyy-MM-dd"), f.uSNCreatedLabel.Text, f.uSNChangedLabel.Text)
                  f.DescriptionTextBox.Text = "Ventas y marketing"
                  f.AcceptButton.PerformClick()
              End Sub,
              Sub(f) changed = f.uSNChangedLabel.Text)
        Same("corp.example/Empresa/Ventas group 2023-09-15 4022 4022", shown, "object panel")
        Holds(CLng(changed) > 4022, "update sequence number raised: " & changed)
    End Sub

    ' Security: a trustee picked with Añadir, after one with inherited (greyed) rights was
    ' shown, gets the default read rights and Escritura ticked, saved with Aceptar.
    Public Sub SecurityChangesAreSaved()
        Dim shown = ""
        Pick("lmartin")
        Props("Ventas",
              Sub(f)
                  f.SecurityToolStripButton.PerformClick()
                  ClickTrustee(f, "Administrators")
                  f.AddPButton.PerformClick()
                  ClickRight(f, 2)
                  f.AcceptButton.PerformClick()
              End Sub,
              Sub(f)
                  ClickTrustee(f, "lmartin")
                  shown = AllowedRows(f)
              End Sub)
        Holds(Allowed("lmartin", "Lectura") And Allowed("lmartin", "Escritura"), "read and write granted")
        Holds(Not Allowed("lmartin", "Control total"), "no full control")
        Same("1,2,5,8,9", shown, "rights allowed on reopening")
        Same(0, Ui.Messages.Count, "messages: " & String.Join(" | ", Ui.Messages))
    End Sub

    ' General: an empty, a taken and a malformed name are refused and nothing is renamed.
    Public Sub GeneralRefusesEmptyTakenAndMalformedNames()
        Props("Ventas",
              Sub(f)
                  For Each name In {"", "Soporte", "Ventas;2"}
                      f.NameTextBox.Text = name
                      f.ApplyButton.PerformClick()
                  Next
              End Sub)
        Same("El grupo debe tener algún nombre|El nombre que se le quiere asignar al grupo ya existe en el dominio|El nombre no tiene el formato adecuado", String.Join("|", Ui.Messages), "messages")
        Same("CN=Ventas," & Empresa, GenericClass.GetDN("Ventas"), "not renamed")
    End Sub

    ' Members: the group itself, a member already listed and a group in a global security group
    ' are refused; Member Of: a group already joined, and a domain local group in a universal one,
    ' are refused. Nothing changes on Aplicar.
    Public Sub MembershipRulesRefuseWrongPicks()
        For Each name In {"Ventas", "agarcia", "Soporte", "Todos", "Todos"}
            Pick(name)
        Next
        Props("Ventas,Soporte",
              Sub(f)
                  f.MembersToolStripButton.PerformClick()
                  For i = 1 To 3 : f.AddButton.PerformClick() : Next
                  f.MemberOfToolStripButton.PerformClick()
                  f.AddMemberOfButton.PerformClick()
                  f.ApplyButton.PerformClick()
              End Sub,
              Sub(f)
                  f.MemberOfToolStripButton.PerformClick()
                  f.AddMemberOfButton.PerformClick()
                  f.ApplyButton.PerformClick()
              End Sub)
        Same("El grupo no se puede añadir a sí mismo como miembro|El elemento seleccionado ya pertenece a la lista|Soporte no puede ser miembro de Ventas|" &
             "El usuario ya pertenece a ese grupo|Todos no puede ser miembro de Soporte", String.Join("|", Ui.Messages), "messages")
        Same("agarcia,lmartin", String.Join(",", groupClass.GetGroupMembers("Ventas").OrderBy(Function(x) x)), "members of Ventas")
        Same("Todos", String.Join(",", groupClass.GetGroupGroups("Ventas")), "Ventas member of")
        Same(0, groupClass.GetGroupGroups("Soporte").Count, "Soporte member of")
    End Sub

    ' Exchange general: a sender already in the list is refused; going back to "from everyone"
    ' empties the list of accepted senders. A group without mail keeps its Exchange panels shut.
    Public Sub AcceptFromRulesAndGroupWithoutMail()
        Dim exchangeShown = True
        Pick("agarcia")
        Pick("agarcia")
        Props("Todos,Ventas",
              Sub(f)
                  f.OpcionesGeneralesToolStripMenuItem.PerformClick()
                  f.OnlyFromRadioButton.Checked = True
                  f.AddExGenButton.PerformClick()
                  f.AddExGenButton.PerformClick()
                  Same("agarcia", Items(f.UsersListView), "senders listed")
                  f.ApplyButton.PerformClick()
                  Same("CN=Ana Garcia," & Empresa, groupClass.GetGroupProperty("Todos", "authOrig"), "accepted sender saved")
                  f.FromEveryoneRadioButton.Checked = True
                  f.ApplyButton.PerformClick()
              End Sub,
              Sub(f)
                  f.OpcionesGeneralesToolStripMenuItem.PerformClick()
                  exchangeShown = f.ExchGeneralPanel.Visible
                  f.ExchangeToolStripSplitButton.PerformClick()
              End Sub)
        Holds(groupClass.GetGroupPropertyObject("Todos", "authOrig") Is Nothing, "accepted senders cleared")
        Holds(Not exchangeShown, "Exchange panel shut for a group without mail")
        Same("Ese usuario ya pertenece a la lista|EL grupo no tiene correo", String.Join("|", Ui.Messages), "messages")
    End Sub

    ' Security: unticking a right of the trustee being edited (not the first listed) also drops
    ' that trustee's full control, and no other trustee's rights, on screen and on Aceptar. A
    ' release right of the last column edits nothing.
    Public Sub UntickingARightEditsTheSelectedTrustee()
        Dim shown = ""
        Props("Ventas",
              Sub(f)
                  f.SecurityToolStripButton.PerformClick()
                  ClickTrustee(f, "Domain Admins")
                  Handler("PermisListView_MouseUp").Invoke(f, {f.PermisListView, New MouseEventArgs(MouseButtons.Left, 1, 395, 5, 0)})
                  ClickRight(f, 1)
                  ClickTrustee(f, "Account Operators")
                  shown = AllowedRows(f)
                  ClickTrustee(f, "Domain Admins")
                  shown &= " " & AllowedRows(f)
                  f.AcceptButton.PerformClick()
              End Sub)
        Same("0,1,2,3,4,5,6,7,8,9 2,3,4,5,6,7,8,9", shown, "rights shown for Account Operators, then Domain Admins")
        Holds(Not Allowed("Domain Admins", "Control total"), "Domain Admins lost full control")
        Holds(Allowed("Account Operators", "Control total"), "Account Operators kept full control")
        Same(0, Ui.Messages.Count, "messages: " & String.Join(" | ", Ui.Messages))
    End Sub

    ' Security: unticking "Enviar a" of a trustee that may also "Enviar como" removes only
    ' "Enviar a".
    Public Sub UntickingSendToKeepsSendAs()
        Props("Ventas",
              Sub(f)
                  MailClass.AddAceToDaclNT("lmartin", GenericClass.GetDN("Ventas"), "Enviar como", "Allow")
                  MailClass.AddAceToDaclNT("lmartin", GenericClass.GetDN("Ventas"), "Enviar a", "Allow")
              End Sub,
              Sub(f)
                  f.SecurityToolStripButton.PerformClick()
                  ClickTrustee(f, "lmartin")
                  ClickRight(f, 7)
                  f.AcceptButton.PerformClick()
              End Sub)
        Holds(Allowed("lmartin", "Enviar como"), "send as kept")
        Holds(Not Allowed("lmartin", "Enviar a"), "send to removed")
        Same(0, Ui.Messages.Count, "messages: " & String.Join(" | ", Ui.Messages))
    End Sub

    ' E-mail addresses: a malformed address and removing the primary one are refused; the
    ' addresses stay as they were on Aplicar.
    Public Sub EmailAddressRulesRefuseBadChanges()
        Ui.OnShown(Of email)(Sub(d)
                                 d.mailTextBox.Text = "plantilla.corp.example"
                                 d.AcceptButton.PerformClick()
                             End Sub)
        Props("Todos",
              Sub(f)
                  f.DireccionesDeCorreoToolStripMenuItem.PerformClick()
                  f.NewmailButton.PerformClick()
                  f.emailListView.Items(0).Selected = True
                  f.RemovemailButton.PerformClick()
                  f.ApplyButton.PerformClick()
              End Sub)
        Same("El formato del mail no es el adecuado|No se puede eliminar la dirección de correo primaria", String.Join("|", Ui.Messages), "messages")
        Dim proxies = CType(groupClass.GetGroupPropertyObject("Todos", "proxyAddresses"), Object()).Cast(Of String)().OrderBy(Function(x) x)
        Same("SMTP:todos@corp.example X400:c=US;a= ;p=Corp;o=Exchange;s=todos;", String.Join(" ", proxies), "proxyAddresses")
    End Sub

    ' E-mail addresses of a group with a single address: it is listed, and one added with the
    ' email dialog is saved beside it with Aplicar.
    Public Sub SingleAddressIsListedAndKept()
        Dim shown = ""
        File.WriteAllText(Stubs.DirectoryStore.FilePath, File.ReadAllText(Stubs.DirectoryStore.FilePath).Replace("proxyAddresses: X400:c=US;a= ;p=Corp;o=Exchange;s=todos;" & vbLf, ""))
        Stubs.DirectoryStore.Reload()
        Ui.OnShown(Of email)(Sub(d)
                                 d.mailTextBox.Text = "plantilla@corp.example"
                                 d.AcceptButton.PerformClick()
                             End Sub)
        Props("Todos",
              Sub(f)
                  f.DireccionesDeCorreoToolStripMenuItem.PerformClick()
                  shown = Items(f.emailListView)
                  f.NewmailButton.PerformClick()
                  f.ApplyButton.PerformClick()
              End Sub)
        Same("todos@corp.example", shown, "listed")
        Dim proxies = CType(groupClass.GetGroupPropertyObject("Todos", "proxyAddresses"), Object()).Cast(Of String)().OrderBy(Function(x) x)
        Same("smtp:plantilla@corp.example SMTP:todos@corp.example", String.Join(" ", proxies), "proxyAddresses")
        Same(0, Ui.Messages.Count, "messages: " & String.Join(" | ", Ui.Messages))
    End Sub

    ' General: a built-in group (groupType with its builtin bit) shows as a domain local
    ' security group.
    Public Sub BuiltinGroupShowsItsTypeAndScope()
        Dim shown = "", arbol As Arbol = Nothing
        Ui.OnShown(Of PropiedadesGrupo)(Sub(f)
                                            shown = f.SecurityRadioButton.Checked & " " & f.DomLocalRadioButton.Checked
                                            f.Close()
                                            arbol.Close()
                                        End Sub)
        Ui.OnShown(Of Arbol)(Sub(a)
                                 arbol = a
                                 Ui.Container(a, "CN=Builtin,DC=corp,DC=example")
                                 Ui.RowMenu(a, "Account Operators", "Propiedades")
                             End Sub)
        Ui.Open(0)
        Same("True True", shown, "security, domain local")
        Same(0, Ui.Messages.Count, "messages: " & String.Join(" | ", Ui.Messages))
    End Sub

End Class
