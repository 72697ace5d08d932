Imports System.Runtime.InteropServices
Imports System.DirectoryServices
Partial Public Class PropiedadesGrupo
    Inherits System.Windows.Forms.Form

    Private Structure MyCell
        Public Row As Integer
        Public Col As Integer
    End Structure
    ''' <summary>
    ''' Cached permissions of one entry in UsersGroupsListView, keyed by its display text. perms
    ''' holds one allowDeny per row of PermisListView, in the same order.
    ''' </summary>
    Private Structure Permissions
        Public perms() As allowDeny
        ''' <summary>
        ''' Entries are found by exact match of this text against the list item's text, so two list
        ''' items showing the same text share one cache entry and only the first is ever queried.
        ''' </summary>
        Public usuario As String
        ''' <summary>
        ''' Both key handlers store False here for every entry they add, and neither reads it back.
        ''' </summary>
        Public modificado As Boolean
    End Structure
    ''' <summary>
    ''' fijoA and fijoD come from Ace(2) and Ace(3) and only change how a set mark is drawn: dark
    ''' gray instead of black.
    ''' </summary>
    Private Structure allowDeny
        Public allow As Boolean
        Public deny As Boolean
        Public fijoA As Boolean
        Public fijoD As Boolean
    End Structure
    ''' <summary>
    ''' This handler only warns when the group has no mailbox; otherwise it does nothing.
    ''' </summary>
    Private Sub ExchangeToolStripSplitButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExchangeToolStripSplitButton.Click
        ' The split button's drop-down opens only when tieneMAilbox is True; when it is False the
        ' user sees the warning and no menu.
        If tieneMAilbox = False Then
            MsgBox("EL grupo no tiene correo")
        Else
            ExchangeToolStripSplitButton.ShowDropDown()
        End If
    End Sub

    Private Sub UsersGroupsListView_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles UsersGroupsListView.KeyDown
        Me.Cursor = Cursors.WaitCursor

        Dim selitems As ListView.SelectedListViewItemCollection = UsersGroupsListView.SelectedItems
        Dim itm As ListViewItem
        ' The group name is resolved once per key event, not once for each permission query.
        Dim grupo As String = GenericClass.GetDN(Me.Grupo)

        ' Each selected item is handled in turn and overwrites the label and the grid, so after a
        ' multi-selection they show the item that comes last in SelectedItems.
        For Each itm In selitems

            ' seleccionado keeps the ListView index, not the text used as the cache key.
            seleccionado = itm.Index
            UGNameLabel.Text = itm.Text

            Dim encontrado As Boolean = False
            Dim indice As Integer = 0
            ' This is a linear search from the start, so the first entry with matching text wins;
            ' with an empty cache the body never runs and encontrado stays False.
            For k As Integer = 0 To TodosPermisos.Count - 1

                If TodosPermisos.Item(k).usuario = itm.Text Then
                    encontrado = True
                    indice = k
                    Exit For
                End If

            Next
            Dim listViewIndex As Integer
            ' Bounds 0 to 9 give ten elements, one per permission row. Dim with bounds creates a
            ' new array on each pass, so cached entries never share storage.
            Dim Permisos(9) As allowDeny
            Dim nuevoPermiso As Permissions
            Dim Ace() As Boolean
            If encontrado = False Then
                ' listViewIndex equals itm.Index, so Items(listViewIndex) below is the current
                ' item itself.
                listViewIndex = itm.Index
                Dim i As Integer = 0
                For i = 0 To 9
                    Try
                        ' The permission name is the first column of row i, so PermisListView
                        ' needs at least ten rows with three columns each. Ace must have four
                        ' elements: allow, deny, fixed allow, fixed deny.
                        Ace = MailClass.GetAcePermissionNT(UsersGroupsListView.Items(listViewIndex).Text, grupo, PermisListView.Items.Item(i).SubItems(0).Text)
                        ' If the query throws, or Ace has fewer than four elements, the Catch runs
                        ' before these assignments finish, so that row keeps its default: all four
                        ' flags False.
                        Permisos(i).fijoA = Ace(2)
                        Permisos(i).fijoD = Ace(3)
                        ' allow copies Ace(0) and deny copies Ace(1). Both are written in every
                        ' successful pass, so a new array never carries values from another item.
                        If Ace(0) = True Then
                            Permisos(i).allow = True
                        Else
                            Permisos(i).allow = False
                        End If
                        If Ace(1) = True Then
                            Permisos(i).deny = True
                        Else
                            Permisos(i).deny = False
                        End If
                    Catch ex As Exception
                        ' A failing row does not stop the loop. The remaining rows are still
                        ' queried, and the failed row is cached as neither allowed nor denied.
                        MsgBox("Error al obtener el permiso " + PermisListView.Items.Item(i).SubItems(0).Text + "sobre el grupo" + grupo + "concedido a " + UsersGroupsListView.Items(listViewIndex).Text + ex.Message)
                        ' Brings the security panel forward so the message is seen next to the
                        ' grid it concerns. This runs once for each failing row.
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

                ' The entry holds the array built in this pass. The next item gets its own array
                ' from the Dim, so entries never alias each other.
                nuevoPermiso.perms = Permisos
                nuevoPermiso.modificado = False
                nuevoPermiso.usuario = UsersGroupsListView.Items(listViewIndex).Text
                ' The entry is cached even when some rows failed. Since a later lookup finds it by
                ' text, failed rows are not queried again and keep showing as unset.
                TodosPermisos.Add(nuevoPermiso)
                ' The entry just added is last in the list, so its index is Count - 1.
                indice = TodosPermisos.Count - 1
                ' This is the same text as itm.Text, so the label is unchanged from what was set
                ' at the top of the loop.
                UGNameLabel.Text = TodosPermisos.Item(indice).usuario
                ' Chr(254) marks a set entry and Chr(168) an unset one. Unset cells are always
                ' black, whatever fijoA or fijoD hold.
                For i = 0 To 9

                    ' For example, allow True with fijoA True shows Chr(254) in dark gray, while
                    ' allow False with fijoA True shows Chr(168) in black, because the fixed flag
                    ' is read only for a set mark.
                    If TodosPermisos.Item(indice).perms(i).allow = True Then
                        PermisListView.Items.Item(i).SubItems(1).Text = Chr(254)
                        If TodosPermisos.Item(indice).perms(i).fijoA = True Then
                            PermisListView.Items.Item(i).SubItems(1).ForeColor = Color.DarkGray
                        Else
                            PermisListView.Items.Item(i).SubItems(1).ForeColor = Color.Black
                        End If
                    Else
                        PermisListView.Items.Item(i).SubItems(1).Text = Chr(168)
                        PermisListView.Items.Item(i).SubItems(1).ForeColor = Color.Black
                    End If
                    ' The deny column, SubItems(2), follows the same rule as the allow column,
                    ' using fijoD in place of fijoA.
                    If TodosPermisos.Item(indice).perms(i).deny = True Then
                        PermisListView.Items.Item(i).SubItems(2).Text = Chr(254)
                        If TodosPermisos.Item(indice).perms(i).fijoD = True Then
                            PermisListView.Items.Item(i).SubItems(2).ForeColor = Color.DarkGray
                        Else
                            PermisListView.Items.Item(i).SubItems(2).ForeColor = Color.Black
                        End If
                    Else
                        PermisListView.Items.Item(i).SubItems(2).Text = Chr(168)
                        PermisListView.Items.Item(i).SubItems(2).ForeColor = Color.Black
                    End If
                Next
            Else
                ' On a cache hit the grid is painted from the stored entry with no directory call,
                ' using the same rules as the miss path; a change to one painting block has to be
                ' made in both handlers.
                For i As Integer = 0 To 9
                    If TodosPermisos.Item(indice).perms(i).allow = True Then
                        PermisListView.Items.Item(i).SubItems(1).Text = Chr(254)
                        If TodosPermisos.Item(indice).perms(i).fijoA = True Then
                            PermisListView.Items.Item(i).SubItems(1).ForeColor = Color.DarkGray
                        Else
                            PermisListView.Items.Item(i).SubItems(1).ForeColor = Color.Black
                        End If
                    Else
                        PermisListView.Items.Item(i).SubItems(1).Text = Chr(168)
                        PermisListView.Items.Item(i).SubItems(1).ForeColor = Color.Black
                    End If
                    If TodosPermisos.Item(indice).perms(i).deny = True Then
                        PermisListView.Items.Item(i).SubItems(2).Text = Chr(254)
                        If TodosPermisos.Item(indice).perms(i).fijoD = True Then
                            PermisListView.Items.Item(i).SubItems(2).ForeColor = Color.DarkGray
                        Else
                            PermisListView.Items.Item(i).SubItems(2).ForeColor = Color.Black
                        End If
                    Else
                        PermisListView.Items.Item(i).SubItems(2).Text = Chr(168)
                        PermisListView.Items.Item(i).SubItems(2).ForeColor = Color.Black
                    End If
                Next
            End If
        Next
        ' The wait cursor set at the start covers every query for all selected items and is
        ' cleared only here, after the loop.
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Same logic as KeyDown. An entry cached there is found here, so only items not yet cached
    ''' cause directory queries.
    ''' </summary>
    Private Sub UsersGroupsListView_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles UsersGroupsListView.KeyUp
        ' When a key is released after KeyDown has run, the selected items are usually already
        ' cached, so this pass normally only repaints the grid.
        Me.Cursor = Cursors.WaitCursor

        Dim selitems As ListView.SelectedListViewItemCollection = UsersGroupsListView.SelectedItems
        Dim itm As ListViewItem
        Dim grupo As String = GenericClass.GetDN(Me.Grupo)

        For Each itm In selitems

            seleccionado = itm.Index
            UGNameLabel.Text = itm.Text

            Dim encontrado As Boolean = False
            Dim indice As Integer = 0
            For k As Integer = 0 To TodosPermisos.Count - 1

                If TodosPermisos.Item(k).usuario = itm.Text Then
                    encontrado = True
                    indice = k
                    Exit For
                End If

            Next
            Dim listViewIndex As Integer
            Dim Permisos(9) As allowDeny
            Dim nuevoPermiso As Permissions
            Dim Ace() As Boolean
            ' This path queries only items that no earlier key event has cached, for example when
            ' the selection changed between KeyDown and KeyUp.
            If encontrado = False Then
                listViewIndex = itm.Index
                Dim i As Integer = 0
                For i = 0 To 9
                    Try
                        Ace = MailClass.GetAcePermissionNT(UsersGroupsListView.Items(listViewIndex).Text, grupo, PermisListView.Items.Item(i).SubItems(0).Text)
                        Permisos(i).fijoA = Ace(2)
                        Permisos(i).fijoD = Ace(3)
                        If Ace(0) = True Then
                            Permisos(i).allow = True
                        Else
                            Permisos(i).allow = False
                        End If
                        If Ace(1) = True Then
                            Permisos(i).deny = True
                        Else
                            Permisos(i).deny = False
                        End If
                    Catch ex As Exception
                        MsgBox("Error al obtener el permiso " + PermisListView.Items.Item(i).SubItems(0).Text + "sobre el grupo" + grupo + "concedido a " + UsersGroupsListView.Items(listViewIndex).Text + ex.Message)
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

                ' The fields are assigned in a different order than in KeyDown, but the stored
                ' entry is the same.
                nuevoPermiso.perms = Permisos
                nuevoPermiso.usuario = UsersGroupsListView.Items(listViewIndex).Text
                nuevoPermiso.modificado = False
                TodosPermisos.Add(nuevoPermiso)
                indice = TodosPermisos.Count - 1
                UGNameLabel.Text = TodosPermisos.Item(indice).usuario
                For i = 0 To 9

                    If TodosPermisos.Item(indice).perms(i).allow = True Then
                        PermisListView.Items.Item(i).SubItems(1).Text = Chr(254)
                        If TodosPermisos.Item(indice).perms(i).fijoA = True Then
                            PermisListView.Items.Item(i).SubItems(1).ForeColor = Color.DarkGray
                        Else
                            PermisListView.Items.Item(i).SubItems(1).ForeColor = Color.Black
                        End If
                    Else
                        PermisListView.Items.Item(i).SubItems(1).Text = Chr(168)
                        PermisListView.Items.Item(i).SubItems(1).ForeColor = Color.Black
                    End If
                    If TodosPermisos.Item(indice).perms(i).deny = True Then
                        PermisListView.Items.Item(i).SubItems(2).Text = Chr(254)
                        If TodosPermisos.Item(indice).perms(i).fijoD = True Then
                            PermisListView.Items.Item(i).SubItems(2).ForeColor = Color.DarkGray
                        Else
                            PermisListView.Items.Item(i).SubItems(2).ForeColor = Color.Black
                        End If
                    Else
                        PermisListView.Items.Item(i).SubItems(2).Text = Chr(168)
                        PermisListView.Items.Item(i).SubItems(2).ForeColor = Color.Black
                    End If
                Next
            Else
                For i As Integer = 0 To 9
                    If TodosPermisos.Item(indice).perms(i).allow = True Then
                        PermisListView.Items.Item(i).SubItems(1).Text = Chr(254)
                        If TodosPermisos.Item(indice).perms(i).fijoA = True Then
                            PermisListView.Items.Item(i).SubItems(1).ForeColor = Color.DarkGray
                        Else
                            PermisListView.Items.Item(i).SubItems(1).ForeColor = Color.Black
                        End If
                    Else
                        PermisListView.Items.Item(i).SubItems(1).Text = Chr(168)
                        PermisListView.Items.Item(i).SubItems(1).ForeColor = Color.Black
                    End If
                    If TodosPermisos.Item(indice).perms(i).deny = True Then
                        PermisListView.Items.Item(i).SubItems(2).Text = Chr(254)
                        If TodosPermisos.Item(indice).perms(i).fijoD = True Then
                            PermisListView.Items.Item(i).SubItems(2).ForeColor = Color.DarkGray
                        Else
                            PermisListView.Items.Item(i).SubItems(2).ForeColor = Color.Black
                        End If
                    Else
                        PermisListView.Items.Item(i).SubItems(2).Text = Chr(168)
                        PermisListView.Items.Item(i).SubItems(2).ForeColor = Color.Black
                    End If
                Next
            End If
        Next
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Accepting from everyone makes the exception list meaningless, so the list is emptied and
    ''' both list buttons are disabled.
    ''' </summary>
    Private Sub FromEveryoneRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FromEveryoneRadioButton.CheckedChanged
        ' While primera is True this handler changes nothing, so setting the buttons then does not
        ' clear the list or mark the tab as changed.
        If primera = False Then
            ' The handler does not test Checked, so it also runs when this button is cleared by
            ' choosing another option, and the exception list is emptied then too.
            UsersListView.Items.Clear()
            AddExGenButton.Enabled = False
            RemoveExGenButton.Enabled = False
            AcceptButton.Enabled = True
            ApplyButton.Enabled = True
            CancelButton.Enabled = True
            ' exchgeneralres records a pending change on the Exchange general settings; all three
            ' radio handlers and the authenticated-only checkbox set it.
            exchgeneralres = True
        End If
    End Sub

    ''' <summary>
    ''' Remove stays disabled until a row is selected; UsersListView_SelectedIndexChanged turns it
    ''' on.
    ''' </summary>
    Private Sub ExceptfromRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExceptfromRadioButton.CheckedChanged
        If primera = False Then
            AddExGenButton.Enabled = True
            ' Remove is turned off even if a row is still selected, because no
            ' SelectedIndexChanged event fires here to turn it back on.
            RemoveExGenButton.Enabled = False
            AcceptButton.Enabled = True
            ApplyButton.Enabled = True
            CancelButton.Enabled = True
            exchgeneralres = True
        End If
    End Sub

    ''' <summary>
    ''' This handler does the same as ExceptfromRadioButton_CheckedChanged: Add is enabled, Remove
    ''' waits for a selection, and the change is flagged.
    ''' </summary>
    Private Sub OnlyFromRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OnlyFromRadioButton.CheckedChanged
        If primera = False Then
            AddExGenButton.Enabled = True
            RemoveExGenButton.Enabled = False
            AcceptButton.Enabled = True
            ApplyButton.Enabled = True
            CancelButton.Enabled = True
            exchgeneralres = True
        End If
    End Sub

    ''' <summary>
    ''' This only flags the change and enables the dialog buttons; the exception list and its
    ''' buttons are left as they are.
    ''' </summary>
    Private Sub AuthentifiedOnlyCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AuthentifiedOnlyCheckBox.CheckedChanged
        If primera = False Then
            AcceptButton.Enabled = True
            ApplyButton.Enabled = True
            CancelButton.Enabled = True
            exchgeneralres = True
        End If
    End Sub

    ''' <summary>
    ''' Remove is usable only while at least one exception row is selected.
    ''' </summary>
    Private Sub UsersListView_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles UsersListView.SelectedIndexChanged
        ' The check uses the live count, so clearing the selection, as Items.Clear does, also
        ' turns Remove off.
        If UsersListView.SelectedItems.Count = 0 Then
            RemoveExGenButton.Enabled = False
        Else
            RemoveExGenButton.Enabled = True
        End If
    End Sub

    Private Sub NameTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NameTextBox.TextChanged
        ' generalchange marks the general tab as edited. Like the other handlers, edits made while
        ' primera is True are not flagged.
        If primera = False Then
            generalchange = True
            ApplyButton.Enabled = True
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' True only for a non-empty string with none of \ / [ ] : ; | = , + * ? &lt; ". Example:
    ''' "Ventas 2" passes and "a,b" fails.
    ''' </summary>
    Private Function checkRejexUName(ByVal strFindin As String) As Boolean
        ' The pattern needs at least one allowed character between start and end, so an empty
        ' string fails. A null argument makes IsMatch throw instead of returning False.
        Dim ExpReg = New Text.RegularExpressions.Regex("^([^\\\\/\[\]:;\|=,\+\*\?<""])+$")
        If ExpReg.IsMatch(strFindin) Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Joins member names with ";" in list order, for example a, b, c gives "a;b;c". With no
    ''' members the clipboard is left as it was.
    ''' </summary>
    Private Sub CopyMembersButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyMembersButton.Click
        ' With no members the user is told, and the method returns before touching the clipboard.
        If MembersListView.Items.Count = 0 Then
            MsgBox("No se ha copiado nada porque el grupo carece de miembros")
            Exit Sub
        End If
        ' The first name starts the string so that no leading separator is produced. One member
        ' gives just its name.
        Dim aux As String = MembersListView.Items.Item(0).Text
        ' With exactly one member the loop is skipped and aux is just that name.
        If MembersListView.Items.Count > 1 Then
            For i As Integer = 1 To MembersListView.Items.Count - 1
                ' Each later name is added after a ";" separator, so n members give n minus 1
                ' separators and no trailing one.
                aux = aux + ";" + MembersListView.Items.Item(i).Text
            Next
        End If
        ' The whole clipboard content is replaced by this plain text.
        Clipboard.SetText(aux)
    End Sub
End Class
