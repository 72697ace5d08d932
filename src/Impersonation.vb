' Logs a Windows account on from a user name, domain and password, duplicates the resulting token
' at impersonation level and makes the calling thread run as that account until EndImpersonation
' reverts it. StartImpersonation and EndImpersonation share the stored context and the active
' flag, and each start first ends any earlier impersonation, so at most one context is held. The
' native token handles are closed before StartImpersonation returns, whether it succeeds or
' throws.
Imports System.Runtime.InteropServices
Imports System.Security.Principal

Public Class Impersonation
    Private Enum SECURITY_IMPERSONATION_LEVEL
        SecurityAnonymous
        SecurityIdentification
        SecurityImpersonation
        SecurityDelegation
    End Enum

    Const LOGON32_LOGON_INTERACTIVE As Integer = 2
    Const LOGON32_PROVIDER_DEFAULT As Integer = 0

    ''' <summary>
    ''' Kept between StartImpersonation and EndImpersonation because Undo on this context is what
    ''' reverts the thread to its previous identity.
    ''' </summary>
    Dim m_oImpersonationContext As WindowsImpersonationContext
    Dim m_bImpersonationActive As Boolean

    Public ReadOnly Property ImpersonationActive() As Boolean
        Get
            Return m_bImpersonationActive
        End Get
    End Property

    Public Function StartImpersonation(ByVal sUserName As String, ByVal sDomain As String, ByVal sPassword As String) As Boolean
        Dim bAns As Boolean = False

        Dim hToken As [IntPtr] = IntPtr.Zero
        Dim hTokenDuplicate As [IntPtr] = IntPtr.Zero
        Dim oWindowsIdentity As WindowsIdentity
        Dim sErrorMessage As String


        If String.IsNullOrEmpty(sUserName) Then
            Throw New ArgumentException("UserName may not be MULL or String.Empty")
        End If

        ' In VB a Nothing string also compares equal to String.Empty, so both an empty and a
        ' missing domain fall back to the local machine name.
        If sDomain = String.Empty Then
            sDomain = Environment.MachineName
        End If

        ' Ends any earlier impersonation first, so its context is undone and disposed rather than
        ' overwritten.
        EndImpersonation()

        Try
            ' LogonUserA returns nonzero on success and hands back the primary token through
            ' hToken.
            If LogonUserA(sUserName, sDomain, sPassword, LOGON32_LOGON_INTERACTIVE, LOGON32_PROVIDER_DEFAULT, _
              hToken) <> 0 Then
                ' The enum's declaration order gives SecurityImpersonation the value 2, which is
                ' the level passed to DuplicateToken here.
                If DuplicateToken(hToken, SECURITY_IMPERSONATION_LEVEL.SecurityImpersonation, hTokenDuplicate) <> 0 Then
                    oWindowsIdentity = New WindowsIdentity(hTokenDuplicate)
                    Using oWindowsIdentity
                        m_oImpersonationContext = oWindowsIdentity.Impersonate()
                    End Using

                    ' This is the only path that returns False; failed logon or duplication throws
                    ' an AuthenticationException instead.
                    If (m_oImpersonationContext IsNot Nothing) Then
                        m_bImpersonationActive = True
                        bAns = True
                    End If
                Else
                    sErrorMessage = String.Format("DuplicateToken failed (rc={0})", Marshal.GetLastWin32Error())
                    Throw New System.Security.Authentication.AuthenticationException(sErrorMessage)
                End If
            Else
                sErrorMessage = String.Format("LogonUser failed (rc={0})", Marshal.GetLastWin32Error())
                Throw New System.Security.Authentication.AuthenticationException(sErrorMessage)
            End If
        Finally
            ' Each handle is closed only if its call filled it in, so a failure at LogonUserA
            ' leaves hTokenDuplicate at zero and skips it.
            If Not (hTokenDuplicate.Equals(IntPtr.Zero)) Then
                CloseHandle(hTokenDuplicate)
                hTokenDuplicate = IntPtr.Zero
            End If

            If Not (hToken.Equals(IntPtr.Zero)) Then
                CloseHandle(hToken)
                hToken = IntPtr.Zero
            End If
        End Try

        Return bAns
    End Function

    Public Sub EndImpersonation()
        ' Checking both the context and the flag makes a call before any start, or a second call,
        ' do nothing.
        If (m_oImpersonationContext IsNot Nothing) AndAlso m_bImpersonationActive Then
            m_oImpersonationContext.Undo()
            m_oImpersonationContext.Dispose()
            m_oImpersonationContext = Nothing
            m_bImpersonationActive = False
        End If
    End Sub

    ''' <summary>
    ''' A Declare without Auto marshals strings as ANSI, which matches the ANSI LogonUserA entry
    ''' point.
    ''' </summary>
    Private Declare Function LogonUserA Lib "advapi32.dll" (ByVal lpszUsername As String, _
        ByVal lpszDomain As String, ByVal lpszPassword As String, _
        ByVal dwLogonType As Integer, ByVal dwLogonProvider As Integer, _
        ByRef phToken As IntPtr) As Integer

    Private Declare Auto Function DuplicateToken Lib "advapi32.dll" (ByVal ExistingTokenHandle As IntPtr, _
        ByVal ImpersonationLevel As SECURITY_IMPERSONATION_LEVEL, _
        ByRef DuplicateTokenHandle As IntPtr) As Integer

    Private Declare Auto Function CloseHandle Lib "kernel32.dll" (ByVal handle As IntPtr) As Long
End Class
