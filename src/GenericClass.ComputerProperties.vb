Imports System.DirectoryServices

Partial Public Class GenericClass

    ''' <summary>
    ''' Matches on cn, while every other method here matches sAMAccountName, so the same name string
    ''' may not find the computer in both places. Any match counts as existing, including
    ''' duplicates. When one of the listed exceptions is caught, the message is shown and the
    ''' function returns its default False. Exceptions not listed reach the caller.
    ''' </summary>
    Public Shared Function ComputerExists(ByVal CName As String) As Boolean
        Try


            ' No path is given, so the search starts at the default naming context and uses the
            ' admin credentials set below.
            Dim deServer As New DirectoryEntry()
            deServer.Username = Settings.adminLogon
            deServer.Password = Settings.adminPassword
            deServer.AuthenticationType = AuthenticationTypes.Delegation Or AuthenticationTypes.Secure
            Dim searcher As New System.DirectoryServices.DirectorySearcher()
            searcher.SearchRoot = deServer
            searcher.Filter = "(&(objectClass=computer) (cn=" & EscaparFiltroLdap(CName) & "))"
            Dim results As System.DirectoryServices.SearchResultCollection
            results = searcher.FindAll()
            Dim count As Integer
            count = results.Count
            results.Dispose()
            deServer.Dispose()
            If count = 0 Then
                Return False
            Else
                Return True
            End If
        Catch ex As System.FormatException

            MsgBox("Error al saber si el equipo existe, Error de formato del acceso al directorio activo  " & ex.Message)

        Catch ex As System.AccessViolationException

            MsgBox("Error al saber si el equipo existe, No tienes permisos para acceder al directorio activo" & ex.Message)

        Catch ex As System.ArgumentOutOfRangeException

            'Ocurre si se ha intentado obtener un dato con un índice fuera de rango.
            MsgBox("Error al saber si el equipo existe, Se ha intentado obtener un dato con un índice fuera de rango " & ex.Message)

        Catch ex As System.OperationCanceledException

            'Ocurre cuando se está intentando obtener un dato involucrado en una operación cancelada 
            MsgBox("Error al saber si el equipo existe, Se está intentando obtener un dato involucrado en una operación cancelada " & ex.Message)

        Catch ex As System.Data.OperationAbortedException

            'Ocurre cuando se está intentando obtener un dato involucrado en una operación abortada
            MsgBox("Error al saber si el equipo existe, Se está intentando obtener un dato involucrado en una operación abortada " & ex.Message)

        Catch ex As System.OutOfMemoryException

            'Ocurre cuando la memoria está totalmente ocupada.
            MsgBox("Error al saber si el equipo existe, La memoria está totalmente ocupada " & ex.Message)

        Catch ex As System.FieldAccessException

            'Ocurre al acceder a al ubicación física del dato 
            MsgBox("Error al acceder a al ubicación física del dato " & ex.Message)

        Catch ex As System.MissingFieldException

            'Ocurre al acceder a al ubicación física del dato, no existe 
            MsgBox("Error al saber si el equipo existe, Error al acceder a al ubicación física del dato, no existe " & ex.Message)

        End Try

    End Function

    ''' <summary>
    ''' Overwrites the whole attribute with Datos, replacing every value it held. Only the first
    ''' match is written. When there is no match, a message is shown and nothing is written.
    ''' </summary>
    Public Shared Sub SetComputerProperty(ByVal CName As String, ByVal CProperty As String, ByVal Datos As String)
        ' This entry has no credentials of its own, so the search runs as the current user. Only
        ' deEntry, the entry that is written, uses the admin logon.
        Dim dirEntry As DirectoryEntry = New DirectoryEntry()
        Dim adSearcher As DirectorySearcher = New DirectorySearcher(dirEntry)
        adSearcher.Filter = "(&(objectClass=computer) (sAMAccountName=" & EscaparFiltroLdap(CName) & "))"
        adSearcher.SearchScope = SearchScope.Subtree
        Dim results As SearchResultCollection = adSearcher.FindAll()
        Dim deEntry As DirectoryEntry
        If (results.Count = 0) Then
            MsgBox("Error cargando" & CProperty)
        Else
            deEntry = New DirectoryEntry(results(0).Path)
            deEntry.Username = Settings.adminLogon
            deEntry.Password = Settings.adminPassword
            deEntry.AuthenticationType = AuthenticationTypes.Delegation Or AuthenticationTypes.Secure

            ' Setting Value replaces all existing values. SetComputerPropertyHex uses Add, which
            ' keeps them.
            deEntry.Properties(CProperty).Value = Datos
            Try
                deEntry.CommitChanges()
            Catch ex As System.NullReferenceException

                'Los datos han de tener algún valor para poder asignarlos a CProperty 
                MsgBox("Los datos han de tener algún valor para poder asignarlos a " & CProperty & ex.Message)

            Catch ex As System.FormatException

                'Error de formato del dato a introducir en CProperty 
                MsgBox("Error de formato del dato a introducir en  " & CProperty & ex.Message)

            Catch ex As System.AccessViolationException

                'Ocurre cuando no se tienen permisos para asignar este dato a Cproperty
                MsgBox("No tienes permisos para asignar este dato a " & CProperty & ex.Message)

            End Try
            deEntry.Dispose()
        End If
        results.Dispose()
        dirEntry.Dispose()
    End Sub

    ''' <summary>
    ''' Datos must hold at least 32 hex digits with no dashes. Only positions 0 to 31 are read and
    ''' any further characters are ignored. A shorter string fails on the index, and non-hex digits
    ''' fail in New Guid. Both happen before the Try, so these exceptions reach the caller.
    ''' </summary>
    Public Shared Sub SetComputerPropertyHex(ByVal CName As String, ByVal CProperty As String, ByVal Datos As String)
        Dim dirEntry As DirectoryEntry = New DirectoryEntry()
        Dim adSearcher As DirectorySearcher = New DirectorySearcher(dirEntry)
        adSearcher.Filter = "(&(objectClass=computer) (sAMAccountName=" & EscaparFiltroLdap(CName) & "))"
        adSearcher.SearchScope = SearchScope.Subtree
        Dim results As SearchResultCollection = adSearcher.FindAll()
        If (results.Count = 0) Then
            MsgBox("Error cargando" & CProperty)
        Else
            ' Rebuilds the 8-4-4-4-12 form in parentheses, which the Guid constructor accepts. For
            ' example, "00112233445566778899aabbccddeeff" becomes
            ' "(00112233-4455-6677-8899-aabbccddeeff)".
            Dim guidTexto As String = "("
            Dim contador As Integer = 0
            ' The loop bounds only set how many characters each group takes: 8, 4, 4, 4 and 12.
            ' contador carries the read position from one group to the next.
            For i As Integer = 0 To 7
                guidTexto += Datos(contador)
                contador += 1
            Next
            guidTexto += "-"
            For i As Integer = 8 To 11
                guidTexto += Datos(contador)
                contador += 1
            Next
            guidTexto += "-"
            For i As Integer = 12 To 15
                guidTexto += Datos(contador)
                contador += 1
            Next
            guidTexto += "-"
            For i As Integer = 16 To 19
                guidTexto += Datos(contador)
                contador += 1
            Next
            guidTexto += "-"
            'Hexadecimal sin guiones
            For i As Integer = 20 To 31
                guidTexto += Datos(contador)
                contador += 1
            Next
            guidTexto += ")"
            ' ToByteArray stores the first three groups little-endian. The example above is
            ' written as 33 22 11 00 55 44 77 66 88 99 AA BB CC DD EE FF, not in the order of the
            ' text.
            Dim elGuid As New Guid(guidTexto)
            Dim deEntry As New DirectoryEntry(results(0).Path)
            deEntry.Username = Settings.adminLogon
            deEntry.Password = Settings.adminPassword
            deEntry.AuthenticationType = AuthenticationTypes.Delegation Or AuthenticationTypes.Secure
            ' Loads only this attribute before the Add, so the new value is appended to the values
            ' it already holds instead of replacing them.
            deEntry.RefreshCache(New String() {CProperty})
            deEntry.Properties(CProperty).Add(elGuid.ToByteArray())
            Try
                deEntry.CommitChanges()

            Catch ex As System.NullReferenceException

                'Los datos han de tener algún valor para poder asignarlos a CProperty 
                MsgBox("Los datos han de tener algún valor para poder asignarlos a " & CProperty & ex.Message)

            Catch ex As System.FormatException

                'Error de formato del dato a introducir en CProperty 
                MsgBox("Error de formato del dato a introducir en  " & CProperty & ex.Message)

            Catch ex As System.AccessViolationException

                'Ocurre cuando no se tienen permisos para asignar este dato a Cproperty
                MsgBox("No tienes permisos para asignar este dato a " & CProperty & ex.Message)

            End Try
            deEntry.Dispose()

        End If
        results.Dispose()
        dirEntry.Dispose()
    End Sub

    ''' <summary>
    ''' Returns only groups whose member attribute names the computer directly. Groups reached
    ''' through nesting are not listed, and neither is a primary group, which is not recorded in
    ''' member.
    ''' </summary>
    Public Shared Function GetComputerGroups(ByVal Name As String) As List(Of String)
        Try


            'Obtiene el DN del equipo Name
            Dim dirEntry As New DirectoryEntry()
            dirEntry.Username = Settings.adminLogon
            dirEntry.Password = Settings.adminPassword
            dirEntry.AuthenticationType = AuthenticationTypes.Delegation Or AuthenticationTypes.Secure
            Dim adSearcher As DirectorySearcher = New DirectorySearcher(dirEntry)
            adSearcher.Filter = "(&(objectClass=computer) (sAMAccountName=" & EscaparFiltroLdap(Name) & "))"
            adSearcher.SearchScope = SearchScope.Subtree
            Dim results As SearchResultCollection = adSearcher.FindAll()
            ' With no match, results(0) throws ArgumentOutOfRangeException. That is caught below,
            ' a message is shown and the function returns Nothing, so callers must allow for a
            ' Nothing list.
            Dim userDetails As DirectoryEntry = New DirectoryEntry(results(0).Path)
            Dim UsuarioDN As String

            UsuarioDN = userDetails.Properties("distinguishedName").Value.ToString

            'Obtiene los grupos a los que vía UsuarioDN pertenece Name
            Dim GrupEntry As New DirectoryEntry()
            GrupEntry.Username = Settings.adminLogon
            GrupEntry.Password = Settings.adminPassword
            GrupEntry.AuthenticationType = AuthenticationTypes.Delegation Or AuthenticationTypes.Secure
            Dim GrupSearcher As DirectorySearcher = New DirectorySearcher(GrupEntry)
            ' The DN is escaped as well, because distinguished names can contain parentheses or
            ' backslashes that would otherwise break the filter.
            GrupSearcher.Filter = "(&(objectClass=group) (member=" & EscaparFiltroLdap(UsuarioDN) & "))"
            GrupSearcher.SearchScope = SearchScope.Subtree
            Dim GroupCollection As SearchResultCollection = GrupSearcher.FindAll()
            Dim LosGrupos As List(Of String)
            LosGrupos = New List(Of String)
            Dim k As Integer = 1
            For Each groupResult As SearchResult In GroupCollection
                Dim groupuserDetails As DirectoryEntry = New DirectoryEntry(groupResult.Path)
                LosGrupos.Add(groupuserDetails.Properties("sAMAccountName").Value.ToString)
                groupuserDetails.Dispose()
            Next
            GroupCollection.Dispose()
            GrupEntry.Dispose()
            userDetails.Dispose()
            results.Dispose()
            dirEntry.Dispose()

            ' An empty list means the computer was found but is a direct member of no group.
            GetComputerGroups = LosGrupos

        Catch ex As System.FormatException

            'Error de formato del acceso a los grupos de los que el equipo es miembro 
            MsgBox("Error al obtener los grupos a los que pertenece el equipo, Error de formato del acceso a los grupos de los que el equipo es miembro  " & ex.Message)

        Catch ex As System.AccessViolationException

            'Ocurre cuando no se tienen permisos para acceder a los atributos del equipo 
            MsgBox("Error al obtener los grupos a los que pertenece el equipo, No tienes permisos para acceder a los atributos del equipo " & ex.Message)

        Catch ex As System.ArgumentOutOfRangeException

            'Ocurre si se ha intentado obtener un dato con un índice fuera de rango.
            MsgBox("Error al obtener los grupos a los que pertenece el equipo, Se ha intentado obtener un dato con un índice fuera de rango " & ex.Message)

        Catch ex As System.OperationCanceledException

            'Ocurre cuando se está intentando obtener un dato involucrado en una operación cancelada 
            MsgBox("Error al obtener los grupos a los que pertenece el equipo, Se está intentando obtener un dato involucrado en una operación cancelada " & ex.Message)

        Catch ex As System.Data.OperationAbortedException

            'Ocurre cuando se está intentando obtener un dato involucrado en una operación abortada
            MsgBox("Error al obtener los grupos a los que pertenece el equipo, Se está intentando obtener un dato involucrado en una operación abortada " & ex.Message)

        Catch ex As System.OutOfMemoryException

            'Ocurre cuando la memoria está totalmente ocupada.
            MsgBox("Error al obtener los grupos a los que pertenece el equipo, La memoria está totalmente ocupada " & ex.Message)

        Catch ex As System.FieldAccessException

            'Ocurre al acceder a al ubicación física del dato 
            MsgBox("Error al obtener los grupos a los que pertenece el equipo, Error al acceder a al ubicación física del dato " & ex.Message)

        Catch ex As System.MissingFieldException

            'Ocurre al acceder a al ubicación física del dato, no existe 
            MsgBox("Error al obtener los grupos a los que pertenece el equipo, Error al acceder a al ubicación física del dato, no existe " & ex.Message)

        End Try

    End Function

    ''' <summary>
    ''' Returns "" when no computer matches or the attribute is empty. When one of the listed
    ''' exceptions is caught, the return value is Nothing.
    ''' </summary>
    Public Shared Function GetComputerPropertyOIdentifier(ByVal CName As String, ByVal CProperty As String) As String
        'Funciona para los campos MHS-O/OU-Identifier con valores de más de 1 caracter, con un campo residual
        Dim dirEntry As New DirectoryEntry()
        dirEntry.Username = Settings.adminLogon
        dirEntry.Password = Settings.adminPassword
        dirEntry.AuthenticationType = AuthenticationTypes.Delegation Or AuthenticationTypes.Secure
        Dim adSearcher As DirectorySearcher = New DirectorySearcher(dirEntry)
        adSearcher.Filter = "(&(objectClass=computer) (sAMAccountName=" & EscaparFiltroLdap(CName) & "))"
        adSearcher.SearchScope = SearchScope.Subtree
        Dim results As SearchResultCollection = adSearcher.FindAll()
        If results.Count = 0 Then
            GetComputerPropertyOIdentifier = ""
        Else
            Try
                Dim DeEntry As DirectoryEntry = New DirectoryEntry(results(0).Path)
                If DeEntry.Properties(CProperty).Value IsNot Nothing Then
                    ' Value is an Object array only when the attribute holds several values, and
                    ' the last element is the one returned. A single value comes back as a plain
                    ' object, so this cast throws InvalidCastException, which none of the Catch
                    ' blocks handle.
                    Dim arreglo() As Object = CType(DeEntry.Properties(CProperty).Value, Object())
                    GetComputerPropertyOIdentifier = arreglo(arreglo.Length - 1).ToString
                Else
                    GetComputerPropertyOIdentifier = ""
                End If
                DeEntry.Dispose()
            Catch ex As System.FormatException

                'Error de formato del acceso al atributo del equipo 
                MsgBox("Error al obtener el valor del atributo del equipoError de formato del acceso al atributo del equipo  " & ex.Message)

            Catch ex As System.AccessViolationException

                'Ocurre cuando no se tienen permisos para acceder a los atributos del equipo 
                MsgBox("Error al obtener el valor del atributo del equipoNo tienes permisos para acceder a los atributos del equipo " & ex.Message)

            Catch ex As System.ArgumentOutOfRangeException

                'Ocurre si se ha intentado obtener un dato con un índice fuera de rango.
                MsgBox("Error al obtener el valor del atributo del equipoSe ha intentado obtener un dato con un índice fuera de rango " & ex.Message)

            Catch ex As System.OperationCanceledException

                'Ocurre cuando se está intentando obtener un dato involucrado en una operación cancelada 
                MsgBox("Error al obtener el valor del atributo del equipoSe está intentando obtener un dato involucrado en una operación cancelada " & ex.Message)

            Catch ex As System.Data.OperationAbortedException

                'Ocurre cuando se está intentando obtener un dato involucrado en una operación abortada
                MsgBox("Error al obtener el valor del atributo del equipoSe está intentando obtener un dato involucrado en una operación abortada " & ex.Message)

            Catch ex As System.OutOfMemoryException

                'Ocurre cuando la memoria está totalmente ocupada.
                MsgBox("Error al obtener el valor del atributo del equipoLa memoria está totalmente ocupada " & ex.Message)

            Catch ex As System.FieldAccessException

                'Ocurre al acceder a al ubicación física del dato 
                MsgBox("Error al obtener el valor del atributo del equipoError al acceder a al ubicación física del dato " & ex.Message)

            Catch ex As System.MissingFieldException

                'Ocurre al acceder a al ubicación física del dato, no existe 
                MsgBox("Error al obtener el valor del atributo del equipoError al acceder a al ubicación física del dato, no existe " & ex.Message)

            End Try
        End If
        results.Dispose()
        dirEntry.Dispose()
    End Function

    ''' <summary>
    ''' Returns the 64-bit attribute value as decimal text, or "" when no computer matches.
    ''' </summary>
    Public Shared Function GetComputerPropertyLargeInterval(ByVal CName As String, ByVal CProperty As String) As String
        'Funciona adecuadamente para un campo que requiere valores de más de 32 bits de longitud
        Dim dirEntry As New DirectoryEntry()
        dirEntry.Username = Settings.adminLogon
        dirEntry.Password = Settings.adminPassword
        dirEntry.AuthenticationType = AuthenticationTypes.Delegation Or AuthenticationTypes.Secure
        Dim adSearcher As DirectorySearcher = New DirectorySearcher(dirEntry)
        adSearcher.Filter = "(&(objectClass=computer) (sAMAccountName=" & EscaparFiltroLdap(CName) & "))"
        adSearcher.SearchScope = SearchScope.Subtree
        Dim results As SearchResultCollection = adSearcher.FindAll()
        If results.Count = 0 Then
            GetComputerPropertyLargeInterval = ""
        Else
            Dim UserEntry As DirectoryEntry = New DirectoryEntry(results(0).Path)
            Dim bytes As Byte() = New Byte(7) {}
            ' The value is read here, before the Try, so exceptions from this step reach the
            ' caller. A missing value gives zeros here and "" from the Nothing check below.
            Dim lgInt As ActiveDs.IADsLargeInteger = CType(UserEntry.Properties(CProperty).Value, ActiveDs.IADsLargeInteger)
            Dim Lowpart As Integer = If(lgInt Is Nothing, 0, lgInt.LowPart)
            Dim HighPart As Integer = If(lgInt Is Nothing, 0, lgInt.HighPart)
            ' LowPart is a signed Integer, so adding it to HighPart * 2^32 would sign-extend it.
            ' Copying the raw bytes makes it count as unsigned. For example, HighPart 1 with
            ' LowPart -1 gives bytes FF FF FF FF 01 00 00 00, which is 4294967296 + 4294967295 =
            ' 8589934591.
            BitConverter.GetBytes(Lowpart).CopyTo(bytes, 0)
            BitConverter.GetBytes(HighPart).CopyTo(bytes, 4)
            ' Low word at offset 0 and high word at offset 4 match what ToInt64 expects on a
            ' little-endian machine, the byte order BitConverter uses here.
            Dim vres As Int64 = BitConverter.ToInt64(bytes, 0)
            Try
                If UserEntry.Properties(CProperty).Value IsNot Nothing Then
                    GetComputerPropertyLargeInterval = CStr(vres)
                Else
                    GetComputerPropertyLargeInterval = ""
                End If
            Catch ex As System.FormatException

                'Error de formato del acceso al atributo del equipo 
                MsgBox("Error al obtener el valor del atributo del equipoError de formato del acceso al atributo del equipo  " & ex.Message)

            Catch ex As System.AccessViolationException

                'Ocurre cuando no se tienen permisos para acceder a los atributos del equipo 
                MsgBox("Error al obtener el valor del atributo del equipoNo tienes permisos para acceder a los atributos del equipo " & ex.Message)

            Catch ex As System.ArgumentOutOfRangeException

                'Ocurre si se ha intentado obtener un dato con un índice fuera de rango.
                MsgBox("Error al obtener el valor del atributo del equipoSe ha intentado obtener un dato con un índice fuera de rango " & ex.Message)

            Catch ex As System.OperationCanceledException

                'Ocurre cuando se está intentando obtener un dato involucrado en una operación cancelada 
                MsgBox("Error al obtener el valor del atributo del equipoSe está intentando obtener un dato involucrado en una operación cancelada " & ex.Message)

            Catch ex As System.Data.OperationAbortedException

                'Ocurre cuando se está intentando obtener un dato involucrado en una operación abortada
                MsgBox("Error al obtener el valor del atributo del equipoSe está intentando obtener un dato involucrado en una operación abortada " & ex.Message)

            Catch ex As System.OutOfMemoryException

                'Ocurre cuando la memoria está totalmente ocupada.
                MsgBox("Error al obtener el valor del atributo del equipoLa memoria está totalmente ocupada " & ex.Message)

            Catch ex As System.FieldAccessException

                'Ocurre al acceder a al ubicación física del dato 
                MsgBox("Error al obtener el valor del atributo del equipoError al acceder a al ubicación física del dato " & ex.Message)

            Catch ex As System.MissingFieldException

                'Ocurre al acceder a al ubicación física del dato, no existe 
                MsgBox("Error al obtener el valor del atributo del equipoError al acceder a al ubicación física del dato, no existe " & ex.Message)

            End Try
            UserEntry.Dispose()
        End If
        results.Dispose()
        dirEntry.Dispose()
    End Function

    ''' <summary>
    ''' Every value placed in a filter goes through this step, so that names containing filter
    ''' syntax match literally instead of changing the query.
    ''' </summary>
    Private Shared Function EscaparFiltroLdap(ByVal Valor As String) As String
        'Escapa los caracteres especiales de un valor dentro de un filtro LDAP
        If Valor Is Nothing Then
            ' Returns Nothing for Nothing. Concatenated into a filter, this gives an empty value.
            Return Nothing
        End If
        Dim sb As New System.Text.StringBuilder()
        ' Each special character becomes a backslash followed by its two-digit hex code. For
        ' example, "PC(1)" becomes "PC\281\29". The backslash itself is escaped, so a value that
        ' is already escaped gets escaped again.
        For Each c As Char In Valor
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

End Class
