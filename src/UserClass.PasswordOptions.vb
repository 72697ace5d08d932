' Reads and changes password-related and other settings on directory user accounts. Some routines
' find an account by sAMAccountName with a subtree search from the default entry. Others take a
' DirectoryEntry from the caller. In both cases the admin credentials from Settings are attached,
' and the routine then reads a property or modifies it and commits. Paired routines share one
' encoding. x400downgrad writes the bytes that x400downgraded tests for. DontExpirePassword and
' PasswordExpires set and clear the bit that ExpirePassword reads. DenyChangePassword adds the
' Deny entries that ChangePasswordDenied looks for. Caught exception types are shown in a message
' box and not rethrown, so callers then get a default False or nothing changed.
Imports System.DirectoryServices
Imports System.Security.AccessControl

Partial Public Class UserClass


    ''' <summary>
    ''' Reports whether the named property of the account found by sAMAccountName holds a single
    ''' String value. A missing property gives False. A multi-valued property also gives False,
    ''' because Value then returns an Object array; byte arrays and numbers give False too.
    ''' </summary>
    Public Shared Function isUserPropertyString(ByVal UserName As String, ByVal UserProperty As String) As Boolean
        Dim isString As Boolean
        ' A DirectoryEntry with no path binds to the default naming context of the current domain,
        ' so the subtree search below covers the domain from its root.
        Dim DirE = New DirectoryEntry()

        DirE.Username = Settings.adminLogon
        DirE.Password = Settings.adminPassword
        DirE.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation ' DO NOT CHANGE THIS. 

        Dim DirS = New DirectorySearcher(DirE)
        ' search for user
        DirS.Filter = "(&(objectClass=user) (sAMAccountName=" + EscapeLdapFilterValue(UserName) + "))"
        DirS.SearchScope = SearchScope.Subtree

        Dim src As SearchResultCollection
        src = DirS.FindAll()
        ' Only the first match is used. If no account has this sAMAccountName, indexing the empty
        ' collection throws and the exception leaves the method. This entry is opened from the
        ' path alone, without the admin credentials set on DirE.
        Dim entry As New DirectoryEntry(src(0).Path)

        If entry.Properties(UserProperty).Value Is Nothing Then
            isString = False
        Else
            ' For each caught exception type a message box is shown and isString keeps its default
            ' False, which is what the caller receives.
            Try
                isString = entry.Properties(UserProperty).Value.GetType() Is GetType(System.String)
            Catch ex As AccessViolationException
                MsgBox("No tienes permisos para acceder a la información que dice si el dato es un string " + ex.Message)
            Catch ex As System.OperationCanceledException
                MsgBox("Se está intentando obtener un dato involucrado en una operación cancelada " + ex.Message)
            Catch ex As System.Data.OperationAbortedException
                MsgBox("Se está intentando obtener un dato involucrado en una operación abortada " + ex.Message)
            Catch ex As System.OutOfMemoryException
                MsgBox("La memoria está totalmente ocupada " + ex.Message)
            Catch ex As System.FieldAccessException
                MsgBox("Error al acceder a al ubicación física del dato " + ex.Message)
            Catch ex As System.MissingFieldException
                MsgBox("Error al acceder a al ubicación física del dato, no existe " + ex.Message)
            End Try
        End If

        Return isString
    End Function

    'Checks x400 downgrade
    Public Shared Function x400downgraded(ByVal User As String) As Boolean
        ' Returns True only when securityProtocol holds 0, 0, 0, 128 in that order, the same bytes
        ' x400downgrad writes. When the search result has no securityProtocol value the function
        ' name is never assigned, so the result is the default False.
        Dim DirE = New DirectoryEntry()
        ' base your search beginning with the current object 
        DirE.Username = Settings.adminLogon
        DirE.Password = Settings.adminPassword
        DirE.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation ' DO NOT CHANGE THIS. 

        Dim DirS = New DirectorySearcher(DirE)
        ' search for user
        DirS.Filter = "(&(objectClass=user) (sAMAccountName=" + EscapeLdapFilterValue(User) + "))"
        DirS.SearchScope = SearchScope.Subtree

        Dim src As SearchResultCollection
        src = DirS.FindAll()
        Dim obDirE As Object
        ' GetObject binds through late binding using the path alone, not the admin logon. The
        ' presence check below uses the search result's cached properties, while the array itself
        ' is read from this object.
        obDirE = GetObject(src(0).Path)
        Dim protocol As Object

        If src(0).Properties("securityProtocol").Count > 0 Then
            'I have to analyze the array to see if it has x400downgraded
            protocol = obDirE.securityProtocol
            ' And does not short-circuit, so all four indexes are evaluated; a value with fewer
            ' than four elements throws rather than returning False.
            If protocol(0) = 0 And protocol(1) = 0 And protocol(2) = 0 And protocol(3) = 128 Then
                x400downgraded = True
            Else
                x400downgraded = False
            End If
        End If

    End Function

    ''' <summary>
    ''' Sets or clears the securityProtocol pattern that x400downgraded tests. With bool False the
    ''' attribute is cleared by assigning Nothing; with True it is replaced by the four bytes 0, 0,
    ''' 0, 128.
    ''' </summary>
    Public Shared Sub x400downgrad(ByVal User As String, ByVal bool As Boolean)
        Dim DirE = New DirectoryEntry()

        ' base your search beginning with the current object 
        DirE.Username = Settings.adminLogon
        DirE.Password = Settings.adminPassword
        DirE.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation ' DO NOT CHANGE THIS. 

        Dim DirS = New DirectorySearcher(DirE)
        ' search for user
        DirS.Filter = "(&(objectClass=user) (sAMAccountName=" + EscapeLdapFilterValue(User) + "))"
        DirS.SearchScope = SearchScope.Subtree

        Dim src As SearchResultCollection
        src = DirS.FindAll()
        Dim entry As New DirectoryEntry(src(0).Path)
        ' The entry built from the result path has no credentials of its own, so the admin logon
        ' is attached again before writing.
        entry.Username = Settings.adminLogon
        entry.Password = Settings.adminPassword
        entry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        If Not bool Then
            entry.Properties("securityProtocol").Value = Nothing
        Else
            Dim array(3) As Byte
            Dim tmp As Integer = 0

            ' Integer values are narrowed to Byte on assignment; 0 and 128 both lie within 0 to
            ' 255, so the conversions succeed.
            array(0) = tmp
            array(1) = tmp
            array(2) = tmp
            tmp = 128
            array(3) = tmp

            entry.Properties("securityProtocol").Value = array
        End If

        ' Only AccessViolationException is caught here; other exception types raised by
        ' CommitChanges propagate to the caller.
        Try
            entry.CommitChanges()
        Catch ex As AccessViolationException
            MsgBox("No tienes permisos para establecer la prioridad de X400 " + ex.Message)
        End Try
    End Sub

    'Is used for one of the fields of the OU
    Public Shared Function GetUserList() As IList(Of String)

        ' Returns the sAMAccountName of every object matched by objectClass=user, in search result
        ' order. In Active Directory, computer objects also carry the user class, so their account
        ' names appear too.
        Dim DirE = New DirectoryEntry()

        DirE.Username = Settings.adminLogon
        DirE.Password = Settings.adminPassword
        DirE.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation ' DO NOT CHANGE THIS. 

        Dim DirS = New DirectorySearcher(DirE)
        ' search for user
        DirS.Filter = "(&(objectClass=user))"
        DirS.SearchScope = SearchScope.Subtree

        Dim src As SearchResultCollection
        src = DirS.FindAll()
        'List of users
        Dim allUsers As List(Of String) = New List(Of String)
        Dim entry As New DirectoryEntry()
        Dim saMAccountName As String
        Dim searchresult As SearchResult

        If Not src.Count = 0 Then
            For Each searchresult In src
                entry = searchresult.GetDirectoryEntry()
                ' GetDirectoryEntry opens each object separately to read the name. An object
                ' without sAMAccountName has Value Nothing, and ToString then throws.
                saMAccountName = entry.Properties("sAMAccountName").Value.ToString
                allUsers.Add(saMAccountName)
            Next
        End If

        Return allUsers

    End Function

    'This method won't allow that the user changes his or her password
    Public Shared Sub DenyChangePassword(ByVal user As DirectoryEntry)
        ' Replaces the Allow entries for Everyone and for Self on the change-password extended
        ' right with Deny entries, which ChangePasswordDenied then detects. Impersonation of the
        ' admin account in the DNS domain starts before the security descriptor is read and lasts
        ' through the write.
        Dim imp As Impersonation = New Impersonation
        imp.StartImpersonation(Settings.adminLogon, Settings.userDNSDomain, Settings.adminPassword)
        user.Username = Settings.adminLogon
        user.Password = Settings.adminPassword
        user.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation ' DO NOT CHANGE THIS. 

        ' construct GUID object for "User-Change-Password" extended right
        Dim guidObj As New Guid("{AB721A53-1E2F-11D0-9819-00AA0040529B}")

        ' here's our security settings   
        Dim oSecurity As ActiveDirectorySecurity = user.ObjectSecurity

        ' rules for everyone (WorldSid) and for the user itself (SelfSid)
        Dim pSID As New System.Security.Principal.SecurityIdentifier(Security.Principal.WellKnownSidType.WorldSid, Nothing)
        Dim pSIDRestriction As New System.Security.Principal.SecurityIdentifier(Security.Principal.WellKnownSidType.SelfSid, Nothing)

        ' here's our rules   
        Dim oACE As New ActiveDirectoryAccessRule(pSID, ActiveDirectoryRights.ExtendedRight, AccessControlType.Allow, guidObj)
        Dim oACE2 As New ActiveDirectoryAccessRule(pSID, ActiveDirectoryRights.ExtendedRight, AccessControlType.Deny, guidObj)
        Dim oACE3 As New ActiveDirectoryAccessRule(pSIDRestriction, ActiveDirectoryRights.ExtendedRight, AccessControlType.Allow, guidObj)
        Dim oACE4 As New ActiveDirectoryAccessRule(pSIDRestriction, ActiveDirectoryRights.ExtendedRight, AccessControlType.Deny, guidObj)

        ' RemoveAccessRuleSpecific removes only an entry whose identity, rights, type and object
        ' GUID all match, so a missing Allow entry raises no error. The Deny entry is added
        ' whether or not one was removed.
        oSecurity.RemoveAccessRuleSpecific(oACE)
        oSecurity.AddAccessRule(oACE2)

        oSecurity.RemoveAccessRuleSpecific(oACE3)
        oSecurity.AddAccessRule(oACE4)


        Try
            user.CommitChanges()

        Catch ex As AccessViolationException
            MsgBox("Error al no permitir que el usuario pueda actualizar el password, No posees permisos para realizar esta acción " + ex.Message)

        Catch ex As System.Data.ConstraintException
            MsgBox("Error al no permitir que el usuario pueda actualizar el password, Esta acción infringe una restricción " + ex.Message)

        Finally
            ' Impersonation has to cover CommitChanges, which writes the modified security
            ' descriptor, and ends whether or not it succeeds.
            imp.EndImpersonation()
        End Try

    End Sub

    'The user has to change his or her password the next time enters to the personal computer
    Public Shared Sub MustChangePasswordNextLogon(ByVal de As DirectoryEntry)

        ' Writing 0 to pwdLastSet marks the current password as expired, which forces a change at
        ' the next logon. The value takes effect only after CommitChanges succeeds.
        de.Username = Settings.adminLogon
        de.Password = Settings.adminPassword
        de.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation ' DO NOT CHANGE THIS. 

        de.Properties("pwdLastSet").Value = 0

        Try
            de.CommitChanges()
        Catch ex As AccessViolationException
            MsgBox("Error al establecer que el usuario deba actualizar el password al acceder la siguiente vez, no tiene permisos para hacerlo " + ex.Message)
        Catch ex As System.FormatException
            MsgBox("Error al establecer que el usuario deba actualizar el password al acceder la siguiente vez, el formato del usuario no es válido " + ex.Message)
        Catch ex As System.ArgumentNullException
            MsgBox("Error al establecer que el usuario deba actualizar el password al acceder la siguiente vez, el usuario no puede ser nulo " + ex.Message)
        End Try


    End Sub

    'Sets the password to never expire
    Public Shared Sub DontExpirePassword(ByVal de As DirectoryEntry)

        de.Username = Settings.adminLogon
        de.Password = Settings.adminPassword
        de.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation ' DO NOT CHANGE THIS. 

        ' CInt of a missing value gives 0. Setting bit &H10000 leaves every other flag unchanged:
        ' &H200 becomes &H10200, and a value that already has the bit is written back as it was.
        Dim iUserFlags As Integer = CInt(de.Properties("userAccountControl").Value)

        de.Properties("userAccountControl").Value = iUserFlags Or &H10000

        Try
            de.CommitChanges()
        Catch ex As AccessViolationException
            MsgBox("Error al establecer que el password del usuario no expire nunca, no tiene permisos para hacerlo " + ex.Message)
        Catch ex As System.FormatException
            MsgBox("Error al establecer que el password del usuario no expire nunca, el formato del usuario no es válido " + ex.Message)
        Catch ex As System.ArgumentNullException
            MsgBox("Error al establecer que el password del usuario no expire nunca, el usuario no puede ser nulo " + ex.Message)
        Catch ex As System.Data.ConstraintException
            MsgBox("Error al establecer que el password del usuario no expire nunca, Esta acción infringe una restricción " + ex.Message)
        End Try

    End Sub

    'Sets a password expiration
    Public Shared Sub PasswordExpires(ByVal de As DirectoryEntry)

        de.Username = Settings.adminLogon
        de.Password = Settings.adminPassword
        de.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation ' DO NOT CHANGE THIS. 
        ' the important line:
        Dim iUserFlags As Integer = CInt(de.Properties("userAccountControl").Value)

        ' And Not clears only bit &H10000. For example, &H10200 becomes &H200, while &H200 stays
        ' &H200, so an account without the flag gets its value committed unchanged.
        de.Properties("userAccountControl").Value = iUserFlags And Not &H10000

        Try
            de.CommitChanges()
        Catch ex As AccessViolationException
            MsgBox("Error al establecer que el password del usuario no expire nunca, no tiene permisos para hacerlo " + ex.Message)
        Catch ex As System.FormatException
            MsgBox("Error al establecer que el password del usuario no expire nunca, el formato del usuario no es válido " + ex.Message)
        Catch ex As System.ArgumentNullException
            MsgBox("Error al establecer que el password del usuario no expire nunca, el usuario no puede ser nulo " + ex.Message)
        Catch ex As System.Data.ConstraintException
            MsgBox("Error al establecer que el password del usuario no expire nunca, Esta acción infringe una restricción " + ex.Message)
        End Try
    End Sub

    'Checks if the password is expirable or not
    Public Shared Function ExpirePassword(ByVal de As DirectoryEntry) As Boolean
        ' Returns True when bit &H10000 of userAccountControl is set, the bit that
        ' DontExpirePassword sets and PasswordExpires clears. For example, &H10200 gives True and
        ' &H200 gives False. A caught exception leaves the default False.
        de.Username = Settings.adminLogon
        de.Password = Settings.adminPassword
        de.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation ' DO NOT CHANGE THIS. 
        ' the important line:
        Try
            Dim iUserFlags As Integer = CInt(de.Properties("userAccountControl").Value)

            ' The And yields an Integer that Visual Basic converts to Boolean, with any nonzero
            ' value meaning True.
            If (iUserFlags And &H10000) Then
                ExpirePassword = True
            Else
                ExpirePassword = False
            End If
        Catch ex As AccessViolationException
            MsgBox("No tienes permisos para acceder a la información que dice si el usuario posee una contraseña que va a expirar " + ex.Message)
        Catch ex As System.OperationCanceledException
            MsgBox("Se está intentando obtener un dato involucrado en una operación cancelada " + ex.Message)
        Catch ex As System.Data.OperationAbortedException
            MsgBox("Se está intentando obtener un dato involucrado en una operación abortada " + ex.Message)
        Catch ex As System.OutOfMemoryException
            MsgBox("La memoria está totalmente ocupada " + ex.Message)
        Catch ex As System.FieldAccessException
            MsgBox("Error al acceder a al ubicación física del dato " + ex.Message)
        Catch ex As System.MissingFieldException
            MsgBox("Error al acceder a al ubicación física del dato, no existe " + ex.Message)
        End Try
    End Function

    'Checks if a user's password is denied to change or not
    Public Shared Function ChangePasswordDenied(ByVal user As DirectoryEntry) As Boolean
        ' Returns True if the object carries any Deny entry for exactly ExtendedRight on the
        ' change-password GUID, counting both explicit and inherited entries. An entry that
        ' combines ExtendedRight with other rights does not compare equal and is not counted.
        Dim AreaRulesEnabled As Boolean
        user.Username = Settings.adminLogon
        user.Password = Settings.adminPassword
        user.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation ' DO NOT CHANGE THIS. 

        ' this is the old right to change the password
        Dim guidObj As New Guid("{AB721A53-1E2F-11D0-9819-00AA0040529B}")

        ' here's our security settings   
        Dim oSecurity As ActiveDirectorySecurity = user.ObjectSecurity

        ' rules for everyone (WorldSid) and for the user itself (SelfSid)
        Dim pSID As New System.Security.Principal.SecurityIdentifier(Security.Principal.WellKnownSidType.WorldSid, Nothing)
        Dim pSIDRestriction As New System.Security.Principal.SecurityIdentifier(Security.Principal.WellKnownSidType.SelfSid, Nothing)

        ' here's our rules to consider
        Dim oACE As New ActiveDirectoryAccessRule(pSID, ActiveDirectoryRights.ExtendedRight, AccessControlType.Allow, guidObj)
        Dim oACE2 As New ActiveDirectoryAccessRule(pSID, ActiveDirectoryRights.ExtendedRight, AccessControlType.Deny, guidObj)
        Dim oACE3 As New ActiveDirectoryAccessRule(pSIDRestriction, ActiveDirectoryRights.ExtendedRight, AccessControlType.Deny, guidObj)
        Dim oACE4 As New ActiveDirectoryAccessRule(pSIDRestriction, ActiveDirectoryRights.ExtendedRight, AccessControlType.Allow, guidObj)

        Try
            AreaRulesEnabled = False

            ' start to scan all rules 
            For Each rule As ActiveDirectoryAccessRule In oSecurity.GetAccessRules(True, True, GetType(Security.Principal.NTAccount))
                ' Only oACE3's object type is compared, so the trustee of a matching entry is not
                ' checked. The loop keeps scanning after a match, but once set the result never
                ' returns to False.
                If rule.AccessControlType = Security.AccessControl.AccessControlType.Deny And rule.ActiveDirectoryRights = ActiveDirectoryRights.ExtendedRight And rule.ObjectType = oACE3.ObjectType Then
                    ' option found! it's set to disallowed
                    AreaRulesEnabled = True
                End If
            Next
            ChangePasswordDenied = AreaRulesEnabled

        Catch ex As AccessViolationException
            MsgBox("No tienes permisos para acceder a la información que dice si el usuario puede cambiar el password " + ex.Message)
        Catch ex As System.OperationCanceledException
            MsgBox("Se está intentando obtener un dato involucrado en una operación cancelada " + ex.Message)
        Catch ex As System.Data.OperationAbortedException
            MsgBox("Se está intentando obtener un dato involucrado en una operación abortada " + ex.Message)
        Catch ex As System.OutOfMemoryException
            MsgBox("La memoria está totalmente ocupada " + ex.Message)
        Catch ex As System.FieldAccessException
            MsgBox("Error al acceder a al ubicación física del dato " + ex.Message)
        Catch ex As System.MissingFieldException
            MsgBox("Error al acceder a al ubicación física del dato, no existe " + ex.Message)
        End Try

    End Function

End Class
