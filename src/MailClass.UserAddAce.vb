' Grants or denies one permission on a directory user object by adding an access control entry to
' that object's discretionary ACL. A Spanish permission label is first mapped to an access mask
' and an internal category. The user's security descriptor is then read over LDAP with the admin
' credentials from Settings. A late-bound ACE is built from the mask, the Allow/Deny choice, an
' object-type GUID for the category and the trustee from GetTrustee. The ACE is appended to the
' ACL and the descriptor is committed back.
Imports System.Security.Cryptography
Imports System.DirectoryServices
Imports System.Management

Partial Public Class MailClass
    ''' <summary>
    ''' User is passed to GetTrustee to get the ACE trustee, and logonU becomes the LDAP path under
    ''' Settings.ldapServerName. Permission selects the mask and category, and tipo chooses allow or
    ''' deny.
    ''' </summary>
    Public Shared Sub AddAceToDaclUserNT(ByVal User As String, ByVal logonU As String, ByVal Permission As String, ByVal tipo As String)
        Dim ace
        Dim tipoAccess As String
        Dim Errores As New System.Collections.Generic.List(Of String)
        Dim adminonldap As New DirectoryEntry
        adminonldap.Username = Settings.adminLogon
        adminonldap.Password = Settings.adminPassword
        adminonldap.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        Dim ldapUser As System.DirectoryServices.DirectoryEntry
        ' "vacio" marks a generic permission: no object-type branch below matches it, so the ACE
        ' gets no objectType.
        tipoAccess = "vacio"
        Dim FileMask
        ' Only this label is tested with Contains, so any Permission text containing it matches;
        ' every other label must be equal. The OR of the listed bits is &H1FF plus &HF0000, giving
        ' &HF01FF.
        If (Permission.Contains("Control total")) Then
            FileMask = 256 Or 1 Or 2 Or 4 Or 8 Or 16 Or 32 Or 64 Or 128 Or 65536 Or 131072 Or 262144 Or 524288
        ElseIf Permission = "Lectura" Then
            FileMask = &H20014
        ElseIf Permission = "Escritura" Then
            FileMask = &H28
        ElseIf Permission = "Crear todos los objetos hijo" Then
            FileMask = &H1
        ElseIf Permission = "Eliminar todos los objetos hijo" Then
            FileMask = &H2
        ElseIf Permission = "Permiso de autenticarse" Then
            ' From this label through "Enviar como", the mask is the same &H100. The ACEs differ
            ' only by the tipoAccess category, which later picks the objectType GUID.
            FileMask = &H100
            tipoAccess = "auth"
        ElseIf Permission = "cambio Password" Then
            FileMask = &H100
            tipoAccess = "cPass"
        ElseIf Permission = "Recibir como" Then
            FileMask = &H100
            tipoAccess = "recAs"
        ElseIf Permission = "Reset password" Then
            FileMask = &H100
            tipoAccess = "Rpass"
        ElseIf Permission = "Enviar como" Then
            FileMask = &H100
            tipoAccess = "sendAs"
        ElseIf Permission = "Lectura de restricciones de la cuenta" Then
            FileMask = &H10
            tipoAccess = "rest"
        ElseIf Permission = "Escritura de restricciones de la cuenta" Then
            FileMask = &H20
            tipoAccess = "rest"
        ElseIf Permission = "Lectura de información general" Then
            FileMask = &H10
            tipoAccess = "geninfo"
        ElseIf Permission = "Escritura de información general" Then
            FileMask = &H20
            tipoAccess = "geninfo"
        ElseIf Permission = "Lectura de miembros de grupo" Then
            FileMask = &H10
            tipoAccess = "membership"
        ElseIf Permission = "Escritura de miembros de grupo" Then
            FileMask = &H20
            tipoAccess = "membership"
        ElseIf Permission = "Lectura de información  de Logon" Then
            FileMask = &H10
            tipoAccess = "logon"
        ElseIf Permission = "Escritura de información  de Logon" Then
            FileMask = &H20
            tipoAccess = "logon"
        ElseIf Permission = "Lectura de información  personal" Then
            FileMask = &H10
            tipoAccess = "pers"
        ElseIf Permission = "Escritura de información  personal" Then
            FileMask = &H20
            tipoAccess = "pers"
        ElseIf Permission = "Lectura de opciones de teléfono y correo" Then
            FileMask = &H10
            tipoAccess = "phone"
        ElseIf Permission = "Escritura de opciones de teléfono y correo" Then
            FileMask = &H20
            tipoAccess = "phone"
        ElseIf Permission = "Lectura de información pública" Then
            FileMask = &H10
            tipoAccess = "public"
        ElseIf Permission = "Escritura de información pública" Then
            FileMask = &H20
            tipoAccess = "public"
        ElseIf Permission = "Lectura de información de acceso remoto" Then
            FileMask = &H10
            tipoAccess = "remote"
        ElseIf Permission = "Escritura de información de acceso remoto" Then
            FileMask = &H20
            tipoAccess = "remote"
        ElseIf Permission = "Lectura de información Web" Then
            FileMask = &H10
            tipoAccess = "web"
        ElseIf Permission = "Escritura de información Web" Then
            FileMask = &H20
            tipoAccess = "web"
        End If

        ldapUser = New DirectoryEntry("LDAP://" & Settings.ldapServerName & "/" & logonU)
        ldapUser.Username = Settings.adminLogon
        ldapUser.Password = Settings.adminPassword
        ldapUser.AuthenticationType = System.DirectoryServices.AuthenticationTypes.Secure Or System.DirectoryServices.AuthenticationTypes.Delegation
        Dim monoActiveADsSecurityDescriptor As ActiveDs.IADsSecurityDescriptor
        ' DirectoryEntry binds lazily, so this property read is where the server is first
        ' contacted. Binding or read errors here occur before the Try block and reach the caller.
        monoActiveADsSecurityDescriptor = CType(ldapUser.Properties("ntSecurityDescriptor").Value, ActiveDs.IADsSecurityDescriptor)
        Dim monoActiveDsAccessControlList As ActiveDs.AccessControlList

        ' Later changes are made to this ACL object and then assigned back into the same
        ' descriptor.
        monoActiveDsAccessControlList = CType(monoActiveADsSecurityDescriptor.DiscretionaryAcl, ActiveDs.AccessControlList)
        ' The ACE is late-bound, so a misspelled member name further down fails only at run time,
        ' not at compile time.
        ace = CreateObject("AccessControlEntry", "")
        Dim trustee As String
        trustee = GetTrustee(User)
        ' If Permission matched no label, FileMask was never assigned and is still Nothing when it
        ' is written here.
        ace.accessMask = FileMask
        ' The comparison is case-sensitive and exact, so any tipo other than "Allow", for example
        ' "allow", produces a deny entry.
        If (tipo = "Allow") Then
            ace.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_ALLOWED
        Else
            ace.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_DENIED
        End If
        ' Each category replaces the plain AceType set above with its object variant and attaches
        ' that category's GUID. For example, Permission "Enviar como" with tipo "Deny" gives mask
        ' &H100, the sendAs GUID and a denied-object ACE.
        If (tipoAccess = "auth") Then
            ace.objectType = "{68B1D179-0D15-4D4F-AB71-46152E79A7BC}"
            If (tipo = "Allow") Then
                ace.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_ALLOWED_OBJECT
            Else
                ace.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_DENIED_OBJECT
            End If
        ElseIf (tipoAccess = "cPass") Then
            ace.objectType = "{AB721A53-1E2F-11D0-9819-00AA0040529B}"
            If (tipo = "Allow") Then
                ace.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_ALLOWED_OBJECT
            Else
                ace.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_DENIED_OBJECT
            End If
        ElseIf (tipoAccess = "recAs") Then
            ace.objectType = "{AB721A56-1E2F-11D0-9819-00AA0040529B}"

            If (tipo = "Allow") Then
                ace.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_ALLOWED_OBJECT
            Else
                ace.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_DENIED_OBJECT
            End If
        ElseIf (tipoAccess = "Rpass") Then
            ace.objectType = "{00299570-246D-11D0-A768-00AA006E0529}"

            If (tipo = "Allow") Then
                ace.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_ALLOWED_OBJECT
            Else
                ace.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_DENIED_OBJECT
            End If
        ElseIf (tipoAccess = "sendAs") Then
            ace.objectType = "{AB721A54-1E2F-11D0-9819-00AA0040529B}"
            If (tipo = "Allow") Then
                ace.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_ALLOWED_OBJECT
            Else
                ace.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_DENIED_OBJECT
            End If
        ElseIf (tipoAccess = "rest") Then
            ace.objectType = "{4C164200-20C0-11D0-A768-00AA006E0529}"

            If (tipo = "Allow") Then
                ace.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_ALLOWED_OBJECT
            Else
                ace.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_DENIED_OBJECT
            End If
        ElseIf (tipoAccess = "geninfo") Then
            ace.objectType = "{59BA2F42-79A2-11D0-9020-00C04FC2D3CF}"
            If (tipo = "Allow") Then
                ace.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_ALLOWED_OBJECT
            Else
                ace.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_DENIED_OBJECT
            End If
        ElseIf (tipoAccess = "membership") Then
            ace.objectType = "{BC0AC240-79A9-11D0-9020-00C04FC2D4CF}"
            If (tipo = "Allow") Then
                ace.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_ALLOWED_OBJECT
            Else
                ace.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_DENIED_OBJECT
            End If
        ElseIf (tipoAccess = "logon") Then
            ace.objectType = "{5F202010-79A5-11D0-9020-00C04FC2D4CF}"
            If (tipo = "Allow") Then
                ace.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_ALLOWED_OBJECT
            Else
                ace.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_DENIED_OBJECT
            End If
        ElseIf (tipoAccess = "pers") Then
            ace.objectType = "{77B5B886-944A-11D1-AEBD-0000F80367C1}"
            If (tipo = "Allow") Then
                ace.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_ALLOWED_OBJECT
            Else
                ace.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_DENIED_OBJECT
            End If
        ElseIf (tipoAccess = "phone") Then
            ace.objectType = "{E45795B2-9455-11D1-AEBD-0000F80367C1}"
            If (tipo = "Allow") Then
                ace.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_ALLOWED_OBJECT
            Else
                ace.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_DENIED_OBJECT
            End If
        ElseIf (tipoAccess = "public") Then
            ace.objectType = "{E48D0154-BCF8-11D1-8702-00C04FB96050}"
            If (tipo = "Allow") Then
                ace.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_ALLOWED_OBJECT
            Else
                ace.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_DENIED_OBJECT
            End If
        ElseIf (tipoAccess = "remote") Then
            ace.objectType = "{037088F8-0AE1-11D2-B422-00A0C968F939}"
            If (tipo = "Allow") Then
                ace.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_ALLOWED_OBJECT
            Else
                ace.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_DENIED_OBJECT
            End If
        ElseIf (tipoAccess = "web") Then
            ace.objectType = "{E45795B3-9455-11D1-AEBD-0000F80367C1}"
            If (tipo = "Allow") Then
                ace.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_ALLOWED_OBJECT
            Else
                ace.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_DENIED_OBJECT
            End If
        End If

        ' These two flags are set on every ACE, including generic ones that took no object-type
        ' branch. The inherit flag lets the entry propagate to child objects.
        ace.AceFlags = ActiveDs.ADS_ACEFLAG_ENUM.ADS_ACEFLAG_INHERIT_ACE
        ace.Flags = ActiveDs.ADS_FLAGTYPE_ENUM.ADS_FLAG_OBJECT_TYPE_PRESENT
        ace.Trustee = trustee
        ' The steps must run in this order: append to the ACL, put the ACL back into the
        ' descriptor, then put the descriptor back into the property cache. Until CommitChanges
        ' runs, only the local cache holds the change.
        monoActiveDsAccessControlList.AddAce(ace)
        monoActiveADsSecurityDescriptor.DiscretionaryAcl = monoActiveDsAccessControlList
        ldapUser.Properties("ntSecurityDescriptor").Value = monoActiveADsSecurityDescriptor
        Try
            ' CommitChanges is the only step that writes to the directory. If it fails with one of
            ' the two caught types, a message box reports it and the method returns normally
            ' without the ACE being saved.
            ldapUser.CommitChanges()
        Catch ex As System.UnauthorizedAccessException
            MsgBox("No se poseen permisos para añadir permisos al usuario " + ex.Message)
        Catch ex As System.Data.ConstraintException
            MsgBox("Error, Al conceder el permiso al usuario se viola una restricción " + ex.Message)
        End Try
    End Sub
End Class
