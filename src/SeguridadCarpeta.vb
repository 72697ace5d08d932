Public Class SeguridadCarpeta
    ''' <summary>
    ''' State of one permission row for one account. allow and deny hold the ticks, and fijoA and
    ''' fijoD come from the third and fourth values GetPermission returns. A set fijo flag draws
    ''' that cell dark gray, and UsersView_MouseUp ignores a click on a dark gray cell.
    ''' </summary>
    Private Structure allowDeny
        Dim allow As Boolean
        Dim deny As Boolean
        Dim fijoA As Boolean
        Dim fijoD As Boolean
    End Structure
    ''' <summary>
    ''' Cached state of one account. perms holds six allowDeny entries indexed like the UsersView
    ''' rows, and usuario is the account text as shown in UsersListView, which is what lookups match
    ''' on. modificado marks entries whose grid was clicked since they were read or last applied;
    ''' only these are compared with the folder in the modify phase of Apply and Accept.
    ''' </summary>
    Private Structure Permissions
        Dim perms() As allowDeny
        Dim usuario As String
        Dim modificado As Boolean
    End Structure
    ''' <summary>
    ''' Result of WhichCell: Row is the UsersView item index and Col is the one-based column, with 0
    ''' meaning the point lies right of every column.
    ''' </summary>
    Private Structure MyCell
        Dim Row As Integer
        Dim Col As Integer
    End Structure
    ''' <summary>
    ''' Folder path set through LoadCarpeta and passed to every WMIClass call; Load needs it set
    ''' before it runs, since it splits the path for the title.
    ''' </summary>
    Private carpeta As String
    ''' <summary>
    ''' Account name that AddPButton_Click reads after the Añadir dialog closes; an empty value is
    ''' treated as nothing chosen. In this class it is assigned only in LoadObjeto.
    ''' </summary>
    Private Objeto As String
    Private UsuarioToGrant As String
    ''' <summary>
    ''' Names queued by RemovePButton_Click; the remove phase of Apply and Accept calls
    ''' RemoveAllPermissions for each of them.
    ''' </summary>
    Private UsersToRemove As New List(Of String)
    ''' <summary>
    ''' True while Load builds the form, so that UsersListView_SelectedIndexChanged and
    ''' UsersView_MouseUp ignore events raised during setup.
    ''' </summary>
    Private primero As Boolean
    ''' <summary>
    ''' One flag per UsersView row, set by UsersView_MouseUp when it ticks a cell and cleared when
    ''' it clears one.
    ''' </summary>
    Private bOWCheck() As Boolean
    ''' <summary>
    ''' Editable cache, with one entry per account read or added, searched by name. An entry is
    ''' moved to the end whenever its modificado flag changes, so indexes here do not follow the
    ''' order of UsersListView.
    ''' </summary>
    Private TodosPermisos As New List(Of Permissions)
    Private seleccionado As Integer = 0
    ''' <summary>
    ''' usersremove is set by RemovePButton_Click, usersadd by AddPButton_Click and permisChange by
    ''' any UsersView click. Each one gates one phase of Apply and Accept, and both Load and Apply
    ''' reset all three.
    ''' </summary>
    Private usersremove As Boolean = False
    Private usersadd As Boolean = False
    Private permisChange As Boolean = False

    Friend Sub LoadCarpeta(ByVal folder As String)
        carpeta = folder
    End Sub

    Friend Sub LoadObjeto(ByVal obje As String)
        Objeto = obje
    End Sub

    ''' <summary>
    ''' ListView.Clear drops columns as well as items. If this form is loaded again, the Columns.Add
    ''' calls in Load therefore build the grid from scratch rather than adding second copies.
    ''' </summary>
    Private Sub SeguridadCarpeta_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        UsersListView.Clear()
        UsersView.Clear()
        TodosPermisos.Clear()
    End Sub

    ''' <summary>
    ''' Builds both lists, caches and shows the first account's state, and leaves Accept and Apply
    ''' disabled until something changes. If the list of accounts cannot be read, the form closes.
    ''' If one permission cannot be read, Load shows a message, logs it and leaves that row
    ''' unticked.
    ''' </summary>
    Private Sub SeguridadCarpeta_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim lista As IList(Of String)
        Dim pasos As String
        Dim error1 As Boolean = False
        ' Keeps the selection and click handlers idle while the lists are filled below.
        primero = True
        UsersListView.ShowItemToolTips = True
        UsersListView.View = View.Details
        UsersListView.Columns.Add("", 290, HorizontalAlignment.Left)
        ' The title uses the text after the last backslash: for D:\a\b it shows b, and a path that
        ' ends in a backslash gives an empty name.
        Dim parts() = carpeta.Split("\")
        Me.Text = "Seguridad carpeta " & parts(parts.Count() - 1)
        Try
            ' If getElementsP throws, the form is closed and Load stops before it touches the
            ' grid.
            lista = WMIClass.getElementsP(carpeta)
        Catch ex As Exception
            MsgBox("Error al obtener los objetos que poseen permisos sobre la carpeta " & ex.Message)
            error1 = True
            Me.Close()
            Exit Sub
        End Try
        ' Shows the part of each name after the first backslash, so ab\cd is listed as cd, and a
        ' name without a backslash is shown whole. Apply and Accept compare against the part after
        ' the last backslash, and the two agree whenever a name has at most one backslash.
        For i = 0 To lista.Count - 1
            Dim lvi As ListViewItem
            Dim line() As String = lista(i).Split("\")
            If line.Count() > 1 Then
                lvi = New ListViewItem(line(1))
            Else
                lvi = New ListViewItem(line(0))
            End If
            UsersListView.Items.Add(lvi)
        Next
        ' Sorting before the grid is read makes Items(0), the account cached below, the first name
        ' in alphabetical order.
        UsersListView.Sorting = SortOrder.Ascending
        UsersListView.Sort()
        ' In Wingdings, Chr(168) and Chr(254) draw as the empty box and the tick. Every handler
        ' here reads these characters back from the cell text to tell a cell's state.
        Dim myFont As New Font("Wingdings", 12, FontStyle.Regular)
        UsersView.Columns.Add("Permiso", 190, HorizontalAlignment.Left)
        UsersView.Columns.Add("Allow", 50, HorizontalAlignment.Center)
        UsersView.Columns.Add("Deny", 50, HorizontalAlignment.Center)
        ' Row order matters. The name in row k is the permission that GetPermission, AddPermission
        ' and RemovePermission receive for that row, and the cascades in UsersView_MouseUp refer
        ' to rows by index, from 0 (Control total) to 5 (Escribir).
        Dim items(5) As String
        items(0) = "Control total"
        items(1) = "Modificar"
        items(2) = "Lectura y ejecución"
        items(3) = "Mostrar el contenido de la carpeta"
        items(4) = "Leer"
        items(5) = "Escribir"
        With UsersView
            Dim i As Integer
            For i = 0 To 5
                .Items.Add(items(i))
                ' Without this setting, sub-items take the item's style, and the per-cell font and
                ' colors set here and in the other handlers would not show.
                .Items(i).UseItemStyleForSubItems = False
                .Items(i).SubItems.Add(Chr(168))
                .Items(i).SubItems.Add(Chr(168))
                .Items(i).SubItems(1).ForeColor = Color.Black
                .Items(i).SubItems(1).Font = myFont
                .Items(i).SubItems(2).ForeColor = Color.Black
                .Items(i).SubItems(2).Font = myFont
                ' ReDim without Preserve allocates a new array on each pass; the last pass leaves
                ' six entries, indexes 0 to 5, all False.
                ReDim bOWCheck(i)
            Next
        End With
        ' Reads the first account's six rows. values(0) and values(1) are the allow and deny
        ' state, and values(2) and values(3) are the flags that draw a cell dark gray.
        Dim allows(5) As allowDeny
        For j = 0 To 5
            Try
                Dim values() As Boolean = WMIClass.GetPermission(carpeta, UsersListView.Items(0).Text, UsersView.Items(j).SubItems.Item(0).Text)
                allows(j).fijoA = values(2)
                allows(j).fijoD = values(3)
                If values(0) Then
                    allows(j).allow = True
                Else
                    allows(j).allow = False
                End If
                If values(1) Then
                    allows(j).deny = True
                Else
                    allows(j).deny = False
                End If
            Catch ex As Exception
                MsgBox("Error al obtener el permiso " & UsersView.Items(j).SubItems(0).Text & " para el objeto " & UsersListView.Items(0).Text & " sobre la carpeta " & ex.Message)
                ' pasos starts as Nothing, which VB string concatenation treats as empty. It is
                ' written to the log only when error1 shows that some read failed.
                pasos += vbNewLine & "Error al obtener el permiso " & UsersView.Items(j).SubItems(0).Text & " para el objeto " & UsersListView.Items(0).Text & " sobre la carpeta " & carpeta & ex.Message
                error1 = True
            End Try
        Next
        ' Cached as unmodified, so the modify phase leaves this account alone until a grid click
        ' marks it.
        Dim perms As Permissions
        perms.perms = allows
        perms.usuario = UsersListView.Items(0).Text
        perms.modificado = False
        TodosPermisos.Add(perms)
        If TodosPermisos.Count <> 0 Then
            UGNameLabel.Text = TodosPermisos.Item(0).usuario
            ' Draws each cell from the cache. A set cell shows a tick, in dark gray when its fijo
            ' flag is also set and black otherwise; an unset cell is always a black empty box. The
            ' same drawing recurs in the selection and remove handlers.
            For i = 0 To 5
                If TodosPermisos.Item(0).perms(i).allow Then
                    UsersView.Items.Item(i).SubItems.Item(1).Text = Chr(254)
                    If TodosPermisos.Item(0).perms(i).fijoA Then
                        UsersView.Items.Item(i).SubItems(1).ForeColor = Color.DarkGray
                    Else
                        UsersView.Items.Item(i).SubItems(1).ForeColor = Color.Black
                    End If
                Else
                    UsersView.Items.Item(i).SubItems(1).ForeColor = Color.Black
                    UsersView.Items.Item(i).SubItems.Item(1).Text = Chr(168)
                End If
                If TodosPermisos.Item(0).perms(i).deny Then
                    UsersView.Items.Item(i).SubItems.Item(2).Text = Chr(254)
                    If TodosPermisos.Item(0).perms(i).fijoD Then
                        UsersView.Items.Item(i).SubItems(2).ForeColor = Color.DarkGray
                    Else
                        UsersView.Items.Item(i).SubItems(2).ForeColor = Color.Black
                    End If
                Else
                    UsersView.Items.Item(i).SubItems(2).ForeColor = Color.Black
                    UsersView.Items.Item(i).SubItems.Item(2).Text = Chr(168)
                End If
            Next
        End If
        ' Setup is done. Clearing the flags here means that events fired during setup do not count
        ' as edits.
        primero = False
        usersremove = False
        usersadd = False
        permisChange = False
        If error1 Then
            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", pasos, False, MessageBoxIcon.Information)
        End If
        ' Nothing has changed yet, so only Cancel is available.
        AcceptButton.Enabled = False
        ApplyButton.Enabled = False
        CancelButton.Enabled = True
    End Sub

    ''' <summary>
    ''' Switches the grid to the selected account. An account seen before is drawn from its cache
    ''' entry, so its unsaved edits remain. An unseen account is read through GetPermission, cached
    ''' unmodified and then drawn. When the selection becomes empty the loop body never runs, and
    ''' the grid keeps showing the previous account.
    ''' </summary>
    Private Sub UsersListView_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles UsersListView.SelectedIndexChanged
        If Not primero Then
            Me.Cursor = Cursors.WaitCursor
            Dim SelectedItemsC As ListView.SelectedListViewItemCollection = UsersListView.SelectedItems
            For Each listviewitem1 As ListViewItem In SelectedItemsC
                seleccionado = listviewitem1.Index
                ' UsersView_MouseUp uses this label to find which cache entry a click should edit.
                UGNameLabel.Text = listviewitem1.Text
                Dim existe As Boolean = False
                Dim sitio As Integer = 0
                ' The lookup is by name and stops at the first match.
                For i = 0 To TodosPermisos.Count - 1
                    If TodosPermisos.Item(i).usuario = listviewitem1.Text Then
                        existe = True
                        sitio = i
                        Exit For
                    End If
                Next
                If Not existe Then
                    Dim indice As Integer = listviewitem1.Index
                    Dim allows(5) As allowDeny
                    For j = 0 To 5
                        ' A row that fails to read shows a message and stays unticked; unlike
                        ' Load, nothing is logged here.
                        Try
                            Dim values() As Boolean = WMIClass.GetPermission(carpeta, UsersListView.Items(indice).Text, UsersView.Items(j).SubItems.Item(0).Text)
                            allows(j).fijoA = values(2)
                            allows(j).fijoD = values(3)
                            If values(0) Then
                                allows(j).allow = True
                            Else
                                allows(j).allow = False
                            End If
                            If values(1) Then
                                allows(j).deny = True
                            Else
                                allows(j).deny = False
                            End If
                        Catch ex As Exception
                            MsgBox("Error al obtener el permiso " & UsersView.Items(j).SubItems(0).Text & " para el objeto " & UsersListView.Items(indice).Text & " sobre el buzón del usuario " & ex.Message)
                        End Try
                    Next
                    Dim perms As Permissions
                    perms.perms = allows
                    perms.usuario = UsersListView.Items(indice).Text
                    perms.modificado = False
                    TodosPermisos.Add(perms)
                    ' The new entry was appended, so it is the last one in the list.
                    sitio = TodosPermisos.Count - 1
                    UGNameLabel.Text = TodosPermisos.Item(sitio).usuario
                    For i = 0 To 5
                        If TodosPermisos.Item(sitio).perms(i).allow Then
                            UsersView.Items.Item(i).SubItems.Item(1).Text = Chr(254)
                            If TodosPermisos.Item(sitio).perms(i).fijoA Then
                                UsersView.Items.Item(i).SubItems(1).ForeColor = Color.DarkGray
                            Else
                                UsersView.Items.Item(i).SubItems(1).ForeColor = Color.Black
                            End If
                        Else
                            UsersView.Items.Item(i).SubItems.Item(1).Text = Chr(168)
                            UsersView.Items.Item(i).SubItems(1).ForeColor = Color.Black
                        End If
                        If TodosPermisos.Item(sitio).perms(i).deny Then
                            UsersView.Items.Item(i).SubItems.Item(2).Text = Chr(254)
                            If TodosPermisos.Item(sitio).perms(i).fijoD Then
                                UsersView.Items.Item(i).SubItems(2).ForeColor = Color.DarkGray
                            Else
                                UsersView.Items.Item(i).SubItems(2).ForeColor = Color.Black
                            End If
                        Else
                            UsersView.Items.Item(i).SubItems.Item(2).Text = Chr(168)
                            UsersView.Items.Item(i).SubItems(2).ForeColor = Color.Black
                        End If
                    Next
                Else
                    ' Drawn from the cache instead of being read again, so edits made earlier for
                    ' this account reappear.
                    For i = 0 To 5
                        If TodosPermisos.Item(sitio).perms(i).allow Then
                            UsersView.Items.Item(i).SubItems.Item(1).Text = Chr(254)
                            If TodosPermisos.Item(sitio).perms(i).fijoA Then
                                UsersView.Items.Item(i).SubItems(1).ForeColor = Color.DarkGray
                            Else
                                UsersView.Items.Item(i).SubItems(1).ForeColor = Color.Black
                            End If
                        Else
                            UsersView.Items.Item(i).SubItems.Item(1).Text = Chr(168)
                            UsersView.Items.Item(i).SubItems(1).ForeColor = Color.Black
                        End If
                        If TodosPermisos.Item(sitio).perms(i).deny Then
                            UsersView.Items.Item(i).SubItems.Item(2).Text = Chr(254)
                            If TodosPermisos.Item(sitio).perms(i).fijoD Then
                                UsersView.Items.Item(i).SubItems(2).ForeColor = Color.DarkGray
                            Else
                                UsersView.Items.Item(i).SubItems(2).ForeColor = Color.Black
                            End If
                        Else
                            UsersView.Items.Item(i).SubItems.Item(2).Text = Chr(168)
                            UsersView.Items.Item(i).SubItems(2).ForeColor = Color.Black
                        End If
                    Next
                End If
            Next
            Me.Cursor = Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' Finds the column under X by adding up column widths from the left; Row is taken from the
    ''' focused item, not from Y. With widths 190, 50 and 50 and X = 210, the first column ends at
    ''' 190, so Start becomes 190. The second column ends at 240, and 190 &lt;= 210 &lt;= 240 gives
    ''' Col 2, the Allow column. A point on a boundary, such as X = 190, counts toward the left
    ''' column, and any X above 290 leaves Col at 0.
    ''' </summary>
    Private Function WhichCell(ByVal lvw As ListView, ByVal X As Integer, ByVal Y As Integer) As MyCell
        Dim Start As Integer = 0
        Dim ThisCell As Integer = 0
        For i = 0 To UsersView.Columns.Count - 1
            ThisCell += UsersView.Columns.Item(i).Width
            If Start <= X And X <= ThisCell Then
                WhichCell.Col = i + 1
                Exit For
            Else
                Start += UsersView.Columns.Item(i).Width
            End If
        Next
        WhichCell.Row = UsersView.FocusedItem.Index
        Return WhichCell
    End Function

    ''' <summary>
    ''' Toggles the clicked Allow or Deny cell for the account named in UGNameLabel and updates
    ''' related rows, changing both the cell text and the cached perms. A click on a dark gray cell
    ''' changes nothing in the grid. Any release that reaches the end marks the entry modified and
    ''' enables Accept and Apply, including a release on the permission-name column, which changes
    ''' nothing else.
    ''' </summary>
    Private Sub UsersView_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles UsersView.MouseUp
        If Not primero Then
            ' Set before the column check, so a release right of the last column still counts as a
            ' change for Apply and Accept.
            permisChange = True
            Dim pos As Integer = 0
            ' Takes the last entry whose name equals the label, and falls back to 0 when none
            ' matches.
            For i = 0 To TodosPermisos.Count - 1
                If TodosPermisos.Item(i).usuario = UGNameLabel.Text Then
                    pos = i
                End If
            Next
            Dim cell As MyCell = WhichCell(UsersView, e.X, e.Y)
            ' A release right of the last column (Col 0) names no cell.
            If cell.Col = 0 Then Exit Sub
            ' Col is one-based while SubItems is zero-based, hence Col - 1.
            If Not UsersView.Items(cell.Row).SubItems(cell.Col - 1).ForeColor = Color.DarkGray Then
                Dim uncheck As Boolean
                If cell.Col = 2 Or cell.Col = 3 Then
                    ' Whether this click ticks or clears depends on the glyph shown in the
                    ' clicked cell: a tick (Chr(254)) is cleared, an empty box is ticked.
                    uncheck = (UsersView.Items(cell.Row).SubItems(cell.Col - 1).Text = Chr(254))
                    ' Clearing any cell also clears Control total (row 0) in the same column, both
                    ' in the grid and in the cache.
                    If uncheck Then
                        UsersView.Items(cell.Row).SubItems(cell.Col - 1).Text = Chr(168)
                        UsersView.Items(0).SubItems(cell.Col - 1).Text = Chr(168)
                        If cell.Col = 2 Then
                            ' Item(pos) returns a copy of the structure, but perms is an array
                            ' that the copy shares with the cached entry, so these element writes
                            ' change the cache itself.
                            TodosPermisos.Item(pos).perms(0).allow = False
                            TodosPermisos.Item(pos).perms(cell.Row).allow = False
                        Else
                            TodosPermisos.Item(pos).perms(0).deny = False
                            TodosPermisos.Item(pos).perms(cell.Row).deny = False
                        End If
                        ' Clearing a row also clears the rows listed here in the same column. For
                        ' example, clearing row 2 also clears row 1, clearing row 3 clears rows 1
                        ' to 3, clearing row 4 (Leer) clears rows 1 and 2, and clearing row 5
                        ' (Escribir) clears row 1.
                        If cell.Row = 1 Or cell.Row = 2 Or cell.Row = 3 Then
                            For i = 1 To cell.Row
                                UsersView.Items(i).SubItems(cell.Col - 1).Text = Chr(168)
                                If cell.Col = 2 Then
                                    TodosPermisos.Item(pos).perms(i).allow = False
                                Else
                                    TodosPermisos.Item(pos).perms(i).deny = False
                                End If
                            Next
                        ElseIf cell.Row = 4 Then
                            For i = 1 To 2
                                UsersView.Items(i).SubItems(cell.Col - 1).Text = Chr(168)
                                If cell.Col = 2 Then
                                    TodosPermisos.Item(pos).perms(i).allow = False
                                Else
                                    TodosPermisos.Item(pos).perms(i).deny = False
                                End If
                            Next
                        ElseIf cell.Row = 5 Then
                            UsersView.Items(1).SubItems(cell.Col - 1).Text = Chr(168)
                            If cell.Col = 2 Then
                                TodosPermisos.Item(pos).perms(1).allow = False
                            Else
                                TodosPermisos.Item(pos).perms(1).deny = False
                            End If
                        End If
                        bOWCheck(cell.Row) = False
                    Else
                        ' Ticking a cell also clears the opposite cell in the same row and the
                        ' opposite cell of row 0, unless the clicked row's opposite cell is dark
                        ' gray.
                        UsersView.Items(cell.Row).SubItems(cell.Col - 1).Text = Chr(254)
                        If cell.Col = 2 Then
                            If Not UsersView.Items(cell.Row).SubItems(2).ForeColor = Color.DarkGray Then
                                UsersView.Items(cell.Row).SubItems(2).Text = Chr(168)
                                TodosPermisos.Item(pos).perms(cell.Row).deny = False
                                UsersView.Items(0).SubItems(2).Text = Chr(168)
                                TodosPermisos.Item(pos).perms(0).deny = False
                            End If
                            TodosPermisos.Item(pos).perms(cell.Row).allow = True
                            ' Ticking Allow on Control total ticks Allow and clears Deny on every
                            ' other row, and ticking it on row 1 does the same for rows 2 to 5.
                            ' Row 2 ticks Allow on rows 2 to 4. Rows 2 to 4 clear Deny on rows 0
                            ' to 4, and row 5 clears Deny on rows 0 and 1. The loops below skip
                            ' dark gray cells.
                            If cell.Row = 0 Then
                                For i = 1 To 5
                                    If Not UsersView.Items(i).SubItems(1).ForeColor = Color.DarkGray Then
                                        UsersView.Items(i).SubItems(1).Text = Chr(254)
                                        TodosPermisos.Item(pos).perms(i).allow = True
                                    End If
                                    If Not UsersView.Items(i).SubItems(2).ForeColor = Color.DarkGray Then
                                        UsersView.Items(i).SubItems(2).Text = Chr(168)
                                        TodosPermisos.Item(pos).perms(i).deny = False
                                    End If
                                Next
                            ElseIf cell.Row = 1 Then
                                For i = 2 To 5
                                    If Not UsersView.Items(i).SubItems(1).ForeColor = Color.DarkGray Then
                                        UsersView.Items(i).SubItems(1).Text = Chr(254)
                                        TodosPermisos.Item(pos).perms(i).allow = True
                                    End If
                                    If Not UsersView.Items(i).SubItems(2).ForeColor = Color.DarkGray Then
                                        UsersView.Items(i).SubItems(2).Text = Chr(168)
                                        TodosPermisos.Item(pos).perms(i).deny = False
                                    End If
                                Next
                            ElseIf cell.Row = 2 Then
                                For i = 2 To 4
                                    If Not UsersView.Items(i).SubItems(1).ForeColor = Color.DarkGray Then
                                        UsersView.Items(i).SubItems(1).Text = Chr(254)
                                        TodosPermisos.Item(pos).perms(i).allow = True
                                    End If
                                Next
                                For i = 0 To 4
                                    If Not UsersView.Items(i).SubItems(2).ForeColor = Color.DarkGray Then
                                        UsersView.Items(i).SubItems(2).Text = Chr(168)
                                        TodosPermisos.Item(pos).perms(i).deny = False
                                    End If
                                Next
                            ElseIf cell.Row = 3 Or cell.Row = 4 Then
                                For i = 0 To 4
                                    If Not UsersView.Items(i).SubItems(2).ForeColor = Color.DarkGray Then
                                        UsersView.Items(i).SubItems(2).Text = Chr(168)
                                        TodosPermisos.Item(pos).perms(i).deny = False
                                    End If
                                Next
                            ElseIf cell.Row = 5 Then
                                For i = 0 To 1
                                    If Not UsersView.Items(i).SubItems(2).ForeColor = Color.DarkGray Then
                                        UsersView.Items(i).SubItems(2).Text = Chr(168)
                                        TodosPermisos.Item(pos).perms(i).deny = False
                                    End If
                                Next
                            End If
                            bOWCheck(cell.Row) = True
                        Else
                            ' Mirrors the Allow case with the columns swapped. Ticking Deny clears
                            ' Allow in that row and in row 0, and rows 0, 1 and 2 spread the Deny
                            ' tick over the same ranges that Allow uses above.
                            If Not UsersView.Items(cell.Row).SubItems(1).ForeColor = Color.DarkGray Then
                                UsersView.Items(cell.Row).SubItems(1).Text = Chr(168)
                                TodosPermisos.Item(pos).perms(cell.Row).allow = False
                                UsersView.Items(0).SubItems(1).Text = Chr(168)
                                TodosPermisos.Item(pos).perms(0).allow = False
                            End If
                            TodosPermisos.Item(pos).perms(cell.Row).deny = True
                            If cell.Row = 0 Then
                                For i = 1 To 5
                                    If Not UsersView.Items(i).SubItems(2).ForeColor = Color.DarkGray Then
                                        UsersView.Items(i).SubItems(2).Text = Chr(254)
                                        TodosPermisos.Item(pos).perms(i).deny = True
                                    End If
                                    If Not UsersView.Items(i).SubItems(1).ForeColor = Color.DarkGray Then
                                        UsersView.Items(i).SubItems(1).Text = Chr(168)
                                        TodosPermisos.Item(pos).perms(i).allow = False
                                    End If
                                Next
                            ElseIf cell.Row = 1 Then
                                For i = 2 To 5
                                    If Not UsersView.Items(i).SubItems(2).ForeColor = Color.DarkGray Then
                                        UsersView.Items(i).SubItems(2).Text = Chr(254)
                                        TodosPermisos.Item(pos).perms(i).deny = True
                                    End If
                                    If Not UsersView.Items(i).SubItems(1).ForeColor = Color.DarkGray Then
                                        UsersView.Items(i).SubItems(1).Text = Chr(168)
                                        TodosPermisos.Item(pos).perms(i).allow = False
                                    End If
                                Next
                            ElseIf cell.Row = 2 Then
                                For i = 2 To 4
                                    If Not UsersView.Items(i).SubItems(2).ForeColor = Color.DarkGray Then
                                        UsersView.Items(i).SubItems(2).Text = Chr(254)
                                        TodosPermisos.Item(pos).perms(i).deny = True
                                    End If
                                Next
                                For i = 0 To 4
                                    If Not UsersView.Items(i).SubItems(1).ForeColor = Color.DarkGray Then
                                        UsersView.Items(i).SubItems(1).Text = Chr(168)
                                        TodosPermisos.Item(pos).perms(i).allow = False
                                    End If
                                Next
                            ElseIf cell.Row = 3 Or cell.Row = 4 Then
                                For i = 0 To 4
                                    If Not UsersView.Items(i).SubItems(1).ForeColor = Color.DarkGray Then
                                        UsersView.Items(i).SubItems(1).Text = Chr(168)
                                        TodosPermisos.Item(pos).perms(i).allow = False
                                    End If
                                Next
                            ElseIf cell.Row = 5 Then
                                For i = 0 To 1
                                    If Not UsersView.Items(i).SubItems(1).ForeColor = Color.DarkGray Then
                                        UsersView.Items(i).SubItems(1).Text = Chr(168)
                                        TodosPermisos.Item(pos).perms(i).allow = False
                                    End If
                                Next
                            End If
                            bOWCheck(cell.Row) = True
                        End If
                    End If
                End If
                ' modificado is a plain field of a structure returned by copy, so it cannot be set
                ' in place. The entry is rebuilt with the flag set, removed and appended, and it
                ' still shares the same perms array; an entry that is already marked stays where
                ' it is.
                Dim t_perm As Permissions
                If Not TodosPermisos.Item(pos).modificado Then
                    t_perm.usuario = TodosPermisos.Item(pos).usuario
                    t_perm.modificado = True
                    t_perm.perms = TodosPermisos.Item(pos).perms
                    TodosPermisos.RemoveAt(pos)
                    TodosPermisos.Add(t_perm)
                End If
                AcceptButton.Enabled = True
                ApplyButton.Enabled = True
                CancelButton.Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Asks Añadir for an account. When a new name comes back, it is listed and cached with a
    ''' default of Allow on rows 2 to 4 (Lectura y ejecución, Mostrar el contenido de la carpeta,
    ''' Leer) and nothing else. The entry is not marked modified, so the add phase of Apply or
    ''' Accept sends exactly these cached ticks.
    ''' </summary>
    Private Sub AddPButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddPButton.Click
        ' Set before the dialog, so the add phase runs on the next Apply or Accept even when
        ' nothing is added.
        usersadd = True
        Añadir.Solo("usergroup")
        Añadir.ShowDialog()
        ' The chosen account is read from Objeto after the modal dialog returns; an empty value
        ' shows a message instead.
        If Not Objeto = "" Then
            Dim iguales As Boolean = True
            ' The duplicate check compares against the listed text, which for accounts read in
            ' Load is the part after the first backslash. A match shows a message and adds
            ' nothing.
            For i = 0 To UsersListView.Items.Count - 1
                If UsersListView.Items(i).Text = Objeto Then
                    iguales = False
                End If
            Next
            If iguales Then
                Dim lvi As New ListViewItem(Objeto)
                UsersListView.Items.Add(lvi)
                Dim allows(5) As allowDeny
                For i = 0 To 5
                    allows(i).allow = False
                    allows(i).deny = False
                Next
                For i = 2 To 4
                    allows(i).allow = True
                    allows(i).deny = False
                Next
                Dim persm As Permissions
                persm.perms = allows
                persm.usuario = Objeto
                TodosPermisos.Add(persm)
                seleccionado = TodosPermisos.Count - 1
                ' Setting the label makes UsersView_MouseUp edit this new entry, although the list
                ' selection does not move to it.
                UGNameLabel.Text = Objeto
                ' The grid is redrawn black first, which removes any dark gray left from the
                ' previous account; the fijo flags of the new entry stay False.
                For i = 0 To 5
                    UsersView.Items.Item(i).SubItems.Item(1).ForeColor = Color.Black
                    UsersView.Items.Item(i).SubItems.Item(2).ForeColor = Color.Black
                    UsersView.Items.Item(i).SubItems.Item(1).Text = Chr(168)
                    UsersView.Items.Item(i).SubItems.Item(2).Text = Chr(168)
                Next
                For i = 2 To 4
                    UsersView.Items.Item(i).SubItems.Item(1).Text = Chr(254)
                    UsersView.Items.Item(i).SubItems.Item(2).Text = Chr(168)
                Next
                AcceptButton.Enabled = True
                ApplyButton.Enabled = True
                CancelButton.Enabled = True
            Else
                MsgBox(Objeto & " ya tiene permisos")
            End If
        Else
            MsgBox("No se ha seleccionado ningún objeto que añadir")
        End If
    End Sub

    ''' <summary>
    ''' Queues every selected account for removal and drops it from the cache and from the list;
    ''' nothing is sent until Apply or Accept runs. Without a selection the handler does nothing.
    ''' </summary>
    Private Sub RemovePButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemovePButton.Click
        Dim SelectedItemsC As ListView.SelectedListViewItemCollection = UsersListView.SelectedItems
        If SelectedItemsC.Count > 0 Then
            usersremove = True
            ' The loop variable is declared As Object, so text and Remove are resolved at run time
            ' by late binding. A list item is removed only when a cache entry with its name
            ' exists, but its name is queued either way.
            For Each listviewitem1 As Object In SelectedItemsC
                UsersToRemove.Add(listviewitem1.text)
                For i = 0 To TodosPermisos.Count - 1
                    If TodosPermisos.Item(i).usuario = listviewitem1.text Then
                        TodosPermisos.RemoveAt(i)
                        listviewitem1.Remove()
                        Exit For
                    End If
                Next
            Next
            seleccionado = 0
            ' The grid then shows the entry now at index 0, which after edits need not be the
            ' first row of UsersListView. If none is left, it keeps what it showed.
            If TodosPermisos.Count > 0 Then
                UGNameLabel.Text = TodosPermisos.Item(0).usuario
                For i As Integer = 0 To 5
                    If TodosPermisos.Item(0).perms(i).allow Then
                        UsersView.Items.Item(i).SubItems.Item(1).Text = Chr(254)
                        If TodosPermisos.Item(0).perms(i).fijoA Then
                            UsersView.Items(i).SubItems(1).ForeColor = Color.DarkGray
                        Else
                            UsersView.Items(i).SubItems(1).ForeColor = Color.Black
                        End If
                    Else
                        UsersView.Items.Item(i).SubItems(1).ForeColor = Color.Black
                        UsersView.Items.Item(i).SubItems.Item(1).Text = Chr(168)
                    End If
                    If TodosPermisos.Item(0).perms(i).deny Then
                        UsersView.Items.Item(i).SubItems.Item(2).Text = Chr(254)
                        If TodosPermisos.Item(0).perms(i).fijoD Then
                            UsersView.Items(i).SubItems(2).ForeColor = Color.DarkGray
                        Else
                            UsersView.Items(i).SubItems(2).ForeColor = Color.Black
                        End If
                    Else
                        UsersView.Items.Item(i).SubItems(2).ForeColor = Color.Black
                        UsersView.Items.Item(i).SubItems.Item(2).Text = Chr(168)
                    End If
                Next
            End If
            AcceptButton.Enabled = True
            ApplyButton.Enabled = True
            CancelButton.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Closes the form without calling WMIClass, so every unsaved edit is dropped; FormClosing
    ''' repeats the clearing done here.
    ''' </summary>
    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        UsersListView.Clear()
        UsersView.Clear()
        TodosPermisos.Clear()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Sends pending changes in three phases, add, modify and remove, each run only when its flag
    ''' is set. It then logs the steps in pasos under the Log folder next to the application, resets
    ''' the flags and keeps the form open with Apply disabled. A failing WMIClass call inside a Try
    ''' shows a message, is logged, and the phase continues. Any other exception reaches the outer
    ''' handler, which logs it and ends the whole application through End.
    ''' </summary>
    Private Sub ApplyButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ApplyButton.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            Dim pasos, usuarioNuevo As String
            pasos = "---------Permisos Buzón---------" & vbNewLine & "Cambios al hacer click en el botón aplicar (Propiedades Usuario)"
            usuarioNuevo = ""
            pasos += vbNewLine & "Dirección de la carpeta:" & carpeta
            ' An account counts as new when its shown text is not the part after "\" of any name
            ' getElementsP returns now. For each row Allow wins over Deny, so only one of them is
            ' sent, and rows with neither are not sent.
            If usersadd Then
                pasos += vbNewLine & "Añadir permisos a:"
                Dim lista As IList(Of String)
                ' The folder's accounts are read again on each pass, so an account added by an
                ' earlier Apply no longer counts as new.
                lista = WMIClass.getElementsP(carpeta)
                For j = 0 To UsersListView.Items.Count - 1
                    Dim esta As Boolean = False
                    For i = 0 To lista.Count - 1
                        If lista(i).Split("\"c).Last = UsersListView.Items(j).Text Then
                            esta = True
                        End If
                    Next
                    If Not esta Then
                        For i = 0 To TodosPermisos.Count - 1
                            If TodosPermisos(i).usuario = UsersListView.Items(j).Text Then
                                pasos += vbNewLine & UsersListView.Items(j).Text
                                For k = 0 To 5
                                    If TodosPermisos(i).perms(k).allow = True Then
                                        Try
                                            WMIClass.AddPermission(carpeta, UsersListView.Items(j).Text, UsersView.Items(k).SubItems.Item(0).Text, "allow")
                                        Catch ex As Exception
                                            MsgBox("Error al añadir un permiso al buzón para " & UsersListView.Items(j).Text & ex.Message)
                                            pasos += vbNewLine & "Error: al añadir un permiso al buzón para " & UsersListView.Items(j).Text & ex.Message
                                        End Try
                                    ElseIf TodosPermisos(i).perms(k).deny = True Then
                                        Try
                                            WMIClass.AddPermission(carpeta, UsersListView.Items(j).Text, UsersView.Items(k).SubItems.Item(0).Text, "deny")
                                        Catch ex As Exception
                                            MsgBox("Error al añadir un permiso al buzón para " & UsersListView.Items(j).Text & ex.Message)
                                            pasos += vbNewLine & "Error: al añadir un permiso al buzón para " & UsersListView.Items(j).Text & ex.Message
                                        End Try
                                    End If
                                Next
                                ' Only the last account added in this pass is remembered, and the
                                ' modify phase skips that one name.
                                usuarioNuevo = TodosPermisos(i).usuario
                            End If
                        Next
                    End If
                Next
            End If
            ' Compares each modified cached entry with the folder's current state row by row and
            ' sends only the differences. For example, if the cached Allow is set and
            ' GetPermission reports values(0) False, AddPermission allow is sent. If the cached
            ' Deny is clear and values(1) is True, RemovePermission deny is sent. Rows that
            ' already match send nothing.
            If permisChange Then
                pasos += vbNewLine & "Modificar permisos:"
                Dim lista As IList(Of String)
                ' Read again after the add phase, so accounts added just now count as present
                ' here, apart from usuarioNuevo.
                lista = WMIClass.getElementsP(carpeta)
                Dim esta As Boolean = False
                For j = 0 To UsersListView.Items.Count - 1
                    esta = False
                    For i = 0 To lista.Count - 1
                        If lista(i).Split("\"c).Last = UsersListView.Items(j).Text Then
                            esta = True
                        End If
                    Next
                    If esta Then
                        For i = 0 To TodosPermisos.Count - 1
                            If usuarioNuevo <> UsersListView.Items(j).Text Then
                                If TodosPermisos(i).usuario = UsersListView.Items(j).Text And TodosPermisos(i).modificado Then
                                    For k = 0 To 5
                                        ' This read has no Try of its own, so a failure here
                                        ' reaches the outer handler.
                                        Dim values() As Boolean = WMIClass.GetPermission(carpeta, UsersListView.Items(j).Text, UsersView.Items(k).SubItems.Item(0).Text)
                                        If TodosPermisos(i).perms(k).allow Then
                                            If Not values(0) Then
                                                pasos += vbNewLine & "Añadir permiso a:" & UsersListView.Items(j).Text
                                                Try
                                                    WMIClass.AddPermission(carpeta, UsersListView.Items(j).Text, UsersView.Items(k).SubItems.Item(0).Text, "allow")
                                                Catch ex As Exception
                                                    MsgBox("Error al añadir un permiso al buzón para " & UsersListView.Items(j).Text & ex.Message)
                                                    pasos += vbNewLine & "Error: al añadir un permiso al buzón para " & UsersListView.Items(j).Text & ex.Message
                                                End Try
                                            End If
                                        End If
                                        If Not TodosPermisos(i).perms(k).allow Then
                                            If values(0) Then
                                                pasos += vbNewLine & "Quitar permiso a:" & UsersListView.Items(j).Text
                                                Try
                                                    WMIClass.RemovePermission(carpeta, UsersListView.Items(j).Text, UsersView.Items(k).SubItems.Item(0).Text, "allow")
                                                Catch ex As Exception
                                                    MsgBox("Error al quitar un permiso a la carpeta para " & UsersListView.Items(j).Text & ex.Message)
                                                    pasos += vbNewLine & "Error: al quitar un permiso al buzón para " & UsersListView.Items(j).Text & ex.Message
                                                End Try
                                            End If
                                        End If
                                        If TodosPermisos(i).perms(k).deny Then
                                            If Not values(1) Then
                                                pasos += vbNewLine & "Añadir permiso a:" & UsersListView.Items(j).Text
                                                Try
                                                    WMIClass.AddPermission(carpeta, UsersListView.Items(j).Text, UsersView.Items(k).SubItems.Item(0).Text, "deny")
                                                Catch ex As Exception
                                                    MsgBox("Error al añadir un permiso al buzón para " & UsersListView.Items(j).Text & ex.Message)
                                                    pasos += vbNewLine & "Error: al añadir un permiso al buzón para " & UsersListView.Items(j).Text & ex.Message
                                                End Try
                                            End If
                                        End If
                                        If Not TodosPermisos(i).perms(k).deny Then
                                            If values(1) Then
                                                pasos += vbNewLine & "Quitar permiso a:" & UsersListView.Items(j).Text
                                                Try
                                                    WMIClass.RemovePermission(carpeta, UsersListView.Items(j).Text, UsersView.Items(k).SubItems.Item(0).Text, "deny")
                                                Catch ex As Exception
                                                    MsgBox("Error al quitar un permiso a la carpeta para " & UsersListView.Items(j).Text & ex.Message)
                                                    pasos += vbNewLine & "Error: al quitar un permiso al buzón para " & UsersListView.Items(j).Text & ex.Message
                                                End Try
                                            End If
                                        End If
                                    Next
                                    ' Clears modificado with the same remove-and-append used in
                                    ' UsersView_MouseUp. The moved copy lands at the end and this
                                    ' loop meets it again, but since it is no longer marked it is
                                    ' not sent twice.
                                    Dim t_perm As Permissions
                                    t_perm.usuario = TodosPermisos.Item(i).usuario
                                    t_perm.modificado = False
                                    t_perm.perms = TodosPermisos.Item(i).perms
                                    TodosPermisos.RemoveAt(i)
                                    TodosPermisos.Add(t_perm)
                                End If
                            End If
                        Next
                    End If
                Next
            End If
            ' Removes every right each queued account holds on the folder.
            If usersremove Then
                pasos += vbNewLine & "Quitar todos los permisos a:"
                For i = 0 To UsersToRemove.Count - 1
                    pasos += vbNewLine & UsersToRemove.Item(i)
                    Try
                        WMIClass.RemoveAllPermissions(carpeta, UsersToRemove.Item(i))
                    Catch ex As Exception
                        MsgBox("Error al quitar todos los permisos sobre la carpeta para " & UsersToRemove.Item(i) & ex.Message)
                        pasos += vbNewLine & "Error: al quitar un permiso al buzón para " & UsersToRemove.Item(i) & ex.Message
                    End Try
                Next
            End If
            ' Unlike Load, Apply writes to the log on every pass, even when nothing failed.
            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", pasos, False, MessageBoxIcon.Information)
            permisChange = False
            usersremove = False
            usersadd = False
            ' Apply stays disabled until the next edit, while Accept remains enabled.
            AcceptButton.Enabled = True
            ApplyButton.Enabled = False
            CancelButton.Enabled = True
            Me.Cursor = Cursors.Default
        Catch er As Exception
            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", String.Format("Error  – ‘{0}’", er.Message), False, MessageBoxIcon.Information)
            End
        End Try
    End Sub


    ''' <summary>
    ''' Runs the same three phases as ApplyButton_Click and also records whether any caught WMIClass
    ''' call failed, then closes the form only if none did. Unlike Apply, it neither clears
    ''' modificado after the modify phase nor resets the three flags.
    ''' </summary>
    Private Sub AcceptButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AcceptButton.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            Dim pasos, usuarioNuevo As String
            ' Set by each caught WMIClass failure, and decides below whether the form closes.
            Dim errors As Boolean = False
            pasos = "---------Permisos Buzón---------" & vbNewLine & "Cambios al hacer click en el botón aplicar (Propiedades Usuario)"
            usuarioNuevo = ""
            pasos += vbNewLine & "Dirección de la carpeta:" & carpeta
            If usersadd Then
                pasos += vbNewLine & "Añadir permisos a:"
                Dim lista As IList(Of String)
                lista = WMIClass.getElementsP(carpeta)
                For j = 0 To UsersListView.Items.Count - 1
                    Dim esta As Boolean = False
                    For i = 0 To lista.Count - 1
                        If lista(i).Split("\"c).Last = UsersListView.Items(j).Text Then
                            esta = True
                        End If
                    Next
                    If Not esta Then
                        For i = 0 To TodosPermisos.Count - 1
                            If TodosPermisos(i).usuario = UsersListView.Items(j).Text Then
                                pasos += vbNewLine & UsersListView.Items(j).Text
                                For k = 0 To 5
                                    If TodosPermisos(i).perms(k).allow = True Then
                                        Try
                                            WMIClass.AddPermission(carpeta, UsersListView.Items(j).Text, UsersView.Items(k).SubItems.Item(0).Text, "allow")
                                        Catch ex As Exception
                                            MsgBox("Error al añadir un permiso al buzón para " & UsersListView.Items(j).Text & ex.Message)
                                            pasos += vbNewLine & "Error: al añadir un permiso al buzón para " & UsersListView.Items(j).Text & ex.Message
                                            errors = True
                                        End Try
                                    ElseIf TodosPermisos(i).perms(k).deny = True Then
                                        Try
                                            WMIClass.AddPermission(carpeta, UsersListView.Items(j).Text, UsersView.Items(k).SubItems.Item(0).Text, "deny")
                                        Catch ex As Exception
                                            MsgBox("Error al añadir un permiso al buzón para " & UsersListView.Items(j).Text & ex.Message)
                                            pasos += vbNewLine & "Error: al añadir un permiso al buzón para " & UsersListView.Items(j).Text & ex.Message
                                            errors = True
                                        End Try
                                    End If
                                Next
                                usuarioNuevo = TodosPermisos(i).usuario
                            End If
                        Next
                    End If
                Next
            End If
            If permisChange Then
                pasos += vbNewLine & "Modificar permisos:"
                Dim lista As IList(Of String)
                lista = WMIClass.getElementsP(carpeta)
                Dim esta As Boolean = False
                For j = 0 To UsersListView.Items.Count - 1
                    esta = False
                    For i = 0 To lista.Count - 1
                        If lista(i).Split("\"c).Last = UsersListView.Items(j).Text Then
                            esta = True
                        End If
                    Next
                    If esta Then
                        For i = 0 To TodosPermisos.Count - 1
                            If usuarioNuevo <> UsersListView.Items(j).Text Then
                                If TodosPermisos(i).usuario = UsersListView.Items(j).Text And TodosPermisos(i).modificado Then
                                    For k = 0 To 5
                                        Dim values() As Boolean = WMIClass.GetPermission(carpeta, UsersListView.Items(j).Text, UsersView.Items(k).SubItems.Item(0).Text)
                                        If TodosPermisos(i).perms(k).allow Then
                                            If Not values(0) Then
                                                pasos += vbNewLine & "Añadir permiso a:" & UsersListView.Items(j).Text
                                                Try
                                                    WMIClass.AddPermission(carpeta, UsersListView.Items(j).Text, UsersView.Items(k).SubItems.Item(0).Text, "allow")
                                                Catch ex As Exception
                                                    MsgBox("Error al añadir un permiso al buzón para " & UsersListView.Items(j).Text & ex.Message)
                                                    pasos += vbNewLine & "Error: al añadir un permiso al buzón para " & UsersListView.Items(j).Text & ex.Message
                                                    errors = True
                                                End Try
                                            End If
                                        End If
                                        If Not TodosPermisos(i).perms(k).allow Then
                                            If values(0) Then
                                                pasos += vbNewLine & "Quitar permiso a:" & UsersListView.Items(j).Text
                                                Try
                                                    WMIClass.RemovePermission(carpeta, UsersListView.Items(j).Text, UsersView.Items(k).SubItems.Item(0).Text, "allow")
                                                Catch ex As Exception
                                                    MsgBox("Error al quitar un permiso a la carpeta para " & UsersListView.Items(j).Text & ex.Message)
                                                    pasos += vbNewLine & "Error: al quitar un permiso al buzón para " & UsersListView.Items(j).Text & ex.Message
                                                    errors = True
                                                End Try
                                            End If
                                        End If
                                        If TodosPermisos(i).perms(k).deny Then
                                            If Not values(1) Then
                                                pasos += vbNewLine & "Añadir permiso a:" & UsersListView.Items(j).Text
                                                Try
                                                    WMIClass.AddPermission(carpeta, UsersListView.Items(j).Text, UsersView.Items(k).SubItems.Item(0).Text, "deny")
                                                Catch ex As Exception
                                                    MsgBox("Error al añadir un permiso al buzón para " & UsersListView.Items(j).Text & ex.Message)
                                                    pasos += vbNewLine & "Error: al añadir un permiso al buzón para " & UsersListView.Items(j).Text & ex.Message
                                                    errors = True
                                                End Try
                                            End If
                                        End If
                                        If Not TodosPermisos(i).perms(k).deny Then
                                            If values(1) Then
                                                pasos += vbNewLine & "Quitar permiso a:" & UsersListView.Items(j).Text
                                                Try
                                                    WMIClass.RemovePermission(carpeta, UsersListView.Items(j).Text, UsersView.Items(k).SubItems.Item(0).Text, "deny")
                                                Catch ex As Exception
                                                    MsgBox("Error al quitar un permiso a la carpeta para " & UsersListView.Items(j).Text & ex.Message)
                                                    pasos += vbNewLine & "Error: al quitar un permiso al buzón para " & UsersListView.Items(j).Text & ex.Message
                                                    errors = True
                                                End Try
                                            End If
                                        End If
                                    Next
                                End If
                            End If
                        Next
                    End If
                Next
            End If
            If usersremove Then
                pasos += vbNewLine & "Quitar todos los permisos a:"
                For i = 0 To UsersToRemove.Count - 1
                    pasos += vbNewLine & UsersToRemove.Item(i)
                    Try
                        WMIClass.RemoveAllPermissions(carpeta, UsersToRemove.Item(i))
                    Catch ex As Exception
                        MsgBox("Error al quitar todos los permisos sobre la carpeta para " & UsersToRemove.Item(i) & ex.Message)
                        pasos += vbNewLine & "Error: al quitar un permiso al buzón para " & UsersToRemove.Item(i) & ex.Message
                        errors = True
                    End Try
                Next
            End If
            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", pasos, False, MessageBoxIcon.Information)
            ' The items are emptied before the error check, so when a failure keeps the form open,
            ' both lists show no rows.
            UsersListView.Items.Clear()
            UsersView.Items.Clear()
            Me.Cursor = Cursors.Default
            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", pasos, False, MessageBoxIcon.Information)
            ' On success, ListView.Clear also drops the columns, and the cache is emptied before
            ' the form closes.
            If Not errors Then
                UsersView.Clear()
                UsersListView.Clear()
                TodosPermisos.Clear()
                Me.Close()
            End If
        Catch er As Exception
            ' End stops the whole application after logging, not only this form.
            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", String.Format("Error  – ‘{0}’", er.Message), False, MessageBoxIcon.Information)
            End
        End Try
    End Sub
End Class
