' Writes Active Directory attributes of a user located by account name, and turns an ADSI large
' integer into a Long. Every setter follows the same path: it binds to the default directory root
' with adminLogon and adminPassword, searches the whole subtree for a user object whose
' sAMAccountName matches the escaped name, and reopens the first hit with the same credentials. It
' then changes one property in that entry's local cache and sends the change with CommitChanges.
' When no user matches, a message box is shown and nothing is written. The setters differ in value
' type, in whether they load the property with RefreshCache first, in whether they set, add or
' clear, and in which errors they turn into messages instead of letting them propagate.
Imports System.Data.SqlClient.SqlConnection
Imports System.Data.SqlClient.SqlCommand
Imports WindowsApplication1.Settings
Imports System
Imports System.Security.Permissions
Imports System.DirectoryServices
Imports System.IO
Partial Public Class UserClass

    ''' <summary>
    ''' Rebuilds a 64-bit value from the two 32-bit halves of an IADsLargeInteger. The raw bits of
    ''' LowPart go into bytes 0-3 and those of HighPart into bytes 4-7, and then the eight bytes are
    ''' read as one Long. On a little-endian machine, HighPart=1 and LowPart=-1 give bytes FF FF FF
    ''' FF 01 00 00 00, which is 8589934591. A negative LowPart therefore counts as its unsigned bit
    ''' pattern and is not subtracted.
    ''' </summary>
    Public Shared Function GetInt64FromLargeInteger(ByVal largeInteger As Object) As Long 'Convierte un large Integer en Int64
        ' New Byte(7) declares indices 0 through 7, which is the eight bytes ToInt64 reads from
        ' offset 0.
        Dim ia As Byte() = New Byte(7) {}
        Dim i8 As Long
        ' The cast runs outside the Try, so an object that is not an IADsLargeInteger throws
        ' straight to the caller and is not shown as a message.
        Dim li As ActiveDs.IADsLargeInteger = CType(largeInteger, ActiveDs.IADsLargeInteger)

        Dim Low As Integer = li.LowPart
        Dim High As Integer = li.HighPart

        Try
            ' The low half goes at offset 0 and the high half at offset 4 because BitConverter
            ' writes and reads in the same machine byte order. Swapping the offsets would exchange
            ' the two halves of the result.
            BitConverter.GetBytes(Low).CopyTo(ia, 0)
            BitConverter.GetBytes(High).CopyTo(ia, 4)
            i8 = BitConverter.ToInt64(ia, 0)
        Catch ex As FormatException
            ' Every handler shows a message and leaves with Exit Function, so the function returns
            ' the default Long of 0, which the caller cannot tell apart from a real zero.
            MsgBox("Error al acceder al dato large integer para pasarlo a int64, Error de formato del dato a obtener en el large integer " & ex.Message) : Exit Function
        Catch ex As AccessViolationException
            MsgBox("Error al acceder al dato large integer para pasarlo a int64, No tienes permisos para acceder a este dato en el large integer " & ex.Message) : Exit Function
        Catch ex As ArgumentOutOfRangeException
            MsgBox("Error al acceder al dato large integer para pasarlo a int64, Se ha intentado obtener un dato con un índice fuera de rango en el large integer " & ex.Message) : Exit Function
        Catch ex As OperationCanceledException
            MsgBox("Error al acceder al dato large integer para pasarlo a int64, Se está intentando obtener un dato involucrado en una operación cancelada en el large integer " & ex.Message) : Exit Function
        Catch ex As OperationAbortedException
            MsgBox("Error al acceder al dato large integer para pasarlo a int64, Se está intentando obtener un dato involucrado en una operación abortada en el large integer " & ex.Message) : Exit Function
        Catch ex As OutOfMemoryException
            MsgBox("Error al acceder al dato large integer para pasarlo a int64, La memoria está totalmente ocupada " & ex.Message) : Exit Function
        Catch ex As FieldAccessException
            MsgBox("Error al acceder al dato large integer para pasarlo a int64, Error al acceder a al ubicación física del dato en el large integer " & ex.Message) : Exit Function
        Catch ex As MissingFieldException
            MsgBox("Error al acceder al dato large integer para pasarlo a int64, Error al acceder a al ubicación física del dato, no existe " & ex.Message) : Exit Function

        End Try

        Return i8

    End Function

    ''' <summary>
    ''' Calls the native ADSI SetPassword method on the given entry, with the new password as its
    ''' only argument, and then commits. The entry must already be bound with enough rights. Nothing
    ''' is caught here, so any failure reaches the caller, and the value Invoke returns is ignored.
    ''' </summary>
    Private Sub SetPassword(ByVal dEntry As DirectoryEntry, ByVal sPassword As String)

        ' Invoke takes its method arguments as an Object array, so a one-element array carries the
        ' password.
        Dim args(0) As [Object]

        args(0) = sPassword

        Dim ret As [Object] = dEntry.Invoke("SetPassword", args)

        dEntry.CommitChanges()

    End Sub

    ''' <summary>
    ''' Replaces the whole value of a property with a string. It is the only setter that closes both
    ''' entries and disposes the result collection afterwards. Only NullReferenceException,
    ''' FormatException and AccessViolationException from the commit become messages, and any other
    ''' exception propagates.
    ''' </summary>
    Public Shared Sub SetUserProperty(ByVal UserName As String, ByVal UserProperty As String, ByVal Datos As String) 'Asigna una propiedad de un usuario

        Dim objRootDSE As DirectoryEntry
        Dim objSearcher As DirectorySearcher
        Dim objResults As SearchResultCollection
        Dim User As DirectoryEntry
        Dim objDE As DirectoryEntry

        ' A DirectoryEntry with no path binds to the default naming context of the current domain,
        ' so the search below covers that domain.
        objRootDSE = New DirectoryEntry

        objRootDSE.Username = adminLogon
        objRootDSE.Password = adminPassword
        ' The same credentials and flags are set again on every entry these methods create,
        ' because each DirectoryEntry authenticates on its own.
        objRootDSE.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        objSearcher = New DirectorySearcher(objRootDSE)
        ' The user name is passed through EscapeLdapFilterValue before it is placed into the
        ' filter. The filter needs both objectClass=user and the matching sAMAccountName.
        objSearcher.Filter = "(&(objectClass=user) (sAMAccountName=" & EscapeLdapFilterValue(UserName) & "))"
        ' Subtree scope searches every container below the root, not just its direct children.
        objSearcher.SearchScope = SearchScope.Subtree
        Dim ObjExiste As Object

        objResults = objSearcher.FindAll() ' => devuelve todos los objetos que se han encontrado en el de result


        ' With no match the property is not touched, and the message is the only sign of failure
        ' because nothing is returned or thrown.
        If objResults.Count = 0 Then

            MsgBox("Error cargando " & UserProperty)



        Else
            ' If several objects match, only the first is changed. The result is reopened through
            ' its path because a SearchResult cannot be written.
            objDE = New DirectoryEntry(objResults(0).Path)

            objDE.Username = adminLogon
            objDE.Password = adminPassword
            objDE.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            ' Assigning Value replaces every existing value of the property in the local cache.
            ' Nothing reaches the directory until CommitChanges.
            objDE.Properties(UserProperty).Value = Datos

            Try
                objDE.CommitChanges()
            Catch ex As System.NullReferenceException
                MsgBox("Los datos han de tener algún valor para poder asignarlos a " & UserProperty & ex.Message)
            Catch ex As FormatException
                MsgBox("Error de formato del dato a introducir en  " & UserProperty & ex.Message)
            Catch ex As System.AccessViolationException
                MsgBox("No tienes permisos para asignar este dato a " & UserProperty & ex.Message)
            End Try
            objDE.Close()
        End If
        ' These disposals run on both branches, including the no-match branch.
        objResults.Dispose()
        objRootDSE.Close()
    End Sub

    ''' <summary>
    ''' A string setter that loads the property before assigning it. It has no Try, so any commit
    ''' failure propagates to the caller, and it does not close its entries or dispose the results.
    ''' </summary>
    Public Shared Sub SetUserPropertyRefresh(ByVal UserName As String, ByVal UserProperty As String, ByVal Datos As String) 'Asigna una propiedad de un usuario

        Dim objRootDSE As DirectoryEntry
        Dim objSearcher As DirectorySearcher
        Dim objResults As SearchResultCollection
        Dim User As DirectoryEntry
        Dim objDE As DirectoryEntry

        objRootDSE = New DirectoryEntry

        objRootDSE.Username = adminLogon
        objRootDSE.Password = adminPassword
        objRootDSE.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        objSearcher = New DirectorySearcher(objRootDSE)
        objSearcher.Filter = "(&(objectClass=user) (sAMAccountName=" & EscapeLdapFilterValue(UserName) & "))"
        objSearcher.SearchScope = SearchScope.Subtree
        Dim ObjExiste As Object

        objResults = objSearcher.FindAll() ' => devuelve todos los objetos que se han encontrado en el de result


        If objResults.Count = 0 Then

            MsgBox("Error cargando" & UserProperty)


        Else
            objDE = New DirectoryEntry(objResults(0).Path)

            objDE.Username = adminLogon
            objDE.Password = adminPassword
            objDE.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            ' As in SetUserPropertyBoolR and SetUserPropertyInt, the property is loaded first and
            ' then assigned.
            objDE.RefreshCache(New String() {UserProperty})

            objDE.Properties(UserProperty).Value = Datos


            ' An exception thrown here leaves the method with the change unsaved.
            objDE.CommitChanges()
        End If
    End Sub

    ''' <summary>
    ''' Stores a Boolean as the whole value of the property without loading it first. The
    ''' attribute's directory syntax has to accept a boolean for the commit to succeed.
    ''' </summary>
    Public Shared Sub SetUserPropertyBool(ByVal UserName As String, ByVal UserProperty As String, ByVal Datos As Boolean) ' modifica el valor de una propiedad de un objeto

        Dim objRootDSE As DirectoryEntry
        Dim objSearcher As DirectorySearcher
        Dim objResults As SearchResultCollection
        Dim User As DirectoryEntry
        Dim objDE As DirectoryEntry

        objRootDSE = New DirectoryEntry

        objRootDSE.Username = adminLogon
        objRootDSE.Password = adminPassword
        objRootDSE.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        objSearcher = New DirectorySearcher(objRootDSE)
        objSearcher.Filter = "(&(objectClass=user) (sAMAccountName=" & EscapeLdapFilterValue(UserName) & "))"
        objSearcher.SearchScope = SearchScope.Subtree

        objResults = objSearcher.FindAll() ' => devuelve todos los objetos que se han encontrado en el de result

        If objResults.Count = 0 Then

            MsgBox("Error cargando" & UserProperty)


        Else
            objDE = New DirectoryEntry(objResults(0).Path)

            objDE.Username = adminLogon
            objDE.Password = adminPassword
            objDE.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            ' The Boolean is stored boxed, and its conversion to the directory's format happens at
            ' commit time, which is where the caught exceptions come from.
            objDE.Properties(UserProperty).Value = Datos


            Try
                objDE.CommitChanges()
            Catch ex As System.AccessViolationException
                MsgBox("Error, No tienes permisos para asignar un booleano a " & UserProperty & ex.Message)
            Catch ex As ArgumentException
                MsgBox("Error, El argumento no es un booleano no se puede asignar a " & UserProperty & ex.Message)
            Catch ex As FormatException
                MsgBox("Error, El argumento no es un booleano no se puede asignar a " & UserProperty & ex.Message)
            End Try
        End If


    End Sub

    ''' <summary>
    ''' Same as SetUserPropertyBool, except for the RefreshCache call before the assignment.
    ''' </summary>
    Public Shared Sub SetUserPropertyBoolR(ByVal UserName As String, ByVal UserProperty As String, ByVal Datos As Boolean) ' modifica el valor de una propiedad de un objeto

        Dim objRootDSE As DirectoryEntry
        Dim objSearcher As DirectorySearcher
        Dim objResults As SearchResultCollection
        Dim User As DirectoryEntry
        Dim objDE As DirectoryEntry

        objRootDSE = New DirectoryEntry

        objRootDSE.Username = adminLogon
        objRootDSE.Password = adminPassword
        objRootDSE.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        objSearcher = New DirectorySearcher(objRootDSE)
        objSearcher.Filter = "(&(objectClass=user) (sAMAccountName=" & EscapeLdapFilterValue(UserName) & "))"
        objSearcher.SearchScope = SearchScope.Subtree

        objResults = objSearcher.FindAll() ' => devuelve todos los objetos que se han encontrado en el de result


        If objResults.Count = 0 Then

            MsgBox("Error cargando" & UserProperty)


        Else
            objDE = New DirectoryEntry(objResults(0).Path)

            objDE.Username = adminLogon
            objDE.Password = adminPassword
            objDE.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            ' RefreshCache with a single name loads only that attribute and not the whole object,
            ' so the assignment that follows works on its freshly read current value.
            objDE.RefreshCache(New String() {UserProperty})

            objDE.Properties(UserProperty).Value = Datos

            Try
                objDE.CommitChanges()
            Catch ex As System.AccessViolationException
                MsgBox("Error, No tienes permisos para asignar un booleano a " & UserProperty & ex.Message)
            Catch ex As ArgumentException
                MsgBox("Error, El argumento no es un booleano no se puede asignar a " & UserProperty & ex.Message)
            Catch ex As FormatException
                MsgBox("Error, El argumento no es un booleano no se puede asignar a " & UserProperty & ex.Message)
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Stores an Integer as the whole value of the property after loading it with RefreshCache.
    ''' AccessViolationException, ArgumentException and FormatException from the commit become
    ''' messages.
    ''' </summary>
    Public Shared Sub SetUserPropertyInt(ByVal UserName As String, ByVal UserProperty As String, ByVal datos As Integer) ' modifica el dato de un usuario de tipo integer

        Dim objRootDSE As DirectoryEntry
        Dim objSearcher As DirectorySearcher
        Dim objResults As SearchResultCollection
        Dim User As DirectoryEntry
        Dim objDE As DirectoryEntry

        objRootDSE = New DirectoryEntry

        objRootDSE.Username = adminLogon
        objRootDSE.Password = adminPassword
        objRootDSE.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        objSearcher = New DirectorySearcher(objRootDSE)
        objSearcher.Filter = "(&(objectClass=user) (sAMAccountName=" & EscapeLdapFilterValue(UserName) & "))"
        objSearcher.SearchScope = SearchScope.Subtree

        objResults = objSearcher.FindAll()


        If objResults.Count = 0 Then

            ' This message does not name the property, unlike the message in the string setter.
            MsgBox("Error obteniendo dato")

        Else
            objDE = New DirectoryEntry(objResults(0).Path)

            objDE.Username = adminLogon
            objDE.Password = adminPassword
            objDE.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            objDE.RefreshCache(New String() {UserProperty})

            objDE.Properties(UserProperty).Value = datos
            Try
                objDE.CommitChanges()
            Catch ex As System.AccessViolationException
                MsgBox("No tienes permisos para asignar este dato a " & UserProperty & ex.Message)
            Catch ex As ArgumentException
                MsgBox("El dato no tiene el formato requerido para poder asignarlo a " & UserProperty & ex.Message)
            Catch ex As FormatException
                MsgBox("El dato no tiene el formato requerido para poder asignarse a " & UserProperty & ex.Message)
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Appends one string to a multi-valued property instead of replacing it. The existing values
    ''' stay, and the commit adds datos to them.
    ''' </summary>
    Public Shared Sub SetUserPropertyInsert(ByVal UserName As String, ByVal UserProperty As String, ByVal datos As String, ByVal indice As String) 'Inserta un elemeto en una propiedad multivaluada ej:nerYO el indice y los datos son iguales (O ambos pueden ser el indice o los datos)
        Dim objRootDSE As DirectoryEntry
        Dim objSearcher As DirectorySearcher
        Dim objResults As SearchResultCollection
        Dim User As DirectoryEntry
        Dim objDE As DirectoryEntry
        Dim objProp As PropertyValueCollection


        objRootDSE = New DirectoryEntry

        objRootDSE.Username = adminLogon
        objRootDSE.Password = adminPassword
        objRootDSE.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        objSearcher = New DirectorySearcher(objRootDSE)


        objSearcher.Filter = "(&(objectClass=user) (sAMAccountName=" & EscapeLdapFilterValue(UserName) & "))"
        objSearcher.SearchScope = SearchScope.Subtree

        objResults = objSearcher.FindAll() ' => devuelve todos los objetos que se han encontrado en el de result


        If objResults.Count = 0 Then

            MsgBox("Error obteniendo dato")


        Else
            objDE = New DirectoryEntry(objResults(0).Path)

            objDE.Username = adminLogon
            objDE.Password = adminPassword
            objDE.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation


            ' Add works on the cached collection without a RefreshCache first. A value the
            ' directory already holds can be refused at commit, which is the case the
            ' DuplicateNameException handler reports.
            objDE.Properties(UserProperty).Add(datos)
            Try

                objDE.CommitChanges()
            Catch ex As System.AccessViolationException
                MsgBox("No tienes permisos para insertar objetos en " & UserProperty & ex.Message)
            Catch ex As ArgumentException
                MsgBox("El argumento no tiene el formato adecuado para insertarlo en " & UserProperty & ex.Message)
            Catch ex As System.Data.DuplicateNameException
                MsgBox("El objeto a insertar ya existe en " & UserProperty & ex.Message)
            Catch ex As FormatException
                MsgBox("El objeto a insertar posee un formato no valido para " & UserProperty & ex.Message)
            Catch ex As IndexOutOfRangeException
                MsgBox("El objeto a insertar no entra en el rango de " & UserProperty & ex.Message)
            End Try

            ' The entry is closed on the match branch even when the commit failed and a message
            ' was shown.
            objDE.Close()

        End If
    End Sub

    ''' <summary>
    ''' Empties a multi-valued property: Clear removes every value, not a single chosen element, and
    ''' the commit sends the now-empty property. The property is loaded before it is cleared.
    ''' </summary>
    Public Shared Sub SetUserPropertyRemove(ByVal UserName As String, ByVal UserProperty As String) ' Borra un elemento de una propiedad multivaluada
        Dim objRootDSE As DirectoryEntry
        Dim objSearcher As DirectorySearcher
        Dim objResults As SearchResultCollection
        Dim User As DirectoryEntry
        Dim objDE As DirectoryEntry
        Dim Cont As Integer

        objRootDSE = New DirectoryEntry

        objRootDSE.Username = adminLogon
        objRootDSE.Password = adminPassword
        objRootDSE.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        objSearcher = New DirectorySearcher(objRootDSE)
        objSearcher.Filter = "(&(objectClass=user) (sAMAccountName=" & EscapeLdapFilterValue(UserName) & "))"
        objSearcher.SearchScope = SearchScope.Subtree

        objResults = objSearcher.FindAll() ' => obtenemos el directorio 

        If objResults.Count = 0 Then
            MsgBox("Error obteniendo dato")
        Else
            objDE = New DirectoryEntry(objResults(0).Path)

            objDE.Username = adminLogon
            objDE.Password = adminPassword
            objDE.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            Cont = objDE.Properties(UserProperty).Count

            ' Loading the attribute before clearing it makes the cache hold the current values
            ' that Clear then removes.
            objDE.RefreshCache(New String() {UserProperty})


            ' After Clear and a successful commit the attribute has no values left on the user.
            objDE.Properties(UserProperty).Clear()

            Try
                objDE.CommitChanges()
            Catch ex As System.AccessViolationException
                MsgBox("No tiene permisos para eliminar los elementos de " & UserProperty & ex.Message)
            Catch ex As System.ArgumentNullException
                MsgBox("No tiene permisos para eliminar los elementos de una propiedad que es nula " & ex.Message)
            End Try

            objDE.Close()

        End If


    End Sub

    ''' <summary>
    ''' As in the other setters, a name with no match shows a message and nothing is written.
    ''' The admin logon is set on objDE before the write.
    ''' </summary>
    Public Shared Sub setUserPropertyObject(ByVal UserName As String, ByVal UserProperty As String, ByVal dat As Object)

        ' Writes an untyped value. The runtime type of dat decides how it is stored, and an Object
        ' array replaces the property with several values.
        Dim objRootDSE As DirectoryEntry
        Dim objSearcher As DirectorySearcher
        Dim objResults As SearchResultCollection
        Dim User As DirectoryEntry
        Dim objDE As DirectoryEntry

        objRootDSE = New DirectoryEntry

        objRootDSE.Username = adminLogon
        objRootDSE.Password = adminPassword
        objRootDSE.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        objSearcher = New DirectorySearcher(objRootDSE)
        objSearcher.Filter = "(&(objectClass=user) (sAMAccountName=" & EscapeLdapFilterValue(UserName) & "))"
        objSearcher.SearchScope = SearchScope.Subtree

        objResults = objSearcher.FindAll() ' => devuelve todos los objetos que se han encontrado en el de result

        If objResults.Count = 0 Then
            MsgBox("Error obteniendo dato")
            ' This method leaves early instead of using an Else, so everything below assumes a
            ' match exists.
            Exit Sub
        End If

        objDE = New DirectoryEntry(objResults(0).Path)

        objDE.Username = adminLogon
        objDE.Password = adminPassword
        objDE.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        ' Like the other Value assignments, this replaces all existing values in the cache and is
        ' sent only by the commit below.
        objDE.Properties(UserProperty).Value = dat

        Try
            objDE.CommitChanges()
        Catch ex As System.AccessViolationException
            MsgBox("No tienes permisos para asignar este dato a " & UserProperty & ex.Message)
        Catch ex As ArgumentException
            MsgBox("El dato no tiene el formato requerido para poder asignarse a " & UserProperty & ex.Message)
        Catch ex As FormatException
            MsgBox("El dato no tiene el formato requerido para poder asignarse a" & UserProperty & ex.Message)
        End Try

    End Sub


    ''' <summary>
    ''' Removes every value of a property without loading it first, then commits and closes the user
    ''' entry. The root entry and the result collection are left open.
    ''' </summary>
    Public Shared Sub ClearUserProperty(ByVal UserName As String, ByVal UserProperty As String)

        Dim objRootDSE As DirectoryEntry
        Dim objSearcher As DirectorySearcher
        Dim objResults As SearchResultCollection
        Dim User As DirectoryEntry
        Dim objDE As DirectoryEntry

        objRootDSE = New DirectoryEntry

        objRootDSE.Username = adminLogon
        objRootDSE.Password = adminPassword
        objRootDSE.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

        objSearcher = New DirectorySearcher(objRootDSE)
        objSearcher.Filter = "(&(objectClass=user) (sAMAccountName=" & EscapeLdapFilterValue(UserName) & "))"
        objSearcher.SearchScope = SearchScope.Subtree
        Dim ObjExiste As Object

        objResults = objSearcher.FindAll() ' => devuelve todos los objetos que se han encontrado en el de result


        If objResults.Count = 0 Then

            MsgBox("Error obteniendo datos")


        Else
            objDE = New DirectoryEntry(objResults(0).Path)


            objDE.Username = adminLogon
            objDE.Password = adminPassword
            objDE.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            ' Clear on a collection that was not loaded still marks the property as emptied, so
            ' the commit removes it on the server.
            objDE.Properties(UserProperty).Clear()

            Try
                ' The inner handlers turn AccessViolationException and ArgumentNullException into
                ' messages. Other exception types thrown by the commit are not caught by either
                ' Try.
                Try
                    objDE.CommitChanges()
                Catch ex As System.AccessViolationException
                    MsgBox("No tiene permisos para eliminar los elementos de " & UserProperty & ex.Message)
                Catch ex As System.ArgumentNullException
                    MsgBox("No tiene permisos para eliminar los elementos de una propiedad que es nula " & ex.Message)
                End Try

            Catch ex As System.AccessViolationException
                MsgBox("No tienes permisos para realizar un borrado para " & UserProperty & ex.Message)
            End Try
            ' The entry is closed on the match branch after any handled commit error as well.
            objDE.Close()
        End If
    End Sub

End Class
