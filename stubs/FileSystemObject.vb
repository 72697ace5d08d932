' Stand-in for the COM Scripting.FileSystemObject (Windows scripting runtime), over System.IO.
Namespace Scripting

    <Runtime.InteropServices.ComVisible(True), Runtime.InteropServices.ProgId("Scripting.FileSystemObject")>
    Public Class FileSystemObject
        ''' <summary>Opens a text file for reading (IOMode 1, ForReading).</summary>
        Public Function OpenTextFile(FileName As String, Optional IOMode As Integer = 1) As TextStream
            ' Only mode 1 is served in this stub, which lacks Create and Format; the real
            ' OpenTextFile also writes (2) and appends (8).
            If IOMode <> 1 Then Throw New ArgumentException("Only ForReading (1) is served", "IOMode")
            Dim path As String = Hosts.LocalPath(FileName)
            If Not IO.File.Exists(path) Then Throw New Runtime.InteropServices.COMException("File not found", &H800A0035)
            Return New TextStream(New IO.StreamReader(path, Text.Encoding.Default, True))
        End Function

        Public Function GetFolder(FolderPath As String) As Folder
            Dim path As String = Hosts.LocalPath(FolderPath)
            If Not IO.Directory.Exists(path) Then Throw New Runtime.InteropServices.COMException("Path not found", &H800A004C)
            Return New Folder(New IO.DirectoryInfo(path))
        End Function
    End Class

    Public Class TextStream
        Private ReadOnly _reader As IO.StreamReader

        Friend Sub New(reader As IO.StreamReader)
            _reader = reader
        End Sub

        Public ReadOnly Property AtEndOfStream As Boolean
            Get
                Return _reader.Peek() < 0
            End Get
        End Property

        Public Function ReadLine() As String
            If AtEndOfStream Then Throw New Runtime.InteropServices.COMException("Input past end of file", &H800A003E)
            Return _reader.ReadLine()
        End Function

        Public Sub Close()
            _reader.Dispose()
        End Sub
    End Class

    Public Class File
        Protected ReadOnly Info As IO.FileSystemInfo

        Friend Sub New(info As IO.FileSystemInfo)
            Me.Info = info
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return Info.Name
            End Get
        End Property

        Public ReadOnly Property Path As String
            Get
                Return Info.FullName
            End Get
        End Property

        ''' <summary>ReadOnly 1, Hidden 2, System 4, Directory 16, Archive 32, Alias 1024, Compressed 2048: the same bits as FileAttributes.</summary>
        Public ReadOnly Property Attributes As Integer
            Get
                Return CInt(Info.Attributes) And &HC37
            End Get
        End Property
    End Class

    Public Class Folder
        Inherits File

        Friend Sub New(info As IO.DirectoryInfo)
            MyBase.New(info)
        End Sub

        Public ReadOnly Property Files As List(Of File)
            Get
                ' This stub gives a List indexed by position, unlike the real Files collection,
                ' which is keyed by file name.
                Return DirectCast(Info, IO.DirectoryInfo).GetFiles().Select(Function(f) New File(f)).ToList()
            End Get
        End Property

        Public ReadOnly Property SubFolders As List(Of Folder)
            Get
                Return DirectCast(Info, IO.DirectoryInfo).GetDirectories().Select(Function(d) New Folder(d)).ToList()
            End Get
        End Property
    End Class

End Namespace
