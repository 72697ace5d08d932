' Builds lists of server names by querying Active Directory with the admin credentials held in
' Settings, and returns each list as the cn values of the matching objects. Three functions bind
' to RootDSE, read configurationNamingContext and search the configuration partition for Exchange
' server objects. BuscarServidoresGeneral instead searches computer accounts by name prefix.
' CargarServidoresExchMove either narrows the Exchange search to one administrative group or hands
' off to CargarServidoresExch. Failures of the caught exception types are shown in a message box
' and then swallowed, so callers get whatever names were collected before the failure.
Imports System
Imports System.Collections.Generic
Imports System.DirectoryServices

Partial Public Class GenericClass
    ''' <summary>
    ''' Lists the cn of every configuration object that is both a server and an
    ''' msExchExchangeServer; unlike CargarServidoresExch it has no serverRole condition, so it does
    ''' not filter by role.
    ''' </summary>
    Public Shared Function CargarServidoresGeneral() As List(Of String)
        'Carga desde el Active Directory
        Dim ListToReturn As New List(Of String)
        ' DirectoryEntry binds lazily on first property access, so the credentials set below take
        ' effect before the RootDSE read further down.
        Dim searchRoot As New DirectoryEntry("LDAP://RootDSE")
        searchRoot.Username = Settings.adminLogon
        searchRoot.Password = Settings.adminPassword
        ' Secure asks for Windows negotiated authentication with the given account, and Delegation
        ' lets the server use that identity for further hops; every entry in this file uses the
        ' same pair.
        searchRoot.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim deDom As DirectoryEntry = Nothing
        Dim ruta As String

        ruta = "LDAP://" + searchRoot.Properties("configurationNamingContext").Value
        deDom = New DirectoryEntry(ruta, Settings.adminLogon, Settings.adminPassword, AuthenticationTypes.Secure Or AuthenticationTypes.Delegation)

        Dim searcher As New DirectorySearcher(deDom)
        searcher.Filter = "(&(objectClass=server) (objectClass=msExchExchangeServer))"
        searcher.SearchScope = SearchScope.Subtree
        ' FindAll runs the subtree search; the returned collection holds unmanaged resources and
        ' is disposed explicitly once the loop ends.
        Dim deObjects As SearchResultCollection = searcher.FindAll()

        For Each searchresult As SearchResult In deObjects
            ' The Try sits inside the loop, so a caught failure on one result shows a message and
            ' the loop moves on to the next server; exception types not listed here are not caught
            ' and propagate to the caller.
            Try
                ' GetDirectoryEntry binds to the found object to read its cn, instead of reading
                ' the value from the search result's own property cache.
                ListToReturn.Add(searchresult.GetDirectoryEntry.Properties("cn").Value.ToString)

            Catch ex As System.FormatException
                MsgBox("Error del acceso a los servidores directorio activo, Error de formato del nombre de servidor a obtener  " + ex.Message)

            Catch ex As System.AccessViolationException
                MsgBox("Error del acceso a los servidores directorio activo, No tienes permisos para acceder a los servidores " + ex.Message)

            Catch ex As System.ArgumentOutOfRangeException
                MsgBox("Error del acceso a los servidores directorio activo, Se ha intentado obtener un dato con un índice fuera de rango " + ex.Message)

            Catch ex As System.OperationCanceledException
                MsgBox("Error del acceso a los servidores directorio activo, Se está intentando obtener un dato involucrado en una operación cancelada " + ex.Message)

            Catch ex As System.Data.OperationAbortedException
                MsgBox("Error del acceso a los servidores directorio activo, Se está intentando obtener un dato involucrado en una operación abortada " + ex.Message)

            Catch ex As System.OutOfMemoryException
                MsgBox("Error del acceso a los servidores directorio activo, La memoria está totalmente ocupada " + ex.Message)

            Catch ex As System.FieldAccessException
                MsgBox("Error del acceso a los servidores directorio activo, Error al acceder a al ubicación física del dato " + ex.Message)

            Catch ex As System.MissingFieldException
                MsgBox("Error del acceso a los servidores directorio activo, Error al acceder a al ubicación física del dato, no existe " + ex.Message)
            End Try
        Next searchresult
        ' Disposal runs from the results outward to the root entry, after every name has been
        ' copied into the plain list.
        deObjects.Dispose()
        searcher.Dispose()
        deDom.Dispose()
        searchRoot.Dispose()
        Return ListToReturn
    End Function
    ''' <summary>
    ''' Returns the cn of computer accounts whose operating system starts with "windows server" and
    ''' whose cn starts with ToSearch.
    ''' </summary>
    Public Shared Function BuscarServidoresGeneral(ByVal ToSearch As String) As List(Of String)
        'Carga desde el Active Directory
        Dim ListToReturn As New List(Of String)
        ' With no path, this entry makes the search run against the current domain's default
        ' partition rather than the configuration partition used by the other functions.
        Dim deRoot As New DirectoryEntry
        deRoot.Username = Settings.adminLogon
        deRoot.Password = Settings.adminPassword
        deRoot.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim filtroSeguro As String = ToSearch
        If filtroSeguro IsNot Nothing Then
            ' Escapes LDAP filter specials so user text matches literally. The backslash is
            ' replaced first so the backslashes added by the later replacements are not escaped
            ' again. For example, srv(1)* becomes srv\281\29\2a.
            filtroSeguro = filtroSeguro.Replace("\", "\5c").Replace("*", "\2a").Replace("(", "\28").Replace(")", "\29").Replace(ChrW(0), "\00")
        End If

        Dim arSearcher As New DirectorySearcher(deRoot)
        ' The trailing asterisk turns the escaped text into a prefix match, so "web" matches web01
        ' and webfarm. If ToSearch is Nothing, VB concatenation treats it as empty and the filter
        ' becomes cn=*, matching every such server.
        arSearcher.Filter = "(&(objectClass=computer)(operatingSystem=windows server*)(cn=" + filtroSeguro + "*))"
        arSearcher.SearchScope = DirectoryServices.SearchScope.Subtree
        Dim deResults As DirectoryServices.SearchResultCollection = arSearcher.FindAll()
        ' An empty result skips the loop, and the method returns an empty list.
        If deResults.Count > 0 Then
            For Each searchresult As SearchResult In deResults
                Try
                    ListToReturn.Add(searchresult.GetDirectoryEntry.Properties("cn").Value.ToString)

                Catch ex As System.FormatException
                    MsgBox("Error del acceso a los servidores directorio activo, Error de formato del nombre de servidor a obtener  " + ex.Message)

                Catch ex As System.AccessViolationException
                    MsgBox("Error del acceso a los servidores directorio activo, No tienes permisos para acceder a los servidores " + ex.Message)

                Catch ex As System.ArgumentOutOfRangeException
                    MsgBox("Error del acceso a los servidores directorio activo, Se ha intentado obtener un dato con un índice fuera de rango " + ex.Message)

                Catch ex As System.OperationCanceledException
                    MsgBox("Error del acceso a los servidores directorio activo, Se está intentando obtener un dato involucrado en una operación cancelada " + ex.Message)

                Catch ex As System.Data.OperationAbortedException
                    MsgBox("Error del acceso a los servidores directorio activo, Se está intentando obtener un dato involucrado en una operación abortada " + ex.Message)

                Catch ex As System.OutOfMemoryException
                    MsgBox("Error del acceso a los servidores directorio activo, La memoria está totalmente ocupada " + ex.Message)

                Catch ex As System.FieldAccessException
                    MsgBox("Error del acceso a los servidores directorio activo, Error al acceder a al ubicación física del dato " + ex.Message)

                Catch ex As System.MissingFieldException
                    MsgBox("Error del acceso a los servidores directorio activo, Error al acceder a al ubicación física del dato, no existe " + ex.Message)
                End Try
            Next searchresult
        End If
        deResults.Dispose()
        deRoot.Dispose()
        Return ListToReturn
    End Function
    ''' <summary>
    ''' Lists Exchange server objects in the configuration partition whose serverRole attribute
    ''' equals 0; objects with another value or no value are excluded by the filter.
    ''' </summary>
    Public Shared Function CargarServidoresExch() As List(Of String)
        'Carga desde el Active Directory
        Dim ListToReturn As New List(Of String)
        Dim searchRoot As New DirectoryEntry("LDAP://RootDSE")
        searchRoot.Username = Settings.adminLogon
        searchRoot.Password = Settings.adminPassword
        searchRoot.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim deDom As DirectoryEntry = Nothing
        Dim ruta As String

        ruta = "LDAP://" + searchRoot.Properties("configurationNamingContext").Value
        deDom = New DirectoryEntry(ruta, Settings.adminLogon, Settings.adminPassword, AuthenticationTypes.Secure Or AuthenticationTypes.Delegation)

        Dim searcher As New DirectorySearcher(deDom)
        searcher.Filter = "(&(objectClass=msExchExchangeServer)(serverRole=0))"
        searcher.SearchScope = SearchScope.Subtree
        Dim deObjects As SearchResultCollection = searcher.FindAll()

        If deObjects.Count > 0 Then
            ' Here the Try wraps the whole loop, so the first caught failure stops collection;
            ' names added before it stay in the returned list.
            Try
                For Each searchresult As SearchResult In deObjects
                    ListToReturn.Add(searchresult.GetDirectoryEntry.Properties("cn").Value.ToString)
                Next
            Catch ex As System.FormatException
                MsgBox("Error del acceso a los servidores Exchange directorio activo, Error de formato del nombre de servidor a obtener  " + ex.Message)

            Catch ex As System.AccessViolationException
                MsgBox("Error del acceso a los servidores Exchange directorio activo, No tienes permisos para acceder a los servidores " + ex.Message)

            Catch ex As System.ArgumentOutOfRangeException
                MsgBox("Error del acceso a los servidores Exchange directorio activo, Se ha intentado obtener un dato con un índice fuera de rango " + ex.Message)

            Catch ex As System.OperationCanceledException
                MsgBox("Error del acceso a los servidores Exchange directorio activo, Se está intentando obtener un dato involucrado en una operación cancelada " + ex.Message)

            Catch ex As System.Data.OperationAbortedException
                MsgBox("Error del acceso a los servidores Exchange directorio activo, Se está intentando obtener un dato involucrado en una operación abortada " + ex.Message)

            Catch ex As System.OutOfMemoryException
                MsgBox("Error del acceso a los servidores Exchange directorio activo, La memoria está totalmente ocupada " + ex.Message)

            Catch ex As System.FieldAccessException
                MsgBox("Error al acceder a al ubicación física del dato " + ex.Message)

            Catch ex As System.MissingFieldException
                MsgBox("Error del acceso a los servidores Exchange directorio activo, Error al acceder a al ubicación física del dato, no existe " + ex.Message)
            End Try
        End If
        deObjects.Dispose()
        deDom.Dispose()
        searchRoot.Dispose()
        Return ListToReturn
    End Function
    ''' <summary>
    ''' Returns the servers of the admin group named AdminGroup when the organization reports mixed
    ''' mode, otherwise the full list from CargarServidoresExch.
    ''' </summary>
    Public Shared Function CargarServidoresExchMove(ByVal AdminGroup As String) As List(Of String)
        'Carga desde el Active Directory
        Dim ListToReturn As New List(Of String)

        Dim searchRoot As New DirectoryEntry("LDAP://RootDSE")
        searchRoot.Username = Settings.adminLogon
        searchRoot.Password = Settings.adminPassword
        searchRoot.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim deDom As DirectoryEntry = Nothing
        Dim ruta As String

        ruta = "LDAP://" + searchRoot.Properties("configurationNamingContext").Value
        deDom = New DirectoryEntry(ruta, Settings.adminLogon, Settings.adminPassword, AuthenticationTypes.Secure Or AuthenticationTypes.Delegation)

        Dim arSearcher As New DirectorySearcher(deDom)
        arSearcher.Filter = "(&(objectClass=msExchOrganizationContainer))"
        arSearcher.SearchScope = DirectoryServices.SearchScope.Subtree
        ' FindOne returns the first organization container found, or Nothing if there is none.
        Dim MixedMode As System.DirectoryServices.SearchResult = arSearcher.FindOne()

        ' AndAlso keeps the property read from running when no container was found. A missing
        ' msExchMixedMode value converts to False, so both cases fall through to the Else branch.
        If MixedMode IsNot Nothing AndAlso CType(MixedMode.GetDirectoryEntry.Properties("msExchMixedMode").Value, Boolean) = True Then
            Dim arSearcher2 As New DirectorySearcher(deDom)
            arSearcher2.Filter = "(&(objectClass=msExchAdminGroup))"
            arSearcher2.SearchScope = DirectoryServices.SearchScope.Subtree
            Dim deResults As DirectoryServices.SearchResultCollection = arSearcher2.FindAll()
            For Each searchresult As SearchResult In deResults
                ' Every admin group whose cn equals AdminGroup adds its servers, so duplicates in
                ' the names add up. If none matches, the list stays empty, and there is no
                ' fallback in that case.
                If searchresult.GetDirectoryEntry.Properties("cn").Value.ToString() = AdminGroup Then

                    Dim deDom2 As DirectoryEntry = Nothing

                    ' The matched group's own path becomes the search root, which limits the
                    ' server search below to that group's subtree.
                    deDom2 = New DirectoryEntry(searchresult.Path, Settings.adminLogon, Settings.adminPassword, AuthenticationTypes.Secure Or AuthenticationTypes.Delegation)

                    Dim searcher As New DirectorySearcher(deDom2)
                    ' Uses the same serverRole condition as CargarServidoresExch, so both branches
                    ' apply the same server filter.
                    searcher.Filter = "(&(objectClass=msExchExchangeServer)(serverRole=0))"
                    searcher.SearchScope = SearchScope.Subtree
                    Dim deObjects As SearchResultCollection = searcher.FindAll()

                    ' A caught failure stops collecting for this group only; the outer loop still
                    ' checks the remaining admin groups.
                    Try
                        For Each searchresult2 As SearchResult In deObjects
                            ListToReturn.Add(searchresult2.GetDirectoryEntry.Properties("cn").Value.ToString)
                        Next
                    Catch ex As System.FormatException
                        MsgBox("Error del acceso a los servidores Exchange directorio activo, Error de formato del nombre de servidor a obtener  " + ex.Message)

                    Catch ex As System.AccessViolationException
                        MsgBox("Error del acceso a los servidores Exchange directorio activo, No tienes permisos para acceder a los servidores " + ex.Message)

                    Catch ex As System.ArgumentOutOfRangeException
                        MsgBox("Error del acceso a los servidores Exchange directorio activo, Se ha intentado obtener un dato con un índice fuera de rango " + ex.Message)

                    Catch ex As System.OperationCanceledException
                        MsgBox("Error del acceso a los servidores Exchange directorio activo, Se está intentando obtener un dato involucrado en una operación cancelada " + ex.Message)

                    Catch ex As System.Data.OperationAbortedException
                        MsgBox("Error del acceso a los servidores Exchange directorio activo, Se está intentando obtener un dato involucrado en una operación abortada " + ex.Message)

                    Catch ex As System.OutOfMemoryException
                        MsgBox("Error del acceso a los servidores Exchange directorio activo, La memoria está totalmente ocupada " + ex.Message)

                    Catch ex As System.FieldAccessException
                        MsgBox("Error del acceso a los servidores Exchange directorio activo, Error al acceder a al ubicación física del dato " + ex.Message)

                    Catch ex As System.MissingFieldException
                        MsgBox("Error del acceso a los servidores Exchange directorio activo, Error al acceder a al ubicación física del dato, no existe " + ex.Message)
                    End Try
                    deObjects.Dispose()

                End If
            Next searchresult
            deResults.Dispose()
        Else
            ' Replaces the empty list with a fresh result, which opens its own RootDSE and
            ' configuration bindings independently of the entries created here.
            ListToReturn = CargarServidoresExch()
        End If

        Return ListToReturn
    End Function
End Class
