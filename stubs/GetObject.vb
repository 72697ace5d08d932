' Stand-in for GetObject("LDAP://...") (ADSI's moniker binding) over the stand-in directory; other monikers go on to Microsoft.VisualBasic.
Public Module AdsiMonikers

    ''' <summary>Bound in preference to Interaction.GetObject, so the program's GetObject calls reach the stand-in directory.</summary>
    Public Function GetObject(Optional ByVal PathName As String = Nothing, Optional ByVal [Class] As String = Nothing) As Object
        If PathName IsNot Nothing AndAlso PathName.StartsWith("LDAP:", StringComparison.OrdinalIgnoreCase) Then
            Return New System.DirectoryServices.DirectoryEntry(PathName).NativeObject
        End If
        Return Interaction.GetObject(PathName, [Class])
    End Function

End Module
