' Enables and disables mail on Active Directory groups and sets per-recipient Exchange attributes
' (size limits, authenticated-sender flag, allowed senders) through System.DirectoryServices. Each
' method follows the same path: search by sAMAccountName from a DirectoryEntry with no path, take
' the matching entry, bind it with the admin credentials from Settings using Secure and
' Delegation, change attributes, then call CommitChanges. Every caller-supplied name passes
' through EscapeLdapFilterValue before it is put into a filter. Most failures are reported with
' message boxes rather than thrown, so the Subs give the caller no sign of success or failure.
Imports System.DirectoryServices


Partial Public Class MailClass

#Region "Mail Enable Disable User"

    ''' <summary>
    ''' Finds the group by sAMAccountName, then looks up the Exchange administrative group whose cn
    ''' equals AdminGroup in the configuration partition. It builds the group's legacyExchangeDN
    ''' from that admin group's legacyExchangeDN plus GroupAlias, and writes it together with
    ''' mailNickName in one commit.
    ''' </summary>
    Public Shared Sub Group_MailEnable(ByVal GName As String, ByVal AdminGroup As String, ByVal GroupAlias As String)

        Try

            'declare variables

            Dim GroupDN As String
            Dim GroupEntry As DirectoryEntry
            Dim VariousGroup As DirectoryEntry
            Dim groupSearcher As DirectorySearcher
            Dim groupSearchResults As SearchResultCollection
            Dim legacyExchangeDN As String
            Dim sAMAccountname As String
            Dim mailnickname As String

            Dim configEntry As DirectoryEntry
            Dim adminDN As String
            Dim configSearcher As DirectorySearcher
            Dim siteSearchResults As SearchResultCollection

            Dim x As Integer

            ' original service request for alert changes - comments added
            Dim searchEntry As DirectoryEntry
            Dim searcher As DirectorySearcher
            Dim sitesResults As SearchResultCollection

            searchEntry = New DirectoryEntry

            searchEntry.Username = Settings.adminLogon
            searchEntry.Password = Settings.adminPassword
            ' The Delegation and Secure flags are combined with Or because AuthenticationTypes is
            ' a flags enumeration; every binding in this file uses the same pair.
            searchEntry.AuthenticationType = AuthenticationTypes.Delegation Or AuthenticationTypes.Secure

            searcher = New DirectorySearcher

            'pass the user the current DirectrEntry object
            searcher.SearchRoot = searchEntry

            ' For GName "Sales(EU)" the filter becomes "(&(objectClass=group)
            ' (sAMAccountName=Sales\28EU\29))", so parentheses in the name cannot end the filter
            ' early.
            searcher.Filter = ("(&(objectClass=group) " + ("(sAMAccountName=" + (EscapeLdapFilterValue(GName) + "))")))

            sitesResults = searcher.FindAll

            ' Only the first match is used, and its Path (an ADsPath) is kept so the group can be
            ' rebound later with credentials. The search objects are disposed on both branches
            ' before the method continues or returns.
            If (sitesResults.Count <> 0) Then
                GroupDN = sitesResults.Item(0).Path
                sitesResults.Dispose()
                searcher.Dispose()
                searchEntry.Dispose()
            Else
                sitesResults.Dispose()
                searcher.Dispose()
                searchEntry.Dispose()
                MsgBox("El grupo no existe")
                Return
            End If

            ' end of original code for alert changes


            configEntry = New DirectoryEntry("LDAP://RootDSE")

            configEntry.Username = Settings.adminLogon
            configEntry.Password = Settings.adminPassword
            configEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            adminDN = "LDAP://" + configEntry.Properties("configurationNamingContext").Value

            VariousGroup = New DirectoryEntry(adminDN)

            configSearcher = New DirectorySearcher(VariousGroup)
            ' The Subtree scope is needed because admin groups sit several levels below the root
            ' of the configuration partition.
            configSearcher.Filter = "(&(objectCategory=msExchAdminGroup))"
            configSearcher.SearchScope = SearchScope.Subtree

            siteSearchResults = configSearcher.FindAll

            If siteSearchResults.Count <> 0 Then

                ' Every admin group is examined and the loop does not stop at a match, so if
                ' several share the cn AdminGroup, the last one in result order supplies
                ' legacyExchangeDN.
                For x = 0 To siteSearchResults.Count - 1

                    ' GetDirectoryEntry binds a fresh entry for each read, so a matching result is
                    ' bound twice: once for cn and once for legacyExchangeDN.
                    If AdminGroup = siteSearchResults.Item(x).GetDirectoryEntry.Properties("cn").Value.ToString Then
                        legacyExchangeDN = siteSearchResults.Item(x).GetDirectoryEntry.Properties("legacyExchangeDN").Value.ToString

                    End If

                Next

            Else
                MsgBox("Error con el Grupo Administrativo")
                Return
            End If

            ' This guard covers admin groups that exist but none of which has the cn AdminGroup.
            ' Once found, the value becomes the prefix of the group's own: prefix
            ' "/o=Org/ou=Admin" with GroupAlias "Sales" gives
            ' "/o=Org/ou=Admin/cn=Recipients/cn=Sales".
            If legacyExchangeDN Is Nothing Then
                MsgBox("Error con el Grupo Administrativo")
                Return
            End If

            'dual authority here
            GroupEntry = New DirectoryEntry(GroupDN)


            ' The group is rebound from the saved path with the admin credentials, because the
            ' search entries were disposed after the lookup.
            GroupEntry.Username = Settings.adminLogon
            GroupEntry.Password = Settings.adminPassword
            GroupEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            sAMAccountname = CType(GroupEntry.Properties("sAMAccountname").Value, String)

            VariousGroup = New DirectoryEntry(mailnickname)

            VariousGroup.Username = Settings.adminLogon
            VariousGroup.Password = Settings.adminPassword
            VariousGroup.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation


            'set the properties
            legacyExchangeDN = legacyExchangeDN + "/cn=Recipients/cn=" + GroupAlias

            'this will tell active directory that this is a mail object
            GroupEntry.Properties("legacyExchangeDN").Value = legacyExchangeDN

            'set the alias that we are going to use
            GroupEntry.Properties("mailNickName").Value = GroupAlias

            'try to commit to the directory
            Try

                ' legacyExchangeDN and mailNickName are sent in a single CommitChanges, so either
                ' both are written or neither is. Only the three listed exception types are
                ' handled here; any other exception goes to the outer handler.
                GroupEntry.CommitChanges()
            Catch ex As UnauthorizedAccessException
                MsgBox("Error al habilitar el correo del nuevo grupo, No tiene permisos para poder hacerlo " + ex.Message)
            Catch ex As ArgumentNullException
                MsgBox("Error al habilitar el correo del nuevo grupo, No se pueden introducir argumentos nulos " + ex.Message)
            Catch ex As FormatException
                MsgBox("Error al habilitar el correo del nuevo grupo, El formato de los datos no es el adecuado " + ex.Message)
            End Try

        Catch ex As Exception
            ' Errors of any type not caught above end here, are written to the console and are
            ' shown to the user.
            Console.WriteLine(ex)
            ' Errors from the searches, the RootDSE read or the binding end up here and are shown
            ' with the full exception text, stack trace included.
            MsgBox("Error al habilitar el correo del grupo : " & ex.ToString)
        End Try

    End Sub

    ' set the group mail disable properties
    Public Shared Sub Group_MailDisable(ByVal GName As String)
        'email could be enabled
        Try
            ' This is the reverse of Group_MailEnable. It finds the group the same way, rebinds it
            ' with admin credentials, removes legacyExchangeDN and mailNickName, and commits. A
            ' group that is not found only gets a message box.
            Dim GroupDN As String
            Dim VariousGroup As DirectoryEntry
            Dim VariousGroupName As String

            ' original service request for alert changes - comments added
            Dim searchEntry As DirectoryEntry
            Dim searcher As DirectorySearcher
            Dim sitesResults As SearchResultCollection

            searchEntry = New DirectoryEntry

            searchEntry.Username = Settings.adminLogon
            searchEntry.Password = Settings.adminPassword
            searchEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            searcher = New DirectorySearcher

            'pass the user the current DirectrEntry object
            searcher.SearchRoot = searchEntry

            ' This filter is the same escaped group filter that Group_MailEnable uses, so both
            ' methods resolve a given GName to the same object.
            searcher.Filter = ("(&(objectClass=group) " + ("(sAMAccountName=" + (EscapeLdapFilterValue(GName) + "))")))

            'get the siteResults
            sitesResults = searcher.FindAll

            If (sitesResults.Count <> 0) Then
                GroupDN = sitesResults.Item(0).Path
                sitesResults.Dispose()
                searcher.Dispose()
                searchEntry.Dispose()
            Else
                sitesResults.Dispose()
                searcher.Dispose()
                searchEntry.Dispose()
                MsgBox("El grupo no existe")
                Return
            End If

            ' end of original code for alert changes

            'dual authority here
            VariousGroup = New DirectoryEntry(GroupDN)

            VariousGroup.Username = Settings.adminLogon
            VariousGroup.Password = Settings.adminPassword
            VariousGroup.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            VariousGroupName = CType(VariousGroup.Properties("sAMAccountname").Value, String)

            'clear the property legacyexxdn will clear ExcannonicalName in AD
            VariousGroup.Properties("legacyExchangeDN").Clear()
            ' Clear on a property collection removes all of its values. Both removals are held
            ' locally and only sent by the single CommitChanges below.
            VariousGroup.Properties("mailNickName").Clear()

            Try

                ' Only the three listed types are handled here; any other exception type reaches
                ' the outer handler.
                VariousGroup.CommitChanges()

            Catch ex As AccessViolationException
                MsgBox("Error al deshabilitar el correo del nuevo grupo, No tiene permisos para poder hacerlo " + ex.Message)
            Catch ex As ArgumentNullException
                MsgBox("Error al deshabilitar el correo del nuevo grupo, No se pueden introducir argumentos nulos " + ex.Message)
            Catch ex As FormatException
                MsgBox("Error al deshabilitar el correo del nuevo grupo, El formato de los datos no es el adecuado " + ex.Message)
            End Try

        Catch ex As Exception
            Console.WriteLine(ex)
            MsgBox("Error al deshabilitar el correo del grupo : " & ex.ToString)
        End Try

    End Sub

    ' check that an address is associated with a user in AD
    Public Shared Function EmailAddressExists(ByVal emailAddress As String) As Boolean

        ' original service request for alert changes - comments added
        Dim searchEntry As DirectoryEntry
        ' Returns True when at least one directory object has a proxyAddresses value equal to
        ' "smtp:" followed by the escaped address. No object class is named in the filter, so
        ' users, groups and contacts all count.
        Dim searcher As DirectorySearcher
        Dim sitesResults As SearchResultCollection

        searchEntry = New DirectoryEntry

        searchEntry.Username = Settings.adminLogon
        searchEntry.Password = Settings.adminPassword
        searchEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        searcher = New DirectorySearcher

        'pass the user the current DirectrEntry object
        searcher.SearchRoot = searchEntry

        'pod acceder con el nombre a las proxyAddresses
        searcher.Filter = ("(&(proxyAddresses=smtp:" + (EscapeLdapFilterValue(emailAddress) + "))"))

        'get the siteResults
        sitesResults = searcher.FindAll

        ' The Finally block still runs after either Return, so the search objects are disposed
        ' whatever the result. An exception from FindAll, which runs before this Try, goes to the
        ' caller with nothing disposed.
        Try
            If (sitesResults.Count > 0) Then

                Return (True)

            Else

                Return (False)

            End If
        Finally
            sitesResults.Dispose()
            searcher.Dispose()
            searchEntry.Dispose()
        End Try

    End Function

    'sending size limit Message arriving from personal email to any of the group members
    'The maximum message sending size arriving at any member of the group can not be higher than the system established
    Public Shared Sub SetSendingMessageSize(ByVal userDN As String, ByVal size As Integer)
        ' Sets submissionContLength on the user whose sAMAccountName is given (despite the
        ' parameter name, it is matched as an account name, not a DN). A size of -1 removes the
        ' stored value; any other value is written as is.
        Dim mailRecipient As DirectoryEntry = New DirectoryEntry
        Dim searchResults As SearchResult = Nothing

        Dim searchRoot As DirectoryEntry = Nothing
        Dim dirSearcher As DirectorySearcher = Nothing
        Try

            searchRoot = New DirectoryEntry

            dirSearcher = New DirectorySearcher(searchRoot)
            ' The search root has no path or credentials, so the search runs under the current
            ' process identity. Only the found entry is rebound with the admin logon.
            dirSearcher.SearchScope = SearchScope.Subtree

            dirSearcher.Filter = "(&(objectClass=user) (sAMAccountName=" + EscapeLdapFilterValue(userDN) + "))"

            ' Loading only this attribute keeps the result small. The write below goes through the
            ' bound entry, not through the result.
            dirSearcher.PropertiesToLoad.Add("submissionContLength")

            ' FindOne returns Nothing when no user matches. GetDirectoryEntry on the next line
            ' then throws, and the outer Catch reports that as a generic error.
            searchResults = dirSearcher.FindOne()

            mailRecipient = searchResults.GetDirectoryEntry

            mailRecipient.Username = Settings.adminLogon
            mailRecipient.Password = Settings.adminPassword
            mailRecipient.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            ' -1 is the sentinel for removing the limit: setting Value to Nothing clears the
            ' attribute. For example, size 10240 stores 10240, while size -1 leaves no value on
            ' the object.
            If (size = -1) Then
                mailRecipient.Properties("submissionContLength").Value = Nothing
            Else
                mailRecipient.Properties("submissionContLength").Value = size
            End If

            ' Only the listed exception types are handled here; any other exception from the
            ' commit falls through to the outer Catch.
            Try

                mailRecipient.CommitChanges()

            Catch ex As AccessViolationException
                MsgBox("No tiene permisos para establecer el tamaño máximo de los mensajes de salida " + ex.Message)
            Catch ex As ArgumentNullException
                MsgBox("El tamaño máximo de los mensajes de salida no puede ser nulo " + ex.Message)
            Catch ex As FormatException
                MsgBox("El formato del tamaño máximo de los mensajes de salida no es válido" + ex.Message)
            Catch ex As ArithmeticException
                MsgBox("El tamaño máximo de los mensajes de salida no es válido " + ex.Message)
            End Try


            Return

        Catch ex As Exception
            MsgBox("Error al modificar el tamaño del mensaje de salida : " & ex.ToString)
        Finally
            ' These are disposed on every path, including the early Return and the error path. If
            ' FindOne failed, mailRecipient is still the entry created at declaration.
            mailRecipient.Dispose()
            searchRoot.Dispose()
            dirSearcher.Dispose()

            searchResults = Nothing

        End Try

    End Sub

    'max incoming message size
    'The maximum sizes of incoming messages that can be received can not be greater than the maximum reception that supports the gateway
    Public Shared Sub SetReceptionMessageSize(ByVal userDN As String, ByVal size As Integer)
        ' Same steps as SetSendingMessageSize, but for delivContLength on a user, the incoming
        ' size limit. -1 again clears the attribute instead of storing a number.
        Dim mailRecipient As DirectoryEntry = New DirectoryEntry
        Dim searchResults As SearchResult = Nothing

        Dim searchRoot As DirectoryEntry = Nothing
        Dim dirSearcher As DirectorySearcher = Nothing


        Try

            searchRoot = New DirectoryEntry

            dirSearcher = New DirectorySearcher(searchRoot)
            dirSearcher.SearchScope = SearchScope.Subtree

            dirSearcher.Filter = "(&(objectClass=user) (sAMAccountName=" + EscapeLdapFilterValue(userDN) + "))"

            ' delivContLength is the only attribute loaded and the only one changed. Other mail
            ' limits on the user are left untouched.
            dirSearcher.PropertiesToLoad.Add("delivContLength")

            searchResults = dirSearcher.FindOne()

            mailRecipient = searchResults.GetDirectoryEntry

            mailRecipient.Username = Settings.adminLogon
            mailRecipient.Password = Settings.adminPassword
            mailRecipient.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            ' For size -1 the attribute is cleared; for example, 20480 is written unchanged. No
            ' other range check is made.
            If (size = -1) Then
                mailRecipient.Properties("delivContLength").Value = Nothing
            Else
                mailRecipient.Properties("delivContLength").Value = size
            End If
            Try
                mailRecipient.CommitChanges()

            Catch ex As AccessViolationException
                MsgBox("No tiene permisos para establecer el tamaño máximo de los mensajes de entrada " + ex.Message)
            Catch ex As ArgumentNullException
                MsgBox("El tamaño máximo de los mensajes de entrada no puede ser nulo " + ex.Message)
            Catch ex As FormatException
                MsgBox("El formato del tamaño máximo de los mensajes de entrada no es válido" + ex.Message)
            Catch ex As ArithmeticException
                MsgBox("El tamaño máximo de los mensajes de entrada no es válido " + ex.Message)
            End Try


            Return

        Catch ex As Exception
            MsgBox("Error al modificar el tamaño del mensaje de entrada : " & ex.ToString)
        Finally
            ' Disposal happens on every path, so a failed lookup still releases the searcher and
            ' the search root.
            mailRecipient.Dispose()
            searchRoot.Dispose()
            dirSearcher.Dispose()

            searchResults = Nothing

        End Try

    End Sub

    ''' <summary>
    ''' Group version of SetReceptionMessageSize. The only difference is objectClass=group in the
    ''' filter, so a user with the same sAMAccountName is never matched.
    ''' </summary>
    Public Shared Sub SetReceptionMessageSizeGroup(ByVal userDN As String, ByVal size As Integer)
        Dim mailGroup As DirectoryEntry = New DirectoryEntry
        Dim searchResults As SearchResult = Nothing

        Dim searchRoot As DirectoryEntry = Nothing
        Dim dirSearcher As DirectorySearcher = Nothing

        Try

            searchRoot = New DirectoryEntry

            dirSearcher = New DirectorySearcher(searchRoot)
            dirSearcher.SearchScope = SearchScope.Subtree

            ' Here userDN holds a group's sAMAccountName; it is escaped the same way as in the
            ' user methods.
            dirSearcher.Filter = "(&(objectClass=group) (sAMAccountName=" + EscapeLdapFilterValue(userDN) + "))"

            dirSearcher.PropertiesToLoad.Add("delivContLength")

            searchResults = dirSearcher.FindOne()

            mailGroup = searchResults.GetDirectoryEntry

            mailGroup.Username = Settings.adminLogon
            mailGroup.Password = Settings.adminPassword
            mailGroup.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            ' -1 clears delivContLength on the group; any other value replaces it.
            If (size = -1) Then
                mailGroup.Properties("delivContLength").Value = Nothing

            Else
                mailGroup.Properties("delivContLength").Value = size
            End If
            Try

                ' Exceptions outside the listed types go to the outer Catch, which shows the full
                ' exception text.
                mailGroup.CommitChanges()
            Catch ex As AccessViolationException
                MsgBox("No tiene permisos para establecer el tamaño máximo de los mensajes de entrada " + ex.Message)
            Catch ex As ArgumentNullException
                MsgBox("El tamaño máximo de los mensajes de entrada no puede ser nulo " + ex.Message)
            Catch ex As FormatException
                MsgBox("El formato del tamaño máximo de los mensajes de entrada no es válido" + ex.Message)
            Catch ex As ArithmeticException
                MsgBox("El tamaño máximo de los mensajes de entrada no es válido " + ex.Message)
            End Try


            Return

        Catch ex As Exception
            MsgBox("Error al modificar el tamaño del mensaje de entrada : " & ex.ToString)
        Finally
            mailGroup.Dispose()
            searchRoot.Dispose()
            dirSearcher.Dispose()

            searchResults = Nothing

        End Try

    End Sub
    'Send Authentication only
    'Only accept emails from emails noted as Senders emails
    Public Shared Sub SetMailRequireAuthToSendTo(ByVal userDN As String, ByVal requireAuth As Boolean)


        ' Writes msExchRequireAuthToSendTo as the given Boolean on the object with the given
        ' sAMAccountName. Per this code's comments, this controls whether the recipient accepts
        ' mail only from authenticated senders.
        Dim mailRecipient As DirectoryEntry = New DirectoryEntry
        Dim searchResults As SearchResult = Nothing

        Dim searchRoot As DirectoryEntry = Nothing
        Dim dirSearcher As DirectorySearcher = Nothing

        Try

            searchRoot = New DirectoryEntry

            dirSearcher = New DirectorySearcher(searchRoot)
            dirSearcher.SearchScope = SearchScope.Subtree

            ' No objectClass is named here, unlike most other filters in this file, so users,
            ' groups or any other class sharing the account name can match. FindOne then takes the
            ' first.
            dirSearcher.Filter = "(&(sAMAccountName=" + EscapeLdapFilterValue(userDN) + "))"

            dirSearcher.PropertiesToLoad.Add("msExchRequireAuthToSendTo")

            searchResults = dirSearcher.FindOne()

            mailRecipient = searchResults.GetDirectoryEntry

            mailRecipient.Username = Settings.adminLogon
            mailRecipient.Password = Settings.adminPassword
            mailRecipient.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            ' The Boolean is assigned directly; both True and False are written as values rather
            ' than the attribute being cleared.
            mailRecipient.Properties("msExchRequireAuthToSendTo").Value = requireAuth

            Try

                mailRecipient.CommitChanges()
            Catch ex As AccessViolationException
                MsgBox("No tiene permisos para establecer recibir mensajes solo de Usuarios Autentificados " + ex.Message)
            Catch ex As ArgumentNullException
                MsgBox("El dato que establece que solo se puedan recibir mensajes de usuarios autentificados no puede ser nulo" + ex.Message)
            Catch ex As FormatException
                MsgBox("El dato que establece que solo se puedan recibir mensajes de usuarios autentificados debe ser un boolean " + ex.Message)
            End Try

            ' This Return exits before the Finally block runs; the Finally still disposes the
            ' entries.
            Return

        Catch ex As Exception
            MsgBox("Error al establecer recibir mensajes solo de Usuarios Autentificados : " & ex.ToString)
        Finally
            mailRecipient.Dispose()
            searchRoot.Dispose()
            dirSearcher.Dispose()

            searchResults = Nothing

        End Try

    End Sub

    ''' <summary>
    ''' Group-only version of SetMailRequireAuthToSendTo. The filter adds objectClass=group.
    ''' </summary>
    Public Shared Sub SetMailRequireAuthToSendToGroup(ByVal userDN As String, ByVal requireAuth As Boolean)

        Dim mailRecipient As DirectoryEntry = New DirectoryEntry
        Dim searchResults As SearchResult = Nothing

        Dim searchRoot As DirectoryEntry = Nothing
        Dim dirSearcher As DirectorySearcher = Nothing

        Try

            searchRoot = New DirectoryEntry

            dirSearcher = New DirectorySearcher(searchRoot)
            dirSearcher.SearchScope = SearchScope.Subtree

            dirSearcher.Filter = "(&(objectClass=group) (sAMAccountName=" + EscapeLdapFilterValue(userDN) + "))"

            dirSearcher.PropertiesToLoad.Add("msExchRequireAuthToSendTo")

            searchResults = dirSearcher.FindOne()

            mailRecipient = searchResults.GetDirectoryEntry

            mailRecipient.Username = Settings.adminLogon
            mailRecipient.Password = Settings.adminPassword
            mailRecipient.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation


            mailRecipient.Properties("msExchRequireAuthToSendTo").Value = requireAuth

            ' Unlike the other setters, the commit has no inner handler, so every commit error
            ' goes straight to the general Catch below.
            mailRecipient.CommitChanges()

            Return

        Catch ex As Exception
            MsgBox("Error al establecer recibir mensajes solo de Usuarios Autentificados : " & ex.ToString)
        Finally
            mailRecipient.Dispose()
            searchRoot.Dispose()
            dirSearcher.Dispose()

            searchResults = Nothing

        End Try

    End Sub


    'Send only from this senders
    'Accept messages only from specific submitters , any submitter not listed will have to be approved.
    Public Shared Sub AddOrigAuth(ByVal userDN As String, ByVal userDN2 As String)

        ' Adds one sender to a user's authOrig list. It resolves the recipient (a user, from
        ' userDN) and the sender (any object class, from userDN2) by sAMAccountName, reads the
        ' existing authOrig values, appends the sender's distinguishedName and writes the whole
        ' list back.
        Dim mailRecipient As DirectoryEntry = New DirectoryEntry
        Dim userEntry As DirectoryEntry = New DirectoryEntry
        Dim searchResults As SearchResult = Nothing

        Dim searchRoot As DirectoryEntry = Nothing
        Dim dirSearcher As DirectorySearcher = Nothing

        Try
            searchRoot = New DirectoryEntry

            dirSearcher = New DirectorySearcher(searchRoot)
            dirSearcher.SearchScope = SearchScope.Subtree

            dirSearcher.Filter = "(&(objectClass=user) (sAMAccountName=" + EscapeLdapFilterValue(userDN) + "))"

            dirSearcher.PropertiesToLoad.Add("authOrig")

            searchResults = dirSearcher.FindOne()

            mailRecipient = searchResults.GetDirectoryEntry

            mailRecipient.Username = Settings.adminLogon
            mailRecipient.Password = Settings.adminPassword
            mailRecipient.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            ' The same searcher is reused with a new filter. The earlier authOrig entry in
            ' PropertiesToLoad stays, so this search loads both attributes.
            dirSearcher.Filter = "(&(sAMAccountName=" + EscapeLdapFilterValue(userDN2) + "))"

            ' The second lookup reads the distinguishedName, because authOrig stores DNs rather
            ' than account names.
            dirSearcher.PropertiesToLoad.Add("distinguishedName")

            searchResults = dirSearcher.FindOne()

            ' The placeholder entry created at declaration is disposed before being replaced, so
            ' only the bound sender entry is left for the Finally to dispose.
            userEntry.Dispose()
            userEntry = searchResults.GetDirectoryEntry

            userEntry.Username = Settings.adminLogon
            userEntry.Password = Settings.adminPassword
            userEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            Dim origs As New List(Of String)()
            ' Each existing value is copied first, because assigning Value replaces the whole
            ' multi-valued attribute. Without this copy, every earlier sender would be lost.
            For Each elem In mailRecipient.Properties("authOrig")
                origs.Add(CType(elem, String))
            Next
            ' The list is not checked for this DN already being present. If the sender has no
            ' distinguishedName value, ToString on Nothing throws and the outer Catch reports it.
            origs.Add(userEntry.Properties("distinguishedName").Value.ToString)
            ' For example, existing values {CN=A,...} plus new CN=B,... are written as the
            ' two-element array {CN=A,..., CN=B,...}.
            mailRecipient.Properties("authOrig").Value = origs.ToArray()

            Try

                mailRecipient.CommitChanges()
            Catch ex As AccessViolationException
                MsgBox("No tiene permisos para añadir el usuario al conjunto de los que se pueden recibir mensajes " + ex.Message)
            Catch ex As FormatException
                MsgBox("El usuario que se quiere añadir al conjunto de los que se pueden recibir mensajes, no tiene el formato adecuado " + ex.Message)
            Catch ex As IndexOutOfRangeException
                MsgBox("El usuario no se puede añadir al conjunto de los que se pueden recibir mensajes, al encontrarse fuera del rango " + ex.Message)
            End Try

            Return

        Catch ex As Exception
            MsgBox("Error al añadir el usuario con permisos de envio a: " & ex.ToString)
        Finally
            mailRecipient.Dispose()
            userEntry.Dispose()
            searchRoot.Dispose()
            dirSearcher.Dispose()

            searchResults = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Escapes the characters that have meaning in an LDAP filter value by replacing each with a
    ''' backslash and its two-digit hex code. For example, "a*(b)" becomes "a\2a\28b\29", so a name
    ''' can neither add a wildcard nor close the filter.
    ''' </summary>
    Private Shared Function EscapeLdapFilterValue(ByVal value As String) As String
        ' Nothing is passed through unchanged, so the calling filter concatenation sees an empty
        ' value rather than an exception here.
        If value Is Nothing Then Return Nothing
        Dim sb As New System.Text.StringBuilder()
        For Each c As Char In value
            Select Case c
                ' The backslash is escaped like the other characters. This is needed because the
                ' inserted escapes themselves begin with a backslash, so a literal one in the
                ' input must not be read as the start of an escape.
                Case "\"c : sb.Append("\5c")
                Case "*"c : sb.Append("\2a")
                Case "("c : sb.Append("\28")
                Case ")"c : sb.Append("\29")
                Case ChrW(0) : sb.Append("\00")
                Case Else : sb.Append(c)
            End Select
        Next
        Return sb.ToString()
    End Function

#End Region

End Class
