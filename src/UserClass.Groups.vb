' Looks up an Active Directory user by sAMAccountName and reads either one attribute or the names
' of the user's groups. Each public function repeats one pattern: bind a root DirectoryEntry with
' the admin logon and password from Settings, search the subtree for a user whose name was passed
' through EscapeLdapFilterValue, keep the first hit and dispose the result collection.
' GetUserGroups joins a member-based group search with GetPrimaryGroup, which rebuilds the primary
' group's SID from the domain SID and the user's primaryGroupID. The exception types named in the
' Catch clauses are shown in a message box, and the function then returns its return type's
' default value; any other exception type reaches the caller.
Imports System.DirectoryServices
Imports System.Security.Principal

Partial Public Class UserClass

    ''' <summary>
    ''' return the object value of the user specified by it name and property 
    ''' </summary>
    ''' <param name="UserName"></param>
    ''' <param name="UserProperty"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetUserPropertyObject(ByVal UserName As String, ByVal UserProperty As String) As Object

        'means that you can access the active directory with this user and password
        Dim oRoot As New DirectoryEntry
        ' No Path is set, so this entry binds to the default naming context of the current domain,
        ' and every search rooted at it runs with the admin credentials from Settings.
        oRoot.Username = Settings.adminLogon
        oRoot.Password = Settings.adminPassword
        ' Both authentication flags are combined into one bitmask; Secure makes the bind use the
        ' Username and Password above.
        oRoot.AuthenticationType = AuthenticationTypes.Delegation Or AuthenticationTypes.Secure


        Dim ouDirSearch As New DirectorySearcher(oRoot)
        ' Only an exact sAMAccountName match on a user object is wanted, and the name is spliced
        ' in only after EscapeLdapFilterValue has processed it.
        ouDirSearch.Filter = "(&(objectClass=user) (sAMAccountName=" & EscapeLdapFilterValue(UserName) & "))"
        ' Subtree covers the whole domain below the root, so the user is found in any OU.
        ouDirSearch.SearchScope = SearchScope.Subtree

        ' FindAll returns every match, but only the first one is used below.
        Dim colResults As SearchResultCollection = ouDirSearch.FindAll()

        If colResults.Count = 0 Then
            colResults.Dispose()
            ' A missing user returns the Integer 0 boxed as Object, so the caller gets the same
            ' result as for an attribute whose value is 0.
            Return 0
        End If

        Dim result As SearchResult
        ' The first hit is kept before the collection is disposed. sAMAccountName is unique within
        ' a domain, so at most one hit is expected.
        result = colResults(0)
        colResults.Dispose()

        Try

            ' GetDirectoryEntry reuses the searcher's credentials. Value gives Nothing for an
            ' unset attribute, the single value for a one-valued attribute, and an Object array
            ' when there are several values.
            Return result.GetDirectoryEntry.Properties(UserProperty).Value

        Catch FormatExc As FormatException

            ' Each handler only shows a message. Control then reaches End Function without a
            ' Return, so the result is Nothing.
            MsgBox("Error al acceder al atributo del usuario, Error de formato del dato a obtener en  " & _
                   UserProperty & FormatExc.Message)


        Catch AccessViolationExc As AccessViolationException

            MsgBox("Error al acceder al atributo del usuario, No tienes permisos para acceder a este dato de " & _
                   UserProperty & AccessViolationExc.Message)


        Catch ArgumentOutOfRangeExc As ArgumentOutOfRangeException

            MsgBox("Error al acceder al atributo del usuario, Se ha intentado obtener un dato con un índice fuera de rango " & _
                   UserProperty & ArgumentOutOfRangeExc.Message)

        Catch OperationCanceledExc As OperationCanceledException

            MsgBox("Error al acceder al atributo del usuario, Se está intentando obtener un dato involucrado en una operación cancelada " & UserProperty & _
                   OperationCanceledExc.Message)

        Catch OperationAbortedExc As System.Data.OperationAbortedException

            MsgBox("Error al acceder al atributo del usuario, Se está intentando obtener un dato involucrado en una operación abortada " & UserProperty & _
                   OperationAbortedExc.Message)

        Catch OutOfMemoryExc As OutOfMemoryException

            MsgBox("Error al acceder al atributo del usuario, La memoria está totalmente ocupada " & UserProperty & _
                   OutOfMemoryExc.Message)

        Catch FieldAccessExc As FieldAccessException

            MsgBox("Error al acceder al atributo del usuario, Error al acceder a al ubicación física del dato " & UserProperty & _
                   FieldAccessExc.Message)

        Catch MissingFieldExc As MissingFieldException

            MsgBox("Error al acceder al atributo del usuario, Error al acceder a al ubicación física del dato, no existe " & UserProperty & _
                   MissingFieldExc.Message)

        End Try

    End Function

    ''' <summary>
    ''' return the long value of the user specified by it name and property 
    ''' </summary>
    ''' <param name="UserName"></param>
    ''' <param name="UserProperty"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetUserPropertyInt(ByVal UserName As String, ByVal UserProperty As String) As Long

        'means that you can access the active directory with this user and password
        Dim oRoot As New DirectoryEntry
        oRoot.Username = Settings.adminLogon
        oRoot.Password = Settings.adminPassword
        oRoot.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation


        Dim ouDirSearch As New DirectorySearcher(oRoot)
        ouDirSearch.Filter = "(&(objectClass=user) (sAMAccountName=" & EscapeLdapFilterValue(UserName) & "))"
        ouDirSearch.SearchScope = SearchScope.Subtree

        Dim colResults As SearchResultCollection = ouDirSearch.FindAll()

        If colResults.Count = 0 Then
            colResults.Dispose()
            ' A missing user gives 0, the same value that a caught exception or a zero attribute
            ' gives.
            Return 0
        End If

        ' The entry is rebuilt from the hit's ADsPath rather than through GetDirectoryEntry, so it
        ' has no credentials until they are set in the next lines.
        Dim result As New DirectoryEntry(colResults(0).Path)
        colResults.Dispose()
        ' These must be set before RefreshCache, because that call is the first one to bind this
        ' entry.
        result.Username = Settings.adminLogon
        result.Password = Settings.adminPassword
        result.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim value As Object
        Try

            ' RefreshCache with only this name loads just that attribute into the property cache.
            ' Constructed attributes are returned only when they are requested by name, so this
            ' step lets them be read as well.
            result.RefreshCache(New String() {UserProperty})
            value = result.Properties(UserProperty).Value
            ' The raw value goes to GetInt64FromLargeInteger, which produces the Long.
            ' Large-integer attributes such as pwdLastSet come back as COM objects, not as
            ' numbers.
            Return GetInt64FromLargeInteger(value)
        Catch FormatExc As FormatException

            MsgBox("Error al acceder al atributo del usuario, Error de formato del dato a obtener en  " & _
                   UserProperty & FormatExc.Message)
            ' Exit Function leaves the Long at its default, so every caught error also yields 0.
            Exit Function

        Catch AccessViolationExc As AccessViolationException

            MsgBox("Error al acceder al atributo del usuario, No tienes permisos para acceder a este dato de " & _
                   UserProperty & AccessViolationExc.Message)
            Exit Function

        Catch ArgumentOutOfRangeExc As ArgumentOutOfRangeException

            MsgBox("Error al acceder al atributo del usuario, Se ha intentado obtener un dato con un índice fuera de rango " & _
                   UserProperty & ArgumentOutOfRangeExc.Message)
            Exit Function

        Catch OperationCanceledExc As OperationCanceledException

            MsgBox("Error al acceder al atributo del usuario, Se está intentando obtener un dato involucrado en una operación cancelada " & UserProperty & _
                   OperationCanceledExc.Message)
            Exit Function

        Catch OperationAbortedExc As System.Data.OperationAbortedException

            MsgBox("Error al acceder al atributo del usuario, Se está intentando obtener un dato involucrado en una operación abortada " & UserProperty & _
                   OperationAbortedExc.Message)
            Exit Function

        Catch OutOfMemoryExc As OutOfMemoryException

            MsgBox("Error al acceder al atributo del usuario, La memoria está totalmente ocupada " & UserProperty & _
                   OutOfMemoryExc.Message)
            Exit Function

        Catch FieldAccessExc As FieldAccessException

            MsgBox("Error al acceder al atributo del usuario, Error al acceder a al ubicación física del dato " & UserProperty & _
                   FieldAccessExc.Message)
            Exit Function

        Catch MissingFieldExc As MissingFieldException

            MsgBox("Error al acceder al atributo del usuario, Error al acceder a al ubicación física del dato, no existe " & UserProperty & _
                   MissingFieldExc.Message)
            Exit Function

        End Try

    End Function

    ''' <summary>
    ''' return the integer value of the user specified by it name and property 
    ''' </summary>
    ''' <param name="UserName"></param>
    ''' <param name="UserProperty"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetUserPropertyInteger(ByVal UserName As String, ByVal UserProperty As String) As Integer

        'means that you can access the active directory with this user and password
        Dim oRoot As New DirectoryEntry
        oRoot.Username = Settings.adminLogon
        oRoot.Password = Settings.adminPassword
        oRoot.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation


        Dim ouDirSearch As New DirectorySearcher(oRoot)
        ouDirSearch.Filter = "(&(objectClass=user) (sAMAccountName=" & EscapeLdapFilterValue(UserName) & "))"
        ouDirSearch.SearchScope = SearchScope.Subtree

        Dim colResults As SearchResultCollection = ouDirSearch.FindAll()

        Dim result As DirectoryEntry

        ' Unlike the two functions above, a missing user produces a message and -1. A caught
        ' exception still yields 0, so the two outcomes can be told apart.
        If colResults.Count = 0 Then
            colResults.Dispose()
            MsgBox("No hay Datos obteniendo dato")
            Return -1
        End If

        ' This entry gets no Username or Password, so reading its properties binds with the
        ' security context of the running process, not with the Settings credentials.
        result = New DirectoryEntry(colResults(0).Path)
        colResults.Dispose()

        Try

            ' The property is read straight from the entry's cache without RefreshCache. CInt
            ' turns Nothing (attribute not set) into 0, and it rounds fractional numbers to the
            ' nearest even integer.
            Return CInt(result.Properties(UserProperty).Value)

        Catch FormatExc As FormatException

            MsgBox("Error al acceder al atributo del usuario, Error de formato del dato a obtener en  " & _
                   UserProperty & FormatExc.Message)
            ' Exit Function returns the Integer default, 0.
            Exit Function

        Catch AccessViolationExc As AccessViolationException

            MsgBox("Error al acceder al atributo del usuario, No tienes permisos para acceder a este dato de " & _
                   UserProperty & AccessViolationExc.Message)
            Exit Function

        Catch ArgumentOutOfRangeExc As ArgumentOutOfRangeException

            MsgBox("Error al acceder al atributo del usuario, Se ha intentado obtener un dato con un índice fuera de rango " & _
                   UserProperty & ArgumentOutOfRangeExc.Message)
            Exit Function

        Catch OperationCanceledExc As OperationCanceledException

            MsgBox("Error al acceder al atributo del usuario, Se está intentando obtener un dato involucrado en una operación cancelada " & UserProperty & _
                   OperationCanceledExc.Message)
            Exit Function

        Catch OperationAbortedExc As System.Data.OperationAbortedException

            MsgBox("Error al acceder al atributo del usuario, Se está intentando obtener un dato involucrado en una operación abortada " & UserProperty & _
                   OperationAbortedExc.Message)
            Exit Function

        Catch OutOfMemoryExc As OutOfMemoryException

            MsgBox("Error al acceder al atributo del usuario, La memoria está totalmente ocupada " & UserProperty & _
                   OutOfMemoryExc.Message)
            Exit Function

        Catch FieldAccessExc As FieldAccessException

            MsgBox("Error al acceder al atributo del usuario, Error al acceder al atributo del usuario, Error al acceder a al ubicación física del dato " & UserProperty & _
                   FieldAccessExc.Message)
            Exit Function

        Catch MissingFieldExc As MissingFieldException

            MsgBox("Error al acceder al atributo del usuario, Error al acceder a al ubicación física del dato, no existe " & UserProperty & _
                   MissingFieldExc.Message)
            Exit Function

        End Try

    End Function

    ''' <summary>
    ''' Return a string array with the group of the users that are members.  
    ''' </summary>
    ''' <param name="UserName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetUserGroups(ByVal UserName As String) As String()

        'means that you can access the active directory with this user and password
        Dim oRoot As New DirectoryEntry
        oRoot.Username = Settings.adminLogon
        oRoot.Password = Settings.adminPassword
        oRoot.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation


        Dim ouDirSearch As New DirectorySearcher(oRoot)
        ouDirSearch.Filter = "(&(objectClass=user) (sAMAccountName=" & EscapeLdapFilterValue(UserName) & "))"
        ouDirSearch.SearchScope = SearchScope.Subtree

        Dim colResults As SearchResultCollection = ouDirSearch.FindAll()

        If colResults.Count = 0 Then
            colResults.Dispose()
            ' An unknown user gives Nothing rather than an empty array, so callers must test for
            ' Nothing before indexing.
            Return Nothing
        End If

        'primero se obtiene el DN del usuario

        Dim userEntry As New DirectoryEntry(colResults(0).Path)
        colResults.Dispose()
        ' The DN is read before the Try, so a failure here is not caught by the handlers below.
        ' Group member attributes store DNs, so the DN is the key for the group search.
        Dim distinguishedName As String = userEntry.Properties("distinguishedName").Value.ToString

        ' A second root and searcher are built, with the same credentials, for the group query.
        Try


            'Se obtienen los grupos a los que pertenece explicitamente
            'se establece el objeto de búsqueda
            Dim oRoot1 As New DirectoryEntry
            oRoot1.Username = Settings.adminLogon
            oRoot1.Password = Settings.adminPassword
            oRoot1.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            Dim ouDirSearch1 As New DirectorySearcher(oRoot1)
            ' The member filter matches only groups that list the user directly. Primary group
            ' membership is not stored in member, so that group is fetched separately into slot 0.
            ' Nested groups are not followed.
            ouDirSearch1.Filter = "(&(objectClass=group) (member=" & EscapeLdapFilterValue(distinguishedName) & "))"
            ouDirSearch1.SearchScope = SearchScope.Subtree

            'para distintos usuarios, obtiene la coleccion
            Dim colResults1 As SearchResultCollection = ouDirSearch1.FindAll()

            ' VB array bounds are inclusive, so this creates Count + 1 slots. For example, 3 group
            ' hits give indices 0 to 3: the primary group goes in 0 and the direct groups go in 1
            ' to 3.
            Dim Grupos As String() = New String(colResults1.Count) {}
            'el primer elemento del furro tiene el grupo primario

            Grupos(0) = GetPrimaryGroup(userEntry.Properties("primaryGroupID").Value.ToString, _
                                        distinguishedName)

            ' Direct groups fill the slots from 1 upward in the order the search returns them.
            Dim i As Integer = 1

            'para cada resultado
            For Each result As SearchResult In colResults1
                'se crea una entry con el path
                Dim groupEntry As New DirectoryEntry(result.Path)
                'se obtiene el grupo y se asigna a la posición i
                Grupos(i) = groupEntry.Properties("sAMAccountName").Value.ToString
                ' The counter ends at Count + 1, so every slot after 0 is filled exactly once.
                i += 1
            Next
            ' The collection is disposed only on the success path; the sAMAccountName values have
            ' already been copied into the array.
            colResults1.Dispose()

            ' For example, a user with two direct groups gets three names, with the primary group
            ' first. If GetPrimaryGroup cannot resolve the group, slot 0 holds an empty string or
            ' Nothing instead of a name.
            Return Grupos

        Catch FormatExc As FormatException

            ' Every caught error returns Nothing, the same result as an unknown user.
            MsgBox("Error al acceder a los grupos de los que es miembro el usuario, Error de formato del dato al obtener los grupos de  " & _
                   UserName & FormatExc.Message)

        Catch AccessViolationExc As AccessViolationException

            MsgBox("Error al acceder a los grupos de los que es miembro el usuario, No tienes permisos para acceder a los grupos de " & _
                   UserName & AccessViolationExc.Message)

        Catch ArgumentOutOfRangeExc As ArgumentOutOfRangeException

            MsgBox("Error al acceder a los grupos de los que es miembro el usuario, Se ha intentado obtener un dato con un índice fuera de rango " & UserName & ArgumentOutOfRangeExc.Message)

        Catch OperationCanceledExc As OperationCanceledException

            MsgBox("Error al acceder a los grupos de los que es miembro el usuario, Se está intentando obtener datos involucrado en una operación cancelada " & UserName & _
                   OperationCanceledExc.Message)

        Catch OperationAbortedExc As System.Data.OperationAbortedException

            MsgBox("Error al acceder a los grupos de los que es miembro el usuario, Se está intentando obtener datos involucrado en una operación abortada " & UserName & _
                   OperationAbortedExc.Message)

        Catch OutOfMemoryExc As OutOfMemoryException

            MsgBox("Error al acceder a los grupos de los que es miembro el usuario, La memoria está totalmente ocupada " & _
                   OutOfMemoryExc.Message)

        Catch FieldAccessExc As FieldAccessException

            MsgBox("Error al acceder a los grupos de los que es miembro el usuario, Error al acceder a al ubicación física de los grupos de " & _
                   UserName & FieldAccessExc.Message)

        Catch MissingFieldExc As MissingFieldException

            MsgBox("Error al acceder a los grupos de los que es miembro el usuario, Error al acceder a al ubicación física de los grupos de " & _
                   UserName & ", no existe " & MissingFieldExc.Message)

        End Try


    End Function

    ''' <summary>
    ''' Returns the primary Group of a particular member. Returns an empty string if it is not found
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetPrimaryGroup(ByVal token As String, ByVal Miembro As String) As String

        ' token is the user's primaryGroupID, a relative ID that is unique only within the domain.
        ' It has to be joined to the domain SID before the group can be looked up.
        Try

            'primero se obtiene el grupo primario
            'se establece el objeto de búsqueda
            Dim oRoot1 As New DirectoryEntry
            ' This entry is the search root for the SID query. Because it has no path, it binds to
            ' the default naming context with the admin credentials.
            oRoot1.Username = Settings.adminLogon
            oRoot1.Password = Settings.adminPassword
            oRoot1.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            ' The domain entry is opened under the current process's security context and is used
            ' only to read its objectSid.
            Dim domain As DirectoryEntry = _
                        System.DirectoryServices.ActiveDirectory.Domain.GetCurrentDomain().GetDirectoryEntry()

            ' Using disposes the domain entry when the block ends, including on the Returns inside
            ' it.
            Using (domain)

                Dim buscaPrimario As DirectorySearcher
                ' The domain objectSid bytes are parsed into a SecurityIdentifier and written in
                ' its S-1-5-... text form. A dash and the token are then appended, and the result
                ' is parsed again. For example, domain S-1-5-21-x-y-z with token 513 becomes
                ' S-1-5-21-x-y-z-513.
                Dim entrada As SecurityIdentifier
                'busqueda del primary group, para ellaha que buscar 
                'el SID del domain + el ID del primarygroup
                entrada = New SecurityIdentifier( _
                            New SecurityIdentifier(CType(domain.Properties("objectSid").Value, Byte()), 0 _
                            ).ToString & "-" & token)
                Dim stringSID As New System.Text.StringBuilder

                ' BinaryLength sizes the buffer exactly; the minus one allows for VB's inclusive
                ' upper bound.
                Dim arrayBytes(entrada.BinaryLength - 1) As Byte
                entrada.GetBinaryForm(arrayBytes, 0)

                ' LDAP filters match binary attributes written as backslash-escaped hex pairs.
                For i As Integer = 0 To arrayBytes.Length - 1
                    ' Hex drops leading zeros, and PadLeft restores them. Byte 5 becomes 5, is
                    ' padded to 05 and is appended as \05, while byte 171 becomes \AB.
                    stringSID.Append("\" & Hex(arrayBytes(i)).PadLeft(2, "0"c))
                Next

                'una vez formateado el SID se crea el objeto de busqueda
                buscaPrimario = New DirectorySearcher(oRoot1)
                ' objectSid is unique, so the filter selects at most one object, and FindOne stops
                ' at the first match.
                buscaPrimario.Filter = "(objectSid=" & stringSID.ToString & ")"
                'solo se quiere obtener el primer entry, no es necesario obtener 
                'todas las coincidencias
                Dim resultado As SearchResult = buscaPrimario.FindOne
                ' Nothing here means no object carries the rebuilt SID. In that case the caller
                ' gets an empty string after the message.
                If Not (resultado Is Nothing) Then
                    'en el caso de que haya resultado (deberia)
                    'se crea el objeto de entrada con dicho resulado
                    Dim EntradaPrimaria As New DirectoryEntry(resultado.Path)
                    'se obtiene el nombre
                    Return EntradaPrimaria.Properties("sAMAccountName").Value.ToString
                Else
                    'no shuold be displayed
                    MsgBox("No encuentro grupo primario")
                    Return ""

                End If
            End Using
        Catch FormatExc As FormatException

            ' Caught errors fall through to End Function and return Nothing, which differs from
            ' the empty string of the not-found branch.
            MsgBox("Error al acceder a los gruposprimario del usuario, Error de formato del dato a obtener en primaryGroupToken " & _
                   FormatExc.Message)

        Catch AccessViolationExc As AccessViolationException

            MsgBox("Error al acceder a los gruposprimario del usuario, No tienes permisos para acceder a este dato de primaryGroupToken " & _
                   AccessViolationExc.Message)

        Catch ArgumentOutOfRangeExc As ArgumentOutOfRangeException

            MsgBox("Error al acceder a los gruposprimario del usuario, Se ha intentado obtener un dato con un índice fuera de rango en primaryGroupToken " & ArgumentOutOfRangeExc.Message)

        Catch OperationCanceledExc As OperationCanceledException

            MsgBox("Error al acceder a los gruposprimario del usuario, Se está intentando obtener un dato involucrado en una operación cancelada primaryGroupToken " & OperationCanceledExc.Message)

        Catch OperationAbortedExc As System.Data.OperationAbortedException

            MsgBox("Error al acceder a los gruposprimario del usuario, Se está intentando obtener un dato involucrado en una operación abortada primaryGroupToken " & OperationAbortedExc.Message)

        Catch OutOfMemoryExc As OutOfMemoryException

            MsgBox("Error al acceder a los gruposprimario del usuario, La memoria está totalmente ocupada " & OutOfMemoryExc.Message)

        Catch FieldAccessExc As FieldAccessException

            MsgBox("Error al acceder a los gruposprimario del usuario, Error al acceder a al ubicación física del dato primaryGroupToken " & FieldAccessExc.Message)

        Catch MissingFieldExc As MissingFieldException

            MsgBox("Error al acceder a los gruposprimario del usuario, Error al acceder a al ubicación física del dato, no existe " & MissingFieldExc.Message)

        End Try

    End Function

End Class
