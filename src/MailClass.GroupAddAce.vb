' Grants or denies one right to a user on a directory object. It reads the object's
' ntSecurityDescriptor over LDAP, appends one access control entry to its DACL and writes the
' descriptor back. The Permission text picks an access mask and, for some rights, a label. That
' label later selects a fixed objectType GUID and switches the entry to its object-specific allow
' or deny type. GetTrustee turns User into the trustee, and Settings supplies the server name and
' the admin credentials. The entries are released in Finally whether or not the update succeeds.
Imports ActiveDs
Imports System.DirectoryServices
Partial Public Class MailClass
    ''' <summary>
    ''' User receives the entry, and logonU is the object path appended after the server name.
    ''' Permission must be one of the Spanish labels tested below, and tipo "Allow" gives an allow
    ''' entry while any other value gives deny.
    ''' </summary>
    Public Shared Sub AddAceToDaclNT(ByVal User As String, ByVal logonU As String, ByVal Permission As String, ByVal tipo As String)
        'agrega un ACE a la ACL
        Dim acl As ActiveDs.AccessControlList
        'agregar a esta acl los usuarios a los que se quiera dar permiso
        'agrego la capacidad de que un logon user AD, a su vez, nos de permisos 

        Dim df As New DirectoryEntry()
        df.Username = Settings.adminLogon
        df.Password = Settings.adminPassword
        df.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        Dim de As DirectoryServices.DirectoryEntry
        Try

        Dim dirs As New List(Of String)() 'inicializar una lista

        Dim ace As Object
        'Crear el tipo de permiso para ese ace que se va a agregar
        Dim WellKnownGUID As String
        ' "vacio" matches none of the four label checks below, so plain rights keep a generic
        ' allow or deny type and get no objectType.
        WellKnownGUID = "vacio"

        Dim esCualquiera As Object
        ' This uses Contains rather than equality, so any text containing "Control total" gets
        ' this mask, and being tested first it wins over the later branches.
        If Permission.Contains("Control total") Then
            esCualquiera = &HF01FF
            WellKnownGUID = "total"
        ElseIf Permission = "Lectura" Then
            esCualquiera = &H20014
        ElseIf Permission = "Escritura" Then
            esCualquiera = &H28
        ElseIf Permission = "Crear todos los objetos hijo" Then
            esCualquiera = &H1
        ElseIf Permission = "Eliminar todos los objetos hijo" Then
            esCualquiera = &H2
        ElseIf Permission = "Añadirse/Eliminarse a sí mismo como miembro" Then
            esCualquiera = &H8
            WellKnownGUID = "self"
        ElseIf Permission = "Enviar como" Then
            esCualquiera = &H100
            WellKnownGUID = "send as"
        ElseIf Permission = "Enviar a" Then
            ' This is the same mask as "Enviar como"; the two rights differ only in the objectType
            ' picked later from the label.
            esCualquiera = &H100
            WellKnownGUID = "send to"
        ElseIf Permission = "Leer opciones de teléfono y correo" Then
            esCualquiera = &H10
            WellKnownGUID = "phone"
        ElseIf Permission = "Escribir opciones de teléfono y correo" Then
            esCualquiera = &H20
            ' Read and write phone options share one label and so one GUID; only the mask tells
            ' them apart.
            WellKnownGUID = "phone"
        End If

        ' 1. Get an ADSI object for the DACL property.
        de = New DirectoryEntry("LDAP://" + Settings.ldapServerName + "/" + logonU)
        de.Username = Settings.adminLogon
        de.Password = Settings.adminPassword
        de.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim sd As ActiveDs.IADsSecurityDescriptor
        ' The descriptor is edited in memory; nothing changes in the directory until it is
        ' assigned back and committed at the end.
        sd = de.Properties("ntSecurityDescriptor").Value

        ' 2. Get the existing DACL list.
        acl = sd.DiscretionaryAcl

        ' 3. Create an entry for the user.
        acl = sd.DiscretionaryAcl
        ace = CreateObject("AccessControlEntry")
        Dim trustee As String
        trustee = GetTrustee(User)

        'Caracteristicas de ACE
        ace.accessMask = esCualquiera
        'Discrecionary = ACE 
        If tipo = "Allow" Then
            ' Any tipo other than "Allow", including a different spelling or case, yields a deny
            ' entry.
            ace.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_ALLOWED
        Else
            ace.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_DENIED
        End If

        ' For labelled rights the generic type set above is replaced by the object variant,
        ' because objectType is only honoured on object ACEs.
        If WellKnownGUID = "send as" Then
            ace.objectType = "{AB721A54-1E2F-11D0-9819-00AA0040529B}"

            If tipo = "Allow" Then
                ace.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_ALLOWED_OBJECT
            Else
                ace.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_DENIED_OBJECT
            End If

        End If

        If WellKnownGUID = "send to" Then
            ace.objectType = "{AB721A55-1E2F-11D0-9819-00AA0040529B}"

            If tipo = "Allow" Then
                ace.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_ALLOWED_OBJECT
            Else
                ace.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_DENIED_OBJECT
            End If

        End If

        If WellKnownGUID = "phone" Then
            ace.objectType = "{E45795B2-9455-11D1-AEBD-0000F80367C1}"

            If tipo = "Allow" Then
                ace.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_ALLOWED_OBJECT
            Else
                ace.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_DENIED_OBJECT
            End If


        End If

        If WellKnownGUID = "self" Then
            ace.objectType = "{BF9679C0-0DE6-11D0-A285-00AA003049E2}"

            If tipo = "Allow" Then
                ace.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_ALLOWED_OBJECT
            Else
                ace.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_DENIED_OBJECT
            End If

        End If


        ' Every entry, generic or object-specific, is marked inheritable, so child objects receive
        ' it too.
        ace.AceFlags = ActiveDs.ADS_ACEFLAG_ENUM.ADS_ACEFLAG_INHERIT_ACE
        'Flags=1 objectype=vacio para ACCESOS GENERALES
        ace.Flags = ActiveDs.ADS_FLAGTYPE_ENUM.ADS_FLAG_OBJECT_TYPE_PRESENT
        ace.Trustee = trustee

        ' AddAce only appends to the in-memory list taken from sd.
        acl.AddAce(ace)
        ' 5. Update the DACL list on the object.
        sd.DiscretionaryAcl = acl
        ' 6. Update the security descriptor on the object.
        de.Properties("ntSecurityDescriptor").Value = sd
        ' A failure here has no Catch, so it reaches the caller after Finally has run.
        de.CommitChanges()
        Finally
            ' de is still Nothing if an exception occurs before the LDAP entry is created, hence
            ' the check; df always exists by this point.
            If de IsNot Nothing Then de.Dispose()
            df.Dispose()
        End Try
    End Sub
End Class
