' Creates, copies, searches and reads computer objects in Active Directory through
' System.DirectoryServices, and grants full control over a computer to another object.
' CreateComputer binds to a container and adds a computer account. CopyComputer builds on
' CreateComputer and ComputerExists: it creates a "Copia de" account, then copies the description,
' non-primary group memberships, managedBy and access entries onto it. HavePart and
' GetDateProperty search with a DirectorySearcher, and GetDirectoryEntry returns a root entry for
' other callers. These binds use the shared adminLogon and adminPassword credentials. Most
' failures are shown in message boxes or written to the console rather than rethrown, so callers
' get default or partial results.
Imports System.DirectoryServices
Imports System.Collections
Imports System.Data.SqlClient
Imports System.IO
Imports System.Net.Mail
Imports Microsoft.VisualBasic.FileIO
Imports System.Management
Imports System.DirectoryServices.AccountManagement.PrincipalType
Imports System.DirectoryServices.AccountManagement
Imports System.DirectoryServices.ActiveDirectory
Imports System.DirectoryServices.AccountManagement.ContextType
Imports System.Collections.Generic
Imports System.Security.AccessControl
Partial Public Class GenericClass

    ''' <summary>
    ''' Resolves the computer name to its distinguished name with GetDN, then asks
    ''' MailClass.AddAceToDaclComputerNT to give rightelem an Allow "Control total" entry on that
    ''' object. Only the three exception types below are caught and shown; any other exception
    ''' reaches the caller.
    ''' </summary>
    Public Shared Sub RightsComputer(ByVal name As String, ByVal rightelem As String)
        Try
            Dim NameEx As String = GetDN(name)

            ' The grantee comes first and the computer's distinguished name second; the right and
            ' access type are fixed text.
            MailClass.AddAceToDaclComputerNT(rightelem, NameEx, "Control total", "Allow")

        Catch errPermisos As AccessViolationException
            MsgBox("Error al conceder permisos de administración sobre un equipo, no tiene permisos para poder concederlos " + errPermisos.Message)
        Catch errUnaArgumentoNull As ArgumentNullException
            MsgBox("Error al conceder permisos de administración sobre un equipo, no se ha encontrado el equipo o el objeto al que conceder los permisos " + errUnaArgumentoNull.Message)
        Catch errNoOperatio As ConstraintException
            MsgBox("Error al conceder permisos de administración sobre un equipo, asignar los permisos viola un regla preexistente " + errNoOperatio.Message)
        End Try

    End Sub


    ''' <summary>
    ''' Nothing is returned and creation errors are never rethrown, so a caller that needs to know
    ''' the outcome must look the account up afterwards, as CopyComputer does with ComputerExists.
    ''' </summary>
    Public Shared Sub CreateComputer(ByVal Name As String, ByVal OU As String) '' Método que crea un 'Nuevo Objeto: Equipo.


        Try

            ' The comma-separated container path is rejoined with semicolons. For example,
            ' "OU=Equipos,DC=corp,DC=local" becomes "OU=Equipos;DC=corp;DC=local". A value without
            ' commas passes through unchanged, because the loop starts at index 1.
            Dim strOU() As String = OU.Split(",")
            Dim isOUCreated As String = strOU(0)
            For cont As Integer = 1 To strOU.Length - 1 '--- OU Paremte del Equipo
                isOUCreated = isOUCreated & ";" & strOU(cont)
            Next

            Dim directory As DirectoryEntry = New DirectoryEntry() '' Nuevo Objeto Directorio
            ' The container is bound by its whole path, so nested OUs are reached too.
            Dim newOU As DirectoryEntry = New DirectoryEntry("LDAP://" & isOUCreated)

            ' The credentials are set on the container before Children.Add, so the bind used to
            ' add the child runs under the admin account.
            newOU.Username = adminLogon
            newOU.Password = adminPassword
            newOU.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            ' Children.Add only builds the new entry in memory. The object is not written to the
            ' directory until CommitChanges.
            Dim comp As DirectoryEntry = newOU.Children.Add("CN=" + Name, "Computer")  ' Creación 'Del Objeto La manera de crear el mismo es ' En la ruta CN=> + el Login del Objeto
            ' The stored account name gets a trailing "$". This is why later lookups of the copy
            ' in CopyComputer use Name & "$".
            comp.Properties("SAMAccountName").Value = Name & "$"

            Try

                ' The inner catches handle three exception types with a message box. Anything else
                ' falls to the outer catch, which only writes the exception to the console.
                comp.CommitChanges()

            Catch errPermisos As AccessViolationException
                MsgBox("Error al crear un nuevo equipo, no posee permisos para crear nuevos equipos " + errPermisos.Message)
            Catch errFormatoArgumentos As FormatException
                MsgBox("Error al crear un nuevo equipo, uno o varios de los argumetos poseen un formato no válido " + errFormatoArgumentos.Message)
            Catch errUnaArgumentoNull As ArgumentNullException
                MsgBox("Error al crear un nuevo equipo, uno o varios de los argumetos es nulo " + errUnaArgumentoNull.Message)
            End Try

        Catch errorGeneral As Exception
            Console.WriteLine(errorGeneral)
        End Try

    End Sub

    ''' <summary>
    ''' [Computer] is expected to be a sAMAccountName ending in "$", because Left drops its last
    ''' character. For example, "PC01$" gives "PC01" and then "Copia de PC01". An empty name makes
    ''' Left receive a length of -1; this happens outside any Try, so the exception reaches the
    ''' caller.
    ''' </summary>
    Public Shared Sub CopyComputer(ByVal [Computer] As String, ByVal OU_AC As String)

        Dim logText As String = "-------Copiar Equipo-------"
        Dim NameTEMP As String = Microsoft.VisualBasic.Left([Computer], [Computer].Length - 1)

        Dim NewComputerName As String = "Copia de " & NameTEMP
        ' "Copia de " takes 9 of the 20 characters and the stored account name adds "$", so the
        ' source name without "$" can be at most 10 characters.
        If NewComputerName.Length > 19 Then
            MsgBox("No se puede copiar el usuario porque su nombre de Login no puede pasar de diez caracteres")
        ''Comprobar si el usuario ya existe
        ElseIf ComputerExists(NewComputerName) = True Then
            MsgBox("El equipo " & NewComputerName & "ya existe")
        Else
            ' CreateComputer swallows its own errors, so the next line checks the directory to see
            ' whether the account really exists before anything is copied onto it.
            CreateComputer(NewComputerName, OU_AC)
            If Not ComputerExists(NewComputerName) Then
                MsgBox("Error al crear al equipo.")
                Exit Sub
            End If

            ' From here on, NewComputerName is the sAMAccountName that CreateComputer stored, with
            ' "$" appended. The property and group calls below locate the copy by that name.
            NewComputerName = NewComputerName & "$"
            Dim descriptionUser As String
            Try
                ' The description is copied only when the source has a non-empty value. A failure
                ' here is shown but not logged, and copying goes on with the groups.
                descriptionUser = GetComputerProperty([Computer], "Description")
                If descriptionUser <> "" Then
                    SetComputerProperty(NewComputerName, "Description", descriptionUser)
                End If
            Catch ex As Exception
                MsgBox("Error al intentar asignar la descripción a la copia del equipo " + ex.Message)
            End Try

            Try

                Dim primaryGroupName As String
                ' The primary group is looked up from primaryGroupID so that the loop can skip it.
                ' In Active Directory, primary-group membership is held in primaryGroupID rather
                ' than in the group's member attribute.
                Dim primaryGroupToken As String = GetComputerPropertyRefresh([Computer], "primaryGroupID")
                primaryGroupName = UserClass.GetPrimaryGroup(primaryGroupToken, [Computer])

                '' Obtener listado de grupos a los que el agente PERTENECE, EL CUAL SE DESEA COPIAR
                Dim groupList As Collections.Generic.List(Of String) ''
                groupList = GetComputerGroups([Computer])

                '' Bucle que recorre cada grupo
                Dim groupFullPath As String
                Dim group As String
                ' An empty list skips the loop, so the copy keeps only the memberships
                ' CreateComputer gave it.
                If groupList.Count > 0 Then
                    For i = 0 To groupList.Count - 1
                        ' Names are compared as whole strings against the resolved primary group
                        ' name. Only an exact match is skipped.
                        If groupList(i) <> primaryGroupName Then

                            ' groupFullPath is used only by the When filter in the catch list
                            ' below, which picks out the case where the group could not be
                            ' resolved.
                            groupFullPath = GetDN(groupList(i))

                            ''' ERROR AL AÑADIR el usuario al grupo ''
                            group = groupList(i)
                            ' The current member list is fetched only to pass its count, as text,
                            ' to SetGroupPropertyInsert. For example, a group with 3 members
                            ' passes "3".
                            Dim objectList As List(Of String) = groupClass.GetGroupMembers(group)
                            ' Each group has its own Try, so a failure on one group is shown,
                            ' appended to logText, and the loop continues with the next group. The
                            ' catches are tried in order: the four access-related types first,
                            ' then any exception when groupFullPath is empty, then any other
                            ' exception.
                            Try
                                groupClass.SetGroupPropertyInsert(group, "member", GetDN(NewComputerName), CType(objectList.Count, String))
                            Catch ex As System.AccessViolationException
                                MsgBox("Error, por falta de permisos, al añadir el equipo al grupo " & group & " " & ex.Message)
                                logText = logText & vbCrLf & "Error, por falta de permisos, al añadir el equipo al grupo " & group & " " & ex.Message
                            Catch ex As System.FieldAccessException
                                MsgBox("Error, por falta de permisos, al añadir el equipo al grupo " & group & " " & ex.Message)
                                logText = logText & vbCrLf & "Error, por falta de permisos, al añadir el equipo al grupo " & group & " " & ex.Message
                            Catch ex As System.MemberAccessException
                                MsgBox("Error, por falta de permisos, al añadir el equipo al grupo" & ex.Message)
                                logText = logText & vbCrLf &
                                "Error por falta de permisos: al añadir el equipo al grupo" & ex.Message
                            Catch ex As System.UnauthorizedAccessException
                                MsgBox("Error, por falta de permisos, al añadir el equipo al grupo" & ex.Message)
                                logText = logText & vbCrLf &
                                "Error por falta de permisos: al añadir el equipo al grupo" & ex.Message
                            Catch ex As Exception When groupFullPath = ""
                                MsgBox("Error el Grupo al que se quiere añadir el equipo no pude ser vacío " & ex.Message)
                                logText = logText & vbCrLf &
                                "Error: el Grupo al que se quiere añadir el equipo no pude ser vacío " & ex.Message
                            Catch ex As Exception
                                MsgBox("Error al añadir el equipo al grupo " & group)
                                logText = logText & vbCrLf &
                                "Error: al añadir el equipo al grupo " & groupList(i) & ex.Message
                            End Try
                            '''' FIN DE ERROR AL AÑADIR USUARIO AL GRUPO



                        End If
                    Next
                End If
            Catch ex1 As Exception
                ' If reading the primary group or the group list fails, all group copying is
                ' abandoned. The managedBy and access-entry steps below still run.
                MsgBox("Error al compiar los grupos de los que es miembro " & ex1.Message)
            End Try

            '' ManagedBy o Administrador del objeto
            Try

                ' managedBy is read twice and copied only when the source has a value. A failure
                ' is both shown and logged.
                If GetComputerProperty([Computer], "managedBy") <> "" Then
                    SetComputerProperty(NewComputerName, "managedBy", GetComputerProperty([Computer], "managedBy"))
                End If
            Catch ex1 As Exception
                MsgBox("Error al establecer el administrador del equipo " & ex1.Message)
                logText = logText & vbCrLf & "Error: al establecer el administrador del equipo " & ex1.Message
            End Try

            'Darle los permisos de la cuenta original en la copia
            MailClass.CopyAces([Computer], NewComputerName)
        End If

        '' FIN de la copia de la cuenta

        logText = logText & vbCrLf & "equipo copiado"
        ' The log is written in every branch that reaches this point, including when the name is
        ' too long or the copy already exists. Only the failed-creation Exit Sub skips it. logText
        ' holds only the errors collected from the group and managedBy steps.
        Log(My.Application.Info.DirectoryPath + "\Log", logText, False, MessageBoxIcon.Asterisk)

    End Sub

    '------------------------------- FIN MÉTODOS DE MODIFICACIÓN DE EQUIPOS ------------------------‘/
    Public Shared Function HavePart(ByVal ToSearch As String, ByVal tipo As String) As List(Of String)
        ' Returns the sAMAccountName of each object of class tipo whose sAMAccountName, cn or
        ' displayName starts with ToSearch, searching the whole subtree. If the search finds
        ' nothing, an empty list is returned.
        Dim user As List(Of String) = New List(Of String)

        ''Crear un objeto directoryEntry
        Dim de As DirectoryEntry = New DirectoryEntry()
        ' The entry has no path, so the searcher uses the default domain of the current context,
        ' bound with the admin credentials.
        de.Username = adminLogon
        de.Password = adminPassword
        de.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        ''Crear un objeto directorySearcher con el objeto Directory Entry

        Dim ds As DirectorySearcher = New DirectorySearcher(de)

        ''Filtrar los resultados obtenidos
        Dim searchValue As String = EscapeLdapFilterValue(ToSearch)
        ' Only ToSearch goes through EscapeLdapFilterValue; tipo is inserted as given. For
        ' example, tipo "computer" and ToSearch "PC" give
        ' (&(objectClass=computer)(|(sAMAccountName=PC*)(|(cn=PC*)(displayName=PC*)))).
        ds.Filter = "(&(objectClass=" + tipo + ")(|(sAMAccountName=" & searchValue & "*)(|(cn=" & searchValue & "*)(displayName=" & searchValue & "*))))"


        ds.SearchScope = SearchScope.Subtree
        Dim results As SearchResultCollection = ds.FindAll()
        Dim singleResult As SearchResult
        If (results.Count() <> 0) Then
            Try
                ' If a caught exception stops the loop partway, the names added so far are still
                ' returned.
                For i As Integer = 0 To results.Count - 1
                    singleResult = results(i)
                    ' Each result is bound again through GetDirectoryEntry to read sAMAccountName.
                    ' A result without that attribute would raise NullReferenceException, which is
                    ' not among the caught types.
                    user.Add(singleResult.GetDirectoryEntry().Properties("sAMAccountName").Value.ToString()) 'NAME
                Next

            Catch FormatException As FormatException
                MsgBox("Error de formato del dato que se quiere obtener  " + FormatException.Message)
            Catch AccessViolationException As AccessViolationException
                MsgBox("Error al obtener el valor del atributo del equipo, No tienes permisos para acceder a los atributos del equipo " + AccessViolationException.Message)
            Catch ArgumentOutOfRangeException As ArgumentOutOfRangeException
                MsgBox("Error al obtener el valor del atributo del equipo, Se ha intentado obtener un dato con un índice fuera de rango " + ArgumentOutOfRangeException.Message)
            Catch OperationCanceledException As OperationCanceledException
                MsgBox("Error al obtener el valor del atributo del equipo, Se está intentando obtener un dato involucrado en una operación cancelada " + OperationCanceledException.Message)
            Catch OperationAbortedException As OperationAbortedException
                MsgBox("Error al obtener el valor del atributo del equipo, Se está intentando obtener un dato involucrado en una operación abortada " + OperationAbortedException.Message)
            Catch OutOfMemoryException As OutOfMemoryException
                MsgBox("Error al obtener el valor del atributo del equipo, La memoria está totalmente ocupada " + OutOfMemoryException.Message)
            Catch FieldAccessException As FieldAccessException
                MsgBox("Error al obtener el valor del atributo del equipo, Error al acceder a al ubicación física del dato " + FieldAccessException.Message)
            Catch MissingFieldException As MissingFieldException
                MsgBox("Error al obtener el valor del atributo del equipo, Error al acceder a al ubicación física del dato, no existe " + MissingFieldException.Message)
            End Try
        End If
        Return user
    End Function

    ''' <summary>
    ''' Finds the first object whose sAMAccountName equals UserName and converts the requested
    ''' attribute to DateTime. When nothing matches, or the attribute is unset, it returns Nothing,
    ''' which for DateTime is the default value 01/01/0001. The same default is returned after any
    ''' caught exception.
    ''' </summary>
    Public Shared Function GetDateProperty(ByVal UserName As String, ByVal UserProperty As String) As DateTime
        Dim dateUser As DateTime
        ''Crear un objeto directoryEntry

        Dim de As DirectoryEntry = New DirectoryEntry()
        de.Username = adminLogon
        de.Password = adminPassword
        de.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        ''Crear un objeto directorySearcher con el objeto Directory Entry
        Dim ds As DirectorySearcher = New DirectorySearcher(de)
        ''Filtrar los resultados obtenidos

        ds.Filter = "(&(sAMAccountName=" & EscapeLdapFilterValue(UserName) & "))"


        ds.SearchScope = SearchScope.Subtree
        Dim results As SearchResultCollection = ds.FindAll()
        Dim singleResult As SearchResult

        If (results.Count() = 0) Then
            '' no se ha obtenido resultados
            dateUser = Nothing
        Else
            singleResult = results(0)
            Try
                ' GetDirectoryEntry is called twice, once to test the value and once to read it,
                ' so the object is bound twice.
                If singleResult.GetDirectoryEntry().Properties(UserProperty).Value IsNot Nothing Then


                    ' The value is converted implicitly to DateTime. A value that cannot be
                    ' converted raises InvalidCastException, which is not caught here.
                    dateUser = singleResult.GetDirectoryEntry().Properties(UserProperty).Value 'NAME
                Else
                    dateUser = Nothing
                End If
            Catch FormatException As FormatException
                MsgBox("Error al obtener el valor del atributo del equipo, Error de formato del objeto del tipo dato a obtener de  " & UserName + FormatException.Message)
            Catch AccessViolationException As AccessViolationException
                MsgBox("Error al obtener el valor del atributo del equipo, No tienes permisos para acceder al tipo dato a obtener de " + UserName + AccessViolationException.Message)
            Catch ArgumentOutOfRangeException As ArgumentOutOfRangeException
                MsgBox("Error al obtener el valor del atributo del equipo, Se ha intentado obtener un dato con un índice fuera de rango " + ArgumentOutOfRangeException.Message)
            Catch OperationCanceledException As OperationCanceledException
                MsgBox("Error al obtener el valor del atributo del equipo, Se está intentando obtener un dato involucrado en una operación cancelada " + OperationCanceledException.Message)
            Catch OperationAbortedException As OperationAbortedException
                MsgBox("Error al obtener el valor del atributo del equipo, Se está intentando obtener un dato involucrado en una operación abortada " + OperationAbortedException.Message)
            Catch OutOfMemoryException As OutOfMemoryException
                MsgBox("Error al obtener el valor del atributo del equipo, La memoria está totalmente ocupada " + OutOfMemoryException.Message)
            Catch FieldAccessException As FieldAccessException
                MsgBox("Error al obtener el valor del atributo del equipo, Error al acceder a al ubicación física del dato " + FieldAccessException.Message)
            Catch MissingFieldException As MissingFieldException
                MsgBox("Error al obtener el valor del atributo del equipo, Error al acceder a al ubicación física del dato, no existe " + MissingFieldException.Message)
            End Try
        End If

        Return dateUser
    End Function

    ''' <summary>
    ''' Builds an entry for the configured server and ADRoot with the admin credentials, leaving
    ''' AuthenticationType at its default. Setting these properties does not contact the server,
    ''' because binding waits until first use. If a caught exception does occur, the message box is
    ''' shown and the function returns Nothing.
    ''' </summary>
    Public Shared Function GetDirectoryEntry() As DirectoryEntry
        Try
            Dim de As DirectoryEntry = New DirectoryEntry()
            de.Path = "LDAP://" + ldapServerName + "/" + ADRoot
            de.Username = adminLogon
            de.Password = adminPassword
            Return de
        Catch FormatException As FormatException
            MsgBox("Error de formato del acceso al directorio activo  " + FormatException.Message)
        Catch AccessViolationException As AccessViolationException
            MsgBox("Error del acceso al directorio activo, No tienes permisos para acceder al directorio activo " + AccessViolationException.Message)
        Catch ArgumentOutOfRangeException As ArgumentOutOfRangeException
            MsgBox("Error del acceso al directorio activo, Se ha intentado obtener un dato con un índice fuera de rango " + ArgumentOutOfRangeException.Message)
        Catch OperationCanceledException As OperationCanceledException
            MsgBox("Error del acceso al directorio activo, Se está intentando obtener un dato involucrado en una operación cancelada " + OperationCanceledException.Message)
        Catch OperationAbortedException As OperationAbortedException
            MsgBox("Error del acceso al directorio activo, Se está intentando obtener un dato involucrado en una operación abortada " + OperationAbortedException.Message)
        Catch OutOfMemoryException As OutOfMemoryException
            MsgBox("Error del acceso al directorio activo, La memoria está totalmente ocupada " + OutOfMemoryException.Message)
        Catch FieldAccessException As FieldAccessException
            MsgBox("Error del acceso al directorio activo, Error al acceder a al ubicación física del dato " + FieldAccessException.Message)
        Catch MissingFieldException As MissingFieldException
            MsgBox("Error del acceso al directorio activo, Error al acceder a al ubicación física del dato, no existe " + MissingFieldException.Message)
        End Try
    End Function


End Class
