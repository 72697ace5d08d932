' Reports whether a user holds a named permission on a directory object by reading the object's
' security descriptor over LDAP and scanning its discretionary ACL. A Spanish permission label is
' turned into an access mask and, for extended rights, an object-type GUID string. Each ACE whose
' trustee matches the user and whose bits overlap that mask sets the allowed or denied flag in a
' four-element result. Lookup failures show a message box and yield all-false flags.
Imports WindowsApplication1.Settings
Imports System
Imports System.DirectoryServices
Imports System.Data
Imports System.Management

Partial Public Class MailClass
    ''' <summary>
    ''' User is resolved to a trustee string through GetTrustee and compared with each ACE's
    ''' trustee; lgUser is appended to the LDAP path after ldapServerName to bind the object whose
    ''' ACL is read.
    ''' </summary>
    Public Shared Function GetAcePermissionNT(User As String, lgUser As String, Permission As String) As Boolean()
        Dim PermissionEnum As Object
        Dim ReadPermissions As Object
        Dim Dacl As Object
        Dim ldapUser As Object
        Dim Ace As Object
        ' Slots are 0 = allowed, 1 = denied, 2 = allowed with AceFlags 18, 3 = denied with
        ' AceFlags 18; several ACEs can set different slots, so allowed and denied may both come
        ' back True.
        Dim result(3) As Boolean
        result(0) = False
        result(1) = False
        result(2) = False
        result(3) = False
        Dim ReadPermissionsList As New List(Of String)
        ' The sentinel "vacio" marks permissions with no object GUID; the ACE loop uses it to pick
        ' the plain-mask branch.
        Dim objecttype As String = "vacio"
        Dim trustee As String
        ' Only "Control total" is matched with Contains, so any label that includes it selects
        ' full control; all other labels must match exactly.
        If Permission.Contains("Control total") Then
            PermissionEnum = 983551
        ElseIf Permission = "Lectura" Then
            PermissionEnum = 131092
        ElseIf Permission = "Escritura" Then
            PermissionEnum = 40
        ElseIf Permission = "Crear todos los objetos hijo" Then
            PermissionEnum = 1
        ElseIf Permission = "Eliminar todos los objetos hijo" Then
            PermissionEnum = 2
        ElseIf Permission = "Añadirse/Eliminarse a sí mismo como miembro" Then
            PermissionEnum = 8
            objecttype = "{BF9679C0-0DE6-11D0-A285-00AA003049E2}"
        ElseIf Permission = "Enviar como" Then
            PermissionEnum = 256
            objecttype = "{AB721A54-1E2F-11D0-9819-00AA0040529B}"
        ElseIf Permission = "Enviar a" Then
            PermissionEnum = 256
            objecttype = "{AB721A55-1E2F-11D0-9819-00AA0040529B}"
        ElseIf Permission = "Leer opciones de teléfono y correo" Then
            PermissionEnum = 16
            objecttype = "{E45795B2-9455-11D1-AEBD-0000F80367C1}"
        ElseIf Permission = "Escribir opciones de teléfono y correo" Then
            PermissionEnum = 32
            objecttype = "{E45795B2-9455-11D1-AEBD-0000F80367C1}"
        End If
        ' Only the listed exception types are caught; each shows a message box and leaves
        ' ReadPermissions as Nothing.
        Try
            ldapUser = GetObject("LDAP://" + ldapServerName + "/" + lgUser)
            ReadPermissions = ldapUser.Get("ntSecurityDescriptor")
        Catch fe As FormatException
            MsgBox("Error de formato al obtener los permisos sobre " + User + fe.Message)
        Catch ae As AccessViolationException
            MsgBox("Error al obtener los permisos, No tienes permisos para acceder a este dato " + ae.Message)
        Catch aore As ArgumentOutOfRangeException
            MsgBox("Error al obtener los permisos,Se ha intentado obtener un dato con un índice fuera de rango en el large integer " + aore.Message)
        Catch oce As OperationCanceledException
            MsgBox("Error al obtener los permisos,Se está intentando obtener un dato involucrado en una operación cancelada en el large integer " + oce.Message)
        Catch ooae As OperationAbortedException
            MsgBox("Error al obtener los permisos,Se está intentando obtener un dato involucrado en una operación abortada en el large integer " + ooae.Message)
        Catch oome As OutOfMemoryException
            MsgBox("Error al obtener los permisos,La memoria está totalmente ocupada " + oome.Message)
        Catch fae As FieldAccessException
            MsgBox("Error al obtener los permisos,  acceder a al ubicación física del dato en el large integer " + fae.Message)
        Catch mfe As MissingFieldException
            MsgBox("Error al obtener los permisos, al acceder a al ubicación física del dato, no existe " + mfe.Message)
        End Try
        ' A failed bind or read ends here with every flag still False.
        If ReadPermissions Is Nothing Then
            Return result
        End If
        Dacl = ReadPermissions.DiscretionaryAcl
        Ace = CreateObject("AccessControlEntry")
        ' The trustee is computed once, outside the loop, and compared by exact string equality
        ' with each ACE.
        trustee = GetTrustee(User)
        For Each Ace In Dacl
            ' ACEs with AceFlags 26 are ignored entirely, even when they belong to the user.
            If Not (Ace.AceFlags = 26) Then
                If Ace.trustee = trustee Then
                    ' An ACE carrying exactly the full-control mask counts for whatever permission
                    ' was asked, because it grants or denies every bit.
                    If Ace.AccessMask = 983551 Then
                        If Ace.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_ALLOWED Then
                            result(0) = True
                            If Ace.AceFlags = 18 Then
                                result(2) = True
                            End If
                        ElseIf Ace.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_DENIED Then
                            result(1) = True
                            If Ace.AceFlags = 18 Then
                                result(3) = True
                            End If
                        End If
                    ElseIf Not (Ace.AccessMask = 4) Then
                        ' This is a bitwise overlap test, so a partial match is enough; for
                        ' "Escritura" (40) an ACE mask of 48 gives 48 And 40 = 32, which is
                        ' nonzero and counts.
                        If Ace.AccessMask And PermissionEnum Then
                            If objecttype = "vacio" Then
                                ' When full control is requested, any mask merely overlapping
                                ' 983551 is rejected here, so only ACEs holding exactly 983551
                                ' (handled above) can set flags.
                                If Not PermissionEnum = 983551 Then
                                    If Ace.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_ALLOWED Then
                                        result(0) = True
                                        If Ace.AceFlags = 18 Then
                                            result(2) = True
                                        End If
                                    ElseIf Ace.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_DENIED Then
                                        result(1) = True
                                        If Ace.AceFlags = 18 Then
                                            result(3) = True
                                        End If
                                    End If
                                End If
                            Else
                                ' With an object GUID in play, plain allowed and denied ACEs still
                                ' count on bit overlap alone, whatever object they target.
                                If Ace.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_ALLOWED Then
                                    result(0) = True
                                    If Ace.AceFlags = 18 Then
                                        result(2) = True
                                    End If
                                ElseIf Ace.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_DENIED Then
                                    result(1) = True
                                    If Ace.AceFlags = 18 Then
                                        result(3) = True
                                    End If
                                ElseIf (Ace.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_ALLOWED_OBJECT And Ace.objectType = objecttype) Then
                                    result(0) = True
                                    If Ace.AceFlags = 18 Then
                                        result(2) = True
                                    End If
                                ElseIf (Ace.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_DENIED_OBJECT And Ace.objectType = objecttype) Then
                                    result(1) = True
                                    If Ace.AceFlags = 18 Then
                                        result(3) = True
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next
        ' The flags accumulate over the whole ACL, so the last matching ACE does not override
        ' earlier ones.
        Return result
    End Function


End Class
