Imports System.DirectoryServices

Partial Public Class UserClass


    ''' <summary>
    ''' Clase para obtener las clases y funciones que trabajan con el active directory, para gestionar los usuarios
    ''' </summary>

    'Escapes the characters that have a special meaning inside an LDAP search filter
    Private Shared Function EscapeLdapFilterValue(ByVal value As String) As String
        ' Nothing yields an empty string instead of throwing, so every caller still builds a
        ' complete filter.
        If value Is Nothing Then Return ""
        Dim sb As New System.Text.StringBuilder()
        For Each ch As Char In value
            Select Case ch
                Case "\"c
                    ' Each special character becomes a backslash plus its two-digit hex code, so
                    ' "a*b" is searched as "a\2ab" and matches only that literal name. The
                    ' backslash itself is escaped too; otherwise an input such as "\2a" would be
                    ' read as an escaped asterisk.
                    sb.Append("\5c")
                Case "*"c
                    sb.Append("\2a")
                Case "("c
                    sb.Append("\28")
                Case ")"c
                    sb.Append("\29")
                ' A NUL character is written as \00 like the other special characters.
                Case ChrW(0)
                    sb.Append("\00")
                Case Else
                    sb.Append(ch)
            End Select
        Next
        Return sb.ToString()
    End Function

    'Method to set the primary group of a user
    Public Shared Sub setPrimaryGroup(ByVal Usuario As String, ByVal grupo As String)
        'In this part of code the number of the PrimaryGroupToken is obtained
        Dim grupoDirectoryEntry = New DirectoryEntry()
        grupoDirectoryEntry.Username = Settings.adminLogon
        grupoDirectoryEntry.Password = Settings.adminPassword
        grupoDirectoryEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        ' The same searcher serves the group search and then the user search. Each search sets its
        ' own Filter and SearchScope, so the second search does not keep the group filter. When
        ' either the group or the user is not found, a message says so and nothing is changed.
        Dim grupoDirectorySearcher = New DirectorySearcher(grupoDirectoryEntry)
        Dim grupoResult As SearchResult
        ' The user's primaryGroupID must hold this number, the group's primaryGroupToken, not the
        ' group's name. The token is a constructed attribute, which is why it is requested
        ' explicitly with RefreshCache before it is read.
        Dim primaryGroupToken As Integer
        Dim grupoDerectoryResult As DirectoryEntry

        'The same searcher is used later to find the user whose primary group is changed
        Dim userResult As SearchResult
        Dim userDirectoryResult As DirectoryEntry

        ' To get the primaryGroupToken property of the group
        'the primarygroup that is a group, not a user and so it has is searched by his group's structure
        'filter ( objectclass= group)( cn = name of the group)
        grupoDirectorySearcher.Filter = "(&(objectClass=group) (cn=" & EscapeLdapFilterValue(grupo) & "))"
        'Condition of search that makes the method search through all the levels of the OU
        grupoDirectorySearcher.SearchScope = SearchScope.Subtree
        'To get the first result of the search
        grupoResult = grupoDirectorySearcher.FindOne
        If grupoResult Is Nothing Then
            MsgBox("Error, no existe el grupo " & grupo)
            Exit Sub
        End If
        'Asigning the DirectoryEntry to the m result
        grupoDerectoryResult = New DirectoryEntry(grupoResult.Path)

        'We need to refresh the cache of the properties of the group
        'We do that asigning the change and refreshing it
        grupoDerectoryResult.RefreshCache(New String() {"primaryGroupToken"})
        'And asigning the number in the variable primaryGroupToken
        primaryGroupToken = grupoDerectoryResult.Properties("primaryGroupToken").Value

        'And we use the previase method to afind the capability to modify the primary group property of
        'The user searching for it
        'filter ( objectClass= user)( sAMAccountName = "Usuario")
        grupoDirectorySearcher.Filter = "(&(objectClass=user) (sAMAccountName=" & EscapeLdapFilterValue(Usuario) & "))"
        'Condition of search that makes the method search through all the levels of the OU
        grupoDirectorySearcher.SearchScope = SearchScope.Subtree
        'To get the first result of the search
        userResult = grupoDirectorySearcher.FindOne
        If userResult Is Nothing Then
            MsgBox("Error, no existe el usuario " & Usuario)
            Exit Sub
        End If
        'Asigning the DirectoryEntry to the m result
        userDirectoryResult = New DirectoryEntry(userResult.Path)
        'We add the administrator credentials from the settings to be able to modify the user
        userDirectoryResult.Username = Settings.adminLogon
        userDirectoryResult.Password = Settings.adminPassword
        userDirectoryResult.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        'Asignment of the primary group of the user as the primarytokenGroup of the group object
        userDirectoryResult.Properties("primaryGroupID").Value = primaryGroupToken

        'Message to show the change was made
        MsgBox(userDirectoryResult.Properties("primaryGroupID").Value & " tiene que ser " & primaryGroupToken)

        ' The message above reads back the local property cache, so it shows the new ID even when
        ' this commit then fails. Only the three listed exception types are caught; any other
        ' error, such as a DirectoryServicesCOMException, reaches the caller.
        Try
            'To commi all the changes in the properties asigned
            userDirectoryResult.CommitChanges()
        Catch err As AccessViolationException
            MsgBox("Error, no tiene permisos para establecer el grupo primario del usuario " & err.Message)
        Catch arg As ArgumentNullException
            MsgBox("Error, no se puede asignar un null como grupo primario del usuario " & arg.Message)
        Catch err As FormatException
            MsgBox("Error, el formato del grupo que se quiere asignar al usuario no es aceptable " & err.Message)
        End Try
    End Sub


    'method exclusive of dominio names
    'Method to verify that the name of a user doesn´t exist in other user means sAMAccountName
    'It verifies that the username exists already. Returns a boolean
    Public Shared Function UserExists(ByVal UserName As String) As Boolean
        'Made a directory entry object of the root of the ldap path
        Dim usuarioDirectoryEntry = New DirectoryEntry()
        ' A DirectoryEntry built with no path binds to the domain of the current logon, so the
        ' search covers that whole domain. Subtree is already the DirectorySearcher default scope.
        usuarioDirectoryEntry.Username = Settings.adminLogon
        usuarioDirectoryEntry.Password = Settings.adminPassword
        'Specify the authentication type means in this case the kind of user that is going to manage the object. Delegation means an admin
        usuarioDirectoryEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        ' Made a new DirectorySearcher for searching the path given by the root object
        Dim usuarioDirectorySearcher As New DirectorySearcher()
        'Giving adirectoryentry to the searcher object
        usuarioDirectorySearcher.SearchRoot = usuarioDirectoryEntry

        'Asignning a filter command to all the objects for searching a specific user
        'filter form (&(objectClass=user)(sAMAccountName=" + UserName + ")). 
        'First: objectClass = user. Second: sAMAccountName = username
        usuarioDirectorySearcher.Filter = "(&(objectClass=user)(sAMAccountName=" & EscapeLdapFilterValue(UserName) & "))"
        'declare a new searchResultColleciton
        Dim usuarios As SearchResultCollection = usuarioDirectorySearcher.FindAll()

        'If the number of found objects is 0 so the username doesn´t exist it returns false. Else returns true
        If usuarios.Count = 0 Then
            ' Any count above zero, duplicates included, gives True.
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Unlike UserExists, this also matches on cn. A name that is only some user's cn, and no
    ''' account's sAMAccountName, still returns True.
    ''' </summary>
    Public Shared Function UserNameExists(ByVal UserName As String) As Boolean
        'Made a directory entry object of the root of the ldap path
        Dim usuarioDirectoryEntry = New DirectoryEntry()
        usuarioDirectoryEntry.Username = Settings.adminLogon
        usuarioDirectoryEntry.Password = Settings.adminPassword
        'Specify the authentication type means in this case the kind of user that is going to manage the object. Delegation means an admin
        usuarioDirectoryEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        ' Made a new DirectorySearcher for searching the path given by the root object
        Dim usuarioDirectorySearcher As New DirectorySearcher()
        'Giving adirectoryentry to the searcher object
        usuarioDirectorySearcher.SearchRoot = usuarioDirectoryEntry

        'Asignning a filter command to all the objects for searching a specific user. In this case 2 results givento be checked that are the most important
        'filter form (&(objectClass=user) (|(sAMAccountName=" + UserName + ")(cn=" + UserName + "))). 
        'First: objectClass = user. Second: sAMAccountName = username OR cn = username
        usuarioDirectorySearcher.Filter = "(&(objectClass=user) (|(sAMAccountName=" & EscapeLdapFilterValue(UserName) & ")(cn=" & EscapeLdapFilterValue(UserName) & ")))"
        'declare a new searchResultColleciton
        Dim usuarios As SearchResultCollection = usuarioDirectorySearcher.FindAll()

        'If the number of found objects is 0 so the username doesn´t exist it returns false. Else returns true
        If usuarios.Count = 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    'Method to disable an active directory account given the username of the user
    Public Shared Sub DisableAccount(ByVal sUserName As String)
        'created an directory entry of the root to search the user account to disable
        Dim DirEntry As DirectoryEntry = GetDirectoryEntry()

        'search the directoryEntry object of DirEntry for disabling the user account
        Dim Search As DirectorySearcher = New DirectorySearcher(DirEntry)
        'Giving a Searchfilter with the username variable of the username we want to searhc and specified the search scope(subtree)

        Search.Filter = "(&(objectClass=user)(SAMAccountName=" & EscapeLdapFilterValue(sUserName) & "))"
        ' Only the first match is changed when several accounts share the name.
        Search.SearchScope = SearchScope.Subtree
        'Created a new search object to save the properties in it
        Dim results As SearchResult = Search.FindOne

        'The condition to prove that there are some object for the searcher object
        If results IsNot Nothing Then
            'Asignning to the userobject that we want to disable its properties
            Dim userObject As DirectoryEntry
            userObject = New DirectoryEntry(results.Path)
            'the username and password are the administrator credentials from the settings
            userObject.Username = Settings.adminLogon
            userObject.Password = Settings.adminPassword
            userObject.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
            'For disabling the account we need to get the userAccountControl property value of the object
            'Later on we need to combine the value of the property with 2, that is the value of the bit that is disabling the account 
            'we can only change the userAccountControl property in this way not directly, so we need to prior take the value and then do an
            'Or operation and then commit changes to the object
            Dim userAccountControl As Integer = userObject.Properties("userAccountControl").Value
            ' Bit 2 disables the account. For a normal account, 512 Or 2 gives 514. An account
            ' that is already disabled keeps the same value, so repeating the call changes
            ' nothing.
            userObject.Properties("userAccountControl").Value = userAccountControl Or 2
            'If we do not commit al changes then the all the changes are in the memory but not in the object for that change 
            Try
                userObject.CommitChanges()
            Catch err As AccessViolationException
                MsgBox("Error al deshabilitar la cuenta de usuario, no tiene permisos para deshabilitar una cuenta de usuario " & err.Message)
            Catch arg As ArgumentNullException
                MsgBox("Error al deshabilitar la cuenta de usuario, no se ha encontrado el usuario que se quiere deshabilitar " & arg.Message)
            Catch err As ConstraintException
                MsgBox("Error al deshabilitar la cuenta de usuario, se producen incompatibilidades con las reglas preexistentes " & err.Message)
            End Try
            'After that we need to close the connections with the objects
            userObject.Close()
        Else
            MsgBox("Usuario no existe")
        End If
        ' The root entry is closed on both paths, whether or not the user was found.
        DirEntry.Close()
    End Sub
    'Method to remove a user
    Public Shared Sub RemoveUser(ByVal UserName As String)
        'Made a directory entry object of the root of the ldap path
        Dim usuarioDirectoryEntry = New DirectoryEntry()
        usuarioDirectoryEntry.Username = Settings.adminLogon
        usuarioDirectoryEntry.Password = Settings.adminPassword
        'Specify the authentication type means in this case the kind of user that is going to manage the object. Delegation means an admin
        usuarioDirectoryEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        ' Made a new DirectorySearcher for searching the path given by the root object
        Dim usuarioDirectorySearcher As New DirectorySearcher()
        'Giving adirectoryentry to the searcher object
        usuarioDirectorySearcher.SearchRoot = usuarioDirectoryEntry

        'Preparing the objects that we are going to change(remove in particular)

        'Asignning a filter command to all the objects for searching a specific user
        'filter form (&(objectClass=user) (sAMAccountName=" + UserName + ")). 
        'First: objectClass = user. Second: sAMAccountName = username
        usuarioDirectorySearcher.Filter = "(&(objectClass=user) (sAMAccountName=" & EscapeLdapFilterValue(UserName) & "))"
        'declare a new searchResultColllection
        Dim usuarios As SearchResultCollection = usuarioDirectorySearcher.FindAll()

        'If the number of found objects is 0 so the username doesn´t exist. Else the user has to be removed
        If usuarios.Count = 0 Then
            Console.WriteLine("usuario no existe")
        Else
            Dim usuarioADAux As DirectoryEntry = usuarios(0).GetDirectoryEntry()
            ' Children.Remove deletes the object in the directory at once, with no CommitChanges.
            ' Only the first match is removed, through the container that holds it, and an error
            ' from the delete is not caught here.
            usuarioADAux.Parent.Children.Remove(usuarioADAux)
        End If
    End Sub
    'Method to unlock an user
    Public Shared Sub UnlockUser(ByVal UserName As String)
        'Made a directory entry object of the root of the ldap path
        Dim usuarioDirectoryEntry = New DirectoryEntry()
        ' This root entry has no AuthenticationType set. The user entry opened below binds with the
        ' account from Settings, so the unlock is written under that account.
        usuarioDirectoryEntry.Username = Settings.adminLogon
        usuarioDirectoryEntry.Password = Settings.adminPassword

        ' Made a new DirectorySearcher for searching the path given by the root object
        Dim usuarioDirectorySearcher As New DirectorySearcher()
        'Giving adirectoryentry to the searcher object
        usuarioDirectorySearcher.SearchRoot = usuarioDirectoryEntry

        'Preparing the objects that we are going to change(unlock)

        'Asignning a filter command to all the objects for searching a specific user
        'filter form (&(objectClass=user) (sAMAccountName=" + UserName + ")). 
        'First: objectClass = user. Second: sAMAccountName = username
        usuarioDirectorySearcher.Filter = "(&(objectClass=user) (sAMAccountName=" & EscapeLdapFilterValue(UserName) & "))"
        'declare a new searchResultColllection
        Dim usuarios As SearchResultCollection = usuarioDirectorySearcher.FindAll()

        'If the number of found objects is 0 so the username doesn´t exist. Else the user has to be unlocked
        If usuarios.Count = 0 Then
            Console.WriteLine("usuario no existe")
        Else
            'Casting of the object for setting the lock property
            Dim usuarioADAux As New DirectoryEntry(usuarios(0).Path)
            usuarioADAux.Username = Settings.adminLogon
            usuarioADAux.Password = Settings.adminPassword
            usuarioADAux.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
            'In this case the value to unlock the user is false
            usuarioADAux.InvokeSet("IsAccountLocked", New Object() {False})
            'We comit the changes to the property to be able to save for changing reasons
            Try
                usuarioADAux.CommitChanges()
            Catch err As AccessViolationException
                MsgBox("Error al desbloquear el usuario, No tienes permisos para desbloquear al usuario " & err.Message)
            Catch arg As ArgumentNullException
                MsgBox("Error al desbloquear el usuario, No se ha encontrado el usuario " & arg.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Sets the expiry of the first matching user to the start of the day after the UTC date of
    ''' Dat.
    ''' </summary>
    Public Shared Sub SetExpirationTime(ByVal UserName As String, ByVal Dat As Object)
        'Made a directory entry object of the root of the ldap path
        'given the parameter of the username and the password
        Dim usuarioDirectoryEntry = New DirectoryEntry()
        usuarioDirectoryEntry.Username = Settings.adminLogon
        usuarioDirectoryEntry.Password = Settings.adminPassword

        ' Made a new DirectorySearcher for searching the path given by the root object
        Dim usuarioDirectorySearcher As New DirectorySearcher()

        'Giving adirectoryentry to the searcher object
        usuarioDirectorySearcher.SearchRoot = usuarioDirectoryEntry

        'Preparing the objects that we are going to change(expiration date)

        'Asignning a filter command to all the objects for searching a specific user
        'filter form (&(objectClass=user) (sAMAccountName=" + UserName + ")). 
        'First: objectClass = user. Second: sAMAccountName = username
        usuarioDirectorySearcher.Filter = "(&(objectClass=user) (sAMAccountName=" & EscapeLdapFilterValue(UserName) & "))"
        'declare a new searchResultColllection
        Dim usuarios As SearchResultCollection = usuarioDirectorySearcher.FindAll()

        'If the number of found objects is 0 so the username doesn´t exist. Else the expiration date has to be set
        If usuarios.Count = 0 Then
            Console.WriteLine("usuario no existe")
        Else
            Dim usuarioADAux As New DirectoryEntry(usuarios(0).Path)
            usuarioADAux.Username = Settings.adminLogon
            usuarioADAux.Password = Settings.adminPassword
            usuarioADAux.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            'Creating a new date variable that is going to save the date of the time when the account is going to be expired
            Dim myDou As Date
            ' Dat is converted by late binding. A value that cannot become a Date throws
            ' InvalidCastException here, before anything on the account is changed.
            Dim dat2 As Date = Dat
            Dim tz As TimeZone = TimeZone.CurrentTimeZone
            ' Example at UTC+2: a Dat of 10/06 01:00 local becomes 09/06 23:00 UTC, is cut to
            ' 09/06 00:00 and then moved to 10/06 00:00. The stored date follows the UTC day, not
            ' the local one.
            dat2 = tz.ToUniversalTime(dat2)
            'Once we have dat2 in universal time
            myDou = dat2.Date
            'We are adding 1 day as an adiustment
            myDou = myDou.AddDays(1)
            'asignning that value to the object
            usuarioADAux.NativeObject.AccountExpirationDate = myDou
            'Commiting the changes
            Try
                usuarioADAux.CommitChanges()
            Catch err As AccessViolationException
                MsgBox("Error al desbloquear el usuario, No tienes permisos para desbloquear al usuario " & err.Message)
            Catch arg As ArgumentNullException
                MsgBox("Error al desbloquear el usuario, No se ha encontrado el usuario " & arg.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Clears the expiry of the first matching user; a missing user is only written to the console.
    ''' </summary>
    Public Shared Sub RemoveExpirationTime(ByVal UserName As String)
        'Made a directory entry object of the root of the ldap path
        Dim usuarioDirectoryEntry = New DirectoryEntry()
        usuarioDirectoryEntry.Username = Settings.adminLogon
        usuarioDirectoryEntry.Password = Settings.adminPassword

        ' Made a new DirectorySearcher for searching the path given by the root object
        Dim usuarioDirectorySearcher As New DirectorySearcher()
        'Giving adirectoryentry to the searcher object
        usuarioDirectorySearcher.SearchRoot = usuarioDirectoryEntry

        'Preparing the objects that we are going to change(expiration date)

        'Asignning a filter command to all the objects for searching a specific user
        'filter form (&(objectClass=user) (sAMAccountName=" + UserName + ")). 
        'First: objectClass = user. Second: sAMAccountName = username
        usuarioDirectorySearcher.Filter = "(&(objectClass=user) (sAMAccountName=" & EscapeLdapFilterValue(UserName) & "))"
        'declare a new searchResultColllection
        Dim usuarios As SearchResultCollection = usuarioDirectorySearcher.FindAll()

        'If the number of found objects is 0 so the username doesn´t exist. Else the expiration has to be removed
        If usuarios.Count = 0 Then
            Console.WriteLine("usuario no existe")
        Else
            'A new directory entry for the DirectorySearcher to write the changes in it
            Dim usuarioADAux As New DirectoryEntry(usuarios(0).Path)
            usuarioADAux.Username = Settings.adminLogon
            usuarioADAux.Password = Settings.adminPassword
            usuarioADAux.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
            'Values to remove the limitations from the expirations of the user
            Dim expiration As Long
            'value sdinternaly to indicate that the user´s account won´t be expired
            expiration = 0
            'change the property value to the
            usuarioADAux.Properties("AccountExpires").Value = 0
            ' A value of 0 in accountExpires means the account never expires.
            Try
                usuarioADAux.CommitChanges()
            Catch err As AccessViolationException
                MsgBox("Error al desbloquear el usuario, No tienes permisos para desbloquear al usuario " & err.Message)
            Catch arg As ArgumentNullException
                MsgBox("Error al desbloquear el usuario, No se ha encontrado el usuario " & arg.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Returns the account expiry less two hours, or Nothing when the user does not exist or the
    ''' read throws one of the caught exceptions.
    ''' </summary>
    Public Shared Function GetExpirationTime(ByVal UserName As String) As Date
        'To store the value of get in datetovar
        Dim datetovar As Date
        'Made a directory entry object of the root of the ldap path
        Dim usuarioDirectoryEntry = New DirectoryEntry()
        usuarioDirectoryEntry.Username = Settings.adminLogon
        usuarioDirectoryEntry.Password = Settings.adminPassword

        ' Made a new DirectorySearcher for searching the path given by the root object
        Dim usuarioDirectorySearcher As New DirectorySearcher()
        'Giving adirectoryentry to the searcher object
        usuarioDirectorySearcher.SearchRoot = usuarioDirectoryEntry

        'Asignning a filter command to all the objects for searching a specific user
        'filter form (&(objectClass=user) (sAMAccountName=" + UserName + ")). 
        'First: objectClass = user. Second: sAMAccountName = username
        usuarioDirectorySearcher.Filter = "(&(objectClass=user) (sAMAccountName=" & EscapeLdapFilterValue(UserName) & "))"
        'declare a new searchResultColllection
        Dim usuarios As SearchResultCollection = usuarioDirectorySearcher.FindAll()

        'If the number of found objects is 0 so the username doesn´t exist. Else the expiration date is read
        If usuarios.Count = 0 Then
            ' Nothing for a Date is its zero value, 01/01/0001 00:00. Callers get the same value
            ' for a missing user and for a read that failed with a caught exception.
            datetovar = Nothing
        Else
            'A new directory entry for the DirectorySearcher to read the values of it
            Dim usuarioADAux As New DirectoryEntry(usuarios(0).Path)
            usuarioADAux.Username = Settings.adminLogon
            usuarioADAux.Password = Settings.adminPassword
            usuarioADAux.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
            'Value of the expiration of the user
            Dim expiration As Date

            Try
                ' AccountExpirationDate is read late-bound through the ADSI object behind the
                ' entry, so a wrong member name fails only at run time.
                expiration = usuarioADAux.NativeObject.AccountExpirationDate()
                ' A fixed two hours is subtracted whatever the current time zone or daylight
                ' saving. For example, a stored 16/03 00:00 is returned as 15/03 22:00.
                expiration = expiration.AddHours(-2)
                datetovar = expiration
                Return datetovar
            Catch err As AccessViolationException
                MsgBox("No tienes permisos para acceder a la información que dice la fecha en la que expira la cuenta de usuario " & err.Message)
            Catch err As OperationCanceledException
                MsgBox("Se está intentando obtener un dato involucrado en una operación cancelada " & err.Message)
            Catch err As Data.OperationAbortedException
                MsgBox("Se está intentando obtener un dato involucrado en una operación abortada " & err.Message)
            Catch err As OutOfMemoryException
                MsgBox("La memoria está totalmente ocupada " & err.Message)
            Catch err As FieldAccessException
                MsgBox("Error al acceder a al ubicación física del dato " & err.Message)
            Catch err As MissingFieldException
                MsgBox("Error al acceder a al ubicación física del dato, no existe " & err.Message)
            End Try

            ' This block runs only when the read above threw one of the caught exceptions, because
            ' a successful read returns from inside the Try. The entry holds no pending writes
            ' here, and the function then returns Nothing.
            Try
                usuarioADAux.CommitChanges()
            Catch err As AccessViolationException
                MsgBox("Error al desbloquear el usuario, No tienes permisos para desbloquear al usuario " & err.Message)
            Catch arg As ArgumentNullException
                MsgBox("Error al desbloquear el usuario, No se ha encontrado el usuario " & arg.Message)
            End Try
        End If
        Return datetovar
    End Function
    Public Shared Function isUserlocked(ByVal UserName As String) As Boolean
        'varible to assign the value in this method and them be able to return it
        Dim locked As Boolean
        'Made a directory entry object of the root of the ldap path
        Dim usuarioDirectoryEntry = New DirectoryEntry()
        usuarioDirectoryEntry.Username = Settings.adminLogon
        usuarioDirectoryEntry.Password = Settings.adminPassword
        'Specify the authentication type means in this case the kind of user that is going to manage the object. Delegation means an admin
        usuarioDirectoryEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        ' Made a new DirectorySearcher for searching the path given by the root object
        Dim usuarioDirectorySearcher As New DirectorySearcher()
        'Giving adirectoryentry to the searcher object
        usuarioDirectorySearcher.SearchRoot = usuarioDirectoryEntry

        'Asignning a filter command to all the objects for searching a specific user
        'filter form (&(objectClass=user) (sAMAccountName=" + UserName + ")). 
        'First: objectClass = user. Second: sAMAccountName = username
        usuarioDirectorySearcher.Filter = "(&(objectClass=user) (sAMAccountName=" & EscapeLdapFilterValue(UserName) & "))"
        'declare a new searchResultColllection
        Dim usuarios As SearchResultCollection = usuarioDirectorySearcher.FindAll()

        'If the number of found objects is 0 so the username doesn´t exist. Else the lock state is read
        If usuarios.Count = 0 Then
            ' A missing user shows a message box here, while RemoveUser, UnlockUser and the expiry
            ' setters only write to the console.
            MsgBox("usuario no existe")
            locked = False
        Else
            'A new directory entry for the DirecytorySearcher to read the values of it
            Dim usuarioADAux As New DirectoryEntry(usuarios(0).Path)
            usuarioADAux.Username = Settings.adminLogon
            usuarioADAux.Password = Settings.adminPassword
            usuarioADAux.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
            Try
                locked = Convert.ToBoolean(usuarioADAux.InvokeGet("IsAccountLocked"))
            Catch err As AccessViolationException
                MsgBox("No tienes permisos para acceder a la información que dice si el usuario está deshabilitado " & err.Message)
            Catch err As OperationCanceledException
                MsgBox("Se está intentando obtener un dato involucrado en una operación cancelada " & err.Message)
            Catch err As Data.OperationAbortedException
                MsgBox("Se está intentando obtener un dato involucrado en una operación abortada " & err.Message)
            Catch err As OutOfMemoryException
                MsgBox("La memoria está totalmente ocupada " & err.Message)
            Catch err As FieldAccessException
                MsgBox("Error al acceder a al ubicación física del dato " & err.Message)
            Catch err As MissingFieldException
                MsgBox("Error al acceder a al ubicación física del dato, no existe " & err.Message)
            End Try
        End If
        ' False covers three cases: no such user, an unlocked account, and a read that failed with
        ' one of the caught exceptions.
        Return locked
    End Function

    ''' <summary>
    ''' Private, so it can be called only from within UserClass. Unlike DisableAccount, it catches
    ''' no exception from either commit.
    ''' </summary>
    Private Shared Sub EnableAccount2(ByVal sUserName As String)
        Dim DirEntry As DirectoryEntry = New DirectoryEntry()
        DirEntry.Username = Settings.adminLogon
        DirEntry.Password = Settings.adminPassword
        Dim Search As DirectorySearcher = New DirectorySearcher(DirEntry)

        Search.Filter = "(&(objectClass=user)(SAMAccountName=" & EscapeLdapFilterValue(sUserName) & "))"
        Search.SearchScope = SearchScope.Subtree
        Dim results As SearchResult = Search.FindOne

        If results IsNot Nothing Then
            Dim userObject As DirectoryEntry
            userObject = New DirectoryEntry(results.Path)
            userObject.Username = Settings.adminLogon
            userObject.Password = Settings.adminPassword

            Dim userAccountControl As Integer = userObject.Properties("userAccountControl").Value
            userObject.Properties("userAccountControl").Value = userAccountControl Or 1
            ' Each commit is a separate write to the directory. If the second one throws, the
            ' first stays applied, and because nothing here is caught the exception reaches the
            ' caller.
            userObject.CommitChanges()

            ' The value is rebuilt from the userAccountControl read before the first commit, not
            ' from what that commit wrote, so bit 1 stays only if it was already set. For example,
            ' 514 is committed as 515 and then as 512.
            userObject.Properties("userAccountControl").Value = userAccountControl And Not 2
            userObject.CommitChanges()

            userObject.Close()
        Else
            Console.WriteLine("El usuario no existe")
        End If

        DirEntry.Close()
    End Sub

End Class
