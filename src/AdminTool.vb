Public Class AdminTool

    Private Sub AcceptButton_Click(sender As Object, e As EventArgs) Handles AcceptButton.Click

        Try

            'Log
            Dim logmsg As String = "------Entrada en Admintool------"
            Dim PSel As Integer

            PSel = PrincipalComboBox.SelectedIndex

            Cursor = Cursors.WaitCursor

            ' These indices follow the order of PrincipalComboBox.Items in the designer, so
            ' reordering the items means changing these branches too.
            If PSel = 0 Then
                Dim frmArbol As Arbol
                frmArbol = New Arbol()
                Arbol.ShowDialog()
            ElseIf PSel = 1 Then
                recursosCompartidosArbol.ShowDialog()
            ElseIf PSel = 2 Then
                IExplorer.ShowDialog()
            ElseIf PSel = 3 Then
                RenombrarPerfil.ShowDialog()
            Else
                ' The list is DropDownList and Load selects item 0, so this branch is reached only
                ' if the selection is cleared to -1.
                MsgBox("Seleccione una de las opciones")
            End If

            ' This runs once the modal dialog returns; the wait cursor stays up for as long as the
            ' dialog is open.
            Cursor = Cursors.Default

            ' ShowDialog is modal, so this entry is written only after the chosen dialog closes.
            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", logmsg, False, MessageBoxIcon.Information)

        Catch eException As Exception
            ' Any error raised while a dialog is open is logged here, and then End shuts down the
            ' whole application.
            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", String.Format("Error  – ‘{0}’", eException.Message), False, MessageBoxIcon.Information)
            End
        End Try
    End Sub

    Private Sub CancelButton_Click(sender As Object, e As EventArgs) Handles CancelButton.Click

        Me.Close()
    End Sub

    Private Sub AdminTool_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        '/////////////////////////////////////////// LOADING SETTINGS ///////////////////////////////////
        PrincipalComboBox.SelectedIndex = 0

        'Cargue la info del archivo de configuracion
        Dim objfso As Object
        Dim noneuserData As Object
        Dim noneuserAttr As Object
        Dim toReadEncr As String
        Dim toReadDesencr As String
        Dim file As Object
        Dim varMasterFile As Object
        Dim userDNSDOMAIN As String
        Dim userDomain As String
        Dim AdminLogon As String
        Dim AdminPassword As String
        Dim ADRoot As String
        Dim LDAPServerName As String
        Dim ExternalAddressSufix As String
        Dim strNextConf As Object
        Dim linearrayConf() As String

        ' The path is relative to the executable's folder, not the working directory.
        file = My.Application.Info.DirectoryPath & "\Conf\Conf.txt"

        ' Create an instance
        objfso = CreateObject("Scripting.FileSystemObject")

        ' Open file for reading
        varMasterFile = objfso.OpenTextFile(file, 1)

        Try
        Do Until varMasterFile.AtEndOfStream = True 'Do until End of file
            'get next line in Config file
            strNextConf = varMasterFile.ReadLine()
            Try
            ' Every line must contain a colon: the key is the text before the first one and the
            ' value the text up to the next one. A blank or colon-less line is logged and skipped,
            ' and anything after a second colon is dropped.
            linearrayConf = Split(strNextConf, ":")
            noneuserData = linearrayConf(0)
            noneuserAttr = linearrayConf(1)

            ' Keys match in any letter case. Unknown keys are skipped, a repeated key overwrites
            ' the earlier value, and a missing key leaves that Settings field as it was.
            Select Case UCase(noneuserData)
                Case "USUARIO"
                    'Se lee el atributo del archivo de texto y se guarda en una variable
                    toReadEncr = noneuserAttr
                    'Se llamada la funcion desencriptar y se le manda la lectura 
                    toReadDesencr = EncriptClass.DesEncripta(toReadEncr)

                    AdminLogon = toReadDesencr

                    Settings.adminLogon = AdminLogon
                Case "PASSWORD"
                    'Se lee el atributo del archivo de texto y se guarda en una variable
                    toReadEncr = noneuserAttr
                    'Se llamada la funcion desencriptar y se le manda la lectura 
                    toReadDesencr = EncriptClass.DesEncripta(toReadEncr)

                    AdminPassword = toReadDesencr

                    Settings.adminPassword = AdminPassword
                Case "SERVERNAME"
                    'Se lee el atributo del archivo de texto y se guarda en una variable
                    toReadEncr = noneuserAttr
                    'Se llamada la funcion desencriptar y se le manda la lectura 
                    toReadDesencr = EncriptClass.DesEncripta(toReadEncr)

                    LDAPServerName = toReadDesencr

                    Settings.ldapServerName = LDAPServerName
                Case "DNSDOMAIN"
                    'Se lee el atributo del archivo de texto y se guarda en una variable
                    toReadEncr = noneuserAttr
                    'Se llamada la funcion desencriptar y se le manda la lectura 
                    toReadDesencr = EncriptClass.DesEncripta(toReadEncr)

                    userDNSDOMAIN = toReadDesencr

                    Settings.userDNSDomain = userDNSDOMAIN
                Case "USERDOMAIN"
                    'Se lee el atributo del archivo de texto y se guarda en una variable
                    toReadEncr = noneuserAttr
                    'Se llamada la funcion desencriptar y se le manda la lectura 
                    toReadDesencr = EncriptClass.DesEncripta(toReadEncr)

                    userDomain = toReadDesencr

                    Settings.userDomain = userDomain
                Case "ADROOT"
                    'Se lee el atributo del archivo de texto y se guarda en una variable
                    toReadEncr = noneuserAttr
                    'Se llamada la funcion desencriptar y se le manda la lectura 
                    toReadDesencr = EncriptClass.DesEncripta(toReadEncr)

                    ADRoot = toReadDesencr

                    Settings.ADRoot = ADRoot

                Case "EXTERNALADDRESSSUFIX"
                    'Se lee el atributo del archivo de texto y se guarda en una variable
                    toReadEncr = noneuserAttr
                    'Se llamada la funcion desencriptar y se le manda la lectura 
                    toReadDesencr = EncriptClass.DesEncripta(toReadEncr)

                    ExternalAddressSufix = toReadDesencr

                    Settings.ExternalAddressSufix = ExternalAddressSufix

            End Select ' end select

            Catch eException As Exception
                GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", String.Format("Error  – ‘{0}’", eException.Message), False, MessageBoxIcon.Information)
            End Try

        Loop
        Finally
        varMasterFile.Close()
        End Try

    End Sub

End Class
