Imports System.DirectoryServices
Imports MessageBox = System.Windows.Forms.MessageBox
Imports MessageBoxButtons = System.Windows.Forms.MessageBoxButtons
Imports MessageBoxIcon = System.Windows.Forms.MessageBoxIcon

Imports System.Text.RegularExpressions
Imports System.Management
Imports System.Security.Principal
Partial Public Class PropiedadesGrupo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Applies every pending edit of the dialog in a fixed order: name, description and mail,
    ''' members, memberships, mail settings, mail addresses, advanced mail options, manager and
    ''' permissions. Each section runs only when its change flag is set. A failing step shows a
    ''' message, adds an error line to the log, sets error1 and brings its section's panel to the
    ''' front, and then the remaining steps still run. Nothing is rolled back, so earlier writes
    ''' stay in the directory when a later step fails.
    ''' </summary>
    Private Sub AcceptButton_Click(sender As System.Object, e As System.EventArgs) Handles AcceptButton.Click

        ' The outer Try is reached only by calls that sit outside the steps' own Try blocks. These
        ' include the name lookups, the GetDN calls, the Clear calls in the Else branches, the
        ' directory reads that come before each write, ChangeOrigAuthGroup, GetUserlogonN and the
        ' DACL reads. An exception from any of them skips every later section and lands in the
        ' outer handler.
        Try

            ' The log text is collected in memory and written once near the end, so a process exit
            ' through the outer handler loses it.
            Dim LogString As String = "-------Propiedades Grupo-------" & vbNewLine & _
                                      "Cambios realizados al hacer click en el botón aceptar"

            ' The DN is taken before any rename and is used by the permission steps. The rename
            ' step re-reads it because the DN changes with the cn.
            Dim pathLDAP As String = GenericClass.GetDN(Grupo)
            ' The name logged here is the one Grupo held when the button was clicked, so a renamed
            ' group appears in the log under its old name first. The new name is logged on its own
            ' line only when the rename branch is reached.
            LogString = LogString & vbNewLine & "Nombre del grupo:" & Grupo


            ' Set by every failing step and never cleared in this method. It alone decides whether
            ' the dialog closes.
            Dim error1 As Boolean = False
            ' The default cursor is restored only in the final block, together with the log write.
            Me.Cursor = Cursors.WaitCursor

            'cambios en los atributos del bloque general
            If generalchange Then
                ' The checks run in this order: empty name, then a name already used by a group,
                ' user or computer, then format. checkRejexUName returning True is the accepted
                ' case; False falls through to the format error. A name is written only when all
                ' three checks pass.
                If NameTextBox.Text = "" Then
                    ' MsgBox blocks until the user dismisses it. Every failing step shows its own
                    ' box, so a save with three failures shows three boxes in the order the steps
                    ' ran. Only after the last one does the method decide whether the dialog
                    ' closes.
                    MsgBox("El grupo debe tener algún nombre")
                    ' Error lines are appended to the same LogString as the change lines. The
                    ' single entry written at the end therefore interleaves successes and failures
                    ' in the order the sections ran, so a reader can see which write came before
                    ' which failure.
                    LogString = LogString & vbNewLine & "Error: al asignar un nuevo nombre al grupo, el dato Nombre debe tener algún valor"
                    error1 = True
                    ' Only the failing section's panel is left visible and filled, so the user
                    ' lands on the fields to correct. The same visibility pattern is repeated for
                    ' each section with its own panel.
                    GeneralPanel.Visible = True
                    ' Dock is set to Fill before the other panels are hidden. WinForms leaves
                    ' invisible controls out of docking layout, so once the rest are hidden the
                    ' chosen panel takes the whole area it shares with them.
                    GeneralPanel.Dock = DockStyle.Fill
                    MembersPanel.Visible = False
                    MemberOfPanel.Visible = False
                    ExchGeneralPanel.Visible = False
                    EchMailPanel.Visible = False
                    ExchAdvFeaturesPanel.Visible = False
                    ManagedByPanel.Visible = False
                    ObjectPanel.Visible = False
                    SecurityPanel.Visible = False

                ElseIf groupClass.GroupExists(NameTextBox.Text) Or UserClass.UserNameExists(NameTextBox.Text) Or _
                        GenericClass.ComputerExists(NameTextBox.Text) Then
                    ' The name must be unique across groups, users and computers, not only among
                    ' groups.
                    MsgBox("El nombre que se le quiere asignar al grupo ya existe en el dominio")
                    ' The three lookups are joined with Or, not OrElse, so all three run even when
                    ' the first one already finds the name. A name used by a user is rejected here
                    ' just as a group name is.
                    LogString = LogString & vbNewLine & "Error: al asignar un nuevo nombre al grupo, el nombre ya existe en el dominio"
                    error1 = True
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

                ElseIf checkRejexUName(NameTextBox.Text) = True Then
                    ' The new name is logged before either write is tried. If both writes then
                    ' fail, the log holds this line followed by two error lines, and the group
                    ' keeps its old name in the directory.
                    LogString = LogString & vbNewLine & "nombre:" & NameTextBox.Text

                    ' Each of the two name writes has its own Try. A failure in one therefore
                    ' leaves error1 set and the General panel shown, but it does not stop the
                    ' other write or the rest of the method.
                    Try
                        ' Both this call and the sAMAccountName write below still pass the old
                        ' name, because Grupo is replaced only after them. The two writes have
                        ' separate handlers, so one can succeed while the other fails.
                        GenericClass.Rename(Grupo, NameTextBox.Text, "group")
                    Catch ex As Exception
                        ' A rename failure leaves the cn unchanged but still lets the
                        ' sAMAccountName write below run. The group can then end up with a new
                        ' login name under its old cn, and the DN re-read later reflects that old
                        ' cn.
                        MsgBox("Error al asignar el cn al grupo " & ex.Message)
                        LogString = LogString & vbNewLine & "Error: al asignar el cn al grupo " & ex.Message
                        error1 = True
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
                    End Try
                    Try
                        groupClass.SetGroupProperty(Grupo, "sAMAccountName", NameTextBox.Text)
                        ' From here on, every later section addresses the group by Grupo, which
                        ' takes the new name once sAMAccountName holds it.
                        Grupo = NameTextBox.Text
                    Catch ex As Exception
                        ' When this write fails, Grupo is not updated and keeps the old name.
                        ' Every later section, including the membership, mail and permission
                        ' steps, then keeps addressing the group by that old name.
                        MsgBox("Error al asignar el nombre de Login al grupo " & ex.Message)
                        LogString = LogString & vbNewLine & "Error: al asignar el nombre de Login al grupo " & ex.Message
                        error1 = True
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
                    End Try
                    ' The label and the DN re-read below run whether or not the two writes above
                    ' threw.
                    NameLabel.Text = NameTextBox.Text
                    ' The cn is part of the distinguished name, so the DN read at the start no
                    ' longer matches after a rename. The permission steps at the end pass
                    ' pathLDAP, so it must be re-read here.
                    pathLDAP = groupClass.GetGroupProperty(Grupo, "distinguishedName")
                Else
                    ' This branch is taken whenever checkRejexUName returns anything other than
                    ' True, after the empty and uniqueness checks have passed. It writes nothing
                    ' to the directory, so neither the cn nor the sAMAccountName changes.
                    MsgBox("El nombre no tiene el formato adecuado")
                    LogString = LogString & vbNewLine & "Error: al asignar un nuevo nombre al grupo, el nombre no tiene el formato adecuado"
                    error1 = True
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
                End If
            End If

            'cambios en los atributos del bloque General
            If descriptionchange Then
                ' Empty text clears the attribute instead of writing an empty value.
                If DescriptionTextBox.Text <> "" Then
                    ' The description is logged before the write, so a failed write leaves both
                    ' this line and an error line in the log.
                    LogString = LogString & vbNewLine & "descripción:" & DescriptionTextBox.Text
                    Try
                        ' Only an exactly empty string is cleared. Text made only of spaces is not
                        ' equal to "" and is written as it stands. Example: a description of " "
                        ' is stored as a single space, not removed.
                        groupClass.SetGroupProperty(Grupo, "description", DescriptionTextBox.Text)
                    Catch ex As Exception When DescriptionTextBox.Text = ""
                        MsgBox("Error al asignar la descripción al grupo, el dato descripción debe tener algún valor " & ex.Message)
                        LogString = LogString & vbNewLine & "Error: al asignar la descripción al grupo, el dato descripción debe tener algún valor " & ex.Message
                        error1 = True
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
                    Catch ex As Exception
                        MsgBox("Error al asignar la descripción al grupo " & ex.Message)
                        LogString = LogString & vbNewLine & "Error: al asignar la descripción al grupo " & ex.Message
                        error1 = True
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
                    End Try
                Else
                    ' This clear is outside any inner Try. If it throws, the exception goes
                    ' straight to the outer handler: the mail value below is never processed, and
                    ' the collected log is not written.
                    groupClass.ClearGroupProperty(Grupo, "description")
                End If


                ' Mail is saved under the same descriptionchange flag as the description. Empty
                ' text clears the attribute.
                If emailTextBox.Text <> "" Then
                    ' The mail line is logged before the write and whether or not the description
                    ' step above failed. The two values are handled independently under the same
                    ' flag.
                    LogString = LogString & vbNewLine & "mail:" & emailTextBox.Text
                    Try
                        ' The address text is written exactly as typed. No format check is made
                        ' here, so any non-empty text is accepted by this step, and only the
                        ' directory write itself can reject it.
                        groupClass.SetGroupProperty(Grupo, "mail", emailTextBox.Text)
                    Catch ex As Exception When DescriptionTextBox.Text = ""
                        MsgBox("Error al asignar la dirección mail al grupo, el dato descripción debe tener algún valor " & ex.Message)
                        LogString = LogString & vbNewLine & "Error: al asignar la dirección mail al grupo, el dato descripción debe tener algún valor " & ex.Message
                        error1 = True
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
                    Catch ex As Exception
                        MsgBox("Error al asignar la dirección mail al grupo " & ex.Message)
                        LogString = LogString & vbNewLine & "Error: al asignar la dirección mail al grupo " & ex.Message
                        error1 = True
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
                    End Try
                Else
                    ' As with the description, this clear has no Try of its own. A failure here
                    ' skips every later section and ends in the outer handler.
                    groupClass.ClearGroupProperty(Grupo, "mail")
                End If
            End If

            'cambios en los miembros existentes del grupo, se vacían y se rellenan todos los miembros que están
            'en la lista de miembros en la vista
            If memberchange Then

                ' Members are replaced wholesale: all current members are removed and then every
                ' entry in the list view is inserted. Members not listed are gone after the save.
                LogString = LogString & vbNewLine & "cambios en los miembros del grupo"
                ' The removal runs even when the list view is empty. Example: a group with 4
                ' members and an empty list ends the save with 0 members, because the removal
                ' succeeds and the insert loop then runs zero times.
                Try

                    ' If this removal fails, the inserts below still run on top of the existing
                    ' members.
                    groupClass.SetGroupPropertyRemove(Grupo, "member")
                Catch ex As Exception
                    ' After this failure the insert loop still runs. Entries that are already
                    ' members may then be inserted a second time, depending on how
                    ' SetGroupPropertyInsert treats an existing value.
                    MsgBox("Error al eliminar los miembros del grupo para introducir los nuevos " & ex.Message)
                    LogString = LogString & vbNewLine & "Error: al eliminar los miembros del grupo para introducir los nuevos " & ex.Message
                    error1 = True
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
                End Try

                ' For 0 To Count - 1 runs zero times on an empty list, so nothing is inserted.
                ' Example: 3 rows give Counter values 0, 1 and 2.
                For Counter = 0 To MembersListView.Items.Count - 1
                    ' Each list entry's visible text is resolved to a distinguished name before
                    ' being written. Counter is passed as the insert position, so members are
                    ' written in list order.
                    Dim member As String = GenericClass.GetDN(MembersListView.Items(Counter).SubItems(0).Text)
                    ' The Try covers only the insert. A failure costs this one member and is
                    ' reported with the DN that was tried, or with the empty-value message when
                    ' GetDN gave back an empty string.
                    Try
                        ' If GetDN returns an empty string, the first handler reports it. In both
                        ' cases the loop moves on to the next entry, so one bad entry does not
                        ' stop the rest.
                        groupClass.SetGroupPropertyInsert(Grupo, "member", member, Counter)
                    Catch ex As Exception When member = ""
                        MsgBox("Error al introducir un miembro al grupo, no se puede introducir un dato vacio " & ex.Message)
                        LogString = LogString & vbNewLine & "Error: al introducir un miembro al grupo, no se puede introducir un dato vacio " & ex.Message
                        error1 = True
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
                        ' Continue For is the last statement before Next here, so the loop moves
                        ' to the next row exactly as it would by falling through.
                        Continue For
                    Catch ex As Exception
                        MsgBox("Error al introducir el miembro " & member & " al grupo " & ex.Message)
                        LogString = LogString & vbNewLine & "Error: al introducir el miembro " & member & " al grupo " & ex.Message
                        error1 = True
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
                        Continue For
                    End Try

                Next
            End If

            'cambios en los grupos de los que es miembro, primero los borra y después inserta todos los que
            'están en la lista de miembro de grupos en el listview

            If memberofchange Then

                ' This heading is logged once for the section, before the primary group lookup.
                ' The individual removals and re-adds are not logged one by one; only failures add
                ' lines.
                LogString = LogString & vbNewLine & "cambios en los grupos de los que es miembro el grupo"

                ' The primary group is looked up first so that the removal loop can leave it
                ' alone. The directory records primary group membership through primaryGroupID
                ' rather than the member attribute, so it cannot be dropped like an ordinary
                ' membership.
                Dim val As String = groupClass.GetGroupPropertyRefresh(Grupo, "primaryGroupID")
                ' val2 stays empty when the group has no primaryGroupID value. Every membership
                ' whose name is not empty is then removed, because none equals "".
                Dim val2 As String = ""
                ' The result of GetPrimaryGroup is compared with each entry of GetGroupGroups by
                ' exact, case-sensitive string equality. Both calls must therefore return names in
                ' the same form for the primary group to be kept.
                If val <> "" Then val2 = UserClass.GetPrimaryGroup(val, Grupo)

                ' The membership list is read once, before any removal, so the loop works on a
                ' fixed snapshot even as the directory changes under it.
                Dim membership As List(Of String)
                Dim i As Integer
                ' GetGroupGroups is outside the Try, so if it throws, the outer handler takes over
                ' and the re-add loop never runs.
                membership = groupClass.GetGroupGroups(Grupo)
                ' The whole removal loop sits inside one Try, so the first failure stops the
                ' remaining removals. The re-add loop below still runs afterwards. The four
                ' access-related handlers and the general one differ only in the message shown.
                Try
                    ' With an empty list the loop is skipped, and the section goes straight to the
                    ' re-add loop.
                    If membership.Count > 0 Then
                        For i = 0 To membership.Count - 1
                            ' Every membership except the one matching val2 is removed. The re-add
                            ' loop then rebuilds the memberships from the list view.
                            If membership(i) <> val2 Then
                                ' Removals go one by one through RemoveMemberOfGroup, given this
                                ' group and the containing group's name. A throw stops the loop at
                                ' that index, so earlier entries are already removed and later
                                ' ones are not.
                                groupClass.RemoveMemberOfGroup(Grupo, membership(i))
                            End If
                        Next
                    End If
                Catch ex As AccessViolationException
                    ' Catch clauses are tried from top to bottom. The four specific exception
                    ' types are listed before the general Exception handler, so only an exception
                    ' of none of those four types reaches the last handler, which uses the
                    ' non-permission message.
                    MsgBox("No tienes permisos para eliminar los grupos de los que es miembro el grupo " & ex.Message)
                    LogString = LogString & vbNewLine & "Error: al eliminar los grupos de los que es miembro el grupo para posteriormente insertar los nuevos" & ex.Message
                    error1 = True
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
                Catch ex As FieldAccessException
                    MsgBox("No tienes permisos para eliminar los grupos de los que es miembro el grupo " & ex.Message)
                    LogString = LogString & vbNewLine & "Error: al eliminar los grupos de los que es miembro el grupo para posteriormente insertar los nuevos" & ex.Message
                    error1 = True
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
                Catch ex As MemberAccessException
                    MsgBox("No tienes permisos para eliminar los grupos de los que es miembro el grupo " & ex.Message)
                    LogString = LogString & vbNewLine & "Error: al eliminar los grupos de los que es miembro el grupo para posteriormente insertar los nuevos" & ex.Message
                    error1 = True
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
                Catch ex As UnauthorizedAccessException
                    MsgBox("No tienes permisos para eliminar los grupos de los que es miembro el grupo " & ex.Message)
                    LogString = LogString & vbNewLine & "Error: al eliminar los grupos de los que es miembro el grupo para posteriormente insertar los nuevos" & ex.Message
                    error1 = True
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
                Catch ex As Exception
                    ' This general handler shows the same panel and sets the same flag as the four
                    ' above it. Only the start of the message differs, and the log line is
                    ' identical to theirs.
                    MsgBox("Error al eliminar los grupos de los que es miembro el grupo para posteriormente insertar los nuevos" & ex.Message)
                    LogString = LogString & vbNewLine & "Error: al eliminar los grupos de los que es miembro el grupo para posteriormente insertar los nuevos" & ex.Message
                    error1 = True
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
                End Try

                ' Membership is written on the other side: this group's DN is inserted into the
                ' member attribute of each group listed in the view. A list entry that names a
                ' group already containing this one is inserted again without any check.
                For Counterits = 0 To GroupsListView.Items.Count - 1

                    ' The group name is taken as shown in the list view and passed unchanged to
                    ' both GetGroupMembers and SetGroupPropertyInsert. Unlike the member list, it
                    ' is not resolved to a DN first.
                    Dim group As String = GroupsListView.Items(Counterits).SubItems(0).Text
                    ' The member list is fetched only for its count, which becomes the insert
                    ' position below.
                    Dim groupmember As List(Of String) = groupClass.GetGroupMembers(group)

                    ' GetGroupMembers sits above this Try, so a failed lookup for a listed group
                    ' goes to the outer handler rather than to the handlers below. Each iteration
                    ' also re-reads this group's distinguishedName inside the insert call.
                    Try


                        ' The insert position is the target group's current member count, so the
                        ' DN is appended at the end. Example: a target group with 3 members gets
                        ' this group at position 3. The DN is read fresh from the directory rather
                        ' than taken from pathLDAP.
                        groupClass.SetGroupPropertyInsert(group, "member", _
                            groupClass.GetGroupPropertyRefresh(Grupo, "distinguishedName"), groupmember.Count)

                    Catch ex As AccessViolationException
                        ' Each failing target group gets its own message and log line, and the
                        ' loop continues with the next row of the list view.
                        MsgBox("Error al inertar en la lista de los grupos a los que pertenece el grupo, no tienes permisos para insertar" & group & " " & ex.Message)
                        LogString = LogString & vbNewLine & "Error: al inertar en la lista de los grupos a los que pertenece el grupo" & group & " " & ex.Message
                        error1 = True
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
                    Catch ex As FieldAccessException
                        MsgBox("Error al inertar en la lista de los grupos a los que pertenece el grupo, no tienes permisos para insertar" & group & " " & ex.Message)
                        LogString = LogString & vbNewLine & "Error: al inertar en la lista de los grupos a los que pertenece el grupo" & group & " " & ex.Message
                        error1 = True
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
                    Catch ex As MemberAccessException
                        MsgBox("Error al inertar en la lista de los grupos a los que pertenece el grupo, no tienes permisos para insertar" & group & " " & ex.Message)
                        LogString = LogString & vbNewLine & "Error: al inertar en la lista de los grupos a los que pertenece el grupo" & group & " " & ex.Message
                        error1 = True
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
                    Catch ex As UnauthorizedAccessException
                        MsgBox("Error al inertar en la lista de los grupos a los que pertenece el grupo, no tienes permisos para insertar" & group & " " & ex.Message)
                        LogString = LogString & vbNewLine & "Error: al inertar en la lista de los grupos a los que pertenece el grupo" & group & " " & ex.Message
                        error1 = True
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
                    Catch ex As Exception When group = ""
                        ' The filter on an empty group name comes after the four access handlers.
                        ' An access exception for an empty name is therefore reported with the
                        ' permissions message, not this one.
                        MsgBox("Error al inertar en la lista de los grupos a los que pertenece el grupo un grupo vacio" & ex.Message)
                        LogString = LogString & vbNewLine & "Error: al inertar en la lista de los grupos a los que pertenece el grupo un grupo vacio" & ex.Message
                        error1 = True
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
                    Catch ex As Exception
                        ' This general handler names the target group in both the message and the
                        ' log, so a save with several failing groups shows which ones were not
                        ' updated.
                        MsgBox("Error al insertar el grupo " & group & "en la lista de grupos de los que es miembro el grupo " & ex.Message)
                        LogString = LogString & vbNewLine & "Error: al insertar el grupo " & group & "en la lista de grupos de los que es miembro el grupo " & ex.Message
                        error1 = True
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
                    End Try

                Next
                ' Cleared after the section runs, so a second click on the button skips the
                ' removal and re-add unless the flag is set again.
                memberofchange = False
            End If

            'cambios en el bloque Exchange General

            If exchgeneralatr Then
                ' The alias is logged before the empty check, so an alias that is cleared still
                ' leaves a log line.
                LogString = LogString & vbNewLine & "nick para mail" & AliasTextBox.Text

                ' An empty alias clears mailNickName instead of writing an empty value.
                If AliasTextBox.Text <> "" Then
                    ' The Try covers only the mailNickName write. The display name and message
                    ' size steps below run whatever happens here.
                    Try
                        groupClass.SetGroupProperty(Grupo, "mailNickName", AliasTextBox.Text)
                    Catch ex As Exception When AliasTextBox.Text = ""
                        ' This handler carries the empty-alias message and the one below the
                        ' general message. Both show the Exchange General panel and set error1 in
                        ' the same way.
                        MsgBox("No se puede asignar nick para el mail vacío " & ex.Message)
                        LogString = LogString & vbNewLine & "Error: No se puede asignar nick para el mail vacío " & ex.Message
                        error1 = True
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
                    Catch ex As Exception
                        MsgBox("Error al asignar un nick para el mail " & ex.Message)
                        LogString = LogString & vbNewLine & "Error: al asignar un nick para el mail " & ex.Message
                        error1 = True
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
                    End Try
                Else
                    ' The alias clear is outside any Try, so a failure here stops the rest of the
                    ' save through the outer handler.
                    groupClass.ClearGroupProperty(Grupo, "mailNickName")
                End If

                ' An empty display name clears the attribute instead of writing an empty value.
                If DisplayNameTextBox.Text <> "" Then
                    ' Unlike the alias, the display name is logged only when it is not empty.
                    ' Clearing it leaves no line in the log.
                    LogString = LogString & vbNewLine & "displayName" & DisplayNameTextBox.Text
                    Try
                        ' The display name is written as typed, independently of the alias. Either
                        ' can be set while the other is cleared.
                        groupClass.SetGroupProperty(Grupo, "displayName", DisplayNameTextBox.Text)
                    Catch ex As Exception When AliasTextBox.Text = ""
                        MsgBox("No se puede asignar displayName vacío " & ex.Message)
                        LogString = LogString & vbNewLine & "Error: No se puede asignar displayName vacío " & ex.Message
                        error1 = True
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

                    Catch ex As Exception
                        MsgBox("Error al asignar displayName " & ex.Message)
                        LogString = LogString & vbNewLine & "Error: al asignar displayName " & ex.Message
                        error1 = True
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
                    End Try
                Else
                    ' Like the alias clear, this clear has no inner Try.
                    groupClass.ClearGroupProperty(Grupo, "displayName")
                End If
                ' -1 selects the default size, matching the "por defecto" log text.
                If ReciveDefaultRadioButton.Checked Then
                    ' The default choice is checked first. The KB text box is then ignored
                    ' entirely, so text left in it is neither checked nor written.
                    LogString = LogString & vbNewLine & "Tamaño del mensaje que se puede recibir por defecto"
                    Try
                        ' The value -1 is passed straight to SetReceptionMessageSizeGroup. What it
                        ' stores for -1 is decided there.
                        MailClass.SetReceptionMessageSizeGroup(Grupo, -1)
                    Catch ex As Exception
                        MsgBox("Error al establecer como tamaño de mensaje que puede recibir el grupo como tamaño por defecto " & ex.Message)
                        LogString = LogString & vbNewLine & "Error: al establecer como tamaño de mensaje que puede recibir el grupo como tamaño por defecto " & ex.Message
                        error1 = True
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
                    End Try
                Else
                    ' An empty size only shows a message and sets error1. Nothing is logged and no
                    ' panel is switched, so the dialog stays on whatever panel is visible.
                    If ReciveKBTextBox.Text = "" Then
                        MsgBox("Falta el tamaño máximo de mensajes de entrada")
                        ' Setting error1 keeps the dialog open. Every section already processed
                        ' and every section after this one still write their changes, so only the
                        ' message size is left unsaved.
                        error1 = True

                    Else
                        ' The typed text is logged before it is converted. Non-numeric text
                        ' therefore appears in the log as typed, followed by the error line from
                        ' the general handler below.
                        LogString = LogString & vbNewLine & "Tamaño del mensaje que se puede recibir: " & ReciveKBTextBox.Text
                        Try
                            ' CInt takes numeric text and rounds a fraction to the nearest even
                            ' integer on a tie, so "2.5" becomes 2 and "3.5" becomes 4. Text that
                            ' is not a number throws InvalidCastException, and a value beyond the
                            ' Integer range throws OverflowException. Both are handled by the
                            ' general handler below. The number is passed on as typed.
                            MailClass.SetReceptionMessageSizeGroup(Grupo, CInt(ReciveKBTextBox.Text))
                        Catch ex As Exception When ReciveKBTextBox.Text = ""
                            MsgBox("Error al establecer el tamaño del mensaje que puede recibir, no se puede asignar vacío " & ex.Message)
                            LogString = LogString & vbNewLine & "Error: al establecer el tamaño del mensaje que puede recibir, no se puede asignar vacío " & ex.Message
                            error1 = True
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
                        Catch ex As Exception
                            ' InvalidCastException and OverflowException from CInt, as well as any
                            ' failure in the write itself, all arrive here, since the filter above
                            ' matches only empty text.
                            MsgBox("Error al establecer el tamaño del mensaje que puede recibir " & ex.Message)
                            LogString = LogString & vbNewLine & "Error: al establecer el tamaño del mensaje que puede recibir " & ex.Message
                            error1 = True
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
                        End Try
                    End If
                End If
            End If
            ' This section has its own flag, separate from the one above. A save can update the
            ' restrictions without touching the alias, display name or size, and the reverse.
            If exchgeneralres Then
                ' One log line covers the whole restriction section, whichever option is chosen
                ' below.
                LogString = LogString & vbNewLine & "Cambios en los destinatarios a los que está permitido enviarles mensajes" & vbNewLine & _
                    "y los emisores de los que está permitido recibir mensajes"
                ' The Try covers only the authenticated-senders flag. The restriction lists below
                ' are processed whether or not this write fails.
                Try
                    ' The authenticated-senders flag is written on every save of this section,
                    ' whatever its previous value.
                    MailClass.SetMailRequireAuthToSendToGroup(Grupo, AuthentifiedOnlyCheckBox.Checked)
                Catch ex As Exception
                    ' This failure shows the Exchange General panel, as all failures in the
                    ' restriction section do.
                    MsgBox("Error al establecer que solo se puedan recibir mensajes de destinatarios autenticados " & ex.Message)
                    LogString = LogString & vbNewLine & "Error: al establecer que solo se puedan recibir mensajes de destinatarios autenticados " & ex.Message
                    error1 = True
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
                End Try
                ' At most one of the two lists is cleared per save. authOrig is checked first, so
                ' when both attributes are set, unauthOrig stays as it is.
                If FromEveryoneRadioButton.Checked Then
                    ' The line is logged whenever "everyone" is chosen, even when neither list has
                    ' a value and nothing is cleared.
                    LogString = LogString & vbNewLine & "Permitir el envío a cualquiera y recibir de cualquiera"
                    ' Presence is tested by comparing the read value with Nothing. The read is
                    ' outside the Try, so a failing read goes to the outer handler.
                    If groupClass.GetGroupPropertyObject(Grupo, "authOrig") IsNot Nothing Then
                        Try
                            ' The whole authOrig attribute is cleared, not individual entries.
                            ' Users who were allowed to send become unrestricted again.
                            groupClass.ClearGroupProperty(Grupo, "authOrig")
                        Catch ex As Exception
                            MsgBox("Error al eliminar usuarios autorizados para recibir solo de ellos mensajes al permitir recibir de cualquiera, con el usuario " & ex.Message)
                            LogString = LogString & vbNewLine & "Error: al eliminar usuarios autorizados para recibir solo de ellos mensajes al permitir recibir de cualquiera, con el usuario " & ex.Message
                            error1 = True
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
                        End Try
                    ElseIf groupClass.GetGroupPropertyObject(Grupo, "unauthOrig") IsNot Nothing Then
                        Try
                            ' This branch runs only when authOrig was empty, and it clears every
                            ' blocked sender in one call.
                            groupClass.ClearGroupProperty(Grupo, "unauthOrig")
                        Catch ex As Exception
                            MsgBox("Error al eliminar usuarios no autorizados para recibir de ellos mensajes al permitir recibir de cualquiera, con el usuario " & ex.Message)
                            LogString = LogString & vbNewLine & "Error: al eliminar usuarios no autorizados para recibir de ellos mensajes al permitir recibir de cualquiera, con el usuario " & ex.Message
                            error1 = True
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
                        End Try
                    End If
                Else
                    ' Each pending removal goes to unauthOrig if that attribute is present,
                    ' otherwise to authOrig. The presence check is repeated for every element, so
                    ' the target list can change partway through once unauthOrig is emptied.
                    If ElToRemove Then
                        ' remIdx is declared outside the loop and only serves as the loop counter.
                        Dim remIdx As Integer
                        ' The heading is logged whenever ElToRemove is set. With an empty
                        ' elementsToRemove list, only the heading appears and no removal is
                        ' attempted.
                        LogString = LogString & vbNewLine & "permitir recepción de y envío a:"
                        ' Removals run before the additions below, whichever of the two
                        ' restriction modes is chosen. A user removed and added again in the same
                        ' save ends up present.
                        For remIdx = 0 To elementsToRemove.Count - 1
                            ' Each element is logged before its removal is attempted, so a failed
                            ' removal leaves both the name and an error line.
                            LogString = LogString & vbNewLine & elementsToRemove(remIdx)
                            If groupClass.GetGroupPropertyObject(Grupo, "unauthOrig") IsNot Nothing Then
                                Try
                                    ' The element is passed exactly as stored in elementsToRemove.
                                    ' Its form must match what RemoveOrigUnauthGroup expects.
                                    MailClass.RemoveOrigUnauthGroup(Grupo, elementsToRemove(remIdx))
                                Catch ex As Exception When elementsToRemove(remIdx) = ""
                                    MsgBox("Error al eliminar usuarios autorizados para recibir solo de ellos mensajes al permitir recibir de cualquiera, el usuario no puede ser vacio " & ex.Message)
                                    LogString = LogString & vbNewLine & "Error: al eliminar usuarios autorizados para recibir solo de ellos mensajes al permitir recibir de cualquiera, el usuario no puede ser vacio " & ex.Message
                                    error1 = True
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
                                Catch ex As Exception
                                    ' The element's text goes into the message, so the user can
                                    ' see which entry stayed in the list.
                                    MsgBox("Error al eliminar usuarios autorizados para recibir solo de ellos mensajes al permitir recibir de cualquiera, con el usuario " & elementsToRemove(remIdx) & ex.Message)
                                    LogString = LogString & vbNewLine & "Error: al eliminar usuarios autorizados para recibir solo de ellos mensajes al permitir recibir de cualquiera, con el usuario " & elementsToRemove(remIdx) & ex.Message
                                    error1 = True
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
                                End Try
                            Else
                                Try
                                    ' This branch runs for every element while unauthOrig is
                                    ' absent, including when it became absent during this same
                                    ' loop.
                                    MailClass.RemoveOrigAuthGroup(Grupo, elementsToRemove(remIdx))
                                Catch ex As Exception When elementsToRemove(remIdx) = ""
                                    MsgBox("Error al eliminar usuarios autorizados para recibir solo de ellos mensajes al permitir recibir de cualquiera, el usuario no puede ser vacio " & ex.Message)
                                    LogString = LogString & vbNewLine & "Error: al eliminar usuarios autorizados para recibir solo de ellos mensajes al permitir recibir de cualquiera, el usuario no puede ser vacio " & ex.Message
                                    error1 = True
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
                                Catch ex As Exception
                                    MsgBox("Error al eliminar usuarios autorizados para recibir solo de ellos mensajes al permitir recibir de cualquiera, con el usuario " & elementsToRemove(remIdx) & ex.Message)
                                    LogString = LogString & vbNewLine & "Error: al eliminar usuarios autorizados para recibir solo de ellos mensajes al permitir recibir de cualquiera, con el usuario " & elementsToRemove(remIdx) & ex.Message
                                    error1 = True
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
                                End Try

                            End If
                        Next
                    End If
                    ' The two restriction modes are checked in order: "only from" first, then
                    ' "except from". When neither is checked, only the removals above and the
                    ' authenticated flag are written.
                    If OnlyFromRadioButton.Checked Then
                        LogString = LogString & vbNewLine & "permitir mensajes solo de:"
                        ' With an empty list, the radio buttons are switched to "everyone". This
                        ' branch still continues, and both loops below then run zero times, so
                        ' this save writes nothing for the restriction. The switch to "everyone"
                        ' takes effect only on a later save.
                        If UsersListView.Items.Count = 0 Then
                            ' All three buttons are set explicitly, so exactly the "everyone"
                            ' option ends up checked whatever the buttons' grouping is.
                            OnlyFromRadioButton.Checked = False
                            FromEveryoneRadioButton.Checked = True
                            ExceptfromRadioButton.Checked = False
                        End If
                        ' doit becomes True if any listed user is already in the unauthOrig list.
                        ' ChangeOrigAuthGroup is then called once, before any additions, so the
                        ' lists are changed before new names are added.
                        Dim doit As Boolean = False
                        ' The check looks up every listed user, even after a match is found, so
                        ' each save costs one directory query per listed user before any addition.
                        For i As Integer = 0 To UsersListView.Items.Count - 1
                            ' The list view item's Text is used as the user name in these calls.
                            ' It is the same value the additions below use.
                            If MailClass.IsInOrigUnauthGroup(Grupo, UsersListView.Items(i).Text) Then
                                doit = True
                            End If
                        Next
                        If doit Then
                            ' ChangeOrigAuthGroup is outside any inner Try, so if it throws, the
                            ' outer handler ends the save before any user is added.
                            MailClass.ChangeOrigAuthGroup(Grupo)
                        End If
                        ' Only users not already in authOrig are added, so saving the same list
                        ' twice does not write duplicate entries.
                        For i As Integer = 0 To UsersListView.Items.Count - 1
                            ' Each user gets its own lookup and its own Try. One failing user does
                            ' not stop the others.
                            If MailClass.IsInOrigAuthGroup(Grupo, UsersListView.Items(i).Text) = False Then
                                Try
                                    ' The user's text is passed as shown in the list view. In this
                                    ' branch the added users are not logged one by one, only the
                                    ' heading above.
                                    MailClass.AddOrigAuthGroup(Grupo, UsersListView.Items(i).Text)
                                Catch ex As Exception When UsersListView.Items(i).Text = ""
                                    MsgBox("Error al añadir usuarios autorizados para recibir solo de ellos mensajes al permitir recibir de cualquiera, el usuario no puede ser vacio " & ex.Message)
                                    LogString = LogString & vbNewLine & "Error: al añadir usuarios autorizados para recibir solo de ellos mensajes al permitir recibir de cualquiera, el usuario no puede ser vacio " & ex.Message
                                    error1 = True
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
                                Catch ex As Exception
                                    ' The user's name is included in the message and in the log
                                    ' line, so several failing users can be told apart.
                                    MsgBox("Error al añadir usuarios autorizados para recibir solo de ellos mensajes al permitir recibir de cualquiera, con el usuario " & UsersListView.Items(i).Text & ex.Message)
                                    LogString = LogString & vbNewLine & "Error: al añadir usuarios autorizados para recibir solo de ellos mensajes al permitir recibir de cualquiera, con el usuario " & UsersListView.Items(i).Text & ex.Message
                                    error1 = True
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
                                End Try
                            End If
                        Next
                    ElseIf ExceptfromRadioButton.Checked Then
                        ' An empty list is handled the same way as in the "only from" branch: the
                        ' radio buttons change and the loops below do nothing in this save.
                        If UsersListView.Items.Count = 0 Then
                            ' As in the other branch, only the radio buttons change. The lists in
                            ' the directory stay as they were for this save.
                            OnlyFromRadioButton.Checked = False
                            FromEveryoneRadioButton.Checked = True
                            ExceptfromRadioButton.Checked = False
                        End If
                        ' Here the heading is logged after the empty-list check, while the other
                        ' branch logs it first. Both branches log it either way.
                        LogString = LogString & vbNewLine & "permitir recepción de mensajes de cualquiera excepto de:"
                        Dim doit As Boolean = False
                        ' This mirrors the "only from" branch: finding any listed user already in
                        ' authOrig triggers one ChangeOrigAuthGroup call before the additions.
                        For i As Integer = 0 To UsersListView.Items.Count - 1
                            ' This is the mirror of the check in the other branch: a listed user
                            ' already in authOrig sets doit.
                            If MailClass.IsInOrigAuthGroup(Grupo, UsersListView.Items(i).Text) Then
                                doit = True
                            End If
                        Next
                        If doit Then
                            ' This call is also outside any inner Try.
                            MailClass.ChangeOrigAuthGroup(Grupo)
                        End If
                        For i As Integer = 0 To UsersListView.Items.Count - 1
                            ' Every listed user is logged before the presence check. Users skipped
                            ' because they are already blocked still appear in the log.
                            LogString = LogString & vbNewLine & UsersListView.Items(i).Text
                            ' Only users not already in unauthOrig are added, so saving the same
                            ' list twice does not duplicate entries.
                            If MailClass.IsInOrigUnauthGroup(Grupo, UsersListView.Items(i).Text) = False Then
                                Try
                                    ' The user's text is passed as shown in the list view, one
                                    ' call per user not yet in unauthOrig.
                                    MailClass.AddOrigUnauthGroup(Grupo, UsersListView.Items(i).Text)
                                Catch ex As Exception When UsersListView.Items(i).Text = ""
                                    MsgBox("Error al añadir usuarios no  autorizados para recibir de ellos mensajes al permitir recibir de cualquiera, el usuario no puede ser vacio " & ex.Message)
                                    LogString = LogString & vbNewLine & "Error: al añadir usuarios no  autorizados para recibir de ellos mensajes al permitir recibir de cualquiera, el usuario no puede ser vacio " & ex.Message
                                    error1 = True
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

                                Catch ex As Exception
                                    ' The failing user is named in both the message and the log,
                                    ' and the loop goes on with the next user.
                                    MsgBox("Error al añadir usuarios no autorizados para recibir de ellos mensajes al permitir recibir de cualquiera, con el usuario " & UsersListView.Items(i).Text & ex.Message)
                                    LogString = LogString & vbNewLine & "Error: al añadir usuarios no autorizados para recibir de ellos mensajes al permitir recibir de cualquiera, con el usuario " & UsersListView.Items(i).Text & ex.Message
                                    error1 = True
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
                                End Try

                            End If

                        Next
                    End If
                End If
            End If

            'cambios en la lista de direcciones mail
            If emaillistchange Then

                ' The address list is rebuilt: the stored values are read, the attribute is
                ' cleared, and it is refilled with the stored non-SMTP addresses and then the list
                ' view in display order.
                LogString = LogString & vbNewLine & "Cambios en la lista de direcciones de mail exchange"
                ' mailcount is the insert position shared by both address loops. It advances after
                ' every attempted insert, including failed ones, so positions follow the list
                ' order. Example: a turquoise first item and a black second item are written as
                ' "SMTP:" plus the first item's text at position 0 and "smtp:" plus the second
                ' item's text at position 1.
                Dim mailcount As Integer = 0
                ' The values are copied into a new list before the clear below. The entries to
                ' keep are still available after the attribute is emptied. GetGroupPropertyArray
                ' must return an array that CType can turn into Object(); otherwise the cast
                ' throws and goes to the outer handler.
                Dim array As List(Of Object) = New List(Of Object)(CType(groupClass.GetGroupPropertyArray(Grupo, "proxyAddresses"), Object()))


                ' Only the clear is protected here. The read above and the inserts below each
                ' behave on their own.
                Try
                    ' The attribute is emptied first and then rebuilt entry by entry. If this
                    ' clear fails, the inserts below still run against whatever values remain.
                    groupClass.ClearGroupProperty(Grupo, "proxyAddresses")
                Catch ex As Exception
                    ' After a failed clear, the kept entries and the list view entries are
                    ' inserted on top of the values still stored.
                    MsgBox("Error al eliminar las cuentas de correo del grupo para agregar las nuevas " & ex.Message)
                    LogString = LogString & vbNewLine & "Error: al eliminar las cuentas de correo del grupo para agregar las nuevas " & ex.Message
                    error1 = True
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
                End Try


                ' The loop works on the copy taken before the clear, so its count does not change
                ' as entries are written back.
                For c As Integer = 0 To array.Count - 1
                    ' Each stored value is split at every colon, and element 0 is the prefix.
                    ' Example: "smtp:a@b" gives {"smtp", "a@b"}, and "sip:x" gives {"sip", "x"}. A
                    ' value with no colon gives one element, the whole value.
                    Dim splitter As String() = array(c).Split(":")
                    ' The comparison is case-sensitive and checks just the two spellings shown. A
                    ' value whose prefix is "smtp" or "SMTP" is dropped, since SMTP addresses are
                    ' rebuilt from the list view. A prefix such as "Smtp" does not match either
                    ' spelling and is kept.
                    If splitter(0) <> "smtp" And splitter(0) <> "SMTP" Then
                        Try
                            ' The kept value is inserted whole, prefix included, at the current
                            ' mailcount position.
                            groupClass.SetGroupPropertyInsert(Grupo, "proxyAddresses", array(c), mailcount)
                        Catch ex As Exception When array(c) = ""
                            ' c is the position in the stored list, not the insert position.
                            ' Example: dropping two SMTP values before a kept one gives c = 2 in
                            ' the message while mailcount is still 0.
                            MsgBox("Error, El mail no smtp de la posición " & c & "es un string vacio" & ex.Message)
                            LogString = LogString & vbNewLine & "Error: El mail no smtp de la posición " & c & "es un string vacio" & ex.Message
                            error1 = True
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
                        Catch ex As Exception
                            MsgBox("Error al insertar el mail no smtp de la posición " & c & ex.Message)
                            LogString = LogString & vbNewLine & "Error: al insertar el mail no smtp de la posición " & c & ex.Message
                            error1 = True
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
                        End Try
                        ' Only kept entries advance mailcount. Example: stored {"smtp:a", "sip:b",
                        ' "SMTP:c"} keeps only "sip:b" at position 0. The list view addresses then
                        ' start at position 1.
                        mailcount = mailcount + 1
                    End If
                Next

                ' Refresh only redraws the control. The items and their colors stay as they are,
                ' and the loop below reads them as they are.
                emailListView.Refresh()
                ' Item color decides the prefix. MediumTurquoise marks the primary address and
                ' gets the upper-case "SMTP:" prefix, which is how proxyAddresses tells a primary
                ' address from the rest. Black and any other color get the lower-case "smtp:"
                ' prefix as secondary addresses.
                For o As Integer = 0 To emailListView.Items.Count - 1

                    ' Color equality compares the stored value and how the color was named. The
                    ' item must therefore have been colored with Color.MediumTurquoise itself; a
                    ' color built with Color.FromArgb from the same components does not compare
                    ' equal and falls into the secondary branches.
                    If emailListView.Items(o).ForeColor = Color.MediumTurquoise Then

                        Try
                            ' Each turquoise item gets the "SMTP:" prefix, so two turquoise items
                            ' would both be written as primary addresses. The item text is written
                            ' after the prefix as shown.
                            groupClass.SetGroupPropertyInsert(Grupo, "proxyAddresses", "SMTP:" & emailListView.Items(o).Text, mailcount)
                        Catch ex As Exception When emailListView.Items(o).Text = ""
                            MsgBox("Error, El mail smtp primario de la posición " & o & "es un string vacio" & ex.Message)
                            LogString = LogString & vbNewLine & "Error: El mail smtp primario de la posición " & o & "es un string vacio" & ex.Message
                            error1 = True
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

                        Catch ex As Exception
                            MsgBox("Error al insertar el mail smtp primario de la posición " & o & ex.Message)
                            LogString = LogString & vbNewLine & "Error: al insertar el mail smtp primario de la posición " & o & ex.Message
                            error1 = True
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
                        End Try
                        ' mailcount advances after the attempt whether the insert succeeded or
                        ' not, so a failed entry leaves its position number unused by the next
                        ' one.
                        mailcount = mailcount + 1
                    ElseIf emailListView.Items(o).ForeColor = Color.Black Then

                        Try

                            ' This branch and the Else branch below write the same "smtp:" value.
                            ' Only a turquoise item is treated differently.
                            groupClass.SetGroupPropertyInsert(Grupo, "proxyAddresses", "smtp:" & emailListView.Items(o).Text, mailcount)
                        Catch ex As Exception When emailListView.Items(o).Text = ""
                            MsgBox("Error, El mail smtp de la posición " & o & "es un string vacio" & ex.Message)
                            LogString = LogString & vbNewLine & "Error: El mail smtp de la posición " & o & "es un string vacio" & ex.Message
                            error1 = True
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
                        Catch ex As Exception
                            MsgBox("Error al insertar el mail smtp de la posición " & o & ex.Message)
                            LogString = LogString & vbNewLine & "Error: al insertar el mail smtp de la posición " & o & ex.Message
                            error1 = True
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
                        End Try
                        mailcount = mailcount + 1

                    Else
                        Try

                            ' Items of any color other than turquoise or black arrive here and are
                            ' written as secondary addresses.
                            groupClass.SetGroupPropertyInsert(Grupo, "proxyAddresses", "smtp:" & emailListView.Items(o).Text, mailcount)
                        Catch ex As Exception When emailListView.Items(o).Text = ""
                            MsgBox("Error, El mail smtp de la posición " & o & "es un string vacio" & ex.Message)
                            LogString = LogString & vbNewLine & "Error: El mail smtp de la posición " & o & "es un string vacio" & ex.Message
                            error1 = True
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

                        Catch ex As Exception
                            MsgBox("Error al insertar el mail smtp de la posición " & o & ex.Message)
                            LogString = LogString & vbNewLine & "Error: al insertar el mail smtp de la posición " & o & ex.Message
                            error1 = True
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
                        End Try

                        ' This is the last increment of the section. After the loop, mailcount
                        ' equals the number of inserts attempted, kept entries plus list items.
                        mailcount = mailcount + 1
                    End If
                Next
            End If

            'cambios en el bloque de opciones avanzadas

            If exchAdvance Then

                ' Empty text clears displayNamePrintable instead of writing an empty value.
                If SimpleDisplayNameTextBox.Text <> "" Then
                    ' The printable name is logged only when it is not empty. Clearing it leaves
                    ' no line in the log.
                    LogString = LogString & vbNewLine & "displayNamePrintable" & SimpleDisplayNameTextBox.Text
                    Try
                        ' The text is written as typed. Spaces-only text is not equal to "" and is
                        ' stored.
                        groupClass.SetGroupProperty(Grupo, "displayNamePrintable", SimpleDisplayNameTextBox.Text)
                    Catch ex As Exception When SimpleDisplayNameTextBox.Text = ""
                        MsgBox("Error al establecer el displayName, no se puede insertar un nombre vacío " & ex.Message)
                        LogString = LogString & vbNewLine & "Error: al establecer el displayName, no se puede insertar un nombre vacío " & ex.Message
                        error1 = True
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
                    Catch ex As Exception
                        MsgBox("Error al establecer el displayName " & ex.Message)
                        LogString = LogString & vbNewLine & "Error: al establecer el displayName " & ex.Message
                        error1 = True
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
                    End Try
                Else
                    ' This clear has no inner Try, so a failure here skips the server, hide and
                    ' report options below and reaches the outer handler.
                    groupClass.ClearGroupProperty(Grupo, "displayNamePrintable")
                End If
                ' Index 0 stands for "no server" and clears the attribute. Any other selection
                ' writes the value ServidorCN returns for the selected item.
                If ServerComboBox.SelectedIndex = 0 Then
                    ' This line is logged every time "no server" is selected, even when the group
                    ' had no server before.
                    LogString = LogString & vbNewLine & "eliminar servidor exchange"
                    Try
                        ' The clear runs regardless of whether the attribute currently holds a
                        ' value.
                        groupClass.ClearGroupProperty(Grupo, "msExchExpansionServerName")
                    Catch ex As Exception
                        MsgBox("Error al eliminar el servidor Exchange asignado al grupo " & ex.Message)
                        LogString = LogString & vbNewLine & "Error: al eliminar el servidor Exchange asignado al grupo " & ex.Message
                        error1 = True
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
                    End Try
                Else

                    ' The server value is logged before the write is attempted, so a failed write
                    ' still leaves this line in the log.
                    LogString = LogString & vbNewLine & "asignar servidor exchange:" & GenericClass.ServidorCN(ServerComboBox.SelectedItem)
                    Try
                        ' ServidorCN is called twice with the same SelectedItem, once for the log
                        ' line above and once here. With no selection, SelectedIndex is -1, which
                        ' is not 0, so this branch runs with SelectedItem Nothing.
                        groupClass.SetGroupProperty(Grupo, "msExchExpansionServerName", GenericClass.ServidorCN(ServerComboBox.SelectedItem))
                    Catch ex As Exception When SimpleDisplayNameTextBox.Text = ""
                        MsgBox("Error al asignar el servidor Exchange al grupo, no se puede insertar un servidor vacío " & ex.Message)
                        LogString = LogString & vbNewLine & "Error: al asignar el servidor Exchange al grupo, no se puede insertar un servidor vacío " & ex.Message
                        error1 = True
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
                    Catch ex As Exception
                        ' Both handlers leave msExchExpansionServerName as it was and show the
                        ' advanced options panel.
                        MsgBox("Error al asignar el servidor Exchange al grupo " & ex.Message)
                        LogString = LogString & vbNewLine & "Error: al asignar el servidor Exchange al grupo " & ex.Message
                        error1 = True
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
                    End Try
                End If

                ' Logged before the write, so the log shows the attempt whether or not it
                ' succeeded.
                LogString = LogString & vbNewLine & "Ocultar la dirección en las listas de correo"
                Try
                    ' The advanced boolean options are written on every save of this section,
                    ' whether or not each one changed.
                    groupClass.SetGroupPropertyBool(Grupo, "msExchHideFromAddressLists", HideEchCheckBox.Checked)
                Catch ex As Exception
                    MsgBox(" Error al establecer que se oculte la dirección en las listas de correo " & ex.Message)
                    LogString = LogString & vbNewLine & "Error: al establecer que se oculte la dirección en las listas de correo " & ex.Message
                    error1 = True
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
                End Try
                ' Logged before the write, so the log shows the attempt whether or not it
                ' succeeded.
                LogString = LogString & vbNewLine & "Cambio en la opción fuera de la oficina"
                Try
                    ' The checkbox value is written on every save of this section, even when it
                    ' did not change, and the log line above says so in either case.
                    groupClass.SetGroupPropertyBool(Grupo, "oOFReplyToOriginator", OutOfOfficeCheckBox.Checked)
                Catch ex As Exception
                    MsgBox(" Error al establecer no enviar copia del mensaje al creador del mismo " & ex.Message)
                    LogString = LogString & vbNewLine & "Error: al establecer no enviar copia del mensaje al creador del mismo " & ex.Message
                    error1 = True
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
                End Try
                ' "Don't report" sets both flags to False. Otherwise each flag follows its own
                ' radio button, so choosing "report to owner" writes reportToOwner True and
                ' reportToOriginator False.
                If DontReportRadioButton.Checked Then
                    ' This log line describes both flags together, and the two writes below follow
                    ' it.
                    LogString = LogString & vbNewLine & "No enviar copia del mensaje al dueño y el autor del mismo"
                    Try
                        ' Each flag has its own Try, so one can be set to False while the other
                        ' write fails.
                        groupClass.SetGroupPropertyBool(Grupo, "reportToOwner", False)
                    Catch ex As Exception
                        MsgBox(" Error al establecer no enviar copia del mensaje al dueño del mismo " & ex.Message)
                        LogString = LogString & vbNewLine & "Error: al establecer no enviar copia del mensaje al dueño del mismo " & ex.Message
                        error1 = True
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
                    End Try
                    Try
                        groupClass.SetGroupPropertyBool(Grupo, "reportToOriginator", False)
                    Catch ex As Exception
                        MsgBox(" Error al establecer no enviar copia del mensaje al autor del mismo " & ex.Message)
                        LogString = LogString & vbNewLine & "Error: al establecer no enviar copia del mensaje al autor del mismo " & ex.Message
                        error1 = True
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
                    End Try
                Else
                    ' This branch runs whenever "don't report" is not checked. The two flags then
                    ' take the checked state of their own radio buttons.
                    LogString = LogString & vbNewLine & "Cambios en el envío de copia del mensaje al dueño y el autor del mismo"
                    Try
                        ' Example: with the originator option checked, reportToOwner gets False
                        ' here and reportToOriginator gets True below. Only one of the two report
                        ' options can be chosen, so at most one flag ends up True.
                        groupClass.SetGroupPropertyBool(Grupo, "reportToOwner", ReportOwnerRadioButton.Checked)
                    Catch ex As Exception
                        MsgBox(" Error al establecer el envío de la copia del mensaje al dueño del mismo " & ex.Message)
                        LogString = LogString & vbNewLine & "Error: al establecer el envío de la copia del mensaje al dueño del mismo " & ex.Message
                        error1 = True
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
                    End Try
                    Try
                        groupClass.SetGroupPropertyBool(Grupo, "reportToOriginator", ReportOriginatorRadioButton.Checked)
                    Catch ex As Exception
                        MsgBox(" Error al establecer el envío de la copia del mensaje al autor del mismo " & ex.Message)
                        LogString = LogString & vbNewLine & "Error: al establecer el envío de la copia del mensaje al autor del mismo " & ex.Message
                        error1 = True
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
                    End Try
                End If

            End If

            ' The manager and permission steps run only when primera is False.
            If primera = False Then
                ' This flag is tested only inside the primera check. Manager edits are not written
                ' while primera is True.
                If managedbychanged Then

                    ' Empty text removes the manager by clearing managedBy. The former manager is read
                    ' first, so its right to change the members can be revoked below.
                    If ManagerTextBox.Text = "" Then
                        ' The current managedBy value is read before it is cleared, because after
                        ' the clear there would be no former manager left to revoke rights from.
                        ' This read has no inner Try.
                        Dim formerManager As String = groupClass.GetGroupProperty(Grupo, "managedBy")
                        Try
                            ' The clear is attempted whether or not the group had a manager.
                            groupClass.ClearGroupProperty(Grupo, "managedBy")
                        Catch ex As Exception
                            MsgBox("Error al eliminar el administrador del grupo " & ex.Message)
                            LogString = LogString & vbNewLine & "Error: al eliminar el administrador del grupo " & ex.Message
                            error1 = True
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
                        End Try
                        ' The removal line is logged even if clearing managedBy threw.
                        LogString = LogString & vbNewLine & "Eliminar el administrador del grupo"

                        ' The revoke runs only when the box is checked at save time. With the box
                        ' unchecked, the former manager keeps whatever rights it had on the member
                        ' list.
                        If ChangelistCheckBox.Checked Then
                            ' formerManager holds the managedBy value as read, and GetUserlogonN
                            ' turns it into the form SetManagerCanChangeMembershipList takes.
                            ' GetUserlogonN is outside the Try, so its failure goes to the outer
                            ' handler.
                            Dim mngr As String = UserClass.GetUserlogonN(formerManager)
                            Try
                                MailClass.SetManagerCanChangeMembershipList(mngr, Grupo, False)
                            Catch ex As Exception When mngr = ""
                                ' The filter separates a manager that could not be resolved, with
                                ' mngr empty, from any other failure of the rights change.
                                MsgBox("Error, no se ha encontrado el usuario introducido en el campo administrador del grupo " & ex.Message)
                                LogString = LogString & vbNewLine & "Error: no se ha encontrado el usuario introducido en el campo administrador del grupo " & ex.Message
                                error1 = True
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
                            Catch ex As Exception
                                MsgBox("Error al establecer que el administrador no pueda cambiar los miembros del grupo " & ex.Message)
                                LogString = LogString & vbNewLine & "Error: al establecer que el administrador no pueda cambiar los miembros del grupo " & ex.Message
                                error1 = True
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
                            End Try
                        End If

                    Else
                        If ManagerTextBox.Text <> "" Then
                            ' The manager text is logged before the write is attempted.
                            LogString = LogString & vbNewLine & "Añadir el administrador del grupo:" & ManagerTextBox.Text

                            Try
                                ' The text is written to managedBy as typed, and the same text is
                                ' passed to GetUserlogonN below. The write and the rights change
                                ' are independent, so a failed write does not prevent the rights
                                ' call.
                                groupClass.SetGroupProperty(Grupo, "managedBy", ManagerTextBox.Text)
                            Catch ex As Exception When ManagerTextBox.Text = ""
                                MsgBox("Error, el administrador del grupo no puede ser un campo vacío " & ex.Message)
                                LogString = LogString & vbNewLine & "Error: el administrador del grupo no puede ser un campo vacío " & ex.Message
                                error1 = True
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

                            Catch ex As Exception
                                ' After a failed write the rights step below still runs, using the
                                ' same typed manager text.
                                MsgBox("Error al establecer el administrador del grupo " & ex.Message)
                                LogString = LogString & vbNewLine & "Error: al establecer el administrador del grupo " & ex.Message
                                error1 = True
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
                            End Try
                        End If

                        ' A checked box grants the manager rights to change the member list, and
                        ' an unchecked box revokes them. The revoke call runs on every save where
                        ' a manager is set and the box is unchecked.
                        If ChangelistCheckBox.Checked Then
                            ' The grant is logged before the lookup and the call, so it appears
                            ' even when the manager cannot be resolved.
                            LogString = LogString & vbNewLine & "Dar permisos al administrador para cambiar los miembros del grupo"
                            ' The lookup is outside the Try. A manager that makes GetUserlogonN
                            ' throw, rather than return an empty string, ends in the outer
                            ' handler.
                            Dim mngr As String = UserClass.GetUserlogonN(ManagerTextBox.Text)
                            Try
                                ' True grants the right to change the member list. This call runs
                                ' on every save where a manager is set and the box is checked,
                                ' even if the right was already granted.
                                MailClass.SetManagerCanChangeMembershipList(mngr, Grupo, True)
                            Catch ex As Exception When mngr = ""
                                MsgBox("Error, no se ha encontrado el usuario introducido en el campo administrador del grupo " & ex.Message)
                                LogString = LogString & vbNewLine & "Error: no se ha encontrado el usuario introducido en el campo administrador del grupo " & ex.Message
                                error1 = True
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
                            Catch ex As Exception
                                MsgBox("Error al establecer que el administrador pueda cambiar los miembros del grupo " & ex.Message)
                                LogString = LogString & vbNewLine & "Error: al establecer que el administrador pueda cambiar los miembros del grupo " & ex.Message
                                error1 = True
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
                            End Try

                        Else
                            ' As with the grant, the revoke is logged before it is attempted.
                            LogString = LogString & vbNewLine & "Quitar los permisos al administrador para cambiar los miembros del grupo"
                            Dim mngr As String = UserClass.GetUserlogonN(ManagerTextBox.Text)
                            Try
                                ' False revokes the right. The same lookup and the same two
                                ' handlers are used as in the grant branch.
                                MailClass.SetManagerCanChangeMembershipList(mngr, Grupo, False)
                            Catch ex As Exception When mngr = ""
                                MsgBox("Error, no se ha encontrado el usuario introducido en el campo administrador del grupo " & ex.Message)
                                LogString = LogString & vbNewLine & "Error: no se ha encontrado el usuario introducido en el campo administrador del grupo " & ex.Message
                                error1 = True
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
                            Catch ex As Exception
                                MsgBox("Error al establecer que el administrador no pueda cambiar los miembros del grupo " & ex.Message)
                                LogString = LogString & vbNewLine & "Error: al establecer que el administrador no pueda cambiar los miembros del grupo " & ex.Message
                                error1 = True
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
                            End Try
                        End If
                    End If
                End If
            End If

            ' The log write, the cursor reset and the closing of the dialog are all inside this
            ' block, so with primera True none of them happens.
            If primera = False Then

                ' Holds the user most recently handled by the add step below; each new match
                ' overwrites it. The modify step skips this user so that entries just written are
                ' not compared and rewritten in the same save. It stays empty when usersadd is
                ' False or when no listed user was new.
                Dim firstpermisuser As String = ""
                ' The add step runs before the modify and removal steps. Its firstpermisuser
                ' result is needed by the modify step below.
                If usersadd Then
                    ' The heading is logged whenever usersadd is set. Each added user's name
                    ' follows it only when that user had no DACL entry.
                    LogString = LogString & vbNewLine & "Dar permisos respecto al grupo a:"

                    ' The DACL names are read once, before the loop. Entries written during this
                    ' loop do not appear in checkacglist, which is also reused for the modify
                    ' step's separate read.
                    Dim checkacglist As IList(Of String) = MailClass.GetDaclNamesNT(Grupo)

                    ' Every row of the users list view is checked, not only the rows added in this
                    ' session. Rows that already have DACL entries are simply skipped.
                    For i As Integer = 0 To UsersGroupsListView.Items.Count - 1
                        ' encontrado is declared inside the loop with an initializer, so it starts
                        ' False for each user.
                        Dim encontrado As Boolean = False
                        ' The inner loop keeps scanning after a match. The result is the same as
                        ' stopping at the first match, but every DACL name is compared.
                        For J As Integer = 0 To checkacglist.Count - 1
                            ' This is an exact, case-sensitive string comparison between the DACL
                            ' names and the list view text.
                            If checkacglist(J) = UsersGroupsListView.Items(i).Text Then
                                encontrado = True


                            End If
                        Next
                        ' The add step writes entries only for users that have no DACL entry at
                        ' all. Users already present are left to the modify step.
                        If encontrado = False Then
                            For L As Integer = 0 To TodosPermisos.Count - 1
                                Dim permiso As Permissions = TodosPermisos(L)
                                ' The match is an exact, case-sensitive string comparison between
                                ' the stored usuario and the list view text.
                                If permiso.usuario = UsersGroupsListView.Items(i).Text Then
                                    LogString = LogString & vbNewLine & UsersGroupsListView.Items(i).Text
                                    ' Permissions are addressed by index 0 to 9. perms must hold
                                    ' at least ten entries, and PermisListView must have at least
                                    ' ten rows in the same order, because row J supplies the name
                                    ' of permission J. A mismatch in order would write the wrong
                                    ' permission.
                                    For J As Integer = 0 To 9
                                        ' In the add step, allow wins: a permission flagged both
                                        ' allow and deny gets only an Allow entry.
                                        If permiso.perms(J).allow = True Then
                                            Try
                                                ' The object is identified by pathLDAP, the DN
                                                ' re-read after any rename in this save.
                                                ' PermisListView row J gives the permission name and
                                                ' "Allow" the access type.
                                                MailClass.AddAceToDaclNT(UsersGroupsListView.Items(i).Text, pathLDAP, PermisListView.Items(J).SubItems(0).Text, "Allow")
                                            Catch ex As Exception
                                                MsgBox("Error al asignar permisos para el grupo a " & UsersGroupsListView.Items(i).Text & ex.Message)
                                                LogString = LogString & vbNewLine & "Error: al asignar permisos para el grupo a " & UsersGroupsListView.Items(i).Text & ex.Message
                                                error1 = True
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
                                        ElseIf permiso.perms(J).deny = True Then
                                            Try
                                                ' Reached only when allow is False for this
                                                ' permission. The access type is passed as the
                                                ' string "deny".
                                                MailClass.AddAceToDaclNT(UsersGroupsListView.Items(i).Text, pathLDAP, PermisListView.Items(J).SubItems(0).Text, "deny")
                                            Catch ex As Exception
                                                MsgBox("Error al asignar permisos para el grupo a " & UsersGroupsListView.Items(i).Text & ex.Message)
                                                LogString = LogString & vbNewLine & "Error: al asignar permisos para el grupo a " & UsersGroupsListView.Items(i).Text & ex.Message
                                                error1 = True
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

                                        End If
                                    Next

                                    ' firstpermisuser is set even when some of the writes above
                                    ' failed, so the modify step still skips this user.
                                    firstpermisuser = permiso.usuario
                                End If

                            Next
                        End If
                    Next
                End If
                ' Users that already have entries on the object are compared permission by
                ' permission, and entries are added or removed only where the wanted state
                ' differs.
                If permisChange Then
                    ' The heading is logged whenever permisChange is set, before any user is
                    ' compared.
                    LogString = LogString & vbNewLine & "Modificar permisos respecto al grupo a:"
                    ' This read is separate from the add step's read, and it is used only for this
                    ' step's presence check.
                    Dim checkacglist As IList(Of String) = MailClass.GetDaclNamesNT(Grupo)
                    Dim encontrado As Boolean = False
                    ' The two-element array declared here is replaced on every permission by the
                    ' result of GetAcePermissionNT.
                    Dim existentes(1) As Boolean

                    For i As Integer = 0 To UsersGroupsListView.Items.Count - 1
                        For J As Integer = 0 To checkacglist.Count - 1
                            If checkacglist(J) = UsersGroupsListView.Items(i).Text Then
                                encontrado = True
                            End If
                        Next
                        If encontrado = True Then

                            For L As Integer = 0 To TodosPermisos.Count - 1
                                ' Skips the user whose entries the add step has just written in
                                ' this same save. Only that one user is skipped; any other user
                                ' added in this save is still checked here.
                                If firstpermisuser <> UsersGroupsListView.Items(i).Text Then

                                    Dim permiso As Permissions = TodosPermisos(L)


                                    ' Only entries flagged modificado are compared with the
                                    ' object, so users whose permissions were not touched cost no
                                    ' directory reads.
                                    If permiso.usuario = UsersGroupsListView.Items(i).Text And _
                                    permiso.modificado = True Then
                                        ' The same ten permission indices are used as in the add
                                        ' step, with row J of PermisListView supplying the name.
                                        For J As Integer = 0 To 9
                                            ' existentes(0) reports whether an Allow entry for this
                                            ' permission already exists, and existentes(1) whether a
                                            ' Deny entry exists. The four checks below make the
                                            ' stored state match the wanted state one flag at a
                                            ' time. Example: the wanted state is allow = True and
                                            ' deny = False, and existentes = {False, True}. Then an
                                            ' Allow entry is added and the existing deny entry is
                                            ' removed. Unlike the add step, this step can leave
                                            ' both an Allow and a Deny entry in place when both
                                            ' flags are set.
                                            existentes = MailClass.GetAcePermissionNT(UsersGroupsListView.Items(i).Text, pathLDAP, PermisListView.Items(J).SubItems(0).Text)
                                            ' si tiene el permiso Allow
                                            If permiso.perms(J).allow = True Then

                                                ' An Allow entry is added only when none exists, so
                                                ' saving the same state twice does not add a second
                                                ' Allow entry.
                                                If existentes(0) = False Then
                                                    ' Each add or removal logs the user's name again, so
                                                    ' one user changing several permissions appears
                                                    ' several times.
                                                    LogString = LogString & vbNewLine & "Añadir permisos respecto al grupo a:" & UsersGroupsListView.Items(i).Text
                                                    Try
                                                        MailClass.AddAceToDaclNT(UsersGroupsListView.Items(i).Text, pathLDAP, PermisListView.Items(J).SubItems(0).Text, "Allow")
                                                    Catch ex As Exception
                                                        MsgBox("Error al asignar permisos para el grupo a " & UsersGroupsListView.Items(i).Text & ex.Message)
                                                        LogString = LogString & vbNewLine & "Error: al asignar permisos para el grupo a " & UsersGroupsListView.Items(i).Text & ex.Message
                                                        error1 = True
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
                                                End If
                                            End If

                                            If permiso.perms(J).allow = False Then

                                                ' An existing Allow entry is removed only when allow
                                                ' is now False. When both the wanted and the stored
                                                ' state are False, nothing is written.
                                                If existentes(0) = True Then
                                                    LogString = LogString & vbNewLine & "Quitar permisos respecto al grupo a:" & UsersGroupsListView.Items(i).Text
                                                    Try
                                                        ' The removal targets the Allow entry for this
                                                        ' single permission. Other permissions of the same
                                                        ' user are handled in their own iterations.
                                                        MailClass.RemoveAceFromDaclNT(UsersGroupsListView.Items(i).Text, pathLDAP, PermisListView.Items(J).SubItems(0).Text, "Allow")
                                                    Catch ex As Exception
                                                        MsgBox("Error al quitar permisos para el grupo a " & UsersGroupsListView.Items(i).Text & ex.Message)
                                                        LogString = LogString & vbNewLine & "Error: al quitar permisos para el grupo a " & UsersGroupsListView.Items(i).Text & ex.Message
                                                        error1 = True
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
                                                End If
                                            End If

                                            If permiso.perms(J).deny = True Then

                                                ' The deny side follows the same rule as the allow
                                                ' side: an entry is added only when missing.
                                                If existentes(1) = False Then
                                                    LogString = LogString & vbNewLine & "Añadir permisos respecto al grupo a:" & UsersGroupsListView.Items(i).Text
                                                    Try
                                                        MailClass.AddAceToDaclNT(UsersGroupsListView.Items(i).Text, pathLDAP, PermisListView.Items(J).SubItems(0).Text, "deny")
                                                    Catch ex As Exception
                                                        MsgBox("Error al asignar permisos para el grupo a " & UsersGroupsListView.Items(i).Text & ex.Message)
                                                        LogString = LogString & vbNewLine & "Error: al asignar permisos para el grupo a " & UsersGroupsListView.Items(i).Text & ex.Message
                                                        error1 = True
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
                                                End If
                                            End If
                                            If permiso.perms(J).deny = False Then


                                                ' An existing Deny entry is removed only when deny
                                                ' is now False, which completes the four cases for
                                                ' this permission.
                                                If existentes(1) = True Then
                                                    LogString = LogString & vbNewLine & "Quitar permisos respecto al grupo a:" & UsersGroupsListView.Items(i).Text
                                                    Try
                                                        MailClass.RemoveAceFromDaclNT(UsersGroupsListView.Items(i).Text, pathLDAP, PermisListView.Items(J).SubItems(0).Text, "deny")
                                                    Catch ex As Exception
                                                        MsgBox("Error al quitar permisos para el grupo a " & UsersGroupsListView.Items(i).Text & ex.Message)
                                                        LogString = LogString & vbNewLine & "Error: al quitar permisos para el grupo a " & UsersGroupsListView.Items(i).Text & ex.Message
                                                        error1 = True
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
                                                End If
                                            End If
                                        Next
                                    End If
                                End If
                            Next
                        End If
                    Next
                End If
                ' daclnames is assigned only inside the removal branch below and is used nowhere
                ' else.
                Dim daclnames As IList(Of String)

                ' Removal runs after the add and modify steps, so a user listed both for change
                ' and for removal ends the save with no entries.
                If usersremove Then
                    ' Matching here uses Contains rather than the exact comparison used elsewhere,
                    ' so a bare name also matches a DACL entry that carries a prefix. Example: a
                    ' DACL name ending in "\ana" contains "ana".
                    daclnames = MailClass.GetDaclNamesNT(Grupo)

                    ' The heading is logged whenever usersremove is set. Each removed user is
                    ' added after it only when found in the DACL.
                    LogString = LogString & vbNewLine & "Quitar todos los permisos respecto al grupo a:"
                    ' UsersToRemove is visited in order. Users with no matching DACL name are
                    ' skipped silently, with no log line.
                    For i As Integer = 0 To UsersToRemove.Count - 1
                        Dim encontrado As Boolean = False
                        For J As Integer = 0 To daclnames.Count - 1
                            ' Contains is an ordinal, case-sensitive search. Example: "DOM\Ana"
                            ' does not contain "ana", so that user would not be found.
                            If daclnames(J).Contains(UsersToRemove(i)) Then
                                encontrado = True
                            End If
                        Next

                        If encontrado = True Then
                            Dim borrar As Integer
                            ' The scan keeps the last matching index. Example: matches at
                            ' positions 2 and 5 leave borrar = 5.
                            For k As Integer = 0 To TodosPermisos.Count - 1
                                Dim permiso As Permissions = TodosPermisos(k)
                                If permiso.usuario = UsersToRemove(i) Then
                                    borrar = k
                                End If
                            Next
                            ' The user's name is logged before RemoveAces is attempted, so a
                            ' failed removal shows both the name and an error line.
                            LogString = LogString & vbNewLine & UsersToRemove(i)
                            Try
                                ' Unlike the add and modify calls, this one identifies the object
                                ' by group name rather than by pathLDAP.
                                MailClass.RemoveAces(UsersToRemove(i), Grupo)
                            Catch ex As Exception
                                ' The failing user is named, and the loop goes on with the
                                ' remaining users.
                                MsgBox("Error al quitar todos los permisos para el grupo a " & UsersToRemove(i) & ex.Message)
                                LogString = LogString & vbNewLine & "Error: al quitar todos los permisos para el grupo a " & UsersToRemove(i) & ex.Message
                                error1 = True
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
                            ' The trustee's own entry, if Quitar left one, is dropped even when
                            ' RemoveAces threw, so the in-memory list can stop showing permissions
                            ' that are still on the object.
                            If borrar < TodosPermisos.Count AndAlso TodosPermisos(borrar).usuario = UsersToRemove(i) Then TodosPermisos.RemoveAt(borrar)
                        End If
                    Next
                End If
                ' The security flags are cleared after their steps run, so a second click does not
                ' repeat additions, changes or removals.
                permisChange = False
                ' Clearing these flags together with permisChange means a second click, after a
                ' save that stayed open, does not rerun any permission step unless the user makes
                ' new changes.
                usersremove = False
                usersadd = False

                ' The cursor is restored only on this path. The outer handler ends the process
                ' instead.
                Me.Cursor = Cursors.Default
                ' The whole collected text, including every error line, is written as a single
                ' entry, even when steps failed.
                GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", LogString, False, MessageBoxIcon.Information)

                ' The dialog closes only when every step succeeded; otherwise it stays open with
                ' the edits in place. Every failure resets panel visibility, so the panel left on
                ' screen belongs to the last step that failed, not the first.
                If error1 = False Then
                    ' Me.Close runs only after the log has been written and the cursor restored. A
                    ' failed save keeps the dialog, its flags and its edits in place for another
                    ' try.
                    Me.Close()
                End If
            End If

        Catch ex As Exception
            ' Any exception not handled by a step's own handler ends up here. Only its message is
            ' logged, and the LogString collected so far is not written. End then stops the whole
            ' process at once, without the normal form closing, so the application exits instead
            ' of returning to the dialog.
            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", String.Format("Error  – ‘{0}’", ex.Message), False, MessageBoxIcon.Information)
            End

        End Try

    End Sub

End Class
