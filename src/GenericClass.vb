' Queries Active Directory for computer objects with the admin credentials held in Settings,
' returning either every computer account name or one value from a single matching computer. Each
' public method binds a root DirectoryEntry, runs a subtree DirectorySearcher whose filter embeds
' caller input only after EscapeLdapValue, and reads from the first hit. The listed exception
' types are reported with MsgBox rather than rethrown, so after one of them a single-value method
' falls off its end and returns Nothing. DisposeSearch releases the result collection, searcher
' and root entry once each method has finished reading.
Imports System.IO
Imports System.Security.AccessControl
Imports System
Imports System.Management
Imports System.Collections.Generic
Imports Microsoft.VisualBasic
Imports System.DirectoryServices
Imports System.Data
Imports System.Security.Permissions
Partial Public Class GenericClass

#Region "Computers"

    ''' <summary>
    ''' Turns characters that carry meaning in an LDAP filter into backslash-hex escapes so caller
    ''' text matches literally. Backslash is replaced first, otherwise the backslashes added by the
    ''' later replacements would be escaped again: "a*" becomes "a\2a", whereas backslash-last would
    ''' give "a\5c2a". Nothing is handed back unchanged.
    ''' </summary>
    Private Shared Function EscapeLdapValue(ByVal value As String) As String
        If value Is Nothing Then
            Return value
        End If
        Return value.Replace("\", "\5c").Replace("*", "\2a").Replace("(", "\28").Replace(")", "\29").Replace(ChrW(0), "\00")
    End Function

    ''' <summary>
    ''' Disposes the result collection before the searcher and entry that produced it. All three
    ''' arguments must be non-Nothing, so callers invoke it only after FindAll has returned.
    ''' </summary>
    Private Shared Sub DisposeSearch(ByVal results As SearchResultCollection, ByVal searcher As DirectorySearcher, ByVal entry As DirectoryEntry)
        results.Dispose()
        searcher.Dispose()
        entry.Dispose()
    End Sub

    ''' <summary>
    ''' Returns the sAMAccountName of computers found under the domain root. An entry whose read
    ''' raises one of the caught exceptions is reported and skipped, so the list can be shorter than
    ''' results.Count. An empty directory gives an empty list, not Nothing.
    ''' </summary>
    Public Shared Function GetComputerList() As IList(Of String)
        ' Creates the enterprise root
        Dim entry As New DirectoryEntry()
        ' A DirectoryEntry built without a path binds to the default naming context of the current
        ' domain. These credentials replace the process identity for that bind.
        entry.Username = Settings.adminLogon
        entry.Password = Settings.adminPassword
        ' Secure asks for an authenticated bind, and Delegation lets the server pass those
        ' credentials on to other servers.
        entry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim root As New DirectorySearcher(entry)
        ' Every object of class computer is returned. Paging lets the search continue past the
        ' server's per-query size limit.
        root.PageSize = 1000
        ' The And wraps a single clause, so this matches exactly what (objectClass=computer)
        ' matches.
        root.Filter = "(&(objectClass=computer))"
        root.SearchScope = SearchScope.Subtree
        Dim complist As List(Of String)
        Dim machineName As String
        Dim result As SearchResult
        Dim results As SearchResultCollection
        ' With PageSize set, FindAll fetches page after page until every match is returned. The
        ' collection holds server resources until DisposeSearch runs.
        results = root.FindAll()

        complist = New List(Of String)

        ' Created up front so the Finally in the loop and the Dispose after it always have an
        ' object, even when no result is ever read.
        Dim computer As New DirectoryEntry
        If results.Count <> 0 Then
            For Each result In results
                Try
                    computer = result.GetDirectoryEntry

                    ' Computer account names end in "$", e.g. "PC01$", so list items can be passed
                    ' unchanged as CName to GetComputerProperty.
                    machineName = computer.Properties.Item("sAMAccountName").Value.ToString()
                    complist.Add(machineName)
                Catch eFormat As System.FormatException
                    MsgBox("Error de formato de los nombres de los equipos  " + eFormat.Message)
                Catch eAccess As System.AccessViolationException
                    MsgBox("Error al obtener los nombres de los equipos, No tienes permisos para acceder a los equipos " + eAccess.Message)
                Catch eArgument As System.ArgumentOutOfRangeException
                    MsgBox("Error al obtener los nombres de los equipos, Se ha intentado obtener un dato con un índice fuera de rango " + eArgument.Message)
                Catch eOpcan As System.OperationCanceledException
                    MsgBox("Error al obtener los nombres de los equipos, Se está intentando obtener un dato involucrado en una operación cancelada " + eOpcan.Message)
                Catch eOprabo As System.Data.OperationAbortedException
                    MsgBox("Error al obtener los nombres de los equipos, Se está intentando obtener un dato involucrado en una operación abortada " + eOprabo.Message)
                Catch eMemory As System.OutOfMemoryException
                    MsgBox("Error al obtener los nombres de los equipos, La memoria está totalmente ocupada " + eMemory.Message)
                Catch eMiss As System.FieldAccessException
                    MsgBox("Error al obtener los nombres de los equipos, Error al acceder a al ubicación física del dato " + eMiss.Message)
                Catch eMiss2 As System.MissingFieldException
                    MsgBox("Error al obtener los nombres de los equipos, Error al acceder a al ubicación física del dato, no existe " + eMiss2.Message)
                Finally
                    ' Runs once per result, so each per-computer entry is released before the next
                    ' is fetched.
                    computer.Dispose()
                End Try

            Next
        End If
        ' When results is empty this releases the placeholder from the declaration, which the loop
        ' never reached.
        computer.Dispose()
        DisposeSearch(results, root, entry)
        Return complist
    End Function

    ''' <summary>
    ''' Finds the computer whose distinguishedName equals UserDN and returns its sAMAccountName, or
    ''' "No hay Datos" when nothing matches or the attribute has no value. Because the filter also
    ''' requires objectClass=computer, the DN of a user object finds nothing.
    ''' </summary>
    Public Shared Function GetComputerlogonN(ByVal UserDN As String) As String
        ' Creates the enterprise root
        Dim ent As New DirectoryEntry
        ent.Username = Settings.adminLogon
        ent.Password = Settings.adminPassword
        ent.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        Dim root1 As New DirectorySearcher(ent)

        ' Only filter characters are escaped, so DN commas pass through. A DN-escaped comma such
        ' as "CN=A\,B" becomes "CN=A\5c,B", which the filter reads back as the original backslash.
        root1.Filter = "(&(objectClass=computer) (distinguishedName=" + EscapeLdapValue(UserDN) + "))"
        root1.SearchScope = SearchScope.Subtree

        Dim results As SearchResultCollection
        Dim result As SearchResult
        results = root1.FindAll()

        ' The Finally below covers only the Else branch, so this path must dispose on its own
        ' before returning.
        If results.Count = 0 Then
            DisposeSearch(results, root1, ent)
            Return "No hay Datos"
        Else
            ' distinguishedName is unique in a directory, so at most one result can match here.
            result = results.Item(0)
            Dim computer As DirectoryEntry = Nothing
            Try
                computer = result.GetDirectoryEntry
                ' Parsed as (Value Is Nothing) = False, a not-Nothing test. Value is Nothing when
                ' the attribute is absent.
                If computer.Properties.Item("sAMAccountName").Value Is Nothing = False Then
                    Return computer.Properties.Item("sAMAccountName").Value.ToString()


                Else
                    Return "No hay Datos"
                End If

            Catch eFormat As System.FormatException
                MsgBox("Error de formato de los nombre login del equipo  " + eFormat.Message)
            Catch eAccess As System.AccessViolationException
                MsgBox("Error al obtener el nombre de login del equipo, No tienes permisos para acceder al equipo " + eAccess.Message)
            Catch eArgument As System.ArgumentOutOfRangeException
                MsgBox("Error al obtener el nombre de login del equipo, Se ha intentado obtener un dato con un índice fuera de rango " + eArgument.Message)
            Catch eOpcan As System.OperationCanceledException
                MsgBox("Error al obtener el nombre de login del equipo, Se está intentando obtener un dato involucrado en una operación cancelada " + eOpcan.Message)
            Catch eOprabo As System.Data.OperationAbortedException
                MsgBox("Error al obtener el nombre de login del equipo, Se está intentando obtener un dato involucrado en una operación abortada " + eOprabo.Message)
            Catch eMemory As System.OutOfMemoryException
                MsgBox("Error al obtener el nombre de login del equipo, La memoria está totalmente ocupada " + eMemory.Message)
            Catch eMiss As System.FieldAccessException
                MsgBox("Error al obtener el nombre de login del equipo, Error al acceder a al ubicación física del dato " + eMiss.Message)
            Catch eMiss2 As System.MissingFieldException
                MsgBox("Error al obtener el nombre de login del equipo, Error al acceder a al ubicación física del dato, no existe " + eMiss2.Message)
            Finally
                ' Finally runs after the Return inside the Try as well, so the value string is
                ' built before the entries are released.
                If computer IsNot Nothing Then computer.Dispose()
                DisposeSearch(results, root1, ent)
            End Try

        End If
    End Function
    ''' <summary>
    ''' Returns the value of attribute CProperty for the computer whose sAMAccountName is CName, or
    ''' "" when there is no match or no value. CProperty should name a single-valued attribute,
    ''' because Value for a multi-valued one is an Object array whose ToString is its type name.
    ''' </summary>
    Public Shared Function GetComputerProperty(ByVal CName As String, ByVal CProperty As String) As String
        ' Creates the enterprise root
        Dim ent As New DirectoryEntry
        ent.Username = Settings.adminLogon
        ent.Password = Settings.adminPassword
        ent.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        Dim root1 As New DirectorySearcher(ent)

        ' CName must be the sAMAccountName, including any trailing "$" that computer accounts
        ' carry.
        root1.Filter = "(&(objectClass=computer) (sAMAccountName=" + EscapeLdapValue(CName) + "))"
        root1.SearchScope = SearchScope.Subtree

        Dim results As SearchResultCollection
        Dim result As SearchResult
        results = root1.FindAll()

        ' Early exit with its own disposal, because the Try/Finally below starts only in the Else
        ' branch.
        If results.Count = 0 Then
            DisposeSearch(results, root1, ent)
            Return ""
        Else
            Dim computer As DirectoryEntry = Nothing
            Try
                ' sAMAccountName is unique within a domain, so taking the first result does not
                ' choose between competing matches.
                result = results.Item(0)
                ' CProperty is the LDAP attribute name. An attribute the entry lacks gives a
                ' Nothing value here, which yields "".
                computer = result.GetDirectoryEntry
                If computer.Properties.Item(CProperty).Value Is Nothing = False Then
                    Return computer.Properties.Item(CProperty).Value.ToString()
                Else
                    Return ""
                End If
            Catch eFormat As System.FormatException
                MsgBox("Error de formato del dato que se quiere obtener  " + eFormat.Message)
            Catch eAccess As System.AccessViolationException
                MsgBox("Error al obtener el valor del atributo del equipo, No tienes permisos para acceder a los atributos del equipo " + eAccess.Message)
            Catch eArgument As System.ArgumentOutOfRangeException
                MsgBox("Error al obtener el valor del atributo del equipo, Se ha intentado obtener un dato con un índice fuera de rango " + eArgument.Message)
            Catch eOpcan As System.OperationCanceledException
                MsgBox("Error al obtener el valor del atributo del equipo, Se está intentando obtener un dato involucrado en una operación cancelada " + eOpcan.Message)
            Catch eOprabo As System.Data.OperationAbortedException
                MsgBox("Error al obtener el valor del atributo del equipo, Se está intentando obtener un dato involucrado en una operación abortada " + eOprabo.Message)
            Catch eMemory As System.OutOfMemoryException
                MsgBox("Error al obtener el valor del atributo del equipo, La memoria está totalmente ocupada " + eMemory.Message)
            Catch eMiss As System.FieldAccessException
                MsgBox("Error al obtener el valor del atributo del equipo, Error al acceder a al ubicación física del dato " + eMiss.Message)
            Catch eMiss2 As System.MissingFieldException
                MsgBox("Error al obtener el valor del atributo del equipo, Error al acceder a al ubicación física del dato, no existe " + eMiss2.Message)
            Finally
                ' computer stays Nothing if GetDirectoryEntry throws, so the guard keeps Finally
                ' from failing before DisposeSearch runs.
                If computer IsNot Nothing Then computer.Dispose()
                DisposeSearch(results, root1, ent)
            End Try
        End If
    End Function
    ''' <summary>
    ''' Same lookup and return values as GetComputerProperty, but it reads the attribute through a
    ''' new entry after RefreshCache. As a result, the value comes from the server at call time
    ''' rather than from the property cache of an entry that was already loaded.
    ''' </summary>
    Public Shared Function GetComputerPropertyRefresh(ByVal CName As String, ByVal CProperty As String) As String
        'Need to get the latest info from the database
        ' Creates the enterprise root
        Dim ent As New DirectoryEntry
        ent.Username = Settings.adminLogon
        ent.Password = Settings.adminPassword
        ent.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        Dim root1 As New DirectorySearcher(ent)

        root1.Filter = "(&(objectClass=computer) (sAMAccountName=" + EscapeLdapValue(CName) + "))"
        root1.SearchScope = SearchScope.Subtree

        Dim results As SearchResultCollection
        Dim result As DirectoryEntry
        results = root1.FindAll()

        If results.Count = 0 Then
            DisposeSearch(results, root1, ent)
            Return ""
        Else
            ' The entry is rebuilt from the path with the admin logon and authentication set on ent.
            result = New DirectoryEntry(results.Item(0).Path, Settings.adminLogon, Settings.adminPassword, ent.AuthenticationType)
            Try
                ' Loading only the named attribute keeps the round trip to that single property,
                ' and that load fills the Properties read below.
                result.RefreshCache(New String() {CProperty})
                If result.Properties.Item(CProperty).Value Is Nothing = False Then
                    Return result.Properties.Item(CProperty).Value.ToString()
                Else
                    Return ""
                End If
            Catch eFormat As System.FormatException
                MsgBox("Error de formato del dato que se quiere obtener  " + eFormat.Message)
            Catch eAccess As System.AccessViolationException
                MsgBox("Error al obtener el valor del atributo del equipo, No tienes permisos para acceder a los atributos del equipo " + eAccess.Message)
            Catch eArgument As System.ArgumentOutOfRangeException
                MsgBox("Error al obtener el valor del atributo del equipo, Se ha intentado obtener un dato con un índice fuera de rango " + eArgument.Message)
            Catch eOpcan As System.OperationCanceledException
                MsgBox("Error al obtener el valor del atributo del equipo, Se está intentando obtener un dato involucrado en una operación cancelada " + eOpcan.Message)
            Catch eOprabo As System.Data.OperationAbortedException
                MsgBox("Error al obtener el valor del atributo del equipo, Se está intentando obtener un dato involucrado en una operación abortada " + eOprabo.Message)
            Catch eMemory As System.OutOfMemoryException
                MsgBox("Error al obtener el valor del atributo del equipo, La memoria está totalmente ocupada " + eMemory.Message)
            Catch eMiss As System.FieldAccessException
                MsgBox("Error al obtener el valor del atributo del equipo, Error al acceder a al ubicación física del dato " + eMiss.Message)
            Catch eMiss2 As System.MissingFieldException
                MsgBox("Error al obtener el valor del atributo del equipo, Error al acceder a al ubicación física del dato, no existe " + eMiss2.Message)
            Finally
                ' result is assigned before the Try, so it is never Nothing here, unlike the
                ' guarded disposals in the sibling methods.
                result.Dispose()
                DisposeSearch(results, root1, ent)
            End Try
        End If
    End Function

    ''' <summary>
    ''' Same as GetComputerlogonN, but it matches on cn and returns "" instead of "No hay Datos" on
    ''' a miss. Callers must therefore test for the sentinel of the method they call.
    ''' </summary>
    Public Shared Function GetComputerlogonNCN(ByVal UserDN As String) As String
        ' Creates the enterprise root
        Dim ent As New DirectoryEntry
        ent.Username = Settings.adminLogon
        ent.Password = Settings.adminPassword
        ent.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        Dim root1 As New DirectorySearcher(ent)

        ' Despite the parameter name, this is compared to the common name, not a DN. A computer
        ' with cn "PC01" usually has the account name "PC01$".
        root1.Filter = "(&(objectClass=computer) (cn=" + EscapeLdapValue(UserDN) + "))"
        root1.SearchScope = SearchScope.Subtree

        Dim results As SearchResultCollection
        Dim result As SearchResult
        results = root1.FindAll()

        If results.Count = 0 Then
            DisposeSearch(results, root1, ent)
            Return ""
        Else
            ' cn is unique only within one container, so if two OUs hold the same cn, the first
            ' result the server returns is the one used.
            result = results.Item(0)
            Dim computer As DirectoryEntry = Nothing
            Try
                computer = result.GetDirectoryEntry
                If computer.Properties.Item("sAMAccountName").Value Is Nothing = False Then
                    Return computer.Properties.Item("sAMAccountName").Value.ToString()
                Else
                    Return ""
                End If

            Catch eFormat As System.FormatException
                MsgBox("Error de formato del nombre canónico del equipo  " + eFormat.Message)
            Catch eAccess As System.AccessViolationException
                MsgBox("Error al obtener el valor del atributo del equipo, No tienes permisos para acceder a los atributos del equipo " + eAccess.Message)
            Catch eArgument As System.ArgumentOutOfRangeException
                MsgBox("Error al obtener el valor del atributo del equipo, Se ha intentado obtener un dato con un índice fuera de rango " + eArgument.Message)
            Catch eOpcan As System.OperationCanceledException
                MsgBox("Error al obtener el valor del atributo del equipo, Se está intentando obtener un dato involucrado en una operación cancelada " + eOpcan.Message)
            Catch eOprabo As System.Data.OperationAbortedException
                MsgBox("Error al obtener el valor del atributo del equipo, Se está intentando obtener un dato involucrado en una operación abortada " + eOprabo.Message)
            Catch eMemory As System.OutOfMemoryException
                MsgBox("Error al obtener el valor del atributo del equipo, La memoria está totalmente ocupada " + eMemory.Message)
            Catch eMiss As System.FieldAccessException
                MsgBox("Error al obtener el valor del atributo del equipo, Error al acceder a al ubicación física del dato " + eMiss.Message)
            Catch eMiss2 As System.MissingFieldException
                MsgBox("Error al obtener el valor del atributo del equipo, Error al obtener el valor del atributo del equipo, Error al acceder a al ubicación física del dato, no existe " + eMiss2.Message)
            Finally
                ' Releases the per-computer entry before the search objects, in the same order as
                ' the other lookups.
                If computer IsNot Nothing Then computer.Dispose()
                DisposeSearch(results, root1, ent)
            End Try
        End If

    End Function
#End Region
End Class
