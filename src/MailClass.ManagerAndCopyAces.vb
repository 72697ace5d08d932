Imports System.DirectoryServices

Partial Public Class MailClass

    ''' <summary>
    ''' tipo True grants the manager the entry built below, and False removes matching entries. The
    ''' lookups before the Try run unguarded, so a group or manager with no match makes the (0)
    ''' index throw to the caller.
    ''' </summary>
    Public Shared Sub SetManagerCanChangeMembershipList(ByVal manager As String, ByVal Group As String, ByVal tipo As Boolean)
        ' The search root carries the admin credentials for the searcher only. Each DirectoryEntry
        ' later built from a result path gets its own copy of them, so every new entry below sets
        ' them again.
        Dim de As New DirectoryEntry
        de.Username = adminLogon
        de.Password = adminPassword
        de.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim ds As DirectorySearcher = New DirectorySearcher(de)

        ' One searcher serves both lookups. Its filter is replaced further down, so the group hit
        ' has to be turned into GroupEntry before the manager search runs.
        ds.Filter = "(&(objectClass=group) (sAMAccountName=" & EscapeLdapFilterValue(Group) & "))"
        ds.SearchScope = SearchScope.Subtree

        Dim src_GroupName As SearchResultCollection = ds.FindAll()

        ' Only the first hit is used. If two groups share the sAMAccountName, the others are
        ' ignored.
        Dim GroupEntry As New DirectoryEntry(src_GroupName(0).Path)
        GroupEntry.Username = adminLogon
        GroupEntry.Password = adminPassword
        GroupEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        Dim Visited_DNs As List(Of String)
        Visited_DNs = New List(Of String)

        ds.Filter = "(&(objectClass=user) (sAMAccountName=" & EscapeLdapFilterValue(manager) & "))"
        ds.SearchScope = SearchScope.Subtree

        Dim src_Dn As SearchResultCollection = ds.FindAll()
        ' The manager entry is read only for its userPrincipalName, which becomes the trustee name
        ' on the group's ACL.
        Dim managerEntry As New DirectoryEntry(src_Dn(0).Path)
        managerEntry.Username = adminLogon
        managerEntry.Password = adminPassword
        managerEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Try
            ' The descriptor comes from the property cache as an ADSI object. Changes to it stay
            ' in memory until it is stored back and committed.
            Dim sd As ActiveDs.IADsSecurityDescriptor = GroupEntry.Properties("ntSecurityDescriptor").Value
            Dim DACL As ActiveDs.AccessControlList = sd.DiscretionaryAcl
            Dim Ace As Object = CreateObject("AccessControlEntry")
            Dim Array2() As String
            Dim Dominio() As String
            Dim UPN = managerEntry.Properties("userPrincipalName").Value.ToString
            Array2 = UPN.Split("@"c)
            Dominio = (Array2(1).Split("."c))
            Dim DistinguishedName As String
            ' The domain part comes from the UPN suffix, while GetTrustee takes it from
            ' userDomain. Removal compares this string exactly with Ace.trustee, so the two must
            ' give the same form.
            DistinguishedName = UCase(Dominio(0)) & "\" & Array2(0)
            If tipo = False Then
                ' Only entries equal to what the grant branch writes are removed: same trustee,
                ' mask bit 32, AceType 5 and the same objectType. The manager's other entries on
                ' the group are left in place.
                Dim toRemove As New List(Of Object)
                ' The CreateObject value in Ace is replaced by the loop variable. Matches are
                ' collected first and removed after the loop, so the ACL is not changed while it
                ' is being enumerated.
                For Each Ace In DACL
                    If Ace.trustee = DistinguishedName Then
                        ' This is a bit test, not equality. An entry whose mask also holds other
                        ' rights, such as 48 (read plus write property), still matches because 48
                        ' And 32 is 32.
                        If Ace.accessMask And ActiveDs.ADS_RIGHTS_ENUM.ADS_RIGHT_DS_WRITE_PROP Then
                            If Ace.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_ALLOWED_OBJECT Then
                                ' This is a plain string comparison, so braces and letter case
                                ' have to match the text the grant branch writes.
                                If Ace.objectType = "{BF9679C0-0DE6-11D0-A285-00AA003049E2}" Then
                                    toRemove.Add(Ace)
                                End If
                            End If
                        End If
                    End If
                Next
                For Each Ace In toRemove
                    DACL.RemoveAce(Ace)
                Next
            ElseIf tipo = True Then
                ' The new entry is an allow-object ACE. It is limited to the GUID below by the
                ' object-type-present flag, so it grants write-property only for that attribute.
                Ace.trustee = DistinguishedName
                Ace.accessMask = ActiveDs.ADS_RIGHTS_ENUM.ADS_RIGHT_DS_WRITE_PROP
                Ace.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_ALLOWED_OBJECT
                Ace.objectType = "{BF9679C0-0DE6-11D0-A285-00AA003049E2}"
                Ace.Flags = ActiveDs.ADS_FLAGTYPE_ENUM.ADS_FLAG_OBJECT_TYPE_PRESENT
                ' Nothing checks for an equal entry already in the DACL before the new one is
                ' added.
                DACL.AddAce(Ace)
            End If

            ' The edited ACL reaches the directory only after the descriptor is stored back in the
            ' property and committed.
            sd.DiscretionaryAcl = DACL
            ' Assigning the descriptor back to the property marks it as changed. Without this
            ' step, CommitChanges has nothing to write.
            GroupEntry.Properties("ntSecurityDescriptor").Value = sd
            GroupEntry.CommitChanges()

        Catch ex As FormatException
            MsgBox("Error de formato al añadir los permisos al administrador sobre " & Group & ex.Message)
        Catch ex As UnauthorizedAccessException
            MsgBox("Error al añadir los permisos al administrador, No tienes permisos para acceder a este dato " & ex.Message)
        Catch ex As ArgumentOutOfRangeException
            MsgBox("Error al añadir los permisos al administrador,Se ha intentado obtener un dato con un índice fuera de rango en el large integer " & ex.Message)
        Catch ex As OperationCanceledException
            MsgBox("Error al añadir los permisos al administrador,Se está intentando obtener un dato involucrado en una operación cancelada en el large integer " & ex.Message)
        Catch ex As OperationAbortedException
            MsgBox("Error al añadir los permisos al administrador,Se está intentando obtener un dato involucrado en una operación abortada en el large integer " & ex.Message)
        Catch ex As OutOfMemoryException
            MsgBox("Error al añadir los permisos al administrador,La memoria está totalmente ocupada " & ex.Message)
        Catch ex As FieldAccessException
            MsgBox("Error al añadir los permisos al administrador,  acceder a al ubicación física del dato en el large integer " & ex.Message)
        Catch ex As MissingFieldException
            MsgBox("Error al añadir los permisos al administrador, al acceder a al ubicación física del dato, no existe " & ex.Message)
        Finally
            ' The Finally block runs for caught and uncaught exceptions that start inside the Try.
            ' A failure in the lookups above the Try leaves these objects undisposed.
            managerEntry.Dispose()
            src_Dn.Dispose()
            GroupEntry.Dispose()
            src_GroupName.Dispose()
            ds.Dispose()
            de.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' The search runs before the well-known names are checked, so it queries the directory even
    ''' for SELF or SYSTEM. Those names map to "NT AUTHORITY\name", and "Everyone" or a name with no
    ''' match comes back unchanged.
    ''' </summary>
    Public Shared Function GetTrustee(ByVal User As String) As String
        Dim entry As DirectoryEntry = New DirectoryEntry
        entry.Username = adminLogon
        entry.Password = adminPassword
        entry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        ' The searcher binds through the admin root. The search below runs for every input,
        ' including the well-known names that never use its result.
        Dim mySearcher As New DirectorySearcher(entry)
        ' The filter has no objectClass, so any object type can match and the first result is
        ' used.
        mySearcher.Filter = "(&(sAMAccountName=" & EscapeLdapFilterValue(User) & "))"
        ' Subtree scope from the default naming context lets an account anywhere in the domain
        ' match.
        mySearcher.SearchScope = SearchScope.Subtree
        Dim mysearchResultColl As SearchResultCollection
        ' Obtener searchResult.
        mysearchResultColl = mySearcher.FindAll()
        Dim searchEntry As DirectoryEntry
        Dim resp As String
        ' These are exact string comparisons, so "self" or "Self" falls through to the directory
        ' lookup.
        If User = "SELF" Then
            resp = "NT AUTHORITY\SELF"
        ElseIf User = "Authenticated Users" Then
            resp = "NT AUTHORITY\Authenticated Users"
        ElseIf User = "SYSTEM" Then
            resp = "NT AUTHORITY\SYSTEM"
        ElseIf User = "ENTERPRISE DOMAIN CONTROLLERS" Then
            resp = "NT AUTHORITY\ENTERPRISE DOMAIN CONTROLLERS"
        ElseIf User = "Everyone" Then
            resp = User
        Else
            ' With no match the bare name comes back, for example "jdoe" rather than
            ' "DOMAIN\jdoe". A caller comparing it with ACE trustees will then find no matches.
            If mysearchResultColl.Count = 0 Then
                resp = User
            Else
                ' A matched account is prefixed with the upper-cased userDomain. For example,
                ' "jdoe" with userDomain "corp" gives "CORP\jdoe".
                searchEntry = New DirectoryEntry(mysearchResultColl(0).Path)
                searchEntry.Username = adminLogon
                searchEntry.Password = adminPassword
                searchEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

                ' If one of the caught exceptions fires, resp is never assigned and the function
                ' returns Nothing.
                Try
                    ' Contains is case-sensitive and matches "Builtin" anywhere in the DN.
                    If Not searchEntry.Properties("distinguishedName").Value.ToString.Contains("Builtin") Then
                        resp = UCase(userDomain) & "\" & User
                    Else
                        resp = "BUILTIN" & "\" & User
                    End If
                Catch ex As FormatException
                    MsgBox("Error de formato al obtener la dirección de " & User & ex.Message)
                Catch ex As AccessViolationException
                    MsgBox("Error al obtener la dirección, No tienes permisos para acceder a este dato " & ex.Message)
                Catch ex As ArgumentOutOfRangeException
                    MsgBox("Error al obtener la dirección,Se ha intentado obtener un dato con un índice fuera de rango en el large integer " & ex.Message)
                Catch ex As OperationCanceledException
                    MsgBox("Error al obtener la dirección,Se está intentando obtener un dato involucrado en una operación cancelada en el large integer " & ex.Message)
                Catch ex As OperationAbortedException
                    MsgBox("Error al obtener la dirección,Se está intentando obtener un dato involucrado en una operación abortada en el large integer " & ex.Message)
                Catch ex As OutOfMemoryException
                    MsgBox("Error al obtener la dirección,La memoria está totalmente ocupada " & ex.Message)
                Catch ex As FieldAccessException
                    MsgBox("Error al obtener la dirección,  acceder a al ubicación física del dato en el large integer " & ex.Message)
                Catch ex As MissingFieldException
                    MsgBox("Error al obtener la dirección, al acceder a al ubicación física del dato, no existe " & ex.Message)
                Finally
                    ' Only searchEntry is disposed here. The search objects are released below, on
                    ' the normal path only.
                    searchEntry.Dispose()
                End Try
            End If
        End If
        ' An exception that is not caught above skips these three Dispose calls.
        mysearchResultColl.Dispose()
        mySearcher.Dispose()
        entry.Dispose()
        Return resp

    End Function
    ''' <summary>
    ''' The whole DACL of User replaces the DACL of CopyUser; entries are not merged. Only
    ''' CommitChanges is guarded, so a failed lookup throws to the caller.
    ''' </summary>
    Public Shared Sub CopyAces(ByVal User As String, ByVal CopyUser As String)

        ' deGroup serves only as the search root for both lookups. Neither lookup filters on
        ' objectClass, so the first object of any class with that sAMAccountName is used.
        Dim deGroup As New DirectoryEntry
        Dim deUser As DirectoryEntry
        Dim DACL As ActiveDs.AccessControlList
        deGroup.Username = adminLogon
        deGroup.Password = adminPassword
        deGroup.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        ' Create Searcher object
        Dim mySearcher As New DirectorySearcher(deGroup)

        ' Set SearchScope To Subtree
        mySearcher.Filter = "(&(sAMAccountName=" & EscapeLdapFilterValue(User) & "))"
        mySearcher.SearchScope = SearchScope.Subtree

        Dim searchResultColl As SearchResultCollection

        searchResultColl = mySearcher.FindAll()
        ' The source object is bound with admin credentials only to read its descriptor. Nothing
        ' is committed on it.
        deUser = New DirectoryEntry(searchResultColl(0).Path)
        deUser.Username = adminLogon
        deUser.Password = adminPassword
        deUser.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim sdUser As ActiveDs.IADsSecurityDescriptor
        ' The source descriptor is read in full, but only its DACL is used.
        sdUser = deUser.Properties("ntSecurityDescriptor").Value
        DACL = sdUser.DiscretionaryAcl

        ' Set SearchScope To Subtree
        mySearcher.Filter = "(&(sAMAccountName=" & EscapeLdapFilterValue(CopyUser) & "))"
        mySearcher.SearchScope = SearchScope.Subtree

        Dim searchResultColl2 As SearchResultCollection
        searchResultColl2 = mySearcher.FindAll()

        Dim de As New DirectoryEntry(searchResultColl2(0).Path)

        de.Username = adminLogon
        de.Password = adminPassword
        de.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim sd As ActiveDs.IADsSecurityDescriptor
        ' The target's own descriptor is kept, so its owner, group and SACL stay as they were, and
        ' only the DACL is replaced.
        sd = de.Properties("ntSecurityDescriptor").Value
        ' The source DACL object is taken from User's descriptor and assigned to CopyUser's
        ' descriptor.
        sd.DiscretionaryAcl = DACL
        de.Properties("ntSecurityDescriptor").Value = sd
        Try
            ' Only this write is guarded. UnauthorizedAccessException and ConstraintException are
            ' shown to the operator, and anything else propagates after the Finally disposes the
            ' objects.
            de.CommitChanges()
        Catch ex As UnauthorizedAccessException
            MsgBox("No se poseen permisos para quitar permisos al usuario " & User & ex.Message)
        Catch ex As ConstraintException

            MsgBox("Error, Al quitar los permisos al usuario " & User & " se viola una restricción " & ex.Message)
        Finally
            ' Disposal runs in reverse order of creation and covers both result collections and
            ' the searcher root.
            de.Dispose()
            searchResultColl2.Dispose()
            deUser.Dispose()
            searchResultColl.Dispose()
            mySearcher.Dispose()
            deGroup.Dispose()
        End Try
    End Sub

End Class
