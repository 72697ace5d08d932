' Applies the edits made in the computer properties form to the directory object when the accept
' button is clicked. Each section runs only when its change flag is set, in a fixed order: name,
' description, group memberships, manager, then new, changed and removed permission entries.
' Equipo holds the account name used for most lookups and is replaced after a successful rename.
' equip holds the distinguished name used when permission entries are added or compared. Caught
' failures show a message, add a line to registro and bring the matching panel forward; registro
' is logged once at the end, and the form closes only when nothing failed.
Imports System.DirectoryServices


Partial Public Class PropiedadesEquipo
    Inherits System.Windows.Forms.Form

    Private Sub AcceptButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AcceptButton.Click

        Try
            ' Distinguished name captured before any rename. The permission sections below use
            ' this value, so it is read again after a rename, when the distinguished name changes.
            Dim equip As String = GenericClass.GetDN(Equipo)
            ' registro collects one line per attempted change and one per error. It is written
            ' only by the Log call near the end, so nothing from this click is logged until every
            ' section has finished.
            Dim registro As String = "-------Propiedades Grupo-------" + vbNewLine + "Cambios realizados al hacer click en el botón aceptar"
            registro = registro + vbNewLine + "Nombre del equipo:" + Equipo
            ' Every inner Catch sets this flag. At the end it decides whether the form closes or
            ' stays open on the panel of the section that failed.
            Dim error1 As Boolean = False
            ' The default cursor is restored only on the normal path at the end. The outer Catch
            ' stops the application instead.
            Me.Cursor = Cursors.WaitCursor
            If Namechanged Then
                ' An empty name is rejected before any directory lookup, so the existence and
                ' format checks below never receive an empty string.
                If NameTextBox.Text <> "" Then
                    ' The new name is refused if it matches an existing user, computer or group
                    ' name. All three lookups always run, because Or in Visual Basic does not
                    ' short-circuit.
                    If Not (UserClass.UserNameExists(NameTextBox.Text) Or GenericClass.ComputerExists(NameTextBox.Text) Or groupClass.GroupExists(NameTextBox.Text)) Then
                        ' checkRejexCName returns False when the name does not have the accepted
                        ' format, which sends it to the Else branch.
                        If checkRejexCName(NameTextBox.Text) Then
                            ' The new name is logged before the rename is tried, so the log shows
                            ' the attempt even when the rename then fails.
                            registro = registro + vbNewLine + "nombre:" + NameTextBox.Text
                            Try
                                ' The object is renamed first. The sAMAccountName write below
                                ' still runs even when this Try has caught an error.
                                GenericClass.Rename(Equipo, NameTextBox.Text, "computer")
                            Catch ex As Exception When DescriptionTextBox.Text = ""
                                MsgBox("Error al asignar el nombre al equipo" & ex.Message)
                                registro = registro + vbNewLine + "Error: al asignar el nombre al equipo" & ex.Message
                                error1 = True
                                GeneralPanel.Visible = True
                                GeneralPanel.Dock = DockStyle.Fill
                                MemberOfPanel.Visible = False
                                OSPanel.Visible = False
                                ManagedByPanel.Visible = False
                                ObjectPanel.Visible = False
                                SecurityPanel.Visible = False
                            End Try
                            Try
                                ' Writes the login name with a trailing "$". Equipo switches to
                                ' the new name only if this write succeeds, so a failure here
                                ' leaves the later steps using the old account name.
                                GenericClass.SetComputerProperty(Equipo, "sAMAccountName", NameTextBox.Text + "$")
                                ' From here on, every lookup uses Equipo, so it takes the new
                                ' account name once that is written. The trailing "$" matches what
                                ' was written to sAMAccountName, e.g. "PC01" becomes "PC01$".
                                Equipo = NameTextBox.Text + "$"
                            Catch ex As Exception When DescriptionTextBox.Text = ""
                                MsgBox("Error al asignar el nombre de Login al equipo" & ex.Message)
                                registro = registro + vbNewLine + "Error: al asignar el nombre de Login al equipo " & ex.Message
                                error1 = True
                                GeneralPanel.Visible = True
                                GeneralPanel.Dock = DockStyle.Fill
                                MemberOfPanel.Visible = False
                                OSPanel.Visible = False
                                ManagedByPanel.Visible = False
                                ObjectPanel.Visible = False
                                SecurityPanel.Visible = False
                            End Try
                            Namechanged = False
                            ' The label shows the new text even if one of the two writes above
                            ' reported an error.
                            NameLabel.Text = NameTextBox.Text
                            ' The distinguished name changes on rename, so equip is read again
                            ' through Equipo, which may now hold the new name. All the permission
                            ' sections further down pass equip.
                            equip = GenericClass.GetComputerProperty(Equipo, "distinguishedName")

                        Else
                            ' A name that fails the format check is never written. Only the error
                            ' line is added to registro.
                            MsgBox("El nombre no tiene el formato adecuado")
                            registro = registro + vbNewLine + "Error: al asignar el nombre al equipo, El nombre no tiene el formato adecuado"
                            error1 = True
                            GeneralPanel.Visible = True
                            GeneralPanel.Dock = DockStyle.Fill
                            MemberOfPanel.Visible = False
                            OSPanel.Visible = False
                            ManagedByPanel.Visible = False
                            ObjectPanel.Visible = False
                            SecurityPanel.Visible = False
                        End If
                    Else
                        ' Reached when the requested name is already used by a user, computer or
                        ' group in the domain.
                        MsgBox("Error al asignar el nombre al equipo, El nombre ya existe en el dominio")
                        registro = registro + vbNewLine + "Error: al asignar el nombre al equipo, El nombre ya existe en el dominio"
                        error1 = True
                        GeneralPanel.Visible = True
                        GeneralPanel.Dock = DockStyle.Fill
                        MemberOfPanel.Visible = False
                        OSPanel.Visible = False
                        ManagedByPanel.Visible = False
                        ObjectPanel.Visible = False
                        SecurityPanel.Visible = False
                    End If
                Else
                    MsgBox("El equipo debe tener algún nombre")
                    registro = registro + vbNewLine + "Error: al asignar el nombre al equipo, El equipo debe tener algún nombre"
                    error1 = True
                    GeneralPanel.Visible = True
                    GeneralPanel.Dock = DockStyle.Fill
                    MemberOfPanel.Visible = False
                    OSPanel.Visible = False
                    ManagedByPanel.Visible = False
                    ObjectPanel.Visible = False
                    SecurityPanel.Visible = False
                End If
                ' The flag is cleared after every outcome, including the error branches. A second
                ' click therefore does not repeat the rename unless the flag is set again.
                Namechanged = False
            End If
            If descriptionchanged Then
                ' A non-empty description is written as it stands. An empty one clears the
                ' attribute instead of writing an empty string. The clear call sits outside any
                ' inner Try, so a failure there goes straight to the outer Catch.
                If DescriptionTextBox.Text <> "" Then
                    registro = registro + vbNewLine + "descripción:" + DescriptionTextBox.Text
                    Try
                        GenericClass.SetComputerProperty(Equipo, "description", DescriptionTextBox.Text)
                    Catch ex As Exception When DescriptionTextBox.Text = ""
                        MsgBox("Error al asignar la descripción al grupo, el dato descripción debe tener algún valor " & ex.Message)
                        registro = registro + vbNewLine + "Error: al asignar la descripción al grupo, el dato descripción debe tener algún valor " & ex.Message
                        error1 = True
                        GeneralPanel.Visible = True
                        GeneralPanel.Dock = DockStyle.Fill
                        MemberOfPanel.Visible = False
                        OSPanel.Visible = False
                        ManagedByPanel.Visible = False
                        ObjectPanel.Visible = False
                        SecurityPanel.Visible = False
                    Catch ex As Exception
                        MsgBox("Error al asignar la descripción al grupo " & ex.Message)
                        registro = registro + vbNewLine + "Error: al asignar la descripción al grupo " & ex.Message
                        error1 = True
                        GeneralPanel.Visible = True
                        GeneralPanel.Dock = DockStyle.Fill
                        MemberOfPanel.Visible = False
                        OSPanel.Visible = False
                        ManagedByPanel.Visible = False
                        ObjectPanel.Visible = False
                        SecurityPanel.Visible = False
                    End Try
                Else
                    GenericClass.ClearProperty(Equipo, "description")
                End If
            End If

            ' Membership is rebuilt rather than compared. Every current group except the primary
            ' one is removed, then every group in GroupsListView except the primary one is added
            ' back.
            If groupslviewchanged Then
                registro = registro + vbNewLine + "cambios en los grupos de los que es miembro el grupo"

                ' The primaryGroupID value is turned into a group name by
                ' UserClass.GetPrimaryGroup. That name is then compared as text with both the
                ' current group list and the list view texts, so the primary group is neither
                ' removed nor added.
                Dim primary As String = GenericClass.GetComputerPropertyRefresh(Equipo, "primaryGroupID")
                Dim primaryGroup As String = UserClass.GetPrimaryGroup(primary, Equipo)
                Dim groups As List(Of String) = GenericClass.GetComputerGroups(Equipo)

                Try
                    ' If one removal throws, the loop ends at that group. Later groups keep their
                    ' membership, and the add loop below still runs.
                    If groups.Count > 0 Then
                        For i As Integer = 0 To groups.Count - 1
                            If groups(i) <> primaryGroup Then
                                groupClass.RemoveMemberOfGroup(Equipo, groups(i))
                            End If
                        Next
                    End If
                Catch ex As AccessViolationException
                    MsgBox("Error al eliminar los grupos de los que es miembro el equipo para posteriormente insertar los nuevos, no tiens permisos para hacerlo" & ex.Message)
                    registro = registro + vbNewLine + "Error: al eliminar los grupos de los que es miembro el equipo para posteriormente insertar los nuevos, no se tenían permisos para hacerlo" & ex.Message
                    error1 = True
                    MemberOfPanel.Visible = True
                    MemberOfPanel.Dock = DockStyle.Fill
                    ManagedByPanel.Visible = False
                    OSPanel.Visible = False
                    GeneralPanel.Visible = False
                    ObjectPanel.Visible = False
                    SecurityPanel.Visible = False
                Catch ex As FieldAccessException
                    MsgBox("Error al eliminar los grupos de los que es miembro el equipo para posteriormente insertar los nuevos, no tiens permisos para hacerlo" & ex.Message)
                    registro = registro + vbNewLine + "Error: al eliminar los grupos de los que es miembro el equipo para posteriormente insertar los nuevos, no se tenían permisos para hacerlo" & ex.Message
                    error1 = True
                    MemberOfPanel.Visible = True
                    MemberOfPanel.Dock = DockStyle.Fill
                    ManagedByPanel.Visible = False
                    OSPanel.Visible = False
                    GeneralPanel.Visible = False
                    ObjectPanel.Visible = False
                    SecurityPanel.Visible = False
                Catch ex As MemberAccessException
                    MsgBox("Error al eliminar los grupos de los que es miembro el equipo para posteriormente insertar los nuevos, no tiens permisos para hacerlo" & ex.Message)
                    registro = registro + vbNewLine + "Error: al eliminar los grupos de los que es miembro el equipo para posteriormente insertar los nuevos, no se tenían permisos para hacerlo" & ex.Message
                    error1 = True
                    MemberOfPanel.Visible = True
                    MemberOfPanel.Dock = DockStyle.Fill
                    ManagedByPanel.Visible = False
                    OSPanel.Visible = False
                    GeneralPanel.Visible = False
                    ObjectPanel.Visible = False
                    SecurityPanel.Visible = False
                Catch ex As UnauthorizedAccessException
                    MsgBox("Error al eliminar los grupos de los que es miembro el equipo para posteriormente insertar los nuevos, no tiens permisos para hacerlo" & ex.Message)
                    registro = registro + vbNewLine + "Error: al eliminar los grupos de los que es miembro el equipo para posteriormente insertar los nuevos, no se tenían permisos para hacerlo" & ex.Message
                    error1 = True
                    MemberOfPanel.Visible = True
                    MemberOfPanel.Dock = DockStyle.Fill
                    ManagedByPanel.Visible = False
                    OSPanel.Visible = False
                    GeneralPanel.Visible = False
                    ObjectPanel.Visible = False
                    SecurityPanel.Visible = False
                Catch ex As Exception
                    MsgBox("Error al eliminar los grupos de los que es miembro el equipo para posteriormente insertar los nuevos" & ex.Message)
                    registro = registro + vbNewLine + "Error: al eliminar los grupos de los que es miembro el equipo para posteriormente insertar los nuevos" & ex.Message
                    error1 = True
                    MemberOfPanel.Visible = True
                    MemberOfPanel.Dock = DockStyle.Fill
                    ManagedByPanel.Visible = False
                    OSPanel.Visible = False
                    GeneralPanel.Visible = False
                    ObjectPanel.Visible = False
                    SecurityPanel.Visible = False
                End Try

                ' Each non-primary group in the list view is added separately. A failure for one
                ' group is caught inside the loop, so the remaining groups are still processed.
                For i As Integer = 0 To GroupsListView.Items.Count - 1
                    If GroupsListView.Items(i).Text <> primaryGroup Then
                        ' SubItems(0) of a ListViewItem is the item's own text, so this is the
                        ' same value tested on the line above.
                        Dim group As String = GroupsListView.Items(i).SubItems(0).Text
                        ' The member count is read just before the insert and passed as text. For
                        ' example, a group with 3 members sends "3".
                        Dim groupmembers As List(Of String) = groupClass.GetGroupMembers(group)
                        Try
                            ' GetDN(Equipo) is looked up again here, so it reflects the new
                            ' account name when the rename section succeeded.
                            groupClass.SetGroupPropertyInsert(group, "member", GenericClass.GetDN(Equipo), CType(groupmembers.Count, String))
                        Catch ex As AccessViolationException
                            MsgBox("Error, por falta de permisos, al añadir el equipo al grupo " & group)
                            registro = registro + vbNewLine + "Error por falta de permisos: al añadir el equipo al grupo " & GroupsListView.Items(i).SubItems(0).Text & ex.Message
                            error1 = True
                            MemberOfPanel.Visible = True
                            MemberOfPanel.Dock = DockStyle.Fill
                            ManagedByPanel.Visible = False
                            OSPanel.Visible = False
                            GeneralPanel.Visible = False
                            ObjectPanel.Visible = False
                            SecurityPanel.Visible = False
                        Catch ex As FieldAccessException
                            MsgBox("Error, por falta de permisos, al añadir el equipo al grupo " & group)
                            registro = registro + vbNewLine + "Error por falta de permisos: al añadir el equipo al grupo " & GroupsListView.Items(i).SubItems(0).Text & ex.Message
                            error1 = True
                            MemberOfPanel.Visible = True
                            MemberOfPanel.Dock = DockStyle.Fill
                            ManagedByPanel.Visible = False
                            OSPanel.Visible = False
                            GeneralPanel.Visible = False
                            ObjectPanel.Visible = False
                            SecurityPanel.Visible = False
                        Catch ex As MemberAccessException
                            MsgBox("Error, por falta de permisos, al añadir el equipo al grupo " & group)
                            registro = registro + vbNewLine + "Error por falta de permisos: al añadir el equipo al grupo " & GroupsListView.Items(i).SubItems(0).Text & ex.Message
                            error1 = True
                            MemberOfPanel.Visible = True
                            MemberOfPanel.Dock = DockStyle.Fill
                            ManagedByPanel.Visible = False
                            OSPanel.Visible = False
                            GeneralPanel.Visible = False
                            ObjectPanel.Visible = False
                            SecurityPanel.Visible = False
                        Catch ex As UnauthorizedAccessException
                            MsgBox("Error, por falta de permisos, al añadir el equipo al grupo " & group)
                            registro = registro + vbNewLine + "Error por falta de permisos: al añadir el equipo al grupo " & GroupsListView.Items(i).SubItems(0).Text & ex.Message
                            error1 = True
                            MemberOfPanel.Visible = True
                            MemberOfPanel.Dock = DockStyle.Fill
                            ManagedByPanel.Visible = False
                            OSPanel.Visible = False
                            GeneralPanel.Visible = False
                            ObjectPanel.Visible = False
                            SecurityPanel.Visible = False
                        Catch ex As Exception When group = ""
                            MsgBox("Error el Grupo al que se quiere añadir el equipo no pude ser vacío " & ex.Message)
                            registro = registro + vbNewLine + "Error: el Grupo al que se quiere añadir el equipo no pude ser vacío " & ex.Message
                            error1 = True
                            MemberOfPanel.Visible = True
                            MemberOfPanel.Dock = DockStyle.Fill
                            ManagedByPanel.Visible = False
                            OSPanel.Visible = False
                            GeneralPanel.Visible = False
                            ObjectPanel.Visible = False
                            SecurityPanel.Visible = False
                        Catch ex As Exception
                            MsgBox("Error al añadir el equipo al grupo " & group)
                            registro = registro + vbNewLine + "Error: al añadir el equipo al grupo " & GroupsListView.Items(i).SubItems(0).Text & ex.Message
                            error1 = True
                            MemberOfPanel.Visible = True
                            MemberOfPanel.Dock = DockStyle.Fill
                            ManagedByPanel.Visible = False
                            OSPanel.Visible = False
                            GeneralPanel.Visible = False
                            ObjectPanel.Visible = False
                            SecurityPanel.Visible = False
                        End Try
                    End If
                Next
                ' Cleared after both loops, whatever they reported.
                groupslviewchanged = False
            End If
            If managerchange Then
                ' Non-empty text is written to managedBy exactly as typed. Empty text clears the
                ' attribute instead.
                If ManagerTextBox.Text <> "" Then
                    registro = registro + vbNewLine + "establecer el administrador del equipo:" + ManagerTextBox.Text
                    Try
                        GenericClass.SetComputerProperty(Equipo, "managedBy", ManagerTextBox.Text)
                    Catch ex As Exception When ManagerTextBox.Text = ""
                        MsgBox("Error al asignar el administrador del equipo, el administrador no puede ser vacío " & ex.Message)
                        registro = registro + vbNewLine + "Error: al asignar el administrador del equipo, el administrador no puede ser vacío " & ex.Message
                        error1 = True
                        ManagedByPanel.Visible = True
                        ManagedByPanel.Dock = DockStyle.Fill
                        MemberOfPanel.Visible = False
                        OSPanel.Visible = False
                        GeneralPanel.Visible = False
                        ObjectPanel.Visible = False
                        SecurityPanel.Visible = False
                    Catch ex As Exception
                        MsgBox("Error al asignar " & ManagerTextBox.Text & " como administrador del equipo " & ex.Message)
                        registro = registro + vbNewLine + "Error: al asignar " & ManagerTextBox.Text & " como administrador del equipo " & ex.Message
                        error1 = True
                        ManagedByPanel.Visible = True
                        ManagedByPanel.Dock = DockStyle.Fill
                        MemberOfPanel.Visible = False
                        OSPanel.Visible = False
                        GeneralPanel.Visible = False
                        ObjectPanel.Visible = False
                        SecurityPanel.Visible = False
                    End Try
                Else
                    ' The removal is logged before it is tried, so a failure produces both this
                    ' line and an error line.
                    registro = registro + vbNewLine + "eliminar el administrador del equipo:"
                    Try
                        GenericClass.ClearProperty(Equipo, "managedBy")
                    Catch ex As Exception
                        MsgBox("Error al eliminar el administrador del equipo " & ex.Message)
                        registro = registro + vbNewLine + "Error: al eliminar el administrador del equipo " & ex.Message
                        error1 = True
                        ManagedByPanel.Visible = True
                        ManagedByPanel.Dock = DockStyle.Fill
                        MemberOfPanel.Visible = False
                        OSPanel.Visible = False
                        GeneralPanel.Visible = False
                        ObjectPanel.Visible = False
                        SecurityPanel.Visible = False
                    End Try
                End If
            End If
            Dim usuarioactual As String = ""
            If usersadd Then
                registro = registro + vbNewLine + "Conceder permisos a:"
                Dim users As IList(Of String) = MailClass.GetDaclNamesNT(Equipo)
                For i As Integer = 0 To UsersGroupsListView.Items.Count - 1
                    Dim comprueba As Boolean = False
                    ' Exact text comparison between the DACL name and the list view text. The loop
                    ' keeps scanning after a match.
                    For j As Integer = 0 To users.Count - 1
                        If users(j) = UsersGroupsListView.Items(i).Text Then
                            comprueba = True
                        End If
                    Next
                    If Not comprueba Then
                        For j As Integer = 0 To TodosPermisos.Count - 1
                            If TodosPermisos(j).usuario = UsersGroupsListView.Items(i).Text Then
                                registro = registro + vbNewLine + UsersGroupsListView.Items(i).Text
                                ' Rows 0 to 19 of PermisListView are paired by index with perms(0)
                                ' to perms(19), so both need at least 20 entries in the same
                                ' order. Deny is checked in an ElseIf, so a row marked both allow
                                ' and deny gets only an Allow entry here.
                                For z As Integer = 0 To 19
                                    If TodosPermisos(j).perms(z).allow Then
                                        Try
                                            ' The distinguished name in equip is the target here,
                                            ' while the DACL names above were read through Equipo.
                                            MailClass.AddAceToDaclComputerNT(UsersGroupsListView.Items(i).Text, equip, PermisListView.Items(z).SubItems(0).Text, "Allow")
                                        Catch ex As Exception
                                            MsgBox("Error al asignar permisos para el equipo a " & UsersGroupsListView.Items(i).Text & ex.Message)
                                            registro = registro + vbNewLine + "Error: al asignar permisos para el equipo a " & UsersGroupsListView.Items(i).Text & ex.Message
                                            error1 = True
                                            SecurityPanel.Visible = True
                                            SecurityPanel.Dock = DockStyle.Fill
                                            ManagedByPanel.Visible = False
                                            OSPanel.Visible = False
                                            GeneralPanel.Visible = False
                                            MemberOfPanel.Visible = False
                                            ObjectPanel.Visible = False
                                        End Try
                                    ElseIf TodosPermisos(j).perms(z).deny Then
                                        Try
                                            MailClass.AddAceToDaclComputerNT(UsersGroupsListView.Items(i).Text, equip, PermisListView.Items(z).SubItems(0).Text, "deny")
                                        Catch ex As Exception
                                            MsgBox("Error al asignar permisos para el equipo a " & UsersGroupsListView.Items(i).Text & ex.Message)
                                            registro = registro + vbNewLine + "Error: al asignar permisos para el equipo a " & UsersGroupsListView.Items(i).Text & ex.Message
                                            error1 = True
                                            SecurityPanel.Visible = True
                                            SecurityPanel.Dock = DockStyle.Fill
                                            ManagedByPanel.Visible = False
                                            OSPanel.Visible = False
                                            GeneralPanel.Visible = False
                                            MemberOfPanel.Visible = False
                                            ObjectPanel.Visible = False
                                        End Try
                                    End If
                                Next
                                ' Overwritten on every match, which is why only the last added
                                ' user is skipped by the modify section.
                                usuarioactual = TodosPermisos(j).usuario
                            End If
                        Next

                    End If
                Next
            End If
            If permisChange Then
                registro = registro + vbNewLine + "Modificar permisos de:"
                Dim users2 As IList(Of String) = MailClass.GetDaclNamesNT(Equipo)
                Dim yaEsta As Boolean = False
                ' Each GetAcePermissionComputerNT call replaces this with its result. Index 0 is
                ' compared with the wanted allow state and index 1 with the wanted deny state.
                Dim perm(1) As Boolean
                For i As Integer = 0 To UsersGroupsListView.Items.Count - 1
                    yaEsta = False
                    For j As Integer = 0 To users2.Count - 1
                        If users2(j) = UsersGroupsListView.Items(i).Text Then
                            yaEsta = True
                        End If
                    Next
                    If yaEsta Then
                        For j As Integer = 0 To TodosPermisos.Count - 1
                            ' Skips the last user handled by the add section. The check sits
                            ' inside the record loop, so it repeats for every record, but its
                            ' result depends only on the list item.
                            If usuarioactual <> UsersGroupsListView.Items(i).Text Then
                                If TodosPermisos(j).usuario = UsersGroupsListView.Items(i).Text And TodosPermisos(j).modificado = True Then
                                    For z As Integer = 0 To 19
                                        perm = MailClass.GetAcePermissionComputerNT(UsersGroupsListView.Items(i).Text, equip, PermisListView.Items(z).SubItems(0).Text)
                                        ' Each row gets four independent checks: add Allow when
                                        ' wanted but absent, remove Allow when present but
                                        ' unwanted, and the same two for deny. Example: wanted
                                        ' allow True and deny False, with current perm {False,
                                        ' True}, adds Allow and removes deny, logging one add line
                                        ' and one remove line.
                                        If TodosPermisos(j).perms(z).allow = True Then
                                            If perm(0) = False Then
                                                registro = registro + vbNewLine + "Añadir permisos a:" + UsersGroupsListView.Items(i).Text
                                                Try
                                                    MailClass.AddAceToDaclComputerNT(UsersGroupsListView.Items(i).Text, equip, PermisListView.Items(z).SubItems(0).Text, "Allow")
                                                Catch ex As Exception
                                                    MsgBox("Error al asignar permisos para el equipo a " & UsersGroupsListView.Items(i).Text & ex.Message)
                                                    registro = registro + vbNewLine + "Error: al asignar permisos para el equipo a " & UsersGroupsListView.Items(i).Text & ex.Message
                                                    error1 = True
                                                    SecurityPanel.Visible = True
                                                    SecurityPanel.Dock = DockStyle.Fill
                                                    ManagedByPanel.Visible = False
                                                    OSPanel.Visible = False
                                                    GeneralPanel.Visible = False
                                                    MemberOfPanel.Visible = False
                                                    ObjectPanel.Visible = False
                                                End Try
                                            End If
                                        End If
                                        ' The removal passes the same row text and the "Allow"
                                        ' kind used when adding, so it targets the entry that the
                                        ' current check found.
                                        If TodosPermisos(j).perms(z).allow = False Then
                                            If perm(0) = True Then
                                                registro = registro + vbNewLine + "Quitar permisos a:" + UsersGroupsListView.Items(i).Text
                                                Try
                                                    MailClass.RemoveAceFromDaclComputerNT(UsersGroupsListView.Items(i).Text, equip, PermisListView.Items(z).SubItems(0).Text, "Allow")
                                                Catch ex As Exception
                                                    MsgBox("Error al quitar permisos para el equipo a " & UsersGroupsListView.Items(i).Text & ex.Message)
                                                    registro = registro + vbNewLine + "Error: al quitar permisos para el equipo a " & UsersGroupsListView.Items(i).Text & ex.Message
                                                    error1 = True
                                                    SecurityPanel.Visible = True
                                                    SecurityPanel.Dock = DockStyle.Fill
                                                    ManagedByPanel.Visible = False
                                                    OSPanel.Visible = False
                                                    GeneralPanel.Visible = False
                                                    MemberOfPanel.Visible = False
                                                    ObjectPanel.Visible = False
                                                End Try
                                            End If
                                        End If
                                        If TodosPermisos(j).perms(z).deny = True Then
                                            If perm(1) = False Then
                                                registro = registro + vbNewLine + "Añadir permisos a:" + UsersGroupsListView.Items(i).Text
                                                Try
                                                    MailClass.AddAceToDaclComputerNT(UsersGroupsListView.Items(i).Text, equip, PermisListView.Items(z).SubItems(0).Text, "deny")
                                                Catch ex As Exception
                                                    MsgBox("Error al asignar permisos para el equipo a " & UsersGroupsListView.Items(i).Text & ex.Message)
                                                    registro = registro + vbNewLine + "Error: al asignar permisos para el equipo a " & UsersGroupsListView.Items(i).Text & ex.Message
                                                    error1 = True
                                                    SecurityPanel.Visible = True
                                                    SecurityPanel.Dock = DockStyle.Fill
                                                    ManagedByPanel.Visible = False
                                                    OSPanel.Visible = False
                                                    GeneralPanel.Visible = False
                                                    MemberOfPanel.Visible = False
                                                    ObjectPanel.Visible = False
                                                End Try
                                            End If
                                        End If
                                        If TodosPermisos(j).perms(z).deny = False Then
                                            If perm(1) = True Then
                                                registro = registro + vbNewLine + "Quitar permisos a:" + UsersGroupsListView.Items(i).Text
                                                Try
                                                    MailClass.RemoveAceFromDaclComputerNT(UsersGroupsListView.Items(i).Text, equip, PermisListView.Items(z).SubItems(0).Text, "deny")
                                                Catch ex As Exception
                                                    MsgBox("Error al quitar permisos para el equipo a " & UsersGroupsListView.Items(i).Text & ex.Message)
                                                    registro = registro + vbNewLine + "Error: al quitar permisos para el equipo a " & UsersGroupsListView.Items(i).Text & ex.Message
                                                    error1 = True
                                                    SecurityPanel.Visible = True
                                                    SecurityPanel.Dock = DockStyle.Fill
                                                    ManagedByPanel.Visible = False
                                                    OSPanel.Visible = False
                                                    GeneralPanel.Visible = False
                                                    MemberOfPanel.Visible = False
                                                    ObjectPanel.Visible = False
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
            ' For each name queued in UsersToRemove, every entry is removed, but only when the
            ' object's DACL currently lists a name that contains it.
            If usersremove Then
                registro = registro + vbNewLine + "Quitar todos los permisos a:"

                Dim users2 As IList(Of String) = MailClass.GetDaclNamesNT(Equipo)
                Dim yaEsta As Boolean = False
                Dim indicePermiso As Integer
                For i As Integer = 0 To UsersToRemove.Count - 1
                    yaEsta = False
                    For j As Integer = 0 To users2.Count - 1
                        ' Substring match, unlike the exact match in the sections above. For
                        ' example, a DACL name "X\ana" counts as present for "ana".
                        If users2(j).Contains(UsersToRemove(i)) Then
                            yaEsta = True
                        End If
                    Next
                    If yaEsta Then
                        For j As Integer = 0 To TodosPermisos.Count - 1
                            If TodosPermisos(j).usuario = UsersToRemove(i) Then
                                indicePermiso = j
                            End If
                        Next
                        registro = registro + vbNewLine + UsersToRemove(i)
                        Try
                            ' RemoveAces receives Equipo, the account name, not the distinguished
                            ' name used when entries are added.
                            MailClass.RemoveAces(UsersToRemove(i), Equipo)
                        Catch ex As Exception
                            MsgBox("Error al quitar todos los permisos para el equipo a " & UsersToRemove(i) & ex.Message)
                            registro = registro + vbNewLine + "Error: al quitar todos los permisos para el equipo a " & UsersToRemove(i) & ex.Message
                            error1 = True
                            SecurityPanel.Visible = True
                            SecurityPanel.Dock = DockStyle.Fill
                            ManagedByPanel.Visible = False
                            OSPanel.Visible = False
                            GeneralPanel.Visible = False
                            MemberOfPanel.Visible = False
                            ObjectPanel.Visible = False
                        End Try
                        If indicePermiso < TodosPermisos.Count AndAlso TodosPermisos(indicePermiso).usuario = UsersToRemove(i) Then TodosPermisos.RemoveAt(indicePermiso)
                    End If
                Next
            End If
            ' Written once per click, whether or not any step failed. The target is the Log path
            ' under the application's directory.
            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", registro, False, MessageBoxIcon.Information)
            Me.Cursor = Cursors.Default
            ' After a caught failure the form stays open on the panel set by the last failing
            ' section, so the user can correct that field and click again.
            If error1 = False Then
                Me.Close()
            End If
        Catch ex As Exception

            ' Failures that no inner Catch handled end here, including those whose When filter did
            ' not match. The message is logged, then the End statement that follows stops the
            ' whole application, so the cursor is not restored and the form does not close
            ' normally.
            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", String.Format("Error  – ‘{0}’", ex.Message), False, MessageBoxIcon.Information)
            End
        End Try

    End Sub

End Class
