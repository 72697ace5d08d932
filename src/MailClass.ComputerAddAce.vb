' Edits access control entries in Active Directory security descriptors: either an object's
' ntSecurityDescriptor or the Exchange mailbox rights reached through CDOEXM. Each method turns a
' Spanish permission label into an access mask and, for some object-specific rights, a GUID or
' keyword. It then binds with the administrator credentials from Settings and reads the
' descriptor's DACL. After changing the DACL, it writes the DACL back into the descriptor, writes
' the descriptor back into its source, and calls CommitChanges. Trustee strings always come from
' GetTrustee, so entries are added and matched in the same trustee form.
Imports System.DirectoryServices

Partial Public Class MailClass


    ''' <summary>
    ''' Appends one new ACE for User to the DACL of the object at logonU without looking at existing
    ''' entries, so two calls add two entries; tipo "Allow" gives an allow entry and any other text
    ''' a deny entry.
    ''' </summary>
    Public Shared Sub AddAceToDaclComputerNT(ByVal User As String, ByVal logonU As String, ByVal Permission As String, ByVal tipo As String)

        Dim newAce As Object
        Dim adminentry As New DirectoryEntry
        adminentry.Username = Settings.adminLogon
        adminentry.Password = Settings.adminPassword
        adminentry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim userentry As DirectoryEntry
        Dim grupos As New List(Of String)
        ' soG stays "vacio" for whole-object rights; the labels that set a GUID below later become
        ' object-specific ACEs, and the test on "vacio" is what picks between the two ACE shapes.
        Dim soG As String = "vacio"
        Dim permisoA As Object
        ' Labels must match exactly, including case and spacing (the personal-information labels
        ' contain two spaces); an unmatched label leaves permisoA as Nothing and soG as "vacio".
        If Permission = "Control total" Then
            permisoA = 983551
        ElseIf Permission = "Lectura" Then
            permisoA = 131092
        ElseIf Permission = "Escritura" Then
            permisoA = 40
        ElseIf Permission = "Crear todos los objetos hijo" Then
            permisoA = 1
        ElseIf Permission = "Eliminar todos los objetos hijo" Then
            permisoA = 2
        ElseIf Permission = "Permiso de autenticarse" Then
            permisoA = 256
            ' Several labels share mask 256 and differ only in their GUID, so the GUID is what
            ' tells these rights apart inside the ACE.
            soG = "{68B1D179-0D15-4D4F-AB71-46152E79A7BC}"
        ElseIf Permission = "cambio Password" Then
            permisoA = 256
            soG = "{AB721A53-1E2F-11D0-9819-00AA0040529B}"
        ElseIf Permission = "Recibir como" Then
            permisoA = 256
            soG = "{AB721A56-1E2F-11D0-9819-00AA0040529B}"
        ElseIf Permission = "Reset password" Then
            permisoA = 256
            soG = "{00299570-246D-11D0-A768-00AA006E0529}"
        ElseIf Permission = "Enviar como" Then
            permisoA = 256
            soG = "{AB721A54-1E2F-11D0-9819-00AA0040529B}"
        ElseIf Permission = "Lectura de restricciones de la cuenta" Then
            ' Read and write variants of the same right share one GUID and differ only in mask, 16
            ' versus 32.
            permisoA = 16
            soG = "{4C164200-20C0-11D0-A768-00AA006E0529}"
        ElseIf Permission = "Escritura de restricciones de la cuenta" Then
            permisoA = 32
            soG = "{4C164200-20C0-11D0-A768-00AA006E0529}"
        ElseIf Permission = "Escritura validada del DNS Host name" Then
            permisoA = 8
            soG = "{72E39547-7B18-11D1-ADEF-00C04FD8D5CD}"
        ElseIf Permission = "Escritura validada del nombre del servicio principal" Then
            permisoA = 8
            soG = "{F3A64788-5306-11D1-A9C5-0000F80367C1}"
        ElseIf Permission = "Lectura de atributos del DNS Host name" Then
            permisoA = 16
            soG = "{72E39547-7B18-11D1-ADEF-00C04FD8D5CD}"
        ElseIf Permission = "Escritura de atributos del DNS Host name" Then
            permisoA = 32
            soG = "{72E39547-7B18-11D1-ADEF-00C04FD8D5CD}"
        ElseIf Permission = "Lectura de información  personal" Then
            permisoA = 16
            soG = "{77B5B886-944A-11D1-AEBD-0000F80367C1}"
        ElseIf Permission = "Escritura de información  personal" Then
            permisoA = 32
            soG = "{77B5B886-944A-11D1-AEBD-0000F80367C1}"
        ElseIf Permission = "Lectura de información pública" Then
            permisoA = 16
            soG = "{E48D0154-BCF8-11D1-8702-00C04FB96050}"
        ElseIf Permission = "Escritura de información pública" Then
            permisoA = 32
            soG = "{E48D0154-BCF8-11D1-8702-00C04FB96050}"
        End If
        ' logonU is appended unchanged after the server name, so it must already be a path the
        ' server accepts, such as the object's distinguished name, not an account name.
        userentry = New DirectoryEntry("LDAP://" & Settings.ldapServerName & "/" & logonU)
        userentry.Username = Settings.adminLogon
        userentry.Password = Settings.adminPassword
        userentry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim sd As ActiveDs.IADsSecurityDescriptor
        ' The descriptor is read through the entry's property cache; changes reach the directory
        ' only after it is assigned back and CommitChanges runs.
        sd = userentry.Properties("ntSecurityDescriptor").Value()

        Dim dacl As ActiveDs.AccessControlList
        dacl = sd.DiscretionaryAcl

        dacl = sd.DiscretionaryAcl

        ' The ACE is created late-bound through COM, so every property set on it below is resolved
        ' only at run time.
        newAce = CreateObject("AccessControlEntry")
        Dim trustee As String
        trustee = GetTrustee(User)
        newAce.accessMask = permisoA
        ' INHERIT_ACE lets the entry propagate to child objects of the target.
        newAce.AceFlags = ActiveDs.ADS_ACEFLAG_ENUM.ADS_ACEFLAG_INHERIT_ACE

        ' Flags is set before the branch, so it applies whichever ACE type is chosen; objectType
        ' is filled in only on the object-specific path.
        newAce.Flags = ActiveDs.ADS_FLAGTYPE_ENUM.ADS_FLAG_OBJECT_TYPE_PRESENT
        ' Example: "Control total" with tipo "Allow" gives mask 983551 and a plain allowed entry,
        ' while "Enviar como" with any other tipo gives mask 256, objectType set to its GUID and a
        ' denied object entry.
        If soG = "vacio" Then
            If tipo = "Allow" Then
                newAce.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_ALLOWED
            Else
                newAce.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_DENIED
            End If

        Else

            newAce.objectType = soG
            If tipo = "Allow" Then
                newAce.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_ALLOWED_OBJECT
            Else
                newAce.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_DENIED_OBJECT
            End If
        End If

        newAce.Trustee = trustee
        ' AddAce changes only the local ACL object; the next two assignments copy it into the
        ' descriptor and the descriptor into the property.
        dacl.AddAce(newAce)
        sd.DiscretionaryAcl = dacl
        userentry.Properties("ntSecurityDescriptor").Value() = sd
        ' Only these two exception types are caught and shown in a message box; any other error
        ' from CommitChanges reaches the caller.
        Try
            userentry.CommitChanges()
        Catch ee As UnauthorizedAccessException
            MsgBox("No se poseen permisos para añadir permisos al equipo " & ee.Message)
        Catch eq As ConstraintException
            MsgBox("Error, Al conceder el permiso al usuario se viola una restricción " & eq.Message)
        End Try




    End Sub

    ''' <summary>
    ''' Rewrites the mailbox-rights entries that User already holds on their own mailbox, because
    ''' the same User is both the account searched for and the trustee matched.
    ''' </summary>
    Public Shared Sub SetAcePermission(ByVal User As String, ByVal Permission As String, ByVal Allow As Boolean)

        Dim adminentry As New DirectoryEntry
        adminentry.Username = Settings.adminLogon
        adminentry.Password = Settings.adminPassword
        adminentry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        ' The searcher's root is an entry with no path, so the search starts at the directory's
        ' default root with the administrator credentials; the account name is escaped before it
        ' goes into the filter.
        Dim seaMBX As New DirectorySearcher(adminentry)
        seaMBX.Filter = "(&(objectClass=user) (sAMAccountName=" & EscapeLdapFilterValue(User) & "))"
        seaMBX.SearchScope = SearchScope.Subtree
        Dim resMbox As SearchResultCollection = seaMBX.FindAll

        Dim mbxGroupMember() As Boolean = {False, False}
        Dim grupos As New List(Of String)
        Dim permisoA As Object
        ' These masks are applied to the mailbox rights descriptor, not to ntSecurityDescriptor;
        ' an unmatched label leaves permisoA as Nothing.
        If Permission = "Borrado de la memoria del buzón" Then
            permisoA = 65536
        ElseIf Permission = "Permisos de lectura" Then
            permisoA = 131072
        ElseIf Permission = "Permisos de modificación" Then
            permisoA = 262144
        ElseIf Permission = "Tomar posesión" Then
            permisoA = 524288
        ElseIf Permission = "Acceso total al buzón" Then
            permisoA = 1
        ElseIf Permission = "Cuenta externa asociada" Then
            permisoA = 2
        End If
        ' With no match, the search objects are disposed, a message is shown and nothing is
        ' changed.
        If resMbox.Count = 0 Then
            resMbox.Dispose()
            seaMBX.Dispose()
            adminentry.Dispose()
            MsgBox("No se encontró el usuario " & User)
            Exit Sub
        End If
        ' Only the first result is used; the search objects are disposed as soon as its path is
        ' copied.
        Dim mailUsers As New DirectoryEntry(resMbox(0).Path)
        resMbox.Dispose()
        seaMBX.Dispose()
        adminentry.Dispose()
        mailUsers.Username = Settings.adminLogon
        mailUsers.Password = Settings.adminPassword
        mailUsers.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        Dim MAPIMBX As CDOEXM.IExchangeMailbox
        ' Casting NativeObject to IExchangeMailbox gives access to MailboxRights, which holds the
        ' mailbox's security descriptor.
        MAPIMBX = mailUsers.NativeObject
        Dim sec As ActiveDs.SecurityDescriptor
        sec = MAPIMBX.MailboxRights
        Dim dacl As ActiveDs.AccessControlList
        dacl = sec.DiscretionaryAcl
        Dim ace As Object
        ace = CreateObject("AccessControlEntry")
        ' Existing entries whose trustee equals the user's trustee are overwritten with the new mask
        ' and type. No entry is added when none matches.
        Dim trus As String = GetTrustee(User)
        For Each ace In dacl
            If ace.trustee = trus Then
                If Allow Then
                    ace.AccessMask = permisoA
                    ace.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_ALLOWED
                Else
                    ace.AccessMask = permisoA
                    ace.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_DENIED
                End If

            End If

        Next
        ' The DACL must be stored back into the descriptor, and the descriptor into MailboxRights,
        ' before CommitChanges writes it; this commit is not wrapped, so failures reach the
        ' caller.
        sec.DiscretionaryAcl = dacl
        MAPIMBX.MailboxRights = sec
        mailUsers.CommitChanges()
        mailUsers.Dispose()

    End Sub

    ''' <summary>
    ''' Removes entries for User from the mailbox of the account whose sAMAccountName is logonU,
    ''' keeping only those that share no bit with the chosen mask or have another type; here logonU
    ''' is searched for, unlike the NT methods that put it in the LDAP path.
    ''' </summary>
    Public Shared Sub RemoveAceFromDacl(ByVal User As String, ByVal logonU As String, ByVal Permission As String, ByVal tipo As String)

        Dim ace As Object
        Dim adminentry As New DirectoryEntry
        adminentry.Username = Settings.adminLogon
        adminentry.Password = Settings.adminPassword
        adminentry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim sea As New DirectorySearcher(adminentry)
        sea.Filter = "(&(objectClass=user) (sAMAccountName=" & EscapeLdapFilterValue(logonU) & "))"
        sea.SearchScope = SearchScope.Subtree
        Dim resBuscar As SearchResultCollection = sea.FindAll


        Dim grupos As New List(Of String)
        Dim permisoA As Object
        Dim acepTipo As Object
        ' Only this first label is matched as a substring; all the others need the exact text.
        If Permission.Contains("Borrado de la memoria del buzón") Then
            permisoA = 65536
        ElseIf Permission = "Permisos de lectura" Then
            permisoA = 131072
        ElseIf Permission = "Permisos de modificación" Then
            permisoA = 262144
        ElseIf Permission = "Tomar posesión" Then
            permisoA = 524288
        ElseIf Permission = "Acceso total al buzón" Then
            permisoA = 1
        ElseIf Permission = "Cuenta externa asociada" Then
            permisoA = 2
        End If
        If resBuscar.Count = 0 Then
            resBuscar.Dispose()
            sea.Dispose()
            adminentry.Dispose()
            MsgBox("No se encontró el usuario " & logonU)
            Exit Sub
        End If
        Dim userentry As New DirectoryEntry(resBuscar(0).Path)
        resBuscar.Dispose()
        sea.Dispose()
        adminentry.Dispose()
        userentry.Username = Settings.adminLogon
        userentry.Password = Settings.adminPassword
        userentry.AuthenticationType = System.DirectoryServices.AuthenticationTypes.Secure Or System.DirectoryServices.AuthenticationTypes.Delegation
        Dim MAPIMBX As CDOEXM.IExchangeMailbox
        MAPIMBX = userentry.NativeObject
        Dim sec As ActiveDs.SecurityDescriptor
        sec = MAPIMBX.MailboxRights
        Dim dacl As ActiveDs.AccessControlList
        dacl = sec.DiscretionaryAcl
        ace = CreateObject("AccessControlEntry")
        ' acepTipo is compared directly with each entry's numeric AceType, so it holds the raw
        ' value that the entries to remove must carry.
        If tipo = "Allow" Then
            acepTipo = 0
        Else
            acepTipo = 1
        End If
        Dim trus As String
        trus = GetTrustee(User)
        For Each ace In dacl
            If ace.trustee = trus Then
                ' And is bitwise here, so any shared bit counts. For example, an entry mask of
                ' 196608 with permisoA 131072 gives 131072, which is non-zero, so the entry
                ' matches. With permisoA 65536 against an entry mask of 131072 the result is 0,
                ' and the entry is kept.
                If ace.accessMask And permisoA Then
                    If ace.AceType = acepTipo Then
                        dacl.RemoveAce(ace)
                    End If
                End If
            End If
        Next
        sec.DiscretionaryAcl = dacl
        MAPIMBX.MailboxRights = sec
        ' Only these two exception types are turned into messages; any other commit error reaches
        ' the caller, and the entry is disposed only when no exception escapes.
        Try
            userentry.CommitChanges()
        Catch ee As UnauthorizedAccessException
            MsgBox("No se poseen permisos para quitar permisos al buzón " & ee.Message)
        Catch eq As ConstraintException
            MsgBox("Error, Al quitar el permiso al usuario se viola una buzón " & eq.Message)
        End Try
        userentry.Dispose()
    End Sub

    ''' <summary>
    ''' Removes entries for User from the ntSecurityDescriptor of the object at logonU when they
    ''' match the chosen right and type; its label set differs from the add method's, and
    ''' object-specific rights are marked by keywords instead of GUIDs.
    ''' </summary>
    Public Shared Sub RemoveAceFromDaclNT(ByVal User As String, ByVal logonU As String, ByVal Permission As String, ByVal tipo As String)
        Dim newAce As Object

        Dim adminentry As New DirectoryEntry
        adminentry.Username = Settings.adminLogon
        adminentry.Password = Settings.adminPassword
        adminentry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim userentry As DirectoryEntry
        Dim grupos As New List(Of String)
        Dim soG As String = "vacio"
        Dim permisoA As Object
        ' Only "Control total" is matched as a substring. The soG keywords set below select a
        ' second pair of type codes and, for two rights, an object-type check.
        If Permission.Contains("Control total") Then
            permisoA = 983551
        ElseIf Permission = "Lectura" Then
            permisoA = 131092
        ElseIf Permission = "Escritura" Then
            permisoA = 40
        ElseIf Permission = "Crear todos los objetos hijo" Then
            permisoA = 1
        ElseIf Permission = "Eliminar todos los objetos hijo" Then
            permisoA = 2
        ElseIf Permission = "Añadirse/Eliminarse a sí mismo como miembro" Then
            permisoA = 8
            soG = "self"
        ElseIf Permission = "Enviar como" Then
            permisoA = 256
            soG = "send as"
        ElseIf Permission = "Enviar a" Then
            permisoA = 256
            soG = "send to"
        ElseIf Permission = "Leer opciones de teléfono y correo" Then
            permisoA = 16
            soG = "phone"
        ElseIf Permission = "Escribir opciones de teléfono y correo" Then
            permisoA = 32
            soG = "phone"

        End If
        userentry = New DirectoryEntry("LDAP://" & Settings.ldapServerName & "/" & logonU)
        userentry.Username = Settings.adminLogon
        userentry.Password = Settings.adminPassword
        userentry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim sd As ActiveDs.IADsSecurityDescriptor
        sd = userentry.Properties("ntSecurityDescriptor").Value()

        Dim dacl As ActiveDs.AccessControlList
        dacl = sd.DiscretionaryAcl

        newAce = CreateObject("AccessControlEntry")
        Dim acepTipo As Object
        If tipo = "Allow" Then
            acepTipo = 0
        Else
            acepTipo = 1
        End If

        ' Every right with a keyword switches acepTipo to a second pair of codes; the loop
        ' compares these with AceType instead of the plain pair.
        If soG = "send as" Then
            If tipo = "Allow" Then
                acepTipo = 5
            Else
                acepTipo = 6
            End If
        End If
        If soG = "send to" Then
            If tipo = "Allow" Then
                acepTipo = 5
            Else
                acepTipo = 6
            End If
        End If

        If soG = "phone" Then
            If tipo = "Allow" Then
                acepTipo = 5
            Else
                acepTipo = 6
            End If
        End If

        If soG = "self" Then
            If tipo = "Allow" Then
                acepTipo = 5
            Else
                acepTipo = 6
            End If
        End If

        Dim trustee As String
        trustee = GetTrustee(User)
        For Each newAce In dacl
            If newAce.trustee = trustee Then
                ' Full control matches only on an exact mask, so an entry holding 983551 plus any
                ' extra bit is kept; every other right matches on any shared bit.
                If permisoA = 983551 Then
                    If newAce.accessMask = permisoA Then
                        If newAce.AceType = acepTipo Then
                            dacl.RemoveAce(newAce)
                        End If
                    End If
                Else

                    If newAce.accessMask And permisoA Then
                        ' For "send as" and "send to", the entry's ObjectType must also equal that
                        ' right's GUID, compared case-insensitively. The other rights check no
                        ' object type, so "Escritura" (mask 40) removes any entry of the right
                        ' type whose mask contains 8 or 32.
                        If newAce.AceType = acepTipo AndAlso (soG <> "send as" OrElse String.Equals(CStr(newAce.ObjectType), "{AB721A54-1E2F-11D0-9819-00AA0040529B}", StringComparison.OrdinalIgnoreCase)) AndAlso (soG <> "send to" OrElse String.Equals(CStr(newAce.ObjectType), "{AB721A55-1E2F-11D0-9819-00AA0040529B}", StringComparison.OrdinalIgnoreCase)) Then
                            dacl.RemoveAce(newAce)
                        End If
                    End If
                End If
            End If
        Next


        sd.DiscretionaryAcl = dacl

        ' The modified descriptor must be assigned back to the property before CommitChanges; this
        ' commit is not wrapped, so any failure reaches the caller.
        userentry.Properties("ntSecurityDescriptor").Value() = sd
        userentry.CommitChanges()

    End Sub


End Class
