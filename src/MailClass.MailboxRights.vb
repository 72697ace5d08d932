' Reads and edits the access control entries of Active Directory user objects and of their
' Exchange mailbox rights, mostly under the admin logon and password from Settings. Each method
' first finds the object by sAMAccountName with a subtree DirectorySearcher and uses the first
' result's path. RemoveDaclNames strips entries from the mailbox rights and commits the change.
' ShowAccountAces lists entries of the object's own security descriptor in message boxes.
' GetAcePermission reports whether one named mailbox right is allowed or denied to one trustee.
' For the exception types each method catches, the error is shown with MsgBox instead of being
' passed to the caller.
Imports CDOEXM
Imports System.DirectoryServices
Imports System.Management
Imports System.IO

Partial Public Class MailClass

 #Region "Permisos por ACES"
    'permisos eliminar
    Public Shared Sub RemoveDaclNames(ByVal User As String)
        ' Removes from the mailbox rights every ACE whose trustee text does not contain "SELF", so
        ' only entries with that substring survive. A DirectoryEntry with no path binds to the
        ' domain root, so the search covers the whole domain under the admin credentials.
        Dim rootEntry As New DirectoryEntry()
        rootEntry.Username = Settings.adminLogon
        rootEntry.Password = Settings.adminPassword
        rootEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim ds As New DirectorySearcher(rootEntry)
        ' Matches only user objects whose sAMAccountName equals User; just the first result is
        ' used below.
        ds.Filter = "(&(objectClass=user) (sAMAccountName=" + User + "))"
        ds.SearchScope = SearchScope.Subtree
        Dim ace As Object
        Dim adsSecurityDescriptor As ActiveDs.SecurityDescriptor
        Dim adsDacl As ActiveDs.AccessControlList


        Dim resultsPath As SearchResultCollection = ds.FindAll

        Dim DaclNames As New List(Of String)


        ' The path string is read before the collection is disposed on the next line. The new
        ' entry is given the same admin credentials because an entry built from a path alone does
        ' not take them from rootEntry.
        Dim entryDir As New DirectoryEntry((resultsPath(0).Path))
        resultsPath.Dispose()
        entryDir.Username = Settings.adminLogon
        entryDir.Password = Settings.adminPassword
        entryDir.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        ' NativeObject exposes the ADSI object behind the entry. Casting it to IExchangeMailbox
        ' gives access to MailboxRights, a security descriptor separate from the object's
        ' ntSecurityDescriptor.
        Dim exMailbox As CDOEXM.IExchangeMailbox = entryDir.NativeObject
        adsSecurityDescriptor = exMailbox.MailboxRights
        adsDacl = adsSecurityDescriptor.DiscretionaryAcl
        ace = CreateObject("AccessControlEntry")

        ' ACEs are collected first and removed in a second loop, so the DACL is not changed while
        ' it is being enumerated. String Contains is case-sensitive, so a trustee with "self" in
        ' lower case is removed.
        Dim acesToRemove As New List(Of Object)
        For Each ace In adsDacl
            If Not ace.trustee.contains("SELF") Then acesToRemove.Add(ace)
        Next
        For Each ace In acesToRemove
            adsDacl.RemoveAce(ace)
        Next
        ' The edited DACL and descriptor are assigned back explicitly, and the change reaches the
        ' directory only when CommitChanges runs.
        adsSecurityDescriptor.DiscretionaryAcl = adsDacl
        exMailbox.MailboxRights = adsSecurityDescriptor
        ' Only the listed exception types are caught and shown; any other type propagates, but
        ' Finally still disposes both entries and the searcher.
        Try
            entryDir.CommitChanges()
        Catch ex As FormatException
            MsgBox("Error de formato al eliminar los permisos sobre " & User & ex.Message)
        Catch ex As AccessViolationException
            MsgBox("Error al eliminar los permisos, No tienes permisos para acceder a este dato " & ex.Message)
        Catch ex As ArgumentOutOfRangeException
            MsgBox("Error al eliminar los permisos,Se ha intentado obtener un dato con un índice fuera de rango en el large integer " & ex.Message)
        Catch ex As OperationCanceledException
            MsgBox("Error al eliminar los permisos,Se está intentando obtener un dato involucrado en una operación cancelada en el large integer " & ex.Message)
        Catch ex As OperationAbortedException
            MsgBox("Error al eliminar los permisos,Se está intentando obtener un dato involucrado en una operación abortada en el large integer " & ex.Message)
        Catch ex As OutOfMemoryException
            MsgBox("Error al eliminar los permisos,La memoria está totalmente ocupada " & ex.Message)
        Catch ex As FieldAccessException
            MsgBox("Error al eliminar los permisos,  acceder a al ubicación física del dato en el large integer " & ex.Message)
        Catch ex As MissingFieldException
            MsgBox("Error al eliminar los permisos, al acceder a al ubicación física del dato, no existe " & ex.Message)
        Finally
            entryDir.Dispose()
            ds.Dispose()
            rootEntry.Dispose()
        End Try
    End Sub

    ' Muestra las entradas de la DACL cuyo trustee contiene "Account"
    Public Shared Sub ShowAccountAces(ByVal User As String, ByVal lgUser As String)
        ' Searches from the domain root with the admin credentials for any object class whose
        ' sAMAccountName equals lgUser. Each ACE whose trustee contains "Account" is shown in its
        ' own message box with its type, object type, mask, flags and inherited object type.
        Dim entry As DirectoryEntry = New DirectoryEntry
        Dim member As String
        Dim obj As Object
        Dim base As Object
        entry.Username = Settings.adminLogon
        entry.Password = Settings.adminPassword
        entry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        Dim adSearcher As DirectorySearcher = New DirectorySearcher(entry)
        adSearcher.Filter = "(&(sAMAccountName=" + lgUser + "))"
        adSearcher.SearchScope = SearchScope.Subtree
        Dim results As SearchResultCollection = adSearcher.FindAll()
        Dim noCreateFolder As Boolean() = {False, False}
        Dim Dacl As Object
        Dim DaclNames As New List(Of String)

        ' GetObject binds to the first result's path by itself, without the credentials set on
        ' entry. ntSecurityDescriptor is the object's own descriptor, whose DiscretionaryAcl is
        ' enumerated below.
        obj = GetObject(results(0).Path)
        Dim secDes As Object = _
         obj.Get("ntSecurityDescriptor")
        base = secDes.DiscretionaryAcl
        For Each Dacl In base
            If Dacl.trustee.contains("Account") Then MsgBox(Dacl.trustee &
            " type: " & Dacl.AceType & " objectType: " & Dacl.objectType &
            "{4C164200-20C0-11D0-A768-00AA006E0529}" &
            " mask: " & Dacl.AccessMask & " ESTE:aceflag:" & Dacl.AceFlags & " flag:" & Dacl.Flags & " herencia:" & Dacl.InheritedObjectType)
        Next
    End Sub

    ''' <summary>
    ''' Returns four flags for one mailbox right and one trustee. Index 0 means a matching allowing
    ''' ACE was found and index 1 a matching denying one. Indexes 2 and 3 mean the same, but only
    ''' for ACEs whose AceFlags equal 18. Permission names the right in Spanish, User is turned into
    ''' a trustee through GetTrustee, and lgUser selects the user whose mailbox rights are read.
    ''' </summary>
    Public Shared Function GetAcePermission(ByVal User As String, ByVal lgUser As String, ByVal Permission As String) As Boolean()
        Dim entry As DirectoryEntry = New DirectoryEntry
        Dim member As String
        Dim obj As Object
        Dim base As Object
        entry.Username = Settings.adminLogon
        entry.Password = Settings.adminPassword
        entry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        Dim adSearcher As DirectorySearcher = New DirectorySearcher(entry)
        adSearcher.Filter = "(&(objectClass=user) (sAMAccountName=" + lgUser + "))"
        adSearcher.SearchScope = SearchScope.Subtree
        Dim results As SearchResultCollection = adSearcher.FindAll()
        Dim DaclNames As New List(Of String)
        Dim obtenerPermiso As Boolean() = {False, False, False, False}
        Dim maskGetkey As Object
        Dim adsDacl As Object
        Dim trustee As String
        ' The first four values are the single bits 2^16 to 2^19 of the access mask, and the last
        ' two are the low bits 1 and 2. The first case uses Contains while the others need exact
        ' equality. An unmatched string leaves maskGetkey as Nothing, which counts as 0 in the And
        ' tests, so all four flags stay False.
        If Permission.Contains("Borrado de la memoria del buzón") Then
            maskGetkey = 65536
        ElseIf Permission = "Permisos de lectura" Then
            maskGetkey = 131072
        ElseIf Permission = "Permisos de modificación" Then
            maskGetkey = 262144
        ElseIf Permission = "Tomar posesión" Then
            maskGetkey = 524288
        ElseIf Permission = "Acceso total al buzón" Then
            maskGetkey = 1
        ElseIf Permission = "Cuenta externa asociada" Then
            maskGetkey = 2
        End If
        ' Reading MailboxRights inside Try means a caught failure leaves base as Nothing, and the
        ' function then returns four False values.
        obj = GetObject(results(0).Path)
        Try
            base = obj.MailboxRights
        Catch ex As FormatException
            MsgBox("Error de formato al obtener los permisos sobre " & User & ex.Message)
        Catch ex As AccessViolationException
            MsgBox("Error al obtener los permisos, No tienes permisos para acceder a este dato " & ex.Message)
        Catch ex As ArgumentOutOfRangeException
            MsgBox("Error al obtener los permisos,Se ha intentado obtener un dato con un índice fuera de rango en el large integer " & ex.Message)
        Catch ex As OperationCanceledException
            MsgBox("Error al obtener los permisos,Se está intentando obtener un dato involucrado en una operación cancelada en el large integer " & ex.Message)
        Catch ex As OperationAbortedException
            MsgBox("Error al obtener los permisos,Se está intentando obtener un dato involucrado en una operación abortada en el large integer " & ex.Message)
        Catch ex As OutOfMemoryException
            MsgBox("Error al obtener los permisos,La memoria está totalmente ocupada " & ex.Message)
        Catch ex As FieldAccessException
            MsgBox("Error al obtener los permisos,  acceder a al ubicación física del dato en el large integer " & ex.Message)
        Catch ex As MissingFieldException
            MsgBox("Error al obtener los permisos, al acceder a al ubicación física del dato, no existe " & ex.Message)
        End Try
        If base Is Nothing Then Return obtenerPermiso

        adsDacl = base.DiscretionaryAcl
        Dim ace As Object
        ace = CreateObject("AccessControlEntry")
        trustee = GetTrustee(User)
        ' Entries whose AceFlags equal exactly 26 are skipped; any other flag value is still
        ' checked. The trustee must equal GetTrustee's result exactly, not just contain it.
        For Each ace In adsDacl
            If Not ace.AceFlags = 26 Then
                If ace.trustee = trustee Then
                    If ace.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_ALLOWED Then
                        ' The And gives a nonzero integer when the right's bit is set, which VB
                        ' treats as True. Example: AccessMask 131073 (131072 + 1) with maskGetkey
                        ' 131072 gives 131072, so the flag is set; with maskGetkey 2 it gives 0.
                        ' Object and non-object ACE types set the same indexes.
                        If ace.AccessMask And maskGetkey Then
                            obtenerPermiso(0) = True
                            If ace.AceFlags = 18 Then obtenerPermiso(2) = True
                        End If
                    ElseIf ace.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_DENIED Then
                        If ace.AccessMask And maskGetkey Then
                            obtenerPermiso(1) = True
                            If ace.AceFlags = 18 Then obtenerPermiso(3) = True
                        End If
                    ElseIf ace.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_ALLOWED_OBJECT Then
                        If ace.AccessMask And maskGetkey Then
                            obtenerPermiso(0) = True
                            If ace.AceFlags = 18 Then obtenerPermiso(2) = True
                        End If
                    ElseIf ace.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_DENIED_OBJECT Then
                        If ace.AccessMask And maskGetkey Then
                            obtenerPermiso(1) = True
                            If ace.AceFlags = 18 Then obtenerPermiso(3) = True
                        End If
                    End If
                End If
            End If
        Next
        ' Flags build up across all entries, so both the allowed and the denied flag can be True
        ' at once.
        Return obtenerPermiso
    End Function
#End Region

End Class
