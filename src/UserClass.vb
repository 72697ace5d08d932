' Looks up Active Directory objects with DirectorySearcher and returns a user's login name,
' distinguished name, an attribute value, or a DirectoryEntry for the user. Every function builds
' its own DirectoryEntry with Settings.adminLogon and Settings.adminPassword, so all lookups run
' as that admin account rather than as the current user. The search value always passes through
' EscapeLdapFilterValue before it goes into the filter. Only the first search result is used. A
' few listed exception types are shown in a MsgBox, after which the function returns Nothing. All
' other exceptions reach the caller.
Imports System.DirectoryServices
Imports System.Management

Partial Public Class UserClass
    ''' <summary>
    ''' Returns the account name this entry authenticates with, as set on its Username property, not
    ''' an attribute of the directory object it points to. For entries from getUserDirectoryEntry or
    ''' GetDirectoryEntry, that name is Settings.adminLogon.
    ''' </summary>
    Public Shared Function GetUName(ByVal DirectoryE As DirectoryEntry) As String
        Return DirectoryE.Username
    End Function 'GetUName

    ' Esta función devuelve el nombre de login de usuario, es un valor no obligatorio en le campo Username. 
    ' Se ha de pasar el DN al argumento, si no es válido el DN se propaga la excepción 
    Public Shared Function GetUserlogonN(ByVal UserDN As String) As String
        Try
            ' The entry gets no Path, so searching from it starts at the default domain of the
            ' running machine, not at Settings.ldapServerName; only GetDirectoryEntry uses that
            ' server.
            Dim AdE As New DirectoryEntry
            'Aseguramos permisos de acceso completo
            AdE.Username = Settings.adminLogon
            AdE.Password = Settings.adminPassword
            ' Secure makes the bind use Windows authentication with the admin account instead of a
            ' simple bind, and Delegation lets the server pass those credentials on; every entry
            ' in this class uses the same pair.
            AdE.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            Using SearchAD As New DirectorySearcher(AdE)
            ' Both clauses must hold, so a DN that names a group or container rather than a user
            ' yields no result.
            SearchAD.Filter = "(&(objectClass=user) (distinguishedName=" + EscapeLdapFilterValue(UserDN) + "))"
            SearchAD.SearchScope = SearchScope.Subtree
            Dim ResultAD As SearchResult
            ' The nested Using blocks dispose the collection, the searcher and the user entry even
            ' on the Return paths inside them, which releases the underlying search handles.
            Using coll As SearchResultCollection = SearchAD.FindAll

            ' A missing user and a user with no sAMAccountName both give "No hay Datos", so
            ' callers cannot tell the two cases apart from the result.
            If coll.Count = 0 Then
                Return "No hay Datos"
            Else
                ResultAD = coll.Item(0)
                Using UserEntry As DirectoryEntry = ResultAD.GetDirectoryEntry
                If Not UserEntry.Properties("sAMAccountName").Value Is Nothing Then
                    Return UserEntry.Properties("sAMAccountName").Value.ToString
                Else
                    Return "No hay Datos"
                End If
                End Using
            End If
            End Using
            End Using

        Catch ex1 As AccessViolationException
            ' After any of these catches the function reaches End Function without a Return, so
            ' the caller gets Nothing, not "No hay Datos". Other exceptions, such as a
            ' DirectoryServicesCOMException from a failed bind or a bad filter, go to the caller.
            MsgBox("Error al acceder al nombre de login del usuario, No tienes permisos para obtener el nombre de login del usuario " + ex1.Message)
        Catch ex2 As OperationCanceledException
            MsgBox("Error al acceder al nombre de login del usuario, Se está intentando obtener un dato involucrado en una operación cancelada " + ex2.Message)
        Catch ex3 As Data.OperationAbortedException
            MsgBox("Error al acceder al nombre de login del usuario, Se está intentando obtener un dato involucrado en una operación abortada " + ex3.Message)
        Catch ex4 As OutOfMemoryException
            MsgBox("Error al acceder al nombre de login del usuario, La memoria está totalmente ocupada " + ex4.Message)
        Catch ex5 As FieldAccessException
            MsgBox("Error al acceder al nombre de login del usuario, Error al acceder a al ubicación física del dato " + ex5.Message)
        Catch ex6 As MissingFieldException
            MsgBox("Error al acceder al nombre de login del usuario, Error al acceder a al ubicación física del dato, no existe " + ex6.Message)
        End Try

    End Function
    'Esta función devuelve el nombre de login del usuario a partir de su nombre común (cn).
    'Es un valor no obligatorio, puede devolver "No hay Datos". Se ha de pasar el nombre común del usuario al argumento
    'Si no es válido el usuario se propaga la excepción 
    Public Shared Function GetUserlogonNCN(ByVal UserDN As String) As String
        Try
            Dim AdE As New DirectoryEntry
            'Aseguramos permisos de acceso completo
            AdE.Username = Settings.adminLogon
            AdE.Password = Settings.adminPassword
            AdE.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            ' Unlike in GetUserlogonN, the searcher and the result collection here are never
            ' placed in Using blocks, so they are not disposed when the function returns.
            Dim SearchAD As New DirectorySearcher(AdE)
            ' The parameter named UserDN carries a common name here and is matched against cn,
            ' which need not be unique across containers; when two users share it, coll.Item(0)
            ' decides whose login is returned.
            SearchAD.Filter = "(&(objectClass=user) (cn=" + EscapeLdapFilterValue(UserDN) + "))"
            SearchAD.SearchScope = SearchScope.Subtree
            Dim ResultAD As SearchResult
            Dim coll As SearchResultCollection = SearchAD.FindAll

            If coll.Count = 0 Then
                Return "No hay Datos"
            Else
                ResultAD = coll.Item(0)
                ' Each GetDirectoryEntry call creates a new entry, so the Nothing check and the
                ' read go through two separate objects bound to the same user.
                If Not ResultAD.GetDirectoryEntry.Properties("sAMAccountName").Value Is Nothing Then
                    Return ResultAD.GetDirectoryEntry.Properties("sAMAccountName").Value.ToString
                Else
                    Return "No hay Datos"
                End If
            End If

        Catch ex1 As AccessViolationException
            MsgBox("Error al acceder al nombre canónico del usuario, No tienes permisos para obtener el nombre canónico del usuario " + ex1.Message)
        Catch ex2 As OperationCanceledException
            MsgBox("Error al acceder al nombre canónico del usuario, Se está intentando obtener un dato involucrado en una operación cancelada " + ex2.Message)
        Catch ex3 As Data.OperationAbortedException
            MsgBox("Error al acceder al nombre canónico del usuario, Se está intentando obtener un dato involucrado en una operación abortada " + ex3.Message)
        Catch ex4 As OutOfMemoryException
            MsgBox("Error al acceder al nombre canónico del usuario, La memoria está totalmente ocupada " + ex4.Message)
        Catch ex5 As FieldAccessException
            MsgBox("Error al acceder al nombre canónico del usuario, Error al acceder a al ubicación física del dato " + ex5.Message)
        Catch ex6 As MissingFieldException
            MsgBox("Error al acceder al nombre canónico del usuario, Error al acceder a al ubicación física del dato, no existe " + ex6.Message)
        End Try

    End Function

    ' Devuelve una entrada genérica Directory Entry, el LDAP es obligatorio para las búsquedas posteriores
    Public Shared Function GetDirectoryEntry() As DirectoryEntry
        Try
            Dim AdE As New DirectoryEntry
            'Aseguramos permisos de acceso completo
            AdE.Username = Settings.adminLogon
            AdE.Password = Settings.adminPassword
            AdE.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
            ' Debería ser la raíz, dependiendo de la empresa, domino, dominio de confianza,etc
            AdE.Path = "LDAP://" + Settings.ldapServerName + "/" + Settings.ADRoot
            AdE.Username = Settings.adminLogon
            AdE.Password = Settings.adminPassword
            AdE.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            ' None of these assignments contacts the server, because a DirectoryEntry binds on
            ' first use, so bind or credential errors surface in the caller. The caller owns the
            ' returned entry and should dispose it.
            Return AdE
        Catch ex1 As AccessViolationException
            MsgBox("Error al acceder al directorio activo, No tienes permisos para obtener la entrada genérica de directorio activo " + ex1.Message)
        Catch ex2 As OperationCanceledException
            MsgBox("Error al acceder al directorio activo, Se está intentando obtener un dato involucrado en una operación cancelada " + ex2.Message)
        Catch ex3 As Data.OperationAbortedException
            MsgBox("Error al acceder al directorio activo, Se está intentando obtener un dato involucrado en una operación abortada " + ex3.Message)
        Catch ex4 As OutOfMemoryException
            MsgBox("Error al acceder al directorio activo, La memoria está totalmente ocupada " + ex4.Message)
        Catch ex5 As FieldAccessException
            MsgBox("Error al acceder al directorio activo, Error al acceder a al ubicación física del dato " + ex5.Message)
        Catch ex6 As MissingFieldException
            MsgBox("Error al acceder al directorio activo, Error al acceder a al ubicación física del dato, no existe " + ex6.Message)
        End Try
    End Function
    'La función devuelve el directory entry de un usuario, el argumento que necesita es el login de usuario
    Public Shared Function getUserDirectoryEntry(ByVal UserName As String) As DirectoryEntry

        ' de serves only as the search root; the entry returned is a different object.
        Dim de As DirectoryEntry

        Try
            ' Creamos la Directory Root que usaremos para buscar la información
            de = New DirectoryEntry
            de.Username = Settings.adminLogon
            de.Password = Settings.adminPassword
            de.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            Dim objSearcher As New System.DirectoryServices.DirectorySearcher()


            ' Setting SearchRoot after construction has the same effect as passing the entry to
            ' the constructor, as the other functions do. No scope is set, so the searcher's
            ' default subtree scope applies.
            objSearcher.SearchRoot = de
            objSearcher.Filter = "(&(objectClass=user) (sAMAccountName=" + EscapeLdapFilterValue(UserName) + "))"
            Dim objDirectoryEntry As DirectoryEntry = Nothing
            Using Collection As SearchResultCollection = objSearcher.FindAll()
            ' UserName must match an existing user. With no result, Item(0) throws, and that
            ' exception is not among those caught here. The new entry binds with the admin account.
            objDirectoryEntry = New DirectoryEntry(Collection.Item(0).Path)
            objDirectoryEntry.Username = Settings.adminLogon
            objDirectoryEntry.Password = Settings.adminPassword
            objDirectoryEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
            ' The new entry is built from the result's Path string, so it stays usable after the
            ' Using block disposes the collection; the caller must dispose it.
            Return objDirectoryEntry
            End Using

        Catch ex1 As AccessViolationException
            MsgBox("Error al acceder al directorio activo, No tienes permisos para obtener la entrada de directorio activo " + ex1.Message)
        Catch ex2 As OperationCanceledException
            MsgBox("Error al acceder al directorio activo, Se está intentando obtener un dato involucrado en una operación cancelada " + ex2.Message)
        Catch ex3 As Data.OperationAbortedException
            MsgBox("Error al acceder al directorio activo, Se está intentando obtener un dato involucrado en una operación abortada " + ex3.Message)
        Catch ex4 As OutOfMemoryException
            MsgBox("Error al acceder al directorio activo, La memoria está totalmente ocupada " + ex4.Message)
        Catch ex5 As FieldAccessException
            MsgBox("Error al acceder al directorio activo, Error al acceder a al ubicación física del dato " + ex5.Message)
        Catch ex6 As MissingFieldException
            MsgBox("Error al acceder al directorio activo, Error al acceder a al ubicación física del dato, no existe " + ex6.Message)
        End Try
    End Function
    ' La función devuelve el DN del login que se le pasa como parámetro, en su defecto una cadena vacía
    Public Shared Function GetUserDN(ByVal UserName As String) As String
        Dim AdE As New DirectoryEntry
        'sSAMAccountName= logon de usuario
        'Aseguramos permisos de acceso completo
        AdE.Username = Settings.adminLogon
        AdE.Password = Settings.adminPassword
        AdE.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim SearchAD As New DirectorySearcher(AdE)
        ' This filter has no objectClass clause, so any object with that sAMAccountName, a
        ' computer or group account included, can match, unlike the user-only filters in the other
        ' functions.
        SearchAD.Filter = "(&(sAMAccountName=" + EscapeLdapFilterValue(UserName) + "))"
        SearchAD.SearchScope = SearchScope.Subtree
        Dim ResultAD As SearchResult
        ' FindAll runs outside the Try, so any failure of the search, even of the listed exception
        ' types, reaches the caller. The searcher and collection are not disposed.
        Dim coll As SearchResultCollection = SearchAD.FindAll

        ' An unknown login yields "", while a caught exception in the read below yields Nothing,
        ' so callers that test only for "" miss the error case.
        If coll.Count = 0 Then
            Return ""
        Else
            ResultAD = coll.Item(0)
            Try
                ' The DN is read through a newly bound entry for the result and comes back in full
                ' form, for example "CN=name,OU=unit,DC=x,DC=y".
                Return ResultAD.GetDirectoryEntry.Properties("distinguishedName").Value.ToString
            Catch ex1 As AccessViolationException
                MsgBox("Error al acceder a la dirección del usuario, No tienes permisos para acceder a la información que dice la dirección del usuario " + ex1.Message)
            Catch ex2 As OperationCanceledException
                MsgBox("Error al acceder a la dirección del usuario, Se está intentando obtener un dato involucrado en una operación cancelada " + ex2.Message)
            Catch ex3 As Data.OperationAbortedException
                MsgBox("Error al acceder a la dirección del usuario, Se está intentando obtener un dato involucrado en una operación abortada " + ex3.Message)
            Catch ex4 As OutOfMemoryException
                MsgBox("Error al acceder a la dirección del usuario, La memoria está totalmente ocupada " + ex4.Message)
            Catch ex5 As FieldAccessException
                MsgBox("Error al acceder a la dirección del usuario, Error al acceder a al ubicación física del dato " + ex5.Message)
            Catch ex6 As MissingFieldException
                MsgBox("Error al acceder a la dirección del usuario, Error al acceder a al ubicación física del dato, no existe " + ex6.Message)
            End Try

        End If
    End Function
    ''' <summary>
    ''' Finds a user by login name and returns the attribute named by UserProperty as text. The
    ''' result is "" for an unknown user or an unset attribute, and Nothing after one of the caught
    ''' exceptions. UserProperty must be an LDAP attribute name such as "mail".
    ''' </summary>
    Public Shared Function GetUserProperty(ByVal UserName As String, ByVal UserProperty As String) As String
        Dim AdE As New DirectoryEntry

        'Aseguramos permisos de acceso completo
        AdE.Username = Settings.adminLogon
        AdE.Password = Settings.adminPassword
        AdE.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim SearchAD As New DirectorySearcher(AdE)
        SearchAD.Filter = "(&(objectClass=user) (sAMAccountName=" + EscapeLdapFilterValue(UserName) + "))"
        SearchAD.SearchScope = SearchScope.Subtree
        Dim ResultAD As SearchResult
        Using coll As SearchResultCollection = SearchAD.FindAll
        ' A count of zero means no user object has that sAMAccountName, and the function returns
        ' "" without reading any attribute.
        If coll.Count = 0 Then
            Return ""
        Else
            ResultAD = coll.Item(0)
            ' One entry object is shared by the check and the read.
            Using UserEntry As DirectoryEntry = ResultAD.GetDirectoryEntry
            ' For an attribute the user does not have, Properties returns an empty collection
            ' whose Value is Nothing, so this test separates unset attributes from set ones.
            If Not UserEntry.Properties(UserProperty).Value Is Nothing Then
                Try
                    ' For a multi-valued attribute, Value is an object array, and its values are
                    ' joined with ";".
                    Dim PropValue As Object = UserEntry.Properties(UserProperty).Value
                    If TypeOf PropValue Is Object() Then
                        ' For example, values "a" and "b" give "a;b". A value that itself contains
                        ' ";" cannot be split back apart after joining.
                        Return String.Join(";", CType(PropValue, Object()))
                    End If
                    ' Single values are converted with ToString, so a binary attribute, which
                    ' comes back as a Byte array rather than an Object array, yields the type name
                    ' "System.Byte[]" instead of its bytes.
                    Return PropValue.ToString
                Catch ex0 As FormatException
                    ' As in the other functions, each catch only shows a message, and the function
                    ' then returns Nothing to the caller.
                    MsgBox("Error al acceder al atributo del usuario, Error de formato del dato a obtener en  " + UserProperty + ex0.Message)
                Catch ex1 As AccessViolationException
                    MsgBox("Error al acceder al atributo del usuario, No tienes permisos para acceder a este dato de " + UserProperty + ex1.Message)
                Catch ex5 As ArgumentOutOfRangeException
                    MsgBox("Error al acceder al atributo del usuario, Se ha intentado obtener un dato con un índice fuera de rango " + UserProperty + ex5.Message)
                Catch ex2 As OperationCanceledException
                    MsgBox("Error al acceder al atributo del usuario, Se está intentando obtener un dato involucrado en una operación cancelada " + UserProperty + ex2.Message)
                Catch ex3 As Data.OperationAbortedException
                    MsgBox("Error al acceder al atributo del usuario, Se está intentando obtener un dato involucrado en una operación abortada " + UserProperty + ex3.Message)
                Catch ex4 As OutOfMemoryException
                    MsgBox("Error al acceder al atributo del usuario, La memoria está totalmente ocupada " + UserProperty + ex4.Message)
                Catch ex5 As FieldAccessException
                    MsgBox("Error al acceder al atributo del usuario, Error al acceder a al ubicación física del dato " + UserProperty + ex5.Message)
                Catch ex6 As MissingFieldException
                    MsgBox("Error al acceder al atributo del usuario, Error al acceder a al ubicación física del dato, no existe " + UserProperty + ex6.Message)
                End Try
            Else
                ' An attribute that exists in the schema but is not set on this user gives "", the
                ' same result as an unknown user.
                Return ""
            End If
            End Using


        End If
        End Using


    End Function ' GetUserProperty
End Class
