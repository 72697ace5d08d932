Imports System
Imports System.DirectoryServices
Imports System.Collections
Imports System.Collections.Generic
Imports System.Management


''' <summary>
''' Shared helpers that search and edit directory groups. Each method builds its own DirectoryEntry
''' and DirectorySearcher, and most of them bind with the admin credentials from Settings and
''' Secure and Delegation authentication. Errors are shown with MsgBox and not rethrown. A
''' Function whose Catch runs returns the default of its type (False, 0 or Nothing), because the
''' Catch blocks never assign a result. Exceptions of types that are not listed in a Catch reach the caller.
''' </summary>
Public Class groupClass

    ' Verificación de si existe el grupo
    Public Shared Function GroupExists(ByVal GroupName As String) As Boolean
        ' create instance of the DirectoryEntry for the search root
        Dim myDirectoryEntry As New DirectoryEntry()
        ' With no path, this entry binds to the default naming context of the domain the machine
        ' belongs to, so the search covers that whole domain; the admin account from Settings
        ' replaces the identity of the running process for that bind. DirectorySearcher's default
        ' scope is Subtree, so groups at any depth are found.
        myDirectoryEntry.Username = Settings.adminLogon
        myDirectoryEntry.Password = Settings.adminPassword
        ' Secure asks ADSI to authenticate with the given account through Windows negotiation
        ' rather than a simple bind, and Delegation lets the server act with those credentials on
        ' further hops; most entries in this class use the same pair of flags.
        myDirectoryEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        ' create instance of the DirectorySearcher for the search object
        Dim mySearcher As New DirectorySearcher()
        ' set the search root of our searcher to our domain
        mySearcher.SearchRoot = myDirectoryEntry
        ' set the filter for our search to the groups
        mySearcher.Filter = "(&(objectClass=group) (cn=" + EscapeLdapFilterValue(GroupName) + "))"
        ' We use Try-Catch since this might throw an error if the group 
        ' cannot be found, or some other badness
        Try
            ' Find all matches, this should only be 0 (not there) or 1 (there)
            Dim resultCol As SearchResultCollection = mySearcher.FindAll()
            'Comprobación de la cantidad de grupos encontrados para saber si existe el grupo
            If resultCol.Count = 0 Then
                'Si no hay grupos no existe el grupo
                Return False
            Else
                'Si hay grupos existe el grupo
                Return True
            End If
        Catch e As FormatException
            ' When a listed exception is caught the user sees this message and GroupExists returns
            ' False, so a failed search looks exactly like a missing group; CopyGroup, for one,
            ' then goes on to create the copy. Exception types not listed, such as the
            ' COMException that DirectoryServices raises for LDAP errors, reach the caller.
            MsgBox("Error al buscar un grupo, Error de formato al buscar en el directorio activo al grupo  " & GroupName & e.Message)
        Catch e As System.AccessViolationException
            MsgBox("Error al buscar un grupo, No tienes permisos para buscar en el directorio activo al grupo " & GroupName & e.Message)
        Catch e As System.ArgumentOutOfRangeException
            MsgBox("Error al buscar un grupo, Se ha intentado obtener un dato con un índice fuera de rango al buscar en el directorio activo al grupo " & GroupName & e.Message)
        Catch e As System.OperationCanceledException
            MsgBox("Error al buscar un grupo, Se está intentando obtener un dato involucrado en una operación cancelada al buscar en el directorio activo al grupo " & GroupName & e.Message)
        Catch e As System.Data.OperationAbortedException
            MsgBox("Error al buscar un grupo, Se está intentando obtener un dato involucrado en una operación abortada al buscar en el directorio activo al grupo " & GroupName & e.Message)
        Catch e As System.OutOfMemoryException
            MsgBox("Error al buscar un grupo, La memoria está totalmente ocupada al buscar en el directorio activo al grupo " & GroupName & e.Message)
        Catch e As System.FieldAccessException
            MsgBox("Error al buscar un grupo, Error al acceder a al ubicación física del dato al buscar en el directorio activo al grupo " & GroupName & e.Message)
        Catch e As System.MissingFieldException
            MsgBox("Error al buscar un grupo, Error al acceder a al ubicación física del dato, no existe al buscar en el directorio activo al grupo " & GroupName & e.Message)
        End Try
    End Function

    ' función para acceder el directorio activo
    Public Shared Function GetDirectoryEntry() As DirectoryEntry
        ' Left unassigned until the Try body finishes, so the function returns Nothing whenever
        ' one of the listed exceptions is caught.
        Dim dirEntry As DirectoryEntry
        Try
            ' Creating the entry and setting its properties does not contact the server;
            ' DirectoryEntry binds on first use, so a wrong server name, root or password surfaces
            ' later in the caller, at the first search or property read.
            Dim entry As New DirectoryEntry()
            entry.Username = Settings.adminLogon
            entry.Password = Settings.adminPassword
            entry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
            entry.Path = "LDAP://" & Settings.ldapServerName & "/" & Settings.ADRoot
            entry.Username = Settings.adminLogon
            entry.Password = Settings.adminPassword
            entry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
            dirEntry = entry

        Catch e As System.FormatException
            MsgBox("Error al acceder al directorio activo, Error de formato del directorio activo  " & e.Message)
        Catch e As System.AccessViolationException
            MsgBox("Error al acceder al directorio activo, No tienes permisos para acceder al directorio activo " & e.Message)
        Catch e As System.ArgumentOutOfRangeException
            MsgBox("Error al acceder al directorio activo, Se ha intentado obtener un dato con un índice fuera de rango " & e.Message)
        Catch e As System.OperationCanceledException
            MsgBox("Error al acceder al directorio activo, Se está intentando obtener un dato involucrado en una operación cancelada " & e.Message)
        Catch e As System.Data.OperationAbortedException
            MsgBox("Error al acceder al directorio activo, Se está intentando obtener un dato involucrado en una operación abortada " & e.Message)
        Catch e As System.OutOfMemoryException
            MsgBox("Error al acceder al directorio activo, La memoria está totalmente ocupada " & e.Message)
        Catch e As System.FieldAccessException
            MsgBox("Error al acceder al directorio activo, Error al acceder a al ubicación física del dato " & e.Message)
        Catch e As System.MissingFieldException
            MsgBox("Error al acceder al directorio activo, Error al acceder a al ubicación física del dato, no existe " & e.Message)
        End Try
        ' Returns Nothing after a caught exception, otherwise the unbound entry built above.
        Return (dirEntry)
    End Function

    ''-------------------Acciones------------------------

    ' CREAR UN GRUPO
    Public Shared Sub CreateGroup(ByVal sGroupName As String, ByVal GroupDomain As String, ByVal GroupType As String, ByVal OU_AC As String)
        ' The container OU_AC is bound by its whole path, so it may sit at any depth. If it does
        ' not exist, the exception goes to the outer Catch.
        Try

            ' Descomposición.
            Dim tmpStrOu() As String = OU_AC.Split(","c)

            ' Añado las rutas al objeto ha enlazar.
            Dim dirRoot As New DirectoryEntry()

            ' Defino el nodo raiz.
            Dim RootNode As DirectoryEntry = New DirectoryEntry("LDAP://" & OU_AC)

            ' The new group is created under RootNode with these credentials.
            RootNode.Username = Settings.adminLogon
            ' The credentials are set before Children.Add binds RootNode, so the container is
            ' opened and the child created with the admin account.
            RootNode.Password = Settings.adminPassword
            RootNode.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            ' Children.Add only prepares the new object in the local cache under RootNode, with
            ' RDN "CN=" plus the name and object class group; nothing exists in the directory
            ' until CommitChanges below.
            Dim ObjectAdd As DirectoryEntry = RootNode.Children.Add("CN=" + sGroupName, "group")
            ' sAMAccountName gets the same text as the cn, which is what lets GetGroupProperty,
            ' SetGroupProperty and the other sAMAccountName searches in this class find the new
            ' group by the name passed here.
            ObjectAdd.Properties("sAMAccountName").Value = sGroupName
            'Local domain:
            'domain local- 4
            'security enabled domain local - (= -2147483644)

            'Global domain:
            'domain global- 2
            'Security enabled global - (=-2147483646)

            'Universal:
            'Universal Distribution list (Both, but not security, means "distribution groups")-8
            'Universal security enabled (U.S.E., which can be used as both distribution and security groups) - (=-2147483640)

            If GroupType = "Security" Then
                ' groupType combines a scope bit (2 global, 4 domain local, 8 universal) with the
                ' security-enabled bit 0x80000000, which as a signed 32-bit value is -2147483648.
                ' Domain local security: -2147483648 + 4 = -2147483644.
                If (GroupDomain = "Local") Then
                    ObjectAdd.Properties("groupType").Value = -2147483644
                ElseIf (GroupDomain = "Global") Then
                    ' Global security: -2147483648 + 2 = -2147483646.
                    ObjectAdd.Properties("groupType").Value = -2147483646
                Else
                    ' Any GroupDomain other than "Local" or "Global", including "Universal",
                    ' reaches this branch: -2147483648 + 8 = -2147483640.
                    ObjectAdd.Properties("groupType").Value = -2147483640
                End If
            Else
                ' Any GroupType other than "Security", for example "Distribution", lands here and
                ' the group gets only a scope bit, without the security bit, which makes it a
                ' distribution group.
                If (GroupDomain = "Global") Then
                    ObjectAdd.Properties("groupType").Value = 2
                ElseIf (GroupDomain = "Local") Then
                    ObjectAdd.Properties("groupType").Value = 4
                Else
                    ' Fallback for any other GroupDomain text; CopyGroup passes "Usniversal" for
                    ' universal distribution groups, and that text arrives here and yields 8.
                    ObjectAdd.Properties("groupType").Value = 8
                End If
            End If
            ' On a new object the displayName collection starts empty, so Add stores exactly one
            ' value, the same text as cn and sAMAccountName.
            ObjectAdd.Properties("displayName").Add(sGroupName)
            ' Only the commit is wrapped here because that is where the server validates and
            ' creates the object; if it fails, nothing is created. Exceptions of other types, such
            ' as the COMException for a name that already exists, pass to the outer Catch.
            Try
                ' Guardo.
                ObjectAdd.CommitChanges()
            Catch e As System.AccessViolationException
                MsgBox("Error al crear el nuevo grupo, no tiene permisos para crear nuevos grupos " & e.Message)
            Catch e As System.FormatException
                MsgBox("Error al crear el nuevo grupo, uno o varios de los atributos no tiene un formato válido " & e.Message)
            Catch e As System.ArgumentNullException
                MsgBox("Error al crear el nuevo grupo, algún atributo es nulo " & e.Message)
            End Try
        Catch ex As Exception
            ' Catches anything from binding OU_AC, preparing the child or committing, so directory
            ' failures do not leave CreateGroup as exceptions; callers such as CopyGroup cannot
            ' tell afterwards whether the group was created, and they continue.
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Devuelve la dirección canónica del grupo.
    ''' </summary>
    ''' <param name="GroupName">grupo del que se quiere la dirección canónica</param>
    ''' <returns>nombre canónico del grupo</returns>
    Public Shared Function getGroupadress(ByVal GroupName As String) As String
        ' create instance of the DirectoryEntry for the search root
        Dim myDirectoryEntry As DirectoryEntry = groupClass.GetDirectoryEntry()
        myDirectoryEntry.Username = Settings.adminLogon
        myDirectoryEntry.Password = Settings.adminPassword
        myDirectoryEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        ' create instance of the DirectorySearcher for the search object
        Dim mySearcher As New DirectorySearcher()
        ' set the search root of our searcher to our domain
        mySearcher.SearchRoot = myDirectoryEntry
        ' set the filter for our search to the groups
        mySearcher.Filter = "(&(objectClass=group) (cn=" + EscapeLdapFilterValue(GroupName) + "))"

        ' Find first match, this should only be 0 (not there) or 1 (there)
        Dim resultCol As SearchResult = mySearcher.FindOne()

        ' FindOne returns Nothing when no group has that cn; the function then returns this fixed
        ' text rather than "" or Nothing, so callers have to test for the text itself.
        If resultCol Is Nothing Then
            getGroupadress = "no existe el grupo"
        Else
            Dim adress As String
            Try
                ' This entry gets no Username or Password, so it binds with the identity of the
                ' running process rather than the admin account used for the search.
                Dim de As New DirectoryEntry(resultCol.Path)
                ' canonicalName is a constructed attribute that the server computes on request and
                ' does not send in a plain property load, so it must be requested by name before
                ' Properties can return it.
                de.RefreshCache(New String() {"canonicalName"})
                ' The canonical name lists the domain first and then containers separated by
                ' slashes, for example "corp.local/Grupos/Ventas" for a group Ventas in OU Grupos
                ' of corp.local.
                adress = de.Properties("canonicalName").Value.ToString()
                getGroupadress = adress
            Catch e As System.FormatException
                MsgBox("Error al acceder al nombre canónico del grupo, Error de formato al buscar en el directorio activo la dirección del grupo  " & GroupName & e.Message)
            Catch e As System.AccessViolationException
                MsgBox("Error al acceder al nombre canónico del grupo, No tienes permisos para buscar en el directorio activo la dirección del grupo " & GroupName & e.Message)
            Catch e As System.ArgumentOutOfRangeException
                MsgBox("Error al acceder al nombre canónico del grupo, Se ha intentado obtener un dato con un índice fuera de rango al buscar en el directorio activo la dirección del grupo " & GroupName & e.Message)
            Catch e As System.OperationCanceledException
                MsgBox("Error al acceder al nombre canónico del grupo, Se está intentando obtener un dato involucrado en una operación cancelada al buscar en el directorio activo la dirección del grupo " & GroupName & e.Message)
            Catch e As System.Data.OperationAbortedException
                MsgBox("Error al acceder al nombre canónico del grupo, Se está intentando obtener un dato involucrado en una operación abortada al buscar en el directorio activo la dirección del grupo " & GroupName & e.Message)
            Catch e As System.OutOfMemoryException
                MsgBox("Error al acceder al nombre canónico del grupo, La memoria está totalmente ocupada al buscar en el directorio activo la dirección del grupo " & GroupName & e.Message)
            Catch e As System.FieldAccessException
                MsgBox("Error al acceder al nombre canónico del grupo, Error al acceder a al ubicación física del dato al buscar en el directorio activo la dirección del grupo " & GroupName & e.Message)
            Catch e As System.MissingFieldException
                MsgBox("Error al acceder al nombre canónico del grupo, Error al acceder a al ubicación física del dato, no existe al buscar en el directorio activo la dirección del grupo " & GroupName & e.Message)
            End Try
        End If

    End Function

    '********************************************************************
    ' COPIAR GRUPOS
    '********************************************************************
    Public Shared Sub CopyGroup(ByVal Grupo As String, ByVal Actual_OU As String)

        ' Log collects one line per step or error, joined with vbCrLf, and is written once at the
        ' end of the copy path.
        Dim Log As String
        Dim GroupType As String
        Dim GrupoAcopiar As String
        Dim stringAux As String

        Log = "-------Copiar grupo-------"

        ' For Grupo "Ventas" the copy is named "Copia de Ventas"; CreateGroup uses that same text
        ' as both cn and sAMAccountName.
        GrupoAcopiar = "Copia de " & Grupo
        '
        'Crear en el destino


        If GrupoAcopiar.Length > 20 Then
            ' The prefix "Copia de " is 9 characters long, so the 20-character test admits names
            ' of up to 11 characters: an 11-character name gives 20 and passes, a 12-character
            ' name gives 21 and stops here with nothing created.
            MsgBox("No se puede copiar el grupo porque su nombre de Login no puede pasar de once caracteres")
        Else
            'Copiar grupo existente si no hay ya un grupo en destino con el mismo login
            If groupClass.GroupExists("Copia de " & Grupo) = False Then

                'BUSQUEDA DEL grouptype

                GroupType = GetGroupProperty(Grupo, "groupType")

                ' GroupType is a String from GetGroupProperty, and each = against a numeric
                ' literal makes VB convert it to a number for the test. The six values mirror
                ' CreateGroup's table, turning each known type back into the domain and kind
                ' CreateGroup expects.
                If (GroupType = -2147483644) Then
                    ' If the value matches none of the six, no group is created, yet the steps
                    ' below still address GrupoAcopiar by name.
                    CreateGroup(GrupoAcopiar, "Local", "Security", Actual_OU)
                ElseIf (GroupType = 4) Then
                    CreateGroup(GrupoAcopiar, "Local", "Distribution", Actual_OU)

                ElseIf (GroupType = -2147483646) Then
                    CreateGroup(GrupoAcopiar, "Global", "Security", Actual_OU)
                ElseIf (GroupType = 2) Then
                    CreateGroup(GrupoAcopiar, "Global", "Distribution", Actual_OU)
                ElseIf (GroupType = -2147483640) Then
                    CreateGroup(GrupoAcopiar, "Universal", "Security", Actual_OU)
                ElseIf (GroupType = 8) Then
                    ' CreateGroup's distribution branch tests only for "Global" and "Local", so
                    ' this domain text ends in its fallback and produces groupType 8, a universal
                    ' distribution group.
                    CreateGroup(GrupoAcopiar, "Usniversal", "Distribution", Actual_OU)
                End If
                'Propiedades basicas

                Try
                    'Descripción
                    stringAux = GetGroupProperty(Grupo, "description")

                    ' GetGroupProperty returns "" both for a missing attribute and for a missing
                    ' group; in either case nothing is written to the copy.
                    If stringAux <> "" Then
                        SetGroupProperty(GrupoAcopiar, "description", stringAux)
                    End If


                Catch ex As Exception
                    MsgBox("Error al asignar la descripción al grupo " & ex.Message)
                    ' Errors are logged and the copy goes on to members, so the result may be a
                    ' partly copied group.
                    Log = Log & vbCrLf & "Error: al asignar la descripción al grupo " & ex.Message
                End Try

                'Introducimos los miembros como añadidos y no como grupo entero
                If (GetGroupPropertyObject(Grupo, "member") IsNot Nothing) Then

                    ' A group with one member returns its DN as a String, and one with several
                    ' returns Object(); the two branches handle those two shapes. Each call to
                    ' GetGroupPropertyObject runs its own directory search, three in all on this
                    ' path.
                    If (GetGroupPropertyObject(Grupo, "member").GetType() <> GetType(String)) Then

                        ' The array holds the member DNs exactly as read from the original group.
                        Dim oUserList As Object() = DirectCast(GetGroupPropertyObject(Grupo, "member"), Object())

                        For i = 0 To oUserList.Count - 1

                            Try
                                ' Members are added with one commit per DN, so a failure on one
                                ' member is reported and the loop goes on with the next; 3 members
                                ' mean 3 searches and 3 commits.
                                SetGroupPropertyInsert(GrupoAcopiar, "member", oUserList(i).ToString, i)
                            Catch ex As Exception
                                ' Shown to the user and also appended to Log, so the written log
                                ' lists every member that failed.
                                MsgBox("Error al introducir el miembro " + oUserList(i).ToString + " al grupo " + ex.Message)
                                Log = Log + vbCrLf + "Error: al introducir el miembro " + oUserList(i).ToString + " al grupo " + ex.Message
                            End Try

                        Next

                    Else

                        Try
                            ' The single DN String goes through SetGroupProperty, which sets Value
                            ' and so replaces whatever member list the new copy holds, which at
                            ' this point is none.
                            SetGroupProperty(GrupoAcopiar, "member", GetGroupPropertyObject(Grupo, "member"))
                        Catch ex As Exception
                            MsgBox("Error al introducir el miembro al grupo " & ex.Message)
                            Log = Log & vbCrLf & "Error: al introducir el miembro al grupo " & ex.Message
                        End Try

                    End If
                End If

                'GRUPOS DE LOS QUE ES MIEMBRO EL GRUPO

                Try
                    ' This part makes the copy a member of the same groups that directly contain
                    ' the original.
                    Log = Log & vbCrLf & "cambios en los grupos de los que es miembro el grupo"


                    Dim groupTMP As List(Of String)
                    ' GetGroupGroups returns the sAMAccountNames of groups whose member attribute
                    ' holds the original's DN; if the original cannot be found it throws, and the
                    ' outer Catch below reports that.
                    groupTMP = GetGroupGroups(Grupo)

                    If (groupTMP.Count > 0) Then
                        For i = 0 To groupTMP.Count - 1

                            ' Computed only for the When test in the Catch list below; the insert
                            ' does not use it.
                            Dim DNGRUPO As String = GenericClass.GetDN(groupTMP.Item(i))
                            Dim GruporAusar As String = groupTMP.Item(i)

                            ' Añadimos la copia del grupo al grupo
                            ' Only the Count of this list is used, and only as the index argument
                            ' above.
                            Dim otmpMember As List(Of String) = GetGroupMembers(GruporAusar)

                            Try
                                ' Appends the value GenericClass.GetDN gives for the copy's name
                                ' to the parent's member list, passing the parent's current member
                                ' count from GetGroupMembers as indice.
                                SetGroupPropertyInsert(GruporAusar, "member", GenericClass.GetDN(GrupoAcopiar), otmpMember.Count)

                            Catch e As System.AccessViolationException
                                MsgBox("Error, por falta de permisos, al añadir el usuario al grupo " & GruporAusar & " " & e.Message)
                                Log = Log & vbCrLf & "Error, por falta de permisos, al añadir el usuario al grupo " & GruporAusar & " " & e.Message


                            Catch e As System.FieldAccessException
                                MsgBox("Error, por falta de permisos, al añadir el usuario al grupo " & GruporAusar & " " & e.Message)
                                Log = Log & vbCrLf & "Error, por falta de permisos, al añadir el usuario al grupo " & GruporAusar & " " & e.Message
                            Catch e As System.MemberAccessException
                                MsgBox("Error, por falta de permisos, al eliminar los grupos de los que es miembro el usuario para posteriormente insertar los nuevos" & e.Message)
                                Log = Log & vbCrLf & "Error por falta de permisos: al eliminar los grupos de los que es miembro el equipo para posteriormente insertar los nuevos" & e.Message
                            Catch e As System.UnauthorizedAccessException
                                MsgBox("Error, por falta de permisos, al eliminar los grupos de los que es miembro el usuario para posteriormente insertar los nuevos" & e.Message)
                                Log = Log & vbCrLf & "Error por falta de permisos: al eliminar los grupos de los que es miembro el equipo para posteriormente insertar los nuevos" & e.Message

                            Catch e As Exception When DNGRUPO = ""
                                ' A filtered Catch: it takes a remaining exception only while
                                ' DNGRUPO is empty; otherwise the exception falls through to the
                                ' general Catch that follows.
                                MsgBox("Error el Grupo al que se quiere añadir el usuario no pude ser vacío " & e.Message)
                                Log = Log & vbCrLf & "Error: el Grupo al que se quiere añadir el usuario no pude ser vacío " & e.Message

                            Catch ex As Exception
                                ' Avisa de que ha habido un error
                                MsgBox("Error al añadir el usuario al grupo " & GruporAusar)
                                ' groupTMP.Item(i) is the same text as GruporAusar, so the log
                                ' line names the parent group that failed.
                                Log = Log & vbCrLf & "Error: al añadir el usuario al grupo " & groupTMP.Item(i) & ex.Message

                            End Try
                        Next

                    End If

                Catch ex As Exception
                    ' Reached by failures outside the per-parent Try, such as GetGroupGroups
                    ' throwing when the original group is not found.
                    MsgBox("Error al copiar los grupos de los que es miembro " & ex.Message)
                    Log = Log & vbCrLf & "Error al copiar los grupos de los que es miembro " & ex.Message

                End Try

                '##############################
                Try
                    ' managedBy holds the owner's DN; it is copied only when the original has one,
                    ' and it is read twice, with one search each time.
                    If (GetGroupProperty(Grupo, "managedBy") <> "") Then
                        SetGroupProperty(GrupoAcopiar, "managedBy", GetGroupProperty(Grupo, "managedBy"))
                    End If
                Catch ex As Exception
                    MsgBox("Error al establecer el administrador del grupo " & ex.Message)
                    Log = Log & vbCrLf & "Error: al establecer el administrador del grupo " & ex.Message
                End Try

                'Copiado de las acl del grupo
                MailClass.CopyAces(Grupo, GrupoAcopiar)
                ' Appended on this path whatever errors were logged before it.
                Log = Log & vbCrLf & "usuario copiado"

                ' The collected text goes to GenericClass.Log with a location built from the
                ' application's folder plus "\Log".
                GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", Log, False, MessageBoxIcon.Asterisk)
            Else
                ' An existing "Copia de" group stops the copy before any change is made.
                MsgBox("Copia de " & Grupo & "ya existe")

            End If

        End If

    End Sub

    Public Shared Sub AddUserToGroup2(ByVal UserName As String, ByVal GroupName As String)

        ' No credentials are set on this root, so both searches run as the identity of the
        ' process; only the group entry below binds with the admin account.
        Dim myDirectoryEntry As New DirectoryEntry("LDAP://" & Settings.ldapServerName & "/" & Settings.ADRoot)
        Dim mySearcher As New DirectorySearcher()

        ' create instance of the DirectoryEntry for the search root
        mySearcher.SearchRoot = myDirectoryEntry
        mySearcher.Filter = "(&(objectClass=user) (sAMAccountName=" + EscapeLdapFilterValue(UserName) + "))"

        ' Find all matches, this should only be 0 (not there) or 1 (there)
        Dim userCol As SearchResultCollection = mySearcher.FindAll()

        ' The first matching user is taken; if no user matches, indexing userCol(0) throws and
        ' nothing in this method catches it.
        Dim de1 As New DirectoryEntry(userCol(0).Path)
        ' create instance of the DirectoryEntry for the search object
        mySearcher.Filter = "(&(objectClass=group) (cn=" + EscapeLdapFilterValue(GroupName) + "))"
        ' The same searcher is reused with a new filter; SearchRoot carries over from the user
        ' search.
        Dim resultCol As SearchResultCollection = mySearcher.FindAll()
        Dim yaEsMiembro As Boolean = False

        If resultCol.Count > 0 Then
            ' "grupo" holds the group entry found by cn.
            Dim grupo As New DirectoryEntry(resultCol(0).Path)
            grupo.Username = Settings.adminLogon
            grupo.Password = Settings.adminPassword
            grupo.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            ' Invoke calls the native ADSI Members method on the group, which returns a COM
            ' collection of its member objects; here it is only enumerated.
            Dim members As Object = grupo.Invoke("Members", Nothing)

            For Each member As Object In CType(members, IEnumerable)
                ' Wrapping the native member object in a DirectoryEntry gives access to its Name.
                Dim entradaMiembro As New DirectoryEntry(member)
                entradaMiembro.Username = Settings.adminLogon
                entradaMiembro.Password = Settings.adminPassword
                entradaMiembro.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

                ' Name is the relative name, for example "CN=Usuario1", not the full DN, so a
                ' member with the same cn in another container also counts as a match.
                Dim nombre As String = entradaMiembro.Name

                If nombre <> de1.Name Then
                    yaEsMiembro = False
                Else
                    ' The first match stops the loop with yaEsMiembro True; a group with no
                    ' members never enters the loop, so the flag stays False and the user is
                    ' added.
                    yaEsMiembro = True
                    Exit For
                End If
            Next
            ' yaEsMiembro is True only when a match was found, and then Add is skipped. Add takes
            ' the ADsPath of the user.
            If Not yaEsMiembro Then grupo.Invoke("Add", de1.Path)
            Try
                ' Commit exceptions of other types, for example COMException, reach the caller,
                ' and Close below is then skipped.
                grupo.CommitChanges()
            Catch e As System.AccessViolationException
                MsgBox("No se tienen permisos para añadir al usuario al grupo " & GroupName & e.Message)
            Catch e As System.ArgumentNullException
                MsgBox("Ni grupo ni usuario puede ser nulo al añadir al usuario al grupo " & GroupName & e.Message)
            End Try
            grupo.Close()

        Else
            ' A missing group is written to the console rather than shown in a MsgBox.
            Console.WriteLine("No existe ese grupo")
        End If
    End Sub

    ''' <summary>
    ''' Adds the object with sAMAccountName Name to the member list of the group with cn GroupName
    ''' by editing the member attribute directly, and skips the add when the DN is already present.
    ''' Nothing is done when GroupName is exactly "Domain Users".
    ''' </summary>
    Public Shared Sub AddToGroup(ByVal Name As String, ByVal GroupName As String)

        Dim myDirectoryEntry As New DirectoryEntry()
        myDirectoryEntry.Username = Settings.adminLogon
        myDirectoryEntry.Password = Settings.adminPassword
        myDirectoryEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim mySearcher As New DirectorySearcher()

        ' create instance of the DirectoryEntry for the search root
        mySearcher.SearchRoot = myDirectoryEntry

        If GroupName <> "Domain Users" Then

            ' This filter has no objectClass term, so a user, computer or group with that
            ' sAMAccountName all qualify, and the first hit is taken.
            mySearcher.Filter = "((sAMAccountName=" + EscapeLdapFilterValue(Name) + "))"

            ' Find all matches, this should only be 0 (not there) or 1 (there)
            Dim userCol As SearchResultCollection = mySearcher.FindAll()
            ' miembro binds without credentials; its distinguishedName is the value written into
            ' the group. With no match, userCol(0) throws to the caller.
            Dim miembro As New DirectoryEntry(userCol(0).Path)
            ' create instance of the DirectorySearcher for the search object
            mySearcher.Filter = "(&(objectClass=group) (cn=" + EscapeLdapFilterValue(GroupName) + "))"
            Dim resultCol As SearchResultCollection = mySearcher.FindAll()
            Dim agregar As Boolean = False
            If resultCol.Count > 0 Then
                Dim grupo As New DirectoryEntry(resultCol(0).Path)
                grupo.Username = Settings.adminLogon
                grupo.Password = Settings.adminPassword
                grupo.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

                ' A group without members has no Value; its first member is added here too.
                If grupo.Properties("member").Value Is Nothing OrElse grupo.Properties("member").Value.GetType() <> GetType(String) Then

                    ' In this branch member is empty or multi-valued;
                    ' PropertyValueCollection.Contains compares the DN with whole values, so a DN
                    ' already present skips both the add and the commit.
                    If Not grupo.Properties("member").Contains(miembro.Properties("distinguishedName").Value.ToString()) Then

                        ' Reloading member just before the insert makes Count match the server's
                        ' current list, so the new DN goes after every value present now.
                        grupo.RefreshCache(New String() {"member"})
                        ' Inserting at index Count appends: with 3 members the DN goes in at index
                        ' 3, the fourth place.
                        grupo.Properties("member").Insert(grupo.Properties("member").Count, miembro.Properties("distinguishedName").Value.ToString())
                        ' This commit is outside any Try, so its exceptions reach the caller.
                        grupo.CommitChanges()

                    End If
                Else

                    ' Here Value is a single String, and Contains is String.Contains, a substring
                    ' test: a DN found anywhere inside the one existing DN counts as already
                    ' present.
                    If Not grupo.Properties("member").Value.Contains(miembro.Properties("distinguishedName").Value.ToString()) Then
                        grupo.RefreshCache(New String() {"member"})

                        ' Index 1 places the new DN right after the single existing member, giving
                        ' a two-value list.
                        grupo.Properties("member").Insert(1, miembro.Properties("distinguishedName").Value.ToString())
                        Try
                            grupo.CommitChanges()
                        Catch e As System.AccessViolationException
                            MsgBox("No se tienen permisos para añadir un miembro al grupo " & GroupName & e.Message)
                        Catch e As System.ArgumentNullException
                            MsgBox("Ni grupo ni el nuevo miembro puede ser nulo al añadir al usuario al grupo " & GroupName & e.Message)
                        End Try
                    End If
                End If
            Else
                Console.WriteLine("No existe ese grupo")
            End If
        End If


    End Sub

    ''' <summary>
    ''' Removes one user from every group whose cn equals Group, by reading each group's member
    ''' list, dropping the values equal to the user's DN and writing the rest back. The user is
    ''' looked up by sAMAccountName among objects of class user only.
    ''' </summary>
    Public Shared Sub RemoveUserMemberOfGroup(ByVal User As String, ByVal Group As String)

        Dim myDirectoryEntry2 As New DirectoryEntry("LDAP://" & Settings.ldapServerName & "/" & Settings.ADRoot)
        myDirectoryEntry2.Username = Settings.adminLogon
        myDirectoryEntry2.Password = Settings.adminPassword
        myDirectoryEntry2.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        ' Both searchers share the admin-credentialed root, so both searches run as the admin
        ' account.
        Dim mySearcherR As New DirectorySearcher(myDirectoryEntry2)
        Dim mySearcher2 As New DirectorySearcher(myDirectoryEntry2)

        mySearcher2.Filter = "(&(objectClass=user) (sAMAccountName=" & EscapeLdapFilterValue(User) & "))"
        mySearcher2.SearchScope = SearchScope.Subtree
        ' Find all matches, this should only be 0 (not there) or 1 (there)
        Dim userCol As SearchResultCollection = mySearcher2.FindAll()
        ' The first matching user is taken; with no match, userCol(0) throws to the caller. oUser
        ' binds without credentials when its distinguishedName is read.
        Dim oUser As New DirectoryEntry(userCol(0).Path)
        Dim oUserDN As String = oUser.Properties("distinguishedName").Value.ToString
        mySearcherR.Filter = "(&(objectClass=group) (cn=" & EscapeLdapFilterValue(Group) & "))"
        mySearcherR.SearchScope = SearchScope.Subtree
        ' Groups in different containers can share a cn, so this may return several, and the loop
        ' below edits all of them.
        Dim resultColR As SearchResultCollection = mySearcherR.FindAll()

        If resultColR.Count > 0 Then

            For Each objResult As SearchResult In resultColR

                Dim grupo As New DirectoryEntry(objResult.Path)
                grupo.Username = Settings.adminLogon
                grupo.Password = Settings.adminPassword
                grupo.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

                ' RefreshCache loads the current member values from the server before they are
                ' compared and rewritten.
                grupo.RefreshCache(New String() {"member"})
                ' Two or more members come back as Object() and one member as a String; the Else
                ' branch handles the single-value case.
                If grupo.Properties("member").Value.GetType() <> GetType(String) Then
                    Dim Objetos() As Object = DirectCast(grupo.Properties("member").Value, Object())
                    Dim ObjetosNeo(Objetos.Length - 1) As String


                    If Objetos IsNot Nothing Then

                        ' The list is cleared in the cache and rebuilt from the saved array, so
                        ' CommitChanges writes only the kept values. Example: members A, U, B
                        ' where U equals oUserDN leave A, B; if U is absent, the same three are
                        ' written back.
                        grupo.Properties("member").Clear()

                        Dim j As Integer = 0
                        For i As Integer = 0 To Objetos.Length - 1

                            ' Whole DN strings are compared, so a value is dropped only when it
                            ' equals the distinguishedName read from the user's entry.
                            If Objetos(i).ToString <> oUserDN Then

                                grupo.Properties("member").Add(Objetos(i))

                            End If

                        Next

                    End If


                Else
                    ' When the only member is the user, the attribute is emptied; a different
                    ' single member is left untouched and the commit then changes nothing.
                    If grupo.Properties("member").Value.ToString = oUserDN Then
                        grupo.Properties("member").Clear()
                    End If

                End If
                Try
                    ' One commit per group, so a listed failure on one group is reported and the
                    ' loop moves on to the next.
                    grupo.CommitChanges()
                Catch e As System.AccessViolationException
                    MsgBox("No se tienen permisos para eliminar el usuario como miembro del grupo " & Group & e.Message)
                Catch e As System.ArgumentException
                    MsgBox("EL grupo o el usuario no tienen el formato adecuado para eliminar el usuario como miembro del grupo " & Group & e.Message)
                Catch e As System.FormatException
                    MsgBox("EL grupo o el usuario no tienen el formato adecuado para eliminar el usuario como miembro del grupo " & Group & e.Message)

                End Try

            Next

        Else
            ' No group with that cn: only the message is shown and nothing changes.
            MsgBox("No encontrado grupo")
        End If

    End Sub

    ''' <summary>
    ''' Same removal as RemoveUserMemberOfGroup, except that the object to remove is found by
    ''' sAMAccountName alone, so a computer or group account can be removed as well as a user.
    ''' </summary>
    Public Shared Sub RemoveMemberOfGroup(ByVal User As String, ByVal Group As String)

        Dim myDirectoryEntry2 As New DirectoryEntry("LDAP://" & Settings.ldapServerName & "/" & Settings.ADRoot)

        myDirectoryEntry2.Username = Settings.adminLogon
        myDirectoryEntry2.Password = Settings.adminPassword
        myDirectoryEntry2.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        Dim mySearcherR As New DirectorySearcher(myDirectoryEntry2)
        Dim mySearcher2 As New DirectorySearcher(myDirectoryEntry2)

        ' The filter has no objectClass term, so the first object of any class with that
        ' sAMAccountName is taken.
        mySearcher2.Filter = "(&(sAMAccountName=" & EscapeLdapFilterValue(User) & "))"

        mySearcher2.SearchScope = SearchScope.Subtree
        ' Find all matches, this should only be 0 (not there) or 1 (there)
        Dim userCol As SearchResultCollection = mySearcher2.FindAll()
        Dim oUser As New DirectoryEntry(userCol(0).Path)
        Dim oUserDN As String = oUser.Properties("distinguishedName").Value.ToString

        mySearcherR.Filter = "(&(objectClass=group) (cn=" & EscapeLdapFilterValue(Group) & "))"

        mySearcherR.SearchScope = SearchScope.Subtree
        Dim resultColR As SearchResultCollection = mySearcherR.FindAll()
        ' Declared outside the loop and reassigned for each group found.
        Dim Objetos() As Object

        If resultColR.Count > 0 Then

            For Each objResult As SearchResult In resultColR

                Dim grupo As New DirectoryEntry(objResult.Path)

                grupo.Username = Settings.adminLogon
                grupo.Password = Settings.adminPassword
                grupo.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

                ' Fresh member values are loaded before each group's list is rebuilt.
                grupo.RefreshCache(New String() {"member"})
                If grupo.Properties("member").Value.GetType() <> GetType(String) Then

                    Objetos = DirectCast(grupo.Properties("member").Value, Object())


                    Dim ObjetosNeo(Objetos.Length - 1) As String


                    If Objetos IsNot Nothing Then

                        ' Same clear-and-rebuild as RemoveUserMemberOfGroup: every value other
                        ' than oUserDN is added back, in its original order.
                        grupo.Properties("member").Clear()

                        Dim j As Integer = 0
                        For i As Integer = 0 To Objetos.Length - 1

                            If Objetos(i).ToString <> oUserDN Then

                                grupo.Properties("member").Add(Objetos(i))

                            End If

                        Next

                    End If


                Else
                    ' A single member equal to the DN empties the attribute; any other single
                    ' member is left as it is.
                    If grupo.Properties("member").Value.ToString = oUserDN Then
                        grupo.Properties("member").Clear()
                    End If

                End If
                Try
                    ' Each group is committed on its own; listed failures are reported and the
                    ' loop continues.
                    grupo.CommitChanges()
                Catch e As System.AccessViolationException
                    MsgBox("No se tienen permisos para eliminar el usuario como miembro del grupo " & Group & e.Message)
                Catch e As System.ArgumentException
                    MsgBox("EL grupo o el usuario no tienen el formato adecuado para eliminar el usuario como miembro del grupo " & Group & e.Message)
                Catch e As System.FormatException
                    MsgBox("EL grupo o el usuario no tienen el formato adecuado para eliminar el usuario como miembro del grupo " & Group & e.Message)

                End Try

            Next

        Else

            MsgBox("No encontrado grupo")

        End If

    End Sub

#Region "Interfaces"

    ''' <summary>
    ''' COM view of the large-integer objects that ADSI returns for 64-bit attributes. The Guid is
    ''' the interface id ADSI uses for IADsLargeInteger; GetGroupPropertyLargeInterval casts to
    ''' ActiveDs.IADsLargeInteger, not to this interface. The properties must stay in this order,
    ''' HighPart before LowPart, because calls go through the COM vtable by position.
    ''' </summary>
    <System.Runtime.InteropServices.ComImportAttribute()> _
    <System.Runtime.InteropServices.GuidAttribute("9068270b-0939-11D1-8be1-00c04fd8d503")> _
    Public Interface IADsLargeInteger

        ''' <summary>
        ''' HighPart carries the upper 32 bits as a signed Integer and LowPart the lower 32 bits,
        ''' which have to be treated as unsigned when the two are combined into one 64-bit number.
        ''' </summary>
        Property HighPart() As Integer
        Property LowPart() As Integer

    End Interface
#End Region

#Region "Properties"

    ' Devuelve una lista con todos los grupos del dominio
    Public Shared Function GetGroupList() As IList(Of String)
        ' Pathless entry: the search covers the default domain of the machine, with the admin
        ' account from Settings.
        Dim myDirectoryEntry As New DirectoryEntry()
        myDirectoryEntry.Username = Settings.adminLogon
        myDirectoryEntry.Password = Settings.adminPassword
        myDirectoryEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        ' create instance of the DirectorySearcher for the search object
        Dim mySearcher As New DirectorySearcher(myDirectoryEntry)
        ' Matches every group object in that domain; the names are read one entry at a time below.
        mySearcher.Filter = "(&(objectClass=group))"
        mySearcher.SearchScope = SearchScope.Subtree
        ' PageSize is not set, so the server's size limit caps how many groups this one FindAll
        ' returns.
        Dim resultCol As SearchResultCollection = mySearcher.FindAll()
        Dim aProperty As String

        Dim Group As New List(Of String)()
        Dim result As SearchResult

        ' Check for user
        Dim de As New DirectoryEntry()

        If resultCol.Count <> 0 Then
            For Each result In resultCol

                Try
                    ' GetDirectoryEntry on a search result binds with the credentials of the
                    ' searcher's root, here the admin account.
                    de = result.GetDirectoryEntry()

                    ' The sAMAccountName goes into the list, so its entries can be passed straight
                    ' to the sAMAccountName-based helpers in this class.
                    aProperty = de.Properties("sAMAccountName").Value.ToString()
                    Group.Add(aProperty)

                Catch E As FormatException
                    MsgBox("Error al acceder al nombre del grupo al crear una lista de todos los que hay en el directorio activo, Error de formato del dato al obtener la lista de los grupos del directorio activo  " & e.Message)
                Catch E As System.AccessViolationException
                    MsgBox("Error al acceder al nombre del grupo al crear una lista de todos los que hay en el directorio activo, No tienes permisos para acceder a este dato de " & e.Message)
                Catch E As System.ArgumentOutOfRangeException
                    MsgBox("Error al acceder al nombre del grupo al crear una lista de todos los que hay en el directorio activo, Se ha intentado obtener un dato con un índice fuera de rango " & e.Message)
                Catch E As System.OperationCanceledException
                    MsgBox("Error al acceder al nombre del grupo al crear una lista de todos los que hay en el directorio activo, Se está intentando obtener un dato involucrado en una operación cancelada " & e.Message)
                Catch E As System.Data.OperationAbortedException
                    MsgBox("Error al acceder al nombre del grupo al crear una lista de todos los que hay en el directorio activo, Se está intentando obtener un dato involucrado en una operación abortada " & e.Message)
                Catch E As System.OutOfMemoryException
                    MsgBox("Error al acceder al nombre del grupo al crear una lista de todos los que hay en el directorio activo, La memoria está totalmente ocupada " & e.Message)
                Catch E As System.FieldAccessException
                    MsgBox("Error al acceder al nombre del grupo al crear una lista de todos los que hay en el directorio activo, Error al acceder a al ubicación física del dato " & e.Message)
                Catch E As System.MissingFieldException
                    MsgBox("Error al acceder al nombre del grupo al crear una lista de todos los que hay en el directorio activo, Error al acceder a al ubicación física del dato, no existe " & e.Message)
                End Try
            Next
        End If

        ' Empty when the domain has no groups; a listed error on one group skips only that group.
        Return Group
    End Function

    ''' <summary>
    ''' Obtiene una propiedad como string de un grupo de directorio activo
    ''' </summary>
    ''' <param name="GName">Nombre de login del grupo</param>
    ''' <param name="GProperty">Propiedad del objeto buscado</param>
    ''' <returns>Valor de la propiedad pedido</returns>
    ''' <remarks>Para el funcionamiento correcto el equipo activo donde se corra el programa ha de estar en el dominio</remarks>
    Public Shared Function GetGroupProperty(ByVal GName As String, ByVal GProperty As String) As String

        ' create instance of the DirectoryEntry for the search root
        Dim myDirectoryEntry As New DirectoryEntry()
        ' Pathless root: the lookup covers the machine's default domain, which the remarks require
        ' the computer to belong to.
        myDirectoryEntry.Username = Settings.adminLogon
        myDirectoryEntry.Password = Settings.adminPassword
        myDirectoryEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        ' create instance of the DirectorySearcher for the search object
        Dim mySearcher As New DirectorySearcher(myDirectoryEntry)
        ' The group is matched by sAMAccountName, the login name, not by cn.
        mySearcher.Filter = "(&(objectClass=group) (sAMAccountName=" & EscapeLdapFilterValue(GName) & "))"
        mySearcher.SearchScope = SearchScope.Subtree

        ' Find all matches, this should only be 0 (not there) or 1 (there)
        Dim resultCol As SearchResultCollection = mySearcher.FindAll()
        Dim result As SearchResult

        ' If = 0 then exit
        If resultCol.Count = 0 Then
            ' A missing group gives "", the same as a missing attribute, so callers cannot tell
            ' the two apart.
            GetGroupProperty = ""
        Else
            ' Only the first match is used.
            result = resultCol.Item(0)
            Try
                ' Each GetDirectoryEntry call creates a new bound entry, so the value is fetched
                ' twice when it is present.
                If result.GetDirectoryEntry.Properties(GProperty).Value IsNot Nothing Then
                    ' ToString renders a single value directly; a multi-valued attribute returns
                    ' Object(), whose ToString is the type name "System.Object[]" rather than the
                    ' values, so a member list of two DNs comes back as that type name.
                    GetGroupProperty = result.GetDirectoryEntry.Properties(GProperty).Value.ToString
                Else
                    GetGroupProperty = ""
                End If

            Catch E As FormatException
                MsgBox("Error al acceder a un atributo del grupo, Error de formato del dato a obtener en  " & GProperty & e.Message)
            Catch E As System.AccessViolationException
                MsgBox("Error al acceder a un atributo del grupo,No tienes permisos para acceder a este dato de " & GProperty & e.Message)
            Catch E As System.ArgumentOutOfRangeException
                MsgBox("Error al acceder a un atributo del grupo,Se ha intentado obtener un dato con un índice fuera de rango " & GProperty & e.Message)
            Catch E As System.OperationCanceledException
                MsgBox("Error al acceder a un atributo del grupo,Se está intentando obtener un dato involucrado en una operación cancelada " & GProperty & e.Message)
            Catch E As System.Data.OperationAbortedException
                MsgBox("Error al acceder a un atributo del grupo,Se está intentando obtener un dato involucrado en una operación abortada " & GProperty & e.Message)
            Catch E As System.OutOfMemoryException
                MsgBox("Error al acceder a un atributo del grupo,La memoria está totalmente ocupada " & GProperty & e.Message)
            Catch E As System.FieldAccessException
                MsgBox("Error al acceder a un atributo del grupo,Error al acceder a al ubicación física del dato " & GProperty & e.Message)
            Catch E As System.MissingFieldException
                MsgBox("Error al acceder a un atributo del grupo,Error al acceder a al ubicación física del dato, no existe " & GProperty & e.Message)
            End Try

        End If
    End Function

    ''' <summary>
    ''' Obtiene una propiedad como string de un grupo para su actualización.
    ''' </summary>
    ''' <param name="GName">Nombre de login del grupo</param>
    ''' <param name="GProperty">Propiedad del objeto buscado</param>
    ''' <returns>Valor de la propiedad pedido</returns>
    ''' <remarks>Para el funcionamiento correcto el equipo activo donde se corra el programa ha de estar en el dominio</remarks>
    Public Shared Function GetGroupPropertyRefresh(ByVal GName As String, ByVal GProperty As String) As String

        ' create instance of the DirectoryEntry for the search root
        Dim myDirectoryEntry As New DirectoryEntry()
        myDirectoryEntry.Username = Settings.adminLogon
        myDirectoryEntry.Password = Settings.adminPassword
        myDirectoryEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        ' create instance of the DirectorySearcher for the search object
        Dim mySearcher As New DirectorySearcher(myDirectoryEntry)
        mySearcher.Filter = "(&(objectClass=group) (sAMAccountName=" & EscapeLdapFilterValue(GName) & "))"
        mySearcher.SearchScope = SearchScope.Subtree

        ' Find all matches, this should only be 0 (not there) or 1 (there)
        Dim resultCol As SearchResultCollection = mySearcher.FindAll()

        ' If = 0 then exit
        If resultCol.Count = 0 Then
            ' A missing group and a missing attribute both give "", as in GetGroupProperty.
            GetGroupPropertyRefresh = ""
        Else
            ' This entry binds without credentials, so the read runs as the process identity, not
            ' as the admin account used for the search.
            Dim de As New DirectoryEntry(resultCol(0).Path)
            Try
                ' RefreshCache with just this one name fetches the attribute fresh from the
                ' server, and also makes constructed attributes such as canonicalName available,
                ' which a plain property load leaves out.
                de.RefreshCache(New String() {GProperty})
                If de.Properties(GProperty).Value IsNot Nothing Then
                    GetGroupPropertyRefresh = de.Properties(GProperty).Value.ToString
                Else
                    GetGroupPropertyRefresh = ""
                End If
            Catch E As FormatException
                MsgBox("Error al acceder a un atributo del grupo,Error de formato del dato a obtener en  " & GProperty & e.Message)
            Catch E As System.AccessViolationException
                MsgBox("Error al acceder a un atributo del grupo,No tienes permisos para acceder a este dato de " & GProperty & e.Message)
            Catch E As System.ArgumentOutOfRangeException
                MsgBox("Error al acceder a un atributo del grupo,Se ha intentado obtener un dato con un índice fuera de rango " & GProperty & e.Message)
            Catch E As System.OperationCanceledException
                MsgBox("Error al acceder a un atributo del grupo,Se está intentando obtener un dato involucrado en una operación cancelada " & GProperty & e.Message)
            Catch E As System.Data.OperationAbortedException
                MsgBox("Error al acceder a un atributo del grupo,Se está intentando obtener un dato involucrado en una operación abortada " & GProperty & e.Message)
            Catch E As System.OutOfMemoryException
                MsgBox("Error al acceder a un atributo del grupo,La memoria está totalmente ocupada " & GProperty & e.Message)
            Catch E As System.FieldAccessException
                MsgBox("Error al acceder a un atributo del grupo,Error al acceder a al ubicación física del dato " & GProperty & e.Message)
            Catch E As System.MissingFieldException
                MsgBox("Error al acceder a un atributo del grupo,Error al acceder a al ubicación física del dato, no existe " & GProperty & e.Message)
            End Try
        End If

    End Function

    ''' <summary>
    ''' Devuelve un objeto generico del AD
    ''' </summary>
    ''' <param name="Grupo">Grupo del que se quiere obtener el objeto</param>
    ''' <param name="Propiedad">Nombre de la propiedad que se quiera obtener</param>
    ''' <returns>Objeto de AD</returns>
    Public Shared Function GetGroupPropertyObject(ByVal Grupo As String, ByVal Propiedad As String) As Object


        ' create instance of the DirectoryEntry for the search root
        Dim myDirectoryEntry As New DirectoryEntry()
        myDirectoryEntry.Username = Settings.adminLogon
        myDirectoryEntry.Password = Settings.adminPassword
        myDirectoryEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        ' create instance of the DirectorySearcher for the search object
        Dim mySearcher As New DirectorySearcher(myDirectoryEntry)
        mySearcher.Filter = "(&(objectClass=group) (sAMAccountName=" & EscapeLdapFilterValue(Grupo) & "))"
        mySearcher.SearchScope = SearchScope.Subtree

        Dim FromAllGroups As New List(Of String)

        mySearcher.SearchScope = SearchScope.Subtree

        ' Find all matches, this should only be 0 (not there) or 1 (there)
        Dim resultCol As SearchResultCollection = mySearcher.FindAll()
        Dim result As SearchResult


        If resultCol.Count = 0 Then
            ' With no group found the result is the Integer 0 boxed as Object, not Nothing, so a
            ' caller's IsNot Nothing test passes and sees an Integer.
            GetGroupPropertyObject = 0
        Else
            ' Only the first match is used.
            result = resultCol.Item(0)
            Try
                ' Value is Nothing for an attribute with no values, the value itself for one, and
                ' Object() for several; that shape is passed on unchanged.
                GetGroupPropertyObject = result.GetDirectoryEntry.Properties(Propiedad).Value
            Catch E As FormatException
                MsgBox("Error al acceder a un atributo del grupo,Error de formato del dato a obtener en  " & Propiedad & e.Message)
            Catch E As System.AccessViolationException
                MsgBox("Error al acceder a un atributo del grupo,No tienes permisos para acceder a este dato de " & Propiedad & e.Message)
            Catch E As System.ArgumentOutOfRangeException
                MsgBox("Error al acceder a un atributo del grupo,Se ha intentado obtener un dato con un índice fuera de rango " & Propiedad & e.Message)
            Catch E As System.OperationCanceledException
                MsgBox("Error al acceder a un atributo del grupo,Se está intentando obtener un dato involucrado en una operación cancelada " & Propiedad & e.Message)
            Catch E As System.Data.OperationAbortedException
                MsgBox("Error al acceder a un atributo del grupo,Se está intentando obtener un dato involucrado en una operación abortada " & Propiedad & e.Message)
            Catch E As System.OutOfMemoryException
                MsgBox("Error al acceder a un atributo del grupo,La memoria está totalmente ocupada " & Propiedad & e.Message)
            Catch E As System.FieldAccessException
                MsgBox("Error al acceder a un atributo del grupo,Error al acceder a al ubicación física del dato " & Propiedad & e.Message)
            Catch E As System.MissingFieldException
                MsgBox("Error al acceder a un atributo del grupo,Error al acceder a al ubicación física del dato, no existe " & Propiedad & e.Message)
            End Try
        End If

    End Function

    ''' <summary>
    ''' Los valores de un atributo multivalor: GetGroupPropertyObject devuelve un solo valor como
    ''' String y varios como Object(), y aquí un solo valor también llega como Object().
    ''' </summary>
    Public Shared Function GetGroupPropertyArray(ByVal Grupo As String, ByVal Propiedad As String) As Object()
        Dim valor As Object = GetGroupPropertyObject(Grupo, Propiedad)
        ' One String value, for example a single member DN, becomes a one-element array.
        If TypeOf valor Is String Then Return New Object() {valor}
        ' Nothing, for an attribute without values, is returned as Nothing rather than as an empty
        ' array; an Object() passes through unchanged.
        Return valor
    End Function

    ''' <summary>
    ''' Devuelve el atributo logon del grupo
    ''' </summary>
    ''' <param name="UserDN">Grupo del que se quiere obtener el nombre de login</param>
    ''' <returns>Nombre del login</returns>
    Public Shared Function GetGrouplogonN(ByVal UserDN As String) As String
        ' create instance of the DirectoryEntry 
        Dim myDirectoryEntry As New DirectoryEntry()
        myDirectoryEntry.Username = Settings.adminLogon
        myDirectoryEntry.Password = Settings.adminPassword
        myDirectoryEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        ' create instance of the DirectorySearcher for the search object
        Dim mySearcher As New DirectorySearcher(myDirectoryEntry)

        ' The parameter is a group DN; escaping turns any backslash in it into \5c, which the
        ' filter reads back as a literal backslash, so "CN=Ventas\, Norte,OU=G" is sent as
        ' "CN=Ventas\5c, Norte,OU=G" and still matches.
        mySearcher.Filter = "(&(objectClass=group) (distinguishedName=" & EscapeLdapFilterValue(UserDN) & "))"
        mySearcher.SearchScope = SearchScope.Subtree

        ' Find all matches, this should only be 0 (not there) or 1 (there)
        Dim resultCol As SearchResultCollection = mySearcher.FindAll()
        If resultCol.Count = 0 Then
            ' Both a missing group and a group without sAMAccountName yield this fixed text.
            GetGrouplogonN = "No hay Datos"
        Else
            Try
                Dim result As SearchResult = resultCol.Item(0)
                If result.GetDirectoryEntry.Properties("sAMAccountName").Value IsNot Nothing Then
                    GetGrouplogonN = result.GetDirectoryEntry.Properties("sAMAccountName").Value.ToString
                Else
                    GetGrouplogonN = "No hay Datos"
                End If
            Catch E As FormatException
                MsgBox("Error al acceder al nombre de login del grupo, Error de formato del nombre de login a obtener en  " & UserDN & e.Message)
            Catch E As System.AccessViolationException
                MsgBox("Error al acceder al nombre de login del grupo, No tienes permisos para acceder al nombre de login de " & UserDN & e.Message)
            Catch E As System.ArgumentOutOfRangeException
                MsgBox("Error al acceder al nombre de login del grupo, Se ha intentado obtener un dato con un índice fuera de rango " & UserDN & e.Message)
            Catch E As System.OperationCanceledException
                MsgBox("Error al acceder al nombre de login del grupo, Se está intentando obtener un dato involucrado en una operación cancelada " & UserDN & e.Message)
            Catch E As System.Data.OperationAbortedException
                MsgBox("Error al acceder al nombre de login del grupo, Se está intentando obtener un dato involucrado en una operación abortada " & UserDN & e.Message)
            Catch E As System.OutOfMemoryException
                MsgBox("Error al acceder al nombre de login del grupo, La memoria está totalmente ocupada " & UserDN & e.Message)
            Catch E As System.FieldAccessException
                MsgBox("Error al acceder al nombre de login del grupo, Error al acceder a al ubicación física del dato " & UserDN & e.Message)
            Catch E As System.MissingFieldException
                MsgBox("Error al acceder al nombre de login del grupo, Error al acceder a al ubicación física del dato, no existe " & UserDN & e.Message)
            End Try
        End If

    End Function

    ' Devuelve los grupos de los que es miembro el grupo
    Public Shared Function GetGroupGroups(ByVal GName As String) As List(Of String)
        ' create instance of the DirectoryEntry 
        Dim myDirectoryEntry As New DirectoryEntry()
        myDirectoryEntry.Username = Settings.adminLogon
        myDirectoryEntry.Password = Settings.adminPassword
        myDirectoryEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        ' create instance of the DirectorySearcher for the search object
        Dim mySearcher As New DirectorySearcher(myDirectoryEntry)
        mySearcher.Filter = "(&(objectClass=group) (sAMAccountName=" & EscapeLdapFilterValue(GName) & "))"
        mySearcher.SearchScope = SearchScope.Subtree

        ' Find all matches, this should only be 0 (not there) or 1 (there)
        Dim resultCol As SearchResultCollection = mySearcher.FindAll()
        ' Takes the first group with that sAMAccountName; if none exists, Item(0) throws and the
        ' exception leaves this method, which CopyGroup's outer Try then reports.
        Dim directoryObject As New DirectoryEntry(resultCol.Item(0).Path)
        ' directoryObject binds without credentials to read the DN.
        Dim GroupDN As String = directoryObject.Properties("distinguishedName").Value.ToString()

        ' create instance of the DirectoryEntry 
        Dim myDirectoryEntry2 As New DirectoryEntry()
        myDirectoryEntry2.Username = Settings.adminLogon
        myDirectoryEntry2.Password = Settings.adminPassword
        myDirectoryEntry2.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        ' create instance of the DirectorySearcher for the search object
        Dim mySearcher2 As New DirectorySearcher(myDirectoryEntry2)
        ' member equal to the DN finds only the groups that list this group directly; groups that
        ' contain it through another group are not returned.
        mySearcher2.Filter = "(&(objectClass=group) (member=" & EscapeLdapFilterValue(GroupDN) & "))"
        mySearcher2.SearchScope = SearchScope.Subtree
        Dim resultCol2 As SearchResultCollection = mySearcher2.FindAll()

        Dim GroupGroups As New List(Of String)

        Dim i As Integer = 1

        For Each result As SearchResult In resultCol2


            Try
                ' Each parent is bound without credentials to read its sAMAccountName, which is
                ' what the list holds.
                Dim group As New DirectoryEntry(result.Path)
                GroupGroups.Add(group.Properties("sAMAccountName").Value.ToString())

            Catch E As FormatException
                MsgBox("Error al acceder a los grupos de los que es miembro el grupo, Error de formato del nombre de login a obtener en  " & GName & e.Message)
            Catch E As System.AccessViolationException
                MsgBox("Error al acceder a los grupos de los que es miembro el grupo, No tienes permisos para acceder al nombre de login de " & GName & e.Message)
            Catch E As System.ArgumentOutOfRangeException
                MsgBox("Error al acceder a los grupos de los que es miembro el grupo, Se ha intentado obtener un dato con un índice fuera de rango " & GName & e.Message)
            Catch E As System.OperationCanceledException
                MsgBox("Error al acceder a los grupos de los que es miembro el grupo, Se está intentando obtener un dato involucrado en una operación cancelada " & GName & e.Message)
            Catch E As System.Data.OperationAbortedException
                MsgBox("Error al acceder a los grupos de los que es miembro el grupo, Se está intentando obtener un dato involucrado en una operación abortada " & GName & e.Message)
            Catch E As System.OutOfMemoryException
                MsgBox("Error al acceder a los grupos de los que es miembro el grupo, La memoria está totalmente ocupada " & GName & e.Message)
            Catch E As System.FieldAccessException
                MsgBox("Error al acceder a los grupos de los que es miembro el grupo, Error al acceder a al ubicación física del dato " & GName & e.Message)
            Catch E As System.MissingFieldException
                MsgBox("Error al acceder a los grupos de los que es miembro el grupo, Error al acceder a al ubicación física del dato, no existe " & GName & e.Message)
            End Try

        Next
        ' An empty list when the group belongs to no other group.
        Return GroupGroups

    End Function

    ' Devuelve los miembros del grupo
    Public Shared Function GetGroupMembers(ByVal GName As String) As List(Of String)
        ' create instance of the DirectoryEntry 
        Dim myDirectoryEntry As New DirectoryEntry()
        myDirectoryEntry.Username = Settings.adminLogon
        myDirectoryEntry.Password = Settings.adminPassword
        myDirectoryEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        ' create instance of the DirectorySearcher for the search object
        Dim mySearcher As New DirectorySearcher(myDirectoryEntry)
        mySearcher.Filter = "(&(objectClass=group) (sAMAccountName=" & EscapeLdapFilterValue(GName) & "))"
        mySearcher.SearchScope = SearchScope.Subtree

        ' Find all matches, this should only be 0 (not there) or 1 (there)
        Dim resultCol As SearchResultCollection = mySearcher.FindAll()

        Dim GroupMembers As New List(Of String)

        'Búscamos el grupo buscado
        If resultCol.Count > 0 Then
            ' Only the first group match is used; its DN drives the member search.
            Dim groupDSA As New DirectoryEntry(resultCol.Item(0).Path)
            Dim groupDN As String = groupDSA.Properties("distinguishedName").Value.ToString()
            Dim groupMembersDSA As New DirectoryEntry
            groupMembersDSA.Username = Settings.adminLogon
            groupMembersDSA.Password = Settings.adminPassword
            groupMembersDSA.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            ' Buscamos los miembros del grupo
            Dim mySearcher2 As New DirectorySearcher(groupMembersDSA)
            ' memberOf is the back-link the directory keeps for group membership, so this finds
            ' objects of any class that are direct members. Objects that belong only through their
            ' primary group, held in primaryGroupID rather than in member, are not returned.
            mySearcher2.Filter = "(&(memberOf=" & EscapeLdapFilterValue(groupDN) & "))"
            mySearcher2.SearchScope = SearchScope.Subtree
            Dim resultCol2 As SearchResultCollection = mySearcher2.FindAll()

            If resultCol2.Count > 0 Then
                Dim i As Integer = 1
                For Each resul As SearchResult In resultCol2
                    Try
                        Dim group As New DirectoryEntry(resul.Path)
                        group.Username = Settings.adminLogon
                        group.Password = Settings.adminPassword
                        group.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
                        ' The list holds sAMAccountNames, not DNs; CopyGroup uses only its Count.
                        GroupMembers.Add(group.Properties("sAMAccountName").Value.ToString())
                    Catch E As FormatException
                        MsgBox("Error al acceder a los miembros del grupo, Error de formato del nombre de login al obtener los miembros del grupo  " & GName & e.Message)
                    Catch E As System.AccessViolationException
                        MsgBox("Error al acceder a los miembros del grupo, No tienes permisos para acceder a los miembros de " & GName & e.Message)
                    Catch E As System.ArgumentOutOfRangeException
                        MsgBox("Error al acceder a los miembros del grupo, Se ha intentado obtener un dato con un índice fuera de rango " & GName & e.Message)
                    Catch E As System.OperationCanceledException
                        MsgBox("Error al acceder a los miembros del grupo, Se está intentando obtener un dato involucrado en una operación cancelada " & GName & e.Message)
                    Catch E As System.Data.OperationAbortedException
                        MsgBox("Error al acceder a los miembros del grupo, Se está intentando obtener un dato involucrado en una operación abortada " & GName & e.Message)
                    Catch E As System.OutOfMemoryException
                        MsgBox("Error al acceder a los miembros del grupo, La memoria está totalmente ocupada " & GName & e.Message)
                    Catch E As System.FieldAccessException
                        MsgBox("Error al acceder a los miembros del grupo, Error al acceder a al ubicación física del dato " & GName & e.Message)
                    Catch E As System.MissingFieldException
                        MsgBox("Error al acceder a los miembros del grupo, Error al acceder a al ubicación física del dato, no existe " & GName & e.Message)
                    End Try

                Next
            End If
        Else
            ' A missing group shows this message and returns an empty list, so Count is 0.
            MsgBox("no encuentro grupo")
        End If
        Return GroupMembers

    End Function

    ''' <summary>
    ''' Obtiene un dato tipo "bool" de un grupo que se corresponda con el nombre de login
    ''' </summary>
    ''' <param name="GName">Variable que contiene el nombre de login</param>
    ''' <param name="GProperty">Variable que contienen la propiedad buscada</param>
    ''' <returns>Valor de la propiedad buscada</returns>
    Public Shared Function GetGroupPropertyBool(ByVal GName As String, ByVal GProperty As String) As Boolean
        ' create instance of the DirectoryEntry 
        Dim myDirectoryEntry As New DirectoryEntry()
        myDirectoryEntry.Username = Settings.adminLogon
        myDirectoryEntry.Password = Settings.adminPassword
        myDirectoryEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        ' create instance of the DirectorySearcher for the search object
        Dim mySearcher As New DirectorySearcher(myDirectoryEntry)
        mySearcher.Filter = "(&(objectClass=group) (sAMAccountName=" & EscapeLdapFilterValue(GName) & "))"
        mySearcher.SearchScope = SearchScope.Subtree

        ' Find all matches, this should only be 0 (not there) or 1 (there)
        Dim resultCol As SearchResultCollection = mySearcher.FindAll()
        Dim result As SearchResult

        If resultCol.Count = 0 Then
            ' With no group the message is shown and the function returns False, the Boolean
            ' default, since nothing is assigned on this branch.
            MsgBox("Vacio")
        Else
            result = resultCol.Item(0)
            Try
                ' CBool turns Nothing, an absent attribute, into False, and a stored Boolean or
                ' text such as "TRUE" into True.
                GetGroupPropertyBool = CBool(result.GetDirectoryEntry.Properties(GProperty).Value)
            Catch E As FormatException
                MsgBox("Error al acceder a un atributo del grupo, Error de formato del dato a obtener en  " & GProperty & e.Message)
            Catch E As System.AccessViolationException
                MsgBox("Error al acceder a un atributo del grupo, No tienes permisos para acceder a este dato de " & GProperty & e.Message)
            Catch E As System.ArgumentOutOfRangeException
                MsgBox("Error al acceder a un atributo del grupo, Se ha intentado obtener un dato con un índice fuera de rango " & GProperty & e.Message)
            Catch E As System.OperationCanceledException
                MsgBox("Error al acceder a un atributo del grupo, Se está intentando obtener un dato involucrado en una operación cancelada " & GProperty & e.Message)
            Catch E As System.Data.OperationAbortedException
                MsgBox("Error al acceder a un atributo del grupo, Se está intentando obtener un dato involucrado en una operación abortada " & GProperty & e.Message)
            Catch E As System.OutOfMemoryException
                MsgBox("Error al acceder a un atributo del grupo, La memoria está totalmente ocupada " & GProperty & e.Message)
            Catch E As System.FieldAccessException
                MsgBox("Error al acceder a un atributo del grupo, Error al acceder a un atributo del grupo, Error al acceder a al ubicación física del dato " & GProperty & e.Message)
            Catch E As System.MissingFieldException
                MsgBox("Error al acceder a un atributo del grupo, Error al acceder a al ubicación física del dato, no existe " & GProperty & e.Message)
            End Try

        End If

    End Function

    ''' <summary>
    ''' Obtiene un dato tipo "int" de un grupo que se corresponda con el nombre de login
    ''' </summary>
    ''' <param name="GName">Variable que contiene el nombre de login</param>
    ''' <param name="GProperty">Variable que contienen la propiedad buscada</param>
    ''' <returns>Valor de la propiedad buscada</returns>
    Public Shared Function GetGroupPropertyInteger(ByVal GName As String, ByVal GProperty As String) As Integer
        Dim myDirectoryEntry As New DirectoryEntry()
        myDirectoryEntry.Username = Settings.adminLogon
        myDirectoryEntry.Password = Settings.adminPassword
        myDirectoryEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        ' create instance of the DirectorySearcher for the search object
        Dim mySearcher As New DirectorySearcher(myDirectoryEntry)
        mySearcher.Filter = "(&(objectClass=group) (sAMAccountName=" & EscapeLdapFilterValue(GName) & "))"
        mySearcher.SearchScope = SearchScope.Subtree

        ' Find all matches, this should only be 0 (not there) or 1 (there)
        Dim resultCol As SearchResultCollection = mySearcher.FindAll()
        Dim de As DirectoryEntry

        If resultCol.Count = 0 Then
            MsgBox("Error obteniendo dato")
            ' -1 marks a missing group; an absent attribute gives 0 instead, because CInt(Nothing)
            ' is 0.
            GetGroupPropertyInteger = -1
        Else
            ' Bound without credentials, so the attribute is read as the process identity.
            de = New DirectoryEntry(resultCol(0).Path)
            Try
                GetGroupPropertyInteger = CInt(de.Properties(GProperty).Value)
            Catch E As FormatException
                MsgBox("Error al acceder a un atributo del grupo, Error de formato del dato a obtener en  " & GProperty & e.Message)
            Catch E As System.AccessViolationException
                MsgBox("Error al acceder a un atributo del grupo, No tienes permisos para acceder a este dato de " & GProperty & e.Message)
            Catch E As System.ArgumentOutOfRangeException
                MsgBox("Error al acceder a un atributo del grupo, Se ha intentado obtener un dato con un índice fuera de rango " & GProperty & e.Message)
            Catch E As System.OperationCanceledException
                MsgBox("Error al acceder a un atributo del grupo, Error al acceder a un atributo del grupo, Se está intentando obtener un dato involucrado en una operación cancelada " & GProperty & e.Message)
            Catch E As System.Data.OperationAbortedException
                MsgBox("Error al acceder a un atributo del grupo, Se está intentando obtener un dato involucrado en una operación abortada " & GProperty & e.Message)
            Catch E As System.OutOfMemoryException
                MsgBox("Error al acceder a un atributo del grupo, La memoria está totalmente ocupada " & GProperty & e.Message)
            Catch E As System.FieldAccessException
                MsgBox("Error al acceder a un atributo del grupo, Error al acceder a al ubicación física del dato " & GProperty & e.Message)
            Catch E As System.MissingFieldException
                MsgBox("Error al acceder a un atributo del grupo, Error al acceder a al ubicación física del dato, no existe " & GProperty & e.Message)
            End Try
        End If

    End Function

    ''' <summary>
    ''' Obtiene un dato tipo "IdentifierAuthority" de un grupo que se corresponda con el nombre de login
    ''' </summary>
    ''' <param name="GName">Variable que contiene el nombre de login</param>
    ''' <param name="GProperty">Variable que contienen la propiedad buscada</param>
    ''' <returns>Valor de la propiedad buscada.</returns>
    Public Shared Function GetGroupPropertyOIdentifier(ByVal GName As String, ByVal GProperty As String) As String
        ' create instance of the DirectoryEntry 
        Dim myDirectoryEntry As New DirectoryEntry()
        myDirectoryEntry.Username = Settings.adminLogon
        myDirectoryEntry.Password = Settings.adminPassword
        myDirectoryEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        ' create instance of the DirectorySearcher for the search object
        Dim mySearcher As New DirectorySearcher(myDirectoryEntry)
        mySearcher.Filter = "(&(objectClass=group) (sAMAccountName=" & EscapeLdapFilterValue(GName) & "))"
        mySearcher.SearchScope = SearchScope.Subtree

        ' Find all matches, this should only be 0 (not there) or 1 (there)
        Dim resultCol As SearchResultCollection = mySearcher.FindAll()

        If resultCol.Count = 0 Then
            GetGroupPropertyOIdentifier = ""
        Else
            Dim de As New DirectoryEntry(resultCol(0).Path)
            Try
                If de.Properties(GProperty).Value IsNot Nothing Then
                    ' DirectCast needs Value to be an Object() array, the shape
                    ' PropertyValueCollection gives for two or more values.
                    Dim tmpIt As Object() = DirectCast(de.Properties(GProperty).Value, Object())
                    ' The last value is returned: for objectClass, which on a group reads {"top",
                    ' "group"}, the result is "group".
                    GetGroupPropertyOIdentifier = tmpIt(tmpIt.Length - 1).ToString
                Else
                    GetGroupPropertyOIdentifier = ""
                End If
            Catch E As FormatException
                MsgBox("Error al acceder a un atributo del grupo, Error de formato del dato a obtener en  " & GProperty & e.Message)
            Catch E As System.AccessViolationException
                MsgBox("Error al acceder a un atributo del grupo, No tienes permisos para acceder a este dato de " & GProperty & e.Message)
            Catch E As System.ArgumentOutOfRangeException
                MsgBox("Error al acceder a un atributo del grupo, Se ha intentado obtener un dato con un índice fuera de rango " & GProperty & e.Message)
            Catch E As System.OperationCanceledException
                MsgBox("Error al acceder a un atributo del grupo, Se está intentando obtener un dato involucrado en una operación cancelada " & GProperty & e.Message)
            Catch E As System.Data.OperationAbortedException
                MsgBox("Error al acceder a un atributo del grupo, Se está intentando obtener un dato involucrado en una operación abortada " & GProperty & e.Message)
            Catch E As System.OutOfMemoryException
                MsgBox("Error al acceder a un atributo del grupo, La memoria está totalmente ocupada " & GProperty & e.Message)
            Catch E As System.FieldAccessException
                MsgBox("Error al acceder a un atributo del grupo, Error al acceder a al ubicación física del dato " & GProperty & e.Message)
            Catch E As System.MissingFieldException
                MsgBox("Error al acceder a un atributo del grupo, Error al acceder a al ubicación física del dato, no existe " & GProperty & e.Message)
            End Try
        End If
    End Function

    ''' <summary>
    ''' Obtiene un dato tipo "LargeInteger" de un grupo que se corresponda con el nombre de login
    ''' </summary>
    ''' <param name="GName">Variable que contiene el nombre de login</param>
    ''' <param name="GProperty">Variable que contienen la propiedad buscada</param>
    ''' <returns>Valor de la propiedad buscada</returns>
    Public Shared Function GetGroupPropertyLargeInterval(ByVal GName As String, ByVal GProperty As String) As String

        ' create instance of the DirectoryEntry 
        Dim myDirectoryEntry As New DirectoryEntry()
        myDirectoryEntry.Username = Settings.adminLogon
        myDirectoryEntry.Password = Settings.adminPassword
        myDirectoryEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        ' create instance of the DirectorySearcher for the search object
        Dim mySearcher As New DirectorySearcher(myDirectoryEntry)
        mySearcher.Filter = "(&(objectClass=group) (sAMAccountName=" & EscapeLdapFilterValue(GName) & "))"
        mySearcher.SearchScope = SearchScope.Subtree

        ' Find all matches, this should only be 0 (not there) or 1 (there)
        Dim resultCol As SearchResultCollection = mySearcher.FindAll()
        Dim LLow As Integer
        Dim LHigh As Integer
        Dim eAccountExpires As ActiveDs.IADsLargeInteger
        Dim de As DirectoryEntry
        Dim LAccountExpires As Int64
        Dim ByteArray As Byte()

        If resultCol.Count = 0 Then
            GetGroupPropertyLargeInterval = ""
        Else
            de = New DirectoryEntry(resultCol(0).Path)
            ' Eight bytes, room for the two 32-bit halves of the large integer.
            ByteArray = New Byte(7) {}
            ' This cast and the reads of LowPart and HighPart run before the Try, so none of the
            ' Catch clauses below cover them. A missing value gives zeros here and "" from the
            ' IsNot Nothing test below.
            eAccountExpires = CType(de.Properties(GProperty).Value, ActiveDs.IADsLargeInteger)
            LLow = If(eAccountExpires Is Nothing, 0, eAccountExpires.LowPart)
            LHigh = If(eAccountExpires Is Nothing, 0, eAccountExpires.HighPart)
            ' On a little-endian machine the low half fills bytes 0 to 3 and the high half bytes 4
            ' to 7, so ToInt64 rebuilds the 64-bit value. Example: LowPart -1 (all bits set) with
            ' HighPart 0 gives 4294967295; LowPart 0 with HighPart 1 gives 4294967296.
            BitConverter.GetBytes(LLow).CopyTo(ByteArray, 0)
            BitConverter.GetBytes(LHigh).CopyTo(ByteArray, 4)
            LAccountExpires = BitConverter.ToInt64(ByteArray, 0)
            Try

                If de.Properties(GProperty).Value IsNot Nothing Then
                    ' The Int64 is converted to its decimal text for the String result, for
                    ' example "4294967296".
                    GetGroupPropertyLargeInterval = LAccountExpires
                Else
                    GetGroupPropertyLargeInterval = ""
                End If

            Catch E As FormatException
                MsgBox("Error al acceder a un atributo del grupo, Error de formato del dato a obtener en  " & GProperty & e.Message)
            Catch E As System.AccessViolationException
                MsgBox("Error al acceder a un atributo del grupo, No tienes permisos para acceder a este dato de " & GProperty & e.Message)
            Catch E As System.ArgumentOutOfRangeException
                MsgBox("Error al acceder a un atributo del grupo, Se ha intentado obtener un dato con un índice fuera de rango " & GProperty & e.Message)
            Catch E As System.OperationCanceledException
                MsgBox("Error al acceder a un atributo del grupo, Se está intentando obtener un dato involucrado en una operación cancelada " & GProperty & e.Message)
            Catch E As System.Data.OperationAbortedException
                MsgBox("Error al acceder a un atributo del grupo, Se está intentando obtener un dato involucrado en una operación abortada " & GProperty & e.Message)
            Catch E As System.OutOfMemoryException
                MsgBox("Error al acceder a un atributo del grupo, La memoria está totalmente ocupada " & GProperty & e.Message)
            Catch E As System.FieldAccessException
                MsgBox("Error al acceder a un atributo del grupo, Error al acceder a al ubicación física del dato " & GProperty & e.Message)
            Catch E As System.MissingFieldException
                MsgBox("Error al acceder a un atributo del grupo, Error al acceder a al ubicación física del dato, no existe " & GProperty & e.Message)
            End Try

        End If

    End Function

    ''' <summary>
    ''' Obtiene el nombre de login de un grupo a partir de su CN
    ''' </summary>
    ''' <param name="UserDN">Variable que contiene el CN del grupo</param>
    ''' <returns>Nombre de login de la cuenta pedida</returns>
    Public Shared Function GetGrouplogonNCN(ByVal UserDN As String) As String
        ' create instance of the DirectoryEntry 
        Dim myDirectoryEntry As New DirectoryEntry()
        myDirectoryEntry.Username = Settings.adminLogon
        myDirectoryEntry.Password = Settings.adminPassword
        myDirectoryEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        ' create instance of the DirectorySearcher for the search object
        Dim mySearcher As New DirectorySearcher(myDirectoryEntry)
        ' UserDN is matched against cn, so it takes the group's common name, and the result is
        ' that group's sAMAccountName.
        mySearcher.Filter = "(&(objectClass=group) (cn=" & EscapeLdapFilterValue(UserDN) & "))"

        mySearcher.SearchScope = SearchScope.Subtree

        ' Find all matches, this should only be 0 (not there) or 1 (there)
        Dim resultCol As SearchResultCollection = mySearcher.FindAll()

        Dim result As SearchResult

        If resultCol.Count = 0 Then
            ' A missing group and a missing sAMAccountName both give this fixed text.
            GetGrouplogonNCN = "No hay Datos"
        Else
            result = resultCol.Item(0)
            Try
                If result.GetDirectoryEntry.Properties("sAMAccountName").Value IsNot Nothing Then
                    GetGrouplogonNCN = result.GetDirectoryEntry.Properties("sAMAccountName").Value.ToString
                Else
                    GetGrouplogonNCN = "No hay Datos"
                End If

            Catch E As FormatException
                MsgBox("Error al acceder al nombre canónico del grupo, Error de formato del nombre de login a obtener  " & e.Message)
            Catch E As System.AccessViolationException
                MsgBox("Error al acceder al nombre canónico del grupo, No tienes permisos para acceder al nombre de login " & e.Message)
            Catch E As System.ArgumentOutOfRangeException
                MsgBox("Error al acceder al nombre canónico del grupo, Se ha intentado obtener un dato con un índice fuera de rango " & e.Message)
            Catch E As System.OperationCanceledException
                MsgBox("Error al acceder al nombre canónico del grupo, Se está intentando obtener un dato involucrado en una operación cancelada " & e.Message)
            Catch E As System.Data.OperationAbortedException
                MsgBox("Error al acceder al nombre canónico del grupo, Se está intentando obtener un dato involucrado en una operación abortada " & e.Message)
            Catch E As System.OutOfMemoryException
                MsgBox("Error al acceder al nombre canónico del grupo, La memoria está totalmente ocupada " & e.Message)
            Catch E As System.FieldAccessException
                MsgBox("Error al acceder al nombre canónico del grupo, Error al acceder a al ubicación física del dato " & e.Message)
            Catch E As System.MissingFieldException
                MsgBox("Error al acceder al nombre canónico del grupo, Error al acceder a al ubicación física del dato, no existe " & e.Message)
            End Try

        End If

    End Function
#End Region

#Region "Group Property Aplication"

    ''' <summary>
    ''' Lists Exchange administrative groups as "organization/admin group" pairs of cn values. It
    ''' reads the configuration partition's DN from RootDSE, finds msExchOrganizationContainer
    ''' objects there, and searches under each one for msExchAdminGroup objects.
    ''' </summary>
    Public Shared Function CargarAdminGroup() As List(Of String)
        Dim listaAdmin As New List(Of String)

        ' create instance of the DirectoryEntry to get the configuration context path of the domain, 
        ' we will need it when creating the DirectorySearcher instance
        Dim RootUserEntry As New DirectoryEntry("LDAP://RootDSE")
        RootUserEntry.Username = Settings.adminLogon
        RootUserEntry.Password = Settings.adminPassword
        RootUserEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        ' create the LDAP path of the configuration context, needed by the DirectoryEntry
        Dim LDAPPath As String = "LDAP://" + RootUserEntry.Properties("configurationNamingContext").Value
        Const routingGroupPropertyName As String = "cn"

        ' create input params for this method
        Dim paramDirectoryEntry As New DirectoryEntry(LDAPPath)
        paramDirectoryEntry.Username = Settings.adminLogon
        paramDirectoryEntry.Password = Settings.adminPassword
        paramDirectoryEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        Dim paramDirectorySearcher As New DirectorySearcher(paramDirectoryEntry)
        ' Exchange organization containers are stored in the configuration partition, which a
        ' search of the domain partition would not reach.
        paramDirectorySearcher.Filter = "(&(objectCategory=msExchOrganizationContainer))"
        paramDirectorySearcher.SearchScope = SearchScope.Subtree
        ' find all matches, this should be only 1 organization

        Dim groupRouting As SearchResultCollection = paramDirectorySearcher.FindAll()


        For Each routingResult As SearchResult In groupRouting
            ' create instance of the DirectoryEntry
            ' create instance of the DirectorySearcher
            Dim routingGroupUsers As New DirectoryEntry(routingResult.Path)
            ' This entry gets the admin account but no AuthenticationType assignment, so the
            ' DirectoryEntry default applies.
            routingGroupUsers.Username = Settings.adminLogon
            routingGroupUsers.Password = Settings.adminPassword
            Dim searchRoutingGroupUsers As New DirectorySearcher(routingGroupUsers)
            ' set the filter to search for the administrative groups
            searchRoutingGroupUsers.Filter = "(&(objectCategory=msExchAdminGroup))"
            ' search and get all the results
            searchRoutingGroupUsers.SearchScope = SearchScope.Subtree
            ' The search from each organization covers its whole subtree, so admin groups at any
            ' depth under it are returned.
            Dim groupshomeServers As SearchResultCollection = searchRoutingGroupUsers.FindAll()
            ' loop through all results
            For Each homeServerResult As SearchResult In groupshomeServers

                Try
                    ' Both cn values are read through bound entries: organization "Org1" with
                    ' admin group "Grupo1" gives "Org1/Grupo1". With several organizations the
                    ' pairs come grouped by organization.
                    listaAdmin.Add(routingResult.GetDirectoryEntry.Properties(routingGroupPropertyName).Value.ToString() + "/" + homeServerResult.GetDirectoryEntry.Properties(routingGroupPropertyName).Value.ToString())

                Catch E As FormatException
                    MsgBox("Error al acceder al grupo administrativo del correo del grupo, Error de formato al obtener los grupos administrativos del directorio activo  " & e.Message)
                Catch E As System.AccessViolationException
                    MsgBox("Error al acceder al grupo administrativo del correo del grupo, No tienes permisos para acceder a los grupos administrativos del directorio activo " & e.Message)
                Catch E As System.ArgumentOutOfRangeException
                    MsgBox("Error al acceder al grupo administrativo del correo del grupo, Se ha intentado obtener un dato con un índice fuera de rango " & e.Message)
                Catch E As System.OperationCanceledException
                    MsgBox("Error al acceder al grupo administrativo del correo del grupo, Se está intentando obtener un dato involucrado en una operación cancelada " & e.Message)
                Catch E As System.Data.OperationAbortedException
                    MsgBox("Error al acceder al grupo administrativo del correo del grupo, Se está intentando obtener un dato involucrado en una operación abortada " & e.Message)
                Catch E As System.OutOfMemoryException
                    MsgBox("Error al acceder al grupo administrativo del correo del grupo, La memoria está totalmente ocupada " & e.Message)
                Catch E As System.FieldAccessException
                    MsgBox("Error al acceder al grupo administrativo del correo del grupo, Error al acceder a al ubicación física del dato " & e.Message)
                Catch E As System.MissingFieldException
                    MsgBox("Error al acceder al grupo administrativo del correo del grupo, Error al acceder a al ubicación física del dato, no existe " & e.Message)
                End Try

            Next
        Next

        ' Empty when the forest has no Exchange organization container.
        Return listaAdmin
    End Function


#End Region

#Region "Set Property"

    ''' <summary>
    ''' Define un valor para el atributo definido de un grupo de directorio activo
    ''' </summary>
    ''' <param name="GName">Nombre de login del grupo</param>
    ''' <param name="GProperty">Propiedad a cambiar</param>
    ''' <param name="Datos">Dato a asignar</param>
    Public Shared Sub SetGroupProperty(ByVal GName As String, ByVal GProperty As String, ByVal Datos As String)
        Dim myDirectoryEntry As New DirectoryEntry()
        myDirectoryEntry.Username = Settings.adminLogon
        myDirectoryEntry.Password = Settings.adminPassword
        myDirectoryEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        ' create instance of the DirectorySearcher for the search object
        Dim mySearcher As New DirectorySearcher(myDirectoryEntry)
        mySearcher.Filter = "(&(objectClass=group) (sAMAccountName=" & EscapeLdapFilterValue(GName) & "))"
        mySearcher.SearchScope = SearchScope.Subtree

        ' Find all matches, this should only be 0 (not there) or 1 (there)
        Dim resultCol As SearchResultCollection = mySearcher.FindAll
        Dim de As DirectoryEntry

        If resultCol.Count = 0 Then
            ' A missing group only shows a message; nothing is written.
            MsgBox("Error cargando" + GProperty)

        Else
            de = New DirectoryEntry(resultCol(0).Path)

            de.Username = Settings.adminLogon
            de.Password = Settings.adminPassword
            de.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            ' Assigning Value replaces every existing value of the attribute with this one string;
            ' CopyGroup uses this for description, managedBy and a single member.
            de.Properties(GProperty).Value = Datos
            Try
                ' The change reaches the server only here; other exception types, for example
                ' COMException for a rejected value, reach the caller.
                de.CommitChanges()
            Catch E As System.NullReferenceException
                MsgBox("Los datos han de tener algún valor para poder asignarlos a " & GProperty & e.Message)
            Catch E As FormatException
                MsgBox("Error de formato del dato a introducir en  " & GProperty & e.Message)
            Catch E As System.AccessViolationException
                MsgBox("No tienes permisos para asignar este dato a " & GProperty & e.Message)
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Añade un nuevo miembro a un grupo de directorio activo
    ''' </summary>
    ''' <param name="GName">Nombre de login del grupo</param>
    ''' <param name="GProperty">Propiedad a añadir el miembro</param>
    ''' <param name="datos">Datos a añadir</param>
    ''' <param name="indice">Posición del nuevo miembro</param>
    Public Shared Sub SetGroupPropertyInsert(ByVal GName As String, ByVal GProperty As String, ByVal datos As String, ByVal indice As String)
        Dim myDirectoryEntry As New DirectoryEntry()
        myDirectoryEntry.Username = Settings.adminLogon
        myDirectoryEntry.Password = Settings.adminPassword
        myDirectoryEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        ' create instance of the DirectorySearcher for the search object
        Dim mySearcher As New DirectorySearcher(myDirectoryEntry)
        mySearcher.Filter = "(&(objectClass=group) (sAMAccountName=" & EscapeLdapFilterValue(GName) & "))"
        mySearcher.SearchScope = SearchScope.Subtree

        ' Find all matches, this should only be 0 (not there) or 1 (there)
        Dim de As DirectoryEntry
        Dim resultCol As SearchResultCollection = mySearcher.FindAll
        If resultCol.Count = 0 Then
            MsgBox("Error obteniendo dato")
        Else
            de = New DirectoryEntry(resultCol(0).Path)

            'Realizamos esta operación con el usuario administrador del dominio
            de.Username = Settings.adminLogon
            de.Password = Settings.adminPassword
            de.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
            ' Loads the attribute's current values first, so the Add that follows extends the
            ' server's present list and the commit writes it with the new value included.
            de.RefreshCache(New String() {GProperty})


            ' Add appends datos after the values just loaded; CopyGroup calls this once per member
            ' DN.
            de.Properties(GProperty).Add(datos)
            Try
                de.CommitChanges()
            Catch E As System.AccessViolationException
                MsgBox("No tienes permisos para insertar objetos en " & GProperty & e.Message)
            Catch E As System.ArgumentException
                MsgBox("El argumento no tiene el formato adecuado para insertarlo en " & GProperty & e.Message)
            Catch E As System.Data.DuplicateNameException
                MsgBox("El objeto a insertar ya existe en " & GProperty & e.Message)
            Catch E As FormatException
                MsgBox("El objeto a insertar posee un formato no valido para " & GProperty & e.Message)
            Catch E As System.IndexOutOfRangeException
                MsgBox("El objeto a insertar no entra en el rango de " & GProperty & e.Message)
            End Try

            ' Close releases the entry; it runs after a successful commit or a caught listed
            ' exception.
            de.Close()

        End If

    End Sub

    ''' <summary>
    '''  Elimina todos los miembros de un atributo
    ''' </summary>
    ''' <param name="GName">Nombre de login del grupo</param>
    ''' <param name="GProperty">Propiedad a vaciar</param>
    Public Shared Sub SetGroupPropertyRemove(ByVal GName As String, ByVal GProperty As String)

        Dim myDirectoryEntry As New DirectoryEntry()
        myDirectoryEntry.Username = Settings.adminLogon
        myDirectoryEntry.Password = Settings.adminPassword
        myDirectoryEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        ' create instance of the DirectorySearcher for the search object
        Dim mySearcher As New DirectorySearcher(myDirectoryEntry)
        mySearcher.Filter = "(&(objectClass=group) (sAMAccountName=" & EscapeLdapFilterValue(GName) & "))"
        mySearcher.SearchScope = SearchScope.Subtree

        ' Find all matches, this should only be 0 (not there) or 1 (there)
        Dim de As DirectoryEntry
        Dim resultCol As SearchResultCollection = mySearcher.FindAll
        If resultCol.Count = 0 Then
            MsgBox("Error obteniendo dato")
        Else
            de = New DirectoryEntry(resultCol(0).Path)

            de.Username = Settings.adminLogon
            de.Password = Settings.adminPassword
            de.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
            ' Clearing and committing removes all values, leaving the attribute empty; for member
            ' this leaves the group with no members.
            de.Properties(GProperty).Clear()

            Try
                de.CommitChanges()
            Catch E As System.AccessViolationException
                MsgBox("No tiene permisos para eliminar los elementos de " & GProperty & e.Message)
            Catch E As System.ArgumentNullException
                MsgBox("No tiene permisos para eliminar los elementos de una propiedad que es nula " & e.Message)
            End Try

            ' Close runs after a successful commit or a caught listed exception.
            de.Close()

        End If

    End Sub

    ''' <summary>
    ''' Vacía un atributo
    ''' </summary>
    ''' <param name="GName">Nombre del login del grupo</param>
    ''' <param name="GProperty">Propiedad a vaciar</param>
    Public Shared Sub ClearGroupProperty(ByVal GName As String, ByVal GProperty As String)

        ' create instance of the DirectoryEntry for the search root
        Dim myDirectoryEntry As New DirectoryEntry()
        myDirectoryEntry.Username = Settings.adminLogon
        myDirectoryEntry.Password = Settings.adminPassword
        myDirectoryEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        ' create instance of the DirectorySearcher for the search object
        Dim mySearcher As New DirectorySearcher(myDirectoryEntry)
        mySearcher.Filter = "(&(objectClass=group) (sAMAccountName=" & EscapeLdapFilterValue(GName) & "))"
        mySearcher.SearchScope = SearchScope.Subtree

        ' Find all matches, this should only be 0 (not there) or 1 (there)

        Dim resultCol As SearchResultCollection = mySearcher.FindAll
        Dim de As DirectoryEntry

        If resultCol.Count = 0 Then
            MsgBox("Error obteniendo datos")
        Else
            de = New DirectoryEntry(resultCol(0).Path)

            ' Reading Properties binds the entry, so the credentials are assigned first.
            de.Username = Settings.adminLogon
            de.Password = Settings.adminPassword
            de.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            ' Same effect as SetGroupPropertyRemove: every value of GProperty is removed on
            ' commit.
            de.Properties(GProperty).Clear()

            Try
                de.CommitChanges()
            Catch E As System.AccessViolationException
                MsgBox("No tiene permisos para eliminar los elementos de " & GProperty & e.Message)
            Catch E As System.ArgumentNullException
                MsgBox("No tiene permisos para eliminar los elementos de una propiedad que es nula " & e.Message)
            End Try

            de.Close()

        End If

    End Sub

    ''' <summary>
    ''' Define un valor para el atributo definido.
    ''' </summary>
    ''' <param name="GName">Nombre de login del grupo</param>
    ''' <param name="GProperty">Propiedad a cambiar</param>
    ''' <param name="Datos">Dato a asignar</param>
    Public Shared Sub SetGroupPropertyBool(ByVal GName As String, ByVal GProperty As String, ByVal Datos As Boolean)


        Dim myDirectoryEntry As New DirectoryEntry()
        myDirectoryEntry.Username = Settings.adminLogon
        myDirectoryEntry.Password = Settings.adminPassword
        myDirectoryEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation


        ' create instance of the DirectorySearcher for the search object
        Dim mySearcher As New DirectorySearcher(myDirectoryEntry)
        mySearcher.Filter = "(&(objectClass=group) (sAMAccountName=" & EscapeLdapFilterValue(GName) & "))"
        mySearcher.SearchScope = SearchScope.Subtree

        ' Find all matches, this should only be 0 (not there) or 1 (there)
        Dim resultCol As SearchResultCollection = mySearcher.FindAll

        Dim de As DirectoryEntry


        If resultCol.Count = 0 Then
            MsgBox("Error cargando" + GProperty)

        Else
            de = New DirectoryEntry(resultCol(0).Path)

            de.Username = Settings.adminLogon
            de.Password = Settings.adminPassword
            de.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
            ' The Boolean becomes the single value and replaces any existing ones.
            de.Properties(GProperty).Value = Datos
            Try
                ' The change is sent to the server only on this commit.
                de.CommitChanges()
            Catch E As System.AccessViolationException
                MsgBox("Error, No tienes permisos para asignar un booleano a " & GProperty & e.Message)
            Catch E As System.ArgumentException
                MsgBox("Error, El argumento no es un booleano no se puede asignar a " & GProperty & e.Message)
            Catch E As FormatException
                MsgBox("Error, El argumento no es un booleano no se puede asignar a " & GProperty & e.Message)
            End Try

        End If

    End Sub

#End Region

    ''' <summary>
    ''' Lets a value stand as plain text between "=" and ")" in a search filter by replacing each
    ''' character that has meaning in filter syntax with a backslash and its two-digit hex code.
    ''' Example: "Ventas (Norte)*" becomes "Ventas \28Norte\29\2a".
    ''' </summary>
    Private Shared Function EscapeLdapFilterValue(ByVal value As String) As String
        ' Nothing stays Nothing, and concatenating it into a filter leaves the value empty, as in
        ' "(cn=)".
        If value Is Nothing Then Return Nothing
        Dim sb As New System.Text.StringBuilder()
        ' Each input character is handled once and the output is never scanned again, so the
        ' backslashes added here are not escaped a second time.
        For Each c As Char In value
            Select Case c
                ' A backslash in the input becomes \5c, so "a\b" becomes "a\5cb".
                Case "\"c
                    sb.Append("\5c")
                Case "*"c
                    sb.Append("\2a")
                Case "("c
                    sb.Append("\28")
                Case ")"c
                    sb.Append("\29")
                ' The NUL character becomes \00.
                Case ChrW(0)
                    sb.Append("\00")
                Case Else
                    ' Every other character, including spaces, commas, equals signs and non-ASCII
                    ' letters, is copied unchanged.
                    sb.Append(c)
            End Select
        Next
        Return sb.ToString()
    End Function
End Class
