' Creates, copies and re-passwords Active Directory user accounts through
' System.DirectoryServices, and reports most failures in message boxes rather than to the caller.
' Accounts are found by SAMAccountName with a search from the default directory entry. When an
' account must be changed, it is then rebound by its search path with the administrator
' credentials from Settings. CreateAdAccount2 builds and commits the object, then finds it again
' to set its password and enable it. CopyUser calls CreateAdAccount2 and isDisabled, then copies
' attributes, state and group membership from a source account, while ChangePassword repeats the
' find-then-SetPassword steps for an existing account.
Imports System.DirectoryServices

Partial Public Class UserClass

#Region "Gestion de usuarios"

    ''' <summary>
    ''' Devuelve si el usuario esta deshabilitado
    ''' </summary>
    ''' <param name="Name">Nombre del usuario</param>
    ''' <returns>True si esta deshabilitado</returns>
    ''' <remarks></remarks>
    Public Shared Function isDisabled(ByVal Name As String) As Boolean
        ' A parameterless DirectoryEntry binds to the default naming context of the current
        ' domain, so this search runs under the process's own credentials, not the Settings
        ' administrator ones used by the other methods.
        Dim dirEntry As New DirectoryEntry
        Dim deSearch As New DirectorySearcher(dirEntry)
        deSearch.Filter = "(&(objectClass=user)(SAMAccountName=" + EscapeLdapFilterValue(Name) + "))"
        deSearch.SearchScope = SearchScope.Subtree
        Dim srResults As SearchResult
        ' FindOne returns the first match or Nothing; SAMAccountName is unique within a domain, so
        ' at most one user is expected.
        srResults = deSearch.FindOne()
        If Not srResults Is Nothing Then
            Dim deUser As New DirectoryEntry(srResults.Path)
            Dim nativeUser As ActiveDs.IADsUser
            ' NativeObject exposes the underlying ADSI COM object; assigning it to IADsUser gives
            ' access to the AccountDisabled flag.
            nativeUser = deUser.NativeObject
            ' Only the listed exception types are caught; any other error from AccountDisabled
            ' propagates to the caller. After a caught error the function reaches End Function
            ' without a Return and so yields False, the default Boolean.
            Try
                If nativeUser.AccountDisabled Then
                    Return True
                Else
                    Return False
                End If
            Catch ex As AccessViolationException
                MsgBox("No tienes permisos para acceder a la información que dice si el usuario está deshabilitado " + ex.Message)
            Catch ex As OperationCanceledException
                MsgBox("Se está intentando obtener un dato involucrado en una operación cancelada " + ex.Message)
            Catch ex As OperationAbortedException
                MsgBox("Se está intentando obtener un dato involucrado en una operación abortada " + ex.Message)
            Catch ex As OutOfMemoryException
                MsgBox("La memoria está totalmente ocupada " + ex.Message)
            Catch ex As FieldAccessException
                MsgBox("Error al acceder a al ubicación física del dato " + ex.Message)
            Catch ex As MissingFieldException
                MsgBox("Error al acceder a al ubicación física del dato, no existe " + ex.Message)
            End Try
            deUser.Close()
        Else
            ' A missing account is reported but also yields False, so a caller cannot tell it from
            ' an enabled account by the result alone.
            MsgBox("Usuario no existe")
        End If
        dirEntry.Close()
    End Function

    Public Shared Sub CreateAdAccount2(ByVal sUserName As String, ByVal sPassword As String, ByVal sFirstName As String, ByVal OU_AC As String, ByVal FullName As String)
        Try
            Dim elements As String() = OU_AC.Split(",")
            Dim ldapfullname As String = elements(0)
            For i As Integer = 1 To elements.Length - 1
                ldapfullname += ";" + elements(i)
            Next
            Dim newUserDn As String = "LDAP://" + ldapfullname
            Dim rootDE As DirectoryEntry = New DirectoryEntry()
            ' The unit is bound by its whole path, so it may sit at any depth. If it does not
            ' exist, the Add below throws and the outer Catch passes the error on.
            Dim entry As DirectoryEntry = New DirectoryEntry(newUserDn)
            ' The container is bound with the administrator credentials and the Secure and
            ' Delegation flags; the child added below gets the same settings so its commit also
            ' runs as that account.
            entry.Username = Settings.adminLogon
            entry.Password = Settings.adminPassword
            entry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            ' Children.Add only builds the object in memory with the RDN "CN=" plus FullName;
            ' nothing exists in the directory until CommitChanges.
            Dim entriesUsers As DirectoryEntry = entry.Children.Add("CN=" + FullName, "User")
            entriesUsers.Username = Settings.adminLogon
            entriesUsers.Password = Settings.adminPassword
            entriesUsers.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
            entriesUsers.Properties("givenname").Value = sFirstName
            entriesUsers.Properties("SAMAccountName").Value = sUserName
            entriesUsers.Properties("userPrincipalName").Value = sUserName + "@" + Settings.userDNSDomain
            ' A failed commit is only shown and execution continues; the search below then finds
            ' nothing unless an account with that name already existed, and the password and
            ' enable steps are skipped.
            Try
                entriesUsers.CommitChanges()
            Catch ex As AccessViolationException
                MsgBox("No tiene permisos para crear el usuario " + ex.Message)
            Catch ex As ArgumentNullException
                MsgBox("Error al crear el nuevo usuario, los argumentos para crearlo no pueden ser Null " + ex.Message)
            Catch ex As FormatException
                MsgBox("Error al crear el nuevo usuario, El formato de los datos no es el adecuado " + ex.Message)
            Catch ex As Exception
                MsgBox("Error al crear el usuario " + ex.Message)
            End Try
            Dim root As DirectoryEntry
            root = New DirectoryEntry
            Dim searcher As DirectorySearcher
            searcher = New DirectorySearcher(root)
            ' The new account is found again by SAMAccountName rather than through entriesUsers,
            ' and is bound by its search path with the administrator credentials before the
            ' password call.
            searcher.Filter = "(&(objectClass=user)(SAMAccountName=" + EscapeLdapFilterValue(sUserName) + "))"
            searcher.SearchScope = SearchScope.Subtree
            Dim result As SearchResult
            result = searcher.FindOne()

            If Not result Is Nothing Then
                Dim userEntry As DirectoryEntry = New DirectoryEntry(result.Path)
                userEntry.Username = Settings.adminLogon
                userEntry.Password = Settings.adminPassword
                userEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

                'special password set method
                Dim parameters As Object() = New Object(0) {}
                ' ADSI's SetPassword takes one argument and needs an object that already exists,
                ' which is why it follows the commit and the fresh search. Because Invoke calls it
                ' through reflection, a rejected password arrives as TargetInvocationException.
                parameters(0) = sPassword
                Try
                    userEntry.Invoke("SetPassword", parameters)
                Catch ex As System.Reflection.TargetInvocationException
                    ' After a rejection the account and the ';'-joined path go to RemoveFromOU,
                    ' and nothing more is done to the removed account.
                    GenericClass.RemoveFromOU(sUserName, ldapfullname)
                    MsgBox("El usuario no cumple con los requisitos de seguridad para las contraseñas")
                    Exit Sub
                End Try
                Try
                    ' Errors from this commit are shown but do not stop the method, so
                    ' EnableAccount2 still runs.
                    userEntry.CommitChanges()
                Catch ex As AccessViolationException
                    MsgBox("Error al crear usuario, No tiene permisos para establecer el password del nuevo usuario " + ex.Message)
                Catch ex As ArgumentNullException
                    MsgBox("Error al crear usuario, El password para el nuevo usuario no puede ser nulo " + ex.Message)
                Catch ex As FormatException
                    MsgBox("Error al crear usuario, el formato del password no es válido " + ex.Message)
                End Try

                ' Enabling comes last, after the password is set; a caller that needs the account
                ' disabled, such as CopyUser, has to disable it afterwards.
                EnableAccount2(sUserName)
            End If

        Catch ex As Exception
            ' Errors not handled above, including a unit that Find cannot locate, go on to the
            ' caller, which reports them.
            Throw
        End Try


    End Sub

    ''' <summary>
    ''' Copia las propiedades de un usuario a uno nuevo
    ''' </summary>
    ''' <param name="Usuario">El usuario que se copia</param>
    ''' <param name="OU_AC">La ruta donde ubicamos el usuario</param>
    ''' <remarks></remarks>
    Public Shared Sub CopyUser(ByVal Usuario As String, ByVal OU_AC As String)
        Dim loginName As String = "Copia de " + Usuario
        Dim descripcion As String
        Dim oficina As String
        Dim telefono As String
        Dim wWebPage As String
        Dim homePath As String
        Dim homeDrive As String
        Dim perfil As String
        Dim script As String
        Dim user_log As String = "-------Copiar Usuario-------"

        ' The prefix "Copia de " is 9 characters and 20 is the SAMAccountName length limit checked
        ' here: an 11-character source name gives 20 and passes, while 12 gives 21 and is refused.
        If loginName.Length > 20 Then
            MsgBox("No se puede copiar el usuario porque su nombre de Login no puede pasar de once caracteres")
        Else

            ' If an account with the copy's name already exists, nothing is copied; only the
            ' message and the final log entry result.
            If Not UserExists("Copia de " + Usuario) Then
                ' Each copy gets its own random initial password, which the administrator resets
                ' before handing the account over; pwdLastSet is set to 0 further down.
                Try
                    ' The copy takes the prefixed name as SAMAccountName and given name, and
                    ' "Copia de " plus the source's cn as its CN, in the unit given by OU_AC. A
                    ' creation failure is the only error that ends the method early, and it also
                    ' skips the log write.
                    CreateAdAccount2("Copia de " + Usuario, Guid.NewGuid().ToString(), "Copia de " + Usuario, OU_AC, "Copia de " + GetUserProperty(Usuario, "cn"))
                Catch ex As Exception
                    MsgBox("Error al crear el usuario " + ex.Message)
                    Exit Sub
                End Try
                Try
                    SetUserProperty("Copia de " + Usuario, "DisplayName", "Copia de" + GetUserProperty(Usuario, "DisplayName"))
                Catch ex As Exception
                    MsgBox("Error al intentar asignar el nombre de display a la copia del usuario " + ex.Message)
                End Try

                ' Description, office, telephone and web page are copied only when the source
                ' value is non-empty. Their errors, like the display name's, are shown but not
                ' added to user_log.
                descripcion = GetUserProperty(Usuario, "description")
                If descripcion <> "" Then
                    Try
                        SetUserProperty("Copia de " + Usuario, "description", descripcion)
                    Catch ex As Exception
                        MsgBox("Error al intentar asignar la descripción a la copia del usuario " + ex.Message)
                    End Try
                End If

                oficina = GetUserProperty(Usuario, "physicalDeliveryOfficeName")
                If oficina <> "" Then
                    Try
                        SetUserProperty("Copia de " + Usuario, "physicalDeliveryOfficeName", oficina)
                    Catch ex As Exception
                        MsgBox("Error al intentar asignar la oficina a la copia del usuario " + ex.Message)
                    End Try
                End If

                telefono = GetUserProperty(Usuario, "telephoneNumber")
                If telefono <> "" Then
                    Try
                        SetUserProperty("Copia de " + Usuario, "telephoneNumber", telefono)
                    Catch ex As Exception
                        MsgBox("Error al intentar asignar el teléfono a la copia del usuario " + ex.Message)
                    End Try
                End If

                wWebPage = GetUserProperty(Usuario, "wWWHomePage")
                If wWebPage <> "" Then
                    Try
                        SetUserProperty("Copia de " + Usuario, "wWWHomePage", wWebPage)
                    Catch ex As Exception
                        MsgBox("Error al intentar asignar la web a la copia del usuario " + ex.Message)
                    End Try
                End If
                'copiar la fecha de expiracion

                Try
                    ' The expiration date is copied only when ExpirePassword returns True for the
                    ' source's entry; errors from the check, the read or the write all reach this
                    ' one Catch and are also logged.
                    If ExpirePassword(getUserDirectoryEntry(Usuario)) Then
                        Dim fechaExpiracion As Date = GetExpirationTime(Usuario)
                        SetExpirationTime("Copia de " + Usuario, fechaExpiracion)
                    End If
                Catch ex As Exception
                    MsgBox("Error al establecer la fecha de expiración de la cuenta del usuario " + ex.Message)
                    user_log += vbNewLine + "Error al establecer la fecha de expiración de la cuenta del usuario " + ex.Message
                End Try

                'copiar que esta deshabilitado
                If isDisabled(GetUserProperty(Usuario, "sAMAccountName")) Then
                    ' isDisabled is called outside this Try, so any exception outside its own
                    ' catch list ends CopyUser. CreateAdAccount2 has just enabled the copy, so
                    ' this step is what makes the copy match a disabled source.
                    Try
                        GenericClass.DisableAccount("Copia de " + Usuario)
                    Catch ex As Exception
                        MsgBox("Error al deshabilitar el usuario " + ex.Message)
                        user_log += vbNewLine + "Error: al deshabilitar el usuario " + ex.Message
                    End Try
                End If

                'obligado cambio de contraseña
                Dim Flags As Long
                ' pwdLastSet may only be written as 0 or -1; 0 marks the password as expired, so
                ' the copy must change it at first logon. Flags is a Long to match the attribute's
                ' 64-bit type.
                Flags = 0
                ' The note is logged before the write is attempted, so it appears even when the
                ' write fails and the error line follows it.
                user_log += vbNewLine + "El usuario tiene que cambiar el password en el siguiente acceso"
                Try
                    SetUserPropertyInt("Copia de " + Usuario, "pwdLastSet", Flags)
                Catch ex As Exception
                    MsgBox("Error al establecer que el usuario tenga que cambiar el password en el siguiente acceso " + ex.Message)
                    user_log += vbNewLine + "Error: al establecer que el usuario tenga que cambiar el password en el siguiente acceso " + ex.Message
                End Try

                'direccion del perfíl
                perfil = GetUserProperty(Usuario, "profilePath")
                ' The profile, script and home values are read before their Try blocks, so these
                ' blocks cover only the writes.
                Try
                    If perfil <> "" Then
                        SetUserProperty("Copia de " + Usuario, "profilePath", perfil)
                    End If
                Catch ex As Exception
                    MsgBox("Error al asignar la dirección del perfíl " + ex.Message)
                    user_log += vbNewLine + "Error: al asignar la dirección del perfíl " + ex.Message
                End Try

                'direccion del script
                script = GetUserProperty(Usuario, "scriptPath")
                Try
                    If script <> "" Then
                        SetUserProperty("Copia de " + Usuario, "scriptPath", script)
                    End If
                Catch ex As Exception
                    MsgBox("Error al asignar la dirección del script " + ex.Message)
                    user_log += vbNewLine + "Error al asignar la dirección del script " + ex.Message
                End Try

                'direccion de la home
                homePath = GetUserProperty(Usuario, "homeDirectory")
                homeDrive = GetUserProperty(Usuario, "homeDrive")
                ' Home directory and drive share one Try: if writing the directory fails, the
                ' drive is not attempted.
                Try
                    If homePath <> "" Then
                        SetUserProperty("Copia de " + Usuario, "homeDirectory", homePath)
                    End If
                    If homeDrive <> "" Then
                        SetUserProperty("Copia de " + Usuario, "homeDrive", homeDrive)
                    End If
                Catch ex As Exception
                    MsgBox("Error al asignar la dirección de la home " + ex.Message)
                    user_log += vbNewLine + "Error: al asignar la dirección de la home " + ex.Message
                End Try

                'COPIADO DE LOS GRUPOS DEL USUARIO
                Try
                    Dim primaryGroup As String
                    ' The primary group is resolved from the source's primaryGroupID and skipped
                    ' in the loop. The copy keeps whatever primary group it received at creation,
                    ' since its primaryGroupID is never written here.
                    Dim rid As String = GetUserPropertyRefresh(Usuario, "primaryGroupID")
                    primaryGroup = GetPrimaryGroup(rid, Usuario)
                    Dim saAux() As String = GetUserGroups(Usuario)
                    ' Count here is the LINQ extension on the array; an empty array skips the
                    ' loop.
                    If saAux.Count > 0 Then        'está en algún grupo
                        For i As Integer = 0 To saAux.Count - 1

                            If saAux(i) <> primaryGroup Then

                                ' cadena is used only by the When filter below. GetDN and
                                ' GetGroupMembers run outside the inner Try, so an exception from
                                ' either reaches the outer Catch and no later group is tried.
                                Dim cadena As String = GenericClass.GetDN(saAux(i))
                                Dim grupo As String
                                grupo = saAux(i)
                                Dim mimembers As List(Of String) = groupClass.GetGroupMembers(grupo)


                                ' Catches are tried in order: four access-related types, then any
                                ' exception when the group's DN came back empty, then any other.
                                ' Each one reports the error and the loop moves on to the next
                                ' group.
                                Try
                                    ' The copy's DN is inserted into the group's member attribute,
                                    ' with the group's current member count passed as text; for
                                    ' example, a group with 3 members passes "3".
                                    groupClass.SetGroupPropertyInsert(grupo, "member", GenericClass.GetDN("Copia de " + Usuario), CStr(mimembers.Count))
                                Catch ex As AccessViolationException
                                    MsgBox("Error, por falta de permisos, al añadir el usuario al grupo " + grupo + " " + ex.Message)
                                    user_log += vbNewLine + "Error, por falta de permisos, al añadir el usuario al grupo " + grupo + " " + ex.Message
                                Catch ex As FieldAccessException
                                    MsgBox("Error, por falta de permisos, al añadir el usuario al grupo " + grupo + " " + ex.Message)
                                    user_log += vbNewLine + "Error, por falta de permisos, al añadir el usuario al grupo " + grupo + " " + ex.Message
                                Catch ex As MemberAccessException
                                    MsgBox("Error, por falta de permisos, al eliminar los grupos de los que es miembro el usuario para posteriormente insertar los nuevos" + ex.Message)
                                    user_log += vbNewLine + "Error por falta de permisos: al eliminar los grupos de los que es miembro el equipo para posteriormente insertar los nuevos" + ex.Message
                                Catch ex As UnauthorizedAccessException
                                    MsgBox("Error, por falta de permisos, al eliminar los grupos de los que es miembro el usuario para posteriormente insertar los nuevos" + ex.Message)
                                    user_log += vbNewLine + "Error por falta de permisos: al eliminar los grupos de los que es miembro el equipo para posteriormente insertar los nuevos" + ex.Message
                                Catch ex As Exception When (cadena = "")
                                    MsgBox("Error el Grupo al que se quiere añadir el usuario no pude ser vacío " + ex.Message)
                                    user_log += vbNewLine + "Error: el Grupo al que se quiere añadir el usuario no pude ser vacío " + ex.Message
                                Catch ex As Exception
                                    MsgBox("Error al añadir el usuario al grupo " + grupo)
                                    user_log += vbNewLine + "Error: al añadir el usuario al grupo " + saAux(i) + ex.Message
                                End Try
                            End If
                        Next
                    End If
                Catch ex As Exception
                    MsgBox("Error al compiar los grupos de los que es miembro " + ex.Message)
                End Try

                ' CopyAces runs outside any Try, so its exceptions reach the caller and skip the
                ' log write.
                MailClass.CopyAces(Usuario, "Copia de " + Usuario)

            Else
                MsgBox("El usuario Copia de " + Usuario + "ya existe")
            End If
        End If

        ' This line and the log write run on every path but a failed creation, including a name
        ' that is too long or a copy that already exists.
        user_log += vbNewLine + "usuario copiado"
        ' The entry goes to "\Log" under the application directory; user_log holds the header, the
        ' forced-change note, any logged errors and this final line.
        GenericClass.Log(My.Application.Info.DirectoryPath + "\Log", user_log, False, MessageBoxIcon.Asterisk)
    End Sub

    ''' <summary>
    ''' Cambia el password de un usuario
    ''' </summary>
    ''' <param name="sUserName">Nombre del usuario</param>
    ''' <param name="sPassword">nuevo password</param>
    ''' <remarks></remarks>
    Public Shared Sub ChangePassword(ByVal sUserName As String, ByVal sPassword As String)

        Try

            'consigo el usuario

            Dim root As New DirectoryEntry
            ' The search root carries the administrator credentials but not the Secure and
            ' Delegation flags that are set on the user entry below.
            root.Username = Settings.adminLogon
            root.Password = Settings.adminPassword

            Dim searcher2 As New DirectorySearcher
            searcher2.SearchRoot = root
            searcher2.Filter = "(&(objectClass=user) (sAMAccountName=" + EscapeLdapFilterValue(sUserName) + "))"
            Dim Results As SearchResultCollection
            ' With no explicit scope the searcher searches the subtree; only the first result is
            ' used.
            Results = searcher2.FindAll

            If Results.Count = 0 Then
                MsgBox("usuario no existe")
            Else
                Dim user As New DirectoryEntry(Results(0).Path)
                user.Username = Settings.adminLogon
                user.Password = Settings.adminPassword
                user.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

                Dim parameters As Object() = New Object(0) {}
                parameters(0) = sPassword
                ' A rejected password is only reported, and CommitChanges still runs on the entry
                ' afterwards.
                Try
                    user.Invoke("SetPassword", parameters)
                Catch ex As System.Reflection.TargetInvocationException
                    MsgBox("La contraseña no cumple con los requisitos de seguridad")
                End Try
                Try
                    user.CommitChanges()
                Catch ex As AccessViolationException
                    MsgBox("Error actualizando el password del usuario, no tiene permisos para actulizar el password " + ex.Message)
                Catch ex As ArgumentNullException
                    MsgBox("Error actualizando el password del usuario, no se ha encontrado el usuario o no se ha introducido el nuevo password " + ex.Message)
                Catch ex As FormatException
                    MsgBox("Error actualizando el password del usuario " + ex.Message)
                End Try

            End If
        Catch ex As Exception
            ' Any other failure, such as a bind or search error, is written only to the console;
            ' it is neither shown to the user nor rethrown.
            Console.WriteLine(ex)
        End Try

    End Sub


#End Region


End Class
