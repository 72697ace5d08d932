Partial Public Class PropiedadesGrupo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Removes the manager shown in ManagerTextBox. When the box is already empty, the form state
    ''' is left as is and only a message appears. Otherwise managedbychanged records the removal,
    ''' and the manager-specific PropertiesButton and ChangelistCheckBox are turned off because no
    ''' manager is left for them to act on.
    ''' </summary>
    Private Sub ClearButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ClearButton.Click
        'Eliminamos el manager de la ventana
        If ManagerTextBox.Text <> "" Then
            ManagerTextBox.Text = ""
            PropertiesButton.Enabled = False
            ChangelistCheckBox.Enabled = False
            managedbychanged = True

            ' Any pending edit enables the three dialog buttons; the change handlers in this file
            ' end the same way.
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
        Else
            MsgBox("No hay un administrador que quitar")
        End If
    End Sub

    Private Sub ManagedByToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ManagedByToolStripButton.Click
        ' The panel switch is kept in its own method so it can be reused apart from the toolbar
        ' click.
        SelectManagedBy()
    End Sub

    ''' <summary>
    ''' Shows only the manager panel. Every other panel is hidden, and the target is docked to fill
    ''' so it takes the whole area. ObjectToolStripButton_Click and SelectSecurity follow the same
    ''' pattern, so a panel added to the form must be hidden in each of these lists or it would stay
    ''' visible under the chosen one.
    ''' </summary>
    Private Sub SelectManagedBy()
        'Pasamos a la pantalla de manager
        GeneralPanel.Visible = False
        ManagedByPanel.Dock = DockStyle.Fill
        MembersPanel.Visible = False
        MemberOfPanel.Visible = False
        ExchGeneralPanel.Visible = False
        EchMailPanel.Visible = False
        ExchAdvFeaturesPanel.Visible = False
        ManagedByPanel.Visible = True
        ObjectPanel.Visible = False
        SecurityPanel.Visible = False
    End Sub

    ''' <summary>
    ''' Same panel switch as SelectManagedBy, with the object panel as the one left visible and
    ''' docked to fill.
    ''' </summary>
    Private Sub ObjectToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ObjectToolStripButton.Click
        'Pasamos a la pantalla del objeto
        GeneralPanel.Visible = False
        ObjectPanel.Dock = DockStyle.Fill
        MembersPanel.Visible = False
        MemberOfPanel.Visible = False
        ExchGeneralPanel.Visible = False
        EchMailPanel.Visible = False
        ExchAdvFeaturesPanel.Visible = False
        ManagedByPanel.Visible = False
        ObjectPanel.Visible = True
        SecurityPanel.Visible = False
    End Sub

    Private Sub PermisListView_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PermisListView.MouseUp
        'Cambiamos el valor de los permisos, los activamos o desactivamos
        Dim PermisEditar As Integer = -1

        ' Finds the entry whose name is shown in UGNameLabel. There is no Exit For, so the last
        ' match wins; if nothing matches (none is listed, or its rights could not be read), the
        ' grid is not edited.
        For i = 0 To TodosPermisos.Count - 1
            Dim cadena2 As Permissions
            cadena2 = TodosPermisos.Item(i)
            If cadena2.usuario = UGNameLabel.Text Then
                PermisEditar = i
            End If
        Next
        ' Without a cached entry there is nothing to write the change to. Entries are created only
        ' when a name is clicked in UsersGroupsListView_Click.
        If PermisEditar = -1 Then Exit Sub

        Dim miCelda As MyCell

        ' A release with no focused row, or right of the last column (Col 0), names no cell.
        If PermisListView.FocusedItem Is Nothing Then Exit Sub
        ' WhichCell returns a 1-based column, so Col 2 is SubItems(1), the allow column, and Col 3
        ' is SubItems(2), the deny column.
        miCelda = WhichCell(PermisListView, e.X, e.Y)
        If miCelda.Col = 0 Then Exit Sub

        ' Gray marks a ticked right that was reported as fixed when loaded (fijoA or fijoD), and
        ' such cells reject the click. Col is one above the SubItems index, hence Col - 1.
        If PermisListView.Items(miCelda.Row).SubItems(miCelda.Col - 1).ForeColor <> Color.DarkGray Then
            ' Only the allow and deny columns toggle anything; for the first column the cell is
            ' left as it is.
            If miCelda.Col = 2 Or miCelda.Col = 3 Then
                ' The clicked cell is cleared when it shows a tick (Chr(254)) and set otherwise.
                If PermisListView.Items(miCelda.Row).SubItems(miCelda.Col - 1).Text = Chr(254) Then
                    PermisListView.Items(miCelda.Row).SubItems(miCelda.Col - 1).Text = Chr(168)
                    If miCelda.Col = 2 Then
                        PermisListView.Items(0).SubItems(1).Text = Chr(168)
                        Dim cadena As Permissions
                        cadena = TodosPermisos.Item(PermisEditar)
                        cadena.perms(0).allow = False
                        cadena = TodosPermisos.Item(PermisEditar)
                        cadena.perms(miCelda.Row).allow = False
                    Else
                        PermisListView.Items(0).SubItems(2).Text = Chr(168)
                        Dim cadena As Permissions
                        cadena = TodosPermisos.Item(PermisEditar)
                        cadena.perms(0).deny = False
                        cadena = TodosPermisos.Item(PermisEditar)
                        cadena.perms(miCelda.Row).deny = False
                    End If
                    ' bOWCheck keeps, per row, whether the last accepted click ticked (True) or
                    ' cleared (False) one of that row's cells, in either column.
                    bOWCheck(miCelda.Row) = False
                Else
                    ' Setting a cell: the row branches below first propagate the tick to dependent
                    ' rows, and the block after them then handles the clicked row itself.
                    PermisListView.Items(miCelda.Row).SubItems(miCelda.Col - 1).Text = Chr(254)
                    ' Row 0 ticks the same column in rows 1 to 9, skipping gray cells, stores
                    ' allow or deny in perms(j), and clears the opposite side. Example: ticking
                    ' row 0 deny with nothing gray clears allow in rows 0 to 9 and sets deny in
                    ' perms(1) through perms(9).
                    If miCelda.Row = 0 Then
                        For j = 1 To 9
                            If PermisListView.Items(j).SubItems(miCelda.Col - 1).ForeColor <> Color.DarkGray Then
                                PermisListView.Items(j).SubItems(miCelda.Col - 1).Text = Chr(254)
                                If miCelda.Col = 2 Then
                                    ' The opposite cell of row j is cleared only inside this
                                    ' check, so it stays as it was whenever row 0's opposite cell
                                    ' is gray.
                                    If PermisListView.Items(0).SubItems(2).ForeColor <> Color.DarkGray Then
                                        PermisListView.Items(0).SubItems(2).Text = Chr(168)
                                        Dim cadena As Permissions
                                        cadena = TodosPermisos.Item(PermisEditar)
                                        cadena.perms(0).deny = False

                                        If PermisListView.Items(j).SubItems(2).ForeColor <> Color.DarkGray Then
                                            PermisListView.Items(j).SubItems(2).Text = Chr(168)
                                            Dim cadena2 As Permissions
                                            cadena2 = TodosPermisos.Item(PermisEditar)
                                            cadena2.perms(j).deny = False
                                        End If
                                    End If
                                    Dim cadena3 As Permissions
                                    cadena3 = TodosPermisos.Item(PermisEditar)
                                    cadena3.perms(j).allow = True
                                Else
                                    If PermisListView.Items(0).SubItems(1).ForeColor <> Color.DarkGray Then
                                        PermisListView.Items(0).SubItems(1).Text = Chr(168)
                                        Dim cadena As Permissions
                                        cadena = TodosPermisos.Item(PermisEditar)
                                        cadena.perms(0).allow = False

                                        If PermisListView.Items(j).SubItems(1).ForeColor <> Color.DarkGray Then
                                            PermisListView.Items(j).SubItems(1).Text = Chr(168)
                                            Dim cadena2 As Permissions
                                            cadena2 = TodosPermisos.Item(PermisEditar)
                                            cadena2.perms(j).allow = False
                                        End If
                                    End If
                                    Dim cadena3 As Permissions
                                    cadena3 = TodosPermisos.Item(PermisEditar)
                                    cadena3.perms(j).deny = True
                                End If
                            End If
                        Next
                    ElseIf miCelda.Row = 1 Then
                        ' Row 1 also ticks row 8 in the same column, stores that side in perms(8),
                        ' and clears row 8's opposite side and row 0's, under the same gray checks
                        ' as the loop above.
                        PermisListView.Items(8).SubItems(miCelda.Col - 1).Text = Chr(254)
                        If miCelda.Col = 2 Then
                            If PermisListView.Items(0).SubItems(2).ForeColor <> Color.DarkGray Then
                                PermisListView.Items(0).SubItems(2).Text = Chr(168)
                                Dim cadena As Permissions
                                cadena = TodosPermisos.Item(PermisEditar)
                                cadena.perms(0).deny = False

                                If PermisListView.Items(8).SubItems(2).ForeColor <> Color.DarkGray Then
                                    PermisListView.Items(8).SubItems(2).Text = Chr(168)
                                    Dim cadena2 As Permissions
                                    cadena2 = TodosPermisos.Item(PermisEditar)
                                    cadena2.perms(8).deny = False
                                End If
                            End If
                            Dim cadena3 As Permissions
                            cadena3 = TodosPermisos.Item(PermisEditar)
                            cadena3.perms(8).allow = True
                        Else
                            If PermisListView.Items(0).SubItems(1).ForeColor <> Color.DarkGray Then
                                PermisListView.Items(0).SubItems(1).Text = Chr(168)
                                Dim cadena As Permissions
                                cadena = TodosPermisos.Item(PermisEditar)
                                cadena.perms(0).allow = False

                                If PermisListView.Items(8).SubItems(1).ForeColor <> Color.DarkGray Then
                                    PermisListView.Items(8).SubItems(1).Text = Chr(168)
                                    Dim cadena2 As Permissions
                                    cadena2 = TodosPermisos.Item(PermisEditar)
                                    cadena2.perms(8).allow = False
                                End If
                            End If
                            Dim cadena3 As Permissions
                            cadena3 = TodosPermisos.Item(PermisEditar)
                            cadena3.perms(8).deny = True
                        End If

                    ElseIf miCelda.Row = 2 Then
                        ' Row 2 ticks two dependent rows, 9 and then 5, each handled exactly like
                        ' row 8 under row 1.
                        PermisListView.Items(9).SubItems(miCelda.Col - 1).Text = Chr(254)
                        If miCelda.Col = 2 Then
                            If PermisListView.Items(0).SubItems(2).ForeColor <> Color.DarkGray Then
                                PermisListView.Items(0).SubItems(2).Text = Chr(168)
                                Dim cadena As Permissions
                                cadena = TodosPermisos.Item(PermisEditar)
                                cadena.perms(0).deny = False

                                If PermisListView.Items(9).SubItems(2).ForeColor <> Color.DarkGray Then
                                    PermisListView.Items(9).SubItems(2).Text = Chr(168)
                                    Dim cadena2 As Permissions
                                    cadena2 = TodosPermisos.Item(PermisEditar)
                                    cadena2.perms(9).deny = False
                                End If
                            End If
                            Dim cadena3 As Permissions
                            cadena3 = TodosPermisos.Item(PermisEditar)
                            cadena3.perms(9).allow = True
                        Else
                            If PermisListView.Items(0).SubItems(1).ForeColor <> Color.DarkGray Then
                                PermisListView.Items(0).SubItems(1).Text = Chr(168)
                                Dim cadena As Permissions
                                cadena = TodosPermisos.Item(PermisEditar)
                                cadena.perms(0).allow = False

                                If PermisListView.Items(9).SubItems(1).ForeColor <> Color.DarkGray Then
                                    PermisListView.Items(9).SubItems(1).Text = Chr(168)
                                    Dim cadena2 As Permissions
                                    cadena2 = TodosPermisos.Item(PermisEditar)
                                    cadena2.perms(9).allow = False
                                End If
                            End If
                            Dim cadena3 As Permissions
                            cadena3 = TodosPermisos.Item(PermisEditar)
                            cadena3.perms(9).deny = True
                        End If

                        PermisListView.Items(5).SubItems(miCelda.Col - 1).Text = Chr(254)
                        If miCelda.Col = 2 Then
                            If PermisListView.Items(0).SubItems(2).ForeColor <> Color.DarkGray Then
                                PermisListView.Items(0).SubItems(2).Text = Chr(168)
                                Dim cadena As Permissions
                                cadena = TodosPermisos.Item(PermisEditar)
                                cadena.perms(0).deny = False

                                If PermisListView.Items(5).SubItems(2).ForeColor <> Color.DarkGray Then
                                    PermisListView.Items(5).SubItems(2).Text = Chr(168)
                                    Dim cadena2 As Permissions
                                    cadena2 = TodosPermisos.Item(PermisEditar)
                                    cadena2.perms(5).deny = False
                                End If
                            End If
                            Dim cadena3 As Permissions
                            cadena3 = TodosPermisos.Item(PermisEditar)
                            cadena3.perms(5).allow = True
                        Else
                            If PermisListView.Items(0).SubItems(1).ForeColor <> Color.DarkGray Then
                                PermisListView.Items(0).SubItems(1).Text = Chr(168)
                                Dim cadena As Permissions
                                cadena = TodosPermisos.Item(PermisEditar)
                                cadena.perms(0).allow = False

                                If PermisListView.Items(5).SubItems(1).ForeColor <> Color.DarkGray Then
                                    PermisListView.Items(5).SubItems(1).Text = Chr(168)
                                    Dim cadena2 As Permissions
                                    cadena2 = TodosPermisos.Item(PermisEditar)
                                    cadena2.perms(5).allow = False
                                End If
                            End If
                            Dim cadena3 As Permissions
                            cadena3 = TodosPermisos.Item(PermisEditar)
                            cadena3.perms(5).deny = True
                        End If
                    End If

                    ' The clicked row itself: the chosen side is stored in perms(row), and the
                    ' opposite side is cleared on screen and in perms for both this row and row 0,
                    ' unless those cells are gray. When the clicked row is 0, both checks fall on
                    ' row 0.
                    If miCelda.Col = 2 Then
                        If PermisListView.Items(0).SubItems(2).ForeColor <> Color.DarkGray Then
                            PermisListView.Items(0).SubItems(2).Text = Chr(168)
                            Dim cadena As Permissions
                            cadena = TodosPermisos.Item(PermisEditar)
                            cadena.perms(0).deny = False

                            If PermisListView.Items(miCelda.Row).SubItems(2).ForeColor <> Color.DarkGray Then
                                PermisListView.Items(miCelda.Row).SubItems(2).Text = Chr(168)
                                Dim cadena2 As Permissions
                                cadena2 = TodosPermisos.Item(PermisEditar)
                                cadena2.perms(miCelda.Row).deny = False
                            End If
                        End If
                        Dim cadena3 As Permissions
                        cadena3 = TodosPermisos.Item(PermisEditar)
                        cadena3.perms(miCelda.Row).allow = True
                    Else
                        If PermisListView.Items(0).SubItems(1).ForeColor <> Color.DarkGray Then
                            PermisListView.Items(0).SubItems(1).Text = Chr(168)
                            Dim cadena As Permissions
                            cadena = TodosPermisos.Item(PermisEditar)
                            cadena.perms(0).allow = False

                            If PermisListView.Items(miCelda.Row).SubItems(1).ForeColor <> Color.DarkGray Then
                                PermisListView.Items(miCelda.Row).SubItems(1).Text = Chr(168)
                                Dim cadena2 As Permissions
                                cadena2 = TodosPermisos.Item(PermisEditar)
                                cadena2.perms(miCelda.Row).allow = False
                            End If
                        End If
                        Dim cadena3 As Permissions
                        cadena3 = TodosPermisos.Item(PermisEditar)
                        cadena3.perms(miCelda.Row).deny = True
                    End If

                    ' Recorded as ticked; the clearing branch above records False for the same
                    ' row.
                    bOWCheck(miCelda.Row) = True
                End If
            End If
            If Not TodosPermisos.Item(PermisEditar).modificado Then
                Dim modPerm As New Permissions
                modPerm.usuario = TodosPermisos.Item(PermisEditar).usuario
                modPerm.modificado = True
                modPerm.perms = TodosPermisos.Item(PermisEditar).perms
                TodosPermisos.RemoveAt(PermisEditar)
                TodosPermisos.Add(modPerm)
            End If

            ' permisChange is set for any click on a non-gray cell and sits alongside the
            ' per-entry modificado flags, which say which names were edited.
            permisChange = True

            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Maps a mouse position to a grid cell. Col comes from summing column widths from the left
    ''' until X falls inside one, and Row is the focused item's index. Col stays 0 when no column
    ''' contains X. Example: with widths 200, 60 and 60 and X = 230, the first pass gives L=0, R=200
    ''' with no match, and the second gives L=200, R=260, so Col = 2, the allow column. X = 200 lies
    ''' on both edges, and the first column wins because both bounds are inclusive.
    ''' </summary>
    Private Function WhichCell(lvw As ListView, X As Integer, Y As Integer) As MyCell
        Dim ThisCell As MyCell
        Dim L As Integer
        Dim R As Integer

        L = 0
        R = 0

        ' Widths are read from PermisListView itself, the only grid this function is called for.
        For i = 0 To PermisListView.Columns.Count - 1
            'the right is the left plus the width of the 'current column
            R = R + PermisListView.Columns(i).Width

            'Check the X coordinate against the L and R
            If (L <= X) And (X <= R) Then
                ThisCell.Col = i + 1
                Exit For
            End If

            'Set the left variable to the current R value, so the L value
            'works through each column sequentially
            L = L + PermisListView.Columns(i).Width
        Next

        ' Row comes from FocusedItem, so callers must first check that it is not Nothing, as
        ' PermisListView_MouseUp does.
        ThisCell.Row = PermisListView.FocusedItem.Index

        Return ThisCell
    End Function

    Private Sub UsersGroupsListView_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles UsersGroupsListView.Click
        'Cambiamos los permisos de la lista en función del usuario o grupo seleccionado

        Me.Cursor = Cursors.WaitCursor

        Dim SelectedItems As ListView.SelectedListViewItemCollection = UsersGroupsListView.SelectedItems
        ' The group's DN is computed once and passed to every rights query in the loop.
        Dim dn As String = GenericClass.GetDN(Grupo)

        For Each LVI As ListViewItem In SelectedItems
            seleccionado = LVI.Index
            ' UGNameLabel is the key PermisListView_MouseUp uses to find the entry it edits.
            UGNameLabel.Text = LVI.Text

            Dim encontrado As Boolean = False
            Dim indice As Integer = 0

            ' Looks for a cached entry by name; the first match wins here, while the search in
            ' PermisListView_MouseUp keeps the last.
            For j = 0 To TodosPermisos.Count - 1
                Dim cadena As Permissions
                cadena = TodosPermisos.Item(j)
                If cadena.usuario = LVI.Text Then
                    encontrado = True
                    indice = j
                    Exit For
                End If
            Next

            If encontrado = False Then
                Dim index As Integer = LVI.Index
                Dim data(9) As allowDeny

                'Obtenemos permisos
                For k = 0 To 9
                    Try
                        ' The right is named by the text in the grid's first column for row k,
                        ' which ties grid row k to perms(k). The returned array is read as allow,
                        ' deny, fixed allow and fixed deny at indexes 0 to 3.
                        Dim arrPermisos = MailClass.GetAcePermissionNT(UsersGroupsListView.Items(index).Text, dn, PermisListView.Items(k).SubItems(0).Text)
                        data(k).fijoA = arrPermisos(2)
                        data(k).fijoD = arrPermisos(3)
                        If arrPermisos(0) = True Then
                            data(k).allow = True

                        Else
                            data(k).allow = False

                        End If
                        If arrPermisos(1) = True Then
                            data(k).deny = True

                        Else
                            data(k).deny = False

                        End If
                    Catch ex As Exception
                        ' A failed row shows a message, switches to the security panel and moves
                        ' on to the next row. The entry is still added below, so this name is not
                        ' queried again on later clicks.
                        MsgBox("Error al obtener el permiso " + PermisListView.Items(k).SubItems(0).Text + "sobre el grupo" + dn + "concedido a " + UsersGroupsListView.Items(index).Text + ex.Message)
                        GeneralPanel.Visible = False
                        SecurityPanel.Dock = DockStyle.Fill
                        MembersPanel.Visible = False
                        MemberOfPanel.Visible = False
                        ExchGeneralPanel.Visible = False
                        EchMailPanel.Visible = False
                        ExchAdvFeaturesPanel.Visible = False
                        ManagedByPanel.Visible = False
                        ObjectPanel.Visible = False
                        SecurityPanel.Visible = True
                    End Try
                Next

                ' modificado starts False; PermisListView_MouseUp sets it on the first edit of
                ' this entry.
                Dim permission As New Permissions
                permission.perms = data
                permission.modificado = False
                permission.usuario = UsersGroupsListView.Items(index).Text
                TodosPermisos.Add(permission)

                ' The new entry is the last one in the list, so its index is Count - 1.
                indice = TodosPermisos.Count - 1
                UGNameLabel.Text = TodosPermisos.Item(indice).usuario

                'Ya tenemos todo
                For i = 0 To 9
                    ' Each cell is painted Chr(254) when the right is set and Chr(168) otherwise.
                    ' A set right that is fixed is drawn gray, which PermisListView_MouseUp treats
                    ' as locked. A fixed right that is not set is still drawn black and can be
                    ' clicked.
                    If TodosPermisos.Item(indice).perms(i).allow = True Then
                        PermisListView.Items(i).SubItems(1).Text = Chr(254)
                        If TodosPermisos.Item(indice).perms(i).fijoA = True Then
                            PermisListView.Items(i).SubItems(1).ForeColor = Color.DarkGray
                        Else
                            PermisListView.Items(i).SubItems(1).ForeColor = Color.Black
                        End If
                    Else
                        PermisListView.Items(i).SubItems(1).Text = Chr(168)
                        PermisListView.Items(i).SubItems(1).ForeColor = Color.Black
                    End If
                    If TodosPermisos.Item(indice).perms(i).deny = True Then
                        PermisListView.Items(i).SubItems(2).Text = Chr(254)
                        If TodosPermisos.Item(indice).perms(i).fijoD = True Then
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
                ' Cached entry: the same painting as above, from the stored perms, so any edits
                ' made earlier for this name show again.
                For i = 0 To 9
                    If TodosPermisos.Item(indice).perms(i).allow = True Then
                        PermisListView.Items(i).SubItems(1).Text = Chr(254)
                        If TodosPermisos.Item(indice).perms(i).fijoA = True Then
                            PermisListView.Items(i).SubItems(1).ForeColor = Color.DarkGray
                        Else
                            PermisListView.Items(i).SubItems(1).ForeColor = Color.Black
                        End If
                    Else
                        PermisListView.Items(i).SubItems(1).Text = Chr(168)
                        PermisListView.Items(i).SubItems(1).ForeColor = Color.Black
                    End If
                    If TodosPermisos.Item(indice).perms(i).deny = True Then
                        PermisListView.Items(i).SubItems(2).Text = Chr(254)
                        If TodosPermisos.Item(indice).perms(i).fijoD = True Then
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


    Private Sub SecurityToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SecurityToolStripButton.Click
        ' Same pattern as the other toolbar handlers: the panel switch lives in its own method.
        SelectSecurity()
    End Sub

    ''' <summary>
    ''' Same panel switch as SelectManagedBy, with the security panel as the one left visible and
    ''' docked to fill.
    ''' </summary>
    Private Sub SelectSecurity()
        'Mostramos la pantalla de seguridad
        GeneralPanel.Visible = False
        SecurityPanel.Dock = DockStyle.Fill
        MembersPanel.Visible = False
        MemberOfPanel.Visible = False
        ExchGeneralPanel.Visible = False
        EchMailPanel.Visible = False
        ExchAdvFeaturesPanel.Visible = False
        ManagedByPanel.Visible = False
        ObjectPanel.Visible = False
        SecurityPanel.Visible = True
    End Sub

    ''' <summary>
    ''' While primera is True the change is ignored, so text filled in before it is cleared does not
    ''' count as an edit. After that, any change marks descriptionchange and enables the dialog
    ''' buttons.
    ''' </summary>
    Private Sub DescriptionTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DescriptionTextBox.TextChanged
        'Si no es la primera vez que cambiamos el texto activamos los botones
        If Not primera Then
            descriptionchange = True

            AcceptButton.Enabled = True
            ApplyButton.Enabled = True
            CancelButton.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Email edits raise the same descriptionchange flag as the description box, under the same
    ''' primera guard.
    ''' </summary>
    Private Sub emailTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles emailTextBox.TextChanged
        'Si no es la primera vez que cambiamos el texto activamos los botones
        If Not primera Then
            descriptionchange = True

            AcceptButton.Enabled = True
            ApplyButton.Enabled = True
            CancelButton.Enabled = True
        End If
    End Sub


End Class
