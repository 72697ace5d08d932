' Stand-in for the Windows computers of the network: the computer NAME is the folder \NAME (/NAME) of this machine.
Friend Module Hosts

    ''' <summary>A path as System.IO takes it here: \\NAME\x\y is /NAME/x/y outside Windows.</summary>
    Function LocalPath(path As String) As String
        If path Is Nothing OrElse IO.Path.DirectorySeparatorChar = "\"c Then Return path
        path = path.Replace("\"c, "/"c)
        If path.StartsWith("//") Then path = path.Substring(1)
        Return path
    End Function

    Function IsLocal(computer As String) As Boolean
        Return computer = "" OrElse computer = "." OrElse String.Equals(computer, "localhost", StringComparison.OrdinalIgnoreCase) _
            OrElse String.Equals(computer, Environment.MachineName, StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>The folder that holds computer's disks and shares; a computer without one answers as one that is off.</summary>
    Function ComputerFolder(computer As String) As String
        Dim folder As String = LocalPath("\\" & computer)
        If computer.IndexOfAny("\/:*?""<>|".ToCharArray()) >= 0 OrElse Not IO.Directory.Exists(folder) Then
            Throw New Runtime.InteropServices.COMException("The RPC server is unavailable. (Exception from HRESULT: 0x800706BA)", &H800706BA)
        End If
        Return folder
    End Function

End Module
