' Removes access-control entries that name a given trustee from Active Directory objects, binding
' every time with the shared admin credentials. Two methods find the account by sAMAccountName and
' read a security descriptor: the account's ntSecurityDescriptor or the Exchange mailbox rights.
' They drop each ACE whose trustee equals GetTrustee(User) and write the descriptor back. The
' third method binds to an LDAP path directly and removes only the ACEs that match a permission
' label, an allow/deny type and, for some labels, an object-type GUID. Each method ends with
' CommitChanges and shows permission or constraint failures in a message box instead of throwing
' them.
Imports Microsoft.VisualBasic.PowerPacks
Imports System.IO
Imports Microsoft.Office.Interop
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices
Imports CDO
Partial Public Class MailClass


    ''' <summary>
    ''' Removes every DACL entry on the account's ntSecurityDescriptor whose trustee is User,
    ''' whatever its mask or type. logonU is only the sAMAccountName used to find the account.
    ''' </summary>
    Public Shared Sub RemoveAces(ByVal User As String, ByVal logonU As String)
        ' Created with no path, so the search starts at the default domain root, using the admin
        ' credentials set below.
        Dim dsEntrySearch As New DirectoryServices.DirectoryEntry


        dsEntrySearch.Username = adminLogon
        dsEntrySearch.Password = adminPassword
        dsEntrySearch.AuthenticationType = DirectoryServices.AuthenticationTypes.Secure Or DirectoryServices.AuthenticationTypes.Delegation
        Dim searchobj As New DirectoryServices.DirectorySearcher(dsEntrySearch)
        searchobj.Filter = "(&(sAMAccountName=" + EscapeLdapFilterValue(logonU) + "))"
        ' Subtree scope searches the whole tree under the root, so the account is found at any
        ' depth.
        searchobj.SearchScope = DirectoryServices.SearchScope.Subtree
        Dim userList As DirectoryServices.SearchResultCollection = searchobj.FindAll
        Dim userCN As List(Of String)
        Dim dsEntryUser As DirectoryServices.DirectoryEntry

        userCN = New List(Of String)


        ' Only the first result is used, so the search must return at least one entry, and any
        ' further matches are ignored. A separate entry is opened on that path so the descriptor
        ' can be edited and committed with the admin credentials.
        dsEntryUser = New DirectoryServices.DirectoryEntry(userList.Item(0).Path)
        dsEntryUser.Username = adminLogon
        dsEntryUser.Password = adminPassword
        dsEntryUser.AuthenticationType = DirectoryServices.AuthenticationTypes.Secure Or DirectoryServices.AuthenticationTypes.Delegation


        Dim SDRS As ActiveDs.IADsSecurityDescriptor
        Dim ACL As ActiveDs.AccessControlList
        Dim ACE As Object

        SDRS = dsEntryUser.Properties("ntSecurityDescriptor").Value
        ACL = SDRS.DiscretionaryAcl
        ACE = CreateObject("AccessControlEntry")
        Dim BuscarUser As String
        ' ACEs are matched to this value by plain string equality, so it must be in the same form
        ' that each ACE's Trustee reports.
        BuscarUser = GetTrustee(User)


        ' Removal here ignores access mask, ACE type and object type, so both allow and deny
        ' entries for the trustee go.
        For Each ACE In ACL

            If ACE.trustee = BuscarUser Then
                ACL.RemoveAce(ACE)
            End If
        Next

        ' The edited ACL goes back onto the descriptor and the descriptor back into the property
        ' cache. Nothing reaches the directory until CommitChanges.
        SDRS.DiscretionaryAcl = ACL
        dsEntryUser.Properties("ntSecurityDescriptor").Value = SDRS

        ' Only authorization and constraint failures are caught; they are shown in a message box
        ' and the method returns normally, so callers cannot tell the removal failed. Other
        ' exceptions propagate.
        Try
            dsEntryUser.CommitChanges()
        Catch ex As UnauthorizedAccessException

            MsgBox("No se poseen permisos para quitar permisos al usuario " & User & ex.Message)

        Catch ex As System.Data.ConstraintException

            MsgBox("Error, Al quitar los permisos al usuario " & User & " se viola una restricción " & ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Uses the same search and trustee-wide removal as RemoveAces, but edits the Exchange mailbox
    ''' rights instead of the account's directory DACL.
    ''' </summary>
    Public Shared Sub RemoveAcesMailbox(ByVal User As String, ByVal logonU As String)
        Dim dsEntrySearch As New DirectoryServices.DirectoryEntry


        dsEntrySearch.Username = adminLogon
        dsEntrySearch.Password = adminPassword
        dsEntrySearch.AuthenticationType = DirectoryServices.AuthenticationTypes.Secure Or DirectoryServices.AuthenticationTypes.Delegation
        Dim searchobj As New DirectoryServices.DirectorySearcher(dsEntrySearch)
        searchobj.Filter = "(&(sAMAccountName=" + EscapeLdapFilterValue(logonU) + "))"
        searchobj.SearchScope = DirectoryServices.SearchScope.Subtree
        Dim userList As DirectoryServices.SearchResultCollection = searchobj.FindAll
        Dim userCN As List(Of String)
        Dim dsEntryUser As DirectoryServices.DirectoryEntry

        userCN = New List(Of String)


        dsEntryUser = New DirectoryServices.DirectoryEntry(userList.Item(0).Path)
        dsEntryUser.Username = adminLogon
        dsEntryUser.Password = adminPassword
        dsEntryUser.AuthenticationType = DirectoryServices.AuthenticationTypes.Secure Or DirectoryServices.AuthenticationTypes.Delegation


        Dim SDRS As ActiveDs.SecurityDescriptor
        Dim ACL As ActiveDs.AccessControlList
        Dim ACE As Object
        Dim mail As CDOEXM.IExchangeMailbox

        ' NativeObject exposes the underlying ADSI object, cast here to the CDOEXM mailbox
        ' interface whose MailboxRights descriptor is edited.
        mail = dsEntryUser.NativeObject()
        SDRS = mail.MailboxRights
        ACL = SDRS.DiscretionaryAcl
        ACE = CreateObject("AccessControlEntry")
        Dim BuscarUser As String
        BuscarUser = GetTrustee(User)


        For Each ACE In ACL

            If ACE.trustee = BuscarUser Then
                ACL.RemoveAce(ACE)
            End If
        Next

        SDRS.DiscretionaryAcl = ACL
        ' Assigning MailboxRights and then committing the entry is how the mailbox change is
        ' written. The ntSecurityDescriptor property is not touched in this method.
        mail.MailboxRights = SDRS

        Try
            dsEntryUser.CommitChanges()
        Catch ex As UnauthorizedAccessException

            MsgBox("No se poseen permisos para quitar permisos al usuario " & User & ex.Message)

        Catch ex As System.Data.ConstraintException

            MsgBox("Error, Al quitar los permisos al usuario " & User & " se viola una restricción " & ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Removes only User's ACEs that match a permission label and tipo; any tipo other than "Allow"
    ''' is treated as deny. Permission is mapped to an access mask and, for the named extended or
    ''' property-set labels, to a GUID that the loop compares with ObjectType.
    ''' </summary>
    Public Shared Sub RemoveAceFromDaclUserNT(ByVal User As String, ByVal logonU As String, ByVal Permission As String, tipo As String)
        Dim dsEntryUser As DirectoryServices.DirectoryEntry
        Dim dsEntrySearch As New DirectoryServices.DirectoryEntry
        Dim SDRS As ActiveDs.IADsSecurityDescriptor
        Dim ACL As ActiveDs.AccessControlList
        Dim Ace As Object
        Dim tipoPermiso As Object
        Dim tipoPermisoE As Object
        Dim tipoPermisoN As String
        Dim guid As String
        Dim tmptop As New List(Of String)
        ' This sentinel means no object type applies. It stays "vacio" for the generic labels,
        ' such as Control total, Lectura and Escritura, and then the loop ignores ObjectType.
        tipoPermisoN = "vacio"

        dsEntrySearch.Username = adminLogon
        dsEntrySearch.Password = adminPassword
        dsEntrySearch.AuthenticationType = DirectoryServices.AuthenticationTypes.Secure Or DirectoryServices.AuthenticationTypes.Delegation

        ' This test uses Contains rather than equality, so any label that includes "Control total"
        ' selects this mask. All other labels must match exactly, including the doubled spaces in
        ' the logon and personal-information labels.
        If Permission.Contains("Control total") Then
            tipoPermiso = 983551

        ElseIf Permission = "Lectura" Then
            tipoPermiso = 131092

        ElseIf Permission = "Escritura" Then
            tipoPermiso = 40

        ElseIf Permission = "Crear todos los objetos hijo" Then
            tipoPermiso = 1
        ElseIf Permission = "Eliminar todos los objetos hijo" Then
            tipoPermiso = 2
        ElseIf Permission = "Permiso de autenticarse" Then
            ' The labels from here to "Enviar como" share mask &H100 and differ only in the GUID
            ' chosen below through tipoPermisoN.
            tipoPermiso = &H100
            tipoPermisoN = "auth"
        ElseIf Permission = "cambio Password" Then
            tipoPermiso = &H100
            tipoPermisoN = "cPass"
        ElseIf Permission = "Recibir como" Then
            tipoPermiso = &H100
            tipoPermisoN = "recAs"
        ElseIf Permission = "Reset password" Then
            tipoPermiso = &H100
            tipoPermisoN = "Rpass"
        ElseIf Permission = "Enviar como" Then
            tipoPermiso = &H100
            tipoPermisoN = "sendAs"
        ElseIf Permission = "Lectura de restricciones de la cuenta" Then
            ' Property-set labels come in pairs: the Lectura form uses &H10 and the Escritura form
            ' uses &H20. Both halves of a pair share one tipoPermisoN and therefore one GUID.
            tipoPermiso = &H10
            tipoPermisoN = "rest"
        ElseIf Permission = "Escritura de restricciones de la cuenta" Then
            tipoPermiso = &H20
            tipoPermisoN = "rest"
        ElseIf Permission = "Lectura de información general" Then
            tipoPermiso = &H10
            tipoPermisoN = "geninfo"
        ElseIf Permission = "Escritura de información general" Then
            tipoPermiso = &H20
            tipoPermisoN = "geninfo"
        ElseIf Permission = "Lectura de miembros de grupo" Then
            tipoPermiso = &H10
            tipoPermisoN = "membership"
        ElseIf Permission = "Escritura de miembros de grupo" Then
            tipoPermiso = &H20
            tipoPermisoN = "membership"
        ElseIf Permission = "Lectura de información  de Logon" Then
            tipoPermiso = &H10
            tipoPermisoN = "logon"
        ElseIf Permission = "Escritura de información  de Logon" Then
            tipoPermiso = &H20
            tipoPermisoN = "logon"
        ElseIf Permission = "Lectura de información  personal" Then
            tipoPermiso = &H10
            tipoPermisoN = "pers"
        ElseIf Permission = "Escritura de información  personal" Then
            tipoPermiso = &H20
            tipoPermisoN = "pers"
        ElseIf Permission = "Lectura de opciones de teléfono y correo" Then
            tipoPermiso = &H10
            tipoPermisoN = "phone"
        ElseIf Permission = "Escritura de opciones de teléfono y correo" Then
            tipoPermiso = &H20
            tipoPermisoN = "phone"
        ElseIf Permission = "Lectura de información pública" Then
            tipoPermiso = &H10
            tipoPermisoN = "public"
        ElseIf Permission = "Escritura de información pública" Then
            tipoPermiso = &H20
            tipoPermisoN = "public"
        ElseIf Permission = "Lectura de información de acceso remoto" Then
            tipoPermiso = &H10
            tipoPermisoN = "remote"
        ElseIf Permission = "Escritura de información de acceso remoto" Then
            tipoPermiso = &H20
            tipoPermisoN = "remote"
        ElseIf Permission = "Lectura de información Web" Then
            tipoPermiso = &H10
            tipoPermisoN = "web"
        ElseIf Permission = "Escritura de información Web" Then
            tipoPermiso = &H20
            tipoPermisoN = "web"
        End If


        ' There is no search here: logonU is appended to the server name to form the bind path, so
        ' it must be a path the server accepts, not a bare sAMAccountName.
        dsEntryUser = New DirectoryServices.DirectoryEntry("LDAP://" & ldapServerName & "/" & logonU)
        dsEntryUser.Username = adminLogon
        dsEntryUser.Password = adminPassword
        dsEntryUser.AuthenticationType = DirectoryServices.AuthenticationTypes.Secure Or DirectoryServices.AuthenticationTypes.Delegation

        SDRS = dsEntryUser.Properties("ntSecurityDescriptor").Value
        ACL = SDRS.DiscretionaryAcl
        Ace = CreateObject("AccessControlEntry")

        ' This is the expected ACE type for labels without a GUID: 0 for "Allow" and 1 for
        ' anything else.
        If tipo = "Allow" Then
            tipoPermisoE = 0

        Else
            tipoPermisoE = 1
        End If


        ' Each block below runs only for its own tipoPermisoN. It sets the GUID and replaces the
        ' expected type with 5 for "Allow" or 6 otherwise. For "vacio" no block runs, so the 0/1
        ' type stays.
        If tipoPermisoN = "auth" Then
            guid = "{68B1D179-0D15-4D4F-AB71-46152E79A7BC}"
            If tipo = "Allow" Then

                tipoPermisoE = 5

            Else
                tipoPermisoE = 6

            End If

        End If

        If tipoPermisoN = "cPass" Then
            guid = "{AB721A53-1E2F-11D0-9819-00AA0040529B}"
            If tipo = "Allow" Then
                tipoPermisoE = 5
            Else
                tipoPermisoE = 6
            End If

        End If

        If tipoPermisoN = "recAs" Then
            guid = "{AB721A56-1E2F-11D0-9819-00AA0040529B}"
            If tipo = "Allow" Then

                tipoPermisoE = 5

            Else
                tipoPermisoE = 6

            End If

        End If

        If tipoPermisoN = "Rpass" Then
            guid = "{00299570-246D-11D0-A768-00AA006E0529}"
            If tipo = "Allow" Then

                tipoPermisoE = 5

            Else
                tipoPermisoE = 6

            End If

        End If

        If tipoPermisoN = "sendAs" Then
            guid = "{AB721A54-1E2F-11D0-9819-00AA0040529B}"
            If tipo = "Allow" Then

                tipoPermisoE = 5

            Else
                tipoPermisoE = 6

            End If

        End If

        If tipoPermisoN = "rest" Then
            guid = "{4C164200-20C0-11D0-A768-00AA006E0529}"

            If tipo = "Allow" Then

                tipoPermisoE = 5

            Else
                tipoPermisoE = 6

            End If


        End If


        If tipoPermisoN = "geninfo" Then
            guid = "{59BA2F42-79A2-11D0-9020-00C04FC2D3CF}"

            If tipo = "Allow" Then

                tipoPermisoE = 5

            Else

                tipoPermisoE = 6
            End If

        End If

        If tipoPermisoN = "membership" Then
            guid = "{BC0AC240-79A9-11D0-9020-00C04FC2D4CF}"
            If tipo = "Allow" Then

                tipoPermisoE = 5

            Else

                tipoPermisoE = 6
            End If

        End If

        If tipoPermisoN = "logon" Then
            guid = "{5F202010-79A5-11D0-9020-00C04FC2D4CF}"
            If tipo = "Allow" Then

                tipoPermisoE = 5

            Else

                tipoPermisoE = 6
            End If

        End If

        If tipoPermisoN = "pers" Then
            guid = "{77B5B886-944A-11D1-AEBD-0000F80367C1}"
            If tipo = "Allow" Then

                tipoPermisoE = 5

            Else

                tipoPermisoE = 6
            End If

        End If

        If tipoPermisoN = "phone" Then
            guid = "{E45795B2-9455-11D1-AEBD-0000F80367C1}"
            If tipo = "Allow" Then

                tipoPermisoE = 5

            Else

                tipoPermisoE = 6
            End If

        End If

        If tipoPermisoN = "public" Then
            guid = "{E48D0154-BCF8-11D1-8702-00C04FB96050}"
            If tipo = "Allow" Then

                tipoPermisoE = 5

            Else

                tipoPermisoE = 6
            End If

        End If

        If tipoPermisoN = "remote" Then
            guid = "{037088F8-0AE1-11D2-B422-00A0C968F939}"
            If tipo = "Allow" Then

                tipoPermisoE = 5

            Else

                tipoPermisoE = 6
            End If

        End If

        If tipoPermisoN = "web" Then
            guid = "{E45795B3-9455-11D1-AEBD-0000F80367C1}"
            If tipo = "Allow" Then

                tipoPermisoE = 5

            Else

                tipoPermisoE = 6
            End If

        End If

        Dim BuscarUser As String

        BuscarUser = GetTrustee(User)
        ' Matching has two modes. The full-control mask must equal accessMask exactly, while every
        ' other mask only needs to share a bit with it.
        For Each Ace In ACL

            If Ace.trustee = BuscarUser Then

                If tipoPermiso = 983551 Then
                    If Ace.accessMask = tipoPermiso Then
                        If Ace.AceType = tipoPermisoE Then

                            ACL.RemoveAce(Ace)

                        End If
                    End If
                Else

                    ' And works bitwise on these integers, and any nonzero result counts as true.
                    ' For "Escritura" (40), an entry with mask &H20 gives 32 And 40 = 32 and
                    ' matches, while one with mask &H10 gives 0 and is kept.
                    If Ace.accessMask And tipoPermiso Then
                        If Ace.AceType = tipoPermisoE Then
                            If Not (tipoPermisoN = "vacio") Then
                                ' The entry's ObjectType must equal guid as a string, so braces
                                ' and letter case must match what ObjectType returns. An entry
                                ' with the right mask but another GUID is left in place.
                                If Ace.objectType = guid Then

                                    ACL.RemoveAce(Ace)

                                End If
                            Else

                                ' For generic labels, any entry of the expected type that shares a
                                ' mask bit is removed, whatever object type it carries.
                                ACL.RemoveAce(Ace)

                            End If
                        End If
                    End If
                End If
            End If
        Next

        ' The write-back follows the same order as RemoveAces: ACL onto the descriptor, descriptor
        ' into the property cache, then CommitChanges.
        SDRS.DiscretionaryAcl = ACL

        dsEntryUser.Properties("ntSecurityDescriptor").Value = SDRS

        Try
            dsEntryUser.CommitChanges()
        Catch ex As UnauthorizedAccessException
            ' Unlike the other two methods, these messages omit the user name. Exception types
            ' other than the two caught here propagate to the caller.
            MsgBox("No se poseen permisos para quitar permisos al usuario " & ex.Message)

        Catch ex As System.Data.ConstraintException

            MsgBox("Error, Al quitar el permiso al usuario se viola una restricción " & ex.Message)
        End Try

    End Sub

End Class
