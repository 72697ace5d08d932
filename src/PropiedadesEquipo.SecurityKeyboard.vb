Partial Public Class PropiedadesEquipo
    Inherits System.Windows.Forms.Form

    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Holds a pair of integer indexes, a row and a column.
    ''' </summary>
    Private Structure MyCell
        Dim Row As Integer
        Dim Col As Integer
    End Structure
    ''' <summary>
    ''' Cached permission state for one account. perms holds one allowDeny for each row of
    ''' PermisListView (indexes 0 to 19 as filled below), usuario is the name used as the cache key,
    ''' and modificado starts False when the entry is first loaded.
    ''' </summary>
    Private Structure Permissions
        Dim perms() As allowDeny
        Dim usuario As String
        Dim modificado As Boolean

    End Structure
    ''' <summary>
    ''' State of one permission row. allow and deny are the flags shown in the grid, while fijoA and
    ''' fijoD mark a set allow or deny as fixed, which the grid paints dark gray instead of black.
    ''' </summary>
    Private Structure allowDeny
        Dim allow As Boolean
        Dim deny As Boolean
        Dim fijoA As Boolean
        Dim fijoD As Boolean
    End Structure
    ''' <summary>
    ''' Runs on key press in the users list. For each selected item it finds or builds the cache
    ''' entry, then paints the Allow column (subitem 1) and the Deny column (subitem 2) of
    ''' PermisListView.
    ''' </summary>
    Private Sub UsersGroupsListView_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles UsersGroupsListView.KeyDown
        Me.Cursor = Cursors.WaitCursor
        Dim itmX As ListViewItem
        Dim colSelItms As ListView.SelectedListViewItemCollection = UsersGroupsListView.SelectedItems
        ' The distinguished name is resolved once per key event and reused for every permission
        ' query below.
        Dim DN As String = GenericClass.GetDN(Equipo)
        For Each itmX In colSelItms
            ' seleccionado is a form field, so the index of the last processed item stays
            ' available to other handlers after this loop.
            seleccionado = itmX.Index
            UGNameLabel.Text = itmX.Text
            Dim esta As Boolean = False
            Dim cual As Integer = 0
            Dim i As Integer
            ' Linear search by account name in which the first match wins; cual stays 0 when
            ' nothing matches, but it is then reassigned after the new entry is added.
            For i = 0 To TodosPermisos.Count - 1
                If TodosPermisos(i).usuario = itmX.Text Then
                    esta = True
                    cual = i
                    Exit For
                End If
            Next
            ' Cache miss: query all twenty permissions from the directory before the account is
            ' added.
            If Not esta = True Then
                Dim VP(19) As allowDeny
                Dim l As Integer
                For l = 0 To 19
                    Try
                        ' The query is keyed by account name, the computer's DN and the permission
                        ' name in column 0 of row l. The result is read as allow, deny, fixed
                        ' allow and fixed deny at indexes 0 to 3.
                        Dim sal() As Boolean = MailClass.GetAcePermissionComputerNT(UsersGroupsListView.Items(seleccionado).Text, DN, PermisListView.Items(l).SubItems(0).Text)
                        VP(l).fijoA = sal(2)
                        VP(l).fijoD = sal(3)
                        If sal(0) Then
                            VP(l).allow = True
                        Else
                            VP(l).allow = False
                        End If
                        If sal(1) Then
                            VP(l).deny = True
                        Else
                            VP(l).deny = False
                        End If
                    Catch ex As Exception
                        MsgBox("Error al asignar el permiso" & PermisListView.Items(l).SubItems(0).Text & "para el equipo" & Equipo & " a " & UsersGroupsListView.Items(seleccionado).Text & ex.Message)
                        SecurityPanel.Visible = True
                        SecurityPanel.Dock = DockStyle.Fill
                        ManagedByPanel.Visible = False
                        OSPanel.Visible = False
                        GeneralPanel.Visible = False
                        MemberOfPanel.Visible = False
                        ObjectPanel.Visible = False
                    End Try
                Next
                ' modificado starts False because at this point the entry matches what the
                ' directory returned.
                Dim newUser As New Permissions With {.perms = VP, .modificado = False, .usuario = UsersGroupsListView.Items(seleccionado).Text}
                TodosPermisos.Add(newUser)
                ' The new entry is the last item in the list, so its index is Count - 1.
                cual = TodosPermisos.Count - 1
                UGNameLabel.Text = TodosPermisos(cual).usuario
                Dim k As Integer
                ' Paint each row: one character code marks a set flag and another an unset one. A
                ' set flag that is fixed is dark gray and everything else is black, so a cleared
                ' cell always returns to black.
                For k = 0 To 19
                    If TodosPermisos(cual).perms(k).allow Then
                        PermisListView.Items(k).SubItems(1).Text = Chr(254)
                        If TodosPermisos(cual).perms(k).fijoA Then
                            PermisListView.Items(k).SubItems(1).ForeColor = Color.DarkGray
                        Else
                            PermisListView.Items(k).SubItems(1).ForeColor = Color.Black
                        End If
                    Else
                        PermisListView.Items(k).SubItems(1).Text = Chr(168)
                        PermisListView.Items(k).SubItems(1).ForeColor = Color.Black
                    End If
                    If TodosPermisos(cual).perms(k).deny Then
                        PermisListView.Items(k).SubItems(2).Text = Chr(254)
                        If TodosPermisos(cual).perms(k).fijoD Then
                            PermisListView.Items(k).SubItems(2).ForeColor = Color.DarkGray
                        Else
                            PermisListView.Items(k).SubItems(2).ForeColor = Color.Black
                        End If
                    Else
                        PermisListView.Items(k).SubItems(2).Text = Chr(168)
                        PermisListView.Items(k).SubItems(2).ForeColor = Color.Black
                    End If
                Next
            Else
                ' Cache hit: redraw from the stored flags without contacting the directory, so
                ' selecting an account again costs no queries.
                Dim i2 As Integer
                For i2 = 0 To 19
                    If TodosPermisos(cual).perms(i2).allow Then
                        PermisListView.Items(i2).SubItems(1).Text = Chr(254)
                        If TodosPermisos(cual).perms(i2).fijoA Then
                            PermisListView.Items(i2).SubItems(1).ForeColor = Color.DarkGray
                        Else
                            PermisListView.Items(i2).SubItems(1).ForeColor = Color.Black
                        End If
                    Else
                        PermisListView.Items(i2).SubItems(1).Text = Chr(168)
                        PermisListView.Items(i2).SubItems(1).ForeColor = Color.Black
                    End If
                    If TodosPermisos(cual).perms(i2).deny Then
                        PermisListView.Items(i2).SubItems(2).Text = Chr(254)
                        If TodosPermisos(cual).perms(i2).fijoD Then
                            PermisListView.Items(i2).SubItems(2).ForeColor = Color.DarkGray
                        Else
                            PermisListView.Items(i2).SubItems(2).ForeColor = Color.Black
                        End If
                    Else
                        PermisListView.Items(i2).SubItems(2).Text = Chr(168)
                        PermisListView.Items(i2).SubItems(2).ForeColor = Color.Black
                    End If
                Next
            End If
        Next
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Same lookup, fetch and paint path as the KeyDown handler, run again on key release so the
    ''' grid follows the selection after the key has moved it. An account already loaded during
    ''' KeyDown is served from the cache here.
    ''' </summary>
    Private Sub UsersGroupsListView_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles UsersGroupsListView.KeyUp
        Me.Cursor = Cursors.WaitCursor
        Dim itmX As ListViewItem
        Dim colSelItms As ListView.SelectedListViewItemCollection = UsersGroupsListView.SelectedItems
        Dim DN As String = GenericClass.GetDN(Equipo)
        For Each itmX In colSelItms
            seleccionado = itmX.Index
            UGNameLabel.Text = itmX.Text
            Dim esta As Boolean = False
            Dim cual As Integer = 0
            Dim i As Integer
            For i = 0 To TodosPermisos.Count - 1
                If TodosPermisos(i).usuario = itmX.Text Then
                    esta = True
                    cual = i
                    Exit For
                End If
            Next
            If Not esta = True Then
                Dim VP(19) As allowDeny
                Dim l As Integer
                For l = 0 To 19
                    Try
                        ' Same query and index layout as in the KeyDown handler; a failed query
                        ' leaves that row all False.
                        Dim sal() As Boolean = MailClass.GetAcePermissionComputerNT(UsersGroupsListView.Items(seleccionado).Text, DN, PermisListView.Items(l).SubItems(0).Text)
                        VP(l).fijoA = sal(2)
                        VP(l).fijoD = sal(3)
                        If sal(0) Then
                            VP(l).allow = True
                        Else
                            VP(l).allow = False
                        End If
                        If sal(1) Then
                            VP(l).deny = True
                        Else
                            VP(l).deny = False
                        End If
                    Catch ex As Exception
                        MsgBox("Error al asignar el permiso" & PermisListView.Items(l).SubItems(0).Text & "para el equipo" & Equipo & " a " & UsersGroupsListView.Items(seleccionado).Text & ex.Message)
                        SecurityPanel.Visible = True
                        SecurityPanel.Dock = DockStyle.Fill
                        ManagedByPanel.Visible = False
                        OSPanel.Visible = False
                        GeneralPanel.Visible = False
                        MemberOfPanel.Visible = False
                        ObjectPanel.Visible = False
                    End Try
                Next
                ' The entry is added even if some queries failed, so those rows stay False until
                ' the cache is cleared elsewhere.
                Dim newUser As New Permissions With {.perms = VP, .modificado = False, .usuario = UsersGroupsListView.Items(seleccionado).Text}
                TodosPermisos.Add(newUser)
                cual = TodosPermisos.Count - 1
                UGNameLabel.Text = TodosPermisos(cual).usuario
                Dim k As Integer
                For k = 0 To 19
                    If TodosPermisos(cual).perms(k).allow Then
                        PermisListView.Items(k).SubItems(1).Text = Chr(254)
                        If TodosPermisos(cual).perms(k).fijoA Then
                            PermisListView.Items(k).SubItems(1).ForeColor = Color.DarkGray
                        Else
                            PermisListView.Items(k).SubItems(1).ForeColor = Color.Black
                        End If
                    Else
                        PermisListView.Items(k).SubItems(1).Text = Chr(168)
                        PermisListView.Items(k).SubItems(1).ForeColor = Color.Black
                    End If
                    If TodosPermisos(cual).perms(k).deny Then
                        PermisListView.Items(k).SubItems(2).Text = Chr(254)
                        If TodosPermisos(cual).perms(k).fijoD Then
                            PermisListView.Items(k).SubItems(2).ForeColor = Color.DarkGray
                        Else
                            PermisListView.Items(k).SubItems(2).ForeColor = Color.Black
                        End If
                    Else
                        PermisListView.Items(k).SubItems(2).Text = Chr(168)
                        PermisListView.Items(k).SubItems(2).ForeColor = Color.Black
                    End If
                Next
            Else
                ' Cache-hit redraw, identical to the KeyDown branch.
                Dim i2 As Integer
                For i2 = 0 To 19
                    If TodosPermisos(cual).perms(i2).allow Then
                        PermisListView.Items(i2).SubItems(1).Text = Chr(254)
                        If TodosPermisos(cual).perms(i2).fijoA Then
                            PermisListView.Items(i2).SubItems(1).ForeColor = Color.DarkGray
                        Else
                            PermisListView.Items(i2).SubItems(1).ForeColor = Color.Black
                        End If
                    Else
                        PermisListView.Items(i2).SubItems(1).Text = Chr(168)
                        PermisListView.Items(i2).SubItems(1).ForeColor = Color.Black
                    End If
                    If TodosPermisos(cual).perms(i2).deny Then
                        PermisListView.Items(i2).SubItems(2).Text = Chr(254)
                        If TodosPermisos(cual).perms(i2).fijoD Then
                            PermisListView.Items(i2).SubItems(2).ForeColor = Color.DarkGray
                        Else
                            PermisListView.Items(i2).SubItems(2).ForeColor = Color.Black
                        End If
                    Else
                        PermisListView.Items(i2).SubItems(2).Text = Chr(168)
                        PermisListView.Items(i2).SubItems(2).ForeColor = Color.Black
                    End If
                Next
            End If
        Next
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Ignored while primera is True, so the first fill of the box does not mark the name as
    ''' changed. After that, any edit sets Namechanged and enables Accept, Cancel and Apply.
    ''' </summary>
    Private Sub NameTextBox_TextChanged(sender As System.Object, e As System.EventArgs) Handles NameTextBox.TextChanged
        If Not primera = True Then
            Namechanged = True
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Returns True only when the whole string is one or more ASCII letters, digits or hyphens. For
    ''' example, "PC-01" passes, while "PC_01" and an empty string fail; a Nothing argument makes
    ''' IsMatch throw.
    ''' </summary>
    Private Function checkRejexCName(ByVal strFindin As String) As Boolean
        Dim rgx As New System.Text.RegularExpressions.Regex("^([0-9a-zA-Z]|-)+$")
        If rgx.IsMatch(strFindin) Then
            Return True
        Else
            Return False
        End If
    End Function
End Class
