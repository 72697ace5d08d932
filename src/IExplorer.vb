' A Windows Forms dialog that reads a named computer's Internet Explorer proxy settings through
' WMIClass.IExplorerDatos, shows them for editing and writes them back with
' WMIClass.IExplorerCarga. The search result is a list: the enabled flag first, then "host:port",
' then the exception list. The search step fills and enables the controls that the Load handler
' disabled, and sets the two fields that Accept reads later. Accept checks the input, saves it,
' writes a summary to a log under the application folder and closes the form.
Imports System.Text.RegularExpressions
Imports System.Management

Public Class IExplorer
    ''' <summary>
    ''' Set by the search when the exception list held ";&lt;local&gt;". Accept appends that marker
    ''' again, so the marker survives a save even though it is never shown.
    ''' </summary>
    Dim local As Boolean
    ''' <summary>
    ''' True only after the latest search returned data. Each search sets it to False before looking
    ''' at the result.
    ''' </summary>
    Dim EquipoAceptado As Boolean = False
    Public Sub New()
        InitializeComponent()
        ' Mono lays an auto-sized form out smaller than its controls: there it keeps its designed size.
        If Type.GetType("Mono.Runtime") IsNot Nothing Then AutoSize = False
    End Sub

    'Cargar los datos de la configuración del Internet Explorer de un equipo(mediante SearchButton)
    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        If ComputerTextBox.Text = "" Then
            MsgBox("Para cargar los datos de IExplorer de un equipo, hay que especificar su nombre")
            Exit Sub
        End If
        ' The name without spaces is written back into the box, so the same cleaned name is used
        ' for both the query and the later save.
        ComputerTextBox.Text = ComputerTextBox.Text.Replace(" ", "")

        Dim datosProxy As List(Of String) = New List(Of String)
        Me.Cursor = Cursors.WaitCursor
        'recoger datos de IExplorer 
        datosProxy = WMIClass.IExplorerDatos(ComputerTextBox.Text)

        ' A lookup that returns Nothing leaves saving blocked. Controls filled by an earlier
        ' successful search keep their contents and stay enabled.
        EquipoAceptado = False
        If (datosProxy IsNot Nothing) Then
            EnabledRadioButton.Enabled = True
            DisabledRadioButton.Enabled = True
            ' Any first item that doesn't compare equal to 1 selects Disabled.
            If datosProxy(0) = 1 Then
                EnabledRadioButton.Checked = True
                DisabledRadioButton.Checked = False
            Else
                EnabledRadioButton.Checked = False
                DisabledRadioButton.Checked = True
            End If

            ProxyTextBox.Enabled = True
            PortTextBox.Enabled = True
            Dim proxy As String
            Dim separador() As String
            Dim separadores As Char() = New Char() {":"c}
            proxy = datosProxy(1)
            separador = proxy.Split(separadores)
            ' "host:8080" splits into host and port. With no colon, or more than one, the whole
            ' string goes into ProxyTextBox and PortTextBox is cleared.
            If separador.Count = 2 Then
                ProxyTextBox.Text = separador(0)
                PortTextBox.Text = separador(1)
            Else
                ProxyTextBox.Text = datosProxy(1)
                PortTextBox.Text = ""
            End If
            Dim excepciones As String
            local = False
            excepciones = datosProxy(2)
            ' Only the form with a leading semicolon is found. A list that is just "<local>" is
            ' shown unchanged, and local stays False. Replace removes every occurrence.
            If datosProxy(2).Contains(";<local>") Then
                local = True
                ' This takes ";<local>" out of the list before showing it. For example, "*.corp;<local>"
                ' is shown as "*.corp". The marker is added back on save when local is True.
                excepciones = excepciones.Replace(";<local>", "")
            End If

            ExceptionsTextBox.Enabled = True
            ExceptionsTextBox.Text = excepciones
            ' AcceptButton_Click refuses to save until this is set, so saving needs the last
            ' load to have returned data.
            EquipoAceptado = True
        End If
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Both save branches below do the same work: build the log text, restore ";&lt;local&gt;",
    ''' call IExplorerCarga, log, close. They differ only in whether the proxy passed as a host name
    ''' or as an IP address.
    ''' </summary>
    Private Sub AcceptButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AcceptButton.Click

        Dim msg As String
        Dim estado As String
        Dim excepciones As String
        Try

            Me.Cursor = Cursors.WaitCursor
            If (EquipoAceptado) Then
                msg = "-------Configuración IExplorer-------" & vbNewLine & "Cambios que se producen en la configuración de Internet Explorer"
                estado = -1
                If EnabledRadioButton.Checked Then
                    estado = 1
                Else
                    estado = 0
                End If

                ' The port is sent as typed. The only filter on it is PortTextBox_KeyPress.
                If estado = -1 Or ProxyTextBox.Text = "" Or PortTextBox.Text = "" Then
                    Me.Cursor = Cursors.Default
                    MsgBox(" Se ha de establecer, por lo menos, si está habilitado, el proxy y su puerto")
                    Exit Sub
                Else
                    If Not checkRejexProxy(ProxyTextBox.Text) Then
                        If Not checkRejexIP(ProxyTextBox.Text) Then
                            Me.Cursor = Cursors.Default
                            MsgBox("El proxy debe ser un nombre o una dirección de ip")
                            Exit Sub
                        Else
                            ' The summary records the proxy without its port, and the exceptions
                            ' as shown, without ";<local>".
                            msg &= vbNewLine & "Nombre del equipo:" & ComputerTextBox.Text
                            msg &= vbNewLine & "Estado, Habilitado(1)/Deshabilitado(0):" & estado
                            msg &= vbNewLine & "Proxy:" & ProxyTextBox.Text
                            msg &= vbNewLine & "Excepciones:" & ExceptionsTextBox.Text
                            msg &= vbNewLine & "Carga de datos..."

                            Try
                                excepciones = ExceptionsTextBox.Text
                                If local Then
                                    excepciones &= ";<local>"
                                End If
                                WMIClass.IExplorerCarga(ComputerTextBox.Text, estado, ProxyTextBox.Text & ":" & PortTextBox.Text, excepciones)
                            Catch e1 As Exception When ComputerTextBox.Text = ""
                                MsgBox("Error al cargar los datos a InternetExplorer, el nombre del equipo al que pertenece no puede ser vacío " & e1.Message)
                                msg &= vbNewLine & "Error: al cargar los datos a InternetExplorer, el nombre del equipo al que pertenece no puede ser vacío " & e1.Message
                            Catch e2 As Exception When estado = ""
                                MsgBox("Error al cargar los datos a InternetExplorer, no se ha elegido si se habilita o deshabilita " & e2.Message)
                                msg &= vbNewLine & "Error: al cargar los datos a InternetExplorer, no se ha elegido si se habilita o deshabilita " & e2.Message
                            Catch e3 As Exception When ProxyTextBox.Text = ""
                                MsgBox("Error al cargar los datos a InternetExplorer, el proxy no puede ser vacío " & e3.Message)
                                msg &= vbNewLine & "Error: al cargar los datos a InternetExplorer, el proxy no puede ser vacío " & e3.Message
                            Catch ex As Exception
                                MsgBox("Error al cargar los datos a InternetExplorer " & ex.Message & ex.ToString)
                                msg &= vbNewLine & "Error: al cargar los datos a InternetExplorer " & ex.Message
                            End Try

                            ' This line runs whether or not the save threw. So the log gets this
                            ' line after any error text, and the form closes either way.
                            msg &= vbNewLine & "Configuración cambiada"
                            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", msg, False, MessageBoxIcon.Information)
                            Me.Cursor = Cursors.Default
                            Close()
                        End If
                    Else
                        ' Host-name branch. It does the same steps as the IP branch, but builds
                        ' the exception list before entering its Try.
                        msg &= vbNewLine & "Nombre del equipo:" & ComputerTextBox.Text
                        msg &= vbNewLine & "Estado, Habilitado(1)/Deshabilitado(0):" & estado
                        msg &= vbNewLine & "Proxy:" & ProxyTextBox.Text
                        msg &= vbNewLine & "Excepciones:" & ExceptionsTextBox.Text
                        msg &= vbNewLine & "Carga de datos..."

                        excepciones = ExceptionsTextBox.Text
                        If local Then
                            excepciones &= ";<local>"
                        End If
                        Try
                            WMIClass.IExplorerCarga(ComputerTextBox.Text, estado, ProxyTextBox.Text & ":" & PortTextBox.Text, excepciones)
                        Catch e1 As Exception When ComputerTextBox.Text = ""
                            MsgBox("Error al cargar los datos a InternetExplorer, el nombre del equipo al que pertenece no puede ser vacío " & e1.Message)
                            msg &= vbNewLine & "Error: al cargar los datos a InternetExplorer, el nombre del equipo al que pertenece no puede ser vacío " & e1.Message
                        Catch e2 As Exception When estado = ""
                            MsgBox("Error al cargar los datos a InternetExplorer, no se ha elegido si se habilita o deshabilita " & e2.Message)
                            msg &= vbNewLine & "Error: al cargar los datos a InternetExplorer, no se ha elegido si se habilita o deshabilita " & e2.Message
                        Catch e3 As Exception When ProxyTextBox.Text = ""
                            MsgBox("Error al cargar los datos a InternetExplorer, el proxy no puede ser vacío " & e3.Message)
                            msg &= vbNewLine & "Error: al cargar los datos a InternetExplorer, el proxy no puede ser vacío " & e3.Message
                        Catch ex As Exception
                            MsgBox("Error al cargar los datos a InternetExplorer " & ex.Message & ex.Data.ToString)
                            msg &= vbNewLine & "Error: al cargar los datos a InternetExplorer " & ex.Message
                        End Try

                        msg &= vbNewLine & "Configuración cambiada"
                        GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", msg, False, MessageBoxIcon.Information)
                        Me.Cursor = Cursors.Default
                        Close()
                    End If
                End If
            Else
                ' Reached when no search has returned data since the form opened, or when the
                ' latest search returned none.
                Me.Cursor = Cursors.Default
                MsgBox("No se ha establecido el equipo al que pertenece el Internet Explorer a configurar")
            End If
        Catch ex As Exception
            ' An exception that escapes the inner handlers is logged, and End then stops the whole
            ' application, not just this form.
            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", String.Format("Error  – ‘{0}’", ex.Message), False, MessageBoxIcon.Information)
            End
        End Try
    End Sub

    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        ' Closes without saving. Nothing is sent to the remote computer.
        Me.Close()
    End Sub

    ''' <summary>
    ''' The editing controls stay disabled until a search returns data. The computer name box and
    ''' the buttons stay usable.
    ''' </summary>
    Private Sub IExplorer_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        EnabledRadioButton.Enabled = False
        DisabledRadioButton.Enabled = False
        ProxyTextBox.Enabled = False
        ExceptionsTextBox.Enabled = False
        PortTextBox.Enabled = False
    End Sub
    'comprueba si el texto pasado es una ip
    Private Function checkRejexIP(ByVal strFindin As String) As Boolean
        Dim rgxIP As New Regex _
        ("^(([01]?\d\d?|2[0-4]\d|25[0-5])\.){3}([01]?\d\d?|25[0-5]|2[0-4]\d)$")
        If rgxIP.IsMatch(strFindin) Then
            Return True
        Else
            Return False
        End If
    End Function
    'comprueba si el texto pasado es el nombre de un equipo
    Private Function checkRejexProxy(ByVal strFindin As String) As Boolean
        ' Matches one or more dot-separated labels. Each label starts with a letter, ends with a
        ' letter or digit, and may have hyphens inside. "my-proxy.corp" matches, while "-proxy",
        ' "proxy." and "my_proxy" do not. Label length is not limited.
        Dim rgxNombreEquipo As New Regex _
        ("^(([a-zA-Z]|[a-zA-Z][a-zA-Z0-9\-]*[a-zA-Z0-9])\.)*([A-Za-z]|[A-Za-z][A-Za-z0-9\-]*[A-Za-z0-9])$")
        If rgxNombreEquipo.IsMatch(strFindin) Then
            Return True
        Else
            Return False
        End If
    End Function

    'Solo puede haber num en el port
    Private Sub PortTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles PortTextBox.KeyPress
        ' Char.IsNumber accepts any Unicode numeric character, not only 0-9. Control characters
        ' such as Backspace pass so the text can still be edited. Any other key is swallowed by
        ' setting Handled.
        If Char.IsNumber(e.KeyChar) Or Char.IsControl(e.KeyChar) Then
        Else
            e.Handled = True
        End If
    End Sub


End Class
