' Looks up Active Directory objects: the mailbox stores below an Exchange server, one store's
' distinguished name from a server name and a store name, and an object's distinguished name from
' its canonical name or logon name, or its logon name from its distinguished name. Every lookup
' binds with the credentials in Settings.adminLogon and Settings.adminPassword, runs a
' DirectorySearcher and reads properties from the matching entries. Only the listed exception
' types are caught; each shows a message box, and the method then returns Nothing.
' GetMailBoxStoreName depends on GetMailBoxStores, and three lookups pass their caller's text
' through EscapeLdapFilter before it goes into a search filter.
Imports System.DirectoryServices
Imports System.Data.OleDb                   'Libreria para Acceso a Base de Datos
Imports System.Runtime.InteropServices
Imports System.Security.Permissions
Imports System.Text
Imports System.Management
Partial Public Class GenericClass
    ''' <summary>
    ''' Obtiene todos los almacenes de un servidor de Exchange
    ''' </summary>
    ''' <param name="ExchangeServerDN">Nombre Distinguido del servidor de Exchange</param>
    ''' <returns>InformationStores del servidor de exchange</returns>
    Public Shared Function GetMailBoxStores(ByVal ExchangeServerDN) As System.DirectoryServices.SearchResultCollection
        Dim P As String                                                             'Cadena a construir
        Dim deSrv As System.DirectoryServices.DirectoryEntry                        'Entrada en el Directorio del Servidor
        Dim deSrch As System.DirectoryServices.DirectorySearcher                    'Objeto buscador
        'Crea una entrada en el directorio para recuperar todas las unidades organizativas
        P = "LDAP://" + ExchangeServerDN   'Conformamos la cadena del Servidor LDAP con su origen
        deSrv = New System.DirectoryServices.DirectoryEntry(P)  'Creamos el objeto entrada
        deSrv.Username = Settings.adminLogon
        deSrv.Password = Settings.adminPassword
        ' Secure makes ADSI authenticate with the user name and password set just above, and
        ' Delegation lets the server use that security context when it contacts other servers.
        deSrv.AuthenticationType = System.DirectoryServices.AuthenticationTypes.Secure Or System.DirectoryServices.AuthenticationTypes.Delegation
        ' A DirectoryEntry binds only when it is first used, so the connection to the path built
        ' above is first made by FindAll inside this block.
        Try
            'Crea un objeto buscador
            deSrch = New System.DirectoryServices.DirectorySearcher(deSrv)
            ' Only private (mailbox) store objects match, so public folder stores below the same
            ' server are not returned.
            deSrch.Filter = "(&(objectCategory=msExchPrivateMDB))"     'Obtiene  todos los Objetos msExchPrivateMDB (Almacenes)
            ' Subtree rather than OneLevel, so stores at any depth below the server entry are
            ' found, not only its direct children.
            deSrch.SearchScope = System.DirectoryServices.SearchScope.Subtree 'Crea la busqueda relativa
            'Obtiene un objeto SearchResultCollection usando la proiedad FindAll del objeto DirectorySearcher 
            Return deSrch.FindAll()
        Catch exformat As System.FormatException
            ' After any handler below shows its message, control leaves the Try and reaches Return
            ' Nothing, so callers receive Nothing instead of a collection.
            MsgBox("Error del acceso a los buzones del servidor, " & "Error de formato del acceso al servidor   " & exformat.Message)
        Catch exminmem As System.AccessViolationException
            MsgBox("Error del acceso a los buzones del servidor, " & "No tienes permisos para acceder a los buzones del servidor " & exminmem.Message)
        Catch exindex As System.ArgumentOutOfRangeException
            MsgBox("Error del acceso a los buzones del servidor, " & "Se ha intentado obtener un dato con un índice fuera de rango " & exindex.Message)
        Catch exopcan As System.OperationCanceledException
            MsgBox("Error del acceso a los buzones del servidor, " & "Se está intentando obtener un dato involucrado en una operación cancelada " & exopcan.Message)
        Catch exopabo As System.Data.OperationAbortedException
            MsgBox("Error del acceso a los buzones del servidor, " & "Se está intentando obtener un dato involucrado en una operación abortada " & exopabo.Message)
        Catch exnoMem As System.OutOfMemoryException
            MsgBox("Error del acceso a los buzones del servidor, " & "La memoria está totalmente ocupada " & exnoMem.Message)
        Catch exAccFPer As System.FieldAccessException
            MsgBox("Error del acceso a los buzones del servidor, " & "Error al acceder a al ubicación física del dato " & exAccFPer.Message)
        Catch exccFNoEX As System.MissingFieldException
            MsgBox("Error del acceso a los buzones del servidor, " & "Error al acceder a al ubicación física del dato, no existe " & exccFNoEX.Message)
        End Try
        ' Reached only after a handled exception, because the Try block returns whenever FindAll
        ' succeeds.
        Return Nothing
    End Function
    ''' <summary>
    ''' Devuelve el Nombre del Almacen al que accede el buzón
    ''' el nombre del servidor donde se encuentra creado el buzón
    ''' </summary>
    ''' <param name="server">Nombre del Servidor de Exchange</param>
    ''' <param name="mailbox">Nombre del Buzon</param>
    ''' <returns>Nombre del Almacen al que accede el Buzon</returns>
    Shared Function GetMailBoxStoreName(ByVal server, ByVal mailbox) As String
        Dim result As System.DirectoryServices.SearchResult
        Dim Name As String
        Dim P As String                                                             'Cadena a construir
        Dim deSrv As System.DirectoryServices.DirectoryEntry                        'Entrada en el Directorio del Servidor
        Dim deSrch As System.DirectoryServices.DirectorySearcher                    'Objeto buscador
        Dim info As System.DirectoryServices.SearchResultCollection                 'Colección de Resultados
        Dim ItemName As String
        Name = mailbox
        ' RootDSE is read first so the configuration partition, where the Exchange server objects
        ' are stored, is found from the directory itself rather than from a fixed path.
        deSrv = New System.DirectoryServices.DirectoryEntry("LDAP://RootDSE")
        deSrv.Username = Settings.adminLogon
        deSrv.Password = Settings.adminPassword
        deSrv.AuthenticationType = System.DirectoryServices.AuthenticationTypes.Secure Or System.DirectoryServices.AuthenticationTypes.Delegation
        P = "LDAP://" + deSrv.Properties("configurationNamingContext").Value    'Conformamos la cadena del Servidor LDAP con su origen
        ' The RootDSE entry is replaced, and the credentials and flags are set again because they
        ' belong to each DirectoryEntry instance.
        deSrv = New System.DirectoryServices.DirectoryEntry(P)                  'Creamos el objeto entrada
        deSrv.Username = Settings.adminLogon
        deSrv.Password = Settings.adminPassword
        deSrv.AuthenticationType = System.DirectoryServices.AuthenticationTypes.Secure Or System.DirectoryServices.AuthenticationTypes.Delegation
        deSrch = New System.DirectoryServices.DirectorySearcher(deSrv)          'Creamos el objeto buscador
        ' Every Exchange server object in the configuration partition is returned; the one wanted
        ' is chosen by its cn in the loop below.
        deSrch.Filter = "(&(objectCategory=msExchExchangeServer))"              'El filtro a utilizar solo desde el servidor
        deSrch.SearchScope = System.DirectoryServices.SearchScope.Subtree        'El nivel de búsqueda
        info = deSrch.FindAll
        ' Servers are scanned one by one. If no server's cn equals server, or none of its stores
        ' has a cn equal to mailbox, the loop ends and the function returns Nothing, not an empty
        ' string.
        For Each result In info
            'Comprueba si es el servidor
            Try
                If server = result.GetDirectoryEntry.Properties("cn").Value.ToString Then
                    ' The matched server's distinguishedName becomes the search base of
                    ' GetMailBoxStores, limiting the store search to that server.
                    ItemName = result.GetDirectoryEntry.Properties("distinguishedName").Value.ToString
                    Dim storeresults
                    storeresults = GenericClass.GetMailBoxStores(ItemName)
                    For Each resultI As System.DirectoryServices.SearchResult In storeresults
                        ' The mailbox argument is compared with each store's cn, and the first
                        ' equal store ends the whole search.
                        If Name = resultI.GetDirectoryEntry.Properties("cn").Value.ToString Then
                            ' The store's full distinguished name is returned, not the cn that was
                            ' matched.
                            Return resultI.GetDirectoryEntry.Properties("distinguishedName").Value.ToString
                        End If
                    Next
                End If
            Catch exformat As System.FormatException
                MsgBox("Error del acceso a los alamcenes de buzones del servidor, " & "Error de formato del acceso al servidor   " & exformat.Message)
            Catch exminmem As System.AccessViolationException
                MsgBox("Error del acceso a los alamcenes de buzones del servidor, " & "No tienes permisos para acceder a los almacenes de buzones del servidor " & exminmem.Message)
            Catch exindex As System.ArgumentOutOfRangeException
                MsgBox("Error del acceso a los alamcenes de buzones del servidor, " & "Se ha intentado obtener un dato con un índice fuera de rango " & exindex.Message)
            Catch exopcan As System.OperationCanceledException
                MsgBox("Error del acceso a los alamcenes de buzones del servidor, " & "Se está intentando obtener un dato involucrado en una operación cancelada " & exopcan.Message)
            Catch exopabo As System.Data.OperationAbortedException
                MsgBox("Error del acceso a los alamcenes de buzones del servidor, " & "Se está intentando obtener un dato involucrado en una operación abortada " & exopabo.Message)
            Catch exnoMem As System.OutOfMemoryException
                MsgBox("Error del acceso a los alamcenes de buzones del servidor, " & "La memoria está totalmente ocupada " & exnoMem.Message)
            Catch exAccFPer As System.FieldAccessException
                MsgBox("Error del acceso a los alamcenes de buzones del servidor, " & "Error al acceder a al ubicación física del dato " & exAccFPer.Message)
            Catch exccFNoEX As System.MissingFieldException
                MsgBox("Error del acceso a los alamcenes de buzones del servidor, " & "Error al acceder a al ubicación física del dato, no existe " & exccFNoEX.Message)
            End Try
        Next
    End Function
    ''' <summary>
    ''' Obtiene el Nombre Distinguido del Objeto a partir de su nombre canónico
    ''' </summary>
    ''' <param name="Name">Nombre canónico del Objeto</param>
    Shared Function GetDNCanonicalN(ByVal Name As String) As String
        ' Without a path, the entry binds to the root of the current domain, so objects in other
        ' domains of the forest are not found.
        Dim deCR As New DirectoryEntry()
        deCR.Username = Settings.adminLogon
        deCR.Password = Settings.adminPassword
        deCR.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        Dim dsCR As New DirectorySearcher(deCR)
        ' canonicalName is constructed, so the directory cannot filter on it: the search is by the
        ' last part of the canonical name, escaped so that characters such as * or ( inside it
        ' cannot change the structure of the filter.
        dsCR.Filter = "(&(name=" & EscapeLdapFilter(Name.Substring(Name.LastIndexOf("/"c) + 1)) & "))"
        ' Name extraction for the filter above: for "corp/Users/Ana", LastIndexOf returns 10 and
        ' Substring(11) gives "Ana"; with no "/" it returns -1 and Substring(0) keeps the whole
        ' string. A Name of Nothing throws at Substring, before any search.
        dsCR.SearchScope = SearchScope.Subtree  'Busca en todos los subarboles
        Dim ResultCR As SearchResult
        Dim colResultsCR As SearchResultCollection = dsCR.FindAll()

        ' No object with that name gives an empty string, the same value returned when none of the
        ' hits has the requested canonical name.
        If colResultsCR.Count = 0 Then
            Return ""
        Else
            Try
                ' Several objects may share that name; the one whose canonical name is the one
                ' asked for is used.
                For Each ResultCR In colResultsCR
                    Dim entradaCR As DirectoryEntry = ResultCR.GetDirectoryEntry()
                    ' canonicalName is constructed and is not loaded by default, so it is
                    ' requested explicitly; without this call the property would be empty and no
                    ' result would match.
                    entradaCR.RefreshCache(New String() {"canonicalName"})
                    ' CStr turns a missing value into an empty string, so an entry without
                    ' canonicalName simply fails the comparison, which is exact against the whole
                    ' Name.
                    If CStr(entradaCR.Properties("canonicalName").Value) = Name AndAlso Not (entradaCR.Properties("distinguishedName").Value Is Nothing) Then
                        Return entradaCR.Properties("distinguishedName").Value.ToString()
                    End If
                Next
                Return ""

            Catch exformat As System.FormatException
                ' The handlers below end the method without a Return, so after an exception the
                ' result is Nothing, not the empty string of the not-found paths.
                MsgBox("Error del acceso al nombre canónico del objeto, " & "Error de formato del acceso al nombre canónico del objeto  " & exformat.Message)
            Catch exminmem As System.AccessViolationException
                MsgBox("Error del acceso al nombre canónico del objeto, " & "No tienes permisos para acceder al nombre canónico del objeto " & exminmem.Message)
            Catch exindex As System.ArgumentOutOfRangeException
                MsgBox("Error del acceso al nombre canónico del objeto, " & "Se ha intentado obtener un dato con un índice fuera de rango " & exindex.Message)
            Catch exopcan As System.OperationCanceledException
                MsgBox("Error del acceso al nombre canónico del objeto, " & "Se está intentando obtener un dato involucrado en una operación cancelada " & exopcan.Message)
            Catch exopabo As System.Data.OperationAbortedException
                MsgBox("Error del acceso al nombre canónico del objeto, " & "Se está intentando obtener un dato involucrado en una operación abortada " & exopabo.Message)
            Catch exnoMem As System.OutOfMemoryException
                MsgBox("Error del acceso al nombre canónico del objeto, " & "La memoria está totalmente ocupada " & exnoMem.Message)
            Catch exAccFPer As System.FieldAccessException
                MsgBox("Error del acceso al nombre canónico del objeto, " & "Error al acceder a al ubicación física del dato " & exAccFPer.Message)
            Catch exccFNoEX As System.MissingFieldException
                MsgBox("Error del acceso al nombre canónico del objeto, " & "Error al acceder a al ubicación física del dato, no existe " & exccFNoEX.Message)
            End Try
        End If
    End Function
    ''' <summary>
    ''' Obtiene el nombre de LogOn del Objeto a partir de su dirección
    ''' </summary>
    ''' <param name="ElementDN">Dirección del Objeto</param>
    Shared Function GetlogonN(ByVal ElementDN As String) As String
        ' Like GetDNCanonicalN, the search starts at the current domain's root and covers all of
        ' it.
        Dim deCR As New DirectoryEntry()
        deCR.Username = Settings.adminLogon
        deCR.Password = Settings.adminPassword
        deCR.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        Dim dsCR As New DirectorySearcher(deCR)
        ' Escaping keeps DN syntax intact in the filter; for instance a DN containing "Ana\, B" is
        ' sent as "Ana\5c, B", the form a literal backslash needs inside a filter.
        dsCR.Filter = "(distinguishedName=" & EscapeLdapFilter(ElementDN) & ")"
        dsCR.SearchScope = SearchScope.Subtree  'Busca en todos los subarboles
        Dim ResultCR As SearchResult
        Dim colResultsCR As SearchResultCollection = dsCR.FindAll()

        ' "No hay Datos" is the not-found value of this method, used both when nothing matches and
        ' when the match has no sAMAccountName, so callers test for that text rather than for an
        ' empty string.
        If colResultsCR.Count = 0 Then
            Return "No hay Datos"
        Else
            Try
                ' Only the first hit is read; any other results are ignored.
                ResultCR = colResultsCR(0)
                If Not (ResultCR.GetDirectoryEntry().Properties("sAMAccountName").Value Is Nothing) Then
                    Return ResultCR.GetDirectoryEntry().Properties("sAMAccountName").Value.ToString()
                End If
                Return "No hay Datos"
            Catch exformat As System.FormatException
                ' A handled exception shows its message and the method ends without a Return, so
                ' the caller gets Nothing rather than "No hay Datos".
                MsgBox("Error del acceso al nombre de login del objeto, " & "Error de formato del acceso al nombre de login del objeto  " & exformat.Message)
            Catch exminmem As System.AccessViolationException
                MsgBox("Error del acceso al nombre de login del objeto, " & "No tienes permisos para acceder al nombre de login del objeto " & exminmem.Message)
            Catch exindex As System.ArgumentOutOfRangeException
                MsgBox("Error del acceso al nombre de login del objeto, " & "Se ha intentado obtener un dato con un índice fuera de rango " & exindex.Message)
            Catch exopcan As System.OperationCanceledException
                MsgBox("Error del acceso al nombre de login del objeto, " & "Se está intentando obtener un dato involucrado en una operación cancelada " & exopcan.Message)
            Catch exopabo As System.Data.OperationAbortedException
                MsgBox("Error del acceso al nombre de login del objeto, " & "Se está intentando obtener un dato involucrado en una operación abortada " & exopabo.Message)
            Catch exnoMem As System.OutOfMemoryException
                MsgBox("Error del acceso al nombre de login del objeto, " & "La memoria está totalmente ocupada " & exnoMem.Message)
            Catch exAccFPer As System.FieldAccessException
                MsgBox("Error del acceso al nombre de login del objeto, " & "Error al acceder a al ubicación física del dato " & exAccFPer.Message)
            Catch exccFNoEX As System.MissingFieldException
                MsgBox("Error al acceder a al ubicación física del dato, no existe " & exccFNoEX.Message)
            End Try
        End If
    End Function
    ''' <summary>
    ''' Obtiene la dirección a través del normbre de LogOn del Objeto
    ''' </summary>
    ''' <param name="ElementLog">Nombre de LogOn</param>
    ''' <returns>Dirección del Obejto</returns>
    Shared Function GetDN(ByVal ElementLog As String) As String
        Dim deCR As New DirectoryEntry()
        deCR.Username = Settings.adminLogon
        deCR.Password = Settings.adminPassword
        deCR.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        Dim dsCR As New DirectorySearcher(deCR)
        ' The logon name is escaped so that, for instance, "ana*" is sent as "ana\2a" and matches
        ' only that exact name instead of acting as a wildcard.
        dsCR.Filter = "(sAMAccountName=" & EscapeLdapFilter(ElementLog) & ")"
        dsCR.SearchScope = SearchScope.Subtree  'Busca en todos los subarboles
        Dim ResultCR As SearchResult
        Dim colResultsCR As SearchResultCollection = dsCR.FindAll()

        ' No match returns an empty string; the DN-from-canonical-name lookup uses the same
        ' empty-string convention.
        If colResultsCR.Count = 0 Then
            Return ""
        Else
            Try
                ' Only the first hit is used; any further matches are ignored.
                ResultCR = colResultsCR(0)
                ' The property is checked for Nothing before ToString, so an entry without
                ' distinguishedName falls through to the empty-string return below.
                If Not (ResultCR.GetDirectoryEntry().Properties("distinguishedName").Value Is Nothing) Then
                    Return ResultCR.GetDirectoryEntry().Properties("distinguishedName").Value.ToString()
                End If
                Return ""
            Catch exformat As System.FormatException
                ' After any handled exception the method ends without a Return, so the result is
                ' Nothing.
                MsgBox("Error del acceso a la dirección del objeto, " & "Error de formato del acceso a la dirección del objeto  " & exformat.Message)
            Catch exminmem As System.AccessViolationException
                MsgBox("Error del acceso a la dirección del objeto, " & "No tienes permisos para acceder a la dirección del objeto " & exminmem.Message)
            Catch exindex As System.ArgumentOutOfRangeException
                MsgBox("Error del acceso a la dirección del objeto, " & "Se ha intentado obtener un dato con un índice fuera de rango " & exindex.Message)
            Catch exopcan As System.OperationCanceledException
                MsgBox("Error del acceso a la dirección del objeto, " & "Se está intentando obtener un dato involucrado en una operación cancelada " & exopcan.Message)
            Catch exopabo As System.Data.OperationAbortedException
                MsgBox("Error del acceso a la dirección del objeto, " & "Se está intentando obtener un dato involucrado en una operación abortada " & exopabo.Message)
            Catch exnoMem As System.OutOfMemoryException
                MsgBox("Error del acceso a la dirección del objeto, " & "La memoria está totalmente ocupada " & exnoMem.Message)
            Catch exAccFPer As System.FieldAccessException
                MsgBox("Error del acceso a la dirección del objeto, " & "Error al acceder a al ubicación física del dato " & exAccFPer.Message)
            Catch exccFNoEX As System.MissingFieldException
                MsgBox("Error del acceso a la dirección del objeto, " & "Error al acceder a al ubicación física del dato, no existe " & exccFNoEX.Message)
            End Try
        End If
    End Function
    ''' <summary>
    ''' Escapa los caracteres especiales de un valor para usarlo en un filtro LDAP
    ''' </summary>
    ''' <param name="value">Valor a escapar</param>
    ''' <returns>Valor escapado</returns>
    Private Shared Function EscapeLdapFilter(ByVal value As String) As String
        ' Nothing is returned unchanged; the callers join the result with &, which treats Nothing
        ' as an empty string.
        If value Is Nothing Then Return value
        Dim sb As New StringBuilder()
        ' One pass over the input maps each special character to a backslash and its two-digit hex
        ' code, so "a(b)" becomes "a\28b\29"; escapes written to the builder are never scanned
        ' again.
        For Each ch As Char In value
            Select Case ch
                ' The backslash is escaped too, so one already present in the value is read as a
                ' literal character and not as the start of an escape.
                Case "\"c
                    sb.Append("\5c")
                Case "*"c
                    sb.Append("\2a")
                Case "("c
                    sb.Append("\28")
                Case ")"c
                    sb.Append("\29")
                ' A NUL character would end the filter string early, so it is written as "\00"
                ' instead.
                Case ChrW(0)
                    sb.Append("\00")
                ' Every other character, including non-ASCII ones, is copied as it is.
                Case Else
                    sb.Append(ch)
            End Select
        Next
        Return sb.ToString()
    End Function
End Class
