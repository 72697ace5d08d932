' Stand-in for WMI scripting (COM "WbemScripting.SWbemLocator") and its StdRegProv, over Microsoft.Win32.Registry.
Namespace WbemScripting

    <Runtime.InteropServices.ComVisible(True), Runtime.InteropServices.ProgId("WbemScripting.SWbemLocator")>
    Public Class SWbemLocator
        ''' <summary>Connects to a namespace of a computer; credentials are taken as given (no sign-in here).</summary>
        Public Function ConnectServer(Optional strServer As String = "", Optional strNamespace As String = "",
                                      Optional strUser As String = "", Optional strPassword As String = "") As SWbemServices
            If Not String.Equals(strNamespace, "root\default", StringComparison.OrdinalIgnoreCase) Then
                Throw New Runtime.InteropServices.COMException("Invalid namespace ", &H8004100E)
            End If
            If Hosts.IsLocal(strServer) Then
                If Not String.IsNullOrEmpty(strUser) Then Throw New Runtime.InteropServices.COMException("User credentials cannot be used for local connections ", &H80041064)
                strServer = Environment.MachineName
            End If
            Hosts.ComputerFolder(strServer)
            ' Whatever server is named, the services returned read this machine's
            ' HKEY_CURRENT_USER through StdRegProv, where WMI reads the registry of the computer
            ' it connected to.
            Return New SWbemServices()
        End Function
    End Class

    Public Class SWbemServices
        Public Function [Get](strObjectPath As String) As Object
            ' Only StdRegProv is found here; WMI's Get also returns other classes and instance
            ' paths, which throw 0x80041002 in this stub.
            If String.Equals(strObjectPath, "StdRegProv", StringComparison.OrdinalIgnoreCase) Then Return New StdRegProv()
            Throw New Runtime.InteropServices.COMException("Not found ", &H80041002)
        End Function
    End Class

    ''' <summary>
    ''' The registry provider: each method returns 0 on success or a Windows error code, and hands the value
    ''' back in its last argument (Null, i.e. DBNull, when there is none).
    ''' </summary>
    Public Class StdRegProv
        Private Const ERROR_FILE_NOT_FOUND As Integer = 2
        Private Const ERROR_INVALID_PARAMETER As Integer = 87

        ''' <summary>HKEY_CURRENT_USER, the one hive the program reads and writes.</summary>
        Private Shared Function Hive(hDefKey As Object) As Microsoft.Win32.RegistryKey
            ' Any hive other than HKEY_CURRENT_USER, such as HKEY_LOCAL_MACHINE, which the real
            ' StdRegProv reads, gives error 87 here.
            If (CLng(hDefKey) And &HFFFFFFFFL) = &H80000001L Then Return Microsoft.Win32.Registry.CurrentUser
            Return Nothing
        End Function

        Private Shared Function Read(hDefKey As Object, sSubKeyName As String, sValueName As String, kind As Microsoft.Win32.RegistryValueKind, ByRef value As Object) As Integer
            value = DBNull.Value
            Dim root As Microsoft.Win32.RegistryKey = Hive(hDefKey)
            If root Is Nothing Then Return ERROR_INVALID_PARAMETER
            Using key As Microsoft.Win32.RegistryKey = root.OpenSubKey(sSubKeyName)
                If key Is Nothing OrElse key.GetValue(sValueName) Is Nothing OrElse key.GetValueKind(sValueName) <> kind Then Return ERROR_FILE_NOT_FOUND
                value = key.GetValue(sValueName)
            End Using
            Return 0
        End Function

        ''' <summary>Writes into an existing key only, as StdRegProv does (CreateKey makes keys).</summary>
        Private Shared Function Write(hDefKey As Object, sSubKeyName As String, sValueName As String, value As Object, kind As Microsoft.Win32.RegistryValueKind) As Integer
            Dim root As Microsoft.Win32.RegistryKey = Hive(hDefKey)
            If root Is Nothing Then Return ERROR_INVALID_PARAMETER
            Using key As Microsoft.Win32.RegistryKey = root.OpenSubKey(sSubKeyName, True)
                If key Is Nothing Then Return ERROR_FILE_NOT_FOUND
                key.SetValue(If(sValueName, ""), value, kind)
            End Using
            Return 0
        End Function

        Public Function GetDWORDValue(hDefKey As Object, sSubKeyName As String, sValueName As String, ByRef uValue As Object) As Integer
            Return Read(hDefKey, sSubKeyName, sValueName, Microsoft.Win32.RegistryValueKind.DWord, uValue)
        End Function

        Public Function GetStringValue(hDefKey As Object, sSubKeyName As String, sValueName As String, ByRef sValue As Object) As Integer
            Return Read(hDefKey, sSubKeyName, sValueName, Microsoft.Win32.RegistryValueKind.String, sValue)
        End Function

        Public Function SetDWORDValue(hDefKey As Object, sSubKeyName As String, sValueName As String, uValue As Object) As Integer
            Return Write(hDefKey, sSubKeyName, sValueName, CInt(uValue), Microsoft.Win32.RegistryValueKind.DWord)
        End Function

        Public Function SetStringValue(hDefKey As Object, sSubKeyName As String, sValueName As String, sValue As Object) As Integer
            Return Write(hDefKey, sSubKeyName, sValueName, CStr(sValue) & "", Microsoft.Win32.RegistryValueKind.String)
        End Function
    End Class

End Namespace
