' Stand-in for System.Management (WMI; Mono's throws NotImplementedException): Win32_Share lists the folders of \\SERVER\.
Namespace System.Management

    Public Enum ImpersonationLevel
        [Default] = 0
        Anonymous = 1
        Identify = 2
        Impersonate = 3
        [Delegate] = 4
    End Enum

    Public Class ConnectionOptions
        Public Property Username As String
        Public Property Password As String
        Public Property Impersonation As ImpersonationLevel = ImpersonationLevel.Impersonate
    End Class

    Public Class ManagementException
        Inherits SystemException
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class ManagementScope
        Private ReadOnly _path As String
        Private ReadOnly _options As ConnectionOptions
        Friend Server As String
        Friend NamespacePath As String
        Friend Folder As String

        Public Sub New(path As String, options As ConnectionOptions)
            _path = path
            _options = If(options, New ConnectionOptions())
        End Sub

        Public ReadOnly Property IsConnected As Boolean
            Get
                Return Folder IsNot Nothing
            End Get
        End Property

        ''' <summary>Path is \\server\namespace (or just namespace for this computer).</summary>
        Public Sub Connect()
            Dim p As String = _path.Replace("/"c, "\"c)
            Dim server As String = "."
            If p.StartsWith("\\") Then
                Dim cut As Integer = p.IndexOf("\"c, 2)
                If cut < 0 Then cut = p.Length
                server = p.Substring(2, cut - 2)
                p = p.Substring(Math.Min(cut + 1, p.Length))
            End If
            If Not (String.Equals(p, "root\cimv2", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(p, "root\default", StringComparison.OrdinalIgnoreCase)) Then
                Throw New ManagementException("Invalid namespace ")
            End If
            If Hosts.IsLocal(server) AndAlso Not String.IsNullOrEmpty(_options.Username) Then
                Throw New ManagementException("User credentials cannot be used for local connections ")
            End If
            Folder = Hosts.ComputerFolder(If(Hosts.IsLocal(server), Environment.MachineName, server))
            Server = server
            NamespacePath = p
        End Sub
    End Class

    Public Class ObjectQuery
        Public Property QueryString As String
        Public Sub New(query As String)
            QueryString = query
        End Sub
    End Class

    Public Class ManagementObject
        Private ReadOnly _values As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        Friend Sub New(values As IDictionary(Of String, Object))
            For Each kv In values
                _values(kv.Key) = kv.Value
            Next
        End Sub

        Public Function GetPropertyValue(propertyName As String) As Object
            If Not _values.ContainsKey(propertyName) Then Throw New ManagementException("Not found ")
            Return _values(propertyName)
        End Function

        Default Public ReadOnly Property Item(propertyName As String) As Object
            Get
                Return GetPropertyValue(propertyName)
            End Get
        End Property
    End Class

    Public Class ManagementObjectCollection
        Implements IEnumerable
        Private ReadOnly _items As List(Of ManagementObject)

        Friend Sub New(items As List(Of ManagementObject))
            _items = items
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _items.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _items.GetEnumerator()
        End Function
    End Class

    Public Class ManagementObjectSearcher
        Private ReadOnly _scope As ManagementScope
        Private ReadOnly _query As ObjectQuery

        Public Sub New(scope As ManagementScope, query As ObjectQuery)
            _scope = scope
            _query = query
        End Sub

        ''' <summary>Answers "SELECT * FROM Win32_Share": one share per folder of the server.</summary>
        Public Function [Get]() As ManagementObjectCollection
            ' Only a bare SELECT * FROM one class is understood here; property lists, WHERE
            ' clauses and other WQL that System.Management hands on to WMI are refused as Invalid
            ' query in this stub.
            Dim m = Text.RegularExpressions.Regex.Match(_query.QueryString, "^\s*SELECT\s+\*\s+FROM\s+(\w+)\s*$", Text.RegularExpressions.RegexOptions.IgnoreCase)
            If Not m.Success Then Throw New ManagementException("Invalid query ")
            If Not _scope.IsConnected Then _scope.Connect()
            If Not (String.Equals(m.Groups(1).Value, "Win32_Share", StringComparison.OrdinalIgnoreCase) _
                    AndAlso String.Equals(_scope.NamespacePath, "root\cimv2", StringComparison.OrdinalIgnoreCase)) Then
                Throw New ManagementException("Invalid class ")
            End If
            Dim shares As New List(Of ManagementObject)
            ' Shares are made from the subfolders of the server's folder, each holding only Name
            ' and Path, whereas a real Win32_Share object also carries properties such as Caption,
            ' Description and Type.
            For Each dir As String In IO.Directory.GetDirectories(_scope.Folder)
                Dim values As New Dictionary(Of String, Object)
                values("Name") = IO.Path.GetFileName(dir)
                values("Path") = dir
                shares.Add(New ManagementObject(values))
            Next
            Return New ManagementObjectCollection(shares)
        End Function
    End Class

End Namespace
