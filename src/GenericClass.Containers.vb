' Reads and changes Active Directory objects for GenericClass: it sets or tests the disable bit in
' a user's userAccountControl, lists or counts the direct children of a container given by
' distinguished name, and appends timestamped messages to a log file. Each directory method builds
' its own DirectoryEntry and DirectorySearcher, searches, binds to the hits, and closes or
' disposes these objects itself, so no directory state is kept between calls. Credentials come
' from Settings.adminLogon and Settings.adminPassword, and the container methods also use
' Settings.ldapServerName to build the LDAP path. Caught errors are shown with MsgBox and the
' method goes on without the failed item or value.
Imports System
Imports System.Collections.Generic
Imports System.Security.Cryptography
Imports Microsoft.Win32
Imports System.Security.Principal
Imports System.DirectoryServices
Imports System.Data
Imports System.Windows.Forms
Partial Public Class GenericClass

    ''' <summary>
    ''' Finds the account by SAMAccountName anywhere under the searcher's default root, then sets
    ''' the disable bit in userAccountControl and commits it under the Settings admin credentials;
    ''' an unknown name only writes a console line.
    ''' </summary>
    Public Shared Sub DisableAccount(ByVal Name As String)

        ' This parameterless entry has no path or credentials of its own, so the search runs as
        ' the current process against the domain that DirectorySearcher binds to by default.
        Dim objUser As DirectoryEntry = New DirectoryEntry
        Dim objSearcher As DirectorySearcher = New DirectorySearcher(objUser)
        objSearcher.Filter = "(SAMAccountName=" + EscaparFiltroLdap(Name) + ")"
        objSearcher.SearchScope = SearchScope.Subtree

        ' FindOne returns Nothing rather than throwing when nothing matches, which the If below
        ' relies on; with several matches only the first is used.
        Dim usuario As SearchResult = objSearcher.FindOne()

        If Not usuario Is Nothing Then

            Dim user As DirectoryEntry = New DirectoryEntry(usuario.Path)

            ' Credentials are set on this entry only, so the write in CommitChanges runs as the
            ' admin account while the search above did not.
            user.Username = Settings.adminLogon
            user.Password = Settings.adminPassword

            Dim val As Integer = CType(user.Properties("userAccountControl").Value, Integer)
            ' OR-ing in &H2 sets the disable flag and keeps every other flag: a value of 512
            ' becomes 514, and 514 stays 514, so disabling twice leaves the value unchanged.
            user.Properties("userAccountControl").Value = val Or &H2

            ' Only the three listed exception types are caught and shown; any other exception from
            ' CommitChanges still runs the Finally block and then reaches the caller.
            Try
                user.CommitChanges()
            Catch ex As System.AccessViolationException
                MsgBox("Error al deshabilitar la cuenta, no tiene permisos para deshabilitar la cuenta " & ex.Message)
            Catch ex As System.Data.ConstraintException
                MsgBox("Error al deshabilitar la cuenta, el habilitar la cuenta viola una regla preexistente " & ex.Message)
            Catch ex As System.ArgumentNullException
                MsgBox("Error al deshabilitar la cuenta, no se ha encontrado el objeto a deshabilitar " & ex.Message)
            Finally
                user.Close()
                objUser.Close()
            End Try

        Else
            Console.WriteLine("Usuario no existe")
        End If

        objUser.Close()


    End Sub

    ''' <summary>
    ''' Returns True only when the account exists and its userAccountControl has the &amp;H2 bit
    ''' set; a missing account (which also shows a message box), a clear bit, or a caught exception
    ''' all give False.
    ''' </summary>
    Public Shared Function isDisabled(ByVal Name As String) As Boolean

        Dim deshabilitado As Boolean

        Dim root As New DirectoryServices.DirectoryEntry()
        ' Unlike DisableAccount, the search itself runs under the admin credentials with Secure
        ' and Delegation authentication.
        root.Username = Settings.adminLogon
        root.Password = Settings.adminPassword
        root.AuthenticationType = DirectoryServices.AuthenticationTypes.Secure Or DirectoryServices.AuthenticationTypes.Delegation

        Dim searcher As New DirectoryServices.DirectorySearcher(root)
        searcher.Filter = ("(&(SAMAccountName=" & EscaparFiltroLdap(Name) & "))")
        searcher.SearchScope = DirectoryServices.SearchScope.Subtree
        Dim result As DirectoryServices.SearchResult = searcher.FindOne

        If Not result Is Nothing Then
            ' This entry is built from the path alone, without the credentials set on root, so
            ' reading its properties uses the current process's identity.
            Dim userObject As New DirectoryServices.DirectoryEntry(result.Path)

            Try

                Dim val As Integer = CType(userObject.Properties("userAccountControl").Value, Integer)

                ' Masking with &H2 tests only the disable bit: 514 And 2 gives 2, so True; 512 And
                ' 2 gives 0, so the method falls through and returns False.
                If (val And &H2) <> 0 Then

                    ' This early return closes both entries itself because it skips the Close
                    ' calls further down.
                    deshabilitado = True
                    userObject.Close()
                    root.Close()
                    Return deshabilitado

                End If

            Catch ex As System.FormatException
                MsgBox("Error al comprobar si el objeto está deshabilitado, Error de formato del dato que establece si el objeto está deshabilitado  " & ex.Message)
            Catch ex As System.AccessViolationException
                MsgBox("Error al comprobar si el objeto está deshabilitado, No tienes permisos para acceder al dato que establece si el objeto está deshabilitado " & ex.Message)
            Catch ex As System.ArgumentOutOfRangeException
                MsgBox("Error al comprobar si el objeto está deshabilitado, Se ha intentado obtener un dato con un índice fuera de rango " & ex.Message)
            Catch ex As System.OperationCanceledException
                MsgBox("Error al comprobar si el objeto está deshabilitado, Se está intentando obtener un dato involucrado en una operación cancelada " & ex.Message)
            Catch ex As System.Data.OperationAbortedException
                MsgBox("Error al comprobar si el objeto está deshabilitado, Se está intentando obtener un dato involucrado en una operación abortada " & ex.Message)
            Catch ex As System.OutOfMemoryException
                MsgBox("Error al comprobar si el objeto está deshabilitado, La memoria está totalmente ocupada " & ex.Message)
            Catch ex As System.FieldAccessException
                MsgBox("Error al comprobar si el objeto está deshabilitado, Error al acceder a al ubicación física del dato " & ex.Message)
            Catch ex As System.MissingFieldException
                MsgBox("Error al comprobar si el objeto está deshabilitado, Error al acceder a al ubicación física del dato, no existe " & ex.Message)
            End Try


            userObject.Close()


        Else
            MsgBox("Usuario no existe")
        End If

        root.Close()


        ' Reaching here always means False: the only True path returns early and a Boolean local
        ' starts as False.
        Return deshabilitado

    End Function

    ''' <summary>
    ''' Lists the direct children of the container at dname that are not advanced-view-only, one row
    ''' each with HiddenName (the Name attribute), objectCategory cut to its first RDN value in
    ''' upper case, and distinguishedName; a child whose data throws a caught exception is reported
    ''' and left out.
    ''' </summary>
    Public Shared Function ContenedorDataTable(ByVal dname As String) As DataTable

        ' dname follows the server name in the LDAP path, so it is expected to be a distinguished
        ' name, such as the values ElementosNodo returns.
        Dim Conexion As DirectoryServices.DirectoryEntry = New DirectoryServices.DirectoryEntry("LDAP://" & Settings.ldapServerName & "/" & dname, Settings.adminLogon, Settings.adminPassword, DirectoryServices.AuthenticationTypes.Secure)
        Conexion.Username = Settings.adminLogon
        Conexion.Password = Settings.adminPassword
        ' Overrides the type passed to the constructor; Secure is kept and Delegation is added.
        Conexion.AuthenticationType = DirectoryServices.AuthenticationTypes.Secure Or DirectoryServices.AuthenticationTypes.Delegation

        'filtro de consulta
        Dim buscador As New DirectoryServices.DirectorySearcher(Conexion)
        buscador.PropertiesToLoad.Add("objectCategory")
        buscador.PropertiesToLoad.Add("distinguishedName")
        buscador.PropertiesToLoad.Add("Name")
        ' With PropertyNamesOnly set, results carry attribute names without values, so each value
        ' below is read from an entry bound through GetDirectoryEntry rather than from the result.
        buscador.PropertyNamesOnly = True
        ' objectClass=* matches every object, so the only exclusion is entries flagged
        ' showInAdvancedViewOnly=TRUE; OneLevel keeps the search to immediate children.
        buscador.Filter = "(&(objectClass=*)(!showInAdvancedViewOnly=TRUE))"
        buscador.SearchScope = DirectoryServices.SearchScope.OneLevel

        Dim table As New DataTable
        Dim fila As DataRow
        Dim resultado As DirectoryServices.SearchResult


        table.Columns.Add("HiddenName")
        table.Columns.Add("objectCategory")
        table.Columns.Add("distinguishedName")

        Dim resultados As DirectoryServices.SearchResultCollection = buscador.FindAll()
        For Each resultado In resultados
            ' If any step below throws a caught exception, this new row is never added, so the
            ' table holds only complete rows.
            fila = table.NewRow
            Dim entrada As DirectoryServices.DirectoryEntry = Nothing

            Try

                Dim categoria As String
                Dim valorAcortar As String
                Dim objCategory As String
                Dim temp As Integer
                Dim templargo As Integer

                entrada = resultado.GetDirectoryEntry()
                categoria = entrada.Properties("objectCategory").Value.ToString()

                ' For CN=Person,CN=Schema,... the comma is at index 9, Substring(0, 9) after
                ' ToUpper gives CN=PERSON, and removing CN= leaves PERSON. A value with no comma
                ' gives -1 here, Substring throws ArgumentOutOfRangeException, and the catch below
                ' reports it and skips the row.
                temp = categoria.IndexOf(",")
                templargo = categoria.Length

                ' Upper-casing before Replace makes the CN= removal match however the prefix was
                ' cased.
                categoria = categoria.ToUpper()

                categoria = categoria.Substring(0, temp)
                categoria = categoria.Replace("CN=", "")

                objCategory = categoria

                fila("HiddenName") = entrada.Properties("Name").Value.ToString()
                fila("objectCategory") = objCategory
                fila("distinguishedName") = entrada.Properties("distinguishedName").Value.ToString()
                table.Rows.Add(fila)

            Catch ex As System.FormatException
                MsgBox("Error datatable, Error de formato al obtener los datos del objeto a incluir en el contenedor  " & dname & ex.Message)
            Catch ex As System.AccessViolationException
                MsgBox("Error datatable, No tienes permisos para acceder a los datos del objeto a incluir en el contenedor " & dname & ex.Message)
            Catch ex As System.ArgumentOutOfRangeException
                MsgBox("Error datatable, Se ha intentado obtener un dato con un índice fuera de rango " & dname & ex.Message)
            Catch ex As System.OperationCanceledException
                MsgBox("Error datatable, Se está intentando obtener un dato involucrado en una operación cancelada " & dname & ex.Message)
            Catch ex As System.Data.OperationAbortedException
                MsgBox("Error datatable, Se está intentando obtener un dato involucrado en una operación abortada " & dname & ex.Message)
            Catch ex As System.OutOfMemoryException
                MsgBox("Error datatable, La memoria está totalmente ocupada " & dname & ex.Message)
            Catch ex As System.FieldAccessException
                MsgBox("Error datatable, Error al acceder a al ubicación física del dato " & dname & ex.Message)
            Catch ex As System.MissingFieldException
                MsgBox("Error datatable, Error al acceder a al ubicación física del dato, no existe " & dname & ex.Message)
            Finally
                ' Each bound entry is disposed on every iteration, whether or not its row was
                ' added.
                If entrada IsNot Nothing Then entrada.Dispose()
            End Try

        Next

        resultados.Dispose()
        buscador.Dispose()
        Conexion.Dispose()

        Return table

    End Function

    ''' <summary>
    ''' Returns, as a string, the number of immediate children of dname that are not
    ''' advanced-view-only, with the same exclusion as ContenedorDataTable; after a caught exception
    ''' the result is Nothing, since NumeroObjetos is never assigned.
    ''' </summary>
    Public Shared Function InfoContenedor(ByVal dname As String) As String

        Dim NumeroObjetos As String

        Dim LDAPServerName As String = Settings.ldapServerName
        Dim Conexion As DirectoryServices.DirectoryEntry = New DirectoryServices.DirectoryEntry("LDAP://" & LDAPServerName & "/" & dname, Settings.adminLogon, Settings.adminPassword, DirectoryServices.AuthenticationTypes.Secure)
        Conexion.Username = Settings.adminLogon
        Conexion.Password = Settings.adminPassword
        Conexion.AuthenticationType = DirectoryServices.AuthenticationTypes.Secure Or DirectoryServices.AuthenticationTypes.Delegation

        Try

            Dim buscador As New DirectoryServices.DirectorySearcher(Conexion)
            buscador.Filter = "(!showInAdvancedViewOnly=TRUE)"
            buscador.SearchScope = DirectoryServices.SearchScope.OneLevel
            Dim resultados As DirectoryServices.SearchResultCollection
            resultados = buscador.FindAll()
            ' Reading Count makes the collection enumerate the results it receives; only the
            ' number is kept, so the collection and searcher are disposed straight after.
            NumeroObjetos = resultados.Count.ToString()
            resultados.Dispose()
            buscador.Dispose()

        Catch ex As System.FormatException
            MsgBox("Error info contenedor, Error de formato al obtener el número de objetos en el contenedor  " & dname & ex.Message)
        Catch ex As System.AccessViolationException
            MsgBox("Error info contenedor, No tienes permisos para acceder al número de objetos en el contenedor " & dname & ex.Message)
        Catch ex As System.ArgumentOutOfRangeException
            MsgBox("Error info contenedor, Se ha intentado obtener un dato con un índice fuera de rango " & dname & ex.Message)
        Catch ex As System.OperationCanceledException
            MsgBox("Error info contenedor, Se está intentando obtener un dato involucrado en una operación cancelada " & dname & ex.Message)
        Catch ex As System.Data.OperationAbortedException
            MsgBox("Error info contenedor, Se está intentando obtener un dato involucrado en una operación abortada " & dname & ex.Message)
        Catch ex As System.OutOfMemoryException
            MsgBox("Error info contenedor, La memoria está totalmente ocupada " & dname & ex.Message)
        Catch ex As System.FieldAccessException
            MsgBox("Error info contenedor, Error al acceder a al ubicación física del dato " & dname & ex.Message)
        Catch ex As System.MissingFieldException
            MsgBox("Error info contenedor, Error al acceder a al ubicación física del dato, no existe " & dname & ex.Message)
        Finally
            ' The connection is disposed on both the success path and every caught-exception path.
            Conexion.Dispose()
        End Try


        Return NumeroObjetos

    End Function

    ''' <summary>
    ''' Returns the distinguished names of the builtinDomain objects, containers and organizational
    ''' units directly under dn; an empty list means none were found, and a child that throws a
    ''' caught exception is reported and omitted.
    ''' </summary>
    Public Shared Function ElementosNodo(ByVal dn As String) As List(Of String)

        Dim nodoGeneralTotal As List(Of String)


        Dim Conexion As DirectoryServices.DirectoryEntry = New DirectoryServices.DirectoryEntry("LDAP://" & Settings.ldapServerName & "/" & dn, Settings.adminLogon, Settings.adminPassword, DirectoryServices.AuthenticationTypes.Secure)
        Conexion.Username = Settings.adminLogon
        Conexion.Password = Settings.adminPassword
        Conexion.AuthenticationType = DirectoryServices.AuthenticationTypes.Secure Or DirectoryServices.AuthenticationTypes.Delegation

        Dim buscador As New DirectoryServices.DirectorySearcher(Conexion)
        buscador.PropertiesToLoad.Add("distinguishedName")
        buscador.PropertiesToLoad.Add("Name")
        ' builtinDomain has no showInAdvancedViewOnly test, so it is listed even when flagged,
        ' while Container and OrganizationalUnit entries are listed only if not flagged.
        buscador.Filter = "(|(objectClass=BuiltinDomain)(&(objectClass=Container)(!showInAdvancedViewOnly=TRUE))(&(objectClass=OrganizationalUnit)(!showInAdvancedViewOnly=TRUE)))"
        buscador.SearchScope = DirectoryServices.SearchScope.OneLevel

        Dim resultados As DirectoryServices.SearchResultCollection = buscador.FindAll()
        nodoGeneralTotal = New List(Of String)
        Dim resultado As DirectoryServices.SearchResult


        For Each resultado In resultados


            Try

                Dim nodo As String

                ' nodo takes the string inside Using, so the entry is already disposed when the DN
                ' is added to the list.
                Using entrada As DirectoryServices.DirectoryEntry = resultado.GetDirectoryEntry()
                    nodo = entrada.Properties("distinguishedName").Value.ToString()
                End Using
                nodoGeneralTotal.Add(nodo)

            Catch ex As System.FormatException
                MsgBox("Error info nodo, Error de formato al obtener un nodo para el árbol general  " & dn & ex.Message)
            Catch ex As System.AccessViolationException
                MsgBox("Error info nodo, No tienes permisos para acceder al nodo para el árbol general " & dn & ex.Message)
            Catch ex As System.ArgumentOutOfRangeException
                MsgBox("Error info nodo, Se ha intentado obtener un dato con un índice fuera de rango " & dn & ex.Message)
            Catch ex As System.OperationCanceledException
                MsgBox("Error info nodo, Se está intentando obtener un dato involucrado en una operación cancelada " & dn & ex.Message)
            Catch ex As System.Data.OperationAbortedException
                MsgBox("Error info nodo, Se está intentando obtener un dato involucrado en una operación abortada " & dn & ex.Message)
            Catch ex As System.OutOfMemoryException
                MsgBox("Error info nodo, La memoria está totalmente ocupada " & dn & ex.Message)
            Catch ex As System.FieldAccessException
                MsgBox("Error info nodo, Error al acceder a al ubicación física del dato " & dn & ex.Message)
            Catch ex As System.MissingFieldException
                MsgBox("Error info nodo, Error al acceder a al ubicación física del dato, no existe " & dn & ex.Message)
            End Try

        Next

        resultados.Dispose()
        buscador.Dispose()
        Conexion.Dispose()

        ' List order is the order in which the search returned the results.
        Return nodoGeneralTotal

    End Function

    ''' <summary>
    ''' Always appends sMsg to the file at sPathName through ErrorLog, then shows it with the given
    ''' icon unless MostrarMsgBox is False; because the file write comes first, an IO exception
    ''' there stops the message box from appearing.
    ''' </summary>
    Public Shared Sub Log(ByVal sPathName As String, ByVal sMsg As String, Optional ByVal MostrarMsgBox As Boolean = True, Optional ByVal TipoDeMsgBox As MessageBoxIcon = MessageBoxIcon.Information)

        ErrorLog(sPathName, sMsg)

        If MostrarMsgBox = True Then MessageBox.Show(sMsg, "Cuadro de Mensajes", MessageBoxButtons.OK, TipoDeMsgBox)

    End Sub

    'Añade la línea al archivo de log
    Private Shared Sub ErrorLog(ByVal sPathName As String, ByVal sMsg As String)
        ' File.AppendAllText creates the file if it is missing but not its folder; each entry is
        ' the current local date and time in the culture's default format, a space and the
        ' message, ended by CRLF.
        System.IO.File.AppendAllText(sPathName, Now & " " & sMsg & vbCrLf)
    End Sub

End Class
