Imports System.Management
Partial Public Class PropiedadesEquipo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Applies every pending change, section by section: name, description, groups, manager, added
    ''' permissions, changed permissions and removed permissions. Each section runs only when its
    ''' flag is set and clears the flag afterwards, even after an error, so a second click does not
    ''' repeat it. An error in one section does not stop later sections. It sets error1 and shows
    ''' that section's panel, and a later error replaces the panel shown.
    ''' </summary>
    Private Sub ApplyButton_Click(sender As System.Object, e As System.EventArgs) Handles ApplyButton.Click


        Try
            Dim dn As String
            ' dn is the target of every ACE call below and is refreshed after a rename.
            dn = GenericClass.GetDN(Equipo) 'pato al equipo

            '-------------log---------------

            Dim clog As String = "-------Propiedades Grupo-------" & vbCrLf & "Cambios realizados al hacer click en el botón aplicar"

            ' Chr(13) & Chr(10) is the same line break as vbCrLf, so every log entry starts on its
            ' own line.
            clog = clog & Chr(13) & Chr(10) & "Nombre del equipo:" & Equipo

            '---------------------
            Dim error1 As Boolean = False


            ' The wait cursor is reset only at the normal end of this method.
            Me.Cursor = Cursors.WaitCursor



            If Namechanged Then
                If NameTextBox.Text <> "" Then
                    'comprovació de que el nuevo nombre no exista y que cumpla con la polítca LDAP
                    If Not (UserClass.UserNameExists(NameTextBox.Text) Or GenericClass.ComputerExists(NameTextBox.Text) Or groupClass.GroupExists(NameTextBox.Text)) Then
                        ' The name is rejected when checkRejexCName returns False.
                        If checkRejexCName(NameTextBox.Text) Then
                            clog = clog & Chr(13) & Chr(10) & "nombre:" & NameTextBox.Text
                            Try
                                GenericClass.Rename(Equipo, NameTextBox.Text, "computer")
                            Catch ex As Exception
                                MsgBox("Error al asignar el nombre al equipo" & ex.Message)
                                clog = clog & Chr(13) & Chr(10) & "Error: al asignar el nombre al equipo" & ex.Message
                                error1 = True
                                GeneralPanel.Visible = True
                                GeneralPanel.Dock = DockStyle.Fill
                                MemberOfPanel.Visible = False
                                OSPanel.Visible = False
                                ManagedByPanel.Visible = False
                                ObjectPanel.Visible = False
                                SecurityPanel.Visible = False
                            End Try
                            'cambiamos el login name
                            Try
                                ' A computer's login name is its name followed by "$", for example
                                ' PC01 becomes PC01$. It is set separately from the rename above.
                                GenericClass.SetComputerProperty(Equipo, "sAMAccountName", NameTextBox.Text & "$")
                                ' Equipo holds the account name with the trailing "$", and it
                                ' takes the new name only once it is written, so every later step
                                ' in this click looks up the renamed computer. For example, a new
                                ' name of PC01 gives "PC01$".
                                Equipo = NameTextBox.Text & "$"

                            Catch ex As Exception
                                MsgBox("Error al asignar el nombre de Login al equipo" & ex.Message)
                                clog = clog & Chr(13) & Chr(10) & "Error: al asignar el nombre de Login al equipo " & ex.Message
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
                            NameLabel.Text = NameTextBox.Text
                            ' The distinguished name is read again under Equipo's account name. The
                            ' ACE calls further down use dn, and renaming the computer changes its
                            ' name in the directory.
                            dn = GenericClass.GetComputerProperty(Equipo, "distinguishedName")
                        Else
                            MsgBox("El nombre no tiene el formato adecuado")
                            clog = clog & vbCrLf & "Error: al asignar el nombre al equipo, El nombre no tiene el formato adecuado"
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
                        MsgBox("Error al asignar el nombre al equipo, El nombre ya existe en el dominio")
                        clog = clog & Chr(13) & Chr(10) & "Error: al asignar el nombre al equipo, El nombre ya existe en el dominio"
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
                    clog = clog & Chr(13) & Chr(10) & "Error: al asignar el nombre al equipo, El equipo debe tener algún nombre"
                    error1 = True

                    GeneralPanel.Visible = True
                    GeneralPanel.Dock = DockStyle.Fill
                    MemberOfPanel.Visible = False
                    OSPanel.Visible = False
                    ManagedByPanel.Visible = False
                    ObjectPanel.Visible = False
                    SecurityPanel.Visible = False
                End If
                ' The flag is cleared even when the name was rejected, so an invalid name is not
                ' retried until the user edits it again.
                Namechanged = False
            End If


            'CAmbios en Descripción
            If descriptionchanged Then
                ' An empty description clears the attribute instead of writing an empty value.
                If DescriptionTextBox.Text <> "" Then

                    clog = clog & Chr(13) & Chr(10) & "descripción:" & DescriptionTextBox.Text
                    Try
                        GenericClass.SetComputerProperty(Equipo, "description", DescriptionTextBox.Text)
                    Catch ex As Exception When DescriptionTextBox.Text = ""
                        MsgBox("Error al asignar la descripción al grupo, el dato descripción debe tener algún valor " & ex.Message)
                        clog = clog & Chr(13) & Chr(10) & "Error: al asignar la descripción al grupo, el dato descripción debe tener algún valor " & ex.Message
                        error1 = True
                        GeneralPanel.Visible = True
                        GeneralPanel.Dock = DockStyle.Fill
                        MemberOfPanel.Visible = False
                        OSPanel.Visible = False
                        ManagedByPanel.Visible = False
                        ObjectPanel.Visible = False
                        SecurityPanel.Visible = False
                    Catch excep As Exception
                        MsgBox("Error al asignar la descripción al grupo " & excep.Message)
                        clog = clog & Chr(13) & Chr(10) & "Error: al asignar la descripción al grupo " & excep.Message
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
                    ' This call has no Try of its own, so an error here goes to the outer handler,
                    ' which logs it and ends the application.
                    GenericClass.ClearProperty(Equipo, "description")
                End If
                descriptionchanged = False
            End If


            'Cambios en los Grupos de los que el grupo es miembro
            If groupslviewchanged Then

                clog = clog & Chr(13) & Chr(10) & "cambios en los grupos de los que es miembro el grupo"


                ' Membership in the primary group is held by primaryGroupID and not by the group's
                ' member attribute. That group is skipped both when removing and when re-adding,
                ' so the computer always stays in it.
                Dim pgID As String = GenericClass.GetComputerPropertyRefresh(Equipo, "primaryGroupID") 'obtiene el ID de grupo principal
                Dim primaryGroup As String = UserClass.GetPrimaryGroup(pgID, Equipo) ' obtenemos el nombre del grupo midiante pg y dn
                Dim groups As List(Of String) = GenericClass.GetComputerGroups(Equipo) 'Obtenemos la lista de los grupos de los que el equipo es miembro

                'borramos el equipo de todos los grupos, no se borra del principal
                Try
                    ' Membership is replaced wholesale: the computer is removed from every
                    ' non-primary group, then added to every group in the list. A failure during
                    ' removal is reported, but the adding loop below still runs.
                    If groups.Count > 0 Then
                        For i = 0 To groups.Count - 1
                            If groups(i) <> primaryGroup Then
                                groupClass.RemoveMemberOfGroup(Equipo, groups(i))
                            End If
                        Next

                    End If
                Catch ex As AccessViolationException
                    MsgBox("Error al eliminar los grupos de los que es miembro el equipo para posteriormente insertar los nuevos, no tiens permisos para hacerlo" & ex.Message)
                    clog = clog & Chr(13) & Chr(10) & "Error: al eliminar los grupos de los que es miembro el equipo para posteriormente insertar los nuevos, no se tenían permisos para hacerlo" & ex.Message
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
                    clog = clog & Chr(13) & Chr(10) & "Error: al eliminar los grupos de los que es miembro el equipo para posteriormente insertar los nuevos, no se tenían permisos para hacerlo" & ex.Message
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
                    clog = clog & Chr(13) & Chr(10) & "Error: al eliminar los grupos de los que es miembro el equipo para posteriormente insertar los nuevos, no se tenían permisos para hacerlo" & ex.Message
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
                    clog = clog & Chr(13) & Chr(10) & "Error: al eliminar los grupos de los que es miembro el equipo para posteriormente insertar los nuevos, no se tenían permisos para hacerlo" & ex.Message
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
                    clog = clog & Chr(13) & Chr(10) & "Error: al eliminar los grupos de los que es miembro el equipo para posteriormente insertar los nuevos" & ex.Message
                    error1 = True
                    MemberOfPanel.Visible = True
                    MemberOfPanel.Dock = DockStyle.Fill
                    ManagedByPanel.Visible = False
                    OSPanel.Visible = False
                    GeneralPanel.Visible = False
                    ObjectPanel.Visible = False
                    SecurityPanel.Visible = False
                End Try

                For i = 0 To GroupsListView.Items.Count - 1
                    If GroupsListView.Items(i).Text <> primaryGroup Then
                        ' SubItems(0) of a ListViewItem is the item's own text, so this is the
                        ' same name compared above.
                        Dim grupo As String = GroupsListView.Items(i).SubItems(0).Text 'obtenemos el nombre del grupo nuevo
                        Dim miembros As List(Of String) = groupClass.GetGroupMembers(grupo) 'ontenemos los miembros del grupo para ponerlos en el atributo Member del grupo
                        Try
                            ' GetDN is called with the current Equipo, so a rename earlier in this
                            ' click is reflected here.
                            groupClass.SetGroupPropertyInsert(grupo, "member", GenericClass.GetDN(Equipo), miembros.Count)
                        Catch ex As AccessViolationException
                            MsgBox("Error, por falta de permisos, al añadir el equipo al grupo " & grupo)
                            clog = clog & Chr(13) & Chr(10) & "Error por falta de permisos: al añadir el equipo al grupo " & GroupsListView.Items(i).SubItems(0).Text & ex.Message
                            error1 = True
                            MemberOfPanel.Visible = True
                            MemberOfPanel.Dock = DockStyle.Fill
                            ManagedByPanel.Visible = False
                            OSPanel.Visible = False
                            GeneralPanel.Visible = False
                            ObjectPanel.Visible = False
                            SecurityPanel.Visible = False
                        Catch ex As FieldAccessException
                            MsgBox("Error, por falta de permisos, al añadir el equipo al grupo " & grupo)
                            clog = clog & Chr(13) & Chr(10) & "Error por falta de permisos: al añadir el equipo al grupo " & GroupsListView.Items(i).SubItems(0).Text & ex.Message
                            error1 = True
                            MemberOfPanel.Visible = True
                            MemberOfPanel.Dock = DockStyle.Fill
                            ManagedByPanel.Visible = False
                            OSPanel.Visible = False
                            GeneralPanel.Visible = False
                            ObjectPanel.Visible = False
                            SecurityPanel.Visible = False
                        Catch ex As MemberAccessException
                            MsgBox("Error, por falta de permisos, al añadir el equipo al grupo " & grupo)
                            clog = clog & Chr(13) & Chr(10) & "Error por falta de permisos: al añadir el equipo al grupo " & GroupsListView.Items(i).SubItems(0).Text & ex.Message
                            error1 = True
                            MemberOfPanel.Visible = True
                            MemberOfPanel.Dock = DockStyle.Fill
                            ManagedByPanel.Visible = False
                            OSPanel.Visible = False
                            GeneralPanel.Visible = False
                            ObjectPanel.Visible = False
                            SecurityPanel.Visible = False
                        Catch ex As UnauthorizedAccessException
                            MsgBox("Error, por falta de permisos, al añadir el equipo al grupo " & grupo)
                            clog = clog & Chr(13) & Chr(10) & "Error por falta de permisos: al añadir el equipo al grupo " & GroupsListView.Items(i).SubItems(0).Text & ex.Message
                            error1 = True
                            MemberOfPanel.Visible = True
                            MemberOfPanel.Dock = DockStyle.Fill
                            ManagedByPanel.Visible = False
                            OSPanel.Visible = False
                            GeneralPanel.Visible = False
                            ObjectPanel.Visible = False
                            SecurityPanel.Visible = False
                        Catch ex As Exception When grupo = ""
                            MsgBox("Error el Grupo al que se quiere añadir el equipo no pude ser vacío " & ex.Message)
                            clog = clog & Chr(13) & Chr(10) & "Error: el Grupo al que se quiere añadir el equipo no pude ser vacío " & ex.Message
                            error1 = True
                            MemberOfPanel.Visible = True
                            MemberOfPanel.Dock = DockStyle.Fill
                            ManagedByPanel.Visible = False
                            OSPanel.Visible = False
                            GeneralPanel.Visible = False
                            ObjectPanel.Visible = False
                            SecurityPanel.Visible = False
                        Catch excep As Exception
                            MsgBox("Error al añadir el equipo al grupo " & grupo)
                            clog = clog & Chr(13) & Chr(10) & "Error: al añadir el equipo al grupo " & GroupsListView.Items(i).SubItems(0).Text & excep.Message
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
                groupslviewchanged = False

            End If 'de los grupos


            If managerchange Then 'si el encargado ha cambiado 
                ' An empty manager box clears managedBy instead of writing an empty value.
                If ManagerTextBox.Text <> "" Then
                    clog = clog & Chr(13) & Chr(10) & "establecer el administrador del equipo:" & ManagerTextBox.Text
                    Try
                        GenericClass.SetComputerProperty(Equipo, "managedBy", ManagerTextBox.Text)
                    Catch ex As Exception When ManagerTextBox.Text = ""
                        MsgBox("Error al asignar el administrador del equipo, el administrador no puede ser vacío " & ex.Message)
                        clog = clog & Chr(13) & Chr(10) & "Error: al asignar el administrador del equipo, el administrador no puede ser vacío " & ex.Message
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
                        clog = clog & Chr(13) & Chr(10) & "Error: al asignar " & ManagerTextBox.Text & " como administrador del equipo " & ex.Message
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
                    clog = clog & Chr(13) & Chr(10) & "eliminar el administrador del equipo:"
                    Try
                        GenericClass.ClearProperty(Equipo, "managedBy")
                    Catch ex As Exception
                        MsgBox("Error al eliminar el administrador del equipo " & ex.Message)
                        clog = clog & Chr(13) & Chr(10) & "Error: al eliminar el administrador del equipo " & ex.Message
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
                managerchange = False
            End If


            ' This is set in the grant block and read in the modify block. It has to be declared
            ' before both so that the modify block can skip the principal just granted.
            Dim usuarionuevo As String = ""

            'para conceder permisos a los usuarios
            If usersadd Then
                clog = clog & Chr(13) & Chr(10) & "Conceder permisos a:"
                Dim entrada As Boolean
                ' The DACL names are read once, before the loop. A principal granted during this
                ' loop is not added to nombresDacl.
                Dim nombresDacl As IList(Of String) = MailClass.GetDaclNamesNT(Equipo) 'obtenemos los nombres de los usuarios o grupos de la lista de control 

                'bucle para ver si algún usuario de los que hay en listview de permisos se ha añadido
                For j = 0 To UsersGroupsListView.Items.Count - 1
                    entrada = False 'cada iteración del bucle principal se establece la variable a falso
                    ' de esta manera se buscará que el usuario de permisos se encuentre en los DACL
                    'si se encuentra se sale del bucle y no se hace nada que el nombre que se encuentra ya en el DACL
                    'si no está se va al "if" inferior y se le conceden los permisos que tenga 

                    For u = 0 To nombresDacl.Count - 1 'este bucle busca entre los nombres que hay en el Dacl que sea igual que algún nombre de la listview de permisos
                        ' This is an exact, case-sensitive string comparison against the name
                        ' shown in the list.
                        If nombresDacl(u) = UsersGroupsListView.Items(j).Text Then 'si aparece el nombre del grupo o del usuario
                            entrada = True
                        End If
                    Next

                    'aqui buscaremos que nombres han sido añadidos y que no se encuentre en la ListDACL en palabras simplres que aun no tengan permisos 
                    If Not entrada Then

                        'Antes de insertarlo buscaremos si el nombre que hemos insertado existe tiene permisos que hemos dado, y si es así 
                        'se lo concederemos al grupo o usuario que hemos añadido

                        For x = 0 To TodosPermisos.Count - 1 'Bucle que busca, con el nombre del usuario o grupo
                            'si entra en el if es que el nombre tiene asignado permisos
                            If TodosPermisos(x).usuario = UsersGroupsListView.Items(j).Text Then
                                clog = clog & Chr(13) & Chr(10) & UsersGroupsListView.Items(j).Text

                                'BUCLE PARA INSERTAR LOS PERMISOS DEL NUEVO USUARIO 


                                'a los nuevos grupos les asignaremos siempre todos los permisos deniegados y concedidos
                                For p = 0 To 19
                                    If TodosPermisos(x).perms(p).allow = True Then
                                        Try
                                            MailClass.AddAceToDaclComputerNT(UsersGroupsListView.Items(j).Text, dn, PermisListView.Items(p).SubItems(0).Text, "Allow")
                                        Catch ex As Exception
                                            MsgBox("Error al asignar permisos para el equipo a " & UsersGroupsListView.Items(j).Text & ex.Message)
                                            clog = clog & Chr(13) & Chr(10) & "Error: al asignar permisos para el equipo a " & UsersGroupsListView.Items(j).Text & ex.Message
                                            error1 = True
                                            SecurityPanel.Visible = True
                                            SecurityPanel.Dock = DockStyle.Fill
                                            ManagedByPanel.Visible = False
                                            OSPanel.Visible = False
                                            GeneralPanel.Visible = False
                                            MemberOfPanel.Visible = False
                                            ObjectPanel.Visible = False
                                        End Try
                                    Else
                                        If TodosPermisos(x).perms(p).deny = True Then 'si el permiso está denegado
                                            Try
                                                ' The access type is passed as a plain string:
                                                ' "Allow" or "deny".
                                                MailClass.AddAceToDaclComputerNT(UsersGroupsListView.Items(j).Text, dn, PermisListView.Items(p).SubItems(0).Text, "deny")
                                            Catch ex As Exception
                                                MsgBox("Error al asignar permisos para el equipo a " & UsersGroupsListView.Items(j).Text & ex.Message)
                                                clog = clog & Chr(13) & Chr(10) & "Error: al asignar permisos para el equipo a " & UsersGroupsListView.Items(j).Text & ex.Message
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
                                ' Remembered so that the modify block does not process this
                                ' principal again in the same click.
                                usuarionuevo = TodosPermisos(x).usuario

                            End If
                        Next
                    End If
                Next
                usersadd = False
            End If


            'para modificar permisos

            If permisChange Then
                clog = clog & Chr(13) & Chr(10) & "Modificar permisos de:"
                'declaración de variables
                Dim aces As IList(Of String) = MailClass.GetDaclNamesNT(Equipo) 'obtenemos los nombres de los usuarios o grupos de la lista de control 
                Dim estaenDacl As Boolean = False ' variable que obtendra si el grupo o usuario que estamos modificando está en la lista de control de Acceso 
                ' Declared with upper bound 1, so the array holds two elements. Index 0 is the
                ' allow state and index 1 is the deny state currently on the computer for one
                ' permission.
                Dim permisosACtuales(1) As Boolean ' los permisos que se van a añadir o a quitar del equipo 

                'bucle que buscara que permisos se van añadir y que permisos se van a quitar
                'el número mágico ES UsersGroupsListView.Items.Count-1  lo que hacemos es asignarle el número de entradas que hay en la lista
                'otra opción hubiese sido tomar el número de usuarios que hay en permisos .permisos.Count-1 pero este no es fiable porque nos pude llevar a error
                'ya que si se dan todos los permisos a un usuario pero al creo usuario no se le pone ninguno en esos casos el número de entradas en permisos y en UsersGroupsListView no coinciden
                ' lo que hacemos debería llamarse por decirlo de alguna manera una variable temporal 
                For j = 0 To UsersGroupsListView.Items.Count - 1
                    estaenDacl = False 'cada iteración del bucle principal se establece la variable a falso
                    ' de esta manera se buscará que el usuario de permisos se encuentre en los DACL
                    'si se encuentra salta el siguente if 
                    For u = 0 To aces.Count - 1 'este bucle busca entre los nombres que hay en el Dacl que sea igual que algún nombre de la listview de permisos
                        If aces(u) = UsersGroupsListView.Items(j).Text Then 'si aparece el nombre del grupo o del usuario
                            estaenDacl = True
                        End If
                    Next

                    If estaenDacl Then
                        For xx = 0 To TodosPermisos.Count - 1
                            ' usuarionuevo names the principal whose permissions were just written
                            ' in the grant block above. Its rows already match the form, so this
                            ' block skips it. Only the last principal granted in this click is
                            ' held there.
                            If usuarionuevo <> UsersGroupsListView.Items(j).Text Then
                                'este bucle servira para realizar ls operaciones de la listview de permisos
                                If TodosPermisos(xx).usuario = UsersGroupsListView.Items(j).Text And TodosPermisos(xx).modificado Then

                                    For p = 0 To 19
                                        ' The DACL is read again for every permission of every
                                        ' modified principal. For example, 3 modified principals
                                        ' cost 60 reads. Reading inside the loop means each
                                        ' comparison sees the entries written earlier in this
                                        ' pass.
                                        permisosACtuales = MailClass.GetAcePermissionComputerNT(UsersGroupsListView.Items(j).Text, dn, PermisListView.Items(p).SubItems(0).Text)
                                        If TodosPermisos(xx).perms(p).allow = True Then  'si el permiso está establecido a permitir
                                            If permisosACtuales(0) = False Then 'si en el equipo no existe para el usuario o grupo actual el permiso concedido de permisosACtuales(0)
                                                clog = clog & Chr(13) & Chr(10) & "Añadir permisos a:" & UsersGroupsListView.Items(j).Text
                                                Try
                                                    MailClass.AddAceToDaclComputerNT(UsersGroupsListView.Items(j).Text, dn, PermisListView.Items(p).SubItems(0).Text, "Allow")
                                                    'Añadimos el permiso de acceso concedido
                                                Catch ex As Exception
                                                    MsgBox("Error al asignar permisos para el equipo a " & UsersGroupsListView.Items(j).Text & ex.Message)
                                                    clog = clog & Chr(13) & Chr(10) & "Error: al asignar permisos para el equipo a " & UsersGroupsListView.Items(j).Text & ex.Message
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

                                        'se puede traducir que si el permiso está denegado debe estarlo en el Equipo si no es asi se concede o se deniega el permiso
                                        If TodosPermisos(xx).perms(p).allow = False Then
                                            If permisosACtuales(0) = True Then
                                                clog = clog & Chr(13) & Chr(10) & "Quitar permisos a:" & UsersGroupsListView.Items(j).Text
                                                Try
                                                    MailClass.RemoveAceFromDaclComputerNT(UsersGroupsListView.Items(j).Text, dn, PermisListView.Items(p).SubItems(0).Text, "Allow")

                                                Catch ex As Exception
                                                    MsgBox("Error al quitar permisos para el equipo a " & UsersGroupsListView.Items(j).Text & ex.Message)
                                                    clog = clog & Chr(13) & Chr(10) & "Error: al quitar permisos para el equipo a " & UsersGroupsListView.Items(j).Text & ex.Message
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

                                        'permisos denegar
                                        If TodosPermisos(xx).perms(p).deny = True Then 'si el permiso está establecido a denegar
                                            If permisosACtuales(1) = False Then 'si en el equipo no existe para el usuario o grupo actual el permiso denegado de permisosACtuales(1)
                                                clog = clog & Chr(13) & Chr(10) & "Añadir permisos a:" & UsersGroupsListView.Items(j).Text
                                                Try
                                                    MailClass.AddAceToDaclComputerNT(UsersGroupsListView.Items(j).Text, dn, PermisListView.Items(p).SubItems(0).Text, "deny")

                                                Catch ex As Exception
                                                    MsgBox("Error al asignar permisos para el equipo a " & UsersGroupsListView.Items(j).Text & ex.Message)
                                                    clog = clog & Chr(13) & Chr(10) & "Error: al asignar permisos para el equipo a " & UsersGroupsListView.Items(j).Text & ex.Message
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
                                        If TodosPermisos(xx).perms(p).deny = False Then 'si el permiso no está denegado
                                            If permisosACtuales(1) = True Then
                                                clog = clog & Chr(13) & Chr(10) & "Quitar permisos a:" & UsersGroupsListView.Items(j).Text
                                                Try
                                                    MailClass.RemoveAceFromDaclComputerNT(UsersGroupsListView.Items(j).Text, dn, PermisListView.Items(p).SubItems(0).Text, "deny")


                                                Catch ex As Exception
                                                    MsgBox("Error al quitar permisos para el equipo a " & UsersGroupsListView.Items(j).Text & ex.Message)
                                                    clog = clog & Chr(13) & Chr(10) & "Error: al quitar permisos para el equipo a " & UsersGroupsListView.Items(j).Text & ex.Message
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
                                    Next 'de los permisos


                                    Dim nuevo As New Permissions

                                    nuevo.usuario = TodosPermisos(xx).usuario
                                    nuevo.modificado = False
                                    nuevo.perms = TodosPermisos(xx).perms

                                    TodosPermisos.RemoveAt(xx)
                                    TodosPermisos.Add(nuevo)
                                End If
                            End If
                        Next
                    End If
                Next
                permisChange = False
            End If

            Dim usuarioborrado As Integer
            If usersremove Then

                clog = clog & Chr(13) & Chr(10) & "Quitar todos los permisos a:"
                Dim entrada As Boolean
                Dim aces As IList(Of String) = MailClass.GetDaclNamesNT(Equipo)

                'bucle para quitar todos los permisos de todos los grupos que se han señalado, si no hay ningún grupo en la lista es que no hay permisos que quitar
                For j = 0 To UsersToRemove.Count - 1
                    entrada = False
                    For u = 0 To aces.Count - 1 'este bucle busca entre los nombres que hay en el Dacl que sea igual que algún nombre de la listview de permisos
                        ' Removal matches by substring, so any DACL name containing the listed
                        ' name counts as present. Granting and modifying instead require an exact
                        ' match.
                        If aces(u).Contains(UsersToRemove(j)) Then 'si aparece el nombre del grupo o del usuario
                            entrada = True
                        End If
                    Next

                    If entrada Then
                        ' If several records carry the same name, the last matching index is the
                        ' one removed below.
                        For x = 0 To TodosPermisos.Count - 1 'Bucle que busca, con el nombre del usuario o grupo
                            'si entra en el if es que el nombre tiene asignado permisos
                            If TodosPermisos(x).usuario = UsersToRemove(j) Then
                                usuarioborrado = x
                            End If
                        Next

                        clog = clog & Chr(13) & Chr(10) & UsersToRemove(j)
                        Try
                            ' RemoveAces takes the account name Equipo, while the single-entry ACE
                            ' calls take dn.
                            MailClass.RemoveAces(UsersToRemove(j), Equipo)
                        Catch ex As Exception
                            MsgBox("Error al quitar todos los permisos para el equipo a " & UsersToRemove(j) & ex.Message)
                            clog = clog & Chr(13) & Chr(10) & "Error: al quitar todos los permisos para el equipo a " & UsersToRemove(j) & ex.Message
                            error1 = True
                            SecurityPanel.Visible = True
                            SecurityPanel.Dock = DockStyle.Fill
                            ManagedByPanel.Visible = False
                            OSPanel.Visible = False
                            GeneralPanel.Visible = False
                            MemberOfPanel.Visible = False
                            ObjectPanel.Visible = False
                        End Try


                        If usuarioborrado < TodosPermisos.Count AndAlso TodosPermisos(usuarioborrado).usuario = UsersToRemove(j) Then TodosPermisos.RemoveAt(usuarioborrado)

                    End If
                Next

                usersremove = False

            End If

            Me.Cursor = Cursors.Default
            ' The log is written once, with every entry gathered in clog, and only when the method
            ' completes without an unhandled error.
            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", clog, False, MessageBoxIcon.Asterisk)
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ' Apply is disabled until another edit sets a flag again. Accept and Cancel remain
            ' available.
            ApplyButton.Enabled = False
            Arbol.PropertiesClosed()

        Catch excp As Exception
            ' End stops the whole application immediately, not just this form. The entries
            ' collected in clog are not written, and the cursor is not reset.
            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", String.Format("Error  – ‘{0}’", excp.Message), False, MessageBoxIcon.Asterisk)
            End

        End Try
    End Sub


End Class
