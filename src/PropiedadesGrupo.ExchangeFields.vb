Partial Public Class PropiedadesGrupo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' A text edit counts as a change only when primera is False; while it is True the handler
    ''' leaves flags and buttons untouched.
    ''' </summary>
    Private Sub AliasTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AliasTextBox.TextChanged
        If Not primera Then
            exchgeneralatr = True
            AcceptButton.Enabled = True
            ApplyButton.Enabled = True
            CancelButton.Enabled = True
        End If
    End Sub

    Private Sub DisplayNameTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DisplayNameTextBox.TextChanged
        If Not primera Then
            exchgeneralatr = True
            AcceptButton.Enabled = True
            ApplyButton.Enabled = True
            CancelButton.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Choosing the default option empties and disables the size box. Emptying a non-empty box also
    ''' raises ReciveKBTextBox_TextChanged, which sets the same flag again.
    ''' </summary>
    Private Sub ReciveDefaultRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReciveDefaultRadioButton.CheckedChanged
        If Not primera Then
            exchgeneralatr = True
            If ReciveDefaultRadioButton.Checked Then
                ReciveKBTextBox.Text = ""
                ReciveKBTextBox.Enabled = False
            End If
            AcceptButton.Enabled = True
            ApplyButton.Enabled = True
            CancelButton.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Re-enables the size box without restoring any earlier text, so the user must type a new
    ''' value after switching back from the default option.
    ''' </summary>
    Private Sub ReciveKBRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReciveKBRadioButton.CheckedChanged
        If Not primera Then
            If ReciveKBRadioButton.Checked Then
                ReciveKBTextBox.Enabled = True
            End If
            exchgeneralatr = True
            AcceptButton.Enabled = True
            ApplyButton.Enabled = True
            CancelButton.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Rejects any keystroke that is neither a numeric character nor a control character, so
    ''' Backspace still works. Text pasted into the box does not raise KeyPress and is not filtered
    ''' here.
    ''' </summary>
    Private Sub ReciveKBTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ReciveKBTextBox.KeyPress
        If (Char.IsNumber(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False) Then
            e.Handled = True
        End If
    End Sub

    Private Sub ReciveKBTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReciveKBTextBox.TextChanged
        If Not primera Then
            exchgeneralatr = True
            AcceptButton.Enabled = True
            ApplyButton.Enabled = True
            CancelButton.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' This and the following handlers set exchAdvance rather than exchgeneralatr, so edits to the
    ''' advanced fields are flagged apart from the general ones.
    ''' </summary>
    Private Sub SimpleDisplayNameTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SimpleDisplayNameTextBox.TextChanged
        If Not primera Then
            exchAdvance = True
            AcceptButton.Enabled = True
            ApplyButton.Enabled = True
            CancelButton.Enabled = True
        End If
    End Sub

    Private Sub ServerComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ServerComboBox.SelectedIndexChanged
        If Not primera Then
            exchAdvance = True
            AcceptButton.Enabled = True
            ApplyButton.Enabled = True
            CancelButton.Enabled = True
        End If
    End Sub

    Private Sub HideEchCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles HideEchCheckBox.CheckedChanged
        If Not primera Then
            exchAdvance = True
            AcceptButton.Enabled = True
            ApplyButton.Enabled = True
            CancelButton.Enabled = True
        End If
    End Sub

    Private Sub OutOfOfficeCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OutOfOfficeCheckBox.CheckedChanged
        If Not primera Then
            exchAdvance = True
            AcceptButton.Enabled = True
            ApplyButton.Enabled = True
            CancelButton.Enabled = True
        End If
    End Sub

    Private Sub ReportOwnerRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReportOwnerRadioButton.CheckedChanged
        If Not primera Then
            exchAdvance = True
            AcceptButton.Enabled = True
            ApplyButton.Enabled = True
            CancelButton.Enabled = True
        End If
    End Sub

    Private Sub ReportOriginatorRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReportOriginatorRadioButton.CheckedChanged
        If Not primera Then
            exchAdvance = True
            AcceptButton.Enabled = True
            ApplyButton.Enabled = True
            CancelButton.Enabled = True
        End If
    End Sub

    Private Sub DontReportRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DontReportRadioButton.CheckedChanged
        If Not primera Then
            exchAdvance = True
            AcceptButton.Enabled = True
            ApplyButton.Enabled = True
            CancelButton.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Unlike the other change handlers, this one has no primera check, so it marks
    ''' managedbychanged even while primera is True.
    ''' </summary>
    Private Sub ChangelistCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChangelistCheckBox.CheckedChanged
        managedbychanged = True
        ApplyButton.Enabled = True
        AcceptButton.Enabled = True
        CancelButton.Enabled = True
    End Sub

    ''' <summary>
    ''' Shows Añadir modally, then reads Objeto as the chosen name. An empty Objeto is treated as
    ''' nothing chosen.
    ''' </summary>
    Private Sub AddPButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AddPButton.Click
        'Muestro el formulario para elegir objeto
        Añadir.ShowDialog()

        If (Not Objeto = "") Then
            Dim puedo As Boolean = True
            Dim i As Integer
            ' Scans every existing row without stopping early. A name that exactly matches any
            ' row's text blocks the add.
            For i = 0 To (UsersGroupsListView.Items.Count - 1)
                If (Objeto = UsersGroupsListView.Items.Item(i).Text) Then
                    puedo = False
                End If
            Next
            If (puedo) Then
                usersadd = True
                Dim Usrswithpermisos As New ListViewItem(Objeto)
                UsersGroupsListView.Items.Add(Usrswithpermisos)
                ' Declaring PermisAux(10) in VB gives eleven elements, 0 to 10. Only 0 to 9 are
                ' filled, one for each PermisListView row, and element 10 keeps its default
                ' values.
                Dim PermisAux(10) As allowDeny
                For i = 0 To 9
                    PermisAux(i).allow = False
                    PermisAux(i).deny = False
                Next
                ' A newly added user starts with allow set on rows 1 and 8 only, and with no deny
                ' flags.
                PermisAux(1).allow = True
                PermisAux(8).allow = True
                Dim newperms As New Permissions
                newperms.perms = PermisAux
                newperms.usuario = Objeto
                TodosPermisos.Add(newperms)
                ' Points seleccionado at the entry just appended. For example, with three entries
                ' already present it becomes 3.
                seleccionado = (TodosPermisos.Count - 1)
                'Paso a mostrar el nombre del grupo que estamos mostrando 
                UGNameLabel.Text = Objeto
                'Deselecciono cualquier objeto de los permisos 
                Dim k As Integer
                ' Every row is first reset to unset and black so that nothing from the previously
                ' shown user remains. Rows 1 and 8 are then marked to match PermisAux.
                For k = 0 To 9
                    PermisListView.Items(k).SubItems(1).Text = Chr(168)
                    PermisListView.Items(k).SubItems(2).Text = Chr(168)
                    PermisListView.Items(k).SubItems(1).ForeColor = Color.Black
                    PermisListView.Items(k).SubItems(2).ForeColor = Color.Black
                Next
                PermisListView.Items(1).SubItems(1).Text = Chr(254)
                PermisListView.Items(8).SubItems(1).Text = Chr(254)
                AcceptButton.Enabled = True
                ApplyButton.Enabled = True
                CancelButton.Enabled = True
            Else
                MsgBox(Objeto + " ya tiene permisos")
            End If
        Else
            MsgBox("No se ha seleccionado ningún elemento a añadir")
        End If
    End Sub

    Private Sub RemovePButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RemovePButton.Click
        Dim usertoremove As System.Windows.Forms.ListView.SelectedListViewItemCollection = UsersGroupsListView.SelectedItems
        Dim l As Object
        Dim i, k As Integer
        Dim removeperm As Permissions
        If (usertoremove.Count > 0) Then
            usersremove = True
            'examino la lista de usuarios a eliminar así como de los permisos asociados
            For Each l In usertoremove
                UsersToRemove.Add(l.text)
                For i = 0 To (TodosPermisos.Count - 1)
                    removeperm = TodosPermisos.Item(i)
                    If (removeperm.usuario = l.text) Then
                        ' Exit For is needed here: RemoveAt shifts the later entries down, while
                        ' the loop's upper bound was fixed before the loop began, so continuing
                        ' would skip an entry or index past the end.
                        TodosPermisos.RemoveAt(i)
                        l.Remove()
                        Exit For
                    End If
                Next
            Next
            ' After any removal the display returns to the first remaining entry. If none remain,
            ' seleccionado is still 0, but UGNameLabel and PermisListView keep showing what they
            ' showed before.
            seleccionado = 0
            If TodosPermisos.Count > 0 Then
                UGNameLabel.Text = TodosPermisos.Item(0).usuario
                ' Redraws all ten rows from entry 0. A set flag whose matching fijoA or fijoD is
                ' True is drawn in DarkGray, other set flags in black, and unset flags are always
                ' black.
                For k = 0 To 9
                    If TodosPermisos.Item(0).perms(k).allow = True Then
                        PermisListView.Items(k).SubItems(1).Text = Chr(254)
                        If TodosPermisos.Item(0).perms(k).fijoA = True Then
                            PermisListView.Items(k).SubItems(1).ForeColor = Color.DarkGray
                        Else
                            PermisListView.Items(k).SubItems(1).ForeColor = Color.Black
                        End If
                    Else
                        PermisListView.Items(k).SubItems(1).Text = Chr(168)
                        PermisListView.Items(k).SubItems(1).ForeColor = Color.Black
                    End If
                    If TodosPermisos.Item(0).perms(k).deny = True Then
                        PermisListView.Items(k).SubItems(2).Text = Chr(254)
                        If TodosPermisos.Item(0).perms(k).fijoD = True Then
                            PermisListView.Items(k).SubItems(2).ForeColor = Color.DarkGray
                        Else
                            PermisListView.Items(k).SubItems(2).ForeColor = Color.Black
                        End If
                    Else
                        PermisListView.Items(k).SubItems(2).Text = Chr(168)
                        PermisListView.Items(k).SubItems(2).ForeColor = Color.Black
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
    ''' Only closes the form. No change flags are reset here, and no pending changes are applied.
    ''' </summary>
    Private Sub CancelButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CancelButton.Click
        Close()
    End Sub

End Class
