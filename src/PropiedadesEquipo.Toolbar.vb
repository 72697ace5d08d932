Imports System.Management
Imports System.Net.NetworkInformation
Imports System.DirectoryServices
Partial Public Class PropiedadesEquipo
    Inherits System.Windows.Forms.Form

    Private Sub RemovePButton_Click(sender As Object, e As EventArgs) Handles RemovePButton.Click
        Dim insel As ListView.SelectedListViewItemCollection = UsersGroupsListView.SelectedItems
        If insel.Count > 0 Then
            usersremove = True
            For Each item In insel
                UsersToRemove.Add(item.Text)
                For i = 0 To TodosPermisos.Count - 1
                    If TodosPermisos(i).usuario = item.Text Then
                        TodosPermisos.RemoveAt(i)
                        item.Remove()
                        Exit For
                    End If
                Next
            Next
            seleccionado = 0
            If TodosPermisos.Count > 0 Then
                UGNameLabel.Text = TodosPermisos(0).usuario
                ' Uses the same painting as SecurityStripButton_Click. Column 1 shows Chr(254)
                ' when allow is set and Chr(168) otherwise, and column 2 does the same for deny. A
                ' set flag whose fijoA or fijoD is True is drawn DarkGray; every other state is
                ' Black. For example, allow=True with fijoA=True gives 254 in gray, and deny=False
                ' gives 168 in black.
                For i = 0 To 19
                    If TodosPermisos(0).perms(i).allow Then
                        PermisListView.Items(i).SubItems(1).Text = Chr(254)
                        If TodosPermisos(0).perms(i).fijoA Then
                            PermisListView.Items(i).SubItems(1).ForeColor = System.Drawing.Color.DarkGray
                        Else
                            PermisListView.Items(i).SubItems(1).ForeColor = System.Drawing.Color.Black
                        End If
                    Else
                        PermisListView.Items(i).SubItems(1).Text = Chr(168)
                        PermisListView.Items(i).SubItems(1).ForeColor = System.Drawing.Color.Black
                    End If
                    If TodosPermisos(0).perms(i).deny Then
                        PermisListView.Items(i).SubItems(2).Text = Chr(254)
                        If TodosPermisos(0).perms(i).fijoD Then
                            PermisListView.Items(i).SubItems(2).ForeColor = System.Drawing.Color.DarkGray
                        Else
                            PermisListView.Items(i).SubItems(2).ForeColor = System.Drawing.Color.Black
                        End If
                    Else
                        PermisListView.Items(i).SubItems(2).Text = Chr(168)
                        PermisListView.Items(i).SubItems(2).ForeColor = System.Drawing.Color.Black
                    End If
                Next
            End If
            ' Unlike the group and description handlers, this enables the buttons without checking
            ' primera.
            AcceptButton.Enabled = True
            ApplyButton.Enabled = True
            CancelButton.Enabled = True
        Else
            MsgBox("No se ha seleccionado ningún elemento a eliminar")
        End If
    End Sub

    ''' <summary>
    ''' Panel switching follows one pattern in every toolbar handler: the chosen panel is made
    ''' visible and docked Fill, and the other five are hidden. Adding a panel means hiding it in
    ''' each of these handlers.
    ''' </summary>
    Private Sub GeneralStripButton_Click(sender As Object, e As EventArgs) Handles GeneralStripButton.Click
        Me.GeneralPanel.Visible = True
        Me.GeneralPanel.Dock = DockStyle.Fill
        Me.MemberOfPanel.Visible = False
        Me.OSPanel.Visible = False
        Me.ManagedByPanel.Visible = False
        Me.ObjectPanel.Visible = False
        Me.SecurityPanel.Visible = False
    End Sub

    Private Sub ManagedByToolStripButton_Click(sender As Object, e As EventArgs) Handles ManagedByToolStripButton.Click
        Me.ManagedByPanel.Visible = True
        Me.ManagedByPanel.Dock = DockStyle.Fill
        Me.MemberOfPanel.Visible = False
        Me.OSPanel.Visible = False
        Me.GeneralPanel.Visible = False
        Me.ObjectPanel.Visible = False
        Me.SecurityPanel.Visible = False
    End Sub

    Private Sub MemberOfToolStripButton_Click(sender As Object, e As EventArgs) Handles MemberOfToolStripButton.Click
        Me.MemberOfPanel.Visible = True
        Me.MemberOfPanel.Dock = DockStyle.Fill
        Me.ManagedByPanel.Visible = False
        Me.OSPanel.Visible = False
        Me.GeneralPanel.Visible = False
        Me.ObjectPanel.Visible = False
        Me.SecurityPanel.Visible = False
    End Sub

    Private Sub SecurityStripButton_Click(sender As Object, e As EventArgs) Handles SecurityStripButton.Click
        Dim log As String
        Dim hayError As Boolean = False
        ' sinsec is set to False below, so the directory is queried only on the first visit;
        ' later clicks just show the panel.
        If sinsec Then
            ' PrimeraSeguridad is a second guard. It is cleared together with sinsec, so the
            ' loading block below runs at most once per form instance.
            If Me.PrimeraSeguridad Then
                Cursor = Cursors.WaitCursor
                ' dn is computed before the try block because it is needed for every
                ' per-permission query further down.
                Dim dn As String = GenericClass.GetDN(Me.Equipo)
                UsersGroupsListView.ShowItemToolTips = True
                UsersGroupsListView.View = View.Details
                ' Clear also removes the columns, so the single 380-pixel column has to be added
                ' again.
                UsersGroupsListView.Clear()
                UsersGroupsListView.Columns.Add("", 380, HorizontalAlignment.Left)
                Dim users As IList(Of String)
                Try
                    users = MailClass.GetDaclNamesNT(Equipo)
                    For i = 0 To users.Count - 1
                        Dim lvi As ListViewItem = New ListViewItem(users.Item(i))
                        UsersGroupsListView.Items.Add(lvi)
                    Next
                Catch Ex As Exception
                    MsgBox("Error al obtener objetos con permisos sobre el equipo " & Ex.Message)
                    log = log & vbNewLine & "Error al obtener objetos con permisos sobre el equipo " & Me.Equipo & Ex.Message
                    hayError = True
                    SecurityPanel.Visible = True
                    SecurityPanel.Dock = DockStyle.Fill
                    ManagedByPanel.Visible = False
                    OSPanel.Visible = False
                    GeneralPanel.Visible = False
                    MemberOfPanel.Visible = False
                    ObjectPanel.Visible = False
                End Try
                ' Sorting is set after the items are added, so the list is reordered ascending.
                ' Items(0), used below, is therefore the alphabetically first name.
                UsersGroupsListView.Sorting = System.Windows.Forms.SortOrder.Ascending
                ' The Allow and Deny cells use this Wingdings font, so Chr(254) and Chr(168) are
                ' drawn as that font's glyphs rather than as text characters.
                Dim Font = New Font("Wingdings", 12, FontStyle.Regular)
                PermisListView.Columns.Add("Permiso", 280, HorizontalAlignment.Left)
                PermisListView.Columns.Add("Allow", 40, HorizontalAlignment.Center)
                PermisListView.Columns.Add("Deny", 40, HorizontalAlignment.Center)
                ' Each row's text is also passed to GetAcePermissionComputerNT as the permission
                ' to look up. The row index i doubles as the index into perms, so the strings and
                ' their order must stay aligned with that call and with the painting loops.
                Dim strItems(19) As String
                strItems(0) = "Control total"
                strItems(1) = "Lectura"
                strItems(2) = "Escritura"
                strItems(3) = "Crear todos los objetos hijo"
                strItems(4) = "Eliminar todos los objetos hijo"
                strItems(5) = "Permiso de autenticarse"
                strItems(6) = "cambio Password"
                strItems(7) = "Recibir como"
                strItems(8) = "Reset password"
                strItems(9) = "Enviar como"
                strItems(10) = "Escritura validada del DNS Host name"
                strItems(11) = "Escritura validada del nombre del servicio principal"
                strItems(12) = "Lectura de restricciones de la cuenta"
                strItems(13) = "Escritura de restricciones de la cuenta"
                strItems(14) = "Lectura de atributos del DNS Host name"
                strItems(15) = "Escritura de atributos del DNS Host name"
                strItems(16) = "Lectura de información  personal"
                strItems(17) = "Escritura de información  personal"
                strItems(18) = "Lectura de información pública"
                strItems(19) = "Escritura de información pública"
                With PermisListView
                    For i = 0 To 19
                        .Items.Add((strItems(i)))
                        ' Without UseItemStyleForSubItems = False, the item's own style would
                        ' override the sub-items' font and color, and the glyphs and grays would
                        ' not show.
                        .Items(i).UseItemStyleForSubItems = False
                        ' Each row starts as Allow set and Deny unset. These values stay visible
                        ' only if no name is listed.
                        .Items(i).SubItems.Add(Chr(254))
                        .Items(i).SubItems.Add(Chr(168))
                        .Items(i).SubItems(1).ForeColor = System.Drawing.Color.Black
                        .Items(i).SubItems(1).Font = Font
                        .Items(i).SubItems(2).ForeColor = System.Drawing.Color.Black
                        .Items(i).SubItems(2).Font = Font
                        ReDim bOWCheck(i)
                    Next
                End With
                If UsersGroupsListView.Items.Count > 0 Then
                    Dim posicion As Integer = 0
                    Dim Perm(19) As allowDeny
                    Dim permission() As Boolean
                    Dim Permisos As Permissions
                    For i = 0 To 19
                        Try
                            ' The returned array is read by index: 0 is allow, 1 is deny, 2 is
                            ' fijoA and 3 is fijoD. If the call fails for a row, that Perm entry
                            ' keeps False in all four fields and the loop continues with the next
                            ' row.
                            permission = MailClass.GetAcePermissionComputerNT(UsersGroupsListView.Items(posicion).Text, dn, PermisListView.Items(i).SubItems(0).Text)
                            Perm(i).fijoA = permission(2)
                            Perm(i).fijoD = permission(3)
                            If permission(0) Then
                                Perm(i).allow = True
                            Else
                                Perm(i).allow = False
                            End If
                            If permission(1) Then
                                Perm(i).deny = True
                            Else
                                Perm(i).deny = False
                            End If
                        Catch Ex As Exception
                            MsgBox("Error al asignar el permiso" + PermisListView.Items(i).SubItems(0).Text + "para el equipo" + Equipo + " a " + UsersGroupsListView.Items(posicion).Text + Ex.Message)
                            log = log + vbNewLine + "Error: al asignar permisos para el equipo a " + UsersGroupsListView.Items(posicion).Text + Ex.Message
                            hayError = True
                            SecurityPanel.Visible = True
                            SecurityPanel.Dock = DockStyle.Fill
                            ManagedByPanel.Visible = False
                            OSPanel.Visible = False
                            GeneralPanel.Visible = False
                            MemberOfPanel.Visible = False
                            ObjectPanel.Visible = False
                        End Try
                    Next
                    ' modificado starts False so the entry is marked as not yet edited; it holds
                    ' the 20 flags read above under the first name.
                    Permisos.modificado = False
                    Permisos.perms = Perm
                    Permisos.usuario = UsersGroupsListView.Items(posicion).Text
                    TodosPermisos.Add(Permisos)
                    Me.UGNameLabel.Text = TodosPermisos(0).usuario
                    For i = 0 To 19
                        If TodosPermisos(0).perms(i).allow Then
                            PermisListView.Items(i).SubItems(1).Text = Chr(254)
                            If TodosPermisos(0).perms(i).fijoA Then
                                PermisListView.Items(i).SubItems(1).ForeColor = System.Drawing.Color.DarkGray
                            Else
                                PermisListView.Items(i).SubItems(1).ForeColor = System.Drawing.Color.Black
                            End If
                        Else
                            PermisListView.Items(i).SubItems(1).Text = Chr(168)
                            PermisListView.Items(i).SubItems(1).ForeColor = System.Drawing.Color.Black
                        End If
                        If TodosPermisos(0).perms(i).deny Then
                            PermisListView.Items(i).SubItems(2).Text = Chr(254)
                            If TodosPermisos(0).perms(i).fijoD Then
                                PermisListView.Items(i).SubItems(2).ForeColor = System.Drawing.Color.DarkGray
                            Else
                                PermisListView.Items(i).SubItems(2).ForeColor = System.Drawing.Color.Black
                            End If
                        Else
                            PermisListView.Items(i).SubItems(2).Text = Chr(168)
                            PermisListView.Items(i).SubItems(2).ForeColor = System.Drawing.Color.Black
                        End If
                    Next
                End If
                ' The flags are cleared even after errors, so a failed load is not retried on a
                ' later click.
                Me.PrimeraSeguridad = False
                Cursor = Cursors.Default
            End If
            sinsec = False
        End If
        ' log collects every error message from this click and is written once, only when hayError
        ' is set.
        If hayError Then
            GenericClass.Log(My.Application.Info.DirectoryPath + "\" + "Log", log, False, MessageBoxIcon.Information)
        End If
        ' Every path through the handler ends by showing the security panel, whether it was just
        ' loaded or loaded earlier.
        SecurityPanel.Visible = True
        SecurityPanel.Dock = DockStyle.Fill
        ManagedByPanel.Visible = False
        OSPanel.Visible = False
        GeneralPanel.Visible = False
        MemberOfPanel.Visible = False
        ObjectPanel.Visible = False
    End Sub

    Private Sub OPSToolStripButton_Click(sender As Object, e As EventArgs) Handles OPSToolStripButton.Click
        Me.OSPanel.Visible = True
        Me.OSPanel.Dock = DockStyle.Fill
        Me.ManagedByPanel.Visible = False
        Me.ObjectPanel.Visible = False
        Me.GeneralPanel.Visible = False
        Me.MemberOfPanel.Visible = False
        Me.SecurityPanel.Visible = False
    End Sub

    Private Sub ObjectToolStripButton_Click(sender As Object, e As EventArgs) Handles ObjectToolStripButton.Click
        Me.ObjectPanel.Visible = True
        Me.ObjectPanel.Dock = DockStyle.Fill
        Me.ManagedByPanel.Visible = False
        Me.OSPanel.Visible = False
        Me.GeneralPanel.Visible = False
        Me.MemberOfPanel.Visible = False
        Me.SecurityPanel.Visible = False
    End Sub

    ''' <summary>
    ''' primera guards against counting text set while the form is loading as a user edit.
    ''' </summary>
    Private Sub DescriptionTextBox_TextChanged(sender As Object, e As EventArgs) Handles DescriptionTextBox.TextChanged
        If Not Me.primera Then
            Me.descriptionchanged = True
            Me.AcceptButton.Enabled = True
            Me.CancelButton.Enabled = True
            Me.ApplyButton.Enabled = True
        End If
    End Sub

    Private Sub AddMemberOfButton_Click(sender As Object, e As EventArgs) Handles AddMemberOfButton.Click
        ' After the dialog closes, the handler reads Me.Objeto. An empty value is treated as no
        ' group chosen.
        Añadir.Solo("group")
        Añadir.ShowDialog()
        If Not Me.Objeto = "" Then
            Me.groupslviewchanged = True
            Dim isMember As Boolean = False
            ' isMember compares names exactly against the computer's current groups. The loop does
            ' not stop at the first match.
            Dim grupos As List(Of String) = GenericClass.GetComputerGroups(Me.Equipo)
            'saber si el equipo ya es miembro primario del grupo que se quiere añadir
            isMember = False
            For i = 0 To grupos.Count - 1
                If grupos(i) = Me.Objeto Then
                    isMember = True
                End If
            Next
            Dim edGroup As String = groupClass.getGroupadress(Me.Objeto)
            ' If getGroupadress returns an empty path, nothing is added. groupslviewchanged was
            ' already set above, though.
            If Me.Objeto = "" Or edGroup = "" Then
                MsgBox("faltan datos")
            ElseIf isMember Then
                MsgBox("El usuario ya pertenece a ese grupo")
            Else
                If Not Me.Objeto = "" Then
                    ' The second column is the group path with "/name" removed. For example
                    ' "dom/Equipos/Grupo1" with Objeto "Grupo1" gives "dom/Equipos". Only the
                    ' trailing occurrence is dropped.
                    Dim str As String = If(edGroup.EndsWith("/" & Me.Objeto, StringComparison.Ordinal), edGroup.Substring(0, edGroup.Length - Me.Objeto.Length - 1), edGroup)
                    ' Each row holds two columns: the group name in column 0, which is what
                    ' RemoveMemberOfButton_Click queues, and its container path in column 1.
                    Dim list(1) As String
                    list(0) = Me.Objeto
                    list(1) = str
                    Dim item As New ListViewItem(list)
                    GroupsListView.Items.Add(item)
                    If Not Me.primera Then
                        AcceptButton.Enabled = True
                        CancelButton.Enabled = True
                        ApplyButton.Enabled = True
                    End If
                End If
            End If
        Else
            MsgBox("No se ha seleccionado ningún grupo al que añadir el equipo como miembro")
        End If
    End Sub

    ''' <summary>
    ''' Queues the selected groups for removal by name in removeGroups. A row colored
    ''' MediumTurquoise is treated as the primary group and is kept.
    ''' </summary>
    Private Sub RemoveMemberOfButton_Click(sender As Object, e As EventArgs) Handles RemoveMemberOfButton.Click
        Dim insel As ListView.SelectedListViewItemCollection = GroupsListView.SelectedItems
        If insel.Count > 0 Then
            groupslviewchanged = True
            Dim count As Integer = 0
            Dim groupNames((insel.Count - 1)) As String
            For Each item As ListViewItem In insel
                '----bajando grupos Paso 6- si no es grupo primario eliminar----
                If item.ForeColor = System.Drawing.Color.MediumTurquoise Then
                    MsgBox("No se puede eliminar el grupo primario")
                Else
                    Me.removeGroups.Add(item.SubItems(0).Text)
                    item.Remove()
                End If
            Next
            If Not Me.primera Then
                AcceptButton.Enabled = True
                CancelButton.Enabled = True
                ApplyButton.Enabled = True
            End If
            ' groupsToRemove is set even when every selected row was the primary group and nothing
            ' was queued.
            Me.groupsToRemove = True
        Else
            MsgBox("No se ha seleccionado ningún grupo")
        End If
    End Sub

    ''' <summary>
    ''' Marks the primary group only by coloring its row MediumTurquoise, which is the color
    ''' RemoveMemberOfButton_Click checks. A selected item is required, because SelectedItems(0)
    ''' fails when nothing is selected.
    ''' </summary>
    Private Sub SetPrGroupButton_Click(sender As Object, e As EventArgs)
        GroupsListView.SelectedItems(0).ForeColor = System.Drawing.Color.MediumTurquoise 'poner el seleccionado en azul
        Dim group As String = GroupsListView.SelectedItems(0).SubItems(0).Text
        ' Rows are matched by name, so any rows sharing the chosen name keep the turquoise color.
        For i = 0 To GroupsListView.Items.Count - 1 'quitar el azul a los demás
            If Not GroupsListView.Items(i).SubItems(0).Text = group Then
                GroupsListView.Items(i).ForeColor = System.Drawing.Color.Black
            End If
        Next
        Me.groupslviewchanged = True
        If Not Me.primera Then
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
        End If
    End Sub

    Private Sub changeButton_Click(sender As Object, e As EventArgs) Handles changeButton.Click
        Añadir.Solo("user")
        Añadir.ShowDialog()
        If Not Me.Objeto = "" Then
            ' The manager is held as the user's distinguishedName. PropertiesButton_Click converts
            ' it back with GetUserlogonN.
            Me.ManagerTextBox.Text = UserClass.GetUserProperty(Me.Objeto, "distinguishedName")
            Me.managerchange = True
            AcceptButton.Enabled = True
            ApplyButton.Enabled = True
            ClearButton.Enabled = True
            PropertiesButton.Enabled = True
        Else
            MsgBox("No se ha seleccionado ningún usuario para establecerlo como administrador del equipo")
        End If
    End Sub

    Private Sub PropertiesButton_Click(sender As Object, e As EventArgs) Handles PropertiesButton.Click
        If Not Me.ManagerTextBox.Text = "" Then
            Me.Cursor = Cursors.WaitCursor
            ' Only one UserProperties window is opened. While it is visible, another request is
            ' refused rather than reloading it.
            If Not UserProperties.Visible Then
                UserProperties.LoadUser(UserClass.GetUserlogonN(Me.ManagerTextBox.Text))
                UserProperties.Show()
            Else
                MsgBox("Solo puede haber una ventana de propiedades de usuario abierta")
            End If
            Me.Cursor = Cursors.Default
        Else
            MsgBox("No hay un administrador del que obtener sus propiedades")
        End If
    End Sub

    ''' <summary>
    ''' Clearing sets managerchange so that an empty ManagerTextBox is recorded as a change.
    ''' Properties and Clear stay disabled until changeButton_Click picks a new manager.
    ''' </summary>
    Private Sub ClearButton_Click(sender As Object, e As EventArgs) Handles ClearButton.Click
        If Not Me.ManagerTextBox.Text = "" Then
            Me.ManagerTextBox.Text = ""
            Me.managerchange = True
            Me.PropertiesButton.Enabled = False
            Me.ClearButton.Enabled = False
            Me.AcceptButton.Enabled = True
            Me.ApplyButton.Enabled = True
            Me.CancelButton.Enabled = True
        Else
            MsgBox("No hay un administrador que quitar")
        End If
    End Sub

End Class
