' Rewrites a user's directory security so that Everyone and Self are allowed one extended right,
' identified by extendedRightID, instead of denied it. The work runs while impersonating the
' configured administrator. Impersonation starts before the Try, so a failure after that point
' still reaches EndImpersonation in Finally.
Imports System
Imports System.Runtime.InteropServices
Imports System.DirectoryServices
Imports System.DirectoryServices.ActiveDirectory
Imports System.Security.AccessControl
Imports System.Security.Principal
Imports System.Net.Mail


Partial Public Class UserClass

    ''' <summary>
    '''     Allow the user to change his own password
    ''' </summary>
    ''' <param name="user"> DirectoryEntry of the related user </param>
    Public Shared Sub AllowPasswordDenied(ByVal user As DirectoryEntry)
        Dim Impersonation As Impersonation = New Impersonation()
        Impersonation.StartImpersonation(Settings.adminLogon, Settings.userDNSDomain, Settings.adminPassword)
        Try

        ' These are set before ObjectSecurity is read and CommitChanges runs, so the descriptor is
        ' loaded and written with the administrator credentials and secure, delegated binding.
        user.Username = Settings.adminLogon
        user.Password = Settings.adminPassword
        user.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim extendedRightID As New Guid("{AB721A53-1E2F-11D0-9819-00AA0040529B}")

        Dim userSDDL As ActiveDirectorySecurity = user.ObjectSecurity

        ' No domain SID is passed because the world and self SIDs are well-known SIDs that need
        ' none.
        Dim everyone As New SecurityIdentifier(WellKnownSidType.WorldSid, Nothing)
        Dim self As New SecurityIdentifier(WellKnownSidType.SelfSid, Nothing)

        Dim allowRule As New ActiveDirectoryAccessRule(everyone, ActiveDirectoryRights.ExtendedRight,
                                                       AccessControlType.Allow,
                                                       extendedRightID)
        Dim denyRule As New ActiveDirectoryAccessRule(everyone, ActiveDirectoryRights.ExtendedRight,
                                                      AccessControlType.Deny, extendedRightID)

        Dim removeDeny As New ActiveDirectoryAccessRule(self, ActiveDirectoryRights.ExtendedRight,
                                                        AccessControlType.Deny, extendedRightID)
        Dim allowSelf As New ActiveDirectoryAccessRule(self, ActiveDirectoryRights.ExtendedRight,
                                                       AccessControlType.Allow,
                                                       extendedRightID)

        ' RemoveAccessRuleSpecific drops only an entry that exactly matches the identity, rights,
        ' type and object GUID, so when no such Deny entry exists nothing changes. Deny entries
        ' are removed because they would otherwise still block the right that the added Allow
        ' entries grant.
        userSDDL.RemoveAccessRuleSpecific(denyRule)
        userSDDL.AddAccessRule(allowRule)
        userSDDL.RemoveAccessRuleSpecific(removeDeny)
        userSDDL.AddAccessRule(allowSelf)

        ' Changes to userSDDL stay local until this call writes the descriptor back to the
        ' directory.
        user.CommitChanges()
        Finally
        Impersonation.EndImpersonation()
        End Try
    End Sub

    ''' <summary>
    ''' COM view of a 64-bit ADSI value split into two 32-bit halves, read as HighPart * 2^32 plus
    ''' unsigned LowPart, so HighPart 1 and LowPart 0 give 4294967296.
    ''' </summary>
    <ComImport,
     Guid("9068270b-0939-11D1-8be1-00c04fd8d503")>
    Public Interface IADsLargeInteger
        Property HighPart() As Integer

        Property LowPart() As Integer
    End Interface

End Class
