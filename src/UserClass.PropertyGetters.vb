' Reads one attribute of an Active Directory user account and returns it as text or a Boolean,
' with each function running its own directory search. Every function binds a root DirectoryEntry
' with the admin logon and password from Settings, searches the whole subtree for objects of class
' user that match the supplied name, and uses only the first hit. One function matches on
' givenName and the rest on sAMAccountName. They differ in how the value is read: plain ToString,
' CBool, a refreshed property cache, the last element of a multivalued attribute, or a 64-bit
' integer built from its two halves. The functions share no state, and the exception types they
' catch are reported through a modal MsgBox rather than rethrown.
Imports System
Imports System.Collections.Generic
Imports System.DirectoryServices
Partial Public Class UserClass


    ''' <summary>
    ''' Finds the user by first name rather than account name and returns the attribute as text. It
    ''' returns an empty string when no user matches or when the attribute has no value.
    ''' </summary>
    Public Shared Function GetUserPropertyGN(ByVal UserName As String, ByVal UserProperty As String) As String
        ' A DirectoryEntry created without a path binds to the default naming context of the
        ' current domain, so the subtree search below covers the whole domain.
        Dim dentry As New DirectoryEntry()

        dentry.Username = Settings.adminLogon

        dentry.Password = Settings.adminPassword

        ' The same admin logon, password and Secure Delegation binding are repeated in every
        ' method. A change to how the tool authenticates has to be made in all five.
        dentry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        Dim dsearcher As New DirectorySearcher(dentry)
        ' Several accounts can share a given name, and only the first result the directory returns
        ' is used. Which person that is depends on the order the server returns, not on anything
        ' this code controls.
        dsearcher.Filter = "(&(objectClass=user) (givenName=" & EscapeLdapFilterValue(UserName) & "))"
        dsearcher.SearchScope = SearchScope.Subtree
        ' FindAll gathers every match even though only results(0) is read, so a common first name
        ' costs a larger result set.
        Dim results As SearchResultCollection = dsearcher.FindAll()
        If results.Count = 0 Then
            Return ""
        Else : Dim result As SearchResult = results(0)
            ' GetDirectoryEntry on a search result reuses the credentials of the searcher's root
            ' entry, so this read also runs as the admin logon. Value is Nothing when the
            ' attribute is unset, which leads to the empty string in the Else branch.
            If result.GetDirectoryEntry.Properties(UserProperty).Value IsNot Nothing Then
            Try
                    Return result.GetDirectoryEntry.Properties(UserProperty).Value.ToString
            Catch ex1 As System.FormatException
                    ' Once any of these handlers has shown its message, execution leaves the Try
                    ' and reaches End Function. The caller then receives Nothing, not an empty
                    ' string. The attribute name and the exception text are joined without a
                    ' separator.
                    MsgBox("Error al acceder al atributo del usuario, Error de formato del dato a obtener en  " & UserProperty & ex1.Message)
            Catch ex2 As System.AccessViolationException
                    MsgBox("Error al acceder al atributo del usuario, No tienes permisos para acceder a este dato de " & UserProperty & ex2.Message)
            Catch ex3 As System.ArgumentOutOfRangeException
                    MsgBox("Error al acceder al atributo del usuario, Se ha intentado obtener un dato con un índice fuera de rango " & UserProperty & ex3.Message)
            Catch ex4 As System.OperationCanceledException
                    MsgBox("Error al acceder al atributo del usuario, Se está intentando obtener un dato involucrado en una operación cancelada " & UserProperty & ex4.Message)
            Catch ex5 As System.Data.OperationAbortedException
                    MsgBox("Error al acceder al atributo del usuario, Se está intentando obtener un dato involucrado en una operación abortada " & UserProperty & ex5.Message)
            Catch ex6 As System.OutOfMemoryException
                    MsgBox("Error al acceder al atributo del usuario, La memoria está totalmente ocupada " & UserProperty & ex6.Message)
            Catch ex7 As System.FieldAccessException
                    MsgBox("Error al acceder al atributo del usuario, Error al acceder a al ubicación física del dato " & UserProperty & ex7.Message)
            Catch ex8 As System.MissingFieldException
                    MsgBox("Error al acceder al atributo del usuario, Error al acceder a al ubicación física del dato, no existe " & UserProperty & ex8.Message)
            End Try
        Else : Return ""
        End If
        End If
    End Function

    ''' <summary>
    ''' Returns the attribute of the account with the given sAMAccountName, converted to Boolean.
    ''' </summary>
    Public Shared Function GetUserPropertyBool(ByVal UserName As String, ByVal UserProperty As String) As Boolean
        Dim dentry As New DirectoryEntry()

        dentry.Username = Settings.adminLogon

        dentry.Password = Settings.adminPassword

        dentry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        Dim dsearcher As New DirectorySearcher(dentry)
        dsearcher.Filter = "(&(objectClass=user) (sAMAccountName=" & EscapeLdapFilterValue(UserName) & "))"
        dsearcher.SearchScope = SearchScope.Subtree
        Dim results As SearchResultCollection = dsearcher.FindAll()
        If results.Count = 0 Then
            ' When no account matches, an empty message box is shown and the function ends with
            ' the Boolean default, False.
            MsgBox("")
        Else : Dim result As SearchResult = results(0)
            Try
                ' CBool(Nothing) yields False, so an unset attribute and an attribute holding
                ' False give the same result.
                Return CBool(result.GetDirectoryEntry.Properties(UserProperty).Value)
            Catch ex1 As System.FormatException
                MsgBox("Error al acceder al atributo del usuario, Error de formato del dato a obtener en  " & UserProperty & ex1.Message)
            Catch ex2 As System.AccessViolationException
                MsgBox("Error al acceder al atributo del usuario, No tienes permisos para acceder a este dato de " & UserProperty & ex2.Message)
            Catch ex3 As System.ArgumentOutOfRangeException
                MsgBox("Error al acceder al atributo del usuario, Se ha intentado obtener un dato con un índice fuera de rango " & UserProperty & ex3.Message)
            Catch ex4 As System.OperationCanceledException
                MsgBox("Error al acceder al atributo del usuario, Se está intentando obtener un dato involucrado en una operación cancelada " & UserProperty & ex4.Message)
            Catch ex5 As System.Data.OperationAbortedException
                MsgBox("Error al acceder al atributo del usuario, Se está intentando obtener un dato involucrado en una operación abortada " & UserProperty & ex5.Message)
            Catch ex6 As System.OutOfMemoryException
                MsgBox("Error al acceder al atributo del usuario, La memoria está totalmente ocupada " & UserProperty & ex6.Message)
            Catch ex7 As System.FieldAccessException
                MsgBox("Error al acceder al atributo del usuario, Error al acceder a al ubicación física del dato " & UserProperty & ex7.Message)
            Catch ex8 As System.MissingFieldException
                MsgBox("Error al acceder al atributo del usuario, Error al acceder a al ubicación física del dato, no existe " & UserProperty & ex8.Message)
            End Try
        End If
    End Function

    ''' <summary>
    ''' Reads the attribute after explicitly loading it into the user entry's property cache. It
    ''' returns an empty string when the account is missing or the value is Nothing.
    ''' </summary>
    Public Shared Function GetUserPropertyRefresh(ByVal UserName As String, ByVal UserProperty As String) As String
        Dim dentry As New DirectoryEntry()

        dentry.Username = Settings.adminLogon

        dentry.Password = Settings.adminPassword

        dentry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        Dim dsearcher As New DirectorySearcher(dentry)
        dsearcher.Filter = "(&(objectClass=user) (sAMAccountName=" & EscapeLdapFilterValue(UserName) & "))"
        dsearcher.SearchScope = SearchScope.Subtree
        Dim results As SearchResultCollection = dsearcher.FindAll()
        If results.Count = 0 Then
            Return ""
        Else : Dim deUser As New DirectoryEntry(results(0).Path)
            ' RefreshCache with a single name fetches just that attribute. This is what makes
            ' attributes available that a default property load does not return, such as
            ' constructed ones.
            deUser.RefreshCache(New String() {UserProperty})
            If deUser.Properties(UserProperty).Value IsNot Nothing Then

            Try

                Return deUser.Properties(UserProperty).Value.ToString
            Catch ex1 As System.FormatException
                    MsgBox("Error al acceder al atributo del usuario, Error de formato del dato a obtener en  " & UserProperty & ex1.Message)
            Catch ex2 As System.AccessViolationException
                    MsgBox("Error al acceder al atributo del usuario, No tienes permisos para acceder a este dato de " & UserProperty & ex2.Message)
            Catch ex3 As System.ArgumentOutOfRangeException
                    MsgBox("Error al acceder al atributo del usuario, Se ha intentado obtener un dato con un índice fuera de rango " & UserProperty & ex3.Message)
            Catch ex4 As System.OperationCanceledException
                    MsgBox("Error al acceder al atributo del usuario, Se está intentando obtener un dato involucrado en una operación cancelada " & UserProperty & ex4.Message)
            Catch ex5 As System.Data.OperationAbortedException
                    MsgBox("Error al acceder al atributo del usuario, Se está intentando obtener un dato involucrado en una operación abortada " & UserProperty & ex5.Message)
            Catch ex6 As System.OutOfMemoryException
                    MsgBox("Error al acceder al atributo del usuario, La memoria está totalmente ocupada " & UserProperty & ex6.Message)
            Catch ex7 As System.FieldAccessException
                    MsgBox("Error al acceder al atributo del usuario, Error al acceder a al ubicación física del dato " & UserProperty & ex7.Message)
            Catch ex8 As System.MissingFieldException
                    MsgBox("Error al acceder al atributo del usuario, Error al acceder a al ubicación física del dato, no existe " & UserProperty & ex8.Message)
            End Try
        Else : Return ""
        End If
        End If
    End Function

    ''' <summary>
    ''' Returns the last value of a multivalued attribute as text, or an empty string when the
    ''' account is missing or the attribute is unset. Like the refresh variant, the user entry binds
    ''' with the process's own credentials.
    ''' </summary>
    Public Shared Function GetUserPropertyOIdentifier(ByVal UserName As String, ByVal UserProperty As String) As String
        Dim dentry As New DirectoryEntry()

        dentry.Username = Settings.adminLogon

        dentry.Password = Settings.adminPassword

        dentry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        Dim dsearcher As New DirectorySearcher(dentry)
        dsearcher.Filter = "(&(objectClass=user) (sAMAccountName=" & EscapeLdapFilterValue(UserName) & "))"
        dsearcher.SearchScope = SearchScope.Subtree
        Dim results As SearchResultCollection = dsearcher.FindAll()
        If results.Count = 0 Then
            Return ""
        Else : Dim deUser As New DirectoryEntry(results(0).Path)
            Try

                If deUser.Properties(UserProperty).Value IsNot Nothing Then
                    ' PropertyValueCollection.Value is an Object() array only when the attribute
                    ' holds more than one value, and this cast relies on that. For example, values
                    ' {"a", "b", "c"} give Length 3, and index 2 returns "c".
                    Dim aADObjectIdentifier As Object() = CType(deUser.Properties(UserProperty).Value, Object())
                    Return aADObjectIdentifier(aADObjectIdentifier.Length - 1).ToString
                Else
                    Return ""
                End If
            Catch ex1 As System.FormatException
                MsgBox("Error al acceder al atributo del usuario, Error de formato del dato a obtener en  " & UserProperty & ex1.Message)
            Catch ex2 As System.AccessViolationException
                MsgBox("Error al acceder al atributo del usuario, No tienes permisos para acceder a este dato de " & UserProperty & ex2.Message)
            Catch ex3 As System.ArgumentOutOfRangeException
                MsgBox("Error al acceder al atributo del usuario, Se ha intentado obtener un dato con un índice fuera de rango " & UserProperty & ex3.Message)
            Catch ex4 As System.OperationCanceledException
                MsgBox("Error al acceder al atributo del usuario, Se está intentando obtener un dato involucrado en una operación cancelada " & UserProperty & ex4.Message)
            Catch ex5 As System.Data.OperationAbortedException
                MsgBox("Error al acceder al atributo del usuario, Se está intentando obtener un dato involucrado en una operación abortada " & UserProperty & ex5.Message)
            Catch ex6 As System.OutOfMemoryException
                MsgBox("Error al acceder al atributo del usuario, La memoria está totalmente ocupada " & UserProperty & ex6.Message)
            Catch ex7 As System.FieldAccessException
                MsgBox("Error al acceder al atributo del usuario, Error al acceder a al ubicación física del dato " & UserProperty & ex7.Message)
            Catch ex8 As System.MissingFieldException
                MsgBox("Error al acceder al atributo del usuario, Error al acceder a al ubicación física del dato, no existe " & UserProperty & ex8.Message)
            End Try
        End If
    End Function

    ''' <summary>
    ''' Reads a large-integer attribute and returns its 64-bit value as decimal text. It returns an
    ''' empty string when the account is missing or the attribute is unset.
    ''' </summary>
    Public Shared Function GetUserPropertyLargeInterval(ByVal UserName As String, ByVal UserProperty As String) As String
        Dim dentry As New DirectoryEntry()

        dentry.Username = Settings.adminLogon

        dentry.Password = Settings.adminPassword

        dentry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        Dim dsearcher As New DirectorySearcher(dentry)
        dsearcher.Filter = "(&(objectClass=user) (sAMAccountName=" & EscapeLdapFilterValue(UserName) & "))"
        dsearcher.SearchScope = SearchScope.Subtree
        Dim results As SearchResultCollection = dsearcher.FindAll()
        If results.Count = 0 Then
            Return ""
        Else : Dim deUser As New DirectoryEntry(results(0).Path)

            ' Unlike the refresh and last-value variants, the user entry here gets the admin logon
            ' and Secure Delegation binding as well, so the attribute read runs under the same
            ' account as the search.
            deUser.Username = Settings.adminLogon
            deUser.Password = Settings.adminPassword
            deUser.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            ' A VB array bound of 7 gives eight bytes: four for the low half and four for the high
            ' half of the 64-bit value.
            Dim bytes(7) As Byte
            Try
                ' The directory returns large-integer attributes as an ActiveDs IADsLargeInteger
                ' COM object. CType gives Nothing when the attribute is unset, and both halves
                ' then fall back to 0.
                Dim bcaADsLargeInteger As ActiveDs.IADsLargeInteger = CType(deUser.Properties(UserProperty).Value, ActiveDs.IADsLargeInteger)
                Dim low As Integer = If(bcaADsLargeInteger Is Nothing, 0, bcaADsLargeInteger.LowPart)
                Dim high As Integer = If(bcaADsLargeInteger Is Nothing, 0, bcaADsLargeInteger.HighPart)
                ' Copying bytes rather than computing high * 2^32 + low keeps a negative LowPart
                ' from sign-extending into the high half. For example, HighPart 1 and LowPart -1
                ' give bytes FF FF FF FF 01 00 00 00, which ToInt64 reads as 8589934591.
                BitConverter.GetBytes(low).CopyTo(bytes, 0)
                BitConverter.GetBytes(high).CopyTo(bytes, 4)
                Dim bcaCtimeInFileTime As Long = BitConverter.ToInt64(bytes, 0)
                ' The Nothing check comes only after the conversion, so the guards on low and high
                ' are what keep an unset attribute from throwing. Such an attribute returns an
                ' empty string rather than "0".
                If (deUser.Properties(UserProperty).Value IsNot Nothing) Then
                    Return CStr(bcaCtimeInFileTime)
                Else
                    Return ""
                End If
            Catch ex1 As System.FormatException
                MsgBox("Error al acceder al atributo del usuario, Error de formato del dato a obtener en  " & UserProperty & ex1.Message)
            Catch ex2 As System.AccessViolationException
                MsgBox("Error al acceder al atributo del usuario, No tienes permisos para acceder a este dato de " & UserProperty & ex2.Message)
            Catch ex3 As System.ArgumentOutOfRangeException
                MsgBox("Error al acceder al atributo del usuario, Se ha intentado obtener un dato con un índice fuera de rango " & UserProperty & ex3.Message)
            Catch ex4 As System.OperationCanceledException
                MsgBox("Error al acceder al atributo del usuario, Se está intentando obtener un dato involucrado en una operación cancelada " & UserProperty & ex4.Message)
            Catch ex5 As System.Data.OperationAbortedException
                MsgBox("Error al acceder al atributo del usuario, Se está intentando obtener un dato involucrado en una operación abortada " & UserProperty & ex5.Message)
            Catch ex6 As System.OutOfMemoryException
                MsgBox("Error al acceder al atributo del usuario, La memoria está totalmente ocupada " & UserProperty & ex6.Message)
            Catch ex7 As System.FieldAccessException
                ' This handler's message leaves out the leading text the other handlers use. As in
                ' the other functions, after any handled exception the caller receives Nothing.
                MsgBox("Error al acceder a al ubicación física del dato " & UserProperty & ex7.Message)
            Catch ex8 As System.MissingFieldException
                MsgBox("Error al acceder al atributo del usuario, Error al acceder a al ubicación física del dato, no existe " & UserProperty & ex8.Message)
            End Try
        End If
    End Function
End Class
