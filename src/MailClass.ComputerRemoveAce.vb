' Shared MailClass routines that read and edit Active Directory security descriptors, binding with
' the adminLogon/adminPassword credentials and secure, delegated authentication.
' RemoveAceFromDaclComputerNT turns a permission label into an access mask and an optional
' object-type GUID, removes the matching ACEs from an object's DACL and commits the change.
' IsAceinDacl and managerCanChangeMembershipList only read: they walk an ACL and return True when
' any entry for the given trustee matches. Entries are matched by comparing each trustee string
' with GetTrustee(User), or with a DOMAIN\name built from a UPN. Errors of the listed exception
' types are shown with MsgBox rather than rethrown.
Imports System.DirectoryServices
Imports System.IO
Imports System.Net.Mail
Imports System.Net
Imports System.Data.OleDb
Imports Outlook = Microsoft.Office.Interop.Outlook
Imports MSScriptControl
Imports System.Management
Imports System.Security.AccessControl
Imports ActiveDs
Imports System.DirectoryServices.Interop
Imports CDOEXM


Partial Public Class MailClass
    ''' <summary>
    ''' Removes from the DACL of the object at logonU every ACE for User that matches the Permission
    ''' label and the tipo ("Allow" or anything else for deny), then writes the descriptor back.
    ''' </summary>
    Public Shared Sub RemoveAceFromDaclComputerNT(ByVal User As String, ByVal logonU As String, ByVal Permission As String, ByVal tipo As String)
        Dim dsEntry As New DirectoryEntry
        dsEntry.Username = adminLogon
        dsEntry.Password = adminPassword
        dsEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        Dim newComputer As DirectoryEntry
        Dim GuidFound As String
        Dim accessMask As Object
        Dim list As New List(Of String)
        ' "vacio" marks that the permission has no object-type GUID; any branch that sets a GUID
        ' switches the method below to object ACE types and GUID matching.
        GuidFound = "vacio"
        ' Labels are compared exactly, including the double space in the two personal-information
        ' labels, so a label with even a one-character difference matches no branch.
        If Permission = "Control total" Then
            accessMask = 983551
        ElseIf Permission = "Lectura" Then
            accessMask = 131092
        ElseIf Permission = "Escritura" Then
            accessMask = 40
        ElseIf Permission = "Crear todos los objetos hijo" Then
            accessMask = 1
        ElseIf Permission = "Eliminar todos los objetos hijo" Then
            accessMask = 2
        ElseIf Permission = "Permiso de autenticarse" Then
            accessMask = 256
            GuidFound = "{68B1D179-0D15-4D4F-AB71-46152E79A7BC}"
        ElseIf Permission = "cambio Password" Then
            accessMask = 256
            GuidFound = "{AB721A53-1E2F-11D0-9819-00AA0040529B}"
        ElseIf Permission = "Recibir como" Then
            accessMask = 256
            GuidFound = "{AB721A56-1E2F-11D0-9819-00AA0040529B}"
        ElseIf Permission = "Reset password" Then
            accessMask = 256
            GuidFound = "{00299570-246D-11D0-A768-00AA006E0529}"
        ElseIf Permission = "Enviar como" Then
            accessMask = 256
            GuidFound = "{AB721A54-1E2F-11D0-9819-00AA0040529B}"
        ElseIf Permission = "Lectura de restricciones de la cuenta" Then
            accessMask = 16
            GuidFound = "{4C164200-20C0-11D0-A768-00AA006E0529}"
        ElseIf Permission = "Escritura de restricciones de la cuenta" Then
            accessMask = 32
            GuidFound = "{4C164200-20C0-11D0-A768-00AA006E0529}"

        ElseIf Permission = "Escritura validada del DNS Host name" Then
            accessMask = 8
            GuidFound = "{72E39547-7B18-11D1-ADEF-00C04FD8D5CD}"
        ElseIf Permission = "Escritura validada del nombre del servicio principal" Then
            accessMask = 8
            GuidFound = "{F3A64788-5306-11D1-A9C5-0000F80367C1}"

        ElseIf Permission = "Lectura de atributos del DNS Host name" Then
            accessMask = 16
            GuidFound = "{72E39547-7B18-11D1-ADEF-00C04FD8D5CD}"
        ElseIf Permission = "Escritura de atributos del DNS Host name" Then
            accessMask = 32
            GuidFound = "{72E39547-7B18-11D1-ADEF-00C04FD8D5CD}"

        ElseIf Permission = "Lectura de información  personal" Then
            accessMask = 16
            GuidFound = "{77B5B886-944A-11D1-AEBD-0000F80367C1}"
        ElseIf Permission = "Escritura de información  personal" Then
            accessMask = 32
            GuidFound = "{77B5B886-944A-11D1-AEBD-0000F80367C1}"

        ElseIf Permission = "Lectura de información pública" Then
            accessMask = 16
            GuidFound = "{E48D0154-BCF8-11D1-8702-00C04FB96050}"
        ElseIf Permission = "Escritura de información pública" Then
            accessMask = 32
            GuidFound = "{E48D0154-BCF8-11D1-8702-00C04FB96050}"

        End If


        ' logonU is appended directly after the server name, so it must be a path the LDAP server
        ' accepts for the target object, such as a distinguished name.
        newComputer = New DirectoryEntry("LDAP://" + ldapServerName + "/" + logonU)

        newComputer.Username = adminLogon
        newComputer.Password = adminPassword
        newComputer.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        ' The descriptor comes from the entry's property cache; the same object is edited in place
        ' and assigned back before committing.
        Dim sd As ActiveDs.IADsSecurityDescriptor = newComputer.Properties("ntSecurityDescriptor").Value
        Dim dacl As ActiveDs.AccessControlList = sd.DiscretionaryAcl
        Dim Ace As Object = CreateObject("AccessControlEntry")
        Dim ObjecTypeG As String
        Dim typeQ As Object
        ' Plain allowed/denied types are used for mask-only permissions, and the object variants
        ' for GUID-scoped ones, because an ACE must match this type to be removed.
        If GuidFound = "vacio" Then
            If tipo = "Allow" Then
                typeQ = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_ALLOWED
            Else
                typeQ = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_DENIED
            End If
        Else
            ObjecTypeG = GuidFound
            If tipo = "Allow" Then
                typeQ = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_ALLOWED_OBJECT
            Else
                typeQ = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_DENIED_OBJECT
            End If
        End If

        Dim trusteeq As String
        trusteeq = GetTrustee(User)
        Dim mascaraCoincide, tipoCoincide As Boolean
        Dim aceSnapshot As New List(Of Object)
        ' The ACEs are copied into a list first so that RemoveAce does not change the collection
        ' while it is being enumerated.
        For Each Ace In dacl
            aceSnapshot.Add(Ace)
        Next
        For Each Ace In aceSnapshot
            If Ace.trustee = trusteeq Then

                ' Full control needs an exact mask match, so an ACE with 983551 plus extra bits is
                ' kept, while every other permission only needs overlapping bits.
                If accessMask = 983551 Then
                    mascaraCoincide = Ace.accessMask = accessMask
                    If mascaraCoincide Then
                        tipoCoincide = Ace.AceType = typeQ
                        If tipoCoincide Then
                            dacl.RemoveAce(Ace)
                        End If
                    End If


                Else

                    ' Bitwise overlap: for "Escritura" (40), an ACE with mask 8 gives 8 And 40 =
                    ' 8, nonzero, so it matches; an ACE with mask 16 gives 0 and is skipped.
                    mascaraCoincide = Ace.accessMask And accessMask
                    If mascaraCoincide Then
                        tipoCoincide = Ace.AceType = typeQ
                        If tipoCoincide Then

                            If GuidFound <> "vacio" Then
                                ' Exact string equality, so the GUID text must match the
                                ' objectType text the ACE reports for the entry to be removed.
                                If Ace.objectType = ObjecTypeG Then
                                    dacl.RemoveAce(Ace)
                                End If
                            Else
                                dacl.RemoveAce(Ace)
                            End If

                        End If
                    End If


                End If

            End If
        Next
        ' Reassigning the DACL and descriptor puts the edited ACL back into the property cache;
        ' nothing reaches the directory until CommitChanges.
        sd.DiscretionaryAcl = dacl
        newComputer.Properties("ntSecurityDescriptor").Value = sd
        ' Only access-denied and constraint errors are caught and reported; any other exception
        ' from the commit propagates to the caller.
        Try
            newComputer.CommitChanges()
        Catch ex As UnauthorizedAccessException
            MsgBox("No se poseen permisos para quitar permisos al equipo " + ex.Message)
        Catch ex As ConstraintException
            MsgBox("Error, Al quitar el permiso al usuario se viola una restricción " + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True if the Exchange mailbox rights ACL of the user whose sAMAccountName is logonU
    ''' holds an ACE for User with overlapping mask bits and the requested allow/deny type.
    ''' </summary>
    Public Shared Function IsAceinDacl(ByVal User As String, ByVal logonU As String, ByVal Permission As String, ByVal tipo As String) As Boolean


        Dim dsEntry As New DirectoryEntry
        dsEntry.Username = adminLogon
        dsEntry.Password = adminPassword
        dsEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        Dim mbxpermissions_prop As ActiveDs.SecurityDescriptor
        Dim mbxacl_dacl As ActiveDs.AccessControlList

        Dim searcher As New DirectorySearcher(dsEntry)
        ' The account name is escaped before being placed in the filter, so special characters in
        ' logonU cannot change the filter's structure.
        searcher.Filter = "(&(objectClass=user) (sAMAccountName=" & EscapeLdapFilterValue(logonU) & "))"
        searcher.SearchScope = DirectoryServices.SearchScope.Subtree

        Dim Results As SearchResultCollection = searcher.FindAll()
        Dim accessMask As Object
        Dim Hay As Boolean = False
        Dim newObject As DirectoryEntry
        Dim newExchange As IExchangeMailbox
        Dim list As New List(Of String)
        ' Contains is used, so Permission only needs to include one of these phrases, and the
        ' first phrase found in this order decides the mask.
        If Permission.Contains("Borrado de la memoria del buzón") Then
            accessMask = 65536

        ElseIf Permission.Contains("Permisos de lectura") Then
            accessMask = 131072

        ElseIf Permission.Contains("Permisos de modificación") Then
            accessMask = 262144

        ElseIf Permission.Contains("Tomar posesión") Then
            accessMask = 524288

        ElseIf Permission.Contains("Acceso total al buzón") Then
            accessMask = 1

        ElseIf Permission.Contains("Cuenta externa asociada") Then
            accessMask = 2

        End If


        ' With no matching account a message is shown and False is returned before any binding is
        ' attempted.
        If Results.Count = 0 Then
            Results.Dispose()
            MsgBox("No se encontró la cuenta " + logonU)
            Return False
        End If
        ' Only the first search result is used; if sAMAccountName matched several objects, the
        ' rest are ignored.
        newObject = New DirectoryEntry(Results(0).Path)
        Results.Dispose()
        Try
            ' NativeObject is cast to the CDOEXM mailbox interface to reach MailboxRights, a
            ' separate security descriptor from the object's ntSecurityDescriptor.
            newExchange = newObject.NativeObject
            mbxpermissions_prop = newExchange.MailboxRights
            mbxacl_dacl = mbxpermissions_prop.DiscretionaryAcl
        Catch ex As FormatException
            MsgBox("Error de formato al obtener los permisos sobre " + User + ex.Message)
        Catch ex As AccessViolationException
            MsgBox("Error al obtener los permisos, No tienes permisos para acceder a este dato " + ex.Message)
        Catch ex As ArgumentOutOfRangeException
            MsgBox("Error al obtener los permisos,Se ha intentado obtener un dato con un índice fuera de rango en el large integer " + ex.Message)
        Catch ex As OperationCanceledException
            MsgBox("Error al obtener los permisos,Se está intentando obtener un dato involucrado en una operación cancelada en el large integer " + ex.Message)
        Catch ex As OperationAbortedException
            MsgBox("Error al obtener los permisos,Se está intentando obtener un dato involucrado en una operación abortada en el large integer " + ex.Message)
        Catch ex As OutOfMemoryException
            MsgBox("Error al obtener los permisos,La memoria está totalmente ocupada " + ex.Message)
        Catch ex As FieldAccessException
            MsgBox("Error al obtener los permisos,  acceder a al ubicación física del dato en el large integer " + ex.Message)
        Catch ex As MissingFieldException
            MsgBox("Error al obtener los permisos, al acceder a al ubicación física del dato, no existe " + ex.Message)
        End Try

        ' If any caught exception occurred above, the ACL is never assigned and the method returns
        ' False.
        If mbxacl_dacl Is Nothing Then
            Return Hay
        End If

        Dim Ace As Object = CreateObject("AccessControlEntry")
        Dim typeQ As Object

        ' Only plain allowed/denied types are compared here, so object-type ACEs never count as a
        ' match.
        If tipo = "Allow" Then
            typeQ = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_ALLOWED

        Else
            typeQ = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_DENIED

        End If

        Dim trusteeq As String
        trusteeq = GetTrustee(User)
        ' The loop does not stop early; any single matching ACE leaves Hay True.
        For Each Ace In mbxacl_dacl
            If Ace.trustee = trusteeq Then

                ' Example: with "Permisos de lectura" (131072), an ACE mask of 196608 gives 196608
                ' And 131072 = 131072, nonzero, so the entry counts.
                If Ace.accessMask And accessMask Then

                    If Ace.AceType = typeQ Then
                        Hay = True
                    End If
                End If
            End If
        Next

        Return Hay

    End Function
    ''' <summary>
    ''' Returns True if the manager's account has an allowed-object ACE on the group that grants
    ''' write-property on the object type with the GUID tested below.
    ''' </summary>
    Public Shared Function managerCanChangeMembershipList(ByVal manager As String, ByVal Group As String) As Boolean
        Dim dsEntry As New DirectoryEntry
        dsEntry.Username = adminLogon
        dsEntry.Password = adminPassword
        dsEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        Dim searcher As New DirectorySearcher(dsEntry)
        searcher.Filter = "(&(objectClass=group) (sAMAccountName=" & EscapeLdapFilterValue(Group) & "))"
        searcher.SearchScope = DirectoryServices.SearchScope.Subtree
        Dim userResultO As SearchResultCollection = searcher.FindAll()
        ' The group is bound through GetObject on its ADsPath so its descriptor can be read with
        ' Get("ntSecurityDescriptor").
        Dim GroupObject As Object = GetObject(userResultO(0).Path)
        userResultO.Dispose()
        Dim securityD As ActiveDs.SecurityDescriptor
        Dim DiscretionaryACl As ActiveDs.AccessControlList
        Dim Hay As Boolean = False
        Dim list As New List(Of String)

        ' The same searcher, still rooted at dsEntry, is reused with a new filter to find the
        ' manager's user object.
        searcher.Filter = "(&(objectClass=user) (sAMAccountName=" & EscapeLdapFilterValue(manager) & "))"
        searcher.SearchScope = DirectoryServices.SearchScope.Subtree
        Dim userResultP As SearchResultCollection = searcher.FindAll()
        Dim userEntryP As DirectoryEntry = New DirectoryEntry(userResultP(0).Path)
        userResultP.Dispose()
        searcher.Dispose()

        Dim Ace As Object
        Try
            securityD = GroupObject.Get("ntSecurityDescriptor")
            DiscretionaryACl = securityD.DiscretionaryAcl
            Ace = CreateObject("AccessControlEntry")
        Catch ex As FormatException
            MsgBox("Error de formato al obtener los permisos sobre " + Group + ex.Message)
        Catch ex As AccessViolationException
            MsgBox("Error al obtener los permisos, No tienes permisos para acceder a este dato " + ex.Message)
        Catch ex As ArgumentOutOfRangeException
            MsgBox("Error al obtener los permisos,Se ha intentado obtener un dato con un índice fuera de rango en el large integer " + ex.Message)
        Catch ex As OperationCanceledException
            MsgBox("Error al obtener los permisos,Se está intentando obtener un dato involucrado en una operación cancelada en el large integer " + ex.Message)
        Catch ex As OperationAbortedException
            MsgBox("Error al obtener los permisos,Se está intentando obtener un dato involucrado en una operación abortada en el large integer " + ex.Message)
        Catch ex As OutOfMemoryException
            MsgBox("Error al obtener los permisos,La memoria está totalmente ocupada " + ex.Message)
        Catch ex As FieldAccessException
            MsgBox("Error al obtener los permisos,  acceder a al ubicación física del dato en el large integer " + ex.Message)
        Catch ex As MissingFieldException
            MsgBox("Error al obtener los permisos, al acceder a al ubicación física del dato, no existe " + ex.Message)
        End Try

        ' If reading the descriptor failed in one of the caught ways, the ACL stays Nothing and
        ' False is returned.
        If DiscretionaryACl Is Nothing Then
            Return Hay
        End If

        Dim userP As String

        ' Without a UPN the trustee name cannot be built, so the method answers False.
        If userEntryP.Properties("userPrincipalName").Value Is Nothing Then
            Return False
        End If
        userP = userEntryP.Properties("userPrincipalName").Value.ToString

        Dim ArrayIt() As String = userP.Split("@")
        Dim ArrayI() As String = ArrayIt(1).Split(".")

        Dim userPD As String = UCase(ArrayI(0)) & "\" & ArrayIt(0)

        For Each Ace In DiscretionaryACl
            If Ace.trustee = userPD Then
                ' All three checks must hold: the write-property bit is set, the ACE is an
                ' allowed-object type, and its objectType equals the GUID string exactly.
                If Ace.accessMask And ActiveDs.ADS_RIGHTS_ENUM.ADS_RIGHT_DS_WRITE_PROP Then

                    If Ace.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_ALLOWED_OBJECT Then
                        'miembros
                        If Ace.objectType = "{BF9679C0-0DE6-11D0-A285-00AA003049E2}" Then
                            Hay = True

                        End If
                    End If
                End If
            End If
        Next
        ' True if at least one ACE for the manager passed every check; otherwise still False.
        Return Hay
    End Function

End Class
