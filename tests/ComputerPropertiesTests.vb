Imports System.Reflection

Public Class ComputerPropertiesTests

    Private Const Computers As String = "CN=Computers,DC=corp,DC=example"
    Private Const PC01 As String = "CN=PC01,CN=Computers,DC=corp,DC=example"

    ' Opens PC01's properties from Arbol's row menu, runs the step on them, then closes them and Arbol.
    Private Sub Props(stepToRun As Action(Of PropiedadesEquipo))
        Dim arbol As Arbol = Nothing
        Ui.OnShown(Of Arbol)(Sub(a)
                                 arbol = a
                                 Ui.Container(a, Computers)
                                 Ui.RowMenu(a, "PC01", "Propiedades")
                             End Sub)
        Ui.OnShown(Of PropiedadesEquipo)(Sub(f)
                                              Try
                                                  stepToRun(f)
                                              Finally
                                                  If Not f.IsDisposed Then f.Close()
                                                  arbol.Close()
                                              End Try
                                          End Sub)
        Ui.Open(0)
    End Sub

    ' Picks the first user or group whose name starts with the text in the Añadir dialog.
    Private Sub Pick(text As String)
        Ui.OnShown(Of Añadir)(Sub(d)
                                  d.SearchTextBox.Text = text
                                  d.SearchButton.PerformClick()
                                  d.ObjectsListView.Items(0).Selected = True
                                  d.AcceptButton.PerformClick()
                              End Sub)
    End Sub

    ' Raises a control's protected event method (the list views act on Click and MouseUp).
    Private Sub Raise(c As Control, method As String, e As EventArgs)
        GetType(Control).GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, New Object() {e})
    End Sub

    ' General and OS show the computer's values; a new name and description are saved by Aceptar.
    Public Sub GeneralRenamesAndDescribesTheComputer()
        Dim shown As String = ""
        Dim closed As Boolean
        Props(Sub(f)
                  shown = String.Join("|", f.NameTextBox.Text, f.DescriptionTextBox.Text, f.DNSTextBox.Text, f.RoleTextBox.Text, f.OSTextBox.Text, f.VersionTextBox.Text, f.ServicePackTextBox.Text)
                  f.DescriptionTextBox.Text = "Puesto de almacen"
                  f.NameTextBox.Text = "PC02"
                  f.AcceptButton.PerformClick()
                  closed = f.IsDisposed OrElse Not f.Visible
              End Sub)
        Same("PC01|Puesto de recepcion|pc01.corp.example|Estación de trabajo o servidor|Windows XP Professional|5.1 (2600)|Service Pack 3", shown, "values shown")
        Holds(closed, "Aceptar closes the window: " & String.Join(";", Ui.Messages))
        Same("CN=PC02,CN=Computers,DC=corp,DC=example", GenericClass.GetComputerProperty("PC02$", "distinguishedName"), "renamed")
        Same("Puesto de almacen", GenericClass.GetComputerProperty("PC02$", "description"), "description")
    End Sub

    ' Member Of adds the computer to a group picked in Añadir; Aplicar saves it.
    Public Sub MemberOfAddsTheComputerToAGroup()
        Dim listed As String = ""
        Pick("Venta")
        Props(Sub(f)
                  f.MemberOfToolStripButton.PerformClick()
                  f.AddMemberOfButton.PerformClick()
                  listed = String.Join(",", f.GroupsListView.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text))
                  f.ApplyButton.PerformClick()
              End Sub)
        Same("Domain Computers,Ventas", listed, "groups listed")
        Holds(GenericClass.GetComputerGroups("PC01$").Contains("Ventas"), "member of Ventas: " & String.Join(";", Ui.Messages))
    End Sub

    ' Managed by takes the user picked in Añadir; Aceptar saves it.
    Public Sub ManagedBySetsThePickedUser()
        Pick("agarcia")
        Props(Sub(f)
                  f.ManagedByToolStripButton.PerformClick()
                  f.changeButton.PerformClick()
                  f.AcceptButton.PerformClick()
              End Sub)
        Same("CN=Ana Garcia,OU=Empresa,DC=corp,DC=example", GenericClass.GetComputerProperty("PC01$", "managedBy"), "managedBy: " & String.Join(";", Ui.Messages))
    End Sub

    ' Object shows the canonical name, class, creation date and USNs.
    Public Sub ObjectShowsTheDirectoryData()
        Dim shown As String = ""
        Dim created As Date
        Props(Sub(f)
                  f.ObjectToolStripButton.PerformClick()
                  shown = String.Join("|", f.canonicoTextBox.Text, f.ObjClassLabel.Text, f.uSNCreatedLabel.Text, f.uSNChangedLabel.Text)
                  created = CDate(f.WhenCreatedLabel.Text)
              End Sub)
        Same("corp.example/Computers/PC01|computer|4016|4016", shown, "object data")
        Same(New Date(2023, 9, 15), created.Date, "created")
        Same(New Date(2023, 9, 15, 8, 30, 0, DateTimeKind.Utc).ToLocalTime(), created, "created, in local time")
    End Sub

    ' Security lists the trustees and their rights; a trustee added through Añadir, after one with
    ' inherited (greyed) rights was shown, gets its rights and one more ticked on Aplicar.
    Public Sub SecurityGrantsAnAddedTrustee()
        Dim trustees As String = "", right As String = ""
        Pick("Soporte")
        Props(Sub(f)
                  f.SecurityStripButton.PerformClick()
                  trustees = String.Join(",", f.UsersGroupsListView.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text))
                  f.UsersGroupsListView.Items.Cast(Of ListViewItem)().First(Function(i) i.Text = "Administrators").Selected = True
                  Raise(f.UsersGroupsListView, "OnClick", EventArgs.Empty)
                  f.AddPButton.PerformClick()
                  right = f.PermisListView.Items(2).Text
                  f.PermisListView.FocusedItem = f.PermisListView.Items(2)
                  Raise(f.PermisListView, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 300, 5, 0))
                  f.ApplyButton.PerformClick()
              End Sub)
        Holds(trustees.Contains("Authenticated Users,Domain Admins"), "trustees listed: " & trustees)
        Holds(MailClass.GetAcePermissionComputerNT("Soporte", PC01, "Lectura")(0), "Soporte may read")
        Holds(MailClass.GetAcePermissionComputerNT("Soporte", PC01, right)(0), "Soporte may " & right)
    End Sub

    ' Ticking a right of a trustee already in the ACL is saved by Aceptar (modificado).
    Public Sub SecurityChangesAnExistingTrusteesRight()
        Props(Sub(f)
                  f.SecurityStripButton.PerformClick()
                  f.UsersGroupsListView.Items.Cast(Of ListViewItem)().First(Function(i) i.Text = "Authenticated Users").Selected = True
                  Raise(f.UsersGroupsListView, "OnClick", EventArgs.Empty)
                  f.PermisListView.FocusedItem = f.PermisListView.Items(3)
                  Raise(f.PermisListView, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 300, 5, 0))
                  f.AcceptButton.PerformClick()
              End Sub)
        Holds(MailClass.GetAcePermissionComputerNT("Authenticated Users", PC01, "Crear todos los objetos hijo")(0), "create right saved: " & String.Join(";", Ui.Messages))
    End Sub

    ' Rules and branches the jobs rest on.

    ' A name taken in the domain or in a wrong format is refused; the window stays open.
    Public Sub RenameRefusesTakenAndMalformedNames()
        Dim open As Boolean
        Props(Sub(f)
                  f.NameTextBox.Text = "FS01"
                  f.AcceptButton.PerformClick()
                  f.NameTextBox.Text = "PC_02"
                  f.AcceptButton.PerformClick()
                  open = Not f.IsDisposed AndAlso f.Visible
              End Sub)
        Same("Error al asignar el nombre al equipo, El nombre ya existe en el dominio|El nombre no tiene el formato adecuado", String.Join("|", Ui.Messages), "messages")
        Holds(open, "window kept open")
        Same(PC01, GenericClass.GetComputerProperty("PC01$", "distinguishedName"), "name kept")
    End Sub

    ' Removing groups drops the picked ones but refuses the primary group.
    Public Sub MemberOfRemovesGroupsButNotThePrimary()
        Pick("Venta")
        Props(Sub(f)
                  f.MemberOfToolStripButton.PerformClick()
                  f.AddMemberOfButton.PerformClick()
                  f.ApplyButton.PerformClick()
                  For Each i As ListViewItem In f.GroupsListView.Items
                      i.Selected = True
                  Next
                  f.RemoveMemberOfButton.PerformClick()
                  f.AcceptButton.PerformClick()
              End Sub)
        Holds(Ui.Messages.Contains("No se puede eliminar el grupo primario"), "primary group refused")
        Same(0, GenericClass.GetComputerGroups("PC01$").Count, "groups left besides the primary")
    End Sub

    ' Clear removes the manager.
    Public Sub ManagedByClearRemovesTheManager()
        Pick("agarcia")
        Dim managed As String = ""
        Props(Sub(f)
                  f.ManagedByToolStripButton.PerformClick()
                  f.changeButton.PerformClick()
                  f.ApplyButton.PerformClick()
                  managed = GenericClass.GetComputerProperty("PC01$", "managedBy")
                  f.ClearButton.PerformClick()
                  f.AcceptButton.PerformClick()
              End Sub)
        Holds(managed <> "", "manager set first")
        Same("", GenericClass.GetComputerProperty("PC01$", "managedBy"), "managedBy cleared")
    End Sub

    ' A trustee removed from the list loses its entries on Aceptar; the grid's label then names the
    ' trustee whose rights it shows.
    Public Sub SecurityRemovesATrustee()
        Dim label As String = ""
        Props(Sub(f)
                  f.SecurityStripButton.PerformClick()
                  For Each name In {"Authenticated Users", "Account Operators"}
                      f.UsersGroupsListView.SelectedItems.Clear()
                      f.UsersGroupsListView.Items.Cast(Of ListViewItem)().First(Function(i) i.Text = name).Selected = True
                      Raise(f.UsersGroupsListView, "OnClick", EventArgs.Empty)
                  Next
                  f.RemovePButton.PerformClick()
                  label = f.UGNameLabel.Text
                  f.AcceptButton.PerformClick()
              End Sub)
        Same("Authenticated Users", label, "label after removal")
        Holds(Not MailClass.GetDaclNamesNT("PC01$").Contains("Account Operators"), "Account Operators removed")
    End Sub

    ' Unticking a right of a trustee also unticks its full control (row 0), which Aceptar then
    ' removes. A release right of the last column changes nothing.
    Public Sub SecurityUntickingARightDropsFullControl()
        Props(Sub(f)
                  f.SecurityStripButton.PerformClick()
                  f.UsersGroupsListView.Items.Cast(Of ListViewItem)().First(Function(i) i.Text = "Domain Admins").Selected = True
                  Raise(f.UsersGroupsListView, "OnClick", EventArgs.Empty)
                  f.PermisListView.FocusedItem = f.PermisListView.Items(3)
                  Raise(f.PermisListView, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 370, 5, 0))
                  Raise(f.PermisListView, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 300, 5, 0))
                  f.AcceptButton.PerformClick()
              End Sub)
        Dim full = MailClass.GetAcePermissionComputerNT("Domain Admins", PC01, "Control total")
        Dim create = MailClass.GetAcePermissionComputerNT("Domain Admins", PC01, "Crear todos los objetos hijo")
        Dim read = MailClass.GetAcePermissionComputerNT("Domain Admins", PC01, "Lectura")
        Same("False False True", full(0) & " " & create(0) & " " & read(0), "full control, create, read")
    End Sub

End Class
