' Reads and rewrites the multi-valued authOrig and unauthOrig attributes of directory accounts
' found by sAMAccountName. Each public method works alone: it builds its own default root entry
' and searcher, finds one user or group, assigns the admin credentials from Settings to the
' returned entry, and either scans the attribute values or rebuilds them in a list and writes the
' list back with CommitChanges. The methods share no state and need no call order. Errors go to a
' message box instead of reaching the caller, so the two query methods return False after a
' failure.
Imports System.Runtime.InteropServices
Imports System.Security.Principal
Imports System.Xml.Serialization
Imports System.DirectoryServices


Partial Public Class MailClass



    ''' <summary>
    ''' Escapes the characters that have meaning inside an LDAP filter value, so user input cannot
    ''' change the filter's structure. Each listed character becomes a backslash plus its two-digit
    ''' hex code and all others pass through unchanged. For example "ana*(x)" becomes
    ''' "ana\2a\28x\29", so the asterisk is matched literally instead of acting as a wildcard.
    ''' </summary>
    Private Shared Function EscapeFilterValue(value As String) As String
        ' Nothing is returned as Nothing and an empty string gives an empty string, so callers
        ' then build a filter with an empty value.
        If value Is Nothing Then Return value
        Dim sb As New System.Text.StringBuilder()
        For Each c As Char In value
            Select Case c
                Case "\"c
                    sb.Append("\5c")
                Case "*"c
                    sb.Append("\2a")
                Case "("c
                    sb.Append("\28")
                Case ")"c
                    sb.Append("\29")
                Case ChrW(0)
                    sb.Append("\00")
                Case Else
                    sb.Append(c)
            End Select
        Next
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Returns True when any authOrig value of the user named userDN contains, as a case-sensitive
    ''' substring, the text that UserClass.GetUserDN returns for userDN2.
    ''' </summary>
    Public Shared Function IsInOrigAuth(userDN As String, userDN2 As String) As Boolean
        Dim response As Boolean = False

        Dim objResult As SearchResult = Nothing
        ' Starts as a real entry so the Dispose call in Finally has an object even when the search
        ' fails or finds nothing.
        Dim objUser As New DirectoryEntry()
        Dim objSearchADAM As DirectorySearcher = Nothing
        Dim objADAM As DirectoryEntry = Nothing

        Try
            ' No path is given, so the searcher starts from the default directory root that
            ' DirectoryServices binds to.
            objADAM = New DirectoryEntry()
            objSearchADAM = New DirectorySearcher(objADAM)
            objSearchADAM.SearchScope = SearchScope.Subtree
            ' The objectClass=user term keeps the search from matching a group that has the same
            ' sAMAccountName.
            objSearchADAM.Filter = "(&(objectClass=user) " + "(sAMAccountName=" + EscapeFilterValue(userDN) + "))"
            objSearchADAM.PropertiesToLoad.Add("authOrig")
            objResult = objSearchADAM.FindOne()
        

            ' No matching account counts as not authorized, with no message shown.
            If objResult Is Nothing Then
                response = False
            Else
                objUser = objResult.GetDirectoryEntry()
                ' The credentials go on the entry returned by the search, so reading its
                ' properties and any later commit use the admin account instead of the process
                ' identity.
                objUser.Username = Settings.adminLogon
                objUser.Password = Settings.adminPassword
                objUser.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
                ' An empty or missing attribute gives no iterations, so the result stays False.
                ' Once a value matches, the result stays True because later values never reset it.
                For Each proxy As String In objUser.Properties("authOrig")
                    If proxy.Contains(UserClass.GetUserDN(userDN2)) Then
                        response = True
                    End If
                Next

            End If
        Catch ex As Exception
            ' Any failure, including one inside GetUserDN, is shown to the user, and the function
            ' then returns whatever the response was at that point.
            MsgBox("Error al añadir el usuario con permisos de envio a: " & ex.ToString())
        Finally
            ' Finally runs on success and on error. The searcher and root entry are disposed here
            ' because each call creates its own.
            objUser.Dispose()
            objADAM.Dispose()
            objSearchADAM.Dispose()
            objResult = Nothing
        End Try

        Return response
    End Function
    ''' <summary>
    ''' Removes from the authOrig values of userDN every value that contains the GetUserDN text for
    ''' userDN2. The comparison is a case-sensitive substring check.
    ''' </summary>
    Public Shared Sub RemoveOrigAuth(userDN As String, userDN2 As String)
        Dim objResult As SearchResult = Nothing
        Dim objUser As New DirectoryEntry()
        Dim objSearchADAM As DirectorySearcher = Nothing
        Dim objADAM As DirectoryEntry = Nothing

        Try
            objADAM = New DirectoryEntry()
            objSearchADAM = New DirectorySearcher(objADAM)
            objSearchADAM.SearchScope = SearchScope.Subtree
            objSearchADAM.Filter = "(&(objectClass=user) " + "(sAMAccountName=" + EscapeFilterValue(userDN) + "))"
            objSearchADAM.PropertiesToLoad.Add("authOrig")
            objResult = objSearchADAM.FindOne()
            ' A missing account leaves objResult as Nothing. This line then throws, and the outer
            ' Catch shows the general message.
            objUser = objResult.GetDirectoryEntry()
            objUser.Username = Settings.adminLogon
            objUser.Password = Settings.adminPassword

            objUser.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            ' The kept values are rebuilt into a new list. Assigning the array then replaces the
            ' whole attribute. If every value matches, an empty array is written.
            Dim newProxyList As New List(Of String)
            For Each proxy As String In objUser.Properties("authOrig")
                If Not proxy.Contains(UserClass.GetUserDN(userDN2)) Then
                    newProxyList.Add(proxy)
                End If
            Next
            objUser.Properties("authOrig").Value = newProxyList.ToArray()

            ' Only these three exception types get the specific messages. Any other commit error
            ' falls through to the outer Catch.
            Try
                objUser.CommitChanges()
            Catch ex As AccessViolationException
                MsgBox("No tiene permisos para quitar el usuario al conjunto de los que se pueden recibir mensajes " & ex.Message())
            Catch ex As FormatException
                MsgBox("El usuario que se quiere quitar al conjunto de los que se pueden recibir mensajes, no tiene el formato adecuado " & ex.Message())
            Catch ex As IndexOutOfRangeException
                MsgBox("El usuario no se puede quitar al conjunto de los que se pueden recibir mensajes, al encontrarse fuera del rango " & ex.Message())
            End Try

        Catch ex As Exception
            MsgBox("Error al añadir el usuario con permisos de envio a: " & ex.ToString())
        Finally
            objUser.Dispose()
            objADAM.Dispose()
            objSearchADAM.Dispose()
            objResult = Nothing
        End Try

    End Sub
    ''' <summary>
    ''' Appends the distinguished name of account userDN2 to the unauthOrig values of user userDN.
    ''' It uses a second search instead of GetUserDN to get that name.
    ''' </summary>
    Public Shared Sub AddOrigUnauth(userDN As String, userDN2 As String)
        Dim objResult As SearchResult = Nothing
        Dim objUser As New DirectoryEntry()
        Dim objUser2 As New DirectoryEntry()
        Dim objSearchADAM As DirectorySearcher = Nothing
        Dim objADAM As DirectoryEntry = Nothing

        Try
            objADAM = New DirectoryEntry()
            objSearchADAM = New DirectorySearcher(objADAM)
            objSearchADAM.SearchScope = SearchScope.Subtree
            objSearchADAM.Filter = "(&(objectClass=user) " + "(sAMAccountName=" + EscapeFilterValue(userDN) + "))"
            objSearchADAM.PropertiesToLoad.Add("unauthOrig")
            objResult = objSearchADAM.FindOne()
            ' The first account's entry is taken now, because objResult is overwritten by the
            ' second search below.
            objUser = objResult.GetDirectoryEntry()
            objUser.Username = Settings.adminLogon
            objUser.Password = Settings.adminPassword

            objUser.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            ' The same searcher is reused. This filter has no objectClass term, so userDN2 may
            ' name a user or a group. PropertiesToLoad now holds both unauthOrig and
            ' distinguishedName.
            objSearchADAM.Filter = "(&(sAMAccountName=" + EscapeFilterValue(userDN2) + "))"
            objSearchADAM.PropertiesToLoad.Add("distinguishedName")
            objResult = objSearchADAM.FindOne()
            objUser2 = objResult.GetDirectoryEntry()
            objUser2.Username = Settings.adminLogon
            objUser2.Password = Settings.adminPassword

            objUser2.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            Dim newOriglist As New List(Of String)
            ' Existing values are copied first so the assignment below keeps them and adds one
            ' value. Nothing checks whether the name is already present, so repeated calls append
            ' it again.
            For Each proxy As String In objUser.Properties("unauthOrig")
                newOriglist.Add(proxy)
            Next
            newOriglist.Add(objUser2.Properties("distinguishedName").Value.ToString())
            objUser.Properties("unauthOrig").Value = newOriglist.ToArray()

            Try
                objUser.CommitChanges()
            Catch ex As AccessViolationException
                MsgBox("No tiene permisos para añadir el usuario al conjunto de los que no se pueden recibir mensajes " & ex.Message())
            Catch ex As FormatException
                MsgBox("El usuario que se quiere añadir al conjunto de los que no se pueden recibir mensajes, no tiene el formato adecuado " & ex.Message())
            Catch ex As IndexOutOfRangeException
                MsgBox("El usuario no se puede añadir al conjunto de los que no se pueden recibir mensajes, al encontrarse fuera del rango " & ex.Message())
            End Try

        Catch ex As Exception
            MsgBox("Error al añadir el usuario con permisos de envio a: " & ex.ToString())
        Finally
            objUser.Dispose()
            objUser2.Dispose()
            objADAM.Dispose()
            objSearchADAM.Dispose()
            objResult = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Same steps as IsInOrigAuth, applied to unauthOrig. It returns True when any value contains
    ''' the GetUserDN text for userDN2, matching case exactly.
    ''' </summary>
    Public Shared Function IsInOrigUnauth(userDN As String, userDN2 As String) As Boolean
        Dim response As Boolean = False

        Dim objResult As SearchResult = Nothing
        Dim objUser As New DirectoryEntry()
        Dim objSearchADAM As DirectorySearcher = Nothing
        Dim objADAM As DirectoryEntry = Nothing

        Try
            objADAM = New DirectoryEntry()
            objSearchADAM = New DirectorySearcher(objADAM)
            objSearchADAM.SearchScope = SearchScope.Subtree
            objSearchADAM.Filter = "(&(objectClass=user) " + "(sAMAccountName=" + EscapeFilterValue(userDN) + "))"
            objSearchADAM.PropertiesToLoad.Add("unauthOrig")
            objResult = objSearchADAM.FindOne()
            If objResult Is Nothing Then
                response = False
            Else
                objUser = objResult.GetDirectoryEntry()
                objUser.Username = Settings.adminLogon
                objUser.Password = Settings.adminPassword
                objUser.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
                For Each proxy As String In objUser.Properties("unauthOrig")
                    If proxy.Contains(UserClass.GetUserDN(userDN2)) Then
                        response = True
                    End If
                Next

            End If
        Catch ex As Exception
            MsgBox("Error al añadir el usuario con permisos de envio a: " & ex.ToString())
        Finally
            objUser.Dispose()
            objADAM.Dispose()
            objSearchADAM.Dispose()
            objResult = Nothing
        End Try

        Return response
    End Function
    ''' <summary>
    ''' Removes from the unauthOrig values of user userDN every value that contains userDN2 itself,
    ''' not a name looked up through GetUserDN.
    ''' </summary>
    Public Shared Sub RemoveOrigUnauth(userDN As String, userDN2 As String)
        Dim objResult As SearchResult = Nothing
        Dim objUser As New DirectoryEntry()
        Dim objSearchADAM As DirectorySearcher = Nothing
        Dim objADAM As DirectoryEntry = Nothing

        Try
            objADAM = New DirectoryEntry()
            objSearchADAM = New DirectorySearcher(objADAM)
            objSearchADAM.SearchScope = SearchScope.Subtree
            objSearchADAM.Filter = "(&(objectClass=user) " + "(sAMAccountName=" + EscapeFilterValue(userDN) + "))"
            objSearchADAM.PropertiesToLoad.Add("unauthOrig")
            objResult = objSearchADAM.FindOne()
            objUser = objResult.GetDirectoryEntry()
            objUser.Username = Settings.adminLogon
            objUser.Password = Settings.adminPassword

            objUser.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            Dim newProxyList As New List(Of String)
            For Each proxy As String In objUser.Properties("unauthOrig")
                ' Both sides are upper-cased, so the match ignores case. For example, userDN2
                ' "cn=ana" removes "CN=Ana,OU=Ventas". It also removes any other value that
                ' contains that text.
                If Not UCase(proxy).Contains(UCase(userDN2)) Then
                    newProxyList.Add(proxy)
                End If
            Next
            objUser.Properties("unauthOrig").Value = newProxyList.ToArray()

            Try
                objUser.CommitChanges()
            Catch ex As AccessViolationException
                MsgBox("No tiene permisos para quitar el usuario al conjunto de los que no se pueden recibir mensajes " & ex.Message())
            Catch ex As FormatException
                MsgBox("El usuario que se quiere quitar al conjunto de los que no se pueden recibir mensajes, no tiene el formato adecuado " & ex.Message())
            Catch ex As IndexOutOfRangeException
                MsgBox("El usuario no se puede quitar al conjunto de los que no se pueden recibir mensajes, al encontrarse fuera del rango " & ex.Message())
            End Try

        Catch ex As Exception
            MsgBox("Error al eliminar el usuario con permisos de envio a: " & ex.ToString())
        Finally
            objUser.Dispose()
            objADAM.Dispose()
            objSearchADAM.Dispose()
            objResult = Nothing
        End Try

    End Sub


    ''' <summary>
    ''' Swaps the whole contents of authOrig and unauthOrig on user userDN in one commit. For
    ''' example, authOrig {A} and unauthOrig {B, C} become authOrig {B, C} and unauthOrig {A}.
    ''' </summary>
    Public Shared Sub ChangeOrigAuth(userDN As String)
        Dim objResult As SearchResult = Nothing
        Dim objUser As New DirectoryEntry()
        Dim objSearchADAM As DirectorySearcher = Nothing
        Dim objADAM As DirectoryEntry = Nothing

        Try
            objADAM = New DirectoryEntry()
            objSearchADAM = New DirectorySearcher(objADAM)
            objSearchADAM.SearchScope = SearchScope.Subtree
            objSearchADAM.Filter = "(&(objectClass=user) " + "(sAMAccountName=" + EscapeFilterValue(userDN) + "))"
            ' Both attributes are requested because both are read and rewritten below.
            objSearchADAM.PropertiesToLoad.Add("authOrig")
            objSearchADAM.PropertiesToLoad.Add("unauthOrig")
            objResult = objSearchADAM.FindOne()
            objUser = objResult.GetDirectoryEntry()
            objUser.Username = Settings.adminLogon
            objUser.Password = Settings.adminPassword

            objUser.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            ' Both lists are copied before either attribute is assigned. Reading unauthOrig after
            ' the first assignment would still work, but reading authOrig after it had been
            ' replaced would lose its old values.
            Dim newOriglist As New List(Of String)
            For Each proxy As String In objUser.Properties("authOrig")
                newOriglist.Add(proxy)
            Next


            Dim newUOrigList As New List(Of String)
            For Each proxy As String In objUser.Properties("unauthOrig")
                newUOrigList.Add(proxy)
            Next

            ' Both assignments are held on the entry until CommitChanges, so the directory
            ' receives the swap as a single update.
            objUser.Properties("authOrig").Value = newUOrigList.ToArray()
            objUser.Properties("unauthOrig").Value = newOriglist.ToArray()


            Try
                objUser.CommitChanges()
            Catch ex As AccessViolationException
                MsgBox("No tiene permisos para cambiar el usuario del conjunto de los que no se pueden recibir mensajes al que solo se pueden recibir mensajes y viceversa " & ex.Message())
            Catch ex As FormatException
                MsgBox("El usuario que se quiere cambiar del conjunto de los que no se pueden recibir mensajes al que solo se pueden recibir mensajes y viceversa, no tiene el formato adecuado " & ex.Message())
            Catch ex As IndexOutOfRangeException
                MsgBox("El usuario no se puede cambiar del conjunto de los que no se pueden recibir mensajes al que solo se pueden recibir mensajes y viceversa, al encontrarse fuera del rango " & ex.Message())
            End Try

        Catch ex As Exception
            MsgBox("Error al añadir el usuario con permisos de envio: " & ex.ToString())
        Finally
            objUser.Dispose()
            objADAM.Dispose()
            objSearchADAM.Dispose()
            objResult = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' The group form of RemoveOrigUnauth. It searches objectClass=group and matches against the
    ''' GetUserDN text for userDN2, ignoring case.
    ''' </summary>
    Public Shared Sub RemoveOrigUnauthGroup(userDN As String, userDN2 As String)
        Dim objResult As SearchResult = Nothing
        Dim objUser As New DirectoryEntry()
        Dim objSearchADAM As DirectorySearcher = Nothing
        Dim objADAM As DirectoryEntry = Nothing

        Try
            objADAM = New DirectoryEntry()
            objSearchADAM = New DirectorySearcher(objADAM)
            objSearchADAM.SearchScope = SearchScope.Subtree
            ' The group filter means a user account with the same sAMAccountName is not selected.
            objSearchADAM.Filter = "(&(objectClass=group) " + "(sAMAccountName=" + EscapeFilterValue(userDN) + "))"
            objSearchADAM.PropertiesToLoad.Add("unauthOrig")
            objResult = objSearchADAM.FindOne()
            objUser = objResult.GetDirectoryEntry()
            objUser.Username = Settings.adminLogon
            objUser.Password = Settings.adminPassword

            objUser.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            Dim newProxyList As New List(Of String)
            For Each proxy As String In objUser.Properties("unauthOrig")
                ' Upper-casing both sides makes this removal ignore case. IsInOrigUnauth, in
                ' contrast, matches case exactly, so a value can be removed here that it would not
                ' report.
                If Not UCase(proxy).Contains(UCase(UserClass.GetUserDN(userDN2))) Then
                    newProxyList.Add(proxy)
                End If
            Next
            objUser.Properties("unauthOrig").Value = newProxyList.ToArray()

            Try
                objUser.CommitChanges()
            Catch ex As AccessViolationException
                MsgBox("No tiene permisos para quitar el usuario al conjunto de los que no se pueden recibir mensajes " & ex.Message())
            Catch ex As FormatException
                MsgBox("El usuario que se quiere quitar al conjunto de los que no se pueden recibir mensajes, no tiene el formato adecuado " & ex.Message())
            Catch ex As IndexOutOfRangeException
                MsgBox("El usuario no se puede quitar al conjunto de los que no se pueden recibir mensajes, al encontrarse fuera del rango " & ex.Message())
            End Try

        Catch ex As Exception
            MsgBox("Error al eliminar el usuario con permisos de envio a: " & ex.ToString())
        Finally
            objUser.Dispose()
            objADAM.Dispose()
            objSearchADAM.Dispose()
            objResult = Nothing
        End Try

    End Sub
    ''' <summary>
    ''' The group form of ChangeOrigAuth. It swaps all authOrig and unauthOrig values of the group
    ''' named userDN.
    ''' </summary>
    Public Shared Sub ChangeOrigAuthGroup(userDN As String)
        Dim objResult As SearchResult = Nothing
        Dim objUser As New DirectoryEntry()
        Dim objSearchADAM As DirectorySearcher = Nothing
        Dim objADAM As DirectoryEntry = Nothing

        Try
            objADAM = New DirectoryEntry()
            objSearchADAM = New DirectorySearcher(objADAM)
            objSearchADAM.SearchScope = SearchScope.Subtree
            objSearchADAM.Filter = "(&(objectClass=group) " + "(sAMAccountName=" + EscapeFilterValue(userDN) + "))"
            objSearchADAM.PropertiesToLoad.Add("authOrig")
            objSearchADAM.PropertiesToLoad.Add("unauthOrig")
            objResult = objSearchADAM.FindOne()
            objUser = objResult.GetDirectoryEntry()
            objUser.Username = Settings.adminLogon
            objUser.Password = Settings.adminPassword

            objUser.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            ' Both snapshots are taken before the assignments, for the same reason as in
            ' ChangeOrigAuth.
            Dim newOriglist As New List(Of String)
            For Each proxy As String In objUser.Properties("authOrig")
                newOriglist.Add(proxy)
            Next


            Dim newUOrigList As New List(Of String)
            For Each proxy As String In objUser.Properties("unauthOrig")
                newUOrigList.Add(proxy)
            Next

            objUser.Properties("authOrig").Value = newUOrigList.ToArray()
            objUser.Properties("unauthOrig").Value = newOriglist.ToArray()


            Try
                ' A failure here leaves both attributes unchanged in the directory, since the swap
                ' is only sent by this call.
                objUser.CommitChanges()
            Catch ex As AccessViolationException
                MsgBox("No tiene permisos para cambiar el usuario del conjunto de los que no se pueden recibir mensajes al que solo se pueden recibir mensajes y viceversa " & ex.Message())
            Catch ex As FormatException
                MsgBox("El usuario que se quiere cambiar del conjunto de los que no se pueden recibir mensajes al que solo se pueden recibir mensajes y viceversa, no tiene el formato adecuado " & ex.Message())
            Catch ex As IndexOutOfRangeException
                MsgBox("El usuario no se puede cambiar del conjunto de los que no se pueden recibir mensajes al que solo se pueden recibir mensajes y viceversa, al encontrarse fuera del rango " & ex.Message())
            End Try

        Catch ex As Exception
            MsgBox("Error al añadir el usuario con permisos de envio: " & ex.ToString())
        Finally
            objUser.Dispose()
            objADAM.Dispose()
            objSearchADAM.Dispose()
            objResult = Nothing
        End Try

    End Sub


End Class
