''' <summary>
''' Runs a directory browser window: a tree of containers on the left and a grid of the objects in
''' the selected container, with toolbar and context-menu actions that create, move, rename, delete,
''' enable, disable, unlock, copy and open users, groups and computers. Selecting a tree node (by
''' click, by double-clicking a container row, or on load) goes through TreeView1_AfterSelect, which
''' records the node's key in Actual_OU, rebinds the grid and loads the node's children on first
''' visit. Row actions act on the row that the context-menu handler selected, because each one reads
''' SelectedCells(0). Most actions then reload the grid for Actual_OU. The directory work itself is
''' done by GenericClass, UserClass and groupClass.
''' </summary>
Public Class Arbol
    ''' <summary>
    ''' These ten menu items are created once and shared by every context menu the grid builds.
    ''' Their Text and Enabled values are set again each time a menu is built, and their Click
    ''' handlers below read the selected grid row to find their target.
    ''' </summary>
    Private WithEvents Movement As New System.Windows.Forms.ToolStripMenuItem
    Private WithEvents Rename As New System.Windows.Forms.ToolStripMenuItem
    Private WithEvents Delete As New System.Windows.Forms.ToolStripMenuItem
    Private WithEvents Properties As New System.Windows.Forms.ToolStripMenuItem
    Private WithEvents Enable As New System.Windows.Forms.ToolStripMenuItem
    Private WithEvents Disable As New System.Windows.Forms.ToolStripMenuItem
    Private WithEvents Unlock As New System.Windows.Forms.ToolStripMenuItem
    Private WithEvents PasswordChange As New System.Windows.Forms.ToolStripMenuItem
    Private WithEvents ExchangeTasks As New System.Windows.Forms.ToolStripMenuItem
    Private WithEvents Copy As New System.Windows.Forms.ToolStripMenuItem

    Dim formscerradas As Boolean = False
    ''' <summary>
    ''' Set in Arbol_Load from whether GenericClass.CargarServidoresExch returned any servers. It
    ''' decides whether the Exchange item is enabled in person and group menus.
    ''' </summary>
    Dim ConExchange As Boolean
    ''' <summary>
    ''' The context menu built for the most recent right-clicked row. It is disposed and replaced
    ''' each time CellContextMenuStripNeeded runs.
    ''' </summary>
    Dim strip As ContextMenuStrip
    ''' <summary>
    ''' Key (the DN passed to ActualizarContenedor) of the tree node currently shown in the grid,
    ''' written only by TreeView1_AfterSelect. When it equals Settings.ADRoot, the creation actions
    ''' refuse to run.
    ''' </summary>
    Dim Actual_OU As String
    ''' <summary>
    ''' New name for a group or computer rename. Rename_Click clears it before showing the
    ''' NuevoNombre dialog and reads it afterwards; loadNewName is the only shown setter.
    ''' </summary>
    Dim nombre As String

    ''' <summary>
    ''' Lets another form in the assembly hand back a new name. The value is kept in the field
    ''' nombre for Rename_Click to read once its modal dialog has closed.
    ''' </summary>
    Friend Sub loadNewName(ByVal name As String)
        nombre = name
    End Sub

    ''' <summary>
    ''' Reloads the grid for the container that is currently shown, so a form in the assembly can
    ''' refresh this view after it has changed something there.
    ''' </summary>
    Friend Sub PropertiesClosed()
        ActualizarContenedor(Actual_OU)
    End Sub

    Sub New()
        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().

    End Sub


    ''' <summary>
    ''' Adds one child node under NodoPadre for each entry that GenericClass.ElementosNodo returns
    ''' for dn. The entry string becomes the node key and GenericClass.GetName of it becomes the
    ''' text, with image index 1. Only one level is loaded; deeper levels are filled lazily in
    ''' TreeView1_AfterSelect. A Nothing result adds no nodes.
    ''' </summary>
    Private Sub crearArbol(ByVal dn As String, ByRef NodoPadre As TreeNode)
        Dim elementos As List(Of String)
        elementos = GenericClass.ElementosNodo(dn)
        If (Not (elementos Is Nothing)) Then
            Dim elem As String
            Dim dnelem As String
            For i = 0 To elementos.Count - 1
                elem = elementos.Item(i)
                dnelem = GenericClass.GetName(elementos.Item(i))
                ' The key is the full entry string, so GetNode and AfterSelect can later use
                ' node.Name as the container DN.
                NodoPadre.Nodes.Add(elem, dnelem, 1)

            Next

        End If

    End Sub


    ''' <summary>
    ''' Refuses to close this window while any form it owns is still visible. The property and
    ''' creation windows are shown with Show(Me), which makes them owned forms.
    ''' </summary>
    Private Sub Arbol_FormClosing(ByVal sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        For Each otherForm As Form In Me.OwnedForms
            If (otherForm.Visible) Then
                ' One visible owned form is enough to cancel. Nothing here sets e.Cancel back to
                ' False.
                e.Cancel = True

            End If
        Next
    End Sub

    ''' <summary>
    ''' F5 does the same thing as the Actualizar menu item and the refresh toolbar button.
    ''' </summary>
    Private Sub Arbol_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' KeyPreview is True in the designer, so the form sees F5 before the tree or grid does.
        If e.KeyCode = Keys.F5 Then
            Dim node As New TreeNode
            Dim nombre_ou As String
            node = TreeView1.SelectedNode
            ' The root node is told apart by its display text, which is Settings.userDNSDomain. On
            ' the root, the whole tree is discarded and the first level is rebuilt, so any
            ' expanded branches are lost. If no node is selected, SelectedNode is Nothing and
            ' reading Text throws.
            If TreeView1.SelectedNode.Text = Settings.userDNSDomain Then
                TreeView1.Nodes.Clear()
                Me.TreeView1.Nodes.Add(Settings.ADRoot, Settings.userDNSDomain)
                Me.crearArbol(Settings.ADRoot, Me.TreeView1.Nodes(Settings.ADRoot))
                ' Selecting the newly added root raises AfterSelect, which reloads the grid and
                ' sets Actual_OU. crearArbol has already added the root's children, so AfterSelect
                ' does not add them again.
                Me.TreeView1.SelectedNode = Me.TreeView1.Nodes(Settings.ADRoot)
            Else
                ' Assigning the node that is already selected does not change the selection and
                ' raises no AfterSelect. That is why the grid and the label are refreshed
                ' explicitly on the next lines.
                TreeView1.SelectedNode = node
                nombre_ou = node.Name
                ActualizarContenedor(nombre_ou)
                ActualizarInformacion(nombre_ou)
            End If


        End If
    End Sub


    ''' <summary>
    ''' Startup order: detect Exchange servers, build the root node and its first level, add the
    ''' custom rollover column, then select the root so the grid and the label show the domain root.
    ''' </summary>
    Private Sub Arbol_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim servers As List(Of String)
        servers = GenericClass.CargarServidoresExch()
        ' If any Exchange server is found, Exchange tasks are offered; zero servers turns them off
        ' for the lifetime of this window.
        If servers.Count > 0 Then
            ConExchange = True
        Else
            ConExchange = False
        End If
        Me.TreeView1.Nodes.Clear()
        Me.DataGridView1.Columns.Clear()
        Me.TreeView1.Nodes.Add(Settings.ADRoot, Settings.userDNSDomain)
        Me.crearArbol(Settings.ADRoot, Me.TreeView1.Nodes(Settings.ADRoot))
        ' This column is added before any DataSource is bound, so the columns generated from the
        ' data table come after it.
        Dim buttonMenu As DataGridViewRolloverCellColumn = New DataGridViewRolloverCellColumn()

        Me.DataGridView1.Columns.Add(buttonMenu)
        ' Selecting the root raises AfterSelect, which sets Actual_OU to Settings.ADRoot. The
        ' explicit refresh calls that follow then load the same data a second time.
        Me.TreeView1.SelectedNode = Me.TreeView1.Nodes(Settings.ADRoot)
        ActualizarContenedor(Settings.ADRoot)
        ActualizarInformacion(Settings.ADRoot)
    End Sub

    ''' <summary>
    ''' Central navigation handler. It runs for user clicks and also whenever code assigns a
    ''' different SelectedNode (Load, refresh, double-click on a container row).
    ''' </summary>
    Private Sub TreeView1_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
        Me.Cursor = Cursors.WaitCursor
        Dim nombre_ou As String

        nombre_ou = e.Node.Name
        ActualizarContenedor(nombre_ou)
        ActualizarInformacion(nombre_ou)
        Actual_OU = nombre_ou
        ' Children are loaded only on the first visit. A container that turns out to be empty
        ' keeps zero child nodes, so it is queried again on every visit.
        If (e.Node.Nodes.Count = 0) Then
            Me.crearArbol(nombre_ou, e.Node)
        End If
        Me.Cursor = Cursors.Default
    End Sub


    ''' <summary>
    ''' Same logic as the F5 handler and the refresh toolbar button: rebuild the tree when the root
    ''' is selected, otherwise reload only the grid and the label.
    ''' </summary>
    Private Sub ActualizarToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ActualizarToolStripMenuItem.Click
        Dim node As New TreeNode
        Dim nombre_ou As String
        node = TreeView1.SelectedNode
        If TreeView1.SelectedNode.Text = Settings.userDNSDomain Then
            TreeView1.Nodes.Clear()
            Me.TreeView1.Nodes.Add(Settings.ADRoot, Settings.userDNSDomain)
            Me.crearArbol(Settings.ADRoot, Me.TreeView1.Nodes(Settings.ADRoot))
            Me.TreeView1.SelectedNode = Me.TreeView1.Nodes(Settings.ADRoot)
        Else
            TreeView1.SelectedNode = node
            nombre_ou = node.Name
            ActualizarContenedor(nombre_ou)
            ActualizarInformacion(nombre_ou)
        End If
    End Sub

    ''' <summary>
    ''' Binds the grid to the DataTable that GenericClass.ContenedorDataTable builds for dname. The
    ''' row handlers in this class read the columns objectCategory, distinguishedName and HiddenName
    ''' by name, so the table is expected to supply all three.
    ''' </summary>
    Private Sub ActualizarContenedor(ByVal dname As String)
        Me.DataGridView1.DataSource = GenericClass.ContenedorDataTable(dname)


        ' HiddenName must exist as a column in the bound table. Otherwise Columns("HiddenName")
        ' returns Nothing and setting Visible throws.
        DataGridView1.Columns("HiddenName").Visible = False

        Me.DataGridView1.Refresh()


    End Sub

    Private Sub ActualizarInformacion(ByVal dname As String)
        ' The label shows the container's DN followed by whatever summary text
        ' GenericClass.InfoContenedor returns for it.
        Label1.Text = dname + " " + GenericClass.InfoContenedor(dname)
    End Sub


    ''' <summary>
    ''' Returns the first comma-separated part of cadena, in upper case, with "CN=" removed. For
    ''' example, "CN=Person,CN=Schema,DC=x" gives "PERSON". A string with no comma makes IndexOf
    ''' return -1, and Substring then throws. The comma position is found before the text is
    ''' upper-cased.
    ''' </summary>
    Function GetobjectCategory(ByVal cadena As String) As String
        Dim posicion As Integer
        posicion = cadena.IndexOf(",")
        Dim tamanyo As Integer
        tamanyo = cadena.Length
        cadena = cadena.ToUpper()
        cadena = cadena.Substring(0, posicion)

        cadena = cadena.Replace("CN=", "")

        Return cadena

    End Function



    ''' <summary>
    ''' The row comes from e.RowIndex and is selected first, so the menu actions, which read the
    ''' first selected cell, act on the clicked row. Categories other than PERSON, GROUP and
    ''' COMPUTER leave e.ContextMenuStrip unset, and those rows get no menu.
    ''' </summary>
    Private Sub DataGridView1_CellContextMenuStripNeeded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellContextMenuStripNeededEventArgs) Handles DataGridView1.CellContextMenuStripNeeded

        ' Header cells report a row index of -1, and they get no menu.
        If e.RowIndex < 0 Then
            Exit Sub
        End If
        DataGridView1.ClearSelection()
        DataGridView1.Rows(e.RowIndex).Selected = True
        Dim rowIndex As Integer = e.RowIndex
        ' The shared items are taken out before the previous menu is released, so they survive it.
        If strip IsNot Nothing Then
            strip.Items.Clear()
            strip.Dispose()
            strip = Nothing
        End If
        ' The category string decides which menu is built. Each branch compares it against the
        ' exact upper-case values PERSON, GROUP and COMPUTER.
        Dim objectClass As String = DataGridView1.Item("objectCategory", rowIndex).Value.ToString()
        Dim name As String = DataGridView1.Item("HiddenName", rowIndex).Value.ToString()
        If objectClass = "PERSON" Then

            ' Because the items are shared, a previous row may have left them disabled. This
            ' branch therefore sets them back to enabled before applying this row's own state.
            Enable.Enabled = True
            Disable.Enabled = True
            Movement.Enabled = True
            Rename.Enabled = True
            Delete.Enabled = True
            Unlock.Enabled = True
            strip = New ContextMenuStrip

            Movement.Text = "Mover"

            Delete.Text = "Eliminar"
            Properties.Text = "Propiedades"
            strip.Items.Add(Properties)
            strip.Items.Add(Movement)
            strip.Items.Add(Delete)

            Enable.Text = "Habilitar"
            Disable.Text = "Deshabilitar"
            strip.Items.Add(Enable)
            strip.Items.Add(Disable)

            Unlock.Text = "Desbloquear"
            strip.Items.Add(Unlock)

            PasswordChange.Text = "Reseteo Contraseña"
            strip.Items.Add(PasswordChange)

            Rename.Text = "Cambiar nombre"
            strip.Items.Add(Rename)

            Copy.Text = "Copiar"
            strip.Items.Add(Copy)


            ExchangeTasks.Text = "Tareas Exchange"
            strip.Items.Add(ExchangeTasks)
            e.ContextMenuStrip = strip
            ' Unlock stays enabled only when UserClass reports the account as locked.
            If UserClass.isUserlocked(GenericClass.GetlogonN(DataGridView1.Item("distinguishedName", rowIndex).Value.ToString())) = False Then
                Unlock.Enabled = False
            End If
            ' Enable starts off and Disable stays on; a disabled account swaps them. Exactly one
            ' of the two ends up enabled, and it is the one that makes sense for the current
            ' state.
            Enable.Enabled = False
            If (UserClass.isDisabled(GenericClass.GetlogonN(DataGridView1.Item("distinguishedName", rowIndex).Value.ToString()))) Then

                Enable.Enabled = True
                Disable.Enabled = False
            End If


            ' ConExchange was fixed at load time; this only turns the already-added item on or
            ' off.
            If ConExchange Then


                ExchangeTasks.Enabled = True
            Else
                ExchangeTasks.Enabled = False
            End If
        ElseIf objectClass = "GROUP" Then

            ' Group menus leave out Enable, Disable, Unlock and Password reset. Only Move, Rename,
            ' Delete and Exchange have their Enabled state set here.
            strip = New ContextMenuStrip

            Movement.Text = "Mover"

            Delete.Text = "Eliminar"
            Properties.Text = "Propiedades"
            strip.Items.Add(Properties)
            strip.Items.Add(Movement)
            strip.Items.Add(Delete)


            Rename.Text = "Cambiar nombre"
            strip.Items.Add(Rename)

            Copy.Text = "Copiar"
            strip.Items.Add(Copy)


            ExchangeTasks.Text = "Tareas Exchange"
            strip.Items.Add(ExchangeTasks)
            e.ContextMenuStrip = strip
            ' A group whose systemFlags property equals this exact string gets Move, Rename and
            ' Delete disabled. Any other value enables all three again.
            If groupClass.GetGroupProperty(GenericClass.GetlogonN(DataGridView1.Item("distinguishedName", rowIndex).Value.ToString()), "systemFlags") = "-1946157056" Then
                Movement.Enabled = False
                Rename.Enabled = False
                Delete.Enabled = False
            Else
                Movement.Enabled = True
                Rename.Enabled = True
                Delete.Enabled = True
            End If
            If ConExchange Then
                ExchangeTasks.Enabled = True
            Else
                ExchangeTasks.Enabled = False
            End If
        ElseIf objectClass = "COMPUTER" Then
            ' The computer menu has no Unlock, password reset or Exchange item. It does reset the
            ' shared Enable and Disable flags, just as the person branch does.
            Enable.Enabled = True
            Disable.Enabled = True
            Movement.Enabled = True
            Rename.Enabled = True
            Delete.Enabled = True
            strip = New ContextMenuStrip

            Movement.Text = "Mover"

            Delete.Text = "Eliminar"
            Properties.Text = "Propiedades"
            strip.Items.Add(Properties)
            strip.Items.Add(Movement)
            strip.Items.Add(Delete)

            Enable.Text = "Habilitar"
            Disable.Text = "Deshabilitar"
            strip.Items.Add(Enable)
            strip.Items.Add(Disable)


            Rename.Text = "Cambiar nombre"
            strip.Items.Add(Rename)

            Copy.Text = "Copiar"
            strip.Items.Add(Copy)


            e.ContextMenuStrip = strip

            Enable.Enabled = False
            ' Computers are checked with GenericClass.isDisabled, while persons use
            ' UserClass.isDisabled. The swap of Enable and Disable works the same way in both
            ' branches.
            If (GenericClass.isDisabled(GenericClass.GetlogonN(DataGridView1.Item("distinguishedName", rowIndex).Value.ToString()))) Then
                Enable.Enabled = True
                Disable.Enabled = False
            End If

        End If


    End Sub

    ' Mono's DataGridView never raises CellContextMenuStripNeeded: there a right click on a row
    ' shows the menu that handler builds.
    Private Sub DataGridView1_CellMouseClick(sender As Object, e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGridView1.CellMouseClick
        ' Type.GetType("Mono.Runtime") returns a type only when the program is running on Mono, so
        ' on .NET this handler does nothing and the normal event supplies the menu.
        If e.Button = MouseButtons.Right AndAlso e.RowIndex >= 0 AndAlso Type.GetType("Mono.Runtime") IsNot Nothing Then
            ' The handler is called directly with event args built from the clicked cell. It
            ' selects the row and may set args.ContextMenuStrip, which is Nothing for rows of
            ' other categories.
            Dim args As New DataGridViewCellContextMenuStripNeededEventArgs(e.ColumnIndex, e.RowIndex)
            DataGridView1_CellContextMenuStripNeeded(DataGridView1, args)
            If args.ContextMenuStrip IsNot Nothing Then args.ContextMenuStrip.Show(Cursor.Position)
        End If
    End Sub

    ''' <summary>
    ''' A click on the "Name" header sorts by the column just to its right rather than by Name
    ''' itself. This needs a column after Name; otherwise Columns.Item(e.ColumnIndex + 1) throws.
    ''' </summary>
    Private Sub dataGridView1_ColumnHeaderMouseClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGridView1.ColumnHeaderMouseClick
        If (DataGridView1.Columns.Item(e.ColumnIndex).Name = "Name") Then
            Dim nextColumn As System.Windows.Forms.DataGridViewColumn
            Dim sortColumn As System.Windows.Forms.DataGridViewColumn
            Dim sortDirection As System.ComponentModel.ListSortDirection

            nextColumn = DataGridView1.Columns.Item(e.ColumnIndex + 1)
            sortColumn = DataGridView1.SortedColumn

            ' The direction flips on each click: ascending becomes descending, and both a
            ' descending order and no sort at all become ascending. The first click therefore
            ' sorts ascending.
            If DataGridView1.SortOrder = System.Windows.Forms.SortOrder.Ascending Then
                sortDirection = System.ComponentModel.ListSortDirection.Descending

            Else
                sortDirection = System.ComponentModel.ListSortDirection.Ascending
            End If

            DataGridView1.Sort(nextColumn, sortDirection)
            ' The sort glyph is set by hand on the sorted column so the header arrow matches the
            ' chosen direction.
            If (sortDirection = System.ComponentModel.ListSortDirection.Ascending) Then
                nextColumn.HeaderCell.SortGlyphDirection = System.Windows.Forms.SortOrder.Ascending

            Else
                nextColumn.HeaderCell.SortGlyphDirection = System.Windows.Forms.SortOrder.Descending
            End If

        End If
    End Sub

    ''' <summary>
    ''' Finds the direct child of Tree whose key is dnNode, using the keys set by crearArbol. A key
    ''' that is not among the children makes IndexOfKey return -1, and the indexer then throws.
    ''' </summary>
    Public Function GetNode(ByVal dnNode As String, ByVal Tree As TreeNode) As TreeNode
        Return Tree.Nodes(Tree.Nodes.IndexOfKey(dnNode))
    End Function


    ''' <summary>
    ''' Creation is refused at the domain root; anywhere else a NuevoUsuario window opens for the
    ''' current container.
    ''' </summary>
    Private Sub NewUserStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewUserStripButton.Click


        If (Actual_OU = Settings.ADRoot) Then
            MsgBox("No se puede crear en la raíz")
        Else
            Dim NewUser As New NuevoUsuario
            NewUser.DN_OU = Actual_OU
            ' Show is modeless and returns at once, so the refresh below runs while the new window
            ' is still open. Because the window is owned, this form cannot close until it is
            ' hidden.
            NewUser.Show(Me)
            ActualizarContenedor(Actual_OU)

        End If
    End Sub

    ''' <summary>
    ''' Menu-item twin of the new-user toolbar button: same root check and the same modeless
    ''' creation window.
    ''' </summary>
    Private Sub UsuarioToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UsuarioToolStripMenuItem.Click
        If (Actual_OU = Settings.ADRoot) Then
            MsgBox("No se puede crear en la raíz")
        Else
            Dim NewUser As New NuevoUsuario
            NewUser.DN_OU = Actual_OU
            NewUser.Show(Me)
            ActualizarContenedor(Actual_OU)

        End If
    End Sub

    ''' <summary>
    ''' Buscador is shown through its default instance, owned by this form, so an open search window
    ''' also blocks closing.
    ''' </summary>
    Private Sub SearchToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchToolStripButton.Click
        Buscador.Show(Me)
    End Sub

    ''' <summary>
    ''' Same pattern as user creation, opening NuevoGrupo with the current container as DN_OU.
    ''' </summary>
    Private Sub NewGroupToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewGroupToolStripButton.Click

        If (Actual_OU = Settings.ADRoot) Then
            MsgBox("No se puede crear en la raíz")
        Else
            Dim NewGroup As New NuevoGrupo
            NewGroup.DN_OU = Actual_OU
            NewGroup.Show(Me)
            ActualizarContenedor(Actual_OU)

        End If


    End Sub

    ''' <summary>
    ''' Menu-item twin of the new-group toolbar button.
    ''' </summary>
    Private Sub GrupoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GrupoToolStripMenuItem.Click
        If (Actual_OU = Settings.ADRoot) Then
            MsgBox("No se puede crear en la raíz")
        Else
            Dim NewGroup As New NuevoGrupo
            NewGroup.DN_OU = Actual_OU
            NewGroup.Show(Me)
            ActualizarContenedor(Actual_OU)

        End If
    End Sub

    ''' <summary>
    ''' Every row action starts from SelectedCells(0). It depends on the context-menu handler having
    ''' selected exactly the clicked row.
    ''' </summary>
    Private Sub Movement_Click(sender As Object, e As System.EventArgs) Handles Movement.Click
        Dim rowIndex As Integer = DataGridView1.SelectedCells(0).RowIndex
        Dim objectClass As String = DataGridView1.Item("objectCategory", rowIndex).Value.ToString()
        If (objectClass = "PERSON") Or (objectClass = "GROUP") Or (objectClass = "COMPUTER") Then
            ' This local nombre hides the field of the same name for the rest of the block.
            Dim nombre As String
            nombre = GenericClass.GetlogonN(DataGridView1.Item("distinguishedName", rowIndex).Value.ToString())
            Mover.LoadObject(nombre)
            ' The modal Mover dialog blocks until it closes, so the refresh afterwards shows the
            ' result of the move.
            Mover.ShowDialog()
            ActualizarContenedor(Actual_OU)
        End If

    End Sub
    Private Sub Delete_Click(sender As Object, e As System.EventArgs) Handles Delete.Click
        Dim rowIndex As Integer = DataGridView1.SelectedCells(0).RowIndex
        Dim objectClass As String = DataGridView1.Item("objectCategory", rowIndex).Value.ToString()
        If (objectClass = "PERSON") Or (objectClass = "GROUP") Or (objectClass = "COMPUTER") Then
            Dim nombre As String
            Dim nombre_simple As String
            nombre = GenericClass.GetlogonN(DataGridView1.Item("distinguishedName", rowIndex).Value.ToString())
            nombre_simple = GenericClass.GetName(DataGridView1.Item("distinguishedName", rowIndex).Value.ToString())
            ' Persons and computers must already be disabled before they can be deleted; groups go
            ' straight to the confirmation dialog.
            If (objectClass = "PERSON") Or (objectClass = "COMPUTER") Then
                If (GenericClass.isDisabled(nombre) = False) Then

                    MsgBox("Para poder eliminar " + nombre_simple + " debe estar deshabilitado")

                Else

                    ' EliminarAviso receives the display name, the category, the logon name and
                    ' the current container, then runs modally. The grid and the label are
                    ' refreshed only after it closes.
                    EliminarAviso.loadObject(nombre_simple, objectClass, nombre, Actual_OU)
                    EliminarAviso.ShowDialog()

                    ActualizarContenedor(Actual_OU)
                    ActualizarInformacion(Actual_OU)
                End If
            ElseIf objectClass = "GROUP" Then

                EliminarAviso.loadObject(nombre_simple, objectClass, nombre, Actual_OU)
                EliminarAviso.ShowDialog()
                ActualizarContenedor(Actual_OU)
                ActualizarInformacion(Actual_OU)

            End If

        End If
    End Sub

    ''' <summary>
    ''' Menu-item twin of the new-computer toolbar button, opening NuevoEquipo for the current
    ''' container.
    ''' </summary>
    Private Sub EquipoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EquipoToolStripMenuItem.Click
        If (Actual_OU = Settings.ADRoot) Then
            MsgBox("No se puede crear en la raíz")
        Else
            Dim NewComputer As New NuevoEquipo
            NewComputer.DN_OU = Actual_OU
            NewComputer.Show(Me)
            ActualizarContenedor(Actual_OU)

        End If
    End Sub
    ''' <summary>
    ''' Opens the property window that matches the category. The windows are modeless and owned, and
    ''' the wait cursor covers only loading the object, not the time the window stays open.
    ''' </summary>
    Private Sub Properties_Click(sender As Object, e As System.EventArgs) Handles Properties.Click
        Dim rowIndex As Integer = DataGridView1.SelectedCells(0).RowIndex
        Dim objectClass As String = DataGridView1.Item("objectCategory", rowIndex).Value.ToString()
        Dim logonn As String
        logonn = GenericClass.GetlogonN(DataGridView1.Item("distinguishedName", rowIndex).Value.ToString())
        If objectClass = "PERSON" Then
            Me.Cursor = Cursors.WaitCursor
            Dim Propiedades As New UserProperties
            Propiedades.LoadUser(logonn)
            Propiedades.Show(Me)
            Me.Cursor = Cursors.Default
        ElseIf objectClass = "GROUP" Then
            Me.Cursor = Cursors.WaitCursor
            Dim Propiedades As New PropiedadesGrupo
            Propiedades.LoadGroup(logonn)
            Propiedades.Show(Me)
            Me.Cursor = Cursors.Default
        ElseIf objectClass = "COMPUTER" Then
            Me.Cursor = Cursors.WaitCursor
            Dim Propiedades As New PropiedadesEquipo
            Propiedades.LoadComputer(logonn)
            Propiedades.Show(Me)
            Me.Cursor = Cursors.Default
        End If
    End Sub


    ''' <summary>
    ''' Builds a text log of the attempt and appends it through GenericClass.Log under the
    ''' application folder's Log path. Any other category logs only the header line.
    ''' </summary>
    Private Sub Enable_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Enable.Click
        Try

            Dim text As String
            text = "-------Habilitar-------"
            Dim rowIndex As Integer = DataGridView1.SelectedCells(0).RowIndex
            Dim objectClass As String = DataGridView1.Item("objectCategory", rowIndex).Value.ToString()
            If (objectClass = "PERSON") Or (objectClass = "COMPUTER") Then
                Dim logonn As String
                logonn = GenericClass.GetlogonN(DataGridView1.Item("distinguishedName", rowIndex).Value.ToString())
                text = text + vbNewLine + "Habilitar: " + logonn + " tipo: " + objectClass
                text = text + vbNewLine + "Habilitar..."
                ' Exception filters are tried in order. The first one picks a specific message
                ' when the logon name is empty; the plain Catch covers everything else.
                Try
                    GenericClass.EnableAccount(logonn)
                Catch ex As Exception When logonn = ""
                    MsgBox("Error al habilitar la cuenta, el nombre de login del objeto a habilitar no puede ser vacío " + ex.Message)
                    text = text + vbNewLine + "Error: al habilitar la cuenta, el nombre de login del objeto a habilitar no puede ser vacío " + ex.Message
                Catch ex As Exception
                    MsgBox("Error al habilitar la cuenta " + ex.Message)
                    text = text + vbNewLine + "Error: al habilitar la cuenta " + ex.Message
                End Try
                ActualizarContenedor(Actual_OU)
                text = text + vbNewLine + "Habilitado"

            End If

            GenericClass.Log(My.Application.Info.DirectoryPath + "\Log", text, False, MessageBoxIcon.Information)

        Catch ex As Exception
            GenericClass.Log(My.Application.Info.DirectoryPath + "\Log", String.Format("Error  – ‘{0}’", ex.Message), False, MessageBoxIcon.Information)
            End
        End Try


    End Sub


    ''' <summary>
    ''' Persons are renamed through their own NuevoNombreUsuario dialog. Groups and computers use
    ''' NuevoNombre, and the new name arrives in the field nombre.
    ''' </summary>
    Private Sub Rename_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Rename.Click
        Try

            Dim text As String
            text = "-------Renombrar-------"
            Dim rowIndex As Integer = DataGridView1.SelectedCells(0).RowIndex
            Dim objectClass As String = DataGridView1.Item("objectCategory", rowIndex).Value.ToString()
            Dim logonn As String
            logonn = GenericClass.GetlogonN(DataGridView1.Item("distinguishedName", rowIndex).Value.ToString())

            If (objectClass = "PERSON") Then
                NuevoNombreUsuario.LoadUser(logonn)
                NuevoNombreUsuario.ShowDialog()
                ActualizarContenedor(Actual_OU)
            ElseIf (objectClass = "GROUP") Or (objectClass = "COMPUTER") Then
                ' Clearing nombre first means that an empty value after the dialog closes is read
                ' as "no new name given", and the rename is skipped without logging any detail.
                nombre = ""
                NuevoNombre.loadtipo(objectClass)
                NuevoNombre.ShowDialog()

                If nombre <> "" Then
                    ' A name identical to the current logon name is rejected before any directory
                    ' call is made.
                    If (nombre = logonn) Then
                        MsgBox("El nombre que se quiere asignar es el mismo que ya tiene el objeto")
                    Else

                        text = text + vbNewLine + "Renombrar: " + logonn + " tipo: " + objectClass

                        text = text + vbNewLine + "Por el nombre: " + nombre
                        text = text + vbNewLine + "Renombrar..."
                        ' As in Enable_Click, the When filters choose the first matching message,
                        ' and the final Catch covers every other failure.
                        Try
                            GenericClass.Rename(logonn, nombre, objectClass)
                        Catch ex As Exception When logonn = ""
                            MsgBox("Error al cambiar el nombre al objeto, el nombre de login del objeto no puede ser vacío " + ex.Message)
                            text = text + vbNewLine + "Error: al cambiar el nombre al objeto, el nombre de login del objeto no puede ser vacío " + ex.Message
                        Catch ex As Exception When nombre = ""
                            MsgBox("Error al cambiar el nombre al objeto, el nuevo nombre a asignarle al objeto no puede ser vacío " + ex.Message)
                            text = text + vbNewLine + "Error: al cambiar el nombre al objeto, el nuevo nombre a asignarle al objeto no puede ser vacío " + ex.Message
                        Catch ex As Exception When objectClass = ""
                            MsgBox("Error al cambiar el nombre al objeto, el tipo del objeto no puede ser vacío " + ex.Message)
                            text = text + vbNewLine + "Error: al cambiar el nombre al objeto, el tipo del objeto no puede ser vacío " + ex.Message
                        Catch ex As Exception
                            MsgBox("Error al cambiar el nombre al objeto " + ex.Message)
                            text = text + vbNewLine + "Error: al cambiar el nombre al objeto " + ex.Message
                        End Try
                        ActualizarContenedor(Actual_OU)
                        text = text + vbNewLine + "Renombrado"
                    End If
                End If
            End If

            GenericClass.Log(My.Application.Info.DirectoryPath + "\Log", text, False, MessageBoxIcon.Information)
        Catch ex As Exception
            GenericClass.Log(My.Application.Info.DirectoryPath + "\Log", String.Format("Error  – ‘{0}’", ex.Message), False, MessageBoxIcon.Information)
            End
        End Try
    End Sub

    ''' <summary>
    ''' Mirror of Enable_Click that calls GenericClass.DisableAccount. It uses the same log format,
    ''' the same exception filters and the same End on outer failure.
    ''' </summary>
    Private Sub Disable_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Disable.Click

        Try
            Dim text As String
            text = "-------Habilitar-------"
            Dim rowIndex As Integer = DataGridView1.SelectedCells(0).RowIndex
            Dim objectClass As String = DataGridView1.Item("objectCategory", rowIndex).Value.ToString()


            If (objectClass = "PERSON") Or (objectClass = "COMPUTER") Then
                Dim logonn As String
                logonn = GenericClass.GetlogonN(DataGridView1.Item("distinguishedName", rowIndex).Value.ToString())
                text = text + vbNewLine + "Deshabilitar: " + logonn + " tipo: " + objectClass

                text = text + vbNewLine + "Desabilitar..."
                Try
                    GenericClass.DisableAccount(logonn)
                Catch ex As Exception When logonn = ""
                    MsgBox("Error al deshabilitar la cuenta, el nombre de login del objeto a deshabilitar no puede ser vacío " + ex.Message)
                    text = text + vbNewLine + "Error: al deshabilitar la cuenta, el nombre de login del objeto a deshabilitar no puede ser vacío " + ex.Message
                Catch ex As Exception
                    MsgBox("Error al deshabilitar la cuenta " + ex.Message)
                    text = text + vbNewLine + "Error: al deshabilitar la cuenta " + ex.Message
                End Try
                ActualizarContenedor(Actual_OU)
                text = text + vbNewLine + "Desabilitado"
            End If

            GenericClass.Log(My.Application.Info.DirectoryPath + "\Log", text, False, MessageBoxIcon.Information)
        Catch ex As Exception
            GenericClass.Log(My.Application.Info.DirectoryPath + "\Log", String.Format("Error  – ‘{0}’", ex.Message), False, MessageBoxIcon.Information)
            End
        End Try
    End Sub
    ''' <summary>
    ''' Unlocks persons only, through UserClass.UnlockUser, and logs the attempt the same way as the
    ''' enable and disable actions.
    ''' </summary>
    Private Sub Unlock_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Unlock.Click
        Try
            Dim rowIndex As Integer
            Dim text As String
            text = "-------Desbloquear-------"
            rowIndex = DataGridView1.SelectedCells(0).RowIndex
            Dim objectClass As String = DataGridView1.Item("objectCategory", rowIndex).Value.ToString()
            If (objectClass = "PERSON") Then
                Dim logonn As String
                logonn = GenericClass.GetlogonN(DataGridView1.Item("distinguishedName", rowIndex).Value.ToString())
                text = text + vbNewLine + "Desbloquear: " + logonn
                text = text + vbNewLine + "Desbloquear..."
                Try
                    UserClass.UnlockUser(logonn)
                Catch ex As Exception When logonn = ""
                    MsgBox("Error al desbloquear el usuario, el nombre de login del ususario no puede ser vacío " + ex.Message)
                    text = text + vbNewLine + "Error: al desbloquear el usuario, el nombre de login del ususario no puede ser vacío " + ex.Message
                Catch ex As Exception
                    MsgBox("Error al desbloquear el usuario " + ex.Message)
                    text = text + vbNewLine + "Error: al desbloquear el usuario " + ex.Message
                End Try


                ActualizarContenedor(Actual_OU)
                text = text + vbNewLine + "Desbloqueado"
            End If
            GenericClass.Log(My.Application.Info.DirectoryPath + "\Log", text, False, MessageBoxIcon.Information)
        Catch ex As Exception
            GenericClass.Log(My.Application.Info.DirectoryPath + "\Log", String.Format("Error  – ‘{0}’", ex.Message), False, MessageBoxIcon.Information)
            End
        End Try

    End Sub

    ''' <summary>
    ''' The ResetPassword default instance is loaded with the logon name and run modally. The grid
    ''' is refreshed after the dialog closes.
    ''' </summary>
    Private Sub PasswordChange_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PasswordChange.Click
        Dim rowIndex As Integer = DataGridView1.SelectedCells(0).RowIndex
        Dim objectClass As String = DataGridView1.Item("objectCategory", rowIndex).Value.ToString()
        If (objectClass = "PERSON") Or (objectClass = "COMPUTER") Then
            Dim logonn As String
            logonn = GenericClass.GetlogonN(DataGridView1.Item("distinguishedName", rowIndex).Value.ToString())
            ResetPassword.loadU(logonn)
            ResetPassword.ShowDialog()
            ActualizarContenedor(Actual_OU)


        End If
    End Sub

    ''' <summary>
    ''' Toolbar twin of the F5 and Actualizar refresh logic.
    ''' </summary>
    Private Sub RefreshToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RefreshToolStripButton.Click
        Dim node As New TreeNode
        Dim nombre_ou As String
        node = TreeView1.SelectedNode
        If TreeView1.SelectedNode.Text = Settings.userDNSDomain Then
            TreeView1.Nodes.Clear()
            Me.TreeView1.Nodes.Add(Settings.ADRoot, Settings.userDNSDomain)
            Me.crearArbol(Settings.ADRoot, Me.TreeView1.Nodes(Settings.ADRoot))
            Me.TreeView1.SelectedNode = Me.TreeView1.Nodes(Settings.ADRoot)
        Else
            TreeView1.SelectedNode = node
            nombre_ou = node.Name
            ActualizarContenedor(nombre_ou)
            ActualizarInformacion(nombre_ou)
        End If
    End Sub

    ''' <summary>
    ''' Exchange tasks are refused for disabled accounts; for groups the same
    ''' GenericClass.isDisabled check is applied to the group's logon name.
    ''' </summary>
    Private Sub ExchangeTasks_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExchangeTasks.Click
        Dim rowIndex As Integer = DataGridView1.SelectedCells(0).RowIndex
        Dim objectClass As String = DataGridView1.Item("objectCategory", rowIndex).Value.ToString()
        Dim name As String = DataGridView1.Item("HiddenName", rowIndex).Value.ToString()
        If (objectClass = "PERSON") Or (objectClass = "GROUP") Then
            If (GenericClass.isDisabled(GenericClass.GetlogonN(DataGridView1.Item("distinguishedName", rowIndex).Value.ToString()))) Then
                MsgBox("No se pueden realizar tareas relacionadas con Exchange cuando el usuario está deshabilitado")
            Else
                Dim logonn As String
                logonn = GenericClass.GetlogonN(DataGridView1.Item("distinguishedName", rowIndex).Value.ToString())
                Me.Cursor = Cursors.WaitCursor
                ' TareasExch is told whether the target is a PERSON or a GROUP. The wait cursor
                ' stays on for as long as the modal dialog is open.
                TareasExch.LoadUser(logonn, objectClass)
                TareasExch.ShowDialog()
                ActualizarContenedor(Actual_OU)
                Me.Cursor = Cursors.Default

            End If


        End If
    End Sub

    ''' <summary>
    ''' Toolbar twin of EquipoToolStripMenuItem_Click.
    ''' </summary>
    Private Sub NewCompToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewCompToolStripButton.Click

        If (Actual_OU = Settings.ADRoot) Then
            MsgBox("No se puede crear en la raíz")
        Else
            Dim NewComputer As New NuevoEquipo
            NewComputer.DN_OU = Actual_OU
            NewComputer.Show(Me)
            ActualizarContenedor(Actual_OU)

        End If
    End Sub

    ''' <summary>
    ''' Copies the row's object into the current container through the copier for its category, then
    ''' reloads the grid so the copy appears.
    ''' </summary>
    Private Sub Copy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Copy.Click
        Dim rowIndex As Integer = DataGridView1.SelectedCells(0).RowIndex
        Dim objectClass As String = DataGridView1.Item("objectCategory", rowIndex).Value.ToString()
        Dim name As String = DataGridView1.Item("HiddenName", rowIndex).Value.ToString()
        If objectClass = "PERSON" Then
            Me.Cursor = Cursors.WaitCursor
            UserClass.CopyUser(GenericClass.GetlogonN(DataGridView1.Item("distinguishedName", rowIndex).Value.ToString()), Actual_OU)
            ActualizarContenedor(Actual_OU)
            Me.Cursor = Cursors.Default
        ElseIf objectClass = "GROUP" Then
            Me.Cursor = Cursors.WaitCursor
            groupClass.CopyGroup(GenericClass.GetlogonN(DataGridView1.Item("distinguishedName", rowIndex).Value.ToString()), Actual_OU)
            ActualizarContenedor(Actual_OU)
            Me.Cursor = Cursors.Default
        ElseIf objectClass = "COMPUTER" Then
            Me.Cursor = Cursors.WaitCursor
            GenericClass.CopyComputer(GenericClass.GetlogonN(DataGridView1.Item("distinguishedName", rowIndex).Value.ToString()), Actual_OU)
            ActualizarContenedor(Actual_OU)
            Me.Cursor = Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' Double-clicking a container-like row moves down into it; a person, group or computer row
    ''' opens its property window instead.
    ''' </summary>
    Private Sub DataGridView1_CellDoubleClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellDoubleClick
        If e.RowIndex < 0 Then
            Exit Sub
        End If
        Dim dnthis As String
        dnthis = DataGridView1.Item("distinguishedName", e.RowIndex).Value.ToString()
        If (DataGridView1.Item("objectCategory", e.RowIndex).Value.ToString() = "CONTAINER") Or (DataGridView1.Item("objectCategory", e.RowIndex).Value.ToString() = "ORGANIZATIONAL-UNIT") Or (DataGridView1.Item("objectCategory", e.RowIndex).Value.ToString() = "BUILTIN-DOMAIN") Then

            Me.Cursor = Cursors.WaitCursor
            ' The grid lists the children of the selected tree node, and those children were added
            ' when the node was first selected. GetNode can therefore find the row's DN among
            ' them, and selecting that node raises AfterSelect, which reloads everything for it.
            Me.TreeView1.SelectedNode = GetNode(dnthis, Me.TreeView1.SelectedNode)
            Me.Cursor = Cursors.Default
        ElseIf (DataGridView1.Item("objectCategory", e.RowIndex).Value.ToString() = "PERSON") Then
            Dim logonn As String
            ' Each category uses its own logon-name getter here, while the context-menu actions
            ' all use GenericClass.GetlogonN.
            logonn = UserClass.GetUserlogonN(DataGridView1.Item("distinguishedName", e.RowIndex).Value.ToString())
            Me.Cursor = Cursors.WaitCursor
            Dim Propiedades As New UserProperties
            Propiedades.LoadUser(logonn)
            Propiedades.Show(Me)
            Me.Cursor = Cursors.Default
        ElseIf (DataGridView1.Item("objectCategory", e.RowIndex).Value.ToString() = "GROUP") Then
            Dim logonn As String
            logonn = groupClass.GetGrouplogonN(DataGridView1.Item("distinguishedName", e.RowIndex).Value.ToString())
            Me.Cursor = Cursors.WaitCursor
            Dim Propiedades As New PropiedadesGrupo
            Propiedades.LoadGroup(logonn)
            Propiedades.Show(Me)
            Me.Cursor = Cursors.Default
        ElseIf (DataGridView1.Item("objectCategory", e.RowIndex).Value.ToString() = "COMPUTER") Then
            Dim logonn As String
            logonn = GenericClass.GetComputerlogonN(DataGridView1.Item("distinguishedName", e.RowIndex).Value.ToString())
            Me.Cursor = Cursors.WaitCursor
            Dim Propiedades As New PropiedadesEquipo
            Propiedades.LoadComputer(logonn)
            Propiedades.Show(Me)
            Me.Cursor = Cursors.Default

        End If

    End Sub
End Class
