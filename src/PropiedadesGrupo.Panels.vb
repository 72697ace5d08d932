' Handles page switching and list editing for a group properties form. Toolbar and menu handlers
' call a Select method that docks one panel to fill the form and hides the others, and the
' Exchange pages open only when tieneMAilbox is True. Add handlers show the Añadir picker and read
' the chosen name from the shared Objeto field. They check that name against the directory through
' groupClass and UserClass and against rows already listed, then add a row. Remove and edit
' handlers change only the list views and the pending-removal lists. The handlers set a change
' flag and enable the Accept, Apply and Cancel buttons.
Imports System
Imports System.DirectoryServices
Imports System.String
Imports System.Runtime.InteropServices
Imports System.Data.OleDb
Imports System.Windows.Forms

Partial Public Class PropiedadesGrupo
    Inherits System.Windows.Forms.Form

    Private Sub MembersToolStripButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MembersToolStripButton.Click
        SelectMembers()
    End Sub

    ''' <summary>
    ''' Shows the members page by docking its panel to fill the form and hiding every other page
    ''' panel, so only one page is visible at a time. The other Select methods below follow the same
    ''' pattern for their own panel.
    ''' </summary>
    Private Sub SelectMembers()
        GeneralPanel.Visible = False
        MembersPanel.Dock = DockStyle.Fill
        MembersPanel.Visible = True
        MemberOfPanel.Visible = False
        ExchGeneralPanel.Visible = False
        EchMailPanel.Visible = False
        ExchAdvFeaturesPanel.Visible = False
        ManagedByPanel.Visible = False
        ObjectPanel.Visible = False
        SecurityPanel.Visible = False
    End Sub

    ''' <summary>
    ''' Adds a user or group chosen in the picker to MembersListView only; nothing is written to the
    ''' directory here. The picker returns its choice through Objeto, and an empty Objeto means
    ''' nothing was chosen.
    ''' </summary>
    Private Sub AddButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddButton.Click
        Dim a As Integer
        Dim UserName As String
        Dim canonicoObjeto As String
        Dim canonicoGrupo As String
        ' Limits the picker to users and groups before it is shown modally.
        Añadir.Solo("usergroup")
        Añadir.ShowDialog()
        If Objeto <> "" Then
            Dim admitido As Boolean = True
            ' On this first duplicate pass, a listed name only shows a message. The loop does not
            ' stop, and admitido is cleared so the later checks do not add the row.
            For a = 0 To MembersListView.Items.Count - 1
                If MembersListView.Items.Item(a).Text = Objeto Then
                    admitido = False
                    MsgBox("El elemento seleccionado ya pertenece a la lista")
                End If

            Next
            ' A candidate whose systemFlags reads back as exactly this value is refused as a
            ' member of any group.
            If groupClass.GetGroupProperty(Objeto, "systemFlags") = "-1946157056" Then
                MsgBox("El grupo seleccionado, no puede ser miembro de otros grupos")
                admitido = False
            End If

            If admitido = True Then
                ' Adding the group to itself is refused here, before any further lookup.
                If Objeto = Grupo Then
                    MsgBox("El grupo no se puede añadir a sí mismo como miembro")
                Else
                    ' The candidate is looked up as a user first. An empty canonicalName sends it
                    ' to the group branch below, which repeats the lookup as a group.
                    canonicoObjeto = UserClass.GetUserPropertyRefresh(Objeto, "canonicalName")
                    If canonicoObjeto <> "" Then

                        Dim tipoGrupo As String = groupClass.GetGroupProperty(Grupo, "groupType")
                        canonicoGrupo = groupClass.GetGroupPropertyRefresh(Grupo, "canonicalName")
                        Dim partesObjeto = canonicoObjeto.Split("/")
                        Dim partesGrupo = canonicoGrupo.Split("/")

                        ' Global groups (2, and -2147483646 with the security bit) accept only
                        ' users from their own domain, taken as the first segment of
                        ' canonicalName. For dom.local/Usuarios/Ana and dom.local/Grupos/Ventas,
                        ' both give dom.local and the user passes. A user under otro.local would
                        ' be refused.
                        If tipoGrupo = -2147483646 Or tipoGrupo = 2 Then
                            If partesGrupo(0) <> partesObjeto(0) Then
                                MsgBox(Objeto + " no puede ser miembro de " + Grupo)
                                admitido = False
                            End If
                        End If

                        ' Repeats the duplicate check against the first column, after the scope
                        ' rules, so that admitido stays False for a member already listed.
                        For a = 0 To MembersListView.Items.Count - 1
                            If MembersListView.Items.Item(a).SubItems(0).Text = Objeto Then
                                admitido = False
                                Exit For
                            End If

                        Next
                        If admitido = True Then
                            UserName = UserClass.GetUserProperty(Objeto, "userPrincipalName")
                            ' SubItems(3) declares four slots, indices 0 to 3. Only the first two
                            ' are filled, so the row's text is the name and its second column is
                            ' the canonical path.
                            Dim SubItems(3) As String
                            SubItems(0) = Objeto
                            SubItems(1) = canonicoObjeto
                            Dim newitem2 As ListViewItem = New ListViewItem(SubItems)
                            MembersListView.Items.Add(newitem2)
                        End If


                    Else

                        ' The candidate was not found as a user, so it is read as a group. If this
                        ' lookup is also empty, no row is added and no message is shown, but the
                        ' change flag below is still set.
                        canonicoObjeto = groupClass.GetGroupPropertyRefresh(Objeto, "canonicalName")
                        If canonicoObjeto <> "" Then
                            Dim tipoGrupo As String = groupClass.GetGroupProperty(Grupo, "groupType")
                            Dim tipoObjeto As String = groupClass.GetGroupProperty(Objeto, "groupType")
                            ' In this branch the member is a group. tipoGrupo is this group's type
                            ' and tipoObjeto is the candidate's type. A universal group refuses
                            ' domain local members, and a global distribution group accepts only
                            ' global members. A global security group refuses every group. A domain
                            ' local security group refuses domain local members. Any other
                            ' combination passes unchecked.
                            If tipoGrupo = -2147483640 Or tipoGrupo = 8 Then

                                If tipoObjeto = -2147483644 Or tipoObjeto = 4 Then
                                    admitido = False
                                    MsgBox(Objeto + " no puede ser miembro de " + Grupo)

                                End If
                            ElseIf tipoGrupo = 2 Then

                                If tipoObjeto = 2 Or tipoObjeto = -2147483646 Then
                                    admitido = True
                                Else
                                    admitido = False

                                    MsgBox(Objeto + " no puede ser miembro de " + Grupo)

                                End If
                            ElseIf tipoGrupo = -2147483646 Then
                                admitido = False

                                MsgBox(Objeto + " no puede ser miembro de " + Grupo)

                            ElseIf tipoGrupo = -2147483644 Then
                                If tipoObjeto = -2147483644 Or tipoObjeto = 4 Then
                                    admitido = False

                                    MsgBox(Objeto + " no puede ser miembro de " + Grupo)

                                End If

                            End If

                            ' Same duplicate pass as in the user branch, so a group that is
                            ' already listed is not added twice even when the type rules admit it.
                            For a = 0 To MembersListView.Items.Count - 1
                                If MembersListView.Items.Item(a).SubItems(0).Text = Objeto Then
                                    admitido = False
                                    Exit For
                                End If

                            Next
                            If admitido = True Then
                                Dim SubItems(3) As String
                                SubItems(0) = Objeto
                                SubItems(1) = canonicoObjeto
                                Dim newitem2 As ListViewItem = New ListViewItem(SubItems)
                                MembersListView.Items.Add(newitem2)
                            End If

                        End If
                    End If
                    ' Runs for any candidate other than the group itself, whether or not a row was
                    ' added above. It marks pending member changes and enables the dialog buttons.
                    memberchange = True
                    ApplyButton.Enabled = True
                    CancelButton.Enabled = True
                    AcceptButton.Enabled = True
                End If




            End If
        Else
            MsgBox("No se ha seleccionado ningún objeto para añadirlo como miembro")
        End If

    End Sub

    ''' <summary>
    ''' Removes every selected member row from the view and stores each row's text in ToRemove. The
    ''' directory itself is not changed here.
    ''' </summary>
    Private Sub RemoveButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RemoveButton.Click
        Dim obj As Object
        With MembersListView.SelectedItems
            If .Count > 0 Then

                For Each obj In MembersListView.SelectedItems
                    ToRemove.Add(obj.text)
                    obj.Remove()
                Next
                memberchange = True
                ApplyButton.Enabled = True
                CancelButton.Enabled = True
                AcceptButton.Enabled = True
            Else
                MsgBox("No se ha seleccionado ningún objeto para eliminarlo como miembro")
            End If
        End With
    End Sub

    ''' <summary>
    ''' Adds this group, Grupo, to a target group chosen in the picker as a pending row in
    ''' GroupsListView. Objeto holds the target group's name.
    ''' </summary>
    Private Sub AddMemberOfButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddMemberOfButton.Click
        Dim a As Integer
        Dim tipoDestino, tipoGrupo As String
        Dim yaEsMiembro As Boolean
        ' Both picker settings are applied before ShowDialog, so the dialog opens limited to
        ' groups.
        Añadir.Padre("Pgrupo")
        Añadir.Solo("group")
        Añadir.ShowDialog()
        If Objeto <> "" Then
            Dim admitido As Boolean = True
            If Objeto = Grupo Then
                MsgBox("El grupo no puede ser miembro de sí mismo")
            Else
                tipoDestino = groupClass.GetGroupProperty(Objeto, "groupType")
                tipoGrupo = groupClass.GetGroupProperty(Grupo, "groupType")
                ' Here tipoGrupo is this group's type and tipoDestino is the type of the group it
                ' would join. A universal group may only join groups of type -2147483644, 8 or 4. A
                ' group of type 2 or -2147483646 may not join a global security group. A domain
                ' local group may only join type 4. Types not listed here are not checked, so
                ' admitido stays True.
                If tipoGrupo = -2147483640 Or tipoGrupo = 8 Then

                    If tipoDestino = -2147483644 Or tipoDestino = 8 Or tipoDestino = 4 Then
                        admitido = True
                    Else
                        admitido = False
                        MsgBox(Objeto + " no puede ser miembro de " + Grupo)
                    End If
                ElseIf tipoGrupo = 2 Then
                    If tipoDestino = -2147483646 Then
                        admitido = False
                        MsgBox(Objeto + " no puede ser miembro de " + Grupo)
                    End If
                ElseIf tipoGrupo = -2147483646 Then
                    If tipoDestino = -2147483646 Then
                        admitido = False
                        MsgBox(Objeto + " no puede ser miembro de " + Grupo)
                    End If
                ElseIf tipoGrupo = 4 Or tipoGrupo = -2147483644 Then

                    If tipoDestino <> 4 Then
                        admitido = False
                        MsgBox(Objeto + " no puede ser miembro de " + Grupo)
                    End If
                End If
                If admitido = True Then
                    yaEsMiembro = False
                    ' Existing membership is read through groupClass.GetGroupGroups rather than
                    ' from GroupsListView. Rows added earlier in this session are therefore not
                    ' compared here.
                    Dim gruposDelGrupo As List(Of String) = groupClass.GetGroupGroups(Grupo)
                    yaEsMiembro = False
                    If gruposDelGrupo.Count > 0 Then
                        For a = 0 To gruposDelGrupo.Count - 1
                            If gruposDelGrupo(a) = Objeto Then
                                yaEsMiembro = True
                            End If
                        Next
                    End If
                    If Objeto = "" Then
                        MsgBox("faltan datos")
                    ElseIf yaEsMiembro = True Then
                        MsgBox("El usuario ya pertenece a ese grupo")
                    Else
                        If Objeto <> "" Then
                            Dim direccion As String = groupClass.getGroupadress(Objeto)
                            ' Drops a trailing "/" plus the target name from its address to leave
                            ' the container. For example, dom.local/Grupos/Ventas with Objeto
                            ' Ventas gives dom.local/Grupos. The comparison is ordinal and
                            ' case-sensitive, and an address that does not end that way is shown
                            ' whole.
                            Dim contenedor As String = If(direccion.EndsWith("/" + Objeto, StringComparison.Ordinal), direccion.Substring(0, direccion.Length - Objeto.Length - 1), direccion)
                            Dim SubItems() As String = New String() {Objeto, contenedor}
                            Dim newitem2 As ListViewItem = New ListViewItem(SubItems)
                            GroupsListView.Items.Add(newitem2)

                        End If
                    End If
                End If
                ' Set for any target other than the group itself, even when a type rule or the
                ' membership check refused it.
                memberofchange = True
                ApplyButton.Enabled = True
                CancelButton.Enabled = True
                AcceptButton.Enabled = True
            End If
        Else
            MsgBox("No se ha seleccionado ningún grupo al que añadir el grupo como miembro")
        End If

    End Sub

    ''' <summary>
    ''' Drops the selected rows from GroupsListView and queues their first-column names in
    ''' removeGroups. groupsToRemove marks that this queue holds entries.
    ''' </summary>
    Private Sub RemoveMemberOfButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RemoveMemberOfButton.Click
        Dim a As Integer
        Dim lvi As ListViewItem
        With GroupsListView.SelectedItems
            If .Count > 0 Then
                a = 0
                For Each lvi In GroupsListView.SelectedItems
                    removeGroups.Add(lvi.SubItems(0).Text)
                    lvi.Remove()
                Next
                groupsToRemove = True
                memberofchange = True
                ApplyButton.Enabled = True
                CancelButton.Enabled = True
                AcceptButton.Enabled = True
            Else
                MsgBox("No se ha seleccionado ningún grupo")
            End If
        End With
    End Sub

    Private Sub MemberOfToolStripButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MemberOfToolStripButton.Click
        SelectMemberOf()
    End Sub

    Private Sub SelectMemberOf()
        GeneralPanel.Visible = False
        MemberOfPanel.Dock = DockStyle.Fill
        MembersPanel.Visible = False
        MemberOfPanel.Visible = True
        ExchGeneralPanel.Visible = False
        EchMailPanel.Visible = False
        ExchAdvFeaturesPanel.Visible = False
        ManagedByPanel.Visible = False
        ObjectPanel.Visible = False
        SecurityPanel.Visible = False
    End Sub

    Private Sub GeneralStripButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles GeneralStripButton.Click
        SelectGeneral()
    End Sub

    Private Sub SelectGeneral()
        GeneralPanel.Visible = True
        GeneralPanel.Dock = DockStyle.Fill
        MembersPanel.Visible = False
        MemberOfPanel.Visible = False
        ExchGeneralPanel.Visible = False
        EchMailPanel.Visible = False
        ExchAdvFeaturesPanel.Visible = False
        ManagedByPanel.Visible = False
        ObjectPanel.Visible = False
        SecurityPanel.Visible = False
    End Sub

    ''' <summary>
    ''' Adds the chosen name as a one-column row in UsersListView. No directory lookup is made; the
    ''' only check is for an existing row with the same text.
    ''' </summary>
    Private Sub AddExGenButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddExGenButton.Click
        Dim a As Integer
        Dim item As ListViewItem
        Añadir.Solo("userGroupExch")
        Añadir.ShowDialog()
        If Objeto <> "" Then
            Dim noEstaEnLista As Boolean = True
            ' The loop does not exit early, so every row is compared, and one match is enough to
            ' refuse the name.
            For a = 0 To UsersListView.Items.Count - 1
                If UsersListView.Items.Item(a).Text = Objeto Then
                    noEstaEnLista = False
                End If
            Next
            If noEstaEnLista = True Then
                item = New ListViewItem(Objeto)
                UsersListView.Items.Add(item)
                exchgeneralres = True

                AcceptButton.Enabled = True
                ApplyButton.Enabled = True
                CancelButton.Enabled = True
            Else
                MsgBox("Ese usuario ya pertenece a la lista")
            End If
        Else
            MsgBox("No se ha seleccionado un usuario que añadir")

        End If
    End Sub

    ''' <summary>
    ''' Queues the first-column names of the selected rows in elementsToRemove and removes the rows
    ''' from UsersListView.
    ''' </summary>
    Private Sub RemoveExGenButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RemoveExGenButton.Click
        Dim a As Integer
        Dim lvi As ListViewItem
        With UsersListView.SelectedItems
            If UsersListView.SelectedItems.Count <> 0 Then
                a = 0
                Dim txt(.Count - 1) As String
                For Each lvi In UsersListView.SelectedItems
                    elementsToRemove.Add(lvi.SubItems(0).Text)
                    lvi.Remove()
                Next
                ' When the last user row is gone, the radio buttons return to the from-everyone
                ' option. This keeps the except-from and only-from options from staying selected
                ' with an empty list.
                If UsersListView.Items.Count = 0 Then
                    FromEveryoneRadioButton.Checked = True
                    ExceptfromRadioButton.Checked = False
                    OnlyFromRadioButton.Checked = False


                End If
                ' ElToRemove marks that elementsToRemove holds names. exchgeneralres marks that
                ' this page changed.
                ElToRemove = True
                exchgeneralres = True
                AcceptButton.Enabled = True
                ApplyButton.Enabled = True
                CancelButton.Enabled = True
            Else
                MsgBox("selecciona algún usuario")
            End If
        End With
    End Sub

    ''' <summary>
    ''' The Exchange general page opens only when tieneMAilbox is True; otherwise the click does
    ''' nothing.
    ''' </summary>
    Private Sub OpcionesGeneralesToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OpcionesGeneralesToolStripMenuItem.Click
        If tieneMAilbox = True Then
            SelectExchGene()
        End If
    End Sub

    Private Sub SelectExchGene()
        GeneralPanel.Visible = False
        ExchGeneralPanel.Dock = DockStyle.Fill
        MembersPanel.Visible = False
        MemberOfPanel.Visible = False
        ExchGeneralPanel.Visible = True
        EchMailPanel.Visible = False
        ExchAdvFeaturesPanel.Visible = False
        ManagedByPanel.Visible = False
        ObjectPanel.Visible = False
        SecurityPanel.Visible = False
    End Sub


    Private Sub NewmailButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles NewmailButton.Click
        Dim b() As String
        ' Nmail is cleared before the dialog, so a dialog closed without an address reads as empty
        ' at the check below.
        Nmail = ""
        email.ShowDialog()
        ' Both the address type and the address must be filled before the format is checked with
        ' MailClass.EmailAddressCheck.
        If NType = "" Or Nmail = "" Then
            MsgBox("faltan datos")
        ElseIf MailClass.EmailAddressCheck(Nmail) = True Then
            Dim email As Object() = groupClass.GetGroupPropertyArray(Grupo, "proxyAddresses")

            If email.Contains(NType + ":" + Nmail) Then
                MsgBox("El email ya pertenece al usuario")
            Else

                Dim a As Integer = email.Length

                Dim g As String = NType + ":" + Nmail
                b = {NType + ":", Nmail}
                ' Only the address part of b is shown in the row; the type prefix is not stored in
                ' the list.
                emailListView.Items.Add(New ListViewItem(b(1)))
                emailListView.Refresh()
                emaillistchange = True

                AcceptButton.Enabled = True
                ApplyButton.Enabled = True
                CancelButton.Enabled = True

            End If

        Else
            MsgBox("El formato del mail no es el adecuado")
        End If
    End Sub

    ''' <summary>
    ''' Replaces the text of the first selected address row with the address from the dialog. Nmail
    ''' is cleared first for the same empty check as in NewmailButton.
    ''' </summary>
    Private Sub EditmailButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EditmailButton.Click
        Dim g As String
        Dim y As ListView.SelectedListViewItemCollection
        Nmail = ""
        email.ShowDialog()
        If NType = "" Or Nmail = "" Then
            MsgBox("faltan datos")

        ElseIf MailClass.EmailAddressCheck(Nmail) = True Then
            ' Here proxyAddresses is read as a single string, and the search is for the type and
            ' address joined with no separator.
            g = groupClass.GetGroupProperty(Grupo, "proxyAddresses")
            If g.Contains(NType + Nmail) Then
                MsgBox("El email ya pertenece al usuario")
            Else
                y = emailListView.SelectedItems
                ' With no row selected, the list stays as it was, but it is still flagged as
                ' changed below.
                If y.Count > 0 Then
                    y(0).Text = Nmail
                End If
                emailListView.Refresh()
                emaillistchange = True
                AcceptButton.Enabled = True
                ApplyButton.Enabled = True
                CancelButton.Enabled = True
            End If
        Else
            MsgBox("El formato del mail no es el adecuado")
        End If
    End Sub

    Private Sub RemovemailButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RemovemailButton.Click
        With emailListView.SelectedItems
            If .Count > 0 Then

                Dim obj As ListViewItem
                For Each obj In emailListView.SelectedItems
                    ' A row drawn in MediumTurquoise is the primary address. It is kept while the
                    ' other selected rows are removed, and the change flag is set either way.
                    If obj.ForeColor = Color.MediumTurquoise Then
                        MsgBox("No se puede eliminar la dirección de correo primaria")
                    Else
                        obj.Remove()
                    End If
                Next
                emaillistchange = True
                AcceptButton.Enabled = True
                ApplyButton.Enabled = True
                CancelButton.Enabled = True
            Else
                MsgBox("No se ha seleccionado ningún email para su eliminación")
            End If
        End With
    End Sub

    ''' <summary>
    ''' Marks the first selected address as primary by its color alone; RemovemailButton reads that
    ''' color to refuse removal. With no selection, the click does nothing.
    ''' </summary>
    Private Sub OPrimarymailButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OPrimarymailButton.Click
        If emailListView.SelectedItems.Count <> 0 Then
            emailListView.SelectedItems(0).ForeColor = Color.MediumTurquoise
            Dim a As String = emailListView.SelectedItems(0).SubItems(0).Text
            Dim x As Integer
            For x = 0 To emailListView.Items.Count - 1
                ' Rows are compared by text, so another row holding the same address as the
                ' selected one keeps its current color.
                If emailListView.Items(x).SubItems(0).Text <> a Then
                    emailListView.Items(x).ForeColor = Color.Black
                End If
            Next
            emaillistchange = True
            AcceptButton.Enabled = True
            ApplyButton.Enabled = True
            CancelButton.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' The e-mail addresses page opens only when tieneMAilbox is True.
    ''' </summary>
    Private Sub DireccionesDeCorreoToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DireccionesDeCorreoToolStripMenuItem.Click
        If tieneMAilbox = True Then
            SelectExchMail()
        End If
    End Sub

    Private Sub SelectExchMail()
        GeneralPanel.Visible = False
        EchMailPanel.Dock = DockStyle.Fill
        MembersPanel.Visible = False
        MemberOfPanel.Visible = False
        ExchGeneralPanel.Visible = False
        EchMailPanel.Visible = True
        ExchAdvFeaturesPanel.Visible = False
        ManagedByPanel.Visible = False
        ObjectPanel.Visible = False
        SecurityPanel.Visible = False
    End Sub

    ''' <summary>
    ''' The advanced features page opens only when tieneMAilbox is True.
    ''' </summary>
    Private Sub OpcionesAvanzadasToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OpcionesAvanzadasToolStripMenuItem.Click
        If tieneMAilbox = True Then
            SelectExchAdvancedFeatures()
        End If
    End Sub

    Private Sub SelectExchAdvancedFeatures()
        GeneralPanel.Visible = False
        ExchAdvFeaturesPanel.Dock = DockStyle.Fill
        MembersPanel.Visible = False
        MemberOfPanel.Visible = False
        ExchGeneralPanel.Visible = False
        EchMailPanel.Visible = False
        ExchAdvFeaturesPanel.Visible = True
        ManagedByPanel.Visible = False
        ObjectPanel.Visible = False
        SecurityPanel.Visible = False
    End Sub

    ''' <summary>
    ''' Sets the manager to a user chosen in the picker. The text box receives that user's
    ''' distinguishedName, not the picked name.
    ''' </summary>
    Private Sub changeButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles changeButton.Click

        Añadir.Solo("user")
        Añadir.ShowDialog()
        If Objeto = "" Then
            MsgBox("No se ha seleccionado ningún usuario para establecerlo como administrador del grupo")
        Else
            ' The box now holds a distinguished name, which PropertiesButton_Click turns back into
            ' a logon name through GetUserlogonN.
            ManagerTextBox.Text = UserClass.GetUserProperty(Objeto, "distinguishedName")
            changeButton.Enabled = True
            PropertiesButton.Enabled = True
            ClearButton.Enabled = True
            ChangelistCheckBox.Enabled = True
            managedbychanged = True
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Opens the user properties form for the manager shown in ManagerTextBox, using the logon name
    ''' resolved from the distinguished name.
    ''' </summary>
    Private Sub PropertiesButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PropertiesButton.Click
        If ManagerTextBox.Text <> "" Then
            Dim logonn As String
            logonn = UserClass.GetUserlogonN(ManagerTextBox.Text)
            Me.Cursor = Cursors.WaitCursor
            ' UserProperties is a single form instance. While it is visible, a second request is
            ' refused instead of loading another user into it.
            If UserProperties.Visible = False Then
                UserProperties.LoadUser(logonn)
                UserProperties.Show()
            Else
                MsgBox("Solo puede haber una ventana de propiedades de usuario abierta")
            End If
            ' The wait cursor set before the check is restored on both paths, including when the
            ' form is already open.
            Me.Cursor = Cursors.Default

        Else
            MsgBox("No hay un administrador del que obtener sus propiedades")
        End If
    End Sub

End Class
