' Manages the mailbox attributes of directory users through System.DirectoryServices and the
' CDOEXM mailbox interface, and checks e-mail address syntax with a regex. Each directory
' operation finds the user by sAMAccountName, or by distinguished name in CreateMailbox, then
' rebinds to the found path with the admin credentials from Settings. User_MailEnable and
' MoveMailbox pick a target store in the configuration naming context: first the server with the
' given cn, then the store with the given cn among that server's stores. They pass that store's
' distinguishedName on. User_MailEnable hands the user DN and store DN to CreateMailbox, and
' staged changes reach the directory only on CommitChanges. Errors caught here are shown in
' message boxes or written to the console.
Imports System.DirectoryServices
Imports System.Text.RegularExpressions

Partial Public Class MailClass
    ''' <summary>
    ''' Returns True when the whole string matches the pattern, so a leading or trailing space makes
    ''' it fail.
    ''' </summary>
    Public Shared Function EmailAddressCheck(ByVal emailAddress As String) As Boolean

        Dim ePattern As String = "^[a-zA-Z][\w\.-]*[a-zA-Z0-9]@[a-zA-Z0-9][\w\.-]*[a-zA-Z0-9]\.[a-zA-Z][a-zA-Z\.]*[a-zA-Z]$"
        ' Regex.Match throws ArgumentNullException when emailAddress is Nothing, so callers must
        ' pass a string.
        Dim m As Match = Regex.Match(emailAddress, ePattern)
        If m.Success Then
            Return True

        Else
            Return False
        End If
    End Function
    'fin de validacion

    'Con esta sub se habilita el correo a un usurio en exchange 
    Public Shared Sub User_MailEnable(ByVal UName As String, ByVal MailboxStoreName As String, ByVal Server As String)
        Dim sPath As String = Nothing
        Dim sstorePath As String = Nothing
        Try
            Dim dirUser As DirectoryEntry = New DirectoryEntry()
            dirUser.Username = Settings.adminLogon
            dirUser.Password = Settings.adminPassword
            dirUser.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            Dim srchUser As DirectorySearcher = New DirectorySearcher()
            srchUser.SearchRoot = dirUser
            ' Only the first hit of this search is used below, so if several users share the
            ' account name, the first one returned wins.
            srchUser.Filter = "(&(objectClass=user) (sAMAccountName=" + EscapeLdapFilterValue(UName) + "))"

            Dim colResultsUser As SearchResultCollection = srchUser.FindAll()
            If (colResultsUser.Count <> 0) Then
                sPath = colResultsUser(0).Path
                ' The collection is disposed once its path has been copied, because
                ' SearchResultCollection holds unmanaged resources.
                colResultsUser.Dispose()
            Else
                colResultsUser.Dispose()
                MsgBox("El usuario no existe")
                Exit Sub
            End If
            'Obtenemos el mailstore

            Dim dirRootDse As DirectoryEntry = New DirectoryEntry("LDAP://RootDSE")
            dirRootDse.Username = Settings.adminLogon
            dirRootDse.Password = Settings.adminPassword
            dirRootDse.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            ' The configuration naming context holds the Exchange server and store objects, so the
            ' server search below is rooted there rather than in the domain.
            Dim sConfigurationNamingContext As String = "LDAP://" + dirRootDse.Properties("configurationNamingContext").Value
            Dim deConfigurationNC As DirectoryEntry = New DirectoryEntry(sConfigurationNamingContext)

            ' Add the query and specify the property values to retrieve. 
            Dim deSearcher As DirectorySearcher = New DirectorySearcher(deConfigurationNC)
            deSearcher.Filter = "(&(objectCategory=msExchExchangeServer))"
            deSearcher.SearchScope = SearchScope.Subtree
            Dim mailCollectionStore As SearchResultCollection = deSearcher.FindAll()
            If (mailCollectionStore.Count <> 0) Then

                ' If several stores share MailboxStoreName, the last one matched leaves its path
                ' in sstorePath.
                For i As Integer = 0 To mailCollectionStore.Count - 1

                    ' The server is chosen by comparing its cn exactly (case-sensitive) with the
                    ' Server argument.
                    If Server = mailCollectionStore(i).GetDirectoryEntry.Properties("cn").Value.ToString Then
                        Dim domainExchange As String = mailCollectionStore(i).GetDirectoryEntry.Properties("distinguishedName").Value.ToString
                        Dim mailStoresCollection As SearchResultCollection = GenericClass.GetMailBoxStores(domainExchange)
                        For Each mailstore As Object In mailStoresCollection
                            If mailstore.GetDirectoryEntry.Properties("cn").Value.ToString = MailboxStoreName Then
                                sstorePath = mailstore.GetDirectoryEntry.path
                            End If
                        Next
                    End If
                Next
            Else
                ' Execution continues after this message. sstorePath stays Nothing, and that is
                ' caught later, but only when the user still needs a mailbox.
                MsgBox("Error con el Mailbox")
            End If

            ' Obtenemos las propiedades del usuario
            Dim dirEntUser As DirectoryEntry
            ' This entry is rebound from the path found in the first search, so its properties are
            ' read with the admin credentials.
            dirEntUser = New DirectoryEntry(sPath)
            dirEntUser.Username = Settings.adminLogon
            dirEntUser.Password = Settings.adminPassword
            dirEntUser.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            Dim sAccountName As String = CType(dirEntUser.Properties("sAMAccountname").Value, String)


            ' A mailbox is created only when msExchMailboxGuid is absent, which this code treats
            ' as the user not having a mailbox yet.
            If dirEntUser.Properties("msExchMailboxGuid").Value Is Nothing Then
                If dirEntUser.Properties("displayName").Value Is Nothing Then
                    ' The account name becomes the display name when none is set. The value is
                    ' only staged here and is written by the CommitChanges call after this If
                    ' block.
                    dirEntUser.Properties("displayName").Add(sAccountName)
                End If

                'primero habilitamos el usuario
                Dim DirMailbox As DirectoryEntry

                ' A missing store path ends the method before any change is committed, so a
                ' display name staged just above is discarded.
                If sstorePath Is Nothing Then
                    MsgBox("Error con el Mailbox")
                    Exit Sub
                End If
                DirMailbox = New DirectoryEntry(sstorePath)
                DirMailbox.Username = Settings.adminLogon
                DirMailbox.Password = Settings.adminPassword
                DirMailbox.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

                ' The store's distinguishedName is what CreateMailbox receives as homeMDB.
                Dim sDatabase As String = CType(DirMailbox.Properties("distinguishedName").Value, String)

                Try
                    ' CreateMailbox binds its own entry for the user and commits the mailbox
                    ' there, so it runs before this method commits its own staged changes.
                    CreateMailbox(CType(dirEntUser.Properties("distinguishedName").Value, String), sDatabase)
                Catch ex As System.AccessViolationException
                    MsgBox("Error al crear el buzón del usuario, no tiene permisos para hacerlo " & ex.Message)
                Catch ex As System.ArgumentNullException
                    MsgBox("Error al crear el buzón del usuario, la dirección del usuario no puede ser nula " & ex.Message)
                Catch ex As System.FormatException
                    MsgBox("Error al crear el buzón del usuario, la dirección del usuario no es válida " & ex.Message)
                End Try
            Else
                MsgBox("El usuario ya tiene mail asignado")
            End If
            Try
                ' This commit writes the changes staged on dirEntUser, such as the display name.
                ' It runs whether or not a mailbox was created above.
                dirEntUser.CommitChanges()
            Catch ex As System.AccessViolationException
                MsgBox("Error al crear el buzón del usuario, no tiene permisos para hacerlo, No tiene permisos para poder hacerlo " & ex.Message)
            Catch ex As System.ArgumentNullException
                MsgBox("Error al crear el buzón del usuario, no tiene permisos para hacerlo, No se pueden introducir argumentos nulos " & ex.Message)
            Catch ex As System.FormatException
                MsgBox("Error al crear el buzón del usuario, no tiene permisos para hacerlo, El formato de los datos no es el adecuado " & ex.Message)
            End Try

        Catch ex As Exception
            ' Any other exception is written to the console and shown to the administrator.
            Console.WriteLine(ex)
            MsgBox(ex.Message & vbCrLf & ex.ToString)
        End Try

    End Sub

    Public Shared Sub ModifyNickName(ByVal User As String, ByVal NicKName As String)
        ' The search root comes from UserClass.GetDirectoryEntry, and the admin credentials are
        ' then set on it before searching.
        Dim dirUser As DirectoryEntry = UserClass.GetDirectoryEntry
        dirUser.Username = Settings.adminLogon
        dirUser.Password = Settings.adminPassword
        dirUser.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim ldapUser As DirectorySearcher = New DirectorySearcher(dirUser)
        ldapUser.Filter = "(&(objectClass=user)(sAMAccountName=" + EscapeLdapFilterValue(User) + "))"
        ldapUser.SearchScope = SearchScope.Subtree

        ' FindOne returns Nothing when no user matches, which leads to the console message at the
        ' end.
        Dim objUser As SearchResult = ldapUser.FindOne()

        Dim dUser As DirectoryEntry
        If Not objUser Is Nothing Then
            ' This entry is bound with the same admin credentials set on dirUser.
            dUser = New DirectoryEntry(objUser.Path)
            dUser.Username = Settings.adminLogon
            dUser.Password = Settings.adminPassword
            dUser.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            ' The nickname changes only for users with a homemdb value, that is, users already
            ' tied to a mailbox store. Other users just get a console message.
            If Not (dUser.Properties("homemdb").Value Is Nothing) Then
                dUser.Properties("mailNickName").Value = NicKName
                Try
                    ' CommitChanges writes only mailNickName, the one property changed on this
                    ' entry.
                    dUser.CommitChanges()
                Catch ex As System.AccessViolationException
                    MsgBox("Error al habilitar el correo y crear el buxón del nuevo usuario, No tiene permisos para poder hacerlo " & ex.Message)
                Catch ex As System.ArgumentNullException
                    MsgBox("Error al habilitar el correo y crear el buxón del nuevo usuario, No se pueden introducir argumentos nulos " & ex.Message)
                Catch ex As System.FormatException
                    MsgBox("Error al habilitar el correo y crear el buxón del nuevo usuario, El formato de los datos no es el adecuado " & ex.Message)
                End Try
            Else
                Console.WriteLine("El usuario introducido no dispone de cuenta de correo")
            End If
        Else
            Console.WriteLine("El usuario introducido no existe")
        End If

    End Sub

    Public Shared Function CreateMailbox(ByVal userDN As String, ByVal homeMDB As String) As Boolean
        Try
            '启用邮箱
            Dim dirEntry As DirectoryEntry = New DirectoryEntry
            dirEntry.Username = Settings.adminLogon
            dirEntry.Password = Settings.adminPassword
            dirEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation


            Dim dirSearch As DirectorySearcher = New DirectorySearcher
            dirSearch.SearchRoot = dirEntry

            ' The distinguished name passed in is used as the lookup key, so it must match the
            ' user's stored DN exactly.
            dirSearch.Filter = "(&(objectClass=user) (distinguishedName=" + EscapeLdapFilterValue(userDN) + "))"
            Dim searchResults As SearchResultCollection = dirSearch.FindAll()
            If searchResults.Count <> 0 Then
                ' Bind to the object to enable its mailbox.
                Dim userEntry As DirectoryEntry = New DirectoryEntry(searchResults.Item(0).Path)
                ' The path has already been copied into userEntry, so the results can be disposed
                ' before any further work.
                searchResults.Dispose()
                userEntry.Username = Settings.adminLogon
                userEntry.Password = Settings.adminPassword
                userEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation


                If Not userEntry Is Nothing Then
                    ' The native ADSI object is cast to the CDOEXM interface. If the cast fails,
                    ' the exception reaches the outer Catch and the function returns False.
                    Dim mailbox As CDOEXM.IMailboxStore = CType(userEntry.NativeObject, CDOEXM.IMailboxStore)


                    ' CreateMailbox only stages the mailbox attributes for homeMDB. They reach the
                    ' directory on the CommitChanges call that follows.
                    mailbox.CreateMailbox(homeMDB)
                    Try
                        userEntry.CommitChanges()
                    Catch ex As System.AccessViolationException
                        MsgBox("Error al crear el buxón del usuario, No tiene permisos para poder hacerlo " & ex.Message)
                    Catch ex As System.ArgumentNullException
                        MsgBox("Error al crear el buxón del usuario, No se pueden introducir argumentos nulos " & ex.Message)
                    Catch ex As System.FormatException
                        MsgBox("Error al crear el buxón del usuario, El formato de los datos no es el adecuado " & ex.Message)
                    End Try
                    ' True is returned after the commit attempt, including when one of the three
                    ' listed exceptions was caught and shown.
                    Return True
                Else
                    Return False
                End If
            Else
                searchResults.Dispose()
                ' After this message the function reaches its end with no Return, so Visual Basic
                ' returns the default value, False.
                MsgBox("El usuario no existe")
            End If
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & ex.ToString)
            Return False
        End Try
    End Function

    Public Shared Function DeleteMailbox(ByVal user As String) As Boolean
        Try
            Dim dirEntry As DirectoryEntry = New DirectoryEntry

            dirEntry.Username = Settings.adminLogon
            dirEntry.Password = Settings.adminPassword
            dirEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            Dim dirSearch As DirectorySearcher = New DirectorySearcher
            dirSearch.SearchRoot = dirEntry

            ' Unlike CreateMailbox, this function finds the user by account name, not by
            ' distinguished name.
            dirSearch.Filter = "(&(objectClass=user) (sAMAccountName=" + EscapeLdapFilterValue(user) + "))"
            Dim searchResults As SearchResultCollection = dirSearch.FindAll()
            If searchResults.Count <> 0 Then
                Dim userEntry As DirectoryEntry = New DirectoryEntry(searchResults.Item(0).Path)
                searchResults.Dispose()

                userEntry.Username = Settings.adminLogon
                userEntry.Password = Settings.adminPassword
                userEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

                If Not userEntry Is Nothing Then

                    Dim mailbox As CDOEXM.IMailboxStore = CType(userEntry.NativeObject, CDOEXM.IMailboxStore)

                    ' DeleteMailbox is staged on the native object and takes effect only when
                    ' CommitChanges succeeds.
                    mailbox.DeleteMailbox()
                    Try
                        userEntry.CommitChanges()
                    Catch ex As System.AccessViolationException
                        MsgBox("Error al eliminar el buxón del usuario, No tiene permisos para poder hacerlo " & ex.Message)
                    Catch ex As System.ArgumentNullException
                        MsgBox("Error al eliminar el buxón del usuario, No se pueden introducir argumentos nulos " & ex.Message)
                    Catch ex As System.FormatException
                        MsgBox("Error al eliminar el buxón del usuario, El formato de los datos no es el adecuado " & ex.Message)
                    End Try
                    ' As in CreateMailbox, True follows the commit attempt even when one of the
                    ' caught exceptions was shown.
                    Return True
                Else
                    Return False
                End If
            Else
                searchResults.Dispose()
                ' Falling through here returns the default False.
                MsgBox("El usuario no existe")
            End If
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & ex.ToString)
            Return False
        End Try
    End Function
    'Usamos el siguiente funcion para mover un usuario de Mailbox store
    Public Shared Function MoveMailbox(ByVal user As String, ByVal MailboxStoreName As String, ByVal Server As String) As Boolean
        Dim sstorePath As String = Nothing
        Try

            'Obtenemos el mailstore
            Dim dirRootDse As DirectoryEntry = New DirectoryEntry("LDAP://RootDSE")
            dirRootDse.Username = Settings.adminLogon
            dirRootDse.Password = Settings.adminPassword
            dirRootDse.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            Dim sConfigurationNamingContext As String = "LDAP://" + dirRootDse.Properties("configurationNamingContext").Value
            Dim deConfigurationNC As DirectoryEntry = New DirectoryEntry(sConfigurationNamingContext)
            ' The configuration context entry gets the admin credentials, so the server search
            ' runs under them.
            deConfigurationNC.Username = Settings.adminLogon
            deConfigurationNC.Password = Settings.adminPassword
            deConfigurationNC.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            ' Add the query and specify the property values to retrieve. 
            Dim deSearcher As DirectorySearcher = New DirectorySearcher(deConfigurationNC)
            deSearcher.Filter = "(&(objectCategory=msExchExchangeServer))"
            deSearcher.SearchScope = SearchScope.Subtree
            ' The collection is typed Object, so Count and the For Each below are late-bound.
            Dim mailCollectionStore As Object = deSearcher.FindAll()
            If (Not mailCollectionStore.Count = 0) Then

                For Each srvr As Object In mailCollectionStore
                    If Server = srvr.GetDirectoryEntry.Properties("cn").Value.ToString Then
                        Dim domainExchange As String = srvr.GetDirectoryEntry.Properties("distinguishedName").Value.ToString
                        Dim mailStoresCollection As SearchResultCollection = GenericClass.GetMailBoxStores(domainExchange)
                        For Each mailstore As Object In mailStoresCollection
                            If mailstore.GetDirectoryEntry.Properties("cn").Value.ToString = MailboxStoreName Then
                                sstorePath = mailstore.GetDirectoryEntry.path
                            End If
                        Next
                    End If
                Next

            Else
                ' An empty server list does not stop execution. sstorePath is still Nothing at the
                ' check below, so the function returns False there.
                MsgBox("Error con el Mailbox")
            End If
            'Obtenemos la nueva DN del Mailstore
            Dim NewDirMB As DirectoryEntry
            ' The function returns False whenever no store matched both the server cn and the
            ' store cn, and the user lookup is then skipped.
            If sstorePath Is Nothing Then
                MsgBox("Error con el Mailbox")
                Return False
            End If
            NewDirMB = New DirectoryEntry(sstorePath)
            NewDirMB.Username = Settings.adminLogon
            NewDirMB.Password = Settings.adminPassword
            NewDirMB.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            ' The target store's distinguishedName is the value that MoveMailbox expects.
            Dim sDatabase As String = CType(NewDirMB.Properties("distinguishedName").Value, String)


            ' Movemos  el buzón a Mailstore
            ' Bind to the service provider.
            Dim dirEntry As DirectoryEntry = New DirectoryEntry
            dirEntry.Username = Settings.adminLogon
            dirEntry.Password = Settings.adminPassword
            dirEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            Dim dirSearch As DirectorySearcher = New DirectorySearcher
            dirSearch.SearchRoot = dirEntry

            dirSearch.Filter = "(&(objectClass=user) (sAMAccountName=" + EscapeLdapFilterValue(user) + "))"
            Dim searchResults As SearchResultCollection = dirSearch.FindAll()
            If searchResults.Count <> 0 Then
                Dim userEntry As DirectoryEntry = New DirectoryEntry(searchResults.Item(0).Path)
                searchResults.Dispose()
                userEntry.Username = Settings.adminLogon
                userEntry.Password = Settings.adminPassword
                userEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

                If Not userEntry Is Nothing Then


                    Dim mailbox As CDOEXM.IMailboxStore = CType(userEntry.NativeObject, CDOEXM.IMailboxStore)
                    Try
                        ' The move and its commit share one Try, so a failure in either one shows
                        ' a message and skips the rest of the block.
                        mailbox.MoveMailbox(sDatabase)
                        userEntry.CommitChanges()
                    Catch ex As System.ArgumentNullException
                        MsgBox("Error al mover el buxón del usuario, No se pueden introducir argumentos nulos " & ex.Message)
                    Catch ex As System.ArgumentException
                        MsgBox("Error al mover el buxón del usuario, El argumento no está dentro del intervalo esperado " & ex.Message)
                    Catch ex As System.AccessViolationException
                        MsgBox("Error al mover el buxón del usuario, No tiene permisos para poder hacerlo " & ex.Message)
                    Catch ex As System.FormatException
                        MsgBox("Error al mover el buxón del usuario, El formato de los datos no es el adecuado " & ex.Message)
                    End Try
                    ' True is returned after the Try, even when one of the listed exceptions was
                    ' caught. Only the outer Catch and the missing-store path return False.
                    Return True
                Else
                    Return False
                End If
            Else
                searchResults.Dispose()
                ' When the user is not found, the function ends with no Return and yields the
                ' default False.
                MsgBox("El usuario no existe")
            End If
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & ex.ToString)
            Return False
        End Try
    End Function


End Class
