' Performs administrative changes on Active Directory objects: reading an object's name, moving,
' renaming and deleting objects, setting a primary group, removing a member from groups, clearing
' an attribute and enabling a disabled account. Most public methods first locate their target with
' a DirectorySearcher filtered on sAMAccountName (groups on cn). Each name passes through
' EscapeLdapFilterValue before it enters a filter. They then bind a DirectoryEntry with the
' administrator logon and password read from Settings and write the change through CommitChanges,
' MoveTo or MoveHere. A target that is not found is reported by message box or console output, and
' the method returns without changing anything; exceptions of the listed types are shown in
' message boxes instead of being rethrown.
Imports System.DirectoryServices
Imports System.Windows.Forms

Partial Public Class GenericClass

#Region "Funciones Genericas"
    ''' <summary>
    ''' Escapes a value for literal use inside an LDAP filter by turning each special character into
    ''' a backslash and its two hex digits, so that "a*b" becomes "a\2ab" and matches only that
    ''' exact text instead of acting as a wildcard. The backslash is escaped too, so escapes already
    ''' present in the input are not read as escapes. A Nothing input returns Nothing.
    ''' </summary>
    Private Shared Function EscapeLdapFilterValue(ByVal value As String) As String
        If value Is Nothing Then Return Nothing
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
                Case ControlChars.NullChar
                    sb.Append("\00")
                Case Else
                    sb.Append(c)
            End Select
        Next
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Binds to the object whose distinguished name is appended to the configured server and
    ''' returns its Name attribute.
    ''' </summary>
    Public Shared Function GetName(ByVal ElementDN As String) As String
        Dim de As New DirectoryEntry("LDAP://" & Settings.ldapServerName & "/" & ElementDN, Settings.adminLogon, Settings.adminPassword, AuthenticationTypes.Secure)
        Dim txtName As String
        de.Username = Settings.adminLogon
        de.Password = Settings.adminPassword
        ' Re-applies the credentials and adds Delegation to the Secure flag passed to the
        ' constructor; these settings take effect because the entry only binds when a property is
        ' first read below.
        de.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        Try
            ' Reading the property makes the first contact with the server, so exceptions of types
            ' not caught here, such as a failed bind or a missing Name value, propagate to the
            ' caller.
            txtName = (de.Properties("Name").Value.ToString)
        Catch ex1 As FormatException
            MsgBox("Error del acceso al" & _
                "nombre del objeto, Error de formato del acceso al nombre del objeto  " + ex1.Message)
        Catch ex2 As AccessViolationException
            MsgBox("Error del acceso al" & _
                "nombre del objeto, No tienes permisos para acceder al nombre del objeto " + ex2.Message)
        Catch ex3 As ArgumentOutOfRangeException
            MsgBox("Error del acceso al" & _
                "nombre del objeto, Se ha intentado obtener un dato con un índice fuera de rango " + ex3.Message)
        Catch ex4 As OperationCanceledException
            MsgBox("Error del acceso al" & _
                "nombre del objeto, Se está intentando obtener un dato involucrado en una operación cancelada " + ex4.Message)
        Catch ex5 As OperationAbortedException
            MsgBox("Error del acceso al" & _
                "nombre del objeto, Se está intentando obtener un dato involucrado en una operación abortada " + ex5.Message)
        Catch ex6 As OutOfMemoryException
            MsgBox("Error del acceso al" & _
                "nombre del objeto, La memoria está totalmente ocupada " + ex6.Message)
        Catch ex7 As FieldAccessException
            MsgBox("Error del acceso al" & _
                "nombre del objeto, Error al acceder a al ubicación física del dato " + ex7.Message)
        Catch ex8 As MissingFieldException
            MsgBox("Error del acceso al" & _
                "nombre del objeto, Error al acceder a al ubicación física del dato, no existe " + ex8.Message)
        End Try
        ' After any caught exception txtName was never assigned, so the caller receives Nothing
        ' once the message box is closed.
        Return txtName
    End Function

#End Region


#Region "Renombrar y mover objetos del AD"


    ''' <summary>
    ''' Moves the first object whose sAMAccountName equals Name into the container whose
    ''' distinguished name is newOU.
    ''' </summary>
    Public Shared Sub MoveTo(ByVal Name As String, ByVal newOU As String)

        ' A pathless entry makes the searcher start at the root of the current domain, so the
        ' search covers the whole domain.
        Dim entry As New DirectoryEntry
        entry.Username = Settings.adminLogon
        entry.Password = Settings.adminPassword
        entry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        Dim search As New System.DirectoryServices.DirectorySearcher()
        search.SearchRoot = entry
        search.Filter = "(&(sAMAccountName=" & EscapeLdapFilterValue(Name) & "))"

        Dim results As SearchResultCollection = search.FindAll()

        ' Only the first match is used; with no match the method writes to the console and does
        ' nothing else.
        If results.Count = 0 Then
            Console.WriteLine("usuario no existe")
        Else
            Dim user As DirectoryEntry = New DirectoryEntry(results(0).Path)
            user.Username = Settings.adminLogon
            user.Password = Settings.adminPassword
            user.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
            Try
                user.MoveTo(New DirectoryEntry("LDAP://" & Settings.ldapServerName & "/" & newOU, Settings.adminLogon, Settings.adminPassword, AuthenticationTypes.Secure))

            Catch ex2 As System.AccessViolationException
                MsgBox("Error al mover un objeto del directorio activo, no tiene permisos para mover el objeto " & ex2.Message)
            Catch ex4 As System.FormatException
                MsgBox("Error al mover un objeto del directorio activo, el formato de la dirección a la que moverlo no es válido " & ex4.Message)
            Catch ex6 As System.ArgumentNullException
                MsgBox("Error al mover un objeto del directorio activo, el formato de la dirección a la que moverlo no puede ser nulo " & ex6.Message)
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Renames the first object whose sAMAccountName equals Name by moving it into its own parent
    ''' under the new relative name "CN=" &amp; newName.
    ''' </summary>
    Public Shared Sub Rename(ByVal Name As String, ByVal newName As String, ByVal tipo As String)
        Dim entry As New DirectoryEntry
        entry.Username = Settings.adminLogon
        entry.Password = Settings.adminPassword
        entry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        Dim search As New System.DirectoryServices.DirectorySearcher()
        search.SearchRoot = entry
        search.Filter = "(&(sAMAccountName=" & EscapeLdapFilterValue(Name) & "))"

        Dim results As SearchResultCollection = search.FindAll()

        If results.Count = 0 Then
            Console.WriteLine("usuario no existe")
        Else
            Dim user As DirectoryEntry = New DirectoryEntry(results(0).Path)
            user.Username = Settings.adminLogon
            user.Password = Settings.adminPassword
            user.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            ' dn keeps the full distinguished name for MoveHere, while path is trimmed below to
            ' the parent's name.
            Dim dn As String = user.Properties("distinguishedName").Value
            Dim path As String = user.Properties("distinguishedName").Value

            ' Drops the first comma-separated component to get the parent: "CN=A,OU=B,DC=C" splits
            ' into three parts, and rejoining parts 1 and 2 gives "OU=B,DC=C".
            Dim oldName() As String = path.Split(","c)
            path = oldName(1)

            For i As Integer = 2 To oldName.Length - 1
                path = path + "," + oldName(i)
            Next

            ' Binds the parent through late-bound ADSI; MoveHere called on the object's current
            ' parent keeps it in place and changes only its relative name.
            Dim parent As Object = GetObject("LDAP://" & Settings.ldapServerName & "/" & path)
            Try
                parent.MoveHere("LDAP://" & Settings.ldapServerName & "/" & dn, "CN=" & newName)

            Catch ex As ArgumentNullException
                MsgBox("Error al renombrar el objeto, No se puede asignar un nombre con valor nulo " + ex.Message)
            Catch ex2 As ArgumentException
                MsgBox("Error al renombrar el objeto, El tipo de dato del nuevo nombre no es válido " + ex2.Message)
            Catch ex3 As DuplicateNameException
                MsgBox("Error al renombrar el objeto, Ya existe un elemento con ese nombre en el directorio activo " + ex3.Message)
            End Try

        End If

    End Sub

#End Region

#Region "Eliminar objetos de una OU"
    ''' <summary>
    ''' Deletes the object whose sAMAccountName equals Name, searching within the container OU,
    ''' which must be a distinguished name.
    ''' </summary>
    Public Shared Sub RemoveFromOU(ByVal Name As String, ByVal OU As String)

        Dim dirEntry As DirectoryEntry = New DirectoryEntry("LDAP://" & Settings.ldapServerName & "/" & OU)
        dirEntry.Username = Settings.adminLogon
        dirEntry.Password = Settings.adminPassword
        dirEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        Dim search As New DirectorySearcher
        Dim removeEntry As DirectoryEntry

        search.SearchRoot = dirEntry
        ' The searcher keeps its default subtree scope, so matches can come from the OU or any
        ' container below it.
        search.Filter = "(&(sAMAccountName=" & EscapeLdapFilterValue(Name) & "))"

        Dim results As SearchResultCollection = search.FindAll()

        If results.Count = 0 Then
            MsgBox("Elemento no existe")
        Else
            ' Objects marked by the directory as critical system objects are refused, and the user
            ' is told why instead of the deletion being attempted.
            If Not results(0).GetDirectoryEntry.Properties("isCriticalSystemObject").Value Then

                removeEntry = New DirectoryEntry(results(0).Path)
                Try
                    ' Removal goes through dirEntry's Children collection, so dirEntry, the OU
                    ' entry, performs the delete.
                    dirEntry.Children.Remove(removeEntry)

                Catch ex1 As AccessViolationException
                    MsgBox("Error al eliminar el objeto, no tiene permisos para eliminar objeto s del directorio activo " + ex1.Message)

                Catch ex2 As ArgumentNullException
                    MsgBox("Error al eliminar el objeto, no se ha encontrado el objeto a eliminar " + ex2.Message)

                Catch ex3 As FormatException
                    MsgBox("Error al eliminar el objeto, el objeto a eliminar no tiene un formato válido " + ex3.Message)

                End Try

            Else
                MsgBox("Ese objeto no se puede eliminar porque es crítico para el buen funcionamiento del directorio activo")
            End If
        End If

    End Sub

#End Region


#Region "Manejo del grupo primario"

    ''' <summary>
    ''' Makes the group whose cn equals grupo the primary group of the object whose sAMAccountName
    ''' equals Name, by writing the group's token into the object's primaryGroupID.
    ''' </summary>
    Public Shared Sub setPrimaryGroup(ByVal Name As String, ByVal grupo As String)
        'grupo representa el grupo al que se quiere añadir al equipo
        Dim result As SearchResult
        Dim grupoToken As Integer

        Dim entry As New DirectoryEntry
        entry.Username = Settings.adminLogon
        entry.Password = Settings.adminPassword
        entry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        Dim ADSearch As New DirectorySearcher(entry)

        ' The group and the object are both searched from the domain root; the first group with
        ' that cn wins if several exist.
        ADSearch.Filter = "(&(objectClass=group) (cn=" + EscapeLdapFilterValue(grupo) & "))"
        ADSearch.SearchScope = DirectoryServices.SearchScope.Subtree

        result = ADSearch.FindOne
        If result Is Nothing Then
            MsgBox("Error, no existe el grupo " & grupo)
            Exit Sub
        End If

        Dim groupEntry As New DirectoryEntry(result.Path)
        groupEntry.Username = Settings.adminLogon
        groupEntry.Password = Settings.adminPassword
        groupEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        ' primaryGroupToken is computed by the directory and is returned only when requested
        ' explicitly, so it is loaded here before it is read.
        groupEntry.RefreshCache(New String() {"primaryGroupToken"})
        grupoToken = groupEntry.Properties("primaryGroupToken").Value

        ' The same searcher is reused with a new filter; its root and scope are unchanged.
        ADSearch.Filter = "(sAMAccountName=" & EscapeLdapFilterValue(Name) & ")"

        ADSearch.SearchScope = DirectoryServices.SearchScope.Subtree

        Dim resultado As SearchResult = ADSearch.FindOne()
        If resultado Is Nothing Then
            MsgBox("Error, no existe " & Name)
            Exit Sub
        End If

        Dim myUserEntry As New DirectoryEntry(resultado.Path)
        myUserEntry.Username = Settings.adminLogon
        myUserEntry.Password = Settings.adminPassword
        myUserEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        ' The directory accepts this value only if the object is already a member of the group, so
        ' callers must add the membership before calling this method.
        myUserEntry.Properties("primaryGroupID").Value = grupoToken
        Try
            myUserEntry.CommitChanges()

        Catch ex3 As AccessViolationException
            MsgBox("Error, no tiene permisos para establecer el grupo primario del equipo " + ex3.Message)

        Catch ex4 As ArgumentNullException
            MsgBox("Error, no se puede asignar un null como grupo primario del equipo " + ex4.Message)

        Catch ex5 As FormatException
            MsgBox("Error, el formato del grupo que se quiere asignar al equipo no es aceptable " + ex5.Message)

        End Try

    End Sub

#End Region

#Region "Manejo de propiedades"

    ''' <summary>
    ''' Removes the object whose sAMAccountName equals Name from the member list of every group
    ''' whose cn equals Group, matching members by the object's distinguished name.
    ''' </summary>
    Public Shared Sub RemoveMemberOfGroup(ByVal Name As String, ByVal Group As String)
        ' Creamos un objeto DirectorySearcher vacío.
        Dim entry As New DirectoryEntry
        entry.Username = Settings.adminLogon
        entry.Password = Settings.adminPassword
        entry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        Dim ADSearch As New DirectorySearcher(entry)
        Dim ADSearch2 As New DirectorySearcher(entry)

        ADSearch2.Filter = "(sAMAccountName=" & EscapeLdapFilterValue(Name) & ")"
        ADSearch2.SearchScope = DirectoryServices.SearchScope.Subtree

        ' The object is looked up first because group members are stored as distinguished names,
        ' not as account names.
        Dim resultados2 As SearchResultCollection = ADSearch2.FindAll()
        If resultados2.Count = 0 Then
            MsgBox("No encuentro " & Name)
            Exit Sub
        End If

        Dim entradaUsuario As New DirectoryEntry(resultados2(0).Path)

        Dim userToRemove As String = entradaUsuario.Properties("distinguishedName").Value.ToString

        ADSearch.Filter = "(&(objectClass=group) (cn=" + EscapeLdapFilterValue(Group) & "))"
        ADSearch.SearchScope = DirectoryServices.SearchScope.Subtree

        ' All matching groups are processed, so groups sharing a cn in different containers each
        ' lose the member.
        Dim resultados As SearchResultCollection = ADSearch.FindAll
        If resultados.Count > 0 Then

            For Each resLinear As SearchResult In resultados
                Dim myUserEntry As New DirectoryEntry(resLinear.Path)
                myUserEntry.Username = Settings.adminLogon
                myUserEntry.Password = Settings.adminPassword
                myUserEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
                ' Loads the member attribute fresh from the server before it is rebuilt. A group
                ' without members has nothing to remove.
                myUserEntry.RefreshCache(New String() {"member"})
                If myUserEntry.Properties("member").Count = 0 Then Continue For
                ' A multi-valued member attribute comes back as an array of objects, while a
                ' single member comes back as a plain String, so the two shapes are handled
                ' separately.
                If myUserEntry.Properties("member").Value.GetType IsNot GetType(String) Then
                    Dim gMembers() As Object = myUserEntry.Properties("member").Value 'object is an array of strings
                    Dim newMembers(gMembers.Length - 1) As String
                    If gMembers IsNot Nothing Then
                        ' The list is rebuilt without the target: members {A, B, C} with B removed
                        ' are cleared and then A and C are added back, and the commit below writes
                        ' the new list. The comparison is an exact string match on the
                        ' distinguished name.
                        myUserEntry.Properties("member").Clear()
                        Dim j As Integer = 0
                        For i As Integer = 0 To gMembers.Length - 1
                            If gMembers(i).ToString <> userToRemove Then
                                myUserEntry.Properties("member").Add(gMembers(i))
                                j = j + 1
                            End If
                        Next

                    End If
                ElseIf myUserEntry.Properties("member").Value.ToString = userToRemove Then
                    ' A group whose only member is the target ends up with an empty member list;
                    ' if that member is someone else, the list is left as it was.
                    myUserEntry.Properties("member").Clear()
                End If
                Try
                    ' Each group is committed separately, so a failure on one group is shown and
                    ' the loop continues with the next group.
                    myUserEntry.CommitChanges()
                Catch ex1 As AccessViolationException
                    MsgBox("No tiene permisos para establecer que el equipo deje de ser miembro del grupo " + ex1.Message)
                Catch ex2 As ArgumentNullException
                    MsgBox("Error al establecer que el equipo deje de ser miembro del grupo, el grupo o el equipo es nulo " + ex2.Message)
                Catch ex3 As FormatException
                    MsgBox("Error al establecer que el equipo deje de ser miembro del grupo, el grupo o el equipo no tiene un formato válido " + ex3.Message)
                End Try

            Next
        Else
            MsgBox("No encuentro grupo")
        End If
    End Sub

    ''' <summary>
    ''' Removes every value of the attribute named UserProperty from the first object whose
    ''' sAMAccountName equals UserName.
    ''' </summary>
    Public Shared Sub ClearProperty(ByVal UserName As String, ByVal UserProperty As String)
        Dim de As New DirectoryEntry
        de.Username = Settings.adminLogon
        de.Password = Settings.adminPassword
        de.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        Dim ADSearch As New DirectorySearcher(de)
        ADSearch.Filter = "(sAMAccountName=" & EscapeLdapFilterValue(UserName) & ")"
        ADSearch.SearchScope = DirectoryServices.SearchScope.Subtree
        Dim resultados As SearchResultCollection = ADSearch.FindAll()

        If resultados.Count = 0 Then
            MsgBox("Error obteniendo datos")
        Else

            Dim myUserEntry As New DirectoryEntry(resultados(0).Path)
            myUserEntry.Username = Settings.adminLogon
            myUserEntry.Password = Settings.adminPassword
            myUserEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
            ' Clear only changes the cached property; the directory is updated by CommitChanges,
            ' and an error there leaves the stored values untouched.
            myUserEntry.Properties(UserProperty).Clear()
            Try
                myUserEntry.CommitChanges()
            Catch ex1 As AccessViolationException
                MsgBox("No tiene permisos para eliminar los elementos de " + UserProperty + ex1.Message)
            Catch ex2 As ArgumentNullException
                MsgBox("No tiene permisos para eliminar los elementos de una propiedad que es nula " + ex2.Message)
            End Try
            ' Close releases the bound entry whether or not the commit succeeded, since both
            ' exceptions are caught above.
            myUserEntry.Close()
        End If
    End Sub
#End Region

#Region "Activar cuentas deshabilitadas"
    ''' <summary>
    ''' Enables the account whose sAMAccountName equals Name by clearing bit 2 of userAccountControl
    ''' while keeping every other flag.
    ''' </summary>
    Public Shared Sub EnableAccount(ByVal Name As String)
        Dim adEntry As New DirectoryEntry
        adEntry.Username = Settings.adminLogon
        adEntry.Password = Settings.adminPassword

        Dim ADSearch As New DirectorySearcher(adEntry)

        Dim SearchResult As SearchResult
        ADSearch.Filter = "(SAMAccountName=" + EscapeLdapFilterValue(Name) & ")"
        ADSearch.SearchScope = DirectoryServices.SearchScope.Subtree

        SearchResult = ADSearch.FindOne()
        'find the user
        If (Not SearchResult Is Nothing) Then
            ' if the user was found, get the path.
            Dim userEntry As DirectoryEntry
            userEntry = New DirectoryEntry(SearchResult.Path)
            userEntry.Username = Settings.adminLogon
            userEntry.Password = Settings.adminPassword
            ' The flag word is read as an Integer from the bound entry; the first commit below
            ' writes it back unchanged.
            Dim flags As Integer = CInt(userEntry.Properties("userAccountControl").Value)
            Dim newVal As Integer
            'En esta operación 1 es el SCRIPT, 2 es la ACCOUNTDISABLE, 512 es la NormalAccount, 10 es la HomeDirRequired y 65536 es la DontExpirePassword
            userEntry.Properties("userAccountControl").Value = flags

            Try
                userEntry.CommitChanges()

            Catch ex1 As AccessViolationException
                MsgBox("Error al habilitar la cuenta, no tiene permisos para habilitar la cuenta " + ex1.Message)

            Catch ex2 As ConstraintException
                MsgBox("Error al habilitar la cuenta, el habilitar la cuenta viola una regla preexistente " + ex2.Message)

            Catch ex3 As ArgumentNullException
                MsgBox("Error al habilitar la cuenta, no se ha encontrado el objeto a habilitar " + ex3.Message)

            End Try


            ' Reads back the value cached by the first write, which left the flags as they were.
            newVal = CInt(userEntry.Properties("userAccountControl").Value)

            ' Masking with Not 2 clears only that bit: 514 (512 + 2) becomes 512, and a value
            ' without the bit stays the same.
            userEntry.Properties("userAccountControl").Value = newVal And (Not 2)

            Try
                userEntry.CommitChanges()

            Catch ex1 As AccessViolationException
                MsgBox("Error al habilitar la cuenta, no tiene permisos para habilitar la cuenta " + ex1.Message)

            Catch ex2 As ConstraintException
                MsgBox("Error al habilitar la cuenta, el habilitar la cuenta viola una regla preexistente " + ex2.Message)

            Catch ex3 As ArgumentNullException
                MsgBox("Error al habilitar la cuenta, no se ha encontrado el objeto a habilitar " + ex3.Message)

            End Try
            userEntry.Close()
        Else
            MsgBox("Usuario no existe")
        End If
        ' Closes the search root entry after both commits; userEntry was already closed in the
        ' found branch.
        adEntry.Close()

    End Sub

#End Region

End Class
