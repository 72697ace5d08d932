' Reads Exchange objects from the Active Directory configuration partition: administrative group
' names, mailbox store labels and store counts for one server, and a server's legacyExchangeDN.
' Each function binds RootDSE with the credentials in Settings, reads configurationNamingContext
' to build the partition's path, runs a subtree DirectorySearcher there and disposes the results,
' searcher and entries in a Finally block. CargarMailBoxes and NumeroMailBoxes first find the
' server object by common name and then pass its distinguished name to GetMailBoxStores. Caught
' exceptions are shown in a message box and not rethrown, so callers can get Nothing or partial
' results.
Imports System.DirectoryServices

Partial Public Class GenericClass

#Region "AddNewMailbox"

    ''' <summary>
    ''' Returns the cn of every msExchAdminGroup object under the configuration partition, in search
    ''' order. If one of the caught exception types is raised in the loop, a message box is shown
    ''' and the function ends without reaching a Return, so the caller gets Nothing instead of the
    ''' partly filled list.
    ''' </summary>
    Public Shared Function CargarGruposAdmin() As List(Of String)

        Dim grupos As New List(Of String)

        Dim rootdse As New DirectoryEntry("LDAP://RootDSE")
        ' Credentials and the Secure or Delegation flags must be set before the first Properties
        ' read, because DirectoryEntry binds lazily on first access.
        rootdse.Username = Settings.adminLogon
        rootdse.Password = Settings.adminPassword
        rootdse.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim strConfigFldr As String = "LDAP://" + _
        rootdse.Properties("configurationNamingContext").Value

        Dim rootGrupos As New DirectoryEntry(strConfigFldr)

        Dim domainHOLDER As DirectorySearcher
        domainHOLDER = New DirectorySearcher(rootGrupos)

        Dim filtro = "((objectClass=msExchAdminGroup))"
        domainHOLDER.Filter = filtro
        ' Subtree scope searches the whole partition below the root, not only its direct children.
        domainHOLDER.SearchScope = SearchScope.Subtree

        Dim results As SearchResultCollection
        ' FindAll runs before the Try, so an error raised by the search itself reaches the caller
        ' without a message box and without the Finally block running.
        results = domainHOLDER.FindAll

        Try

            For Each Resultado As SearchResult In results
                grupos.Add(Resultado.GetDirectoryEntry.Properties("cn").Value.ToString())


            Next

            Return grupos

        Catch ex1 As FormatException
            MsgBox("Error del acceso a los grupos administrativos, Error de formato del nombre de grupo Administrativo a obtener  " & ex1.Message)
        Catch ex2 As AccessViolationException
            MsgBox("Error del acceso a los grupos administrativos, No tienes permisos para acceder a los grupos Administrativos " & ex2.Message)
        Catch ex3 As ArgumentOutOfRangeException
            MsgBox("Error del acceso a los grupos administrativos, Se ha intentado obtener un dato con un índice fuera de rango " & ex3.Message)
        Catch ex4 As OperationCanceledException
            MsgBox("Error del acceso a los grupos administrativos, Se está intentando obtener un dato involucrado en una operación cancelada " & ex4.Message)
        Catch ex5 As OperationAbortedException
            MsgBox("Error del acceso a los grupos administrativos, Se está intentando obtener un dato involucrado en una operación abortada " & ex5.Message)
        Catch ex6 As OutOfMemoryException
            MsgBox("Error del acceso a los grupos administrativos, La memoria está totalmente ocupada " & ex6.Message)
        Catch ex7 As FieldAccessException
            MsgBox("Error del acceso a los grupos administrativos, Error al acceder a al ubicación física del dato " & ex7.Message)
        Catch ex8 As MissingFieldException
            MsgBox("Error del acceso a los grupos administrativos, Error al acceder a al ubicación física del dato, no existe " & ex8.Message)
        Finally
            ' Runs on every exit from the Try, including the Return above, releasing the results
            ' before the searcher and the searcher before the entries it was built on.
            results.Dispose()
            domainHOLDER.Dispose()
            rootGrupos.Dispose()
            rootdse.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Builds "parent/store" labels for the mailbox stores of the Exchange server whose cn equals
    ''' server. The first pass finds the server and fetches its stores through GetMailBoxStores; the
    ''' second pass, after the search objects are released, filters and formats those stores. An
    ''' unknown server name yields an empty list.
    ''' </summary>
    Public Shared Function CargarMailBoxes(ByVal server As String) As List(Of String)

        Dim mailboxes As New List(Of String)
        Dim listadoMailboxStores As SearchResultCollection

        Dim rootdse As New DirectoryEntry("LDAP://RootDSE")
        rootdse.Username = Settings.adminLogon
        rootdse.Password = Settings.adminPassword
        rootdse.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim strConfigFldr As String = "LDAP://" + _
        rootdse.Properties("configurationNamingContext").Value

        Dim rootServers As New DirectoryEntry(strConfigFldr)

        Dim domainHOLDER As DirectorySearcher
        domainHOLDER = New DirectorySearcher(rootServers)

        Dim filtro = "(&(objectCategory=msExchExchangeServer))"
        domainHOLDER.Filter = filtro
        domainHOLDER.SearchScope = SearchScope.Subtree

        Dim results As SearchResultCollection
        results = domainHOLDER.FindAll

        Try

            For Each Resultado As SearchResult In results

                ' The filter matches every Exchange server, so the name is compared here in code;
                ' if several objects share the cn, each match overwrites listadoMailboxStores and
                ' the last one wins.
                If server = Resultado.GetDirectoryEntry.Properties("cn").Value.ToString Then
                    Dim server1 As String = Resultado.GetDirectoryEntry.Properties("distinguishedName").Value.ToString
                    listadoMailboxStores = GetMailBoxStores(server1)
                End If
            Next
        Catch ex1 As FormatException
            MsgBox("Error del acceso a los almacenes de buzones, Error de formato del nombre de servidor Exchange a obtener  " & ex1.Message)
        Catch ex2 As AccessViolationException
            MsgBox("Error del acceso a los almacenes de buzones, No tienes permisos para acceder a los grupos servidores Exchange " & ex2.Message)
        Catch ex3 As ArgumentOutOfRangeException
            MsgBox("Error del acceso a los almacenes de buzones, Se ha intentado obtener un dato con un índice fuera de rango " & ex3.Message)
        Catch ex4 As OperationCanceledException
            MsgBox("Error del acceso a los almacenes de buzones, Se está intentando obtener un dato involucrado en una operación cancelada " & ex4.Message)
        Catch ex5 As OperationAbortedException
            MsgBox("Error del acceso a los almacenes de buzones, Se está intentando obtener un dato involucrado en una operación abortada " & ex5.Message)
        Catch ex6 As OutOfMemoryException
            MsgBox("Error del acceso a los almacenes de buzones, La memoria está totalmente ocupada " & ex6.Message)
        Catch ex7 As FieldAccessException
            MsgBox("Error del acceso a los almacenes de buzones, Error al acceder a al ubicación física del dato " & ex7.Message)
        Catch ex8 As MissingFieldException
            MsgBox("Error del acceso a los almacenes de buzones, Error al acceder a al ubicación física del dato, no existe " & ex8.Message)
        Finally
            results.Dispose()
            domainHOLDER.Dispose()
            rootServers.Dispose()
            rootdse.Dispose()
        End Try

        ' Nothing here means no server matched, or a caught exception stopped the first loop
        ' before GetMailBoxStores returned.
        If listadoMailboxStores IsNot Nothing Then
        For Each mailboxstore As SearchResult In listadoMailboxStores
            ' Each store has its own Try, so a store that raises a caught exception is reported
            ' and skipped while the remaining stores are still processed.
            Try
                ' The attribute value is converted late-bound to Boolean; a missing attribute
                ' gives Nothing, which converts to False, so that store is not listed.
                If mailboxstore.GetDirectoryEntry.Properties("msExchDatabaseCreated").Value Then
                    Dim nomMailbox As String = mailboxstore.GetDirectoryEntry.Properties("distinguishedName").Value.ToString
                    Dim buzon() As String = nomMailbox.Split(",")
                    ' Splitting on commas gives the RDNs from the leaf upward, and Substring(3)
                    ' drops the three-character "CN=" prefix. For
                    ' CN=DB1,CN=SG1,CN=InformationStore,... the label is SG1/DB1. An RDN shorter
                    ' than three characters throws ArgumentOutOfRangeException, which the matching
                    ' Catch reports.
                    Dim nomServerMailbox As String = buzon(1).Substring(3) & "/" & buzon(0).Substring(3)
                    mailboxes.Add(nomServerMailbox)
                End If

            Catch ex1 As FormatException
                MsgBox("Error del acceso a los buzones, Error de formato del nombre de Buzón a obtener  " & ex1.Message)
            Catch ex2 As AccessViolationException
                MsgBox("Error del acceso a los buzones, No tienes permisos para acceder a los Buzones " & ex2.Message)
            Catch ex3 As ArgumentOutOfRangeException
                MsgBox("Error del acceso a los buzones, Se ha intentado obtener un dato con un índice fuera de rango " & ex3.Message)
            Catch ex4 As OperationCanceledException
                MsgBox("Error del acceso a los buzones, Se está intentando obtener un dato involucrado en una operación cancelada " & ex4.Message)
            Catch ex5 As OperationAbortedException
                MsgBox("Error del acceso a los buzones, Se está intentando obtener un dato involucrado en una operación abortada " & ex5.Message)
            Catch ex6 As OutOfMemoryException
                MsgBox("Error del acceso a los buzones, La memoria está totalmente ocupada " & ex6.Message)
            Catch ex7 As FieldAccessException
                MsgBox("Error del acceso a los buzones, Error al acceder a al ubicación física del dato " & ex7.Message)
            Catch ex8 As MissingFieldException
                MsgBox("Error del acceso a los buzones, Error al acceder a al ubicación física del dato, no existe " & ex8.Message)
            End Try

        Next
        ' The store collection is disposed here because it is used after the Finally block above
        ' has run.
        listadoMailboxStores.Dispose()
        End If


        Return mailboxes

    End Function

    ''' <summary>
    ''' Counts the store results that GetMailBoxStores returns for the named server. Unlike
    ''' CargarMailBoxes it does not check msExchDatabaseCreated, so the count can be larger than the
    ''' length of that function's list.
    ''' </summary>
    Public Shared Function NumeroMailBoxes(ByVal server As String) As Integer

        Dim listadoServidores As New List(Of String)
        Dim mailboxes As SearchResultCollection

        Dim rootdse As New DirectoryEntry("LDAP://RootDSE")
        rootdse.Username = Settings.adminLogon
        rootdse.Password = Settings.adminPassword
        rootdse.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim strConfigFldr As String = "LDAP://" + _
        rootdse.Properties("configurationNamingContext").Value

        Dim rootServers As New DirectoryEntry(strConfigFldr)

        Dim domainHOLDER As DirectorySearcher
        domainHOLDER = New DirectorySearcher(rootServers)

        Dim filtro = "(&(objectCategory=msExchExchangeServer))"
        domainHOLDER.Filter = filtro
        domainHOLDER.SearchScope = SearchScope.Subtree

        Dim results As SearchResultCollection
        results = domainHOLDER.FindAll

        Try

            For Each Resultado As SearchResult In results

                If server = Resultado.GetDirectoryEntry.Properties("cn").Value.ToString Then
                    Dim server1 As String = Resultado.GetDirectoryEntry.Properties("distinguishedName").Value.ToString
                    mailboxes = GetMailBoxStores(server1)

                End If
            Next
        Catch ex1 As FormatException
            MsgBox("Error del acceso a los buzones, Error de formato del nombre servidor Exchange a obtener  " & ex1.Message)
        Catch ex2 As AccessViolationException
            MsgBox("Error del acceso a los buzones, No tienes permisos para acceder a los servidores Exchange " & ex2.Message)
        Catch ex3 As ArgumentOutOfRangeException
            MsgBox("Error del acceso a los buzones, Se ha intentado obtener un dato con un índice fuera de rango " & ex3.Message)
        Catch ex4 As OperationCanceledException
            MsgBox("Error del acceso a los buzones, Se está intentando obtener un dato involucrado en una operación cancelada " & ex4.Message)
        Catch ex5 As OperationAbortedException
            MsgBox("Error del acceso a los buzones, Se está intentando obtener un dato involucrado en una operación abortada " & ex5.Message)
        Catch ex6 As OutOfMemoryException
            MsgBox("Error del acceso a los buzones, La memoria está totalmente ocupada " & ex6.Message)
        Catch ex7 As FieldAccessException
            MsgBox("Error del acceso a los buzones, Error al acceder a al ubicación física del dato " & ex7.Message)
        Catch ex8 As MissingFieldException
            MsgBox("Error del acceso a los buzones, Error al acceder a al ubicación física del dato, no existe " & ex8.Message)
        Finally
            results.Dispose()
            domainHOLDER.Dispose()
            rootServers.Dispose()
            rootdse.Dispose()
        End Try


        ' No match, or a first loop interrupted before GetMailBoxStores returned, both report 0;
        ' otherwise Count is read before the collection is disposed.
        If mailboxes Is Nothing Then Return 0
        Dim numero As Integer = mailboxes.Count
        mailboxes.Dispose()
        Return numero

    End Function

    ''' <summary>
    ''' Returns the legacyExchangeDN of the Exchange server whose cn equals Name, or Nothing when a
    ''' caught exception is reported or the attribute is absent.
    ''' </summary>
    Public Shared Function ServidorCN(ByVal Name As String) As String

        Dim listadoServidores As New List(Of String)

        Dim rootdse As New DirectoryEntry("LDAP://RootDSE")
        rootdse.Username = Settings.adminLogon
        rootdse.Password = Settings.adminPassword
        rootdse.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim strConfigFldr As String = "LDAP://" + _
        rootdse.Properties("configurationNamingContext").Value

        Dim rootServers As New DirectoryEntry(strConfigFldr)

        Dim domainHOLDER As DirectorySearcher
        domainHOLDER = New DirectorySearcher(rootServers)

        ' Here the directory does the name match: Name goes through EscaparFiltroLdap before it is
        ' placed in the cn term.
        Dim filtro = "(&(objectCategory=msExchExchangeServer) (cn=" & EscaparFiltroLdap(Name) & "))"
        domainHOLDER.Filter = filtro
        domainHOLDER.SearchScope = SearchScope.Subtree

        Dim results As SearchResultCollection
        results = domainHOLDER.FindAll
        Try
            ' Only the first hit is used. With no hits, Item(0) throws
            ' ArgumentOutOfRangeException, the out-of-range message is shown and the function
            ' returns Nothing. The entry is bound again from the result's path with the admin
            ' credentials to read the attribute.
            Using server As New DirectoryEntry(results.Item(0).Path)
            server.Username = Settings.adminLogon
            server.Password = Settings.adminPassword
            server.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
            ' The Object value is converted to String on return; the Using disposes this entry and
            ' the Finally block still runs after this Return.
            Return server.Properties("legacyExchangeDN").Value
            End Using
        Catch ex1 As FormatException
            MsgBox("Error del acceso al servidor, Error de formato del atributo legacyExchangeDN del servidor   " & ex1.Message)
        Catch ex2 As AccessViolationException
            MsgBox("Error del acceso al servidor, No tienes permisos para acceder al atributo legacyExchangeDN del servidor  " & ex2.Message)
        Catch ex3 As ArgumentOutOfRangeException
            MsgBox("Error del acceso al servidor, Se ha intentado obtener un dato con un índice fuera de rango " & ex3.Message)
        Catch ex4 As OperationCanceledException
            MsgBox("Error del acceso al servidor, Se está intentando obtener un dato involucrado en una operación cancelada " & ex4.Message)
        Catch ex5 As OperationAbortedException
            MsgBox("Error del acceso al servidor, Se está intentando obtener un dato involucrado en una operación abortada " & ex5.Message)
        Catch ex6 As OutOfMemoryException
            MsgBox("Error del acceso al servidor, La memoria está totalmente ocupada " & ex6.Message)
        Catch ex7 As FieldAccessException
            MsgBox("Error del acceso al servidor, Error al acceder a al ubicación física del dato " & ex7.Message)
        Catch ex8 As MissingFieldException
            MsgBox("Error del acceso al servidor, Error al acceder a al ubicación física del dato, no existe " & ex8.Message)
        Finally
            results.Dispose()
            domainHOLDER.Dispose()
            rootServers.Dispose()
            rootdse.Dispose()
        End Try


    End Function

#End Region

End Class
