Partial Public Class PropiedadesEquipo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Turns a release over an allow box (Col 2) or a deny box (Col 3) into an edit of both the
    ''' grid and the cached perms array of the name in UGNameLabel. Boxes drawn in DarkGray are
    ''' fixed and are not edited. Unticking clears only that box and the matching box of row 0.
    ''' Ticking may also tick child rows, and it clears the opposite box wherever that box is not
    ''' fixed.
    ''' </summary>
    Private Sub PermisListView_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles PermisListView.MouseUp
        Dim posi As Integer = -1
        ' There is no Exit For, so the last matching entry wins. When no entry matches the label
        ' (none is listed, or its rights could not be read), the grid is not edited.
        For i = 0 To TodosPermisos.Count - 1
            If TodosPermisos(i).usuario = UGNameLabel.Text Then
                posi = i
            End If
        Next
        If posi = -1 Then Exit Sub
        ' A release with no focused row, or right of the last column (Col 0), names no cell.
        If PermisListView.FocusedItem Is Nothing Then Exit Sub
        ' WhichCell takes the row from the focused item, so the Nothing check above must run
        ' first.
        Dim seleccion As MyCell = WhichCell(PermisListView, e.X, e.Y)
        If seleccion.Col = 0 Then Exit Sub
        Dim Row = seleccion.Row
        Dim Col = seleccion.Col

        ' A box in DarkGray is fixed, so the whole edit is skipped. For Col 1 the name cell is
        ' tested instead; when it is not grey, no box is toggled, but the entry is still flagged
        ' as modified and the buttons are enabled below.
        If Not (PermisListView.Items(Row).SubItems(Col - 1).ForeColor = Color.DarkGray) Then
            If Col = 2 Or Col = 3 Then
                ' The clicked box is cleared when it shows a tick and ticked otherwise.
                If PermisListView.Items(Row).SubItems(Col - 1).Text = Chr(254) Then 'Si esta marcado vuelve a desmarcar
                    'Cambiar el primer check de allow or deny
                    PermisListView.Items(Row).SubItems(Col - 1).Text = Chr(168) 'Check desmarcar
                    ' Row 0 stands for every right, so it cannot keep its tick once any one right
                    ' is cleared. Both the clicked row's flag and row 0's flag are cleared in
                    ' perms to match; for Row = 0 these are the same slot.
                    If Col = 2 Then
                        PermisListView.Items(0).SubItems(1).Text = Chr(168)
                        TodosPermisos(posi).perms(0).allow = False
                        TodosPermisos(posi).perms(Row).allow = False
                    Else
                        PermisListView.Items(0).SubItems(2).Text = Chr(168)
                        TodosPermisos(posi).perms(0).deny = False
                        TodosPermisos(posi).perms(Row).deny = False
                    End If
                    ' bOWCheck keeps a per-row ticked flag alongside the grid: False after an
                    ' untick, True after a tick.
                    bOWCheck(Row) = False
                Else 'Si no esta marcado
                    'Cambiar el primer check de allow or deny
                    PermisListView.Items(Row).SubItems(Col - 1).Text = Chr(254)
                    ' Ticking row 0 ticks the same column on rows 1 to 19. For allow, row 0's deny
                    ' box is cleared, and so is each deny box on those rows that is not grey; deny
                    ' works the same way with the columns swapped. A grey opposite box keeps its
                    ' tick, yet the new flag is still set True in perms.
                    If Row = 0 Then 'Generalizar desde el punto en el que lo pinchamos (Sería 0 ó 0,1 0,2 0,3...)
                        For i = 1 To 19 'Solo entra si son los primeros checkbox
                            PermisListView.Items(i).SubItems(Col - 1).Text = Chr(254)
                            If Col = 2 Then
                                PermisListView.Items(0).SubItems(2).Text = Chr(168)
                                TodosPermisos(posi).perms(0).deny = False
                                If Not (PermisListView.Items(i).SubItems(2).ForeColor = Color.DarkGray) Then
                                    PermisListView.Items(i).SubItems(2).Text = Chr(168)
                                    TodosPermisos(posi).perms(i).deny = False
                                End If
                                TodosPermisos(posi).perms(i).allow = True
                            Else
                                PermisListView.Items(0).SubItems(1).Text = Chr(168)
                                TodosPermisos(posi).perms(0).allow = False
                                If Not (PermisListView.Items(i).SubItems(1).ForeColor = Color.DarkGray) Then
                                    PermisListView.Items(i).SubItems(1).Text = Chr(168)
                                    TodosPermisos(posi).perms(i).allow = False
                                End If
                                TodosPermisos(posi).perms(i).deny = True
                            End If
                        Next i
                    Else
                        ' Row 1 ticks rows 12, 14, 16 and 18 (2 * i + 10 for i = 1 to 4). These
                        ' are the same rows that AddPButton_Click ticks together with row 1 for a
                        ' new name.
                        If Row = 1 Then
                            For i = 1 To 4
                                PermisListView.Items(2 * i + 10).SubItems(Col - 1).Text = Chr(254)
                                If Col = 2 Then
                                    If (PermisListView.Items(0).SubItems(2).ForeColor = Color.DarkGray And PermisListView.Items(0).SubItems(2).Text = Chr(254)) = False Then 'Si el primero puesto no esta por la superior ponemos primero el padre a deny y a continuación el hijo
                                        If Not (PermisListView.Items(2 * i + 10).SubItems(2).ForeColor = Color.DarkGray) Then
                                            PermisListView.Items(0).SubItems(2).Text = Chr(168)
                                            TodosPermisos(posi).perms(0).deny = False
                                            PermisListView.Items(2 * i + 10).SubItems(2).Text = Chr(168)
                                            TodosPermisos(posi).perms(2 * i + 10).deny = False
                                        End If
                                    End If
                                    ' The child's allow is set True even when its deny box was
                                    ' left alone, so perms can then hold both flags for that row.
                                    TodosPermisos(posi).perms(2 * i + 10).allow = True
                                Else
                                    If (PermisListView.Items(0).SubItems(1).ForeColor = Color.DarkGray And PermisListView.Items(0).SubItems(1).Text = Chr(254)) = False Then 'Si el primero puesto no esta por la superior ponemos primero el padre a deny y a continuación el hijo
                                        If Not (PermisListView.Items(2 * i + 10).SubItems(1).ForeColor = Color.DarkGray) Then
                                            PermisListView.Items(0).SubItems(1).Text = Chr(168)
                                            TodosPermisos(posi).perms(0).allow = False
                                            PermisListView.Items(2 * i + 10).SubItems(1).Text = Chr(168)
                                            TodosPermisos(posi).perms(2 * i + 10).allow = False
                                        End If
                                    End If
                                    TodosPermisos(posi).perms(2 * i + 10).deny = True
                                End If
                            Next i
                        Else
                            ' Row 2 ticks row 10 and the odd rows 11 to 19 (2 * i + 11 for i = 0
                            ' to 4, so i = 3 gives row 17). It uses the same conflict rule as row
                            ' 1: an opposite box is cleared only when row 0 does not show a grey
                            ' tick in that column.
                            If Row = 2 Then
                                PermisListView.Items(10).SubItems(Col - 1).Text = Chr(254)
                                If Col = 2 Then
                                    If (PermisListView.Items(0).SubItems(2).ForeColor = Color.DarkGray And PermisListView.Items(0).SubItems(2).Text = Chr(254)) = False Then 'Si el primero puesto no esta por la superior ponemos primero el padre a deny y a continuación el hijo
                                        If Not (PermisListView.Items(10).SubItems(2).ForeColor = Color.DarkGray) Then
                                            PermisListView.Items(0).SubItems(2).Text = Chr(168)
                                            TodosPermisos(posi).perms(0).deny = False
                                            PermisListView.Items(10).SubItems(2).Text = Chr(168)
                                            TodosPermisos(posi).perms(10).deny = False
                                        End If
                                    End If
                                    TodosPermisos(posi).perms(10).allow = True
                                Else
                                    If (PermisListView.Items(0).SubItems(1).ForeColor = Color.DarkGray And PermisListView.Items(0).SubItems(1).Text = Chr(254)) = False Then 'Si el primero puesto no esta por la superior ponemos primero el padre a deny y a continuación el hijo
                                        If Not (PermisListView.Items(10).SubItems(1).ForeColor = Color.DarkGray) Then
                                            PermisListView.Items(0).SubItems(1).Text = Chr(168)
                                            TodosPermisos(posi).perms(0).allow = False
                                            PermisListView.Items(10).SubItems(1).Text = Chr(168)
                                            TodosPermisos(posi).perms(10).allow = False
                                        End If
                                    End If
                                    TodosPermisos(posi).perms(10).deny = True
                                End If
                                For i = 0 To 4
                                    PermisListView.Items(2 * i + 11).SubItems(Col - 1).Text = Chr(254)
                                    If Col = 2 Then
                                        If (PermisListView.Items(0).SubItems(2).ForeColor = Color.DarkGray And PermisListView.Items(0).SubItems(2).Text = Chr(254)) = False Then 'Si el primero puesto no esta por la superior ponemos primero el padre a deny y a continuación el hijo
                                            If Not (PermisListView.Items(2 * i + 11).SubItems(2).ForeColor = Color.DarkGray) Then
                                                PermisListView.Items(0).SubItems(2).Text = Chr(168)
                                                TodosPermisos(posi).perms(0).deny = False
                                                PermisListView.Items(2 * i + 11).SubItems(2).Text = Chr(168)
                                                TodosPermisos(posi).perms(2 * i + 11).deny = False
                                            End If
                                        End If
                                        TodosPermisos(posi).perms(2 * i + 11).allow = True
                                    Else
                                        If (PermisListView.Items(0).SubItems(1).ForeColor = Color.DarkGray And PermisListView.Items(0).SubItems(1).Text = Chr(254)) = False Then 'Si el primero puesto no esta por la superior ponemos primero el padre a deny y a continuación el hijo
                                            If Not (PermisListView.Items(2 * i + 11).SubItems(1).ForeColor = Color.DarkGray) Then
                                                PermisListView.Items(0).SubItems(1).Text = Chr(168)
                                                TodosPermisos(posi).perms(0).allow = False
                                                PermisListView.Items(2 * i + 11).SubItems(1).Text = Chr(168)
                                                TodosPermisos(posi).perms(2 * i + 11).allow = False
                                            End If
                                        End If
                                        TodosPermisos(posi).perms(2 * i + 11).deny = True
                                    End If
                                Next i
                            End If
                        End If
                    End If

                    ' The clicked row itself is treated like its children. Its opposite box is
                    ' cleared unless row 0 holds a grey opposite tick or this row's own opposite
                    ' box is grey, and its own flag is set True. For Row = 0 this runs again on
                    ' row 0.
                    If Col = 2 Then
                        If (PermisListView.Items(0).SubItems(2).ForeColor = Color.DarkGray And PermisListView.Items(0).SubItems(2).Text = Chr(254)) = False Then 'Si el primero puesto no esta por la superior ponemos primero el padre a deny y a continuación el hijo
                            If Not (PermisListView.Items(Row).SubItems(2).ForeColor = Color.DarkGray) Then
                                PermisListView.Items(0).SubItems(2).Text = Chr(168)
                                PermisListView.Items(Row).SubItems(2).Text = Chr(168)
                                TodosPermisos(posi).perms(0).deny = False
                                TodosPermisos(posi).perms(Row).deny = False
                            End If
                        End If
                        TodosPermisos(posi).perms(Row).allow = True
                    Else
                        If (PermisListView.Items(0).SubItems(1).ForeColor = Color.DarkGray And PermisListView.Items(0).SubItems(1).Text = Chr(254)) = False Then 'Si el primero puesto no esta por la superior ponemos primero el padre a deny y a continuación el hijo
                            If Not (PermisListView.Items(Row).SubItems(1).ForeColor = Color.DarkGray) Then
                                PermisListView.Items(0).SubItems(1).Text = Chr(168)
                                TodosPermisos(posi).perms(0).allow = False
                                PermisListView.Items(Row).SubItems(1).Text = Chr(168)
                                TodosPermisos(posi).perms(Row).allow = False
                            End If
                        End If
                        TodosPermisos(posi).perms(Row).deny = True
                    End If
                    bOWCheck(Row) = True 'Marcar
                End If
            End If

            If (TodosPermisos(posi).modificado = False) Then
                Dim PermisosNews As New Permissions
                PermisosNews.usuario = TodosPermisos(posi).usuario
                PermisosNews.modificado = True
                PermisosNews.perms = TodosPermisos(posi).perms
                TodosPermisos.RemoveAt(posi)
                TodosPermisos.Add(PermisosNews)
            End If
            ' permisChange records that some entry changed. The three buttons are enabled once
            ' there is something to accept, apply or cancel.
            permisChange = True
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Maps an X offset to a 1-based column by adding up the column widths of PermisListView from
    ''' left to right. Both edges count, so a point on a border goes to the left column. With widths
    ''' 200, 60 and 60, X = 230 fails 0..200, then fits 200..260, giving Col 2 (allow). An X past
    ''' the last column leaves Col at 0, since MyCell is a value type. Y is not used; the row is the
    ''' focused item's index.
    ''' </summary>
    Private Function WhichCell(ByVal lvw As ListView, ByVal X As Integer, ByVal Y As Integer) As MyCell

        Dim dimenxstart As Integer = 0
        Dim dimenxfinish As Integer = 0
        Dim col As MyCell

        For I = 0 To PermisListView.Columns.Count - 1 Step 1
            dimenxfinish += PermisListView.Columns(I).Width
            If dimenxstart <= X And X <= dimenxfinish Then
                col.Col = I + 1
                Exit For
            End If
            dimenxstart += PermisListView.Columns(I).Width
        Next
        col.Row = PermisListView.FocusedItem.Index

        'devolvemos la posición del item
        WhichCell = col
    End Function

    Private Sub UsersGroupsListView_Click(ByVal sender As Object, ByVal e As EventArgs) Handles UsersGroupsListView.Click
        ' The wait cursor covers the directory reads, which run only for names not yet cached.
        Me.Cursor = Cursors.WaitCursor
        Dim seleccionados As ListView.SelectedListViewItemCollection = UsersGroupsListView.SelectedItems
        ' The distinguished name is computed once and reused for every read in the loop.
        Dim DN As String = GenericClass.GetDN(Equipo)
        For Each Item As ListViewItem In seleccionados
            seleccionado = Item.Index
            UGNameLabel.Text = Item.Text
            Dim yaesta As Boolean = False
            Dim posi As Integer = 0
            ' Exit For makes the first matching entry win here, while PermisListView_MouseUp takes
            ' the last one. The two agree as long as each name is cached once.
            For i = 0 To TodosPermisos.Count - 1
                If TodosPermisos(i).usuario = Item.Text Then
                    yaesta = True
                    posi = i
                    Exit For
                End If
            Next
            If yaesta = False Then
                Dim permActual As Integer = Item.Index 'Posición del permiso que vamos a estudiar
                ' allowDeny is a value type, so each of the 20 slots starts with all flags False.
                ' A right whose read throws keeps those values.
                Dim permisosCompletos(19) As allowDeny
                Dim permisos As Permissions
                For i = 0 To 19
                    Try
                        ' The right is named by the first-column text of row i, so the row order
                        ' in PermisListView fixes the perms index. The returned array is read as
                        ' allow, deny, fixed allow and fixed deny, at indices 0 to 3.
                        Dim tupla() As Boolean = MailClass.GetAcePermissionComputerNT(UsersGroupsListView.Items(permActual).Text, DN, PermisListView.Items(i).SubItems(0).Text)
                        permisosCompletos(i).fijoA = tupla(2)
                        permisosCompletos(i).fijoD = tupla(3)
                        If tupla(0) Then
                            permisosCompletos(i).allow = True
                        Else
                            permisosCompletos(i).allow = False
                        End If
                        If tupla(1) Then
                            permisosCompletos(i).deny = True
                        Else
                            permisosCompletos(i).deny = False
                        End If
                    Catch ex As Exception
                        ' The message and the panel switch run once per failing right, so one
                        ' unreadable name can raise up to 20 messages. The switch keeps the
                        ' security panel filling the form.
                        MsgBox("Error al asignar el permiso" & PermisListView.Items(i).SubItems(0).Text & "para el equipo" & Equipo & " a " & UsersGroupsListView.Items(permActual).Text & ex.Message)
                        SecurityPanel.Visible = True
                        SecurityPanel.Dock = DockStyle.Fill
                        ManagedByPanel.Visible = False
                        OSPanel.Visible = False
                        GeneralPanel.Visible = False
                        MemberOfPanel.Visible = False
                        ObjectPanel.Visible = False
                    End Try
                Next
                permisos.perms = permisosCompletos
                permisos.usuario = UsersGroupsListView.Items(permActual).Text
                permisos.modificado = False
                TodosPermisos.Add(permisos)
                ' The new entry is appended last, so its index is Count - 1.
                posi = TodosPermisos.Count - 1
                UGNameLabel.Text = TodosPermisos(posi).usuario
                ' Allow is painted into SubItems(1) and deny into SubItems(2). For example, allow
                ' True with fijoA True gives a grey tick, while allow False gives a black empty
                ' box whatever fijoA holds.
                For i = 0 To 19
                    If TodosPermisos(posi).perms(i).allow = True Then
                        PermisListView.Items(i).SubItems(1).Text = Chr(254)
                        If TodosPermisos(posi).perms(i).fijoA Then
                            PermisListView.Items(i).SubItems(1).ForeColor = Color.DarkGray
                        Else
                            PermisListView.Items(i).SubItems(1).ForeColor = Color.Black
                        End If
                    Else
                        PermisListView.Items(i).SubItems(1).Text = Chr(168)
                        PermisListView.Items(i).SubItems(1).ForeColor = Color.Black
                    End If
                    If TodosPermisos(posi).perms(i).deny = True Then
                        PermisListView.Items(i).SubItems(2).Text = Chr(254)
                        If TodosPermisos(posi).perms(i).fijoD Then
                            PermisListView.Items(i).SubItems(2).ForeColor = Color.DarkGray
                        Else
                            PermisListView.Items(i).SubItems(2).ForeColor = Color.Black
                        End If
                    Else
                        PermisListView.Items(i).SubItems(2).Text = Chr(168)
                        PermisListView.Items(i).SubItems(2).ForeColor = Color.Black
                    End If
                Next
            Else

                ' This is the same painting as after a fresh read, but it uses the cached and
                ' possibly edited flags.
                For i = 0 To 19
                    If (TodosPermisos(posi).perms(i).allow = True) Then
                        PermisListView.Items(i).SubItems(1).Text = Chr(254)
                        If TodosPermisos(posi).perms(i).fijoA Then
                            PermisListView.Items(i).SubItems(1).ForeColor = Color.DarkGray
                        Else
                            PermisListView.Items(i).SubItems(1).ForeColor = Color.Black
                        End If
                    Else
                        PermisListView.Items(i).SubItems(1).Text = Chr(168)
                        PermisListView.Items(i).SubItems(1).ForeColor = Color.Black
                    End If
                    If TodosPermisos(posi).perms(i).deny = True Then
                        PermisListView.Items(i).SubItems(2).Text = Chr(254)
                        If TodosPermisos(posi).perms(i).fijoD Then
                            PermisListView.Items(i).SubItems(2).ForeColor = Color.DarkGray
                        Else
                            PermisListView.Items(i).SubItems(2).ForeColor = Color.Black
                        End If
                    Else
                        PermisListView.Items(i).SubItems(2).Text = Chr(168)
                        PermisListView.Items(i).SubItems(2).ForeColor = Color.Black
                    End If
                Next
            End If

        Next
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Objeto is read after the modal Añadir dialog closes; an empty value is treated as no choice.
    ''' </summary>
    Private Sub AddPButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AddPButton.Click
        Añadir.ShowDialog()
        If Not Objeto = "" Then
            Dim aniadir As Boolean = True
            ' A name already in the list is refused. The loop has no Exit For, but any single
            ' match is enough.
            For i = 0 To UsersGroupsListView.Items.Count - 1
                If UsersGroupsListView.Items(i).Text = Objeto Then
                    aniadir = False
                End If
            Next
            If aniadir = True Then
                ' usersadd records that a name was added, separately from permisChange.
                usersadd = True
                Dim Item As New ListViewItem(Objeto)
                UsersGroupsListView.Items.Add(Item)
                ' A new name starts with allow only on row 1 and on rows 12, 14, 16 and 18 (2 * j
                ' + 10 for j = 1 to 4), the same set that ticking allow on row 1 produces. The
                ' fixed flags stay False, so none of its boxes is grey.
                Dim newpermisos(19) As allowDeny
                For i = 0 To 19
                    newpermisos(i).allow = False
                    newpermisos(i).deny = False
                Next
                newpermisos(1).allow = True
                For j = 1 To 4
                    newpermisos(2 * j + 10).allow = True
                Next
                ' modificado is left at its default False, so the first grid edit for this name
                ' goes through the replace-and-mark step in PermisListView_MouseUp.
                Dim nuevosP As New Permissions
                nuevosP.perms = newpermisos
                nuevosP.usuario = Objeto
                TodosPermisos.Add(nuevosP)
                seleccionado = TodosPermisos.Count - 1
                ' Setting the label is what lets PermisListView_MouseUp find this new entry, even
                ' though the new list item is not selected.
                UGNameLabel.Text = Objeto
                ' Every box is reset to an empty black box before the defaults are ticked,
                ' replacing whatever the previously shown name had.
                For i = 0 To 19
                    PermisListView.Items(i).SubItems(1).Text = Chr(168)
                    PermisListView.Items(i).SubItems(2).Text = Chr(168)
                    PermisListView.Items(i).SubItems(1).ForeColor = Color.Black
                    PermisListView.Items(i).SubItems(2).ForeColor = Color.Black
                Next
                PermisListView.Items(1).SubItems(1).Text = Chr(254)
                For j = 1 To 4
                    PermisListView.Items(2 * j + 10).SubItems(1).Text = Chr(254)
                Next
                AcceptButton.Enabled = True
                ApplyButton.Enabled = True
                CancelButton.Enabled = True
            Else
                MsgBox("El elemento seleccionado ya pertenece al grupo")
            End If
        Else
            MsgBox("No se ha seleccionado ningún elemento a insertar")
        End If
    End Sub

End Class
