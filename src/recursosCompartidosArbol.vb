' Lets the user browse a chosen server's shared folders as a tree, create, rename and delete
' folders in them, edit folder permissions and copy a folder's UNC path. Opening the server combo
' box lists servers. Choosing one rebuilds the tree with a root node keyed "server" and one child
' per visible share; subfolders are fetched only when a node with no children is selected. A
' node's FullPath with \\ in front is its UNC path, and that path is what the checks and folder
' operations pass to WMIClass. Folder names come back through the nombre field, which is reset
' before NombreNuevaCarpeta is shown and read after it closes; each add, rename or delete writes a
' log entry and then rebuilds the tree.
Imports System.Security.AccessControl
Imports System.Security.Principal
Imports System.DirectoryServices
Imports System.Management
Public Class recursosCompartidosArbol
    Dim primero As String
    ''' <summary>
    ''' Server names from the last drop-down query; the combo box items are copied from this list.
    ''' </summary>
    Dim servidores As List(Of String)
    ''' <summary>
    ''' Folder name for the add and rename handlers; within this class only loadName assigns it a
    ''' non-empty value.
    ''' </summary>
    Private nombre As String
    ''' <summary>
    ''' Stores the name that the add and rename handlers read once NombreNuevaCarpeta closes; it is
    ''' Friend so code outside this class can set it.
    ''' </summary>
    Friend Sub loadName(ByVal name As String)
        nombre = name
    End Sub
    ''' <summary>
    ''' Clears the server list, tree and path label on close, so the form opens again with no server
    ''' chosen and no old path left to copy.
    ''' </summary>
    Private Sub recursosCompartidosArbol_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ServerComboBox.Text = ""
        ServerComboBox.Items.Clear()
        TreeView1.Nodes.Clear()
        Label2.Text = ""
    End Sub
    ''' <summary>
    ''' Starts with an empty server box, so no tree is built until a server is picked from the list.
    ''' </summary>
    Private Sub recursosCompartidosArbol_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ServerComboBox.Text = ""
        ServerComboBox.Items.Clear()
    End Sub

    ''' <summary>
    ''' Queries the servers again each time the list opens, passing the text typed in the box, so
    ''' the results follow that text; the wait cursor covers the lookup.
    ''' </summary>
    Private Sub ServerComboBox_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles ServerComboBox.DropDown
        ServerComboBox.Items.Clear()
        Cursor = Cursors.WaitCursor
        servidores = GenericClass.BuscarServidoresGeneral(ServerComboBox.Text)
        Dim i As Integer
        For i = 0 To servidores.Count - 1 Step 1
            ServerComboBox.Items.Add(servidores(i))
        Next
        Cursor = Cursors.Default
        primero = True
    End Sub

    Private Sub ServerComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ServerComboBox.SelectedIndexChanged
        Cursor = Cursors.WaitCursor
        ContextMenuStrip1.Enabled = False
        TreeView1.SelectedNode = Nothing
        TreeView1.Nodes.Clear()
        ' The root is keyed "server" so the other handlers can find it with Nodes("server") and
        ' compare it to the selection; its text is the server name, which becomes the first
        ' segment of every FullPath.
        TreeView1.Nodes.Add("server", ServerComboBox.SelectedItem.ToString)
        crearArbolR("server", TreeView1.Nodes("server"))
        Cursor = Cursors.Default
        Label2.Text = "Seleccione una carpeta para ver su dirección"
    End Sub

    ''' <summary>
    ''' Rebuilds the tree after an add, rename or delete with the same steps as choosing a server.
    ''' Every subfolder loaded on demand is dropped and the selection is cleared, so the user has to
    ''' expand again. A server must be selected, because SelectedItem.ToString is called.
    ''' </summary>
    Private Sub actualizaArbol()
        ContextMenuStrip1.Enabled = False
        Label2.Text = "Seleccione una carpeta para ver su dirección"
        Cursor = Cursors.WaitCursor
        TreeView1.SelectedNode = Nothing
        TreeView1.Nodes.Clear()
        TreeView1.Nodes.Add("server", ServerComboBox.SelectedItem.ToString)
        crearArbolR("server", TreeView1.Nodes("server"))
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Adds one child under NodoPadre for each share of the selected server and reads the share
    ''' list again on every call. With server SRV and share Docs, the node key is \\SRV\Docs, the
    ''' text is Docs and the image index is 1.
    ''' </summary>
    Private Sub crearArbolR(ByVal dn As String, ByRef NodoPadre As TreeNode)
        Dim aux As String
        Dim nodos As List(Of String) = WMIClass.getSharedElements(ServerComboBox.SelectedItem.ToString)
        If nodos.Count <> 0 Then
            Dim j As Integer
            For j = 0 To nodos.Count - 1 Step 1
                ' Names with a $ are skipped, such as the administrative shares C$ and ADMIN$.
                If Not (nodos(j).Contains("$")) Then
                    aux = "\\" & ServerComboBox.SelectedItem.ToString & "\" & nodos(j)
                    ' A share becomes a node only when its UNC path is a directory.
                    If (WMIClass.isDirectory(aux)) Then
                        NodoPadre.Nodes.Add(aux, nodos(j), 1)
                    End If
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' This loads a node's direct subfolders on demand. dn is the node's UNC path, "\\" and its
    ''' FullPath. Paths containing ".LOG" are never expanded.
    ''' </summary>
    Private Sub crearArbolF(ByVal dn As String, ByRef NodoPadre As TreeNode)
        Dim aux As String
        Dim nodos As New List(Of String)
        If Not dn.Contains(".LOG") Then
            nodos = WMIClass.SFolderelements3(dn)
            ' Both conditions are evaluated because And does not short-circuit; children are added
            ' only when the list has items.
            If (nodos.Count <> 0 And Not nodos Is Nothing) Then
                Dim j As Integer
                For j = 0 To nodos.Count - 1 Step 1
                    ' The child key is the parent's UNC path plus the name, so keys match the UNC
                    ' paths used elsewhere.
                    aux = dn & "\" & nodos(j)
                    If (WMIClass.isDirectory(aux)) Then
                        ' Leaves out a subfolder whose name is also a folder directly under the
                        ' server. For dn \\SRV\Docs and child Data, Data is added only when
                        ' \\SRV\Data is not a directory.
                        If (Not WMIClass.isDirectory("\\" & ServerComboBox.SelectedItem.ToString & "\" & nodos(j))) Then
                            NodoPadre.Nodes.Add(aux, nodos(j), 1)
                        End If
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the direct child of Tree whose key is dnNode. The key must exist, because IndexOfKey
    ''' returns -1 otherwise and the Nodes indexer then throws.
    ''' </summary>
    Function GetNode(ByVal dnNode As String, ByVal Tree As TreeNode) As TreeNode
        GetNode = Tree.Nodes(Tree.Nodes.IndexOfKey(dnNode))
    End Function

    Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
        Dim carpeta As String = TreeView1.SelectedNode.FullPath
        Dim subcarpeta() As String
        ' A node with no children is filled on its first selection. A folder with no subfolders
        ' stays empty and is queried again each time it is selected.
        If e.Node.Nodes.Count = 0 Then
            crearArbolF("\\" & carpeta, TreeView1.SelectedNode)
        End If
        subcarpeta = carpeta.Split("\"c)
        ' A path that is not a directory is either the server root or a non-folder entry. The
        ' whole menu is disabled for a non-folder entry; for the root only item 2 stays on.
        If (Not WMIClass.isDirectory("\\" & carpeta)) Then
            ' The server node is the root node added with the key "server".
            If Not TreeView1.SelectedNode.Equals(TreeView1.Nodes("server")) Then
                ContextMenuStrip1.Enabled = False
            Else
                ContextMenuStrip1.Items(0).Enabled = False
                ContextMenuStrip1.Items(1).Enabled = False
                ContextMenuStrip1.Items(2).Enabled = True
            End If
        Else
            ContextMenuStrip1.Enabled = True
            ' Tells deeper folders from share roots by the first and last segments. For FullPath
            ' SRV\Docs\Sub the check is \\SRV\Sub: if that is not a directory, items 0 to 2 are
            ' enabled. For a share node SRV\Docs the check is \\SRV\Docs itself, which is a
            ' directory, so only item 2 is enabled.
            If Not (WMIClass.isDirectory("\\" & subcarpeta(0) & "\" & subcarpeta(subcarpeta.Length - 1))) Then
                If Not TreeView1.SelectedNode.Equals(TreeView1.Nodes("server")) Then
                    ContextMenuStrip1.Items(0).Enabled = True
                    ContextMenuStrip1.Items(1).Enabled = True
                    ContextMenuStrip1.Items(2).Enabled = True
                Else
                    ContextMenuStrip1.Items(0).Enabled = False
                    ContextMenuStrip1.Items(1).Enabled = False
                    ContextMenuStrip1.Items(2).Enabled = True
                End If
            Else
                ContextMenuStrip1.Items(0).Enabled = False
                ContextMenuStrip1.Items(1).Enabled = False
                ContextMenuStrip1.Items(2).Enabled = True
            End If
        End If

        Dim selectedNode As String = e.Node.Name
        ' The label holds the UNC path that the copy menu item puts on the clipboard.
        Label2.Text = "\\" & TreeView1.SelectedNode.FullPath
    End Sub

    ''' <summary>
    ''' Creates a subfolder inside the selected folder. A missing selection, a path containing .LOG
    ''' or REMOVE, the server root or a non-directory is refused with a message. The name comes from
    ''' the NombreNuevaCarpeta dialog.
    ''' </summary>
    Private Sub AddButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddButton.Click
        Try
            Dim sLog As String = "-------Añadir carpeta en recurso compartido-------"
            If (TreeView1.SelectedNode Is Nothing) Then
                Me.Cursor = Cursors.Default
                MsgBox("Se debe de seleccionar una carpeta dentro de los recursos compartidos del servidor")
                sLog = sLog + ControlChars.NewLine + "No se ha seleccionado una carpeta dentro de los recursos compartidos del servidor"
            ElseIf (TreeView1.SelectedNode.FullPath.Contains(".LOG") Or TreeView1.SelectedNode.FullPath.Contains("REMOVE")) Then
                Me.Cursor = Cursors.Default
                MsgBox("No se pueden modificar las carpertas de sistema")
            Else
                If Not TreeView1.SelectedNode.Equals(TreeView1.Nodes("server")) Then
                    If (Not WMIClass.isDirectory("\\" & TreeView1.SelectedNode.FullPath)) Then
                        MsgBox("Se debe seleccionar una carpeta para poder crear otra dentro de ella")
                        sLog = sLog + ControlChars.NewLine + "Error: al crear la carpeta, se ha intentado crear la carpeta en un archivo"
                    Else
                        ' Reset before the dialog so a name left from an earlier add or rename is
                        ' not used again if no new one is supplied.
                        nombre = ""
                        NombreNuevaCarpeta.ShowDialog()
                        sLog = sLog + ControlChars.NewLine + "Nombre de nueva carpeta:" & nombre
                        sLog = sLog + ControlChars.NewLine + "dirección de nueva carpeta:" & "\\" & TreeView1.SelectedNode.FullPath
                        sLog = sLog + ControlChars.NewLine + "Creando carpeta..."
                        Try
                            Me.Cursor = Cursors.WaitCursor
                            ' The parent is passed as a UNC path, for example \\SRV\Docs\Sub,
                            ' together with the new name.
                            WMIClass.createFolderArbol("\\" & TreeView1.SelectedNode.FullPath, nombre)
                            Me.Cursor = Cursors.Default
                        Catch ex As Exception When nombre = ""
                            MsgBox("Error al crear la carpeta, el nombre de la nueva carpeta no puede ser vacío " & ex.Message)
                            sLog = sLog + ControlChars.NewLine + "Error: al crear la carpeta, el nombre de la nueva carpeta no puede ser vacío " & ex.Message
                        Catch ex As Exception
                            MsgBox("Error al crear la carpeta " & ex.Message)
                            sLog = sLog + ControlChars.NewLine + "Error: al crear la carpeta " & ex.Message
                        End Try
                        Me.Cursor = Cursors.Default
                        sLog = sLog + ControlChars.NewLine + "Carpeta creada"
                        Dim index As Integer
                        index = TreeView1.SelectedNode.Index
                        ' The tree is rebuilt from the shares so a new folder shows up when its
                        ' parent is expanded again.
                        actualizaArbol()
                        Me.Cursor = Cursors.Default
                        sLog = sLog + ControlChars.NewLine + "Se ha creado una carpeta dentro de los recursos compartidos del servidor"
                    End If
                Else
                    Me.Cursor = Cursors.Default
                    MsgBox("Se ha de seleccionar una carpeta dentro de los recursos compartidos del servidor")
                    sLog = sLog + ControlChars.NewLine + "No se ha seleccionado una carpeta dentro de los recursos compartidos del servidor"
                End If
            End If
            ' Every outcome is written to the Log path next to the executable. When the server
            ' node is selected, a refusal line is written.
            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", sLog, False, MessageBoxIcon.Asterisk)
        Catch ex As Exception
            ' Any exception outside the inner Try is logged with its message only.
            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", String.Format("Error  – ‘{0}’", ex.Message), False, MessageBoxIcon.Asterisk)
        End Try
    End Sub

    ''' <summary>
    ''' Renames the double-clicked folder through the same dialog and nombre field as the add flow.
    ''' The server root and non-directories are refused. With no selection, only the header line is
    ''' logged.
    ''' </summary>
    Private Sub TreeView1_NodeMouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeView1.NodeMouseDoubleClick
        Try
            Dim sLog As String = "-------Renombrar carpeta en recurso compartido-------"
            If Not TreeView1.SelectedNode Is Nothing Then
                If Not TreeView1.SelectedNode.Equals(TreeView1.Nodes("server")) Then
                    If (Not WMIClass.isDirectory("\\" & TreeView1.SelectedNode.FullPath)) Then
                        MsgBox("Se debe seleccionar una carpeta para poder renombrarla")

                        sLog = sLog + ControlChars.NewLine + "Error: no se ha seleccionado una carpeta para renombrarla"
                    Else
                        nombre = ""
                        NombreNuevaCarpeta.ShowDialog()
                        sLog = sLog + ControlChars.NewLine + "Nombre nuevo para la carpeta:" & nombre
                        sLog = sLog + ControlChars.NewLine + "dirección de la carpeta:" & "\\" & TreeView1.SelectedNode.FullPath
                        sLog = sLog + ControlChars.NewLine + "Renombrando carpeta..."
                        Try
                            ' renameFolder receives the bare FullPath, for example SRV\Docs\Sub,
                            ' without the \\ prefix used for the other WMIClass calls.
                            WMIClass.renameFolder(TreeView1.SelectedNode.FullPath, nombre)
                        Catch ex As Exception When nombre = ""
                            MsgBox("Error al renombrar la carpeta, el nombre a asignar a la carpeta no puede ser vacío " & ex.Message)
                            sLog = sLog + ControlChars.NewLine + "Error: al renombrar la carpeta, el nombre a asignar a la carpeta no puede ser vacío " & ex.Message
                        Catch ex As Exception
                            MsgBox("Error al renombrar la carpeta " & ex.Message)
                            sLog = sLog + ControlChars.NewLine + "Error: al renombrar la carpeta " & ex.Message
                        End Try
                        sLog = sLog + ControlChars.NewLine + "Nombre de la carpeta cambiado"
                        actualizaArbol()
                    End If
                Else
                    MsgBox("Se ha de seleccionar una carpeta dentro de los recursos compartidos del servidor")

                    sLog = sLog + ControlChars.NewLine + "No se ha seleccionado una carpeta dentro de los recursos compartidos del servidor"
                End If

            End If
            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", sLog, False, MessageBoxIcon.Asterisk)
        Catch ex As Exception
            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", String.Format("Error  – ‘{0}’", ex.Message), False, MessageBoxIcon.Asterisk)
            MsgBox(String.Format("Error  – ‘{0}’", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the selected folder. A missing selection, the server root, a non-directory or a
    ''' share root is refused with a message.
    ''' </summary>
    Private Sub deleteButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles deleteButton.Click
        Try
            Dim sLog As String = "-------Eliminar carpeta en recurso compartido-------"
            If Not TreeView1.SelectedNode Is Nothing Then
                Me.Cursor = Cursors.WaitCursor
                If Not TreeView1.SelectedNode.Equals(TreeView1.Nodes("server")) Then
                    If (Not WMIClass.isDirectory("\\" & TreeView1.SelectedNode.FullPath)) Then
                        Me.Cursor = Cursors.Default
                        MsgBox("Se debe seleccionar una carpeta para poder eliminarla")

                        sLog = sLog + ControlChars.NewLine + "Error: no se ha seleccionado una carpeta para eliminarla"
                    Else
                        Dim subcarpeta() As String
                        subcarpeta = TreeView1.SelectedNode.FullPath.Split("\"c)
                        ' With FullPath SRV\Docs the check is \\SRV\Docs, which is a share, so
                        ' deletion is refused. With SRV\Docs\Old the check is \\SRV\Old, and the
                        ' folder is deleted unless a folder by that name exists directly under the
                        ' server.
                        If (WMIClass.isDirectory("\\" & subcarpeta(0) & "\" & subcarpeta(subcarpeta.Length - 1))) Then
                            Me.Cursor = Cursors.Default
                            MsgBox("No se puede eliminar un Recurso Compartido")
                        Else
                            sLog = sLog + ControlChars.NewLine + "dirección de la carpeta:" & "\\" & TreeView1.SelectedNode.FullPath
                            sLog = sLog + ControlChars.NewLine + "Eliminando carpeta..."
                            Try
                                WMIClass.deleteFolderArbol("\\" & TreeView1.SelectedNode.FullPath)
                                Me.Cursor = Cursors.Default
                            Catch ex As Exception
                                Me.Cursor = Cursors.Default
                                MsgBox("Error al eliminar la carpeta " & ex.Message)
                                sLog = sLog + ControlChars.NewLine + "Error: al eliminar la carpeta " & ex.Message
                            End Try
                            Me.Cursor = Cursors.Default
                            sLog = sLog + ControlChars.NewLine + "Carpeta eliminada"
                            ' Rebuilding removes the deleted node and clears the selection.
                            actualizaArbol()
                        End If
                    End If
                Else
                    Me.Cursor = Cursors.Default
                    MsgBox("Se ha de seleccionar una carpeta dentro de los recursos compartidos del servidor")
                    sLog = sLog + ControlChars.NewLine + "No se ha seleccionado una carpeta dentro de los recursos compartidos del servidor"
                End If
            Else
                Me.Cursor = Cursors.Default
                MsgBox("Se ha de seleccionar una carpeta dentro de los recursos compartidos del servidor")
                sLog = sLog + ControlChars.NewLine + "No se ha seleccionado una carpeta dentro de los recursos compartidos del servidor"
            End If
            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", sLog, False, MessageBoxIcon.Asterisk)
        Catch ex As Exception
            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", String.Format("Error  – ‘{0}’", ex.Message), False, MessageBoxIcon.Asterisk)
            MsgBox(String.Format("Error  – ‘{0}’", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Context-menu rename: the same checks, dialog, log text and rebuild as the double-click
    ''' handler.
    ''' </summary>
    Private Sub RenombrarCarpetaToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RenombrarCarpetaToolStripMenuItem.Click
        Try
            Dim sLog As String = "-------Renombrar carpeta en recurso compartido-------"
            If Not TreeView1.SelectedNode Is Nothing Then
                If Not TreeView1.SelectedNode.Equals(TreeView1.Nodes("server")) Then
                    If (Not WMIClass.isDirectory("\\" & TreeView1.SelectedNode.FullPath)) Then
                        MsgBox("Se debe seleccionar una carpeta para poder renombrarla")
                        sLog = sLog + ControlChars.NewLine + "Error: no se ha seleccionado una carpeta para renombrarla"
                    Else
                        nombre = ""
                        NombreNuevaCarpeta.ShowDialog()
                        sLog = sLog + ControlChars.NewLine + "Nombre nuevo para la carpeta:" & nombre
                        sLog = sLog + ControlChars.NewLine + "dirección de la carpeta:" & "\\" & TreeView1.SelectedNode.FullPath
                        sLog = sLog + ControlChars.NewLine + "Renombrando carpeta..."
                        Try
                            WMIClass.renameFolder(TreeView1.SelectedNode.FullPath, nombre)
                        Catch ex As Exception When nombre = ""
                            MsgBox("Error al renombrar la carpeta, el nombre a asignar a la carpeta no puede ser vacío " & ex.Message)
                            sLog = sLog + ControlChars.NewLine + "Error: al renombrar la carpeta, el nombre a asignar a la carpeta no puede ser vacío " & ex.Message
                        Catch ex As Exception
                            MsgBox("Error al renombrar la carpeta " & ex.Message)
                            sLog = sLog + ControlChars.NewLine + "Error: al renombrar la carpeta " & ex.Message
                        End Try
                        sLog = sLog + ControlChars.NewLine + "Nombre de la carpeta cambiado"
                        actualizaArbol()
                    End If
                Else
                    MsgBox("Se ha de seleccionar una carpeta dentro de los recursos compartidos del servidor")
                    sLog = sLog + ControlChars.NewLine + "No se ha seleccionado una carpeta dentro de los recursos compartidos del servidor"
                End If

            End If
            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", sLog, False, MessageBoxIcon.Asterisk)
        Catch ex As Exception
            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", String.Format("Error  – ‘{0}’", ex.Message), False, MessageBoxIcon.Asterisk)
            MsgBox(String.Format("Error  – ‘{0}’", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Opens the permissions dialog for the selected folder. A selection is needed, since FullPath
    ''' is read without a check.
    ''' </summary>
    Private Sub SeguridadToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SeguridadToolStripMenuItem.Click
        Dim subcarpeta() As String
        subcarpeta = TreeView1.SelectedNode.FullPath.Split("\"c)
        ' The same first and last segment test as in the delete handler; a share root gets a
        ' warning but the dialog can still open.
        If (WMIClass.isDirectory("\\" & subcarpeta(0) & "\" & subcarpeta(subcarpeta.Length - 1))) Then
            MsgBox("Al establecer permisos de forma remota en la carpeta raíz de un recurso compartido quitará todos los permisos heredados de dicha carpeta raíz y de todas sus subcarpetas. Para establecer permisos sin quitar los permisos heredados, cambie los permisos en las carpetas secundarias.")
        End If
        If (WMIClass.editableFolder("\\" & TreeView1.SelectedNode.FullPath)) Then
            ' The path is loaded into SeguridadCarpeta before ShowDialog, so the dialog opens on
            ' the right folder.
            SeguridadCarpeta.LoadCarpeta("\\" & TreeView1.SelectedNode.FullPath)
            SeguridadCarpeta.ShowDialog()
        Else
            MsgBox("Para esa carpeta no se pueden cambiar los permisos")
        End If
    End Sub

    Private Sub CopiarDirecciónDeLaCarpetaAlPortapapelesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopiarDirecciónDeLaCarpetaAlPortapapelesToolStripMenuItem.Click
        ' Clipboard.SetText rejects an empty string, so nothing is copied while the label is
        ' empty.
        If Label2.Text <> "" Then Clipboard.SetText(Label2.Text)
    End Sub

End Class
