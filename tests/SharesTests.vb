Imports System.Reflection

Public Class SharesTests

    Private Const Datos As String = "\\FS01\Datos\"

    ' Opens the shared folders, picks FS01 in the server list as a user does, runs the step and closes.
    Private Sub OpenShares(stepToRun As Action(Of recursosCompartidosArbol))
        Ui.OnShown(Of recursosCompartidosArbol)(Sub(f)
                                                     Try
                                                         GetType(ComboBox).GetMethod("OnDropDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f.ServerComboBox, New Object() {EventArgs.Empty})
                                                         f.ServerComboBox.SelectedItem = "FS01"
                                                         stepToRun(f)
                                                     Finally
                                                         f.Close()
                                                     End Try
                                                 End Sub)
        Ui.Open(1)
    End Sub

    ' Selects the node of a folder below the server ("Datos\Obra"), selecting each node above it first.
    Private Sub Folder(f As recursosCompartidosArbol, path As String)
        Dim node = f.TreeView1.Nodes(0)
        For Each part In path.Split("\"c)
            f.TreeView1.SelectedNode = node
            node = node.Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = part)
        Next
        f.TreeView1.SelectedNode = node
    End Sub

    Private Function Unique() As String
        Return "tcomp" & Guid.NewGuid().ToString("N").Substring(0, 8)
    End Function

    ' The server list offers FS01 (a Windows server of the directory), the tree lists its shares
    ' and a share's subfolders.
    Public Sub ServerSharesAndSubfoldersAreListed()
        Dim servers As String = "", shares As String = "", subfolders As String = "", path As String = ""
        OpenShares(Sub(f)
                   servers = String.Join(",", f.ServerComboBox.Items.Cast(Of String)())
                   shares = String.Join(",", f.TreeView1.Nodes(0).Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))
                   Folder(f, "Datos\Proyectos")
                   subfolders = String.Join(",", f.TreeView1.Nodes(0).Nodes(0).Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text).OrderBy(Function(n) n))
                   f.TreeView1.SelectedNode = f.TreeView1.SelectedNode.Nodes(0)
                   path = f.Label2.Text
               End Sub)
        Same("FS01", servers, "servers")
        Holds(shares.Split(","c).Contains("Datos"), "shares: " & shares)
        Holds(subfolders.Contains("Contabilidad,Obra,Proyectos"), "subfolders: " & subfolders)
        Same("\\FS01\Datos\Proyectos\2026", path, "path shown")
    End Sub

    ' Añadir Carpeta creates the named folder in the selected one. The tree rebuilt then keeps
    ' no removed folder selected, so Añadir and Eliminar ask for a folder and the program goes on.
    Public Sub NewFolderIsCreated()
        Dim name = Unique()
        Ui.OnShown(Of NombreNuevaCarpeta)(Sub(d)
                                              d.NombreTextBox.Text = name
                                              d.AcceptButton.PerformClick()
                                          End Sub)
        Try
            OpenShares(Sub(f)
                       Folder(f, "Datos")
                       f.AddButton.PerformClick()
                       f.AddButton.PerformClick()
                       Same(1, Ui.Messages.Count, "Añadir's answer")
                       f.deleteButton.PerformClick()
                   End Sub)
            Holds(IO.Directory.Exists(Datos & name), "folder created")
            Same("Se debe de seleccionar una carpeta dentro de los recursos compartidos del servidor|Se ha de seleccionar una carpeta dentro de los recursos compartidos del servidor", String.Join("|", Ui.Messages), "answers")
        Finally
            If IO.Directory.Exists(Datos & name) Then IO.Directory.Delete(Datos & name)
        End Try
    End Sub

    ' Eliminar Carpeta deletes the selected folder with its content.
    Public Sub FolderIsDeleted()
        Dim name = Unique()
        IO.Directory.CreateDirectory(Datos & name & "\sub")
        Try
            OpenShares(Sub(f)
                       Folder(f, "Datos\" & name)
                       f.deleteButton.PerformClick()
                   End Sub)
            Holds(Not IO.Directory.Exists(Datos & name), "folder deleted: " & String.Join(";", Ui.Messages))
        Finally
            If IO.Directory.Exists(Datos & name) Then IO.Directory.Delete(Datos & name, True)
        End Try
    End Sub

    ' With the tree scrolled so that the selected folder is its top node: the folder is deleted.
    Public Sub FolderAtTheTopOfTheScrolledTreeIsDeleted()
        Dim name = Unique()
        IO.Directory.CreateDirectory(Datos & name)
        Try
            OpenShares(Sub(f)
                           Folder(f, "Datos\" & name)
                           f.TreeView1.TopNode = f.TreeView1.SelectedNode
                           f.deleteButton.PerformClick()
                       End Sub)
            Holds(Not IO.Directory.Exists(Datos & name), "folder deleted: " & String.Join(";", Ui.Messages))
        Finally
            If IO.Directory.Exists(Datos & name) Then IO.Directory.Delete(Datos & name, True)
        End Try
    End Sub

    ' Renombrar (folder menu) renames the selected folder.
    Public Sub FolderIsRenamed()
        Dim name = Unique(), newName = Unique()
        IO.Directory.CreateDirectory(Datos & name)
        Ui.OnShown(Of NombreNuevaCarpeta)(Sub(d)
                                              d.NombreTextBox.Text = newName
                                              d.AcceptButton.PerformClick()
                                          End Sub)
        Try
            OpenShares(Sub(f)
                       Folder(f, "Datos\" & name)
                       f.RenombrarCarpetaToolStripMenuItem.PerformClick()
                   End Sub)
            Holds(IO.Directory.Exists(Datos & newName) And Not IO.Directory.Exists(Datos & name), "folder renamed: " & String.Join(";", Ui.Messages))
        Finally
            For Each n In {name, newName}
                If IO.Directory.Exists(Datos & n) Then IO.Directory.Delete(Datos & n)
            Next
        End Try
    End Sub

    ' Seguridad opens the selected folder's security window, whose load reads the folder's ACL
    ' through WMIClass.getElementsP. Mono refuses that read (README): the job stops there on this
    ' machine, where the window reports the failed read and closes, and Recursos compartidos goes on.
    ' Once the folder is gone, Seguridad refuses it with a message.
    Public Sub FolderSecurityReachesTheAclRead()
        Dim name = Unique(), copied = ""
        IO.Directory.CreateDirectory(Datos & name)
        Try
            OpenShares(Sub(f)
                           Folder(f, "Datos\" & name)
                           f.SeguridadToolStripMenuItem.PerformClick()
                           IO.Directory.Delete(Datos & name)
                           f.SeguridadToolStripMenuItem.PerformClick()
                           f.CopiarDirecciónDeLaCarpetaAlPortapapelesToolStripMenuItem.PerformClick()
                           copied = Clipboard.GetText()
                       End Sub)
        Finally
            If IO.Directory.Exists(Datos & name) Then IO.Directory.Delete(Datos & name)
        End Try
        Holds(Ui.Messages.Count = 2 AndAlso Ui.Messages(0).StartsWith("Error al obtener los objetos que poseen permisos sobre la carpeta "), "ACL read reported: " & String.Join("|", Ui.Messages))
        Same("Para esa carpeta no se pueden cambiar los permisos", Ui.Messages.Last(), "a folder gone refused")
        Same(Datos & name, copied, "path copied after the report")
    End Sub

    ' The folder menu copies the selected folder's path to the clipboard.
    Public Sub FolderPathIsCopied()
        Dim copied As String = ""
        OpenShares(Sub(f)
                   Folder(f, "Datos\Obra")
                   f.CopiarDirecciónDeLaCarpetaAlPortapapelesToolStripMenuItem.PerformClick()
                   copied = Clipboard.GetText()
               End Sub)
        Same("\\FS01\Datos\Obra", copied, "clipboard")
    End Sub

    ' Before a server is picked: the empty tree's menu copies nothing and the program goes on.
    Public Sub CopyBeforeAServerIsPickedCopiesNothing()
        Ui.OnShown(Of recursosCompartidosArbol)(Sub(f)
                                                     Try
                                                         f.CopiarDirecciónDeLaCarpetaAlPortapapelesToolStripMenuItem.PerformClick()
                                                     Finally
                                                         f.Close()
                                                     End Try
                                                 End Sub)
        Ui.Open(1)
    End Sub

    ' Rules and branches the jobs rest on.

    ' A share offers only Copy in its menu, and is neither deleted nor renamed (double click). The test
    ' makes a share of its own, so that a broken rule spares Datos.
    Public Sub ShareIsNotDeletedNorRenamed()
        Dim share = Unique(), newName = Unique()
        Dim menu As String = ""
        IO.Directory.CreateDirectory("\\FS01\" & share)
        Ui.OnShown(Of NombreNuevaCarpeta)(Sub(d)
                                              d.NombreTextBox.Text = newName
                                              d.AcceptButton.PerformClick()
                                          End Sub)
        Try
            OpenShares(Sub(f)
                           Folder(f, share)
                           menu = String.Join(",", f.ContextMenuStrip1.Items.Cast(Of ToolStripItem)().Select(Function(i) i.Enabled))
                           f.deleteButton.PerformClick()
                           GetType(TreeView).GetMethod("OnNodeMouseDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f.TreeView1, New Object() {New TreeNodeMouseClickEventArgs(f.TreeView1.SelectedNode, MouseButtons.Left, 2, 0, 0)})
                       End Sub)
            Same("False,False,True", menu, "menu items enabled")
            Same("No se puede eliminar un Recurso Compartido|No se pueden renombrar ni los servidores ni los recursos compartidos", String.Join("|", Ui.Messages), "messages")
            Holds(IO.Directory.Exists("\\FS01\" & share), "share kept")
        Finally
            For Each n In {share, newName}
                If IO.Directory.Exists("\\FS01\" & n) Then IO.Directory.Delete("\\FS01\" & n)
            Next
        End Try
    End Sub

    ' A name or address dialog closed without Aceptar acts on nothing, whatever was accepted in it
    ' before: no folder is made, no removed address comes back.
    Public Sub ClosedDialogsActOnNothing()
        Dim name = Unique(), listed = ""
        Ui.OnShown(Of NombreNuevaCarpeta)(Sub(d)
                                              d.NombreTextBox.Text = name
                                              d.AcceptButton.PerformClick()
                                          End Sub)
        Ui.OnShown(Of NombreNuevaCarpeta)(Sub(d) d.Close())
        Try
            OpenShares(Sub(f)
                           Folder(f, "Datos\Obra")
                           f.AddButton.PerformClick()
                           Folder(f, "Datos\Proyectos")
                           f.AddButton.PerformClick()
                       End Sub)
            Holds(IO.Directory.Exists(Datos & "Obra\" & name) And Not IO.Directory.Exists(Datos & "Proyectos\" & name), "only the accepted folder made")
        Finally
            For Each n In {"Obra\" & name, "Proyectos\" & name}
                If IO.Directory.Exists(Datos & n) Then IO.Directory.Delete(Datos & n)
            Next
        End Try
        Ui.OnShown(Of email)(Sub(d)
                                 d.mailTextBox.Text = "ana@ventas.corp.example"
                                 d.AcceptButton.PerformClick()
                             End Sub)
        Ui.OnShown(Of email)(Sub(d) d.CancelButton.PerformClick())
        Dim arbol As Arbol = Nothing
        Ui.OnShown(Of UserProperties)(Sub(f)
                                          f.DireccionesDeCorreoToolStripMenuItem.PerformClick()
                                          f.NewmailButton.PerformClick()
                                          f.emailListView.Items.Cast(Of ListViewItem)().First(Function(i) i.Text = "ana@ventas.corp.example").Selected = True
                                          f.RemovemailButton.PerformClick()
                                          f.NewmailButton.PerformClick()
                                          listed = String.Join(",", f.emailListView.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text))
                                          f.Close()
                                          arbol.Close()
                                      End Sub)
        Ui.OnShown(Of Arbol)(Sub(a)
                                 arbol = a
                                 Ui.Container(a, "OU=Empresa,DC=corp,DC=example")
                                 Ui.RowMenu(a, "Ana Garcia", "Propiedades")
                             End Sub)
        Ui.Open(0)
        Same("agarcia@corp.example,ana.garcia@corp.example", listed, "addresses listed")
    End Sub

End Class
