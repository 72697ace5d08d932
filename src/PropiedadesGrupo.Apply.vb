' Writes the pending edits of a group's property dialog to the directory entry named by Grupo when
' ApplyButton is clicked. Each tab's edits sit behind their own Boolean flag, and the sections run
' in a fixed order. The rename comes first because every later call finds the group through Grupo,
' and the ACE calls use DNOU; both are refreshed there. A failing step shows a MsgBox, appends to
' logMessage, sets ErrorContainer and calls the matching Select routine, then processing goes on
' with the next step. All changes are written to one log at the end, and an exception that no step
' catches is logged and ends the application.
Imports System.DirectoryServices


Partial Public Class PropiedadesGrupo
    Inherits Form

    ''' <summary>
    ''' Works only on the form's fields and controls. Each section clears its own flag once it has
    ''' run, whether or not its writes succeeded, so the same edits are not sent again on a later
    ''' click. Sections whose flag is False are skipped entirely. The managedBy and security
    ''' sections also need primera to be False.
    ''' </summary>
    Private Sub ApplyButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ApplyButton.Click
        'Para cargar los cambios que se hayan hecho en los controles respectivos al objeto
        'y hacer el seteo de la propiedad


        Try


            ' DNOU holds the group's distinguished name for the ACE calls in the security sections
            ' further down. It is read here from the current name and read again after a
            ' successful rename, because renaming the cn gives the entry a new DN.
            Dim DNOU As String = GenericClass.GetDN(Grupo)
            ' logMessage collects one line per change and one per error across all sections,
            ' joined with vbCrLf. It is written to the log file in a single call near the end, and
            ' only on the normal path.
            Dim logMessage As String = "-------Propiedades Grupo-------" & vbCrLf _
                                                   & "Cambios realizados al hacer click en el botón aplicar"
            ' Grupo here is still the name from before any rename in this click, so the log header
            ' records the group as it was when the click started.
            logMessage &= vbCrLf & "Nombre del grupo:" & Grupo
            'Para controlar que no haya errores en las propiedades a cambiar
            Dim ErrorContainer As Boolean = False
            ' The wait cursor is put back only at the end of the normal path. The outer handler
            ' ends the application instead of restoring it.
            Cursor = Cursors.WaitCursor


            ' Validation runs in this order: empty name, a name already used by a group, user or
            ' computer, then the format test in checkRejexUName. Only the last branch writes
            ' anything. Because Or does not short-circuit, all three existence lookups run even
            ' when the first one already matches.
            If generalchange Then
                logMessage = logMessage & vbCrLf & "nombre:" & NameTextBox.Text
                ' An empty name is refused before any directory lookup is made, and Grupo and DNOU
                ' keep their old values.
                If NameTextBox.Text = "" Then
                    MsgBox("El grupo debe tener algún nombre")
                    logMessage &= vbCrLf & "Error: al asignar un nuevo nombre al grupo, el dato Nombre debe tener algún valor"
                    ErrorContainer = True
                    Call SelectGeneral()
                ElseIf groupClass.GroupExists(NameTextBox.Text) Or UserClass.UserNameExists(NameTextBox.Text) Or GenericClass.ComputerExists(NameTextBox.Text) Then
                    MsgBox("El nombre que se le quiere asignar al grupo ya existe en el dominio")
                    logMessage &= vbCrLf & "Error: al asignar un nuevo nombre al grupo, el nombre ya existe en el dominio"
                    ErrorContainer = True
                    Call SelectGeneral()
                ElseIf checkRejexUName(NameTextBox.Text) Then 'El cn del nuevo usuario debe tener una forma adecuada
                    logMessage = logMessage & vbCrLf & "nombre:" & NameTextBox.Text
                    'La primera strategia es cambiar el cn si ha cambiado el nombre y cambiar el nombre de login despues
                    'Al cambiar el cn de la entrada en active directory y cambiar se asegura que el indicador no cambien de valor

                    Try
                        ' The cn is renamed first, while Grupo still holds the old name used to
                        ' find the entry. If this fails, the sAMAccountName write below is still
                        ' attempted, so the two names can end up differing.
                        GenericClass.Rename(Grupo, NameTextBox.Text, "group")

                    Catch ex As Exception

                        MsgBox("Error al asignar el cn al grupo " & ex.Message)
                        logMessage &= vbCrLf & "Error: al asignar el cn al grupo " & ex.Message
                        ErrorContainer = True
                        Call SelectGeneral()

                    End Try

                    Try

                        ' sAMAccountName is written while the entry is still addressed by the old
                        ' name in Grupo. Grupo is switched only after this call returns without
                        ' error, so on failure the later sections keep addressing the group by its
                        ' old name.
                        groupClass.SetGroupProperty(Grupo, "sAMAccountName", NameTextBox.Text)
                        ' Every later section finds the group through Grupo, so it takes the
                        ' new name once sAMAccountName holds it.
                        Grupo = NameTextBox.Text
                    Catch ex As Exception

                        MsgBox("Error al asignar el nombre de Login al grupo " & ex.Message)
                        logMessage &= vbCrLf & "Error: al asignar el nombre de Login al grupo " & ex.Message
                        ErrorContainer = True
                        Call SelectGeneral()

                    End Try

                    ' NameLabel takes the new name even when the cn rename or the sAMAccountName
                    ' write failed.
                    NameLabel.Text = NameTextBox.Text
                    'Actualizar la ruta al objeto para que  no se produzcan más errores al cambiar los atributos
                    DNOU = groupClass.GetGroupProperty(Grupo, "distinguishedName")

                Else

                    ' Reached when checkRejexUName returns False for the text. Nothing is written,
                    ' and Grupo and DNOU keep their earlier values.
                    MsgBox("El nombre no tiene el formato adecuado")
                    logMessage &= vbCrLf & "Error: al asignar un nuevo nombre al grupo, el nombre no tiene el formato adecuado"
                    ErrorContainer = True
                    Call SelectGeneral()

                End If
                ' Cleared on every path through the section, the refused ones included, so the
                ' same name is not retried on the next click unless generalchange is set again.
                generalchange = False
            End If


            ' Description and mail share descriptionchange, so editing either one rewrites both. A
            ' non-empty box sets its attribute and an empty box clears it.
            If descriptionchange Then
                If DescriptionTextBox.Text <> "" Then
                    logMessage = logMessage & vbCrLf & "descripción:" & DescriptionTextBox.Text
                    Try

                        groupClass.SetGroupProperty(Grupo, "description", DescriptionTextBox.Text)
                    Catch ex As Exception When DescriptionTextBox.Text = ""

                        MsgBox("Error al asignar la descripción al grupo, el dato descripción debe tener algún valor " & ex.Message)
                        logMessage &= vbCrLf & "Error: al asignar la descripción al grupo, el dato descripción debe tener algún valor " & ex.Message
                        ErrorContainer = True
                        Call SelectGeneral()
                    Catch ex As Exception

                        MsgBox("Error al asignar la descripción al grupo " & ex.Message)
                        logMessage &= vbCrLf & "Error: al asignar la descripción al grupo " & ex.Message
                        ErrorContainer = True
                        Call SelectGeneral()
                    End Try


                Else
                    ' An empty description clears the attribute. This call has no Try of its own,
                    ' so a failure here reaches the outer handler, which logs it and ends the
                    ' application.
                    groupClass.ClearGroupProperty(Grupo, "description")
                End If


                ' The mail text is sent as typed; no format check is made here before
                ' SetGroupPropertyInsert is skipped in favour of a plain SetGroupProperty write.
                If emailTextBox.Text <> "" Then
                    logMessage = logMessage & vbCrLf & "mail:" & emailTextBox.Text
                    Try
                        groupClass.SetGroupProperty(Grupo, "mail", emailTextBox.Text)
                    Catch ex As Exception When DescriptionTextBox.Text = ""

                        MsgBox("Error al asignar la dirección mail al grupo, el dato descripción debe tener algún valor " & ex.Message)
                        logMessage &= vbCrLf & "Error: al asignar la dirección mail al grupo, el dato descripción debe tener algún valor " & ex.Message
                        ErrorContainer = True
                        Call SelectGeneral()
                    Catch ex As Exception

                        MsgBox("Error al asignar la dirección mail al grupo " & ex.Message)
                        logMessage &= vbCrLf & "Error: al asignar la dirección mail al grupo " & ex.Message
                        ErrorContainer = True
                        Call SelectGeneral()
                    End Try


                Else
                    ' As with the description, the mail attribute is cleared outside any inner
                    ' Try, so a failure goes to the outer handler.
                    groupClass.ClearGroupProperty(Grupo, "mail")
                End If
                descriptionchange = False

            End If


            ' Membership is replaced wholesale. Every value of member is removed, then each row of
            ' MembersListView is resolved to a DN and inserted in list order. If the removal fails
            ' it is reported, but the inserts still run against what is left.
            If memberchange Then
                logMessage &= vbCrLf & "cambios en los miembros del grupo"
                Try
                    ' All catch clauses below report the failure in the same way.
                    ' FieldAccessException derives from MemberAccessException, so its clause has
                    ' to stay above the MemberAccessException one to be reached.
                    groupClass.SetGroupPropertyRemove(Grupo, "member")
                Catch ex As AccessViolationException

                    MsgBox("No tienes permisos para eliminar los miembros del grupo " & ex.Message)
                    logMessage &= vbCrLf & "Error: al eliminar los miembros del grupo para introducir los nuevos " & ex.Message
                    ErrorContainer = True
                    Call SelectMembers()
                Catch ex As FieldAccessException

                    MsgBox("No tienes permisos para eliminar los miembros del grupo " & ex.Message)
                    logMessage &= vbCrLf & "Error: al eliminar los miembros del grupo para introducir los nuevos " & ex.Message
                    ErrorContainer = True
                    Call SelectMembers()
                Catch ex As MemberAccessException

                    MsgBox("No tienes permisos para eliminar los miembros del grupo " & ex.Message)
                    logMessage &= vbCrLf & "Error: al eliminar los miembros del grupo para introducir los nuevos " & ex.Message
                    ErrorContainer = True
                    Call SelectMembers()
                Catch ex As UnauthorizedAccessException

                    MsgBox("No tienes permisos para eliminar los miembros del grupo " & ex.Message)
                    logMessage &= vbCrLf & "Error: al eliminar los miembros del grupo para introducir los nuevos " & ex.Message
                    ErrorContainer = True
                    Call SelectMembers()
                Catch ex As Exception

                    MsgBox("Error al eliminar los miembros del grupo para introducir los nuevos " & ex.Message)
                    logMessage &= vbCrLf & "Error: al eliminar los miembros del grupo para introducir los nuevos " & ex.Message
                    ErrorContainer = True
                    Call SelectMembers()
                End Try

                'Voy recorriendo la lista de miembros y los voy añadiendo al grupo
                Dim MemberDN As String

                ' The loop index is the insert position. Three rows, for example, insert their DNs
                ' at positions "0", "1" and "2", as produced by CStr(indexmember).
                For indexmember = 0 To MembersListView.Items.Count - 1
                    'Para obtener el DN de cada miembro del grupo necesito realizar una llamada a la función
                    MemberDN = GenericClass.GetDN(MembersListView.Items.Item(indexmember).SubItems(0).Text)

                    Try
                        groupClass.SetGroupPropertyInsert(Grupo, "member", MemberDN, CStr(indexmember))
                    Catch ex As AccessViolationException

                        MsgBox("No tienes permisos para añadir el objeto " & MemberDN & " " & ex.Message)
                        logMessage &= vbCrLf & "Error: al eliminar los miembros del grupo para introducir los nuevos " & ex.Message
                        ErrorContainer = True
                        Call SelectMembers()
                    Catch ex As FieldAccessException

                        MsgBox("No tienes permisos para añadir el objeto " & MemberDN & " " & ex.Message)
                        logMessage &= vbCrLf & "Error: al eliminar los miembros del grupo para introducir los nuevos " & ex.Message
                        ErrorContainer = True
                        Call SelectMembers()
                    Catch ex As MemberAccessException

                        MsgBox("No tienes permisos para añadir el objeto " & MemberDN & " " & ex.Message)
                        logMessage &= vbCrLf & "Error: al eliminar los miembros del grupo para introducir los nuevos " & ex.Message
                        ErrorContainer = True
                        Call SelectMembers()
                    Catch ex As UnauthorizedAccessException

                        MsgBox("No tienes permisos para añadir el objeto " & MemberDN & " " & ex.Message)
                        logMessage &= vbCrLf & "Error: al eliminar los miembros del grupo para introducir los nuevos " & ex.Message
                        ErrorContainer = True
                        Call SelectMembers()
                    Catch ex As Exception When MemberDN = ""

                        MsgBox("Error al introducir un miembro al grupo, no se puede introducir un dato vacio " & ex.Message)
                        logMessage &= vbCrLf & "Error: al introducir un miembro al grupo, no se puede introducir un dato vacio " & ex.Message
                        ErrorContainer = True
                        Call SelectMembers()
                    Catch ex As Exception

                        MsgBox("Error al introducir el miembro " & MemberDN & " al grupo " & ex.Message)
                        logMessage = logMessage & vbCrLf & "Error: al introducir el miembro " & MemberDN & " al grupo " & ex.Message
                        ErrorContainer = True
                        Call SelectMembers()
                    End Try
                Next indexmember
                ' Cleared even after failed inserts. The list view is not compared with what
                ' actually reached the directory.
                memberchange = False
            End If

            ' The group's own memberships are rebuilt from GroupsListView. It is taken out of
            ' every group it belongs to except the one matching primaryGroupDN, then added to the
            ' member list of each group shown.
            If memberofchange Then
                logMessage &= vbCrLf & "cambios en los grupos de los que es miembro el grupo"

                'En la lista grupos de los que es miembro grupo lo primero que tenemos que hacer es ver cual es el que se considera
                'miembro principal y eliminar el resto de la lista de grupos de los que es miembro para posteriormente insertar en esta
                'lista los grupos que figuran en la lista de los miembros

                'La primera acción que debemos realizar es obtener el grupo principal del grupo
                Dim primaryGroupID As String = groupClass.GetGroupPropertyRefresh(Grupo, "primaryGroupID")
                Dim primaryGroupDN As String = ""
                ' When primaryGroupID comes back empty, UserClass.GetPrimaryGroup is skipped and
                ' primaryGroupDN keeps its initial value for the comparison below.
                If primaryGroupID <> "" Then primaryGroupDN = UserClass.GetPrimaryGroup(primaryGroupID, Grupo)
                Dim Listtoremove As List(Of String) = groupClass.GetGroupGroups(Grupo)

                ' The whole removal loop shares one Try. The first failing RemoveMemberOfGroup
                ' stops it, and the remaining groups keep this group as a member, but the inserts
                ' below still run.
                Try

                    'Elimino todos los grupos de los que es miembro el grupo que no sea el grupo principal
                    If Listtoremove.Count > 0 Then
                        For indexmemberof = 0 To Listtoremove.Count - 1
                            If Not Listtoremove(indexmemberof) = primaryGroupDN Then
                                ' The text returned by GetGroupGroups is compared exactly with
                                ' primaryGroupDN, so the primary group is kept only when the two
                                ' strings are identical.
                                groupClass.RemoveMemberOfGroup(Grupo, Listtoremove.Item(indexmemberof))
                            End If
                        Next
                    End If

                Catch ex As AccessViolationException

                    MsgBox("No tienes permisos para eliminar los grupos de los que es miembro el grupo " & ex.Message)
                    logMessage &= vbCrLf & "Error: al eliminar los grupos de los que es miembro el grupo para posteriormente insertar los nuevos" & ex.Message
                    ErrorContainer = True
                    Call SelectMemberOf()

                Catch ex As FieldAccessException

                    MsgBox("No tienes permisos para eliminar los grupos de los que es miembro el grupo " & ex.Message)
                    logMessage &= vbCrLf & "Error: al eliminar los grupos de los que es miembro el grupo para posteriormente insertar los nuevos" & ex.Message
                    ErrorContainer = True
                    Call SelectMemberOf()

                Catch ex As MemberAccessException

                    MsgBox("No tienes permisos para eliminar los grupos de los que es miembro el grupo " & ex.Message)
                    logMessage &= vbCrLf & "Error: al eliminar los grupos de los que es miembro el grupo para posteriormente insertar los nuevos" & ex.Message
                    ErrorContainer = True
                    Call SelectMemberOf()

                Catch ex As UnauthorizedAccessException

                    MsgBox("No tienes permisos para eliminar los grupos de los que es miembro el grupo " & ex.Message)
                    logMessage &= vbCrLf & "Error: al eliminar los grupos de los que es miembro el grupo para posteriormente insertar los nuevos" & ex.Message
                    ErrorContainer = True
                    Call SelectMemberOf()
                Catch ex As Exception

                    MsgBox("Error al eliminar los grupos de los que es miembro el grupo para posteriormente insertar los nuevos" & ex.Message)
                    logMessage &= vbCrLf & "Error: al eliminar los grupos de los que es miembro el grupo para posteriormente insertar los nuevos" & ex.Message
                    ErrorContainer = True
                    Call SelectMemberOf()
                End Try

                'Ahora tenemos que añadir el grupo a la lista de miembros de cada grupo
                For indexaddlist = 0 To GroupsListView.Items.Count - 1
                    ' The first column of each row gives a group name. That group's member
                    ' attribute is the one changed, so this group becomes its member.
                    Dim groupname As String = GroupsListView.Items.Item(indexaddlist).SubItems(0).Text

                    ' The target group's current member count becomes the insert position, so this
                    ' group is appended after the existing members. For a group with five members
                    ' the position passed is "5".
                    Dim listamiembrosgroupname As List(Of String) = groupClass.GetGroupMembers(groupname)

                    Try
                        ' The group's DN is read again with GetGroupPropertyRefresh on every pass
                        ' instead of being taken from DNOU. Because the read is inside the Try, a
                        ' failure is reported like a failed insert.
                        groupClass.SetGroupPropertyInsert(groupname, "member", groupClass.GetGroupPropertyRefresh(Grupo, "distinguishedName"), CStr(listamiembrosgroupname.Count))

                    Catch ex As AccessViolationException

                        MsgBox("Error al inertar en la lista de los grupos a los que pertenece el grupo, no tienes permisos para insertar" & groupname & " " & ex.Message)
                        logMessage &= vbCrLf & "Error: al inertar en la lista de los grupos a los que pertenece el grupo" & groupname & " " & ex.Message
                        ErrorContainer = True
                        Call SelectMemberOf()

                    Catch ex As FieldAccessException

                        MsgBox("Error al inertar en la lista de los grupos a los que pertenece el grupo, no tienes permisos para insertar" & groupname & " " & ex.Message)
                        logMessage &= vbCrLf & "Error: al inertar en la lista de los grupos a los que pertenece el grupo" & groupname & " " & ex.Message
                        ErrorContainer = True
                        Call SelectMemberOf()

                    Catch ex As MemberAccessException

                        MsgBox("Error al inertar en la lista de los grupos a los que pertenece el grupo, no tienes permisos para insertar" & groupname & " " & ex.Message)
                        logMessage &= vbCrLf & "Error: al inertar en la lista de los grupos a los que pertenece el grupo" & groupname & " " & ex.Message
                        ErrorContainer = True
                        Call SelectMemberOf()

                    Catch ex As UnauthorizedAccessException

                        MsgBox("Error al inertar en la lista de los grupos a los que pertenece el grupo, no tienes permisos para insertar" & groupname & " " & ex.Message)
                        logMessage &= vbCrLf & "Error: al inertar en la lista de los grupos a los que pertenece el grupo" & groupname & " " & ex.Message
                        ErrorContainer = True
                        Call SelectMemberOf()

                    Catch ex As Exception When groupname = ""

                        MsgBox("Error al inertar en la lista de los grupos a los que pertenece el grupo un grupo vacio" & ex.Message)
                        logMessage &= vbCrLf & "Error: al inertar en la lista de los grupos a los que pertenece el grupo un grupo vacio" & ex.Message
                        ErrorContainer = True
                        Call SelectMemberOf()

                    Catch ex As Exception

                        MsgBox("Error al insertar el grupo " & groupname & "en la lista de grupos de los que es miembro el grupo " & ex.Message)
                        logMessage = logMessage & vbCrLf & "Error: al insertar el grupo " & groupname & "en la lista de grupos de los que es miembro el grupo " & ex.Message
                        ErrorContainer = True
                        Call SelectMemberOf()

                    End Try

                Next
                ' Cleared even when some inserts or removals failed, as with the other sections.
                memberofchange = False
            End If


            ' Alias, display name and the incoming message size limit are written together under
            ' exchgeneralatr. The alias log line is added before the empty test, so clearing the
            ' alias is logged too.
            If exchgeneralatr Then

                logMessage = logMessage & vbCrLf & "nick para mail" & AliasTextBox.Text
                If AliasTextBox.Text <> "" Then
                    Try
                        groupClass.SetGroupProperty(Grupo, "mailNickName", AliasTextBox.Text)
                    Catch ex As Exception When AliasTextBox.Text = ""

                        MsgBox("No se puede asignar nick para el mail vacío " & ex.Message)
                        logMessage &= vbCrLf & "Error: No se puede asignar nick para el mail vacío " & ex.Message
                        ErrorContainer = True
                        Call SelectExchGene()
                    Catch ex As Exception

                        MsgBox("Error al asignar un nick para el mail " & ex.Message)
                        logMessage &= vbCrLf & "Error: al asignar un nick para el mail " & ex.Message

                        Call SelectExchGene()
                    End Try
                Else
                    ' An empty alias clears mailNickName instead of writing an empty value. The
                    ' clear has no inner Try, so its failure goes to the outer handler.
                    groupClass.ClearGroupProperty(Grupo, "mailNickName")
                End If


                If DisplayNameTextBox.Text <> "" Then
                    logMessage = logMessage & vbCrLf & "displayName" & DisplayNameTextBox.Text
                    Try
                        groupClass.SetGroupProperty(Grupo, "displayName", DisplayNameTextBox.Text)
                    Catch ex As Exception When AliasTextBox.Text = ""

                        MsgBox("No se puede asignar displayName vacío " & ex.Message)
                        logMessage &= vbCrLf & "Error: No se puede asignar displayName vacío " & ex.Message
                        ErrorContainer = True
                        Call SelectExchGene()
                    Catch ex As Exception

                        MsgBox("Error al asignar displayName " & ex.Message)
                        logMessage &= vbCrLf & "Error: al asignar displayName " & ex.Message
                        ErrorContainer = True
                        Call SelectExchGene()
                    End Try
                Else
                    ' The display name follows the same rule: a non-empty box is written, an empty
                    ' one clears displayName outside any inner Try.
                    groupClass.ClearGroupProperty(Grupo, "displayName")
                End If

                'Voy a hacer los cambios en la máxima y mínima capacidad de los mensajes de salida e entrada

                If ReciveDefaultRadioButton.Checked Then
                    ' Only the two choices are handled: the default button, or the value in
                    ' ReciveKBTextBox.
                    logMessage &= vbCrLf & "Tamaño del mensaje que se puede recibir por defecto"
                    Try

                        ' -1 is the value this form passes to SetReceptionMessageSizeGroup when
                        ' ReciveDefaultRadioButton is checked.
                        MailClass.SetReceptionMessageSizeGroup(Grupo, -1)
                    Catch ex As Exception

                        MsgBox("Error al establecer como tamaño de mensaje que puede recibir el grupo como tamaño por defecto " & ex.Message)
                        logMessage &= vbCrLf & "Error: al establecer como tamaño de mensaje que puede recibir el grupo como tamaño por defecto " & ex.Message
                        ErrorContainer = True
                        Call SelectExchGene()
                    End Try

                Else
                    ' An empty size box is refused with a MsgBox only. Nothing is logged, no
                    ' Select routine is called and no size is written.
                    If ReciveKBTextBox.Text = "" Then
                        MsgBox("Falta el tamaño máximo de mensajes de entrada")
                        ErrorContainer = True
                    Else
                        logMessage = logMessage & vbCrLf & "Tamaño del mensaje que se puede recibir: " & ReciveKBTextBox.Text
                        Try

                            ' CInt converts the text, so "2048" is sent as 2048. Text that is not
                            ' a number, or is too large for Integer, makes CInt throw, and the
                            ' general catch below reports it.
                            MailClass.SetReceptionMessageSizeGroup(Grupo, CInt(ReciveKBTextBox.Text))
                        Catch ex As Exception When ReciveKBTextBox.Text = ""

                            MsgBox("Error al establecer el tamaño del mensaje que puede recibir, no se puede asignar vacío " & ex.Message)
                            logMessage &= vbCrLf & "Error: al establecer el tamaño del mensaje que puede recibir, no se puede asignar vacío " & ex.Message
                            ErrorContainer = True
                            Call SelectExchGene()
                        Catch ex As Exception

                            MsgBox("Error al establecer el tamaño del mensaje que puede recibir " & ex.Message)
                            logMessage &= vbCrLf & "Error: al establecer el tamaño del mensaje que puede recibir " & ex.Message
                            ErrorContainer = True
                            Call SelectExchGene()
                        End Try
                    End If
                End If
                ' Cleared whatever the outcome of the size write.
                exchgeneralatr = False
            End If
            If exchgeneralres Then
                ' Sender restrictions follow. The authenticated-only flag is written first on
                ' every pass through this section, then at most one branch runs, tested in this
                ' order: FromEveryone, ElToRemove, OnlyFrom, Exceptfrom.
                logMessage &= vbCrLf & "Cambios en los destinatarios a los que está permitido enviarles mensajes" & vbCrLf &
                                       "y los emisores de los que está permitido recibir mensajes"
                'El primer tema es controlar lo referente aquellos grupos a los que se le pueda enviar y recibir mensajes

                'Necesito comprobar si la opción de permitir recepción solo de usuarios autentificados ha cambiado
                Try
                    ' Written from the checkbox state each time the section runs, whether or not
                    ' that box was changed.
                    MailClass.SetMailRequireAuthToSendToGroup(Grupo, AuthentifiedOnlyCheckBox.Checked)
                Catch ex As Exception
                    MsgBox("Error al establecer que solo se puedan recibir mensajes de destinatarios autenticados " & ex.Message)
                    logMessage &= vbCrLf & "Error: al establecer que solo se puedan recibir mensajes de destinatarios autenticados " & ex.Message
                    ErrorContainer = True
                    Call SelectExchGene()
                End Try
                Dim OrigList As Object

                ' Only one attribute is cleared per click. authOrig is tested first, and
                ' unauthOrig is looked at only when authOrig comes back Nothing, so if both hold
                ' values the unauthOrig list stays until a later click.
                If FromEveryoneRadioButton.Checked Then
                    logMessage &= vbCrLf & "Permitir el envío a cualquiera y recibir de cualquiera"
                    'Obtenemos las dos listas que se han podido seleccionar
                    'Primero seleccionamos aquella con la que no se va a poder admitir recibir ningún mensaje
                    OrigList = groupClass.GetGroupPropertyObject(Grupo, "authOrig")
                    If OrigList IsNot Nothing Then
                        Try
                            groupClass.ClearGroupProperty(Grupo, "authOrig")
                        Catch excep As Exception
                            MsgBox("Error al eliminar usuarios autorizados para recibir solo de ellos mensajes al permitir recibir de cualquiera, con el usuario " & excep.Message)
                            logMessage &= vbCrLf & "Error: al eliminar usuarios autorizados para recibir solo de ellos mensajes al permitir recibir de cualquiera, con el usuario " & excep.Message
                            ErrorContainer = True
                            Call SelectExchGene()
                        End Try
                    Else
                        OrigList = groupClass.GetGroupPropertyObject(Grupo, "unauthOrig")

                        If OrigList IsNot Nothing Then
                            Try
                                groupClass.ClearGroupProperty(Grupo, "unauthOrig")
                            Catch excep As Exception
                                MsgBox("Error al eliminar usuarios no autorizados para recibir de ellos mensajes al permitir recibir de cualquiera, con el usuario " & excep.Message)
                                logMessage &= vbCrLf & "Error: al eliminar usuarios no autorizados para recibir de ellos mensajes al permitir recibir de cualquiera, con el usuario " & excep.Message
                                ErrorContainer = True
                                Call SelectExchGene()
                            End Try
                        End If

                    End If


                ElseIf ElToRemove Then
                    ' ElToRemove is tested before the OnlyFrom and Exceptfrom buttons, so when it
                    ' is set the adding loops below do not run in this click.
                    logMessage &= vbCrLf & "permitir recepción de y envío a:"

                    ' Each element of elementsToRemove is logged, then removed from whichever list
                    ' the unauthOrig test picks for it.
                    For indexOU = 0 To elementsToRemove.Count - 1

                        logMessage &= vbCrLf & elementsToRemove.Item(indexOU)

                        ' unauthOrig is read again for each element, so the choice between the
                        ' unauth and the auth removal follows the attribute as it stands after the
                        ' previous removal.
                        OrigList = groupClass.GetGroupPropertyObject(Grupo, "unauthOrig")

                        If OrigList IsNot Nothing Then
                            Try
                                MailClass.RemoveOrigUnauthGroup(Grupo, elementsToRemove.Item(indexOU))
                            Catch ex As Exception When elementsToRemove.Item(indexOU) = ""
                                MsgBox("Error al eliminar usuarios autorizados para recibir solo de ellos mensajes al permitir recibir de cualquiera, el usuario no puede ser vacio " & ex.Message)
                                logMessage &= vbCrLf & "Error: al eliminar usuarios autorizados para recibir solo de ellos mensajes al permitir recibir de cualquiera, el usuario no puede ser vacio " & ex.Message
                                ErrorContainer = True
                                Call SelectExchGene()
                            Catch excep As Exception
                                MsgBox("Error al eliminar usuarios autorizados para recibir solo de ellos mensajes al permitir recibir de cualquiera, con el usuario " & elementsToRemove.Item(indexOU) & excep.Message)
                                logMessage &= vbCrLf & "Error: al eliminar usuarios autorizados para recibir solo de ellos mensajes al permitir recibir de cualquiera, con el usuario " & elementsToRemove.Item(indexOU) & excep.Message
                                ErrorContainer = True
                                Call SelectExchGene()
                            End Try
                        Else
                            Try
                                MailClass.RemoveOrigAuthGroup(Grupo, elementsToRemove.Item(indexOU))
                            Catch ex As Exception When elementsToRemove.Item(indexOU) = ""
                                MsgBox("Error al eliminar usuarios autorizados para recibir solo de ellos mensajes al permitir recibir de cualquiera, el usuario no puede ser vacio " & ex.Message)
                                logMessage &= vbCrLf & "Error: al eliminar usuarios autorizados para recibir solo de ellos mensajes al permitir recibir de cualquiera, el usuario no puede ser vacio " & ex.Message
                                ErrorContainer = True
                                Call SelectExchGene()
                            Catch excep As Exception
                                MsgBox("Error al eliminar usuarios autorizados para recibir solo de ellos mensajes al permitir recibir de cualquiera, con el usuario " & elementsToRemove.Item(indexOU) & excep.Message)
                                logMessage &= vbCrLf & "Error: al eliminar usuarios autorizados para recibir solo de ellos mensajes al permitir recibir de cualquiera, con el usuario " & elementsToRemove.Item(indexOU) & excep.Message
                                ErrorContainer = True
                                Call SelectExchGene()
                            End Try
                        End If

                    Next indexOU

                ElseIf OnlyFromRadioButton.Checked Then
                    ' For example, with users X and Y listed: if IsInOrigUnauthGroup finds X,
                    ' ChangeOrigAuthGroup is called once. Then each of X and Y that
                    ' IsInOrigAuthGroup does not already find is added with AddOrigAuthGroup.
                    logMessage &= vbCrLf & "permitir mensajes solo de:"
                    'Voy a intentar optimizar y solo voya a recorrer los elementos de la lista solo si es necesario
                    If UsersListView.Items.Count = 0 Then
                        ' With an empty user list the radio buttons are switched to FromEveryone.
                        ' The loops that follow then run zero times, so no sender list is written
                        ' in this click.
                        OnlyFromRadioButton.Checked = False
                        FromEveryoneRadioButton.Checked = True
                        ExceptfromRadioButton.Checked = False
                    End If

                    Dim noRecibir As Boolean = False

                    For indexU = 0 To UsersListView.Items.Count - 1
                        If MailClass.IsInOrigUnauthGroup(Grupo, UsersListView.Items(indexU).Text) Then
                            noRecibir = True
                        End If
                    Next indexU

                    If noRecibir Then
                        ' ChangeOrigAuthGroup sits outside any inner Try, so a failure here goes
                        ' to the outer handler, which ends the application.
                        MailClass.ChangeOrigAuthGroup(Grupo)
                    End If


                    ' Users already found by IsInOrigAuthGroup are skipped, so only the missing
                    ' ones are added. Unlike the Exceptfrom loop, this loop logs nothing per user.
                    For indexU = 0 To UsersListView.Items.Count - 1
                        'comprobar que el usuario está en authenticated

                        If Not MailClass.IsInOrigAuthGroup(Grupo, UsersListView.Items.Item(indexU).Text) Then
                            'Añadir el usuario a la lista

                            Try
                                MailClass.AddOrigAuthGroup(Grupo, UsersListView.Items.Item(indexU).Text)
                            Catch ex As Exception When UsersListView.Items.Item(indexU).Text = ""
                                MsgBox("Error al añadir usuarios autorizados para recibir solo de ellos mensajes al permitir recibir de cualquiera, el usuario no puede ser vacio " & ex.Message)
                                logMessage &= vbCrLf & "Error: al añadir usuarios autorizados para recibir solo de ellos mensajes al permitir recibir de cualquiera, el usuario no puede ser vacio " & ex.Message
                                ErrorContainer = True
                                Call SelectExchGene()
                            Catch excep As Exception
                                MsgBox("Error al añadir usuarios autorizados para recibir solo de ellos mensajes al permitir recibir de cualquiera, con el usuario " & UsersListView.Items.Item(indexU).Text & excep.Message)
                                logMessage &= vbCrLf & "Error: al añadir usuarios autorizados para recibir solo de ellos mensajes al permitir recibir de cualquiera, con el usuario " & UsersListView.Items.Item(indexU).Text & excep.Message
                                ErrorContainer = True
                                Call SelectExchGene()
                            End Try
                        End If
                    Next
                ElseIf ExceptfromRadioButton.Checked Then

                    ' The same empty-list fallback as in the OnlyFrom branch, run here before the
                    ' branch's log line.
                    If UsersListView.Items.Count = 0 Then
                        OnlyFromRadioButton.Checked = False
                        FromEveryoneRadioButton.Checked = True
                        ExceptfromRadioButton.Checked = False
                    End If
                    logMessage &= vbCrLf & "permitir recepción de mensajes de cualquiera excepto de:"

                    Dim noRecibir As Boolean = False

                    For indexU = 0 To UsersListView.Items.Count - 1
                        ' Mirror of the OnlyFrom check. A listed user already found by
                        ' IsInOrigAuthGroup leads to one ChangeOrigAuthGroup call before the
                        ' additions to the unauth list, and that call also has no inner Try.
                        If MailClass.IsInOrigAuthGroup(Grupo, UsersListView.Items(indexU).Text) Then
                            noRecibir = True
                        End If
                    Next indexU

                    If noRecibir Then
                        MailClass.ChangeOrigAuthGroup(Grupo)
                    End If

                    ' Each listed user is logged, then added with AddOrigUnauthGroup only when
                    ' IsInOrigUnauthGroup does not already find it.
                    For indexU = 0 To UsersListView.Items.Count - 1
                        'comprobar que el usuario está en no autorizados

                        logMessage &= vbCrLf & UsersListView.Items(indexU).Text
                        If Not MailClass.IsInOrigUnauthGroup(Grupo, UsersListView.Items(indexU).Text) Then
                            'Añadir el usuario a la lista
                            Try
                                MailClass.AddOrigUnauthGroup(Grupo, UsersListView.Items.Item(indexU).Text)

                            Catch ex As Exception When UsersListView.Items.Item(indexU).Text = ""
                                MsgBox("Error al añadir usuarios no  autorizados para recibir de ellos mensajes al permitir recibir de cualquiera, el usuario no puede ser vacio " & ex.Message)
                                logMessage &= vbCrLf & "Error: al añadir usuarios no  autorizados para recibir de ellos mensajes al permitir recibir de cualquiera, el usuario no puede ser vacio " & ex.Message
                                ErrorContainer = True
                                Call SelectExchGene()

                            Catch excep As Exception

                                MsgBox("Error al añadir usuarios no autorizados para recibir de ellos mensajes al permitir recibir de cualquiera, con el usuario " & UsersListView.Items.Item(indexU).Text & excep.Message)
                                logMessage &= vbCrLf & "Error: al añadir usuarios no autorizados para recibir de ellos mensajes al permitir recibir de cualquiera, con el usuario " & UsersListView.Items.Item(indexU).Text & excep.Message
                                ErrorContainer = True
                                Call SelectExchGene()
                            End Try
                        End If
                    Next

                End If
                ' Cleared here, and again among the resets at the end of the normal path.
                exchgeneralres = False
            End If


            ' proxyAddresses is rebuilt. The current values are copied, the attribute is cleared,
            ' the non-smtp values from the copy go back at positions 0, 1 and so on, and the smtp
            ' addresses are then written from emailListView after them.
            If emaillistchange Then
                'Lo primero que se hace es un ClearProperty de esta propiedad
                logMessage &= vbCrLf & "Cambios en la lista de direcciones de mail exchange"
                Dim index = 0
                ' The copy has to be taken before the clear below, since it is the only source for
                ' the non-smtp values. If GetGroupPropertyArray returns Nothing, the List
                ' constructor throws and the outer handler ends the application.
                Dim emailaddress As New List(Of Object)(CType(groupClass.GetGroupPropertyArray(Grupo, "proxyAddresses"), Object()))
                Try
                    ' If the clear fails, the inserts below still run against whatever values are
                    ' left in place.
                    groupClass.ClearGroupProperty(Grupo, "proxyAddresses")
                Catch excep As Exception

                    MsgBox("Error al eliminar las cuentas de correo del grupo para agregar las nuevas " & excep.Message)
                    logMessage &= vbCrLf & "Error: al eliminar las cuentas de correo del grupo para agregar las nuevas " & excep.Message
                    ErrorContainer = True
                    Call SelectExchMail()
                End Try

                'Primero insertamos las strings no smtp
                For Emaillineindex = 0 To emailaddress.Count - 1
                    ' Split(":") takes the text before the first colon as the prefix. A value with
                    ' no colon keeps its whole text as the prefix and so counts as non-smtp. Only
                    ' the exact prefixes smtp and SMTP are left out here, and other casings are
                    ' reinserted.
                    Dim prevstring() As String = emailaddress(Emaillineindex).Split(":")
                    'Aparte de todos los elementos que han aparecido en la lista vamos a ver cual tiene un prefijo smtp
                    If prevstring(0) <> "smtp" And prevstring(0) <> "SMTP" Then
                        Try
                            groupClass.SetGroupPropertyInsert(Grupo, "proxyAddresses", emailaddress(Emaillineindex), CStr(index))
                        Catch ex As Exception When emailaddress(Emaillineindex) = ""
                            MsgBox("Error, El mail no smtp de la posición " & CStr(Emaillineindex) & "es un string vacio" & ex.Message)
                            logMessage &= vbCrLf & "Error: El mail no smtp de la posición " & CStr(Emaillineindex) & "es un string vacio" & ex.Message
                            ErrorContainer = True
                            Call SelectExchMail()
                        Catch ex As Exception
                            MsgBox("Error al insertar el mail no smtp de la posición " & CStr(Emaillineindex) & ex.Message)
                            logMessage &= vbCrLf & "Error: al insertar el mail no smtp de la posición " & CStr(Emaillineindex) & ex.Message
                            ErrorContainer = True
                            Call SelectExchMail()
                        End Try
                        ' index is advanced even when the insert failed, so the positions keep
                        ' counting the entries that were tried.
                        index = index + 1
                    End If
                Next Emaillineindex

                ' Refresh only repaints the control. The items and colours read below are not
                ' changed by it.
                emailListView.Refresh()

                ' ForeColor picks the prefix: MediumTurquoise items get SMTP:, and Black or any
                ' other colour gets smtp:. For example, a stored {"X:abc", "SMTP:a@b", "smtp:c@d"}
                ' with a@b turquoise and c@d black gives X:abc at 0, SMTP:a@b at 1 and smtp:c@d at
                ' 2.
                For EmaillistViewindex = 0 To emailListView.Items.Count - 1
                    If emailListView.Items.Item(EmaillistViewindex).ForeColor = System.Drawing.Color.MediumTurquoise Then
                        Try
                            groupClass.SetGroupPropertyInsert(Grupo, "proxyAddresses", "SMTP:" & emailListView.Items.Item(EmaillistViewindex).Text, CStr(index))

                        Catch ex As Exception When emailListView.Items.Item(EmaillistViewindex).Text = ""
                            MsgBox("Error, El mail smtp primario de la posición " & CStr(EmaillistViewindex) & "es un string vacio" & ex.Message)
                            logMessage &= vbCrLf & "Error: El mail smtp primario de la posición " & CStr(EmaillistViewindex) & "es un string vacio" & ex.Message
                            ErrorContainer = True
                            Call SelectExchMail()
                        Catch ex As Exception

                            MsgBox("Error al insertar el mail smtp primario de la posición " & CStr(EmaillistViewindex) & ex.Message)
                            logMessage &= vbCrLf & "Error: al insertar el mail smtp primario de la posición " & CStr(EmaillistViewindex) & ex.Message
                            ErrorContainer = True
                            Call SelectExchMail()
                        End Try

                        index = index + 1
                    ElseIf emailListView.Items.Item(EmaillistViewindex).ForeColor = System.Drawing.Color.Black Then
                        Try
                            groupClass.SetGroupPropertyInsert(Grupo, "proxyAddresses", "smtp:" & emailListView.Items.Item(EmaillistViewindex).Text, CStr(index))

                        Catch ex As Exception When emailListView.Items.Item(EmaillistViewindex).Text = ""
                            MsgBox("Error, El mail smtp de la posición " & CStr(EmaillistViewindex) & "es un string vacio" & ex.Message)
                            logMessage &= vbCrLf & "Error: El mail smtp de la posición " & CStr(EmaillistViewindex) & "es un string vacio" & ex.Message
                            ErrorContainer = True
                            Call SelectExchMail()
                        Catch ex As Exception

                            MsgBox("Error al insertar el mail smtp de la posición " & CStr(EmaillistViewindex) & ex.Message)
                            logMessage &= vbCrLf & "Error: al insertar el mail smtp de la posición " & CStr(EmaillistViewindex) & ex.Message
                            ErrorContainer = True
                            Call SelectExchMail()
                        End Try

                        index = index + 1
                    Else
                        Try
                            groupClass.SetGroupPropertyInsert(Grupo, "proxyAddresses", "smtp:" & emailListView.Items.Item(EmaillistViewindex).Text, CStr(index))

                        Catch ex As Exception When emailListView.Items.Item(EmaillistViewindex).Text = ""
                            MsgBox("Error, El mail smtp de la posición " & CStr(EmaillistViewindex) & "es un string vacio" & ex.Message)
                            logMessage &= vbCrLf & "Error: El mail smtp de la posición " & CStr(EmaillistViewindex) & "es un string vacio" & ex.Message
                            ErrorContainer = True
                            Call SelectExchMail()
                        Catch ex As Exception

                            MsgBox("Error al insertar el mail smtp de la posición " & CStr(EmaillistViewindex) & ex.Message)
                            logMessage &= vbCrLf & "Error: al insertar el mail smtp de la posición " & CStr(EmaillistViewindex) & ex.Message
                            ErrorContainer = True
                            Call SelectExchMail()
                        End Try
                        index = index + 1
                    End If

                Next EmaillistViewindex
                ' Cleared even when inserts failed. The copy taken above is not written back on
                ' error.
                emaillistchange = False

            End If

            'Guardar los cambios de la ventana Avanzada
            If exchAdvance Then
                ' Every advanced setting is written each time exchAdvance is set, whether or not
                ' its own control changed: printable name, expansion server, hide flag,
                ' out-of-office flag and the two report flags.
                If SimpleDisplayNameTextBox.Text <> "" Then
                    logMessage = logMessage & vbCrLf & "displayNamePrintable" & SimpleDisplayNameTextBox.Text
                    Try
                        groupClass.SetGroupProperty(Grupo, "displayNamePrintable", SimpleDisplayNameTextBox.Text)
                    Catch ex As Exception When SimpleDisplayNameTextBox.Text = ""
                        MsgBox("Error al establecer el displayName, no se puede insertar un nombre vacío " & ex.Message)
                        logMessage &= vbCrLf & "Error: al establecer el displayName, no se puede insertar un nombre vacío " & ex.Message
                        ErrorContainer = True
                        Call SelectExchAdvancedFeatures()
                    Catch ex As Exception

                        MsgBox("Error al establecer el displayName " & ex.Message)
                        logMessage &= vbCrLf & "Error: al establecer el displayName " & ex.Message
                        ErrorContainer = True
                        Call SelectExchAdvancedFeatures()
                    End Try

                Else
                    ' An empty printable name clears displayNamePrintable, outside any inner Try.
                    groupClass.ClearGroupProperty(Grupo, "displayNamePrintable")
                End If

                ' Index 0 in ServerComboBox clears the attribute. Any other item is passed through
                ' GenericClass.ServidorCN and the result is stored; ServidorCN is called once for
                ' the log line and once again for the write.
                If ServerComboBox.SelectedIndex = 0 Then
                    logMessage &= vbCrLf & "eliminar servidor exchange"
                    Try
                        groupClass.ClearGroupProperty(Grupo, "msExchExpansionServerName")

                    Catch ex As Exception

                        MsgBox("Error al eliminar el servidor Exchange asignado al grupo " & ex.Message)
                        logMessage &= vbCrLf & "Error: al eliminar el servidor Exchange asignado al grupo " & ex.Message
                        ErrorContainer = True
                        Call SelectExchAdvancedFeatures()
                    End Try

                Else
                    logMessage &= vbCrLf & "asignar servidor exchange:" & GenericClass.ServidorCN(CStr(ServerComboBox.SelectedItem))
                    Try
                        groupClass.SetGroupProperty(Grupo, "msExchExpansionServerName", GenericClass.ServidorCN(CStr(ServerComboBox.SelectedItem)))

                    Catch ex As Exception When SimpleDisplayNameTextBox.Text = ""
                        MsgBox("Error al asignar el servidor Exchange al grupo, no se puede insertar un servidor vacío " & ex.Message)
                        logMessage &= vbCrLf & "Error: al asignar el servidor Exchange al grupo, no se puede insertar un servidor vacío " & ex.Message
                        ErrorContainer = True
                        Call SelectExchAdvancedFeatures()
                    Catch ex As Exception

                        MsgBox("Error al asignar el servidor Exchange al grupo " & ex.Message)
                        logMessage &= vbCrLf & "Error: al asignar el servidor Exchange al grupo " & ex.Message
                        ErrorContainer = True
                        Call SelectExchAdvancedFeatures()
                    End Try

                End If


                logMessage &= vbCrLf & "Ocultar la dirección en las listas de correo"
                Try
                    ' HideEchCheckBox.Checked is written as a Boolean through
                    ' SetGroupPropertyBool, whether checked or not.
                    groupClass.SetGroupPropertyBool(Grupo, "msExchHideFromAddressLists", HideEchCheckBox.Checked)

                Catch ex As Exception

                    MsgBox(" Error al establecer que se oculte la dirección en las listas de correo " & ex.Message)
                    logMessage &= vbCrLf & "Error: al establecer que se oculte la dirección en las listas de correo " & ex.Message
                    ErrorContainer = True
                    Call SelectExchAdvancedFeatures()
                End Try

                logMessage &= vbCrLf & "Cambio en la opción fuera de la oficina"
                Try
                    ' oOFReplyToOriginator takes the Checked state of OutOfOfficeCheckBox as it
                    ' is.
                    groupClass.SetGroupPropertyBool(Grupo, "oOFReplyToOriginator", OutOfOfficeCheckBox.Checked)

                Catch ex As Exception

                    MsgBox(" Error al establecer no enviar copia del mensaje al creador del mismo " & ex.Message)
                    logMessage &= vbCrLf & "Error: al establecer no enviar copia del mensaje al creador del mismo " & ex.Message
                    ErrorContainer = True
                    Call SelectExchAdvancedFeatures()
                End Try

                ' DontReport writes False to both reportToOwner and reportToOriginator. Otherwise
                ' each attribute takes the Checked state of its own radio button, so with
                ' ReportOwnerRadioButton checked and ReportOriginatorRadioButton not, owner gets
                ' True and originator gets False.
                If DontReportRadioButton.Checked Then
                    logMessage &= vbCrLf & "No enviar copia del mensaje al dueño y el autor del mismo"
                    Try
                        groupClass.SetGroupPropertyBool(Grupo, "reportToOwner", False)
                    Catch ex As Exception

                        MsgBox(" Error al establecer no enviar copia del mensaje al dueño del mismo " & ex.Message)
                        logMessage &= vbCrLf & "Error: al establecer no enviar copia del mensaje al dueño del mismo " & ex.Message
                        ErrorContainer = True
                        Call SelectExchAdvancedFeatures()

                    End Try
                    Try
                        groupClass.SetGroupPropertyBool(Grupo, "reportToOriginator", False)
                    Catch ex As Exception
                        MsgBox(" Error al establecer no enviar copia del mensaje al autor del mismo " & ex.Message)
                        logMessage &= vbCrLf & "Error: al establecer no enviar copia del mensaje al autor del mismo " & ex.Message
                        ErrorContainer = True
                        Call SelectExchAdvancedFeatures()
                    End Try

                Else
                    logMessage &= vbCrLf & "Cambios en el envío de copia del mensaje al dueño y el autor del mismo"
                    Try
                        groupClass.SetGroupPropertyBool(Grupo, "reportToOwner", ReportOwnerRadioButton.Checked)
                    Catch ex As Exception
                        MsgBox(" Error al establecer el envío de la copia del mensaje al dueño del mismo " & ex.Message)
                        logMessage &= vbCrLf & "Error: al establecer el envío de la copia del mensaje al dueño del mismo " & ex.Message
                        ErrorContainer = True
                        Call SelectExchAdvancedFeatures()

                    End Try
                    Try
                        groupClass.SetGroupPropertyBool(Grupo, "reportToOriginator", ReportOriginatorRadioButton.Checked)
                    Catch ex As Exception
                        MsgBox(" Error al establecer el envío de la copia del mensaje al autor del mismo " & ex.Message)
                        logMessage &= vbCrLf & "Error: al establecer el envío de la copia del mensaje al autor del mismo " & ex.Message
                        ErrorContainer = True
                        Call SelectExchAdvancedFeatures()
                    End Try
                End If
                ' Cleared after all six advanced writes have been attempted.
                exchAdvance = False
            End If

            ' The manager section runs only when primera is False. While it is True,
            ' managedbychanged stays set, whereas usersadd, permisChange and usersremove are still
            ' cleared at the end.
            If Not primera Then

                If managedbychanged Then
                    If ManagerTextBox.Text = "" Then
                        'Hay que eliminar el usuario si no se ha puesto ninguno de los que hya disponibles
                        ' The former manager is read first, so its right to change the members can be
                        ' revoked below.
                        Dim formerManager As String = groupClass.GetGroupProperty(Grupo, "managedBy")
                        Try
                            groupClass.ClearGroupProperty(Grupo, "managedBy")
                        Catch ex As Exception

                            MsgBox("Error al eliminar el administrador del grupo " & ex.Message)
                            logMessage &= vbCrLf & "Error: al eliminar el administrador del grupo " & ex.Message
                            ErrorContainer = True
                            Call SelectManagedBy()

                        End Try
                        logMessage &= vbCrLf & "Eliminar el administrador del grupo"
                        If ChangelistCheckBox.Checked Then
                            ' GetUserlogonN runs outside the inner Try, so a failure there reaches
                            ' the outer handler. An empty userlogon is reported only if
                            ' SetManagerCanChangeMembershipList then throws.
                            Dim userlogon As String = UserClass.GetUserlogonN(formerManager)
                            Try
                                MailClass.SetManagerCanChangeMembershipList(userlogon, Grupo, False)
                            Catch ex As Exception When userlogon = ""
                                MsgBox("Error, no se ha encontrado el usuario introducido en el campo administrador del grupo " & ex.Message)
                                logMessage &= vbCrLf & "Error: no se ha encontrado el usuario introducido en el campo administrador del grupo " & ex.Message
                                ErrorContainer = True
                                Call SelectManagedBy()
                            Catch ex As Exception

                                MsgBox("Error al establecer que el administrador no pueda cambiar los miembros del grupo " & ex.Message)
                                logMessage &= vbCrLf & "Error: al establecer que el administrador no pueda cambiar los miembros del grupo " & ex.Message
                                ErrorContainer = True
                                Call SelectManagedBy()

                            End Try
                        End If
                    ElseIf ManagerTextBox.Text <> "" Then

                        logMessage &= vbCrLf & "Añadir el administrador del grupo:" & ManagerTextBox.Text
                        Try
                            ' ManagerTextBox.Text is stored in managedBy unchanged. GetUserlogonN
                            ' below turns the same text into the logon passed to
                            ' SetManagerCanChangeMembershipList.
                            groupClass.SetGroupProperty(Grupo, "managedBy", ManagerTextBox.Text)
                        Catch ex As Exception When ManagerTextBox.Text = ""
                            MsgBox("Error, el administrador del grupo no puede ser un campo vacío " & ex.Message)
                            logMessage &= vbCrLf & "Error: el administrador del grupo no puede ser un campo vacío " & ex.Message
                            ErrorContainer = True
                            Call SelectManagedBy()
                        Catch ex As Exception

                            MsgBox("Error al establecer el administrador del grupo " & ex.Message)
                            logMessage &= vbCrLf & "Error: al establecer el administrador del grupo " & ex.Message
                            ErrorContainer = True
                            Call SelectManagedBy()

                        End Try

                        ' With ChangelistCheckBox checked, the new manager is given the right to
                        ' change the member list; unchecked, the right is taken away. Either way
                        ' the right follows the box on every managedBy change.
                        If ChangelistCheckBox.Checked Then
                            logMessage &= vbCrLf & "Dar permisos al administrador para cambiar los miembros del grupo"
                            Dim userlogon As String = UserClass.GetUserlogonN(ManagerTextBox.Text)
                            Try
                                MailClass.SetManagerCanChangeMembershipList(userlogon, Grupo, True)
                            Catch ex As Exception When userlogon = ""
                                MsgBox("Error, no se ha encontrado el usuario introducido en el campo administrador del grupo " & ex.Message)
                                logMessage &= vbCrLf & "Error: no se ha encontrado el usuario introducido en el campo administrador del grupo " & ex.Message
                                ErrorContainer = True
                                Call SelectManagedBy()
                            Catch ex As Exception

                                MsgBox("Error al establecer que el administrador pueda cambiar los miembros del grupo " & ex.Message)
                                logMessage &= vbCrLf & "Error: al establecer que el administrador pueda cambiar los miembros del grupo " & ex.Message
                                ErrorContainer = True
                                Call SelectManagedBy()
                            End Try
                        Else
                            logMessage &= vbCrLf & "Quitar los permisos al administrador para cambiar los miembros del grupo"
                            Dim userlogon As String = UserClass.GetUserlogonN(ManagerTextBox.Text)
                            Try
                                MailClass.SetManagerCanChangeMembershipList(userlogon, Grupo, False)
                            Catch ex As Exception When userlogon = ""
                                MsgBox("Error, no se ha encontrado el usuario introducido en el campo administrador del grupo " & ex.Message)
                                logMessage &= vbCrLf & "Error: no se ha encontrado el usuario introducido en el campo administrador del grupo " & ex.Message
                                ErrorContainer = True
                                Call SelectManagedBy()
                            Catch ex As Exception

                                MsgBox("Error al establecer que el administrador no pueda cambiar los miembros del grupo " & ex.Message)
                                logMessage &= vbCrLf & "Error: al establecer que el administrador no pueda cambiar los miembros del grupo " & ex.Message
                                ErrorContainer = True
                                Call SelectManagedBy()
                            End Try
                        End If
                    End If

                    ' Cleared only inside the primera test, unlike the security flags.
                    managedbychanged = False
                End If

            End If

            If Not primera Then

                ' usernamechange records the user most recently given permissions by the usersadd
                ' loop, and the permisChange loop skips that one user. Only the last such user is
                ' held, since each match overwrites it.
                Dim usernamechange As String = ""
                'Hacer los cambios en los permisos del objeto en Seguridad y en usuarioscon permisos 
                If usersadd Then

                    ' The DACL names are read once, before any ACE is added, so users added in
                    ' this loop do not change the check for later rows.
                    Dim daclmembersusers As IList(Of String) = MailClass.GetDaclNamesNT(Grupo)
                    logMessage &= vbCrLf & "Dar permisos respecto al grupo a:"

                    'Necesito saber que nombres están asignados a permisos en el DACL


                    For indexusers = 0 To UsersGroupsListView.Items.Count - 1

                        ' permisodeny becomes True when the row's name exactly equals any DACL
                        ' name. Only users not yet in the DACL get permissions here; those already
                        ' there are left to the permisChange section.
                        Dim permisodeny As Boolean = False
                        For indexdacl = 0 To daclmembersusers.Count - 1

                            If daclmembersusers(indexdacl) = UsersGroupsListView.Items(indexusers).Text Then
                                permisodeny = True
                            End If

                        Next


                        If Not permisodeny Then
                            For indexP = 0 To TodosPermisos.Count - 1
                                If TodosPermisos.Item(indexP).usuario = UsersGroupsListView.Items(indexusers).Text Then
                                    'si el valor es false no tiene permisos especiales
                                    logMessage = logMessage & vbCrLf & UsersGroupsListView.Items(indexusers).Text

                                    ' The ten slots 0 to 9 map by position to the rows of
                                    ' PermisListView, whose first column gives the permission
                                    ' name. PermisListView therefore needs at least ten rows, in
                                    ' the same order as perms. When a slot has both allow and deny
                                    ' set, only Allow is added, because deny is tested in the
                                    ' ElseIf.
                                    For indexP1 = 0 To 9

                                        If TodosPermisos.Item(indexP).perms(indexP1).allow Then
                                            Try
                                                ' DNOU is the DN read at the start, or the one read
                                                ' again after a successful rename.
                                                MailClass.AddAceToDaclNT(UsersGroupsListView.Items(indexusers).Text, DNOU, PermisListView.Items(indexP1).SubItems(0).Text, "Allow")

                                            Catch ex As Exception
                                                MsgBox("Error al asignar permisos para el grupo a " & UsersGroupsListView.Items(indexusers).Text & ex.Message)
                                                logMessage = logMessage & vbCrLf & "Error: al asignar permisos para el grupo a " & UsersGroupsListView.Items(indexusers).Text & ex.Message
                                                ErrorContainer = True
                                                Call SelectSecurity()
                                            End Try

                                        ElseIf TodosPermisos.Item(indexP).perms(indexP1).deny Then
                                            Try
                                                MailClass.AddAceToDaclNT(UsersGroupsListView.Items(indexusers).Text, DNOU, PermisListView.Items(indexP1).SubItems(0).Text, "deny")

                                            Catch ex As Exception
                                                MsgBox("Error al asignar permisos para el grupo a " & UsersGroupsListView.Items(indexusers).Text & ex.Message)
                                                logMessage = logMessage & vbCrLf & "Error: al asignar permisos para el grupo a " & UsersGroupsListView.Items(indexusers).Text & ex.Message
                                                ErrorContainer = True
                                                Call SelectSecurity()
                                            End Try

                                        End If
                                    Next
                                    usernamechange = TodosPermisos.Item(indexP).usuario
                                End If
                            Next
                        End If
                    Next
                End If


                If permisChange Then
                    logMessage &= vbCrLf & "Modificar permisos respecto al grupo a:"

                    ' The DACL names are read again here, so users given ACEs by the usersadd
                    ' section above are now found.
                    Dim daclmembersusers As IList(Of String) = MailClass.GetDaclNamesNT(Grupo)
                    Dim precense As Boolean = False
                    'Necesito saber que nombres están asignados a permisos en el DACL
                    Dim permissonAvailable As Boolean() = {False, False}
                    For indexusers = 0 To UsersGroupsListView.Items.Count - 1

                        For indexdacl = 0 To daclmembersusers.Count - 1

                            If daclmembersusers(indexdacl) = UsersGroupsListView.Items(indexusers).Text Then
                                precense = True
                            End If

                        Next

                        If precense Then
                            'Necesito el control de que para poder obtener el dn del objeto necesito llamar a la funcion GenericClass.GetDN(UsersGroupsListView.Items(indexusers).Text)
                            For indexsearch = 0 To TodosPermisos.Count - 1

                                If Not usernamechange = UsersGroupsListView.Items(indexusers).Text Then
                                    If (TodosPermisos.Item(indexsearch).usuario = UsersGroupsListView.Items(indexusers).Text) And (TodosPermisos.Item(indexsearch).modificado = True) Then
                                        'si el valor es false no tiene permisos especiales
                                        For indexp1 = 0 To 9
                                            'Necesito comprobar que el permiso no está ya asignado ya que en ese caso al insertarlo
                                            'me dara un error de que el permiso ya está asignado
                                            'Asignar los permisos que se hayan escogido en allow y quitar los que se hayan quitado de allow
                                            'Primero voy a comprobar si el permiso es allow
                                            Dim arraypermisallowdeny As Boolean() = MailClass.GetAcePermissionNT(UsersGroupsListView.Items(indexusers).Text, DNOU, PermisListView.Items(indexp1).SubItems(0).Text)
                                            ' arraypermisallowdeny holds what GetAcePermissionNT
                                            ' reports: element 0 is tested as allow and element 1
                                            ' as deny. An ACE is added or removed only when the
                                            ' wanted state differs, so ACEs already present are
                                            ' not inserted again. For example, a result of {True,
                                            ' False} with allow unchecked removes the Allow ACE.
                                            If TodosPermisos.Item(indexsearch).perms(indexp1).allow Then 'Con esto se controla si ha sido checkeado
                                                'El permiso es de allow
                                                'ahora se comprueba el array recibido de la función COM que nos proporciona datos
                                                If Not arraypermisallowdeny(0) Then 'Entonces es false y el permiso no esta otorgado
                                                    logMessage &= vbCrLf & "Añadir permisos respecto al grupo a:" & UsersGroupsListView.Items(indexusers).Text
                                                    Try
                                                        MailClass.AddAceToDaclNT(UsersGroupsListView.Items(indexusers).Text, DNOU, PermisListView.Items(indexp1).SubItems(0).Text, "Allow")
                                                    Catch ex As Exception
                                                        MsgBox("Error al asignar permisos para el grupo a " & UsersGroupsListView.Items(indexusers).Text & ex.Message)
                                                        logMessage &= vbCrLf & "Error: al asignar permisos para el grupo a " & UsersGroupsListView.Items(indexusers).Text & ex.Message
                                                        ErrorContainer = True
                                                        Call SelectSecurity()
                                                    End Try
                                                End If

                                            ElseIf Not TodosPermisos.Item(indexsearch).perms(indexp1).allow Then

                                                If arraypermisallowdeny(0) Then 'Entonces es true y el permiso está otorgado
                                                    logMessage &= vbCrLf & "Quitar permisos respecto al grupo a:" & UsersGroupsListView.Items(indexusers).Text
                                                    Try
                                                        MailClass.RemoveAceFromDaclNT(UsersGroupsListView.Items(indexusers).Text, DNOU, PermisListView.Items(indexp1).SubItems(0).Text, "Allow")
                                                    Catch ex As Exception
                                                        MsgBox("Error al quitar permisos para el grupo a " & UsersGroupsListView.Items(indexusers).Text & ex.Message)
                                                        logMessage &= vbCrLf & "Error: al quitar permisos para el grupo a " & UsersGroupsListView.Items(indexusers).Text & ex.Message
                                                        ErrorContainer = True
                                                        Call SelectSecurity()
                                                    End Try
                                                End If
                                            End If

                                            ' The deny side is handled independently of allow, so
                                            ' a slot with both boxes set ends up with both an
                                            ' Allow and a deny ACE.
                                            If TodosPermisos.Item(indexsearch).perms(indexp1).deny Then
                                                If Not arraypermisallowdeny(1) Then 'Entonces es false y el permiso no esta denegado
                                                    logMessage &= vbCrLf & "Añadir permisos respecto al grupo a:" & UsersGroupsListView.Items(indexusers).Text
                                                    Try
                                                        MailClass.AddAceToDaclNT(UsersGroupsListView.Items(indexusers).Text, DNOU, PermisListView.Items(indexp1).SubItems(0).Text, "deny")
                                                    Catch ex As Exception
                                                        MsgBox("Error al asignar permisos para el grupo a " & UsersGroupsListView.Items(indexusers).Text & ex.Message)
                                                        logMessage &= vbCrLf & "Error: al asignar permisos para el grupo a " & UsersGroupsListView.Items(indexusers).Text & ex.Message
                                                        ErrorContainer = True
                                                        Call SelectSecurity()
                                                    End Try
                                                End If

                                            ElseIf Not TodosPermisos.Item(indexsearch).perms(indexp1).deny Then

                                                If arraypermisallowdeny(1) Then 'Entonces es true y el permiso está denegado
                                                    logMessage &= vbCrLf & "Quitar permisos respecto al grupo a:" & UsersGroupsListView.Items(indexusers).Text
                                                    Try
                                                        MailClass.RemoveAceFromDaclNT(UsersGroupsListView.Items(indexusers).Text, DNOU, PermisListView.Items(indexp1).SubItems(0).Text, "deny")
                                                    Catch ex As Exception
                                                        MsgBox("Error al quitar permisos para el grupo a " & UsersGroupsListView.Items(indexusers).Text & ex.Message)
                                                        logMessage &= vbCrLf & "Error: al quitar permisos para el grupo a " & UsersGroupsListView.Items(indexusers).Text & ex.Message
                                                        ErrorContainer = True
                                                        Call SelectSecurity()
                                                    End Try
                                                End If
                                            End If
                                        Next
                                        Dim permisos As New Permissions
                                        permisos.usuario = TodosPermisos.Item(indexsearch).usuario
                                        permisos.modificado = False
                                        permisos.perms = TodosPermisos.Item(indexsearch).perms

                                        TodosPermisos.RemoveAt(indexsearch)
                                        TodosPermisos.Add(permisos)


                                    End If
                                End If
                            Next
                        End If

                    Next


                End If

                If usersremove Then
                    Dim daclmembersusers As IList(Of String) = MailClass.GetDaclNamesNT(Grupo)
                    Dim indexuserName As Integer
                    logMessage &= vbCrLf & "Quitar todos los permisos respecto al grupo a:"
                    For indexusers = 0 To UsersToRemove.Count - 1


                        Dim precense As Boolean = False
                        'Necesito saber que nombres están asignados a permisos en el DACL
                        For indexdacl = 0 To daclmembersusers.Count - 1
                            ' The match uses Contains, so a DACL name such as DOM\ana matches the
                            ' entry ana. Any DACL name that holds the text as a substring counts.
                            If daclmembersusers.Item(indexdacl).Contains(UsersToRemove.Item(indexusers)) Then
                                precense = True
                            End If
                        Next

                        If precense Then
                            ' The loop has no exit, so when several entries carry the same user,
                            ' the last one's index is kept. indexuserName is declared outside the
                            ' user loop and never reset, so it may still hold a value from an
                            ' earlier user.
                            For indexsearch = 0 To TodosPermisos.Count - 1

                                If TodosPermisos.Item(indexsearch).usuario = UsersToRemove.Item(indexusers) Then
                                    indexuserName = indexsearch
                                End If
                            Next

                            ' para eliminar todso los permisos del usuario se utiliza el método remove ace de comch3

                            logMessage &= vbCrLf & UsersToRemove.Item(indexusers)
                            Try
                                ' RemoveAces is given Grupo, while the ACE calls above are given
                                ' DNOU.
                                MailClass.RemoveAces(UsersToRemove.Item(indexusers), Grupo)

                            Catch ex As Exception
                                MsgBox("Error al quitar todos los permisos para el grupo a " & UsersToRemove.Item(indexusers) & ex.Message)
                                logMessage &= vbCrLf & "Error: al quitar todos los permisos para el grupo a " & UsersToRemove.Item(indexusers) & ex.Message
                                ErrorContainer = True
                                Call SelectSecurity()
                            End Try

                            ' The bound check and the name check keep RemoveAt from dropping the
                            ' wrong entry when indexuserName is left over from an earlier user, or
                            ' when the list has shrunk after an earlier RemoveAt.
                            If indexuserName < TodosPermisos.Count AndAlso TodosPermisos(indexuserName).usuario = UsersToRemove.Item(indexusers) Then TodosPermisos.RemoveAt(indexuserName)

                        End If

                    Next
                End If
            End If


            ' Reached after every section has run, including those that reported errors, because
            ' each step catches its own exceptions.
            Cursor = Cursors.Default
            ' The whole logMessage goes to the Log file under the application folder in one call.
            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", logMessage, False, MessageBoxIcon.Asterisk)

            ' These three flags are cleared here rather than inside their sections, so they are
            ' reset even when primera skipped them. exchgeneralres was already cleared at the end
            ' of its own section.
            permisChange = False
            usersremove = False
            usersadd = False
            exchgeneralres = False
            ' The button states are set on every pass that reaches this point, errors included, so
            ' ApplyButton is disabled even when some step failed.
            AcceptButton.Enabled = True
            ApplyButton.Enabled = False
            CancelButton.Enabled = True
            Arbol.PropertiesClosed()
        Catch ex As Exception
            ' Only the exception message is logged here; the changes gathered in logMessage so far
            ' are not written. End then stops the whole application at once, so edits already sent
            ' to the directory stay in place and the remaining sections are not run.
            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", String.Format("Error  – ‘{0}’", ex.Message), False, MessageBoxIcon.Asterisk)
            End
        End Try


    End Sub
End Class
