Imports System.DirectoryServices

Partial Public Class MailClass

#Region "Mailbox Size Limits"

    ''' <summary>
    ''' Only a size of -1 clears msExchRecipLimit. Every other value, including 0 and other
    ''' negatives, is written exactly as given.
    ''' </summary>
    Public Shared Sub SetReceptientLimits(ByVal userDN As String, ByVal size As Integer)

        ' Starting from an empty entry means the Finally block has an object to dispose even when
        ' the search fails before GetDirectoryEntry replaces it.
        Dim usrEntry As New DirectoryEntry()
        Dim ds As DirectorySearcher = Nothing
        Dim res As SearchResult
        Dim myOU As DirectoryEntry = Nothing

        Try

            'Enlace de directorio al objeto que se va a configurar.
            myOU = New DirectoryEntry("LDAP://" & userDN)

            'Recupera el objeto mediante el método FindOne.
            ds = New DirectorySearcher(myOU)
            ' Base scope limits the search to the bound object itself, so the filter only checks
            ' that userDN names a person. If it does not, FindOne returns Nothing and the call on
            ' res throws, which the outer Catch reports.
            ds.SearchScope = SearchScope.Base
            ds.Filter = "(objectCategory=person)"
            ' PropertiesToLoad only shapes the SearchResult. The write goes through the
            ' DirectoryEntry taken from the result, so this line does not choose which attribute
            ' is changed.
            ds.PropertiesToLoad.Add("msExchRecipLimit")
            res = ds.FindOne()
            usrEntry = res.GetDirectoryEntry()
            ' The credentials go on the entry returned by the search, so only the commit runs as
            ' the Settings account. The search itself runs through myOU, which has no credentials
            ' set and so uses the current process identity.
            usrEntry.Username = Settings.adminLogon
            usrEntry.Password = Settings.adminPassword
            usrEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            'Asigna el valor del número máximo de destinatarios por mensaje. Si el valor de la propiedad msExchRecipLimit es 
            'NULL, Exchange utiliza el parámetro del sistema (msExchNumRecipilimit). Si el valor de la propiedad msExchNumRecipilimit es NULL, se supone que 
            'no hay ningún límite para el número de destinatarios.
            If size = -1 Then
                ' Assigning Nothing removes the attribute's value when the change is committed.
                usrEntry.Properties("msExchRecipLimit").Value = Nothing
            Else
                usrEntry.Properties("msExchRecipLimit").Value = size
            End If

            ' The inner Try catches only the listed exception types. Any other commit failure,
            ' such as a directory COM error, reaches the outer Catch, which shows the full
            ' exception text instead of only the message.
            Try
                usrEntry.CommitChanges()
            Catch e As System.AccessViolationException
                MsgBox("No tiene permiso para establecer el número límite de receptores de los mensajes " + e.Message)
            Catch e As FormatException
                MsgBox("El valor que se quiere asignar al número límite de receptores de los mensajes no tiene el formato adecuado " + e.Message)
            Catch e As ArithmeticException
                MsgBox("El valor que se quiere asignar al número límite de receptores de los mensajes no es válido " + e.Message)
            End Try

        Catch ex As Exception
            MsgBox("Error al modificar el numero de destinatarios : " & ex.ToString())
        Finally
            ' All three objects are released on every path, including the path where res came back
            ' as Nothing.
            usrEntry.Dispose()
            myOU.Dispose()
            ds.Dispose()
            res = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Writes only the mDBUseDefaults flag. The quota setters below never change this flag, so
    ''' choosing between store defaults and per-mailbox values is left to whoever calls this method.
    ''' </summary>
    Public Shared Sub SetUseMDBDefaults(ByVal userDN As String, ByVal useDefaults As Boolean)

        Dim usrEntry As New DirectoryEntry()
        Dim ds As DirectorySearcher = Nothing
        Dim res As SearchResult
        Dim myOU As DirectoryEntry = Nothing

        Try

            myOU = New DirectoryEntry("LDAP://" & userDN)
            ds = New DirectorySearcher(myOU)
            ds.SearchScope = SearchScope.Base
            ds.Filter = "(objectCategory=person)"
            ' Same base-scope lookup as in SetReceptientLimits: userDN must name a person object,
            ' or the outer Catch reports the failed lookup.
            ds.PropertiesToLoad.Add("mDBUseDefaults")
            res = ds.FindOne()
            usrEntry = res.GetDirectoryEntry()
            usrEntry.Username = Settings.adminLogon
            usrEntry.Password = Settings.adminPassword
            usrEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            'Asigna el valor del indicador mDBUseDefaults, que define si el buzón asociado a ese usuario contiene los 
            'límites definidos en Configuración del sistema o almacena valores personalizados.
            usrEntry.Properties("mDBUseDefaults").Value = useDefaults

            ' Only permission and format errors get their own message here. Other commit errors
            ' fall through to the outer handler.
            Try
                usrEntry.CommitChanges()
            Catch e As System.AccessViolationException
                MsgBox("Error, no se tienen permisos para establecer los límites por defecto del buzón " + e.Message)
            Catch e As FormatException
                MsgBox("Error, el formato de los datos es incorrecto para establecer los límites por defecto del buzón " + e.Message)
            End Try


        Catch ex As Exception
            MsgBox("Error al establecer el valor de almacenamiento por defecto : " & ex.ToString())
        Finally
            usrEntry.Dispose()
            myOU.Dispose()
            ds.Dispose()
            res = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Writes mDBStorageQuota unchanged. Unlike SetReceptientLimits, it has no -1 case, so this
    ''' method cannot clear the warning limit.
    ''' </summary>
    Public Shared Sub SetWarningLimit(ByVal userDN As String, ByVal warningLimit As Integer)

        Dim usrEntry As New DirectoryEntry()
        Dim ds As DirectorySearcher = Nothing
        Dim res As SearchResult
        Dim myOU As DirectoryEntry = Nothing

        Try

            myOU = New DirectoryEntry("LDAP://" & userDN)
            ds = New DirectorySearcher(myOU)
            ds.SearchScope = SearchScope.Base
            ds.Filter = "(objectCategory=person)"
            ds.PropertiesToLoad.Add("mDBStorageQuota")
            res = ds.FindOne()
            usrEntry = res.GetDirectoryEntry()
            ' The administrator credentials apply only to the entry being written, as in the other
            ' setters.
            usrEntry.Username = Settings.adminLogon
            usrEntry.Password = Settings.adminPassword
            usrEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            'Asigna el valor del almacenamiento que, una vez sobrepasado, hace saltar un aviso en el buzón. Asimismo, 
            'impide el envío de mensajes desde este buzón sin limitar la recepción.
            usrEntry.Properties("mDBStorageQuota").Value = warningLimit

            Try
                usrEntry.CommitChanges()
            Catch e As System.AccessViolationException
                MsgBox("Error, no se tienen permisos para establecer el valor de almacenamiento del buzón que una vez sobrepasado hace saltar un aviso " + e.Message)
            Catch e As FormatException
                MsgBox("Error, el formato de los datos es incorrecto para establecer el valor de almacenamiento del buzón que una vez sobrepasado hace saltar un aviso " + e.Message)
            End Try

        Catch ex As Exception
            MsgBox("Error al establecer el valor de almacenamiento que una vez sobrepasado hace saltar un aviso : " & ex.ToString())
        Finally
            usrEntry.Dispose()
            myOU.Dispose()
            ds.Dispose()
            res = Nothing
        End Try


    End Sub

    ''' <summary>
    ''' Writes mDBOverQuotaLimit as given. Nothing checks that it is at least the warning limit or
    ''' at most the send-and-receive limit.
    ''' </summary>
    Public Shared Sub SetDeniedSendLimit(ByVal userDN As String, ByVal deniedSendLimit As Integer)

        Dim usrEntry As New DirectoryEntry()
        Dim ds As DirectorySearcher = Nothing
        Dim res As SearchResult
        Dim myOU As DirectoryEntry = Nothing

        Try

            myOU = New DirectoryEntry("LDAP://" & userDN)
            ds = New DirectorySearcher(myOU)
            ds.SearchScope = SearchScope.Base
            ds.Filter = "(objectCategory=person)"
            ds.PropertiesToLoad.Add("mDBOverQuotaLimit")
            res = ds.FindOne()
            usrEntry = res.GetDirectoryEntry()
            usrEntry.Username = Settings.adminLogon
            usrEntry.Password = Settings.adminPassword
            usrEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            'Asigna el valor del almacenamiento máximo (en KB), en el envío (el buzón impide el envío de mensajes).
            'Si su valor es NULL, este buzón utiliza los límites definidos en Configuración del sistema.
            usrEntry.Properties("mDBOverQuotaLimit").Value = deniedSendLimit

            ' Commit errors other than the two caught types are reported by the outer Catch.
            Try
                usrEntry.CommitChanges()
            Catch e As System.AccessViolationException
                MsgBox("Error, no se tienen permisos para establecer el valor de almacenamiento máximo, en el envío, del buzón " + e.Message)
            Catch e As FormatException
                MsgBox("Error, el formato de los datos es incorrecto para establecer el valor de almacenamiento máximo, en el envío, del buzón " + e.Message)
            End Try

        Catch ex As Exception
            MsgBox("Error al establecer el valor de almacenamiento máximo, en el envío, del buzón : " & ex.ToString())
        Finally
            usrEntry.Dispose()
            myOU.Dispose()
            ds.Dispose()
            res = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Writes mDBOverHardQuotaLimit as given. Like the other quota setters, it has no value that
    ''' clears the attribute and no check against the other two limits.
    ''' </summary>
    Public Shared Sub SetDeniedSendAndReceiveLimit(ByVal userDN As String, ByVal deniedSendAndReceiveLimit As Integer)
        Dim usrEntry As New DirectoryEntry()
        Dim ds As DirectorySearcher = Nothing
        Dim res As SearchResult
        Dim myOU As DirectoryEntry = Nothing

        Try

            myOU = New DirectoryEntry("LDAP://" & userDN)
            ds = New DirectorySearcher(myOU)
            ds.SearchScope = SearchScope.Base
            ds.Filter = "(objectCategory=person)"
            ds.PropertiesToLoad.Add("mDBOverHardQuotaLimit")
            res = ds.FindOne()
            usrEntry = res.GetDirectoryEntry()
            usrEntry.Username = Settings.adminLogon
            usrEntry.Password = Settings.adminPassword
            usrEntry.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation

            'Asigna el valor de almacenamiento máximo (en KB), en el envío y la recepción 
            'El buzón impide enviar y recibir mensajes. Si su valor es NULL, este buzón utiliza los límites definidos en Configuración del sistema 
            usrEntry.Properties("mDBOverHardQuotaLimit").Value = deniedSendAndReceiveLimit

            Try
                usrEntry.CommitChanges()
            Catch e As System.AccessViolationException
                MsgBox("Error, no se tienen permisos para establecer el valor de almacenamiento máximo, en el envío y la recepción, del buzón " + e.Message)
            Catch e As FormatException
                MsgBox("Error, el formato de los datos es incorrecto para establecer el valor de almacenamiento máximo, en el envío y la recepción, del buzón " + e.Message)
            End Try

        Catch ex As Exception
            MsgBox("Error al establecer el valor de almacenamiento máximo, en el envío y la recepción, del buzón : " & ex.ToString())
        Finally
            usrEntry.Dispose()
            myOU.Dispose()
            ds.Dispose()
            res = Nothing
        End Try

    End Sub


#End Region

#Region "Which other users have access to a mailbox (ACL)"

    ''' <summary>
    ''' Finds the account by sAMAccountName, binds to it as an ADSI object, reads its MailboxRights
    ''' security descriptor, and returns one entry per distinct trustee name in that descriptor's
    ''' DACL.
    ''' </summary>
    Public Shared Function GetDaclNames(ByVal User As String) As IList(Of String)

        ' Set up the root of the search using the ADsPath to the root of the domain
        Dim dirEntryObj As New DirectoryEntry()
        ' A DirectoryEntry with no path binds to the default domain root. These credentials apply
        ' only to the search, because the later GetObject call binds with the caller's own
        ' identity.
        dirEntryObj.Username = Settings.adminLogon
        dirEntryObj.Password = Settings.adminPassword
        dirEntryObj.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        Dim dirSearcherObj As New DirectorySearcher(dirEntryObj)
        dirSearcherObj.Filter = "(&(objectClass=user) (sAMAccountName=" & EscapeLdapFilterValue(User) & "))"
        dirSearcherObj.SearchScope = SearchScope.Subtree
        ' With subtree scope, several accounts could match, and only the first is used. If none
        ' match, values(0) throws and the exception leaves the function once the Finally block has
        ' disposed the search objects.
        Dim values As SearchResultCollection = dirSearcherObj.FindAll()
        Dim dNames As List(Of String) = New List(Of String)()
        Dim ent As Object = Nothing
        Try
            ' GetObject with the ADsPath and no class returns a late-bound ADSI object, which is
            ' what exposes MailboxRights. Every later member access is late-bound as well.
            ent = GetObject(values(0).Path, vbNullString)
        Finally
            values.Dispose()
            dirSearcherObj.Dispose()
            dirEntryObj.Dispose()
        End Try
        Dim MBRXS As Object = Nothing

        ' If one of the listed exceptions occurs, MBRXS stays Nothing and the function returns an
        ' empty list. Exception types not listed propagate to the caller.
        Try
            MBRXS = ent.MailboxRights
        Catch e As FormatException
            MsgBox("Error de formato del dato a obtener los objetos con permisos sobre " + User + e.Message)
        Catch e As AccessViolationException
            MsgBox("Error al obtener los objetos con permisos sobre, No tienes permisos para acceder a este dato " + e.Message)
        Catch e As ArgumentOutOfRangeException
            MsgBox("Error al obtener los objetos con permisos sobre,Se ha intentado obtener un dato con un índice fuera de rango en el large integer " + e.Message)
        Catch e As OperationCanceledException
            MsgBox("Error al obtener los objetos con permisos sobre,Se está intentando obtener un dato involucrado en una operación cancelada en el large integer " + e.Message)
        Catch e As Data.OperationAbortedException
            MsgBox("Error al obtener los objetos con permisos sobre,Se está intentando obtener un dato involucrado en una operación abortada en el large integer " + e.Message)
        Catch e As OutOfMemoryException
            MsgBox("Error al obtener los objetos con permisos sobre,La memoria está totalmente ocupada " + e.Message)
        Catch e As FieldAccessException
            MsgBox("Error al acceder a al ubicación física del dato en el large integer " + e.Message)
        Catch e As MissingFieldException
            MsgBox("Error al obtener los objetos con permisos sobre, al acceder a al ubicación física del dato, no existe " + e.Message)
        End Try

        If MBRXS Is Nothing Then Return dNames
        Dim myDacl As Object = MBRXS.DiscretionaryAcl
        ' The object created here is replaced on the first pass, because For Each assigns each ACE
        ' of myDacl to ace in turn.
        Dim ace As Object = CreateObject("AccessControlEntry")

        For Each ace In myDacl

            Dim exists As Boolean = False
            ' Splitting on the backslash keeps the part after the first backslash as the name. For
            ' example, "NT AUTHORITY\SELF" gives {"NT AUTHORITY","SELF"} and adds "SELF", while a
            ' trustee with no backslash is used whole.
            Dim trustee As String() = ace.trustee.split("\")

            ' This is a linear scan of the names collected so far, so the whole pass is quadratic
            ' in the number of ACEs. A trustee with several ACEs, for example one allow and one
            ' deny, is kept once. The same account name from two different domains also collapses
            ' into one entry.
            For index As Integer = 0 To dNames.Count() - 1

                If trustee.Count() > 1 Then

                    If trustee(1) = dNames(index) Then
                        exists = True

                        Exit For
                    End If

                Else

                    If trustee(0) = dNames(index) Then
                        exists = True
                        Exit For
                    End If

                End If

            Next

            ' New names are appended, so the list keeps the order in which each trustee first
            ' appears in the DACL.
            If Not exists Then

                If trustee.Count() > 1 Then
                    dNames.Add(trustee(1))
                Else
                    dNames.Add(trustee(0))
                End If

            End If

        Next

        Return dNames

    End Function

    ''' <summary>
    ''' Works like GetDaclNames, with two differences. The filter checks only sAMAccountName, so
    ''' objects of any class can match. The descriptor read is the object's own ntSecurityDescriptor
    ''' rather than its mailbox rights.
    ''' </summary>
    Public Shared Function GetDaclNamesNT(ByVal User As String) As IList(Of String)

        ' Set up the root of the search using the ADsPath to the root of the domain
        Dim dirEntryObj As New DirectoryEntry()
        dirEntryObj.Username = Settings.adminLogon
        dirEntryObj.Password = Settings.adminPassword
        dirEntryObj.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        Dim dirSearcherObj As New DirectorySearcher(dirEntryObj)
        ' The filter has no objectClass term, so a group or computer that shares the name can be
        ' the first result used.
        dirSearcherObj.Filter = "(&(sAMAccountName=" & EscapeLdapFilterValue(User) & "))"
        dirSearcherObj.SearchScope = SearchScope.Subtree
        Dim values As SearchResultCollection = dirSearcherObj.FindAll()
        Dim dNames As List(Of String) = New List(Of String)()

        Dim ent As Object = Nothing
        Try
            ' If no account matches, indexing values(0) throws here, and the exception escapes
            ' after the Finally block runs.
            ent = GetObject(values(0).Path, vbNullString)
        Finally
            values.Dispose()
            dirSearcherObj.Dispose()
            dirEntryObj.Dispose()
        End Try
        Dim MBRXS As Object = Nothing

        Try

            ' Through ADSI, Get returns a security descriptor object whose DiscretionaryAcl the
            ' loop below walks, just as with MailboxRights.
            MBRXS = ent.Get("ntSecurityDescriptor")

        Catch e As FormatException
            MsgBox("Error de formato del dato a obtener los objetos con permisos sobre " + User + e.Message)
        Catch e As AccessViolationException
            MsgBox("Error al obtener los objetos con permisos sobre, No tienes permisos para acceder a este dato " + e.Message)
        Catch e As ArgumentOutOfRangeException
            MsgBox("Error al obtener los objetos con permisos sobre,Se ha intentado obtener un dato con un índice fuera de rango en el large integer " + e.Message)
        Catch e As OperationCanceledException
            MsgBox("Error al obtener los objetos con permisos sobre,Se está intentando obtener un dato involucrado en una operación cancelada en el large integer " + e.Message)
        Catch e As Data.OperationAbortedException
            MsgBox("Error al obtener los objetos con permisos sobre,Se está intentando obtener un dato involucrado en una operación abortada en el large integer " + e.Message)
        Catch e As OutOfMemoryException
            MsgBox("Error al obtener los objetos con permisos sobre,La memoria está totalmente ocupada " + e.Message)
        Catch e As FieldAccessException
            MsgBox("Error al acceder a al ubicación física del dato en el large integer " + e.Message)
        Catch e As MissingFieldException
            MsgBox("Error al obtener los objetos con permisos sobre, al acceder a al ubicación física del dato, no existe " + e.Message)
        End Try

        ' A caught read failure leaves MBRXS as Nothing and yields an empty list instead of an
        ' error.
        If MBRXS Is Nothing Then Return dNames
        Dim myDacl As Object = MBRXS.DiscretionaryAcl
        Dim ace As Object = CreateObject("AccessControlEntry")

        For Each ace In myDacl

            Dim exists As Boolean = False
            ' Trustees in DOMAIN\name form contribute only the name part, so names from different
            ' domains can merge.
            Dim trustee As String() = ace.trustee.split("\")

            For index As Integer = 0 To dNames.Count() - 1

                If trustee.Count() > 1 Then

                    If trustee(1) = dNames(index) Then
                        exists = True

                        Exit For
                    End If

                Else

                    If trustee(0) = dNames(index) Then
                        exists = True
                        Exit For
                    End If

                End If

            Next

            ' The first occurrence of each name wins, and later ACEs for the same name are
            ' skipped.
            If Not exists Then

                If trustee.Count() > 1 Then
                    dNames.Add(trustee(1))
                Else
                    dNames.Add(trustee(0))
                End If

            End If

        Next

        ' Both readers return a List boxed as IList. It is never Nothing, but it can be empty when
        ' the descriptor could not be read.
        Return dNames

    End Function

#End Region

End Class
