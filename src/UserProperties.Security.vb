Partial Public Class UserProperties
    Inherits System.Windows.Forms.Form

    Private Sub PermisListView_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PermisListView.MouseUp
        ' -1 means no cached entry matches the label. The check below relies on this value.
        Dim seleccionado2 As Integer = -1
        For n As Integer = 0 To TodosPermisos.Count - 1
            ' The loop has no Exit For, so if two entries share the name, the last one wins.
            If TodosPermisos(n).usuario = UGNameLabel.Text Then seleccionado2 = n
        Next
        ' A trustee whose permissions could not be read has no entry, so its grid is not edited.
        If seleccionado2 = -1 Then Exit Sub
        ' A release with no focused row, or right of the last column (Col 0), names no cell.
        If PermisListView.FocusedItem Is Nothing Then Exit Sub
        ' The row comes from the focused item rather than from the mouse Y, so the toggle applies
        ' to whichever row holds focus when the button is released.
        Dim Columna As MyCell = WhichCell(PermisListView, e.X, e.Y)
        If Columna.Col = 0 Then Exit Sub
        ' Col - 1 turns the 1-based column from WhichCell into a subitem index.
        If PermisListView.Items(Columna.Row).SubItems(Columna.Col - 1).ForeColor <> Color.DarkGray Then
            ' A greyed (fixed) cell ignores the click entirely. Only columns 2 (allow) and 3
            ' (deny) toggle. A non-greyed click on column 1 skips the toggle but still reaches the
            ' bookkeeping below, which marks the entry changed.
            If Columna.Col = 2 Or Columna.Col = 3 Then
                ' The clicked box is cleared when it shows a tick (Chr(254)) and ticked otherwise.
                If PermisListView.Items(Columna.Row).SubItems(Columna.Col - 1).Text = Chr(254) Then
                    ' Clearing the tick in the grid comes first. The cached flags are cleared only
                    ' in the branches below.
                    PermisListView.Items(Columna.Row).SubItems(Columna.Col - 1).Text = Chr(168)
                    ' Clearing any single permission also clears row 0 in the same column, because
                    ' All permissions no longer holds.
                    If Columna.Col = 2 Then
                        ' Row 0 is tested in the clicked column. When it is greyed, only the cell
                        ' text changes, and neither the row's nor row 0's cached flag is touched.
                        If PermisListView.Items(0).SubItems(Columna.Col - 1).ForeColor <> Color.DarkGray Then
                            ' SubItems(1) is the allow column and equals Col - 1 for Col 2. Grid
                            ' row n and perms(n) describe the same permission.
                            PermisListView.Items(0).SubItems(1).Text = Chr(168)
                            TodosPermisos(seleccionado2).perms(Columna.Row).allow = False
                            TodosPermisos(seleccionado2).perms(0).allow = False
                        End If
                    Else
                        If PermisListView.Items(0).SubItems(Columna.Col - 1).ForeColor <> Color.DarkGray Then
                            PermisListView.Items(0).SubItems(2).Text = Chr(168)
                            TodosPermisos(seleccionado2).perms(Columna.Row).deny = False
                            TodosPermisos(seleccionado2).perms(0).deny = False
                        End If
                    End If
                    ' bOWCheck keeps the last toggle direction of each row. It is False after a
                    ' clear and True after a tick.
                    bOWCheck(Columna.Row) = False
                Else
                    ' Ticking a cell may also tick a whole group, and it clears the opposite
                    ' column wherever that column is editable.
                    PermisListView.Items(Columna.Row).SubItems(Columna.Col - 1).Text = Chr(254)
                    ' Row 0 spreads the tick to rows 1 to 27 in the clicked column and clears the
                    ' opposite column of each row unless it is greyed.
                    If Columna.Row = 0 Then 'Click sobre el checkbox All permissions
                        ' Rows 1 to 27 are every row under All permissions, so the grid must hold
                        ' at least 28 rows.
                        For n = 1 To 27
                            PermisListView.Items(n).SubItems(Columna.Col - 1).Text = Chr(254)
                            If Columna.Col = 2 Then
                                ' The opposite column is touched only when row 0's deny is
                                ' editable. Row 0's deny is then re-cleared on every pass, which
                                ' is harmless, and each member's deny is cleared unless that
                                ' member is greyed.
                                If PermisListView.Items(0).SubItems(2).ForeColor <> Color.DarkGray Then
                                    PermisListView.Items(0).SubItems(2).Text = Chr(168)
                                    TodosPermisos(seleccionado2).perms(0).deny = False
                                    If PermisListView.Items(n).SubItems(2).ForeColor <> Color.DarkGray Then
                                        PermisListView.Items(n).SubItems(2).Text = Chr(168)
                                        TodosPermisos(seleccionado2).perms(n).deny = False
                                    End If
                                End If
                                ' Allow is cached as True for every row, greyed or not, because
                                ' the tick was drawn on all of them above.
                                TodosPermisos(seleccionado2).perms(n).allow = True
                            Else
                                ' This mirrors the allow branch: a deny on All permissions clears
                                ' allows, under the same greyed rules.
                                If PermisListView.Items(0).SubItems(1).ForeColor <> Color.DarkGray Then
                                    PermisListView.Items(0).SubItems(1).Text = Chr(168)
                                    TodosPermisos(seleccionado2).perms(0).allow = False
                                    If PermisListView.Items(n).SubItems(1).ForeColor <> Color.DarkGray Then
                                        PermisListView.Items(n).SubItems(1).Text = Chr(168)
                                        TodosPermisos(seleccionado2).perms(n).allow = False
                                    End If
                                End If
                                ' Deny is cached for every row 1 to 27 to match the ticks just
                                ' drawn.
                                TodosPermisos(seleccionado2).perms(n).deny = True
                            End If
                        Next
                    ElseIf Columna.Row = 1 Then 'Click sobre el check de la categoria propiedades
                        ' Row 1 covers the even rows from 10 to 26. n = 0 gives row 10 and n = 8
                        ' gives row 26, nine rows in all.
                        For n = 0 To 8
                            PermisListView.Items(2 * n + 10).SubItems(Columna.Col - 1).Text = Chr(254)
                            If Columna.Col = 2 Then
                                ' The opposite column is left alone when All permissions there is
                                ' both greyed and ticked, since a fixed entry cannot be cleared.
                                If Not (PermisListView.Items(0).SubItems(2).ForeColor = Color.DarkGray And PermisListView.Items(0).SubItems(2).Text = Chr(254)) Then
                                    If PermisListView.Items(2 * n + 10).SubItems(2).ForeColor <> Color.DarkGray Then
                                        PermisListView.Items(2 * n + 10).SubItems(2).Text = Chr(168)
                                        TodosPermisos(seleccionado2).perms(2 * n + 10).deny = False
                                        ' Clearing a deny inside the group also clears row 0's
                                        ' deny, because not every deny is then set.
                                        PermisListView.Items(0).SubItems(2).Text = Chr(168)
                                        TodosPermisos(seleccionado2).perms(0).deny = False
                                    End If
                                End If
                                ' The member's allow is cached even when its deny is fixed. In
                                ' that case both flags can be True.
                                TodosPermisos(seleccionado2).perms(2 * n + 10).allow = True
                            Else
                                If Not (PermisListView.Items(0).SubItems(1).ForeColor = Color.DarkGray And PermisListView.Items(0).SubItems(1).Text = Chr(254)) Then
                                    If PermisListView.Items(2 * n + 10).SubItems(1).ForeColor <> Color.DarkGray Then
                                        PermisListView.Items(2 * n + 10).SubItems(1).Text = Chr(168)
                                        TodosPermisos(seleccionado2).perms(2 * n + 10).allow = False
                                        PermisListView.Items(0).SubItems(1).Text = Chr(168)
                                        TodosPermisos(seleccionado2).perms(0).allow = False
                                    End If
                                End If
                                TodosPermisos(seleccionado2).perms(2 * n + 10).deny = True
                            End If
                        Next
                    ElseIf Columna.Row = 2 Then 'Click sobre el check de la categoria publicaciones validadas
                        ' Row 2 covers the odd rows from 11 to 27. n = 0 gives row 11 and n = 8
                        ' gives row 27.
                        For n = 0 To 8
                            PermisListView.Items(2 * n + 11).SubItems(Columna.Col - 1).Text = Chr(254)
                            If Columna.Col = 2 Then
                                If Not (PermisListView.Items(0).SubItems(2).ForeColor = Color.DarkGray And PermisListView.Items(0).SubItems(2).Text = Chr(254)) Then
                                    If PermisListView.Items(2 * n + 11).SubItems(2).ForeColor <> Color.DarkGray Then
                                        PermisListView.Items(2 * n + 11).SubItems(2).Text = Chr(168)
                                        TodosPermisos(seleccionado2).perms(2 * n + 11).deny = False
                                        PermisListView.Items(0).SubItems(2).Text = Chr(168)
                                        TodosPermisos(seleccionado2).perms(0).deny = False
                                    End If
                                End If
                                TodosPermisos(seleccionado2).perms(2 * n + 11).allow = True
                            Else
                                If Not (PermisListView.Items(0).SubItems(1).ForeColor = Color.DarkGray And PermisListView.Items(0).SubItems(1).Text = Chr(254)) Then
                                    If PermisListView.Items(2 * n + 11).SubItems(1).ForeColor <> Color.DarkGray Then
                                        PermisListView.Items(2 * n + 11).SubItems(1).Text = Chr(168)
                                        TodosPermisos(seleccionado2).perms(2 * n + 11).allow = False
                                        PermisListView.Items(0).SubItems(1).Text = Chr(168)
                                        TodosPermisos(seleccionado2).perms(0).allow = False
                                    End If
                                End If
                                TodosPermisos(seleccionado2).perms(2 * n + 11).deny = True
                            End If
                        Next
                    End If
                    ' After any group expansion the clicked row itself is set, under the same rule
                    ' that allow and deny exclude each other.
                    If Columna.Col = 2 Then
                        ' The same greyed-and-ticked test on row 0 guards the clicked row, as it
                        ' does the group members.
                        If Not (PermisListView.Items(0).SubItems(2).ForeColor = Color.DarkGray And PermisListView.Items(0).SubItems(2).Text = Chr(254)) Then
                            If PermisListView.Items(Columna.Row).SubItems(2).ForeColor <> Color.DarkGray Then
                                PermisListView.Items(Columna.Row).SubItems(2).Text = Chr(168)
                                PermisListView.Items(0).SubItems(2).Text = Chr(168)
                                TodosPermisos(seleccionado2).perms(Columna.Row).deny = False
                                TodosPermisos(seleccionado2).perms(0).deny = False
                            End If
                        End If
                        ' The clicked row's allow is cached as True even when its deny is fixed
                        ' and stays ticked.
                        TodosPermisos(seleccionado2).perms(Columna.Row).allow = True
                    Else
                        If Not (PermisListView.Items(0).SubItems(1).ForeColor = Color.DarkGray And PermisListView.Items(0).SubItems(1).Text = Chr(254)) Then
                            If PermisListView.Items(Columna.Row).SubItems(1).ForeColor <> Color.DarkGray Then
                                PermisListView.Items(Columna.Row).SubItems(1).Text = Chr(168)
                                PermisListView.Items(0).SubItems(1).Text = Chr(168)
                                TodosPermisos(seleccionado2).perms(Columna.Row).allow = False
                                TodosPermisos(seleccionado2).perms(0).allow = False
                            End If
                        End If
                        ' For a deny click, the clicked row's deny is cached as True, mirroring
                        ' the allow case.
                        TodosPermisos(seleccionado2).perms(Columna.Row).deny = True
                    End If
                    ' Ticking sets bOWCheck for the clicked row. The clearing branch above sets it
                    ' back to False.
                    bOWCheck(Columna.Row) = True
                End If
            End If
            ' Permissions is a structure, so the flag cannot be set through the indexed value. A
            ' fresh value is built and stored instead. perms is an array, a reference type, so the
            ' new value shares it and keeps the edits made above. Re-adding moves the entry to the
            ' end, so any index held for it before this point is stale.
            If TodosPermisos(seleccionado2).modificado = False Then
                ' A new structure starts with every field at its default, so only modificado,
                ' usuario and perms need setting.
                Dim perm As Permissions
                perm.modificado = True
                perm.usuario = TodosPermisos(seleccionado2).usuario
                perm.perms = TodosPermisos(seleccionado2).perms
                TodosPermisos.RemoveAt(seleccionado2)
                TodosPermisos.Add(perm)
            End If
            ' Records that the grid has unsaved permission changes.
            permisChange = True
            ' Accept, Cancel and Apply light up after any accepted click, including clicks that
            ' changed no tick.
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Turns a mouse X into a 1-based column number by walking the running column widths. The row
    ''' is taken from the focused item, not from Y. With widths 200, 60 and 60, X = 230 falls in
    ''' 200..260 and gives column 2. X = 200 touches two columns and resolves to column 1 because
    ''' the first match wins.
    ''' </summary>
    Private Function WhichCell(ByVal lvw As ListView, ByVal X As Integer, ByVal Y As Integer) As MyCell
        ' col stays 0 when no column spans X, for example when X is past the total width. Callers
        ' read 0 as "no cell".
        Dim col As Integer
        Dim width1 As Integer = 0
        Dim width2 As Integer = 0
        For n As Integer = 0 To PermisListView.Columns.Count - 1
            width2 = width2 + PermisListView.Columns(n).Width
            ' Both bounds are inclusive, so a shared border matches the left column first.
            If width1 <= X And X <= width2 Then
                col = n + 1
                Exit For
            Else
                ' The left edge advances only on a miss, so width1 always trails width2 by exactly
                ' the column just tested.
                width1 = width1 + PermisListView.Columns(n).Width
            End If
        Next
        Dim myRes As MyCell
        myRes.Col = col
        ' This throws if nothing is focused, which is why the caller checks FocusedItem first.
        myRes.Row = PermisListView.FocusedItem.Index
        Return myRes
    End Function
    Private Sub UsersGroupsListView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UsersGroupsListView.Click
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        ' The distinguished name of the account being edited is resolved once, and every
        ' permission lookup below reuses it.
        Dim userDN As String = UserClass.GetUserDN(Usuario)
        For Each x As ListViewItem In UsersGroupsListView.SelectedItems
            ' With several items selected, seleccionado and the label end up on the last one
            ' processed.
            seleccionado = x.Index
            UGNameLabel.Text = x.Text
            Dim fallo As Boolean = False
            Dim encontrado As Boolean = False
            Dim itemencontrado As Integer = 0
            ' The lookup is by exact name, and the first match stops the search.
            For i As Integer = 0 To TodosPermisos.Count - 1
                Dim permisactual As Permissions = TodosPermisos(i)
                If permisactual.usuario = x.Text Then
                    encontrado = True
                    itemencontrado = i
                    Exit For
                End If
            Next
            If encontrado = False Then
                ' The item index keeps later lookups tied to this item's text.
                Dim itemadd As Integer = x.Index
                ' An upper bound of 27 gives 28 slots, one for each grid row from 0 to 27.
                Dim tempacl(27) As allowDeny
                For i As Integer = 0 To 27
                    Try
                        ' The display text of the row is passed as the permission name. The
                        ' returned array is read as allow, deny, fixed allow and fixed deny at
                        ' indexes 0 to 3.
                        Dim permsok() As Boolean = MailClass.GetAcePermissionUserNT(UsersGroupsListView.Items(itemadd).Text, userDN, PermisListView.Items(i).SubItems(0).Text)
                        ' The fixed flags are stored before allow and deny. A failed row keeps all
                        ' four at False.
                        tempacl(i).fijoA = permsok(2)
                        tempacl(i).fijoD = permsok(3)
                        If permsok(0) = True Then
                            tempacl(i).allow = True
                        Else
                            tempacl(i).allow = False
                        End If
                        If permsok(1) = True Then
                            tempacl(i).deny = True
                        Else
                            tempacl(i).deny = False
                        End If
                    Catch ex As Exception
                        MsgBox("Error al obtener el permiso " & PermisListView.Items(i).SubItems(0).Text & "sobre el usuario " & userDN & " de " & UsersGroupsListView.Items(itemadd).Text & ex.Message)
                        fallo = True
                        ' Every panel except Security is hidden, and Security fills the form.
                        GeneralPanel.Visible = False
                        SecurityPanel.Dock = DockStyle.Fill
                        AccountPanel.Visible = False
                        ProfilePanel.Visible = False
                        ExchGneralPanel.Visible = False
                        EchMailPanel.Visible = False
                        EchGenFeaturesPanel.Visible = False
                        ExchAdvFeaturesPanel.Visible = False
                        ObjectPanel.Visible = False
                        MemberOfPanel.Visible = False
                        SecurityPanel.Visible = True
                    End Try
                Next
                ' The entry is cached even after a failure, so the grid can be drawn from it. It
                ' is dropped again at the end of the pass.
                Dim temperms As Permissions
                temperms.perms = tempacl
                temperms.modificado = False
                temperms.usuario = UsersGroupsListView.Items(x.Index).Text
                TodosPermisos.Add(temperms)
                ' Add appends, so the new entry is always the last index.
                itemencontrado = TodosPermisos.Count - 1
                UGNameLabel.Text = TodosPermisos(itemencontrado).usuario
                ' A greyed box marks a fixed permission, and PermisListView_MouseUp ignores clicks
                ' on it.
                For n As Integer = 0 To 27
                    ' Every row's text and colour is set here, so nothing from the previously
                    ' shown principal remains.
                    If TodosPermisos(itemencontrado).perms(n).allow = True Then
                        PermisListView.Items(n).SubItems(1).Text = Chr(254)
                        If TodosPermisos(itemencontrado).perms(n).fijoA = True Then
                            PermisListView.Items(n).SubItems(1).ForeColor = Color.DarkGray
                        Else
                            PermisListView.Items(n).SubItems(1).ForeColor = Color.Black
                        End If
                    Else
                        PermisListView.Items(n).SubItems(1).Text = Chr(168)
                        PermisListView.Items(n).SubItems(1).ForeColor = Color.Black
                    End If
                    If TodosPermisos(itemencontrado).perms(n).deny = True Then
                        PermisListView.Items(n).SubItems(2).Text = Chr(254)
                        If TodosPermisos(itemencontrado).perms(n).fijoD = True Then
                            PermisListView.Items(n).SubItems(2).ForeColor = Color.DarkGray
                        Else
                            PermisListView.Items(n).SubItems(2).ForeColor = Color.Black
                        End If
                    Else
                        PermisListView.Items(n).SubItems(2).Text = Chr(168)
                        PermisListView.Items(n).SubItems(2).ForeColor = Color.Black
                    End If
                Next
            Else
                ' A cached principal is redrawn exactly as above, using the flags the user may
                ' have edited since.
                For n As Integer = 0 To 27
                    If TodosPermisos(itemencontrado).perms(n).allow = True Then
                        PermisListView.Items(n).SubItems(1).Text = Chr(254)
                        If TodosPermisos(itemencontrado).perms(n).fijoA = True Then
                            PermisListView.Items(n).SubItems(1).ForeColor = Color.DarkGray
                        Else
                            PermisListView.Items(n).SubItems(1).ForeColor = Color.Black
                        End If
                    Else
                        PermisListView.Items(n).SubItems(1).Text = Chr(168)
                        PermisListView.Items(n).SubItems(1).ForeColor = Color.Black
                    End If
                    If TodosPermisos(itemencontrado).perms(n).deny = True Then
                        PermisListView.Items(n).SubItems(2).Text = Chr(254)
                        If TodosPermisos(itemencontrado).perms(n).fijoD = True Then
                            PermisListView.Items(n).SubItems(2).ForeColor = Color.DarkGray
                        Else
                            PermisListView.Items(n).SubItems(2).ForeColor = Color.Black
                        End If
                    Else
                        PermisListView.Items(n).SubItems(2).Text = Chr(168)
                        PermisListView.Items(n).SubItems(2).ForeColor = Color.Black
                    End If
                Next
            End If
            ' Only a first fetch can set fallo. Removing that entry makes the next click query the
            ' directory again.
            If fallo Then TodosPermisos.RemoveAt(itemencontrado)
        Next
        ' The wait cursor is restored only after every selected item has been handled.
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub
    ''' <summary>
    ''' The drop-down opens only when tieneMAilbox is True. Otherwise a message is shown and the
    ''' menu stays closed.
    ''' </summary>
    Private Sub ExchangeToolStripSplitButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExchangeToolStripSplitButton.Click
        If tieneMAilbox = False Then
            MsgBox("EL usuario no tiene buzón de correo")
        Else
            ExchangeToolStripSplitButton.ShowDropDown()
        End If
    End Sub
    ''' <summary>
    ''' Objeto is read after the picker closes. An empty string means nothing was chosen.
    ''' </summary>
    Private Sub AddPButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddPButton.Click
        ' ShowDialog blocks, so Objeto is read only after the picker closes.
        añadir.Solo("usergroup")
        añadir.ShowDialog()
        If Objeto <> "" Then
            Dim pleaseAdd As Boolean = True
            ' Duplicates are found by comparing exact display text against the principals already
            ' listed.
            For n As Integer = 0 To UsersGroupsListView.Items.Count - 1
                ' A match with an already listed principal blocks the add, and a message is shown.
                If UsersGroupsListView.Items(n).Text = Objeto Then
                    pleaseAdd = False
                End If
            Next
            If pleaseAdd Then
                ' usersadd marks that principals were added since the form loaded.
                usersadd = True
                Dim listitm As New ListViewItem(Objeto)
                UsersGroupsListView.Items.Add(listitm)
                ' A new principal starts with allow on row 1 and on rows 10, 12, ..., 26, and
                ' nothing else. The grid is redrawn below to match.
                Dim temacl(27) As allowDeny
                For i As Integer = 0 To 27
                    temacl(i).allow = False
                    temacl(i).deny = False
                Next
                ' Row 1 is the group row for the even rows ticked below.
                temacl(1).allow = True
                For i As Integer = 0 To 8
                    temacl(2 * i + 10).allow = True  ' Lectura
                Next
                ' modificado, fijoA and fijoD are left at their defaults of False, so the new
                ' principal shows no greyed cells.
                Dim temperms As Permissions
                temperms.perms = temacl
                temperms.usuario = Objeto
                TodosPermisos.Add(temperms)
                seleccionado = TodosPermisos.Count - 1
                UGNameLabel.Text = Objeto
                ' Text and colour are both reset, so no tick or grey from the previous principal
                ' remains.
                For i As Integer = 0 To 27
                    PermisListView.Items(i).SubItems(1).Text = Chr(168)
                    PermisListView.Items(i).SubItems(2).Text = Chr(168)
                    PermisListView.Items(i).SubItems(1).ForeColor = Color.Black
                    PermisListView.Items(i).SubItems(2).ForeColor = Color.Black
                Next
                ' These ticks match the flags just cached in temacl.
                PermisListView.Items(1).SubItems(1).Text = Chr(254)
                For i As Integer = 0 To 8
                    PermisListView.Items(2 * i + 10).SubItems(1).Text = Chr(254)
                Next
                AcceptButton.Enabled = True
                ApplyButton.Enabled = True
                CancelButton.Enabled = True
            Else
                MsgBox(Objeto & " ya tiene permisos")
            End If
        Else
            MsgBox("No se ha seleccionado ningún elemento al que otorgarle permisos")
        End If
    End Sub

    ''' <summary>
    ''' Names of removed principals are queued in UsersToRemove, and their cached entries are
    ''' dropped.
    ''' </summary>
    Private Sub RemovePButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemovePButton.Click
        ' Every selected principal is handled in one click.
        Dim list As ListView.SelectedListViewItemCollection = UsersGroupsListView.SelectedItems
        If list.Count > 0 Then
            usersremove = True
            For Each item In list
                ' The name is queued whether or not its permissions were ever read.
                UsersToRemove.Add(item.text)
                For n As Integer = 0 To TodosPermisos.Count - 1
                    ' Exit For is needed because RemoveAt shifts later entries, while the loop
                    ' bound was fixed when the loop began.
                    If TodosPermisos(n).usuario = item.text Then
                        TodosPermisos.RemoveAt(n)
                        item.Remove()
                        Exit For
                    End If
                Next
            Next
            ' After removal the view falls back to the first cached entry.
            seleccionado = 0
            ' With no cached entries left, the grid and label keep their previous contents.
            If TodosPermisos.Count > 0 Then
                UGNameLabel.Text = TodosPermisos(0).usuario
                ' Each row is redrawn from the first entry, the same way as on a list click.
                For n As Integer = 0 To 27
                    If TodosPermisos(0).perms(n).allow = True Then
                        PermisListView.Items(n).SubItems(1).Text = Chr(254)
                        If TodosPermisos(0).perms(n).fijoA = True Then
                            PermisListView.Items(n).SubItems(1).ForeColor = Color.DarkGray
                        Else
                            PermisListView.Items(n).SubItems(1).ForeColor = Color.Black
                        End If
                    Else
                        PermisListView.Items(n).SubItems(1).Text = Chr(168)
                        PermisListView.Items(n).SubItems(1).ForeColor = Color.Black
                    End If
                    If TodosPermisos(0).perms(n).deny = True Then
                        PermisListView.Items(n).SubItems(2).Text = Chr(254)
                        If TodosPermisos(0).perms(n).fijoD = True Then
                            PermisListView.Items(n).SubItems(2).ForeColor = Color.DarkGray
                        Else
                            PermisListView.Items(n).SubItems(2).ForeColor = Color.Black
                        End If
                    Else
                        PermisListView.Items(n).SubItems(2).Text = Chr(168)
                        PermisListView.Items(n).SubItems(2).ForeColor = Color.Black
                    End If
                Next
            End If
            AcceptButton.Enabled = True
            ApplyButton.Enabled = True
            CancelButton.Enabled = True
        Else
            MsgBox("No se ha seleccionado ningún elemento a eliminar")
        End If
    End Sub

    ''' <summary>
    ''' Opening the drop-down counts as a change of the deprovisioning date even if no new date is
    ''' picked. While primera is True nothing is recorded.
    ''' </summary>
    Private Sub ExDateTimePicker_DropDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExDateTimePicker.DropDown
        ' Changes made while primera is True are not recorded.
        If primera = False Then
            datechange = True
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Only the buttons are enabled here. Unlike the date picker, no flag records the change.
    ''' </summary>
    Private Sub SimpleDisplayNameTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SimpleDisplayNameTextBox.TextChanged
        If primera = False Then
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Like the display name, this records no flag. Only the buttons are enabled.
    ''' </summary>
    Private Sub HideEchCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HideEchCheckBox.CheckedChanged
        If primera = False Then
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Only the buttons react to the lock box. No flag is set here.
    ''' </summary>
    Private Sub LockedCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LockedCheckBox.CheckedChanged
        If primera = False Then
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
        End If
    End Sub
End Class
