' Reads and edits directory access-control entries over ADSI, using the administrator credentials
' from application settings on every bind. GetAcePermissionComputerNT looks up an object by path,
' walks its ntSecurityDescriptor DACL and reports whether a trustee holds allow or deny entries
' that match a named permission. AddAceToDacl finds a user by sAMAccountName, adds one allow or
' deny entry to that user's mailbox rights descriptor and commits it. Both methods turn a display
' label into an access mask, so the label strings passed in must match the Case and If texts
' exactly.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Management
Imports System.Net.Mail
Imports System.Net
Imports System.DirectoryServices


Partial Public Class MailClass
    ''' <summary>
    ''' Returns four flags: index 0 is set by a matching allow entry, 1 by a matching deny entry, 2
    ''' when that allow entry's AceFlags equals 18, and 3 when that deny entry's AceFlags equals 18;
    ''' lgUser is appended to the server name to form the LDAP path.
    ''' </summary>
    Public Shared Function GetAcePermissionComputerNT(ByVal User As String, ByVal lgUser As String, ByVal Permission As String) As Boolean()
        Dim e As DirectoryEntry
        e = New DirectoryEntry
        e.Username = WindowsApplication1.Settings.adminLogon
        e.Password = WindowsApplication1.Settings.adminPassword
        e.AuthenticationType = System.DirectoryServices.AuthenticationTypes.Secure Or System.DirectoryServices.AuthenticationTypes.Delegation
        ' All flags start False, so the same all-False array comes back when the descriptor cannot
        ' be read or no entry matches.
        Dim HAVEACE(3) As Boolean
        HAVEACE(0) = False
        HAVEACE(1) = False
        HAVEACE(2) = False
        HAVEACE(3) = False
        Dim ListUsuariosPermisos As List(Of String)
        ListUsuariosPermisos = New List(Of String)
        ' "vacio" is the marker for a plain permission; any other value is compared against an
        ' entry's objectType.
        Dim guidobject As String = "vacio"
        Dim PermisoMask As Object
        ' Maps the label to a rights mask and, for object-specific rights, an object GUID; read
        ' and write labels for the same GUID differ only in mask, 16 versus 32.
        Select Case Permission
            Case "Control total"
                PermisoMask = 983551
            Case "Lectura"
                PermisoMask = 131092
            Case "Escritura"
                PermisoMask = 40
            Case "Crear todos los objetos hijo"
                PermisoMask = 1
            Case "Eliminar todos los objetos hijo"
                PermisoMask = 2
            Case "Permiso de autenticarse"
                PermisoMask = 256
                guidobject = "{68B1D179-0D15-4D4F-AB71-46152E79A7BC}"
            Case "cambio Password"
                PermisoMask = 256
                guidobject = "{AB721A53-1E2F-11D0-9819-00AA0040529B}"
            Case "Recibir como"
                PermisoMask = 256
                guidobject = "{AB721A56-1E2F-11D0-9819-00AA0040529B}"
            Case "Reset password"
                PermisoMask = 256
                guidobject = "{00299570-246D-11D0-A768-00AA006E0529}"
            Case "Enviar como"
                PermisoMask = 256
                guidobject = "{AB721A54-1E2F-11D0-9819-00AA0040529B}"
            Case "Lectura de restricciones de la cuenta"
                PermisoMask = 16
                guidobject = "{4C164200-20C0-11D0-A768-00AA006E0529}"
            Case "Escritura de restricciones de la cuenta"
                PermisoMask = 32
                guidobject = "{4C164200-20C0-11D0-A768-00AA006E0529}"
            Case "Escritura validada del DNS Host name"
                PermisoMask = 8
                guidobject = "{72E39547-7B18-11D1-ADEF-00C04FD8D5CD}"
            Case "Escritura validada del nombre del servicio principal"
                PermisoMask = 8
                guidobject = "{F3A64788-5306-11D1-A9C5-0000F80367C1}"
            Case "Lectura de atributos del DNS Host name"
                PermisoMask = 16
                guidobject = "{72E39547-7B18-11D1-ADEF-00C04FD8D5CD}"
            Case "Escritura de atributos del DNS Host name"
                PermisoMask = 32
                guidobject = "{72E39547-7B18-11D1-ADEF-00C04FD8D5CD}"
            Case "Lectura de información  personal"
                PermisoMask = 16
                guidobject = "{77B5B886-944A-11D1-AEBD-0000F80367C1}"
            Case "Escritura de información  personal"
                PermisoMask = 32
                guidobject = "{77B5B886-944A-11D1-AEBD-0000F80367C1}"
            Case "Lectura de información pública"
                PermisoMask = 16
                guidobject = "{E48D0154-BCF8-11D1-8702-00C04FB96050}"
            Case "Escritura de información pública"
                PermisoMask = 32
                guidobject = "{E48D0154-BCF8-11D1-8702-00C04FB96050}"
        End Select
        Dim ldapuser As Object
        e.Path = "LDAP://" & Settings.ldapServerName & "/" & lgUser
        ' NativeObject binds with the credentials set above, so the bind happens here rather than
        ' when the path is assigned.
        ldapuser = e.NativeObject
        Dim desc As Object
        Try
            ' Each caught exception is only shown in a message box and execution continues,
            ' relying on the check of desc that follows.
            desc = ldapuser.Get("ntSecurityDescriptor")
        Catch ex As FormatException
            MsgBox("Error de formato al obtener los permisos sobre " & User & ex.Message)
        Catch ex2 As AccessViolationException
            MsgBox("Error al obtener los permisos, No tienes permisos para acceder a este dato " & ex2.Message)
        Catch ex3 As ArgumentOutOfRangeException
            MsgBox("Error al obtener los permisos,Se ha intentado obtener un dato con un índice fuera de rango en el large integer " & ex3.Message)
        Catch ex4 As OperationCanceledException
            MsgBox("Error al obtener los permisos,Se está intentando obtener un dato involucrado en una operación cancelada en el large integer " & ex4.Message)
        Catch ex5 As Data.OperationAbortedException
            MsgBox("Error al obtener los permisos,Se está intentando obtener un dato involucrado en una operación abortada en el large integer " & ex5.Message)
        Catch ex6 As OutOfMemoryException
            MsgBox("Error al obtener los permisos,La memoria está totalmente ocupada " & ex6.Message)
        Catch ex7 As FieldAccessException
            MsgBox("Error al obtener los permisos,  acceder a al ubicación física del dato en el large integer " & ex7.Message)
        Catch ex8 As MissingFieldException
            MsgBox("Error al obtener los permisos, al acceder a al ubicación física del dato, no existe " & ex8.Message)
        End Try
        If desc Is Nothing Then Return HAVEACE
        Dim dacl As Object
        dacl = desc.DiscretionaryAcl
        Dim ACE As Object
        ACE = CreateObject("AccessControlEntry")
        Dim Ace4compara As Object
        Dim USER4compara As String = GetTrustee(User)
        For Each Ace4compara In dacl
            ' Entries whose AceFlags equal exactly 26 are skipped before any trustee comparison.
            If Not Ace4compara.AceFlags = 26 Then
                ' Trustee matching is a direct comparison with the string GetTrustee returns, so
                ' the two must agree in form.
                If Ace4compara.trustee = USER4compara Then
                    ' An entry whose mask equals the full 983551 value counts as a match for every
                    ' requested label, whether or not a GUID was set.
                    If Ace4compara.AccessMask = 983551 Then
                        If Ace4compara.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_ALLOWED Then
                            HAVEACE(0) = True
                            If Ace4compara.AceFlags = 18 Then
                                HAVEACE(2) = True
                            End If
                        ElseIf Ace4compara.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_DENIED Then
                            HAVEACE(1) = True
                            If Ace4compara.AceFlags = 18 Then
                                HAVEACE(3) = True
                            End If
                        End If
                    ElseIf Not Ace4compara.AccessMask = 4 Then
                        ' Late-bound And is a bitwise test, and any shared bit counts: for
                        ' "Escritura" the mask is 40, so an entry with mask 32 gives 32 And 40 =
                        ' 32, which is non-zero, and it matches.
                        If Ace4compara.AccessMask And PermisoMask Then
                            If guidobject = "vacio" Then
                                ' For "Control total", partial entries are ignored here: an entry
                                ' with mask 131092 shares bits with 983551 but sets nothing, so
                                ' only the exact full-mask branch above can match it.
                                If Not PermisoMask = 983551 Then
                                    If Ace4compara.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_ALLOWED Then
                                        HAVEACE(0) = True
                                        If Ace4compara.AceFlags = 18 Then
                                            HAVEACE(2) = True
                                        End If
                                    ElseIf Ace4compara.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_DENIED Then
                                        HAVEACE(1) = True
                                        If Ace4compara.AceFlags = 18 Then
                                            HAVEACE(3) = True
                                        End If
                                    End If
                                End If
                            Else
                                ' With a GUID requested, plain allow and deny entries with
                                ' overlapping bits still count, while object-type entries count
                                ' only when their objectType equals the GUID string.
                                If Ace4compara.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_ALLOWED Then
                                    HAVEACE(0) = True
                                    If Ace4compara.AceFlags = 18 Then
                                        HAVEACE(2) = True
                                    End If
                                ElseIf Ace4compara.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_DENIED Then
                                    HAVEACE(1) = True
                                    If Ace4compara.AceFlags = 18 Then
                                        HAVEACE(3) = True
                                    End If
                                ElseIf Ace4compara.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_ALLOWED_OBJECT And Ace4compara.objectType = guidobject Then
                                    HAVEACE(0) = True
                                    If Ace4compara.AceFlags = 18 Then
                                        HAVEACE(2) = True
                                    End If
                                ElseIf Ace4compara.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_DENIED_OBJECT And Ace4compara.objectType = guidobject Then
                                    HAVEACE(1) = True
                                    If Ace4compara.AceFlags = 18 Then
                                        HAVEACE(3) = True
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next
        ' The caller receives the array itself; each flag stays True once any entry has set it.
        GetAcePermissionComputerNT = HAVEACE
    End Function
    ''' <summary>
    ''' Adds one entry to a mailbox's rights: User becomes the trustee, logonU finds the mailbox
    ''' owner, and any tipo other than "Allow" produces a deny entry.
    ''' </summary>
    Shared Sub AddAceToDacl(ByVal User As String, ByVal logonU As String, ByVal Permission As String, ByVal tipo As String)
        Dim ACE As Object
        Dim dacl As ActiveDs.AccessControlList
        Dim en1 As New DirectoryEntry
        en1.Username = WindowsApplication1.Settings.adminLogon
        en1.Password = WindowsApplication1.Settings.adminPassword
        en1.AuthenticationType = System.DirectoryServices.AuthenticationTypes.Secure Or System.DirectoryServices.AuthenticationTypes.Delegation
        Dim en2 As DirectoryEntry
        Dim search2 As New DirectorySearcher(en1)
        ' Escapes LDAP filter metacharacters, backslash first so the backslashes added by the
        ' later replacements are not escaped again; for example "a*b" becomes "a\2ab".
        search2.Filter = "(&(objectClass=user) (sAMAccountName=" & Replace(Replace(Replace(Replace(Replace(logonU, "\", "\5c"), "*", "\2a"), "(", "\28"), ")", "\29"), ChrW(0), "\00") & "))"
        search2.SearchScope = SearchScope.Subtree
        Dim src2 As SearchResultCollection = search2.FindAll
        Dim list1 As New List(Of String)
        Dim Exchangemb As CDOEXM.IExchangeMailbox
        Dim Permi As Object
        ' Only the first label is matched with Contains, so longer text that includes it still
        ' selects that mask; the other labels need exact equality.
        If Permission.Contains("Borrado de la memoria del buzón") Then
            Permi = &H10000
        ElseIf Permission = "Permisos de lectura" Then
            Permi = &H20000
        ElseIf Permission = "Permisos de modificación" Then
            Permi = &H40000
        ElseIf Permission = "Tomar posesión" Then
            Permi = &H80000
        ElseIf Permission = "Acceso total al buzón" Then
            Permi = 1
        ElseIf Permission = "Cuenta externa asociada" Then
            Permi = 2
        End If
        Dim SD As ActiveDs.SecurityDescriptor
        ' The first search result is used, which assumes sAMAccountName identifies a single user.
        en2 = New DirectoryEntry(src2(0).Path)
        en2.Username = WindowsApplication1.Settings.adminLogon
        en2.Password = WindowsApplication1.Settings.adminPassword
        en2.AuthenticationType = System.DirectoryServices.AuthenticationTypes.Secure Or System.DirectoryServices.AuthenticationTypes.Delegation
        ' The native object is used through the mailbox interface so that its MailboxRights
        ' descriptor can be read and replaced.
        Exchangemb = en2.NativeObject
        SD = Exchangemb.MailboxRights
        dacl = SD.DiscretionaryAcl
        ACE = CreateObject("AccessControlEntry")
        Dim User4Compara As String = GetTrustee(User)
        ACE.accessMask = Permi
        If tipo = "Allow" Then
            ACE.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_ALLOWED
        Else
            ACE.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_DENIED
        End If
        ' The entry is marked inheritable and flagged as carrying an object type, whatever mask
        ' was chosen.
        ACE.AceFlags = ActiveDs.ADS_ACEFLAG_ENUM.ADS_ACEFLAG_INHERIT_ACE
        ACE.Flags = ActiveDs.ADS_FLAGTYPE_ENUM.ADS_FLAG_OBJECT_TYPE_PRESENT
        ACE.Trustee = User4Compara
        ' The ACL is written back into the descriptor and the descriptor into MailboxRights, so
        ' the new entry is part of the object's property cache before the commit.
        dacl.AddAce(ACE)
        SD.DiscretionaryAcl = dacl
        Exchangemb.MailboxRights = SD
        Try
            ' CommitChanges writes the cached change to the directory; only permission and
            ' constraint errors are caught here, and any other exception propagates.
            en2.CommitChanges()
        Catch ex As UnauthorizedAccessException
            MsgBox("No se poseen permisos para añadir permisos al buzón " & ex.Message)
        Catch ex2 As ConstraintException
            MsgBox("Error, Al conceder el permiso al buzón se viola una restricción " & ex2.Message)
        End Try
        ' Entries and search objects are disposed after the commit. An exception not caught above
        ' leaves these calls unreached.
        en2.Dispose()
        src2.Dispose()
        search2.Dispose()
        en1.Dispose()

    End Sub

End Class
