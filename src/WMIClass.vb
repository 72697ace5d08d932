' Administers Windows machines over the network for a desktop UI. It lists a server's shares and
' the user behind interactive logons through WMI, creates, lists, renames and deletes folders over
' UNC paths, and renames profile folders. It also reads and writes proxy values in the remote
' registry through WMI's StdRegProv, and reads and edits folder access rules. Many file-system
' methods run their work between Impersonation.StartImpersonation, given the admin logon, domain
' and password from Settings, and EndImpersonation; the WMI registry calls pass the same logon and
' password directly. Caught errors are shown in message boxes rather than rethrown, so several
' Functions then return their type's default value.
Imports System.Security.Permissions
Imports System.Security.AccessControl
Imports System.Security
Imports System.IO
Imports System.Management
Imports System.Runtime.InteropServices
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Collections
''' <summary>
''' All members are Shared and the class declares no fields; the only configuration the methods
''' share comes from Settings.
''' </summary>
Public Class WMIClass

    ''' <summary>
    ''' Returns the Name of every Win32_Share on the server, queried over WMI with the Settings
    ''' admin logon and password. On a ManagementException or UnauthorizedAccessException the error
    ''' is shown and the function ends without a Return, so the caller receives Nothing rather than
    ''' an empty list.
    ''' </summary>
    Public Shared Function getSharedElements(server As String) As List(Of String)
        Try


            Dim names As New List(Of String)
            Dim conOpts As New ConnectionOptions()
            conOpts.Username = Settings.adminLogon
            conOpts.Password = Settings.adminPassword
            ' Impersonate lets the remote WMI provider act with the identity of the supplied
            ' account.
            conOpts.Impersonation = ImpersonationLevel.Impersonate

            'exception will be raised if connect to WMI fails return an error if the user is not an admin
            Dim manScope As New ManagementScope("\\" + server + "\root\cimv2", conOpts)
            manScope.Connect()


            'shares query
            Dim shareQuery As New ObjectQuery("SELECT * FROM Win32_Share")

            ' object of ManagementObjectSearcher
            Dim shareSearcher As New ManagementObjectSearcher(manScope, shareQuery)
            Dim shareQueryResults As ManagementObjectCollection = shareSearcher.Get()

            'Selection
            For Each share As ManagementObject In shareQueryResults
                Dim elementname As String = Nothing
                ' Only the share name is kept; the share's path, type and description are not
                ' read.
                elementname = share.GetPropertyValue("Name").ToString()
                names.Add(elementname)
            Next share
            Return names
        Catch ex As Management.ManagementException
            MessageBox.Show("An error occured while querying for WMI data: " & ex.Message)
        Catch ex2 As UnauthorizedAccessException
            MessageBox.Show("Connection error (user name or password might be incorrect): " & ex2.Message)
        End Try
    End Function
    ''' <summary>
    ''' Builds a Domain\Name string for the accounts linked to interactive logon sessions on the
    ''' computer, using late-bound WMI scripting objects with the caller's own credentials (no
    ''' Settings logon is passed). Names from several sessions are appended with no separator, e.g.
    ''' accounts D\a and D\b give "D\aD\b", and no interactive session gives "". Any exception is
    ''' shown and the function returns Nothing.
    ''' </summary>
    Public Shared Function getWinUser(computer As String) As String
        Dim ListWin As New List(Of String)
        Dim ret As String = ""
        Try


            Dim wmi As Object
            Dim logons As Object
            Dim logon As Object
            Dim sessions As Object
            Dim session As Object

            ' Connect to remote machine.  
            wmi = GetObject("winmgmts:{impersonationLevel=impersonate}!\\" & computer & "\root\cimv2")
            ' We want the interactive logon sessions (LogonType 2)
            logons = wmi.ExecQuery("Select * from Win32_LogonSession Where LogonType = 2")
            ' We need to associate each logon with the the client that  
            ' requested the logon  
            For Each logon In logons
                ' The ASSOCIATORS OF query follows Win32_LoggedOnUser links from the logon
                ' session, which plays the Dependent role, to the account objects that expose
                ' Domain and Name.
                sessions = wmi.ExecQuery( _
                       "Associators of {Win32_LogonSession.LogonId=" & logon.LogonId & "} " & _
                       "Where AssocClass=Win32_LoggedOnUser Role=Dependent")
                For Each session In sessions
                    ret = ret & session.Domain & "\" & session.Name
                Next
            Next
            Return ret
        Catch ex As Exception
            MessageBox.Show("Error al intentar obtener el usuario actual de windows para el log: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Crea una carpeta nueva, en una carpeta que comparte un equipo 
    ''' </summary>
    ''' <param name="Father">La carpeta que comparte en la que se va a crear una carepta nueva, tienen que ser del estilo= 
    ''' sharedfoldername\dir1\dir2\...\dir n </param>
    ''' <param name="server">El equipo que comparte la carpeta padre</param>
    ''' <param name="nombre">El nombre con el que se va a crear la nueva carpeta</param>
    Public Shared Sub createFolder(Father As String, server As String, nombre As String)
        Try
            ' With server "srv1" and Father "datos\a", direc is "\\srv1\datos\a" and the new
            ' folder is "\\srv1\datos\a\" followed by nombre.
            Dim direc As String = "\\" + server + "\" + Father
            If IO.Directory.Exists(direc) Then
                IO.Directory.CreateDirectory(direc + "\" + nombre)
            End If
        Catch ex As Management.ManagementException
            MessageBox.Show("An error occured while querying for WMI data: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Crea una carpeta nueva en la ruta especificada
    ''' </summary>
    ''' <param name="dir">La dirección en la que crear el directorio</param>
    ''' <param name="nombre">Nombre que va a tener el nuevo directorio</param>
    Public Shared Sub createFolderArbol(dir As String, nombre As String)
        Try

            Dim dirs As String
            Dim imp As New Impersonation
            imp.StartImpersonation(Settings.adminLogon, Settings.userDNSDomain, Settings.adminPassword)
            dirs = dir
            If IO.Directory.Exists(dirs) Then
                Dim fso As Object
                Dim fld As Object
                ' The late-bound Scripting.FileSystemObject is used only to read the folder's
                ' Attributes bits; the folder itself is created with System.IO.
                fso = CreateObject("Scripting.FileSystemObject") : fld = fso.GetFolder(dirs)
                ' A folder whose FileSystemObject Attributes carry the System bit is treated as a
                ' system folder and left unchanged. Every folder routine in this class uses the
                ' same test.
                If (fld.Attributes And FileAttribute.System) <> 0 Then
                    MsgBox("No se pueden modificar las carpertas de sistema")
                Else
                    Try
                        ' CreateDirectory also creates any missing intermediate folders when
                        ' nombre contains backslashes, and it returns without error when the
                        ' folder already exists.
                        IO.Directory.CreateDirectory(dirs & "\" & nombre)
                    Catch ex As UnauthorizedAccessException
                        MsgBox("Error al crear la nueva carpeta, no tiene permisos para crear carpetas " & ex.Message)

                    Catch ex2 As ArgumentNullException
                        MsgBox("Error al crear la nueva carpeta, la dirección en la que crear la carpeta no puede contener partes null " & ex2.Message)

                    Catch ex3 As FormatException
                        MsgBox("Error al crear la nueva carpeta, el formato de la dirección en la que crear la carpeta no es válido " & ex3.Message)

                    Catch ex4 As IO.IOException
                        MsgBox("Error al crear la nueva carpeta, ya existe una carpeta con ese nombre " & ex4.Message)
                    End Try
                End If
            End If
            ' EndImpersonation comes after all the folder work, pairing with the
            ' StartImpersonation call above so the whole sequence runs between the two.
            imp.EndImpersonation()
        Catch ex As Management.ManagementException
            MessageBox.Show("An error occured while querying for WMI data: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Eliminar una carpeta de una más interior del arbol
    ''' </summary>
    ''' <param name="dir">Ruta absoluta a la carpeta que se va a eliminar</param>
    Public Shared Sub deleteFolder(dir As String, server As String, nombre As String)
        Try
            Dim direc As String = "\\" + server + "\" + dir + "\" + nombre
            If IO.Directory.Exists(direc) Then
                IO.Directory.Delete(direc, True)
            End If
        Catch ex As Management.ManagementException
            MessageBox.Show("An error occured while querying for WMI data: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Elimina la carpeta dada de un árbol de carpetas
    ''' </summary>
    ''' <param name="dir">La ruta absoluta a la carpeta a elminar</param>
    Public Shared Sub deleteFolderArbol(dir As String)
        Try
            Dim dirs As String = dir
            Dim imp As New Impersonation
            imp.StartImpersonation(Settings.adminLogon, Settings.userDNSDomain, Settings.adminPassword)
            If IO.Directory.Exists(dirs) Then
                Dim fso As Object
                Dim fld As Object
                fso = CreateObject("Scripting.FileSystemObject") : fld = fso.GetFolder(dirs)
                If (fld.Attributes And FileAttribute.System) = 0 Then
                    Try
                        ' True makes the delete recursive; a file in use inside the tree raises
                        ' IOException, and the parts of the tree already visited may have been
                        ' removed by then.
                        IO.Directory.Delete(dirs, True)
                    Catch ex As UnauthorizedAccessException
                        MsgBox("Error al eliminar la nueva carpeta, no tiene permisos para eliminar carpetas " & ex.Message)

                    Catch ex2 As ArgumentNullException
                        MsgBox("Error al eliminar la nueva carpeta, la dirección de la carpeta no puede contener partes null " & ex2.Message)

                    Catch ex3 As FormatException
                        MsgBox("Error al eliminar la nueva carpeta, el formato de la dirección de la carpeta no es válido " & ex3.Message)

                    Catch ex4 As IO.IOException
                        MsgBox("Error al eliminar la nueva carpeta, la carpeta o uno de sus archivos está en uso " & ex4.Message)
                    End Try
                Else
                    MsgBox("No se pueden modificar las carpertas de sistema")
                End If
            End If

            imp.EndImpersonation()
        Catch ex As Management.ManagementException
            MessageBox.Show("An error occured while querying for WMI data: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Elimina el directorio dado y lo renombra como el nuevo directorio
    ''' </summary>
    ''' <param name="dir">Ruta absoluta a el directorio que se va a renombrar</param>
    ''' <param name="nuevo">El nuevo nombre de la carpeta</param>
    Public Shared Sub renameFolder(dir As String, nuevo As String)
        Try
            Dim imp As New Impersonation
            imp.StartImpersonation(Settings.adminLogon, Settings.userDNSDomain, Settings.adminPassword)
            Dim dirs() As String = dir.Split("\"c)
            ' With dir "srv\datos\a\b", dirs is {srv, datos, a, b}; Length 4 passes the first test
            ' and isDirectory("\\srv\b") decides the second. Or does not short-circuit, so
            ' isDirectory runs even for short paths; Split always returns at least one element, so
            ' dirs(0) and the last index are valid.
            If dirs.Length <= 2 Or isDirectory("\\" & dirs(0) & "\" & dirs(dirs.Length - 1)) Then
                MsgBox("No se pueden renombrar ni los servidores ni los recursos compartidos")
            Else
                Dim fso As Object
                Dim fld As Object
                fso = CreateObject("Scripting.FileSystemObject") : fld = fso.GetFolder("\\" & dir)
                If (fld.Attributes And FileAttribute.System) = 0 Then
                    Dim res As String = ""
                    ' res rebuilds the parent path with a backslash before each segment except the
                    ' last: for {srv, datos, a, b} it becomes "\srv\datos\a".
                    For i As Integer = 0 To dirs.Length - 2
                        res &= "\" & dirs(i)
                    Next
                    Dim finaldir As String = res
                    Try
                        ' The target is "\" & "\srv\datos\a" & "\" & nuevo, i.e.
                        ' "\\srv\datos\a\nuevo", so the folder keeps its parent and only its name
                        ' changes. Move raises IOException if a folder with the target name
                        ' already exists.
                        IO.Directory.Move("\\" & dir, "\" & finaldir & "\" & nuevo)
                    Catch ex As UnauthorizedAccessException
                        MsgBox("Error al renombrar la nueva carpeta, no tiene permisos para renombrar carpetas " & ex.Message)

                    Catch ex2 As ArgumentNullException
                        MsgBox("Error al renombrar la nueva carpeta, la dirección de la carpeta a renombrar no puede contener partes null " & ex2.Message)

                    Catch ex3 As FormatException
                        MsgBox("Error al renombrar la nueva carpeta, el formato de la dirección de la carpeta a renombrar no es válido " & ex3.Message)

                    Catch ex4 As IO.IOException
                        MsgBox("Error al renombrar la nueva carpeta, ya existe una carpeta con ese nombre " & ex4.Message)
                    End Try
                Else
                    MsgBox("No se pueden modificar las carpertas de sistema")
                End If
            End If

            imp.EndImpersonation()
        Catch ex As Management.ManagementException
            MessageBox.Show("An error occured while querying for WMI data: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Comprueba si una carpeta es editable o es una carpeta de sistema
    ''' </summary>
    ''' <param name="dir">La ruta a la carepta en la que se está intentando actuar</param>
    ''' <returns>True si la carpeta Se puede modificar, False si es una carpeta de sistema </returns>
    Public Shared Function editableFolder(dir As String) As Boolean
        Dim imp As New Impersonation
        Try
            imp.StartImpersonation(Settings.adminLogon, Settings.userDNSDomain, Settings.adminPassword)
            Dim editable As Boolean = True
            Dim dirs() As String = dir.Split("\"c)
            Dim fso As Object
            Dim fld As Object
            fso = CreateObject("Scripting.FileSystemObject") : fld = fso.GetFolder(dir)
            If (fld.Attributes And FileAttribute.System) <> 0 Then editable = False
            imp.EndImpersonation()
            Return editable
        Catch ex As Management.ManagementException
            MessageBox.Show("An error occured while querying for WMI data: " & ex.Message)
        Catch ex As Runtime.InteropServices.COMException
            ' A folder that can't be opened, such as one no longer there, is not editable.
            imp.EndImpersonation()
        End Try
    End Function

    ''' <summary>
    ''' Renames a profile folder on equipo by moving \\equipo\C$\Documents and Settings\viejo to the
    ''' same place under the name nuevo, reaching the disk through the C$ administrative share under
    ''' the admin impersonation. The Finally makes EndImpersonation run whether Move succeeds, fails
    ''' with a listed exception or throws another one.
    ''' </summary>
    Public Shared Sub renameProfile(equipo As String, viejo As String, nuevo As String)
        Try
            Dim imp As New Impersonation
            imp.StartImpersonation(Settings.adminLogon, Settings.userDNSDomain, Settings.adminPassword)
            Dim viej, ruevo As String
            viej = "\\" & equipo & "\" & "C$\Documents and Settings\" & viejo
            ruevo = "\\" & equipo & "\" & "C$\Documents and Settings\" & nuevo

            Try
                IO.Directory.Move(viej, ruevo)
            Catch ex As AccessViolationException
                MsgBox("Error al renombrar el perfíl, no tiene permisos para renombrar el perfíl " & ex.Message)

            Catch ex2 As ArgumentNullException
                MsgBox("Error al renombrar el perfíl, la dirección o el nombre a con el que renombrar el perfíl es nulo " & ex2.Message)

            Catch ex3 As FormatException
                MsgBox("Error al renombrar el perfíl, el formato de la dirección o del nuevo nombre no es válida " & ex3.Message)

            Catch ex4 As DuplicateNameException
                MsgBox("Error al renombrar el perfíl, ya existe un perfíl con ese nombre " & ex4.Message)
            Finally
                imp.EndImpersonation()
            End Try
        Catch ex As Management.ManagementException
            MessageBox.Show("An error occured while querying for WMI data: " & ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Returns True only for an existing directory; an existing file, a missing path or a path that
    ''' can't be checked all give False. Directory.Exists and File.Exists return False instead of
    ''' throwing on invalid or inaccessible paths. No impersonation is used here, so the result
    ''' reflects the caller's own access.
    ''' </summary>
    Public Shared Function isDirectory(dir As String) As Boolean
        Try
            Dim direccion As String
            direccion = dir
            If IO.Directory.Exists(direccion) Then Return True
            If IO.File.Exists(direccion) Then Return False
            Return False
        Catch ex As Management.ManagementException
            MessageBox.Show("An error occured while querying for WMI data: " & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Comprueba si existe la carpeta de perfíl indicada en las carpetas de perfíles del equipo que se pasa como parámetro
    ''' </summary>
    ''' <param name="computer">Equipo en el que se busca el perfíl</param>
    ''' <param name="name">Nombre de carpeta perfíl que se busca</param>
    Public Shared Function isProfile(computer As String, name As String) As Boolean
        Try
            Dim imp As New Impersonation
            imp.StartImpersonation(Settings.adminLogon, Settings.userDNSDomain, Settings.adminPassword)
            Dim direccion As String = "\\" & computer & "\" & "C$\Documents and Settings\" & name
            If IO.Directory.Exists(direccion) Then
                imp.EndImpersonation()
                Return True
            End If
            If IO.File.Exists(direccion) Then
                imp.EndImpersonation()
                Return False
            End If
            imp.EndImpersonation()
            Return False
        Catch ex As Management.ManagementException
            MessageBox.Show("An error occured while querying for WMI data: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Lists the file names, then the subfolder names, directly inside the UNC folder direccion,
    ''' without recursion. A system folder yields an empty list. A path that does not exist makes
    ''' the function end without a Return, so the caller gets Nothing. Instead of the Settings
    ''' account it impersonates the current Windows identity's own token.
    ''' </summary>
    Public Shared Function SFolderelements3(direccion As String) As List(Of String)
        Try
            Dim names As New List(Of String)
            Dim tokenHandle As IntPtr = System.Security.Principal.WindowsIdentity.GetCurrent().Token
            ' Impersonating the current identity's own token leaves the effective account the same
            ' as the caller's.
            System.Security.Principal.WindowsIdentity.Impersonate(tokenHandle)

            'The current Connection credentials can be used to connect now
            Dim direcsplit() As String
            ' direccion must start with two characters, normally \\, which Substring(2) drops; for
            ' "\\srv\datos\x" Equipo is "srv" and Folder is "x". A string shorter than two
            ' characters makes Substring throw ArgumentOutOfRangeException.
            Dim rutasplit As String = direccion.Substring(2)
            direcsplit = rutasplit.Split("\"c)
            Dim Equipo As String = direcsplit(0)
            Dim Folder As String = direcsplit(direcsplit.Length - 1)
            If IO.Directory.Exists(direccion) Then
                Dim fso As Object
                Dim fld As Object
                fso = CreateObject("Scripting.FileSystemObject") : fld = fso.GetFolder(direccion)
                If (fld.Attributes And FileAttribute.System) = 0 Then
                    Dim items As Object, item As Object
                    ' fld.files and fld.subfolders are FileSystemObject collections, and item.Name
                    ' is the bare name without its path.
                    items = fld.files : Dim folename As String
                    For Each item In items
                        folename = item.Name : names.Add(folename)
                    Next
                    items = fld.subfolders : Dim foldername As String
                    For Each item In items
                        foldername = item.Name : names.Add(foldername)
                    Next
                End If
                Return names
            End If
        Catch ex As Management.ManagementException
            MessageBox.Show("An error occured while querying for WMI data: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Reads three proxy values under SOFTWARE\Microsoft\Windows\CurrentVersion\Internet Settings
    ''' on a remote computer through StdRegProv, in the order ProxyEnable, ProxyServer,
    ''' ProxyOverride. It returns them as strings in that order for the caller to index. A failure
    ''' to connect shows a message and returns Nothing.
    ''' </summary>
    Public Shared Function IExplorerDatos(computer As String) As IList(Of String)
        Dim IList_Internet As New List(Of String)
        Dim enabled As String
        Try
            Dim objWMIservice As Object = CreateObject("WbemScripting.SWbemLocator")
            Dim objRegistry As Object
            Dim strComputer As String = computer
            ' SWbemLocator.ConnectServer opens the Root\DEFAULT namespace on the computer with the
            ' Settings logon and password, and Get returns the StdRegProv class whose methods read
            ' and write that machine's registry.
            objRegistry = objWMIservice.ConnectServer( _
                strComputer, "Root\DEFAULT", Settings.adminLogon, Settings.adminPassword).Get("StdRegProv")
            Dim strKeyPath As String
            Dim strValueName As String
            strKeyPath = "SOFTWARE\Microsoft\Windows\CurrentVersion\Internet Settings"
            strValueName = "ProxyEnable"
            Try
                ' enabled receives the DWORD through the method's output argument and is added to
                ' the list as a string.
                objRegistry.GetDWORDValue(&H80000001, strKeyPath, strValueName, enabled)
                IList_Internet.Add(enabled)
            Catch ex As Exception
                MessageBox.Show("Error al cargar los datos de Intenet Explorer del equipo seleccionado: " & ex.Message)
            End Try

            Dim proxy As String
            strValueName = "ProxyServer"

            Try
                objRegistry.GetStringValue(&H80000001, strKeyPath, strValueName, proxy)
                IList_Internet.Add(proxy)
            Catch ex As InvalidCastException
                ' An InvalidCastException here adds "" in place of the proxy server, so its slot
                ' is not skipped and ProxyOverride keeps its position after it.
                IList_Internet.Add("")
            Catch ex As Exception
                MessageBox.Show("Error al cargar los datos de Intenet Explorer del equipo seleccionado, error al cargar el nombre de proxy: " & ex.Message)
            End Try


            Dim exceptions As String
            strValueName = "ProxyOverride"
            Try
                objRegistry.GetStringValue(&H80000001, strKeyPath, strValueName, exceptions)
                IList_Internet.Add(exceptions)
            Catch ex As InvalidCastException
                IList_Internet.Add("")
            Catch ex As Exception
                MessageBox.Show("Error al cargar los datos de Intenet Explorer del equipo seleccionado, error al cargar las excepciones de proxy: " & ex.Message)
            End Try
            Return IList_Internet
        Catch ex As Exception
            MessageBox.Show("El nombre que se ha insertado para cargar los datos de internet explorer no es válido: " & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Writes the three proxy values back through StdRegProv on the remote computer, mirroring
    ''' IExplorerDatos: ProxyEnable as a DWORD, and ProxyServer and ProxyOverride as strings. Each
    ''' write has its own Try, so a failure on one value still lets the next ones be written. A
    ''' failure to connect is reported as an invalid machine name.
    ''' </summary>
    Public Shared Sub IExplorerCarga(computer As String, enabled As String, proxy As String, exceptions As String)
        Try
            Dim objWMIservice As Object = CreateObject("WbemScripting.SWbemLocator")
            Dim objRegistry As Object
            Dim strComputer As String = computer
            objRegistry = objWMIservice.ConnectServer( _
                strComputer, "Root\DEFAULT", Settings.adminLogon, Settings.adminPassword).Get("StdRegProv")

            Dim strKeyPath As String
            Dim strValueName As String
            Dim enable As String
            strKeyPath = "SOFTWARE\Microsoft\Windows\CurrentVersion\Internet Settings"
            strValueName = "ProxyEnable"
            ' enabled is compared with the number 1 through implicit conversion, so "1" writes 1
            ' and any other numeric text, such as "0" or "2", writes 0. Non-numeric text throws
            ' InvalidCastException, which reaches the outer Catch and its machine-name message.
            If enabled = 1 Then
                enable = 1
            Else
                enable = 0
            End If
            Try
                objRegistry.SetDWORDValue(&H80000001, strKeyPath, strValueName, enable)
            Catch ex As AccessViolationException
                MsgBox("Error al establecer el estado(habilitado/deshabilitado) de Internet Explorer, no tiene permisos para establecer el estado de internet explorer " & ex.Message)

            Catch ex2 As ArgumentNullException
                MsgBox("Error al establecer el estado(habilitado/deshabilitado) de Internet Explorer, no puede haber argumentos nulos " & ex2.Message)

            Catch ex3 As FormatException
                MsgBox("Error al establecer el estado(habilitado/deshabilitado) de Internet Explorer, uno o varios argumentos no están en el formato adecuado " & ex3.Message)
            End Try

            strValueName = "ProxyServer"
            Dim proxie As String = proxy
            Try
                objRegistry.SetStringValue(&H80000001, strKeyPath, strValueName, proxie)
            Catch ex As AccessViolationException
                MsgBox("Error al establecer el proxy para Internet Explorer, no tiene permisos para establecer el proxy para internet explorer " & ex.Message)

            Catch ex2 As ArgumentNullException
                MsgBox("Error al establecer el proxy para Internet Explorer, no puede haber argumentos nulos " & ex2.Message)

            Catch ex3 As FormatException
                MsgBox("Error al establecer el proxy para Internet Explorer uno o varios argumentos no están en el formato adecuado " & ex3.Message)
            End Try

            strValueName = "ProxyOverride"
            Dim exported As String = exceptions
            Try
                objRegistry.SetStringValue(&H80000001, strKeyPath, strValueName, exported)
            Catch ex As AccessViolationException
                MsgBox("Error al establecer las excepciones para Internet Explorer, no tiene permisos para establecer el proxy para internet explorer " & ex.Message)

            Catch ex2 As ArgumentNullException
                MsgBox("Error al establecer las excepciones para Internet Explorer, no puede haber argumentos nulos " & ex2.Message)

            Catch ex3 As FormatException
                MsgBox("Error al establecer las excepciones para Internet Explorer uno o varios argumentos no están en el formato adecuado " & ex3.Message)
            End Try

        Catch ex As Exception
            MessageBox.Show("Nombre de máquina no válido: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns each distinct identity that has an access rule on carpeta, explicit or inherited, as
    ''' an account string such as DOMAIN\name, in the order first met. Impersonation starts before
    ''' the Try and ends in the Finally, so it is closed after success or error alike. After a
    ''' caught error the list holds whatever was collected up to that point.
    ''' </summary>
    Public Shared Function getElementsP(carpeta As String) As List(Of String)
        Dim imp As New Impersonation
        imp.StartImpersonation(Settings.adminLogon, Settings.userDNSDomain, Settings.adminPassword)
        Dim usersList As New List(Of String)
        Try
            Dim DirInfo As New DirectoryInfo(carpeta)
            Dim DirSecurity As DirectorySecurity = DirInfo.GetAccessControl()
            ' GetAccessRules(True, True, NTAccount) includes explicit and inherited rules and
            ' translates their SIDs to account names; a SID that can't be translated makes it
            ' throw IdentityNotMappedException.
            Dim AccRules As AuthorizationRuleCollection = DirSecurity.GetAccessRules(True, True, System.Type.GetType("System.Security.Principal.NTAccount"))
            Dim AccRule As AccessRule
            Dim FSAccessRule As FileSystemAccessRule

            For Each AccRule In AccRules
                FSAccessRule = CType(AccRule, System.Security.AccessControl.FileSystemAccessRule)
                ' The Contains check drops repeats, since one identity can have several rules,
                ' e.g. an inherited Allow and an explicit Deny.
                If Not usersList.Contains(FSAccessRule.IdentityReference.Value) Then usersList.Add(FSAccessRule.IdentityReference.Value)
            Next

        Catch ex As FormatException
            MsgBox("Error de formato al obtener los permisos sobre " & carpeta & ex.Message)
        Catch ex1 As AccessViolationException
            MsgBox("Error al obtener los permisos, No tienes permisos para acceder a este dato " & ex1.Message)
        Catch ex15 As ArgumentOutOfRangeException
            MsgBox("Error al obtener los permisos,Se ha intentado obtener un dato con un índice fuera de rango en el large integer " & ex15.Message)
        Catch ex16 As OperationCanceledException
            MsgBox("Error al obtener los permisos,Se está intentando obtener un dato involucrado en una operación cancelada en el large integer " & ex16.Message)
        Catch ex17 As OperationAbortedException
            MsgBox("Error al obtener los permisos,Se está intentando obtener un dato involucrado en una operación abortada en el large integer " & ex17.Message)
        Catch ex14 As OutOfMemoryException
            MsgBox("Error al obtener los permisos,La memoria está totalmente ocupada " & ex14.Message)
        Catch ex13 As FieldAccessException
            MsgBox("Error al obtener los permisos,  acceder a al ubicación física del dato en el large integer " & ex13.Message)
        Catch ex12 As MissingFieldException
            MsgBox("Error al obtener los permisos, al acceder a al ubicación física del dato, no existe " & ex12.Message)
        Finally
            imp.EndImpersonation()
        End Try
        Return usersList
    End Function

    ''' <summary>
    ''' Scans carpeta's rules for those belonging to user that carry the right named by permis, and
    ''' records in the result slots whether such rules allow or deny and whether they are inherited.
    ''' Each of the six labels repeats the same Allow/Deny logic with a different FileSystemRights
    ''' value.
    ''' </summary>
    Public Shared Function GetPermission(carpeta As String, user As String, permis As String) As Boolean()
        ' Result slots: (0) a matching Allow rule exists, (1) a matching Deny rule exists, (2) a
        ' matching Allow rule is inherited, (3) a matching Deny rule is inherited. An
        ' unrecognised permis leaves all four False.
        Dim permission(3) As Boolean
        permission(0) = False
        permission(1) = False
        permission(2) = False
        permission(3) = False
        Dim imp As New Impersonation
        imp.StartImpersonation(Settings.adminLogon, Settings.userDNSDomain, Settings.adminPassword)
        Try
            Dim DirInfo As New DirectoryInfo(carpeta)
            Dim DirSecurity As DirectorySecurity = DirInfo.GetAccessControl()
            Dim AccRules As AuthorizationRuleCollection = DirSecurity.GetAccessRules(True, True, System.Type.GetType("System.Security.Principal.NTAccount"))
            Dim AccRule As AccessRule
            Dim FSAccessRule As FileSystemAccessRule
            Dim UserToCheck() As String
            For Each AccRule In AccRules
                FSAccessRule = CType(AccRule, System.Security.AccessControl.FileSystemAccessRule)
                ' A rule whose propagation is InheritOnly applies to children and not to the
                ' folder itself, so it is skipped; rules with None or NoPropagateInherit are
                ' checked.
                If FSAccessRule.PropagationFlags <> PropagationFlags.InheritOnly Then
                    UserToCheck = FSAccessRule.IdentityReference.Value.Split("\"c)
                    If UserToCheck.Last = user Then
                        If permis = "Control total" Then
                            ' A rule matches when it contains every bit of the requested right. A
                            ' FullControl rule therefore also satisfies "Modificar", "Leer" and
                            ' the other labels, while a rule holding only Read fails the "Control
                            ' total" test.
                            If (FSAccessRule.FileSystemRights And FileSystemRights.FullControl) = FileSystemRights.FullControl Then
                                If FSAccessRule.AccessControlType = AccessControlType.Allow Then
                                    permission(0) = True
                                    If FSAccessRule.IsInherited Then permission(2) = True
                                ElseIf FSAccessRule.AccessControlType = AccessControlType.Deny Then
                                    permission(1) = True
                                    If FSAccessRule.IsInherited Then permission(3) = True
                                End If
                            End If
                        ElseIf permis = "Modificar" Then
                            If (FSAccessRule.FileSystemRights And FileSystemRights.Modify) = FileSystemRights.Modify Then
                                If FSAccessRule.AccessControlType = AccessControlType.Allow Then
                                    permission(0) = True
                                    If FSAccessRule.IsInherited Then permission(2) = True
                                ElseIf FSAccessRule.AccessControlType = AccessControlType.Deny Then
                                    permission(1) = True
                                    If FSAccessRule.IsInherited Then permission(3) = True
                                End If
                            End If
                        ElseIf permis = "Lectura y ejecución" Then
                            If (FSAccessRule.FileSystemRights And FileSystemRights.ReadAndExecute) = FileSystemRights.ReadAndExecute Then
                                If FSAccessRule.AccessControlType = AccessControlType.Allow Then
                                    permission(0) = True
                                    If FSAccessRule.IsInherited Then permission(2) = True
                                ElseIf FSAccessRule.AccessControlType = AccessControlType.Deny Then
                                    permission(1) = True
                                    If FSAccessRule.IsInherited Then permission(3) = True
                                End If
                            End If
                        ElseIf permis = "Mostrar el contenido de la carpeta" Then
                            ' ReadData has the same value as ListDirectory, so a rule with
                            ' ListDirectory or any broader read right matches this label.
                            If (FSAccessRule.FileSystemRights And FileSystemRights.ReadData) = FileSystemRights.ReadData Then
                                If FSAccessRule.AccessControlType = AccessControlType.Allow Then
                                    permission(0) = True
                                    If FSAccessRule.IsInherited Then permission(2) = True
                                ElseIf FSAccessRule.AccessControlType = AccessControlType.Deny Then
                                    permission(1) = True
                                    If FSAccessRule.IsInherited Then permission(3) = True
                                End If
                            End If
                        ElseIf permis = "Leer" Then
                            If (FSAccessRule.FileSystemRights And FileSystemRights.Read) = FileSystemRights.Read Then
                                If FSAccessRule.AccessControlType = AccessControlType.Allow Then
                                    permission(0) = True
                                    If FSAccessRule.IsInherited Then permission(2) = True
                                ElseIf FSAccessRule.AccessControlType = AccessControlType.Deny Then
                                    permission(1) = True
                                    If FSAccessRule.IsInherited Then permission(3) = True
                                End If

                            End If
                        ElseIf permis = "Escribir" Then

                            If (FSAccessRule.FileSystemRights And FileSystemRights.Write) = FileSystemRights.Write Then
                                If FSAccessRule.AccessControlType = AccessControlType.Allow Then
                                    permission(0) = True
                                    If FSAccessRule.IsInherited Then permission(2) = True
                                ElseIf FSAccessRule.AccessControlType = AccessControlType.Deny Then
                                    permission(1) = True
                                    If FSAccessRule.IsInherited Then permission(3) = True
                                End If
                            End If

                        End If

                    End If
                End If

            Next
        Catch ex As FormatException
            MsgBox("Error de formato al obtener los permisos sobre " & carpeta & ex.Message)
        Catch ex1 As AccessViolationException
            MsgBox("Error al obtener los permisos, No tienes permisos para acceder a este dato " & ex1.Message)
        Catch ex15 As ArgumentOutOfRangeException
            MsgBox("Error al obtener los permisos,Se ha intentado obtener un dato con un índice fuera de rango en el large integer " & ex15.Message)
        Catch ex16 As OperationCanceledException
            MsgBox("Error al obtener los permisos,Se está intentando obtener un dato involucrado en una operación cancelada en el large integer " & ex16.Message)
        Catch ex17 As OperationAbortedException
            MsgBox("Error al obtener los permisos,Se está intentando obtener un dato involucrado en una operación abortada en el large integer " & ex17.Message)
        Catch ex14 As OutOfMemoryException
            MsgBox("Error al obtener los permisos,La memoria está totalmente ocupada " & ex14.Message)
        Catch ex13 As FieldAccessException
            MsgBox("Error al obtener los permisos,  acceder a al ubicación física del dato en el large integer " & ex13.Message)
        Catch ex12 As MissingFieldException
            MsgBox("Error al obtener los permisos, al acceder a al ubicación física del dato, no existe " & ex12.Message)
        End Try
        imp.EndImpersonation()
        Return permission
    End Function
    ''' <summary>
    ''' Adds one Allow or Deny rule for user with the chosen right to carpeta, then writes the
    ''' folder's security descriptor back. The rule uses ContainerInherit and ObjectInherit with no
    ''' propagation limit, so it applies to the folder, its subfolders and its files. tipo "allow"
    ''' selects Allow and any other value selects Deny. An unrecognised permis adds nothing, but
    ''' SetAccessControl still writes the unchanged descriptor. No result is assigned, so callers
    ''' receive Nothing.
    ''' </summary>
    Public Shared Function AddPermission(carpeta As String, user As String, permis As String, tipo As String)
        Dim imp As New Impersonation
        imp.StartImpersonation(Settings.adminLogon, Settings.userDNSDomain, Settings.adminPassword)
        Dim DirInfo As New DirectoryInfo(carpeta)
        ' The descriptor is read once here and edited in memory by AddAccessRule; the edit takes
        ' effect only when SetAccessControl writes it back below.
        Dim DirSecurity As DirectorySecurity = DirInfo.GetAccessControl()

        Try
            If permis = "Control total" Then
                If tipo = "allow" Then
                    ' MailClass.GetTrustee supplies the identity the rule is built for.
                    ' AddAccessRule merges the new rights into an existing explicit rule with the
                    ' same identity, type and flags instead of adding a second entry.
                    DirSecurity.AddAccessRule(New FileSystemAccessRule(MailClass.GetTrustee(user), FileSystemRights.FullControl, InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit, PropagationFlags.None, AccessControlType.Allow))
                Else
                    DirSecurity.AddAccessRule(New FileSystemAccessRule(MailClass.GetTrustee(user), FileSystemRights.FullControl, InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit, PropagationFlags.None, AccessControlType.Deny))
                End If

            ElseIf permis = "Modificar" Then
                If tipo = "allow" Then
                    DirSecurity.AddAccessRule(New FileSystemAccessRule(MailClass.GetTrustee(user), FileSystemRights.Modify, InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit, PropagationFlags.None, AccessControlType.Allow))
                Else
                    DirSecurity.AddAccessRule(New FileSystemAccessRule(MailClass.GetTrustee(user), FileSystemRights.Modify, InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit, PropagationFlags.None, AccessControlType.Deny))
                End If

            ElseIf permis = "Lectura y ejecución" Then
                If tipo = "allow" Then
                    DirSecurity.AddAccessRule(New FileSystemAccessRule(MailClass.GetTrustee(user), FileSystemRights.ReadAndExecute, InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit, PropagationFlags.None, AccessControlType.Allow))
                Else
                    DirSecurity.AddAccessRule(New FileSystemAccessRule(MailClass.GetTrustee(user), FileSystemRights.ReadAndExecute, InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit, PropagationFlags.None, AccessControlType.Deny))
                End If

            ElseIf permis = "Mostrar el contenido de la carpeta" Then
                If tipo = "allow" Then
                    DirSecurity.AddAccessRule(New FileSystemAccessRule(MailClass.GetTrustee(user), FileSystemRights.ReadData, InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit, PropagationFlags.None, AccessControlType.Allow))
                Else
                    DirSecurity.AddAccessRule(New FileSystemAccessRule(MailClass.GetTrustee(user), FileSystemRights.ReadData, InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit, PropagationFlags.None, AccessControlType.Deny))
                End If

            ElseIf permis = "Leer" Then
                If tipo = "allow" Then
                    DirSecurity.AddAccessRule(New FileSystemAccessRule(MailClass.GetTrustee(user), FileSystemRights.Read, InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit, PropagationFlags.None, AccessControlType.Allow))
                Else
                    DirSecurity.AddAccessRule(New FileSystemAccessRule(MailClass.GetTrustee(user), FileSystemRights.Read, InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit, PropagationFlags.None, AccessControlType.Deny))
                End If

            ElseIf permis = "Escribir" Then
                If tipo = "allow" Then
                    DirSecurity.AddAccessRule(New FileSystemAccessRule(MailClass.GetTrustee(user), FileSystemRights.Write, InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit, PropagationFlags.None, AccessControlType.Allow))
                Else
                    DirSecurity.AddAccessRule(New FileSystemAccessRule(MailClass.GetTrustee(user), FileSystemRights.Write, InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit, PropagationFlags.None, AccessControlType.Deny))
                End If

            End If

        Catch ex4 As AccessViolationException
            MsgBox("Error al crear un permiso sobre la carpeta " & ex4.Message)
        Catch ex9 As ConstraintException
            MsgBox("Error, al crear un permiso sobre la carpeta se viola una restricción " & ex9.Message)
        End Try

        Try

            ' The write has its own Try, so it is still attempted after a caught failure while the
            ' rule was being built; only here does the change reach the folder.
            DirInfo.SetAccessControl(DirSecurity)
        Catch ex12 As AccessViolationException
            MsgBox("No se poseen permisos para añadir permisos a la carpeta " & ex12.Message)
        Catch ex13 As ConstraintException
            MsgBox("Error, Al conceder el permiso sobre la carpeta se viola una restricción " & ex13.Message)

        End Try
        imp.EndImpersonation()
    End Function
    ''' <summary>
    ''' Inverse of AddPermission, with the same labels and tipo handling: it builds the same rule
    ''' shape and removes it from the descriptor before writing it back. RemoveAccessRule takes the
    ''' given rights away from explicit rules with the same identity, type and inheritance flags.
    ''' Inherited rules are left in place, so an inherited right still shows up in GetPermission
    ''' afterwards.
    ''' </summary>
    Public Shared Function RemovePermission(carpeta As String, user As String, permis As String, tipo As String)
        Dim imp As New Impersonation
        imp.StartImpersonation(Settings.adminLogon, Settings.userDNSDomain, Settings.adminPassword)
        Dim DirInfo As New DirectoryInfo(carpeta)
        Dim DirSecurity As DirectorySecurity = DirInfo.GetAccessControl()
        Try
            If permis = "Control total" Then
                If tipo = "allow" Then
                    DirSecurity.RemoveAccessRule(New FileSystemAccessRule(MailClass.GetTrustee(user), FileSystemRights.FullControl, InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit, PropagationFlags.None, AccessControlType.Allow))
                Else
                    DirSecurity.RemoveAccessRule(New FileSystemAccessRule(MailClass.GetTrustee(user), FileSystemRights.FullControl, InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit, PropagationFlags.None, AccessControlType.Deny))
                End If
            ElseIf permis = "Modificar" Then
                If tipo = "allow" Then
                    DirSecurity.RemoveAccessRule(New FileSystemAccessRule(MailClass.GetTrustee(user), FileSystemRights.Modify, InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit, PropagationFlags.None, AccessControlType.Allow))
                Else
                    DirSecurity.RemoveAccessRule(New FileSystemAccessRule(MailClass.GetTrustee(user), FileSystemRights.Modify, InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit, PropagationFlags.None, AccessControlType.Deny))
                End If
            ElseIf permis = "Lectura y ejecución" Then
                If tipo = "allow" Then
                    DirSecurity.RemoveAccessRule(New FileSystemAccessRule(MailClass.GetTrustee(user), FileSystemRights.ReadAndExecute, InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit, PropagationFlags.None, AccessControlType.Allow))
                Else
                    DirSecurity.RemoveAccessRule(New FileSystemAccessRule(MailClass.GetTrustee(user), FileSystemRights.ReadAndExecute, InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit, PropagationFlags.None, AccessControlType.Deny))
                End If
            ElseIf permis = "Mostrar el contenido de la carpeta" Then
                If tipo = "allow" Then
                    DirSecurity.RemoveAccessRule(New FileSystemAccessRule(MailClass.GetTrustee(user), FileSystemRights.ReadData, InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit, PropagationFlags.None, AccessControlType.Allow))
                Else
                    DirSecurity.RemoveAccessRule(New FileSystemAccessRule(MailClass.GetTrustee(user), FileSystemRights.ReadData, InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit, PropagationFlags.None, AccessControlType.Deny))
                End If
            ElseIf permis = "Leer" Then
                If tipo = "allow" Then
                    DirSecurity.RemoveAccessRule(New FileSystemAccessRule(MailClass.GetTrustee(user), FileSystemRights.Read, InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit, PropagationFlags.None, AccessControlType.Allow))
                Else
                    DirSecurity.RemoveAccessRule(New FileSystemAccessRule(MailClass.GetTrustee(user), FileSystemRights.Read, InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit, PropagationFlags.None, AccessControlType.Deny))
                End If

            ElseIf permis = "Escribir" Then
                If tipo = "allow" Then
                    DirSecurity.RemoveAccessRule(New FileSystemAccessRule(MailClass.GetTrustee(user), FileSystemRights.Write, InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit, PropagationFlags.None, AccessControlType.Allow))
                Else
                    DirSecurity.RemoveAccessRule(New FileSystemAccessRule(MailClass.GetTrustee(user), FileSystemRights.Write, InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit, PropagationFlags.None, AccessControlType.Deny))
                End If

            End If
        Catch ex4 As AccessViolationException
            MsgBox("Error al eliminar un permiso de la lista de permisos sobre la carpeta, se viola una restricción " & ex4.Message)
        Catch ex9 As ConstraintException
            MsgBox("Error, al eliminar un permiso de la lista de permisos sobre la carpeta, error de formato " & ex9.Message)
        End Try

        Try

            DirInfo.SetAccessControl(DirSecurity)
        Catch ex12 As AccessViolationException
            MsgBox("No se poseen permisos para añadir permisos a la carpeta " & ex12.Message)
        Catch ex13 As ConstraintException
            MsgBox("Error, Al conceder el permiso sobre la carpeta se viola una restricción " & ex13.Message)
        End Try
        imp.EndImpersonation()
    End Function
    ''' <summary>
    ''' Strips user of every right and type combination present on the folder. For each rule found,
    ''' whoever owns it, it removes a rule for user with that rule's rights and its Allow/Deny type,
    ''' built with the same inheritance flags AddPermission uses. Inherited rules are not removed,
    ''' and callers receive Nothing.
    ''' </summary>
    Public Shared Function RemoveAllPermissions(carpeta As String, user As String)
        Dim imp As New Impersonation
        imp.StartImpersonation(Settings.adminLogon, Settings.userDNSDomain, Settings.adminPassword)

        Dim DirInfo As New DirectoryInfo(carpeta)
        Dim DirSecurity As DirectorySecurity = DirInfo.GetAccessControl()
        ' AccRules is taken before any removal, so the loop below runs over the rules as first
        ' read, not over the shrinking descriptor.
        Dim AccRules As AuthorizationRuleCollection = DirSecurity.GetAccessRules(True, True, System.Type.GetType("System.Security.Principal.NTAccount"))

        Try

            For Each AccRule As AccessRule In AccRules
                Dim FSAccessRule As System.Security.AccessControl.FileSystemAccessRule = CType(AccRule, System.Security.AccessControl.FileSystemAccessRule)
                ' If the folder has BUILTIN\Administrators with FullControl Allow and user1 with
                ' Modify Allow, the loop removes FullControl Allow and then Modify Allow for user;
                ' removing rights that user does not hold changes nothing.
                DirSecurity.RemoveAccessRule(New FileSystemAccessRule(MailClass.GetTrustee(user), FSAccessRule.FileSystemRights, InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit, PropagationFlags.None, FSAccessRule.AccessControlType))
            Next
        Catch ex2 As AccessViolationException
            MsgBox("Error al obtener la lista de permisos, se viola una restricción " & ex2.Message)
        Catch ex3 As ConstraintException
            MsgBox("Error al obtener la lista de permisos, error de formato " & ex3.Message)
        End Try


        Try

            ' As in AddPermission, the removals take effect only when the edited descriptor is
            ' written back here.
            DirInfo.SetAccessControl(DirSecurity)

        Catch ex4 As AccessViolationException
            MsgBox("No se poseen permisos para añadir permisos a la carpeta " & ex4.Message)
        Catch ex5 As ConstraintException
            MsgBox("Error, Al conceder el permiso sobre la carpeta se viola una restricción " & ex5.Message)

        End Try
        imp.EndImpersonation()
    End Function


End Class
