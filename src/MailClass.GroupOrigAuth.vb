' Reads and rewrites directory attributes that control who may send to a group, who may send on a
' user's behalf, and where a user's mail is forwarded, all through System.DirectoryServices. The
' group methods find a group by sAMAccountName anywhere under the default domain root.
' GrantSendAs, DenySendAs and SetForwardingAddress instead bind straight to an LDAP path built
' from a distinguished name and search only that object. The writers follow one order: search,
' take the DirectoryEntry, set the admin credentials from Settings, replace the attribute value,
' then CommitChanges. Failures inside the Try are shown in a MsgBox rather than rethrown, and
' entries are disposed in Finally.
Imports System.DirectoryServices

Partial Public Class MailClass

    ''' <summary>
    ''' Removes from the group's authOrig list every entry that contains the DN returned by
    ''' UserClass.GetUserDN for userDN2, then writes the shortened list back.
    ''' </summary>
    Public Shared Sub RemoveOrigAuthGroup(ByVal userDN As String, ByVal userDN2 As String)

        Dim mySearchResultColl As SearchResult
        ' Created up front so the Finally block still has an object to Dispose when the search or
        ' GetDirectoryEntry fails before the real entry is assigned.
        Dim myLDAPConnection As New DirectoryEntry
        Dim mySearcher As DirectorySearcher = Nothing
        Dim directoryObject As DirectoryEntry = Nothing

        Try
            ' With no path the entry binds to the current domain's default root, so the Subtree
            ' search below covers the whole domain.
            directoryObject = New DirectoryEntry()

            mySearcher = New DirectorySearcher(directoryObject)
            mySearcher.SearchScope = DirectoryServices.SearchScope.Subtree
            ' userDN is matched against sAMAccountName here, so callers pass an account name, not
            ' a distinguished name; objectClass=group limits the match to groups.
            mySearcher.Filter = "(&(objectClass=group) (sAMAccountName=" + EscapeLdapFilterValue(userDN) + "))"
            mySearcher.PropertiesToLoad.Add("authOrig")

            ' FindOne returns Nothing when no group matches; the next line then throws
            ' NullReferenceException, which the outer Catch reports.
            mySearchResultColl = mySearcher.FindOne()

            myLDAPConnection = mySearchResultColl.GetDirectoryEntry()
            ' The admin credentials go on the entry that is read and committed; the search itself
            ' runs with the process identity.
            myLDAPConnection.Username = Settings.adminLogon
            myLDAPConnection.Password = Settings.adminPassword
            myLDAPConnection.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation


            Dim lNewList As New List(Of String)

            ' Case-sensitive substring test, so any entry containing the DN is dropped. Example:
            ' entries "CN=A,OU=X" and "CN=B,OU=X" with GetUserDN returning "CN=B,OU=X" leave only
            ' "CN=A,OU=X". GetUserDN is called again for every entry.
            For Each strName As String In myLDAPConnection.Properties("authOrig")
                If Not strName.Contains(UserClass.GetUserDN(userDN2)) Then lNewList.Add(strName)
            Next


            ' The whole attribute is replaced by the rebuilt array; if nothing is left, an empty
            ' array is written.
            myLDAPConnection.Properties("authOrig").Value = lNewList.ToArray


            ' Only these three exception types are handled here; any other type thrown by
            ' CommitChanges, such as a rejected directory write, falls through to the outer Catch.
            Try
                myLDAPConnection.CommitChanges()
            Catch ex As System.AccessViolationException
                MsgBox("No tiene permisos para quitar el usuario al conjunto de los que se pueden recibir mensajes " + ex.Message)
            Catch ex As System.FormatException
                MsgBox("El usuario que se quiere quitar al conjunto de los que se pueden recibir mensajes, no tiene el formato adecuado " + ex.Message)
            Catch ex As System.IndexOutOfRangeException
                MsgBox("El usuario no se puede quitar al conjunto de los que se pueden recibir mensajes, al encontrarse fuera del rango " + ex.Message)
            End Try

        Catch ex As Exception
            MsgBox("Error al añadir el usuario con permisos de envio a: " + ex.ToString)

        Finally

            ' Runs on success and on every handled error.
            myLDAPConnection.Dispose()
            directoryObject.Dispose()
            mySearcher.Dispose()
            mySearchResultColl = Nothing
        End Try

    End Sub


    ''' <summary>
    ''' Adds the distinguished name of the account userDN2 to the unauthOrig list of the group whose
    ''' sAMAccountName is userDN.
    ''' </summary>
    Public Shared Sub AddOrigUnauthGroup(ByVal userDN As String, ByVal userDN2 As String)

        Dim mySearchResultColl As SearchResult
        Dim myLDAPConnection As New DirectoryEntry
        Dim myLDAPConnection2 As New DirectoryEntry
        Dim mySearcher As DirectorySearcher = Nothing
        Dim directoryObject As DirectoryEntry = Nothing

        Try
            directoryObject = New DirectoryEntry()

            mySearcher = New DirectorySearcher(directoryObject)
            mySearcher.SearchScope = DirectoryServices.SearchScope.Subtree
            mySearcher.Filter = "(&(objectClass=group) (sAMAccountName=" + EscapeLdapFilterValue(userDN) + "))"
            mySearcher.PropertiesToLoad.Add("unauthOrig")

            mySearchResultColl = mySearcher.FindOne()

            myLDAPConnection = mySearchResultColl.GetDirectoryEntry()
            myLDAPConnection.Username = Settings.adminLogon
            myLDAPConnection.Password = Settings.adminPassword
            myLDAPConnection.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation


            'Obtenemos el DN del usuario al que le queremos dar permisos de envio

            mySearcher.Filter = "(&(sAMAccountName=" + EscapeLdapFilterValue(userDN2) + "))"
            ' PropertiesToLoad keeps "unauthOrig" from before, so the second search loads both
            ' attributes; the root and Subtree scope are also reused.
            mySearcher.PropertiesToLoad.Add("distinguishedName")

            ' Overwrites the group result; the group's entry was already taken into
            ' myLDAPConnection, so only the user's entry comes from this result.
            mySearchResultColl = mySearcher.FindOne

            ' The filter has no objectClass test, so whatever object holds sAMAccountName userDN2
            ' is used; no match throws here and is reported by the outer Catch.
            myLDAPConnection2 = mySearchResultColl.GetDirectoryEntry
            myLDAPConnection2.Username = Settings.adminLogon
            myLDAPConnection2.Password = Settings.adminPassword
            myLDAPConnection2.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            'Añadimos al usuario a la propiedad de antiguos permisos de envio de mensajes

            Dim lNewList As New List(Of String)

            ' Existing values are copied in their original order before the new one is appended.
            For Each strName As String In myLDAPConnection.Properties("unauthOrig")
                lNewList.Add(strName)
            Next
            ' No duplicate check is made; with entries [A] and a user whose DN is A, the list
            ' becomes [A, A] before the write.
            lNewList.Add(myLDAPConnection2.Properties("distinguishedName").Value.ToString())


            ' Replaces the attribute with old values plus the new DN; CommitChanges below sends it
            ' to the directory.
            myLDAPConnection.Properties("unauthOrig").Value = lNewList.ToArray


            Try
                myLDAPConnection.CommitChanges()
            Catch ex As System.AccessViolationException
                MsgBox("No tiene permisos para añadir el usuario al conjunto de los que no se pueden recibir mensajes " + ex.Message)
            Catch ex As System.FormatException
                MsgBox("El usuario que se quiere añadir al conjunto de los que no se pueden recibir mensajes, no tiene el formato adecuado " + ex.Message)
            Catch ex As System.IndexOutOfRangeException
                MsgBox("El usuario no se puede añadir al conjunto de los que no se pueden recibir mensajes, al encontrarse fuera del rango " + ex.Message)
            End Try

        Catch ex As Exception
            MsgBox("Error al añadir el usuario con permisos de envio a: " + ex.ToString)

        Finally
            myLDAPConnection.Dispose()
            myLDAPConnection2.Dispose()
            directoryObject.Dispose()
            mySearcher.Dispose()
            mySearchResultColl = Nothing
        End Try

    End Sub


    ''' <summary>
    ''' Same steps as AddOrigUnauthGroup but on the group's authOrig list; changes to one usually
    ''' belong in the other too.
    ''' </summary>
    Public Shared Sub AddOrigAuthGroup(ByVal userDN As String, ByVal userDN2 As String)

        Dim mySearchResultColl As SearchResult
        Dim myLDAPConnection As New DirectoryEntry
        Dim myLDAPConnection2 As New DirectoryEntry
        Dim mySearcher As DirectorySearcher = Nothing
        Dim directoryObject As DirectoryEntry = Nothing

        Try
            directoryObject = New DirectoryEntry()

            mySearcher = New DirectorySearcher(directoryObject)
            mySearcher.SearchScope = DirectoryServices.SearchScope.Subtree
            mySearcher.Filter = "(&(objectClass=group) (sAMAccountName=" + EscapeLdapFilterValue(userDN) + "))"
            mySearcher.PropertiesToLoad.Add("authOrig")

            mySearchResultColl = mySearcher.FindOne()

            myLDAPConnection = mySearchResultColl.GetDirectoryEntry()
            myLDAPConnection.Username = Settings.adminLogon
            myLDAPConnection.Password = Settings.adminPassword
            myLDAPConnection.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation


            'Obtenemos el DN del usuario al que le queremos dar permisos de envio

            mySearcher.Filter = "(&(sAMAccountName=" + EscapeLdapFilterValue(userDN2) + "))"
            mySearcher.PropertiesToLoad.Add("distinguishedName")

            mySearchResultColl = mySearcher.FindOne

            myLDAPConnection2 = mySearchResultColl.GetDirectoryEntry
            myLDAPConnection2.Username = Settings.adminLogon
            myLDAPConnection2.Password = Settings.adminPassword
            myLDAPConnection2.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            'Añadimos al usuario a la propiedad de antiguos permisos de envio de mensajes
            Dim lNewList As New List(Of String)

            ' Copies the current authOrig values so the write below keeps them.
            For Each strName As String In myLDAPConnection.Properties("authOrig")
                lNewList.Add(strName)
            Next
            ' Appended without checking whether the DN is already in the list.
            lNewList.Add(myLDAPConnection2.Properties("distinguishedName").Value.ToString())


            myLDAPConnection.Properties("authOrig").Value = lNewList.ToArray


            Try
                myLDAPConnection.CommitChanges()
            Catch ex As System.AccessViolationException
                MsgBox("No tiene permisos para añadir el usuario al conjunto de los que se pueden recibir mensajes " + ex.Message)
            Catch ex As System.FormatException
                MsgBox("El usuario que se quiere añadir al conjunto de los que se pueden recibir mensajes, no tiene el formato adecuado " + ex.Message)
            Catch ex As System.IndexOutOfRangeException
                MsgBox("El usuario no se puede añadir al conjunto de los que se pueden recibir mensajes, al encontrarse fuera del rango " + ex.Message)
            End Try

        Catch ex As Exception
            MsgBox("Error al añadir el usuario con permisos de envio a: " + ex.ToString)

        Finally
            myLDAPConnection.Dispose()
            myLDAPConnection2.Dispose()
            directoryObject.Dispose()
            mySearcher.Dispose()
            mySearchResultColl = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Returns True when any unauthOrig entry of the group named userDN contains, ignoring case,
    ''' the DN returned by UserClass.GetUserDN for userDN2.
    ''' </summary>
    Public Shared Function IsInOrigUnauthGroup(ByVal userDN As String, ByVal userDN2 As String) As Boolean
        Dim mySearchResultColl As SearchResult
        Dim myLDAPConnection As New DirectoryEntry
        Dim mySearcher As DirectorySearcher = Nothing
        Dim directoryObject As DirectoryEntry = Nothing
        Dim bInGroup As Boolean = False

        Try
            directoryObject = New DirectoryEntry()
            mySearcher = New DirectorySearcher(directoryObject)
            mySearcher.SearchScope = DirectoryServices.SearchScope.Subtree
            mySearcher.Filter = "(&(objectClass=group) (sAMAccountName=" + EscapeLdapFilterValue(userDN) + "))"
            mySearcher.PropertiesToLoad.Add("unauthOrig")

            mySearchResultColl = mySearcher.FindOne()

            ' No matching group is treated as not listed rather than as an error.
            If mySearchResultColl Is Nothing Then
                bInGroup = False
            Else
                myLDAPConnection = mySearchResultColl.GetDirectoryEntry()
                myLDAPConnection.Username = Settings.adminLogon
                myLDAPConnection.Password = Settings.adminPassword
                myLDAPConnection.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
                For Each strName As String In myLDAPConnection.Properties("unauthOrig")
                    ' Both sides are upper-cased, so "cn=b,ou=x" matches "CN=B,OU=X"; being a
                    ' substring test, a longer entry that contains the DN matches too. The loop
                    ' does not stop on the first match and calls GetUserDN on every pass.
                    If UCase(strName).Contains(UCase(UserClass.GetUserDN(userDN2))) Then bInGroup = True
                Next
            End If

        Catch ex As Exception
            MsgBox("Error al cambiar el usuario con permisos de envio a: " + ex.ToString)

        Finally
            myLDAPConnection.Dispose()
            directoryObject.Dispose()
            mySearcher.Dispose()
            mySearchResultColl = Nothing
        End Try

        ' After a caught error this is whatever bInGroup held when it was thrown, False unless a
        ' match had already been found.
        Return bInGroup
    End Function

    ''' <summary>
    ''' Same test as IsInOrigUnauthGroup but against the group's authOrig list.
    ''' </summary>
    Public Shared Function IsInOrigAuthGroup(ByVal userDN As String, ByVal userDN2 As String) As Boolean
        Dim mySearchResultColl As SearchResult
        Dim myLDAPConnection As New DirectoryEntry
        Dim mySearcher As DirectorySearcher = Nothing
        Dim directoryObject As DirectoryEntry = Nothing
        Dim bInGroup As Boolean = False

        Try
            directoryObject = New DirectoryEntry()

            mySearcher = New DirectorySearcher(directoryObject)
            mySearcher.SearchScope = DirectoryServices.SearchScope.Subtree
            mySearcher.Filter = "(&(objectClass=group) (sAMAccountName=" + EscapeLdapFilterValue(userDN) + "))"
            mySearcher.PropertiesToLoad.Add("authOrig")

            mySearchResultColl = mySearcher.FindOne()

            If mySearchResultColl Is Nothing Then
                bInGroup = False
            Else
                myLDAPConnection = mySearchResultColl.GetDirectoryEntry()
                myLDAPConnection.Username = Settings.adminLogon
                myLDAPConnection.Password = Settings.adminPassword
                myLDAPConnection.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
                ' Each value is upper-cased and tested for containment, as in IsInOrigUnauthGroup.
                For Each strName As String In myLDAPConnection.Properties("authOrig")
                    If UCase(strName).Contains(UCase(UserClass.GetUserDN(userDN2))) Then bInGroup = True
                Next
            End If

        Catch ex As Exception
            MsgBox("Error al añadir el usuario con permisos de envio a: " + ex.ToString)

        Finally
            myLDAPConnection.Dispose()
            directoryObject.Dispose()
            mySearcher.Dispose()
            mySearchResultColl = Nothing
        End Try

        Return bInGroup

    End Function

    ''' <summary>
    ''' Appends userDN2 to the publicDelegates attribute of the object at distinguished name userDN,
    ''' unless the exact string is already present.
    ''' </summary>
    Public Shared Sub GrantSendAs(ByVal userDN As String, ByVal userDN2 As String)
        Dim mySearchResultColl As SearchResult
        Dim myLDAPConnection As New DirectoryEntry
        Dim mySearcher As DirectorySearcher = Nothing
        Dim directoryObject As DirectoryEntry = Nothing

        Try
            ' Here userDN must be a distinguished name, since it forms the LDAP path directly
            ' rather than going into a search filter.
            directoryObject = New DirectoryEntry("LDAP://" + userDN)

            mySearcher = New DirectorySearcher(directoryObject)
            ' Base scope searches only the bound object; if it is not a person, FindOne returns
            ' Nothing and the next GetDirectoryEntry call fails into the outer Catch.
            mySearcher.SearchScope = DirectoryServices.SearchScope.Base
            mySearcher.Filter = "(objectCategory=person)"
            mySearcher.PropertiesToLoad.Add("publicDelegates")

            mySearchResultColl = mySearcher.FindOne()

            myLDAPConnection = mySearchResultColl.GetDirectoryEntry()
            myLDAPConnection.Username = Settings.adminLogon
            myLDAPConnection.Password = Settings.adminPassword
            myLDAPConnection.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            'para evitar que se dupliquen en la lista
            Dim bInList As Boolean = False
            Dim lNewList As New List(Of String)

            ' Every existing delegate is copied while checking for userDN2. Example: [A, B] with
            ' userDN2 = B stays [A, B]; with userDN2 = C it becomes [A, B, C].
            For Each strName As String In myLDAPConnection.Properties("publicDelegates")
                lNewList.Add(strName)
                If strName = userDN2 Then bInList = True
            Next

            ' userDN2 is stored as given, without any lookup, so it must already be in the form
            ' the attribute holds.
            If Not bInList Then lNewList.Add(userDN2)
            myLDAPConnection.Properties("publicDelegates").Value = lNewList.ToArray


            Try
                myLDAPConnection.CommitChanges()
            Catch ex As System.AccessViolationException
                MsgBox("No se tiene permiso para añadir el usuario con permisos de enviar como él (suplantándole) " + ex.ToString)
            Catch ex As System.ArgumentNullException
                MsgBox("El usuario que se quiere añadir con permisos de enviar como él (suplantándole) no puede ser nulo " + ex.ToString)
            Catch ex As System.FormatException
                MsgBox("El usuario que se quiere añadir con permisos de enviar como él (suplantándole) no tiene un formato válido " + ex.ToString)
            End Try

        Catch ex As Exception
            MsgBox("Error al añadir el usuario al grupo de los que es posible enviar como ellos(suplantarlos): " + ex.ToString)

        Finally
            myLDAPConnection.Dispose()
            directoryObject.Dispose()
            mySearcher.Dispose()
            mySearchResultColl = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Removes from userDN's publicDelegates every value whose distinguished name matches, ignoring
    ''' case, one of the accounts in lNewList; other values are kept.
    ''' </summary>
    Public Shared Sub DenySendAs(ByVal userDN As String, ByVal lNewList As List(Of String))
        Dim mySearchResultColl As SearchResult
        Dim myLDAPConnection As New DirectoryEntry
        Dim mySearcher As DirectorySearcher = Nothing
        Dim directoryObject As DirectoryEntry = Nothing

        Try
            directoryObject = New DirectoryEntry("LDAP://" + userDN)

            mySearcher = New DirectorySearcher(directoryObject)
            mySearcher.SearchScope = DirectoryServices.SearchScope.Base
            mySearcher.Filter = "(objectCategory=person)"
            mySearcher.PropertiesToLoad.Add("publicDelegates")

            mySearchResultColl = mySearcher.FindOne()

            myLDAPConnection = mySearchResultColl.GetDirectoryEntry()
            myLDAPConnection.Username = Settings.adminLogon
            myLDAPConnection.Password = Settings.adminPassword
            myLDAPConnection.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            Dim lFinalList As New List(Of String)
            Dim bInList As Boolean
            Dim i As String

            ' Each delegate is kept unless it equals a resolved DN. Example: delegates [A, B, C]
            ' with lNewList resolving to "b" leaves [A, C]. An empty lNewList keeps every
            ' delegate.
            For Each strName As String In myLDAPConnection.Properties("publicDelegates")
                bInList = True
                For j As Integer = 0 To lNewList.Count - 1
                    ' Each list item is passed to UserClass.GetUserPropertyGN for its
                    ' distinguishedName once per delegate, so the number of lookups is the number
                    ' of delegates times the list size.
                    i = UserClass.GetUserPropertyGN(lNewList(j), "distinguishedName")
                    If UCase(strName) = UCase(i) Then bInList = False
                Next
                If bInList Then lFinalList.Add(strName)
            Next



            myLDAPConnection.Properties("publicDelegates").Value = VariantType.Null
            ' The final assignment replaces the attribute with the kept values; an empty array is
            ' written when all delegates are removed.
            myLDAPConnection.Properties("publicDelegates").Value = lFinalList.ToArray


            Try
                myLDAPConnection.CommitChanges()
            Catch ex As System.AccessViolationException
                MsgBox("No se tiene permiso para quitar el usuario con permisos de enviar como él (suplantándole) " + ex.ToString)
            Catch ex As System.ArgumentNullException
                MsgBox("El usuario que se quiere quitar con permisos de enviar como él (suplantándole) no puede ser nulo " + ex.ToString)
            Catch ex As System.FormatException
                MsgBox("El usuario que se quiere quitar con permisos de enviar como él (suplantándole) no tiene un formato válido " + ex.ToString)
            End Try

        Catch ex As Exception
            MsgBox("Error al eliminar el usuario con permisos de enviar como: " + ex.ToString)

        Finally
            myLDAPConnection.Dispose()
            directoryObject.Dispose()
            mySearcher.Dispose()
            mySearchResultColl = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Sets the altRecipient attribute of the object at distinguished name userDN to userDN2, or
    ''' clears it when userDN2 is empty.
    ''' </summary>
    Public Shared Sub SetForwardingAddress(ByVal userDN As String, ByVal userDN2 As String)

        Dim mySearchResultColl As SearchResult
        Dim myLDAPConnection As New DirectoryEntry
        Dim mySearcher As DirectorySearcher = Nothing
        Dim directoryObject As DirectoryEntry = Nothing

        Try
            ' userDN must be a distinguished name here; a Base search with the person filter
            ' returns only that object.
            directoryObject = New DirectoryEntry("LDAP://" + userDN)

            mySearcher = New DirectorySearcher(directoryObject)
            mySearcher.SearchScope = DirectoryServices.SearchScope.Base
            mySearcher.Filter = "(objectCategory=person)"
            mySearcher.PropertiesToLoad.Add("altRecipient")

            mySearchResultColl = mySearcher.FindOne()

            myLDAPConnection = mySearchResultColl.GetDirectoryEntry()
            myLDAPConnection.Username = Settings.adminLogon
            myLDAPConnection.Password = Settings.adminPassword
            myLDAPConnection.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            ' In Visual Basic a Nothing string compares equal to "", so a null userDN2 also clears
            ' the attribute.
            If userDN2 = "" Then
                myLDAPConnection.Properties("altRecipient").Value = Nothing
            Else
                ' The value is written as given, so callers pass the target's distinguished name.
                myLDAPConnection.Properties("altRecipient").Value = userDN2
            End If
            'esto no puede ser porque en lugar de tener el dn y tener que ir a buscar el objeto profesor, se multiplicara las consultas

            Try
                ' Only access and format errors are handled here; any other exception from the
                ' commit reaches the outer Catch.
                myLDAPConnection.CommitChanges()
            Catch ex As System.AccessViolationException
                MsgBox("No tiene permisos para modificar la redireccion de mensajes " + ex.Message)
            Catch ex As System.FormatException
                MsgBox("El formato de la nueva dirección a establecer para la redirección de mensajes, no es válida " + ex.Message)
            End Try

        Catch ex As Exception
            MsgBox("Error al modificar redireccion de mensajes : " + ex.ToString)

        Finally

            myLDAPConnection.Dispose()
            directoryObject.Dispose()
            mySearcher.Dispose()
            mySearchResultColl = Nothing
        End Try

    End Sub



End Class
