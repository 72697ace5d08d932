' A wizard form that creates a directory group in the container named by DN_OU, moving through a
' name step, an optional mail step and a summary step. NextButton_Click tells which step is active
' from the panel that is visible, and skips the mail step when CargarServidoresExch returns no
' servers. On the summary step it calls CrearGrupo, which creates the group through groupClass,
' writes a log, can mail-enable the group through MailClass, and sets HayError. The Next handler
' reads HayError to decide whether to close the form. DN_OU must be assigned before the form
' loads, because Load copies it into OULabel.
Imports System.Management
Imports WindowsApplication1.GenericClass
Imports System.DirectoryServices


Public Class NuevoGrupo

    ''' <summary>
    ''' Holds whether the last action failed. CrearGrupo resets it to False at its start, so only
    ''' failures from the current creation attempt keep the form open after Finalizar.
    ''' </summary>
    Dim HayError As Boolean = False

    ''' <summary>
    ''' The container's distinguished name. It is shown in OULabel and passed to
    ''' groupClass.CreateGroup as the place to create the group. An empty value selects one of
    ''' CrearGrupo's exception filters.
    ''' </summary>
    Property DN_OU As String
    Private Sub NuevoGrupo_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Runs on every close of this form: Cancel, a successful Finalizar, or the window's close
        ' box.
        Arbol.PropertiesClosed()
    End Sub
    Private Sub NuevoGrupo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Set the buttons for Forward and Previous 
        NextButton.Text = "Siguiente>"
        'Enable the Name tab
        NamePanel.Visible = True
        ' Each step docks its own panel to Fill and undocks the previous one, so only one panel
        ' fills the client area at a time.
        NamePanel.Dock = DockStyle.Fill
        'Disable mailPanelpanel
        MailPanel.Visible = False
        ResumePanel.Visible = False
        'Disable next and previous buttons 
        NextButton.Enabled = False
        ' Next is enabled only later, by GroupNameTextBox_TextChanged once a name is typed. Back
        ' is enabled only when the wizard reaches the mail step.
        BackButton.Enabled = False
        'Set options by default 
        DomLocalRadioButton.Checked = True
        ' The defaults are Local scope and Security type. Universal stays disabled while Security
        ' is selected, and DistributionRadioButton_CheckedChanged turns it on.
        SecurityRadioButton.Checked = True
        'Disable Universal domain option
        DomUniversalRadioButton.Enabled = False
        OULabel.Text = DN_OU

    End Sub

    'Set buttons 
    Private Sub NextButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NextButton.Click
        ' There is no step counter. The active step is inferred from which panel is visible, so
        ' every transition must keep exactly one of the three panels visible.
        If NamePanel.Visible = True Then

            Dim strGrpName As String = GroupNameTextBox.Text
            ' The name is checked against existing groups, then users, then computers, and then
            ' its format. The first check that fails stops the step. For example, a name already
            ' used by a computer is rejected by the third branch before the regex is tried.
            If groupClass.GroupExists(strGrpName) = True Then
                MsgBox("El nombre de grupo ya existe en el dominio." & vbNewLine & _
                       "Elija otro e intentelo de nuevo.", MsgBoxStyle.Exclamation, "Nuevo grupo")
            ElseIf UserClass.UserNameExists(strGrpName) = True Then
                MsgBox("El nombre de grupo ya existe en el dominio." & vbNewLine & _
                      "Elija otro e intentelo de nuevo.", MsgBoxStyle.Exclamation, "Nuevo grupo")
            ElseIf GenericClass.ComputerExists(strGrpName) = True Then
                MsgBox("El nombre de grupo ya existe en el dominio." & vbNewLine & _
                     "Elija otro e intentelo de nuevo.", MsgBoxStyle.Exclamation, "Nuevo grupo")
            ElseIf checkRejexUName(strGrpName) = False Then
                MsgBox("El formato del nombre no es el adecuado, no se puede añadir \/[]:;|=,+*?<> o """, MsgBoxStyle.OkOnly)


            Else

                'Get Private Exchange servers 
                Dim Servers As List(Of String)

                ' With an empty list the wizard jumps straight from the name step to the summary,
                ' and the mail panel is never shown.
                Servers = GenericClass.CargarServidoresExch()
                ' If there are no servers then create a NuevoGrupo only with given values no Exchangeproperties 
                'Exchange server can be added later 
                If Servers.Count = 0 Then
                    'Enable resume panel 
                    ResumePanel.Dock = DockStyle.Fill
                    ' The name panel is undocked before the summary panel becomes visible, so the
                    ' two never both fill the form.
                    NamePanel.Dock = DockStyle.None
                    ResumePanel.Visible = True
                    MailPanel.Visible = False
                    'Disable Name tab 
                    NamePanel.Visible = False
                    'Change text in next button 
                    NextButton.Text = "Finalizar"
                Else
                    'Enable MailEnable 
                    MailPanel.Dock = DockStyle.Fill
                    NamePanel.Dock = DockStyle.None
                    MailPanel.Visible = True
                    'Disable Name tab 
                    NamePanel.Visible = False

                    ' Back becomes usable from here on. The alias and admin group fields follow
                    ' the checkbox's current state, so returning with it already checked leaves
                    ' them enabled.
                    BackButton.Enabled = True
                    AliasTextBox.Enabled = MailCheckBox.Checked
                    AdminGroupComboBox.Enabled = MailCheckBox.Checked
                End If
            End If

        Else
            If MailPanel.Visible = True Then
                'Check MailPanel 
                Dim Contin As Boolean
                ' If ComprobarPanelCorreo returns False, nothing changes and the wizard stays on
                ' the mail step.
                Contin = ComprobarPanelCorreo()
                If Contin = True Then
                    'Enable resume panel 
                    'Disable Name and Mail tab 
                    ResumePanel.Dock = DockStyle.Fill
                    MailPanel.Dock = DockStyle.None
                    ResumePanel.Visible = True
                    MailPanel.Visible = False
                    'Change text in next button 
                    NextButton.Text = "Finalizar"
                End If
            Else
                'Create the new NuevoGrupo 
                If ResumePanel.Visible = True Then
                    ' CrearGrupo's return value is ignored. Only HayError decides the outcome: on
                    ' an error the form stays open, and CrearGrupo has already moved the wizard
                    ' back to the name step.
                    Cursor = Cursors.WaitCursor
                    CrearGrupo()
                    Me.Cursor = Cursors.Default
                    If HayError = False Then
                        Me.Close()
                    End If
                End If
            End If
        End If

    End Sub

    Private Sub BackButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BackButton.Click
        ' From the mail step Back returns to the name step. From the summary it always shows the
        ' mail panel, whether or not the mail step was shown on the way forward.
        If MailPanel.Visible = True Then
            'Enabkle Name tab 
            NamePanel.Dock = DockStyle.Fill
            MailPanel.Dock = DockStyle.None
            NamePanel.Visible = True
            'Disable Mail tab 
            MailPanel.Visible = False
        Else
            If ResumePanel.Visible = True Then
                ' Restores the label that NextButton_Click changed to "Finalizar" on entering the
                ' summary.
                NextButton.Text = "Siguiente >"
                ' change the buttons if neccesary 
                'Enable Mail tab 
                ResumePanel.Dock = DockStyle.None
                MailPanel.Dock = DockStyle.Fill
                ResumePanel.Visible = False
                MailPanel.Visible = True
            End If
        End If
    End Sub

    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        Me.Close()
    End Sub


    ''' <summary>
    ''' Enables Next only with a non-empty name, Global or Local scope, and a type selected. A
    ''' Universal scope alone does not satisfy the scope test.
    ''' </summary>
    Private Sub ComprobarHabilitarBotonSiguiente()
        If GroupNameTextBox.Text <> "" Then
            If DomGlobalRadioButton.Checked = True Or DomLocalRadioButton.Checked = True Then
                If DistributionRadioButton.Checked = True Or SecurityRadioButton.Checked = True Then
                    NextButton.Enabled = True
                Else
                    NextButton.Enabled = False
                End If
            Else
                NextButton.Enabled = False
            End If
        Else
            NextButton.Enabled = False
        End If
    End Sub

    Private Sub GroupNameTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupNameTextBox.TextChanged
        ' A message box appears each time the text becomes empty, for example after the last
        ' character is deleted, and Next is disabled again.
        If GroupNameTextBox.Text = "" Then
            MsgBox("No se puede crear un grupo sin nombre")
            HayError = True
            NextButton.Enabled = False
        Else
            NextButton.Enabled = True
        End If
    End Sub

    Private Sub DistributionRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DistributionRadioButton.CheckedChanged
        ' Universal scope can be chosen only while the type is Distribution.
        If DistributionRadioButton.Checked = True Then
            'Enable Universal domain option when group type is distribution 
            DomUniversalRadioButton.Enabled = True
        Else
            DomUniversalRadioButton.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Returns True when the group is found after the creation attempt, and False when it is not.
    ''' Any exception outside the inner Try blocks is logged and then ends the application through
    ''' End.
    ''' </summary>
    Private Function CrearGrupo()
        Dim domain As String
        Dim type As String
        Try
            Dim Log As String = "-------Crear Grupo-------" & vbNewLine & "Datos del Grupo"
            HayError = False
            ' If no scope radio button is checked, domain stays Nothing. In VB, Nothing compares
            ' equal to "", so the filter When domain = "" below still matches.
            If DomLocalRadioButton.Checked = True Then
                domain = "Local"
            ElseIf DomGlobalRadioButton.Checked = True Then
                domain = "Global"
            ElseIf DomUniversalRadioButton.Checked = True Then
                domain = "Universal"
            End If


            'grouptype, setGroupType method 
            If SecurityRadioButton.Checked = True Then
                type = "Security"
            ElseIf DistributionRadioButton.Checked = True Then
                type = "Distribution"
            End If

            If GroupNameTextBox.Text = "" Then
                MsgBox("No se puede crear un grupo sin nombre")
                HayError = True
            Else
                Log = Log & vbNewLine & "Nombre del grupo:" & GroupNameTextBox.Text
                Log = Log & vbNewLine & "Tipo de dominio:" & domain
                Log = Log & vbNewLine & "Tipo de grupo:" & type
                Log &= vbNewLine & "Comienzo de la creación del grupo..."
                ' The Catch filters are tested in order, and the first whose When condition holds
                ' handles the exception. For example, a failure with an empty DN_OU but a name,
                ' domain and type all set reaches the fourth Catch. Every Catch sets HayError,
                ' clears MailCheckBox and returns the wizard to the name step.
                Try
                    groupClass.CreateGroup(GroupNameTextBox.Text, domain, type, DN_OU)
                Catch ex As Exception When GroupNameTextBox.Text = ""
                    MsgBox("Error al crear el nuevo grupo, el nombre del grupo no puede ser vacío " & ex.Message)
                    Log = Log & vbNewLine & "Error: al crear el nuevo grupo, el nombre del grupo no puede ser vacío " & ex.Message
                    HayError = True
                    NextButton.Text = "Siguiente>"
                    'Desmarcar la opcion MailEneable
                    MailCheckBox.Checked = False
                    NamePanel.Dock = DockStyle.Fill
                    ResumePanel.Dock = DockStyle.None
                    ResumePanel.Visible = False
                    'Enable Name tab 
                    NamePanel.Visible = True
                Catch ex As Exception When domain = ""
                    MsgBox("Error al crear el nuevo grupo, el dominio no puede ser vacío " & ex.Message)
                    Log = Log & vbNewLine & "Error: al crear el nuevo grupo, el dominio no puede ser vacío " & ex.Message
                    HayError = True
                    NextButton.Text = "Siguiente>"
                    'Desmarcar la opcion MailEneable
                    MailCheckBox.Checked = False
                    NamePanel.Dock = DockStyle.Fill
                    ResumePanel.Dock = DockStyle.None
                    ResumePanel.Visible = False
                    'Enable Name tab 
                    NamePanel.Visible = True
                Catch ex As Exception When type = ""
                    MsgBox("Error al crear el nuevo grupo, el tipo no puede ser vacío " & ex.Message)
                    Log = Log & vbNewLine & "Error: al crear el nuevo grupo, el tipo no puede ser vacío " & ex.Message
                    HayError = True
                    NextButton.Text = "Siguiente>"
                    'Desmarcar la opcion MailEneable
                    MailCheckBox.Checked = False
                    NamePanel.Dock = DockStyle.Fill
                    ResumePanel.Dock = DockStyle.None
                    ResumePanel.Visible = False
                    'Enable Name tab 
                    NamePanel.Visible = True
                Catch ex As Exception When DN_OU = ""
                    MsgBox("Error al crear el nuevo grupo, la direccíon en la que crear el nuevo grupo no puede ser vacío " & ex.Message)
                    Log = Log & vbNewLine & "Error: al crear el nuevo grupo, la direccíon en la que crear el nuevo grupo no puede ser vacío " & ex.Message
                    HayError = True
                    NextButton.Text = "Siguiente>"
                    'Desmarcar la opcion MailEneable
                    MailCheckBox.Checked = False
                    NamePanel.Dock = DockStyle.Fill
                    ResumePanel.Dock = DockStyle.None
                    ResumePanel.Visible = False
                    'Enable Name tab 
                    NamePanel.Visible = True
                Catch ex As Exception
                    MsgBox("Error al crear el nuevo grupo " & ex.Message)
                    Log = Log & vbNewLine & "Error: al crear el nuevo grupo " & ex.Message
                    HayError = True
                    NextButton.Text = "Siguiente>"
                    'Desmarcar la opcion MailEneable
                    MailCheckBox.Checked = False
                    NamePanel.Dock = DockStyle.Fill
                    ResumePanel.Dock = DockStyle.None
                    ResumePanel.Visible = False
                    NamePanel.Visible = True
                End Try
            End If


            ' Success is judged by whether the group exists, not by whether an exception was
            ' caught. The log file is written only on this path, so error lines added above reach
            ' it only when the group exists anyway.
            If groupClass.GroupExists(GroupNameTextBox.Text) Then
                Log &= vbNewLine & "grupo creado correctamente"
                GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", Log, False, MessageBoxIcon.Information)


                If MailCheckBox.Checked = True Then
                    Try
                        ' Mail enabling runs only after the group is found. A failure here leaves
                        ' the group created, sets HayError and returns to the name step, but the
                        ' function still returns True.
                        MailClass.Group_MailEnable(GroupNameTextBox.Text, AdminGroupComboBox.SelectedItem.ToString(), AliasTextBox.Text)
                    Catch ex As Exception
                        MsgBox("Error al habilitar el correo al grupo " & ex.Message)
                        Log = Log & vbNewLine & "Error: al habilitar el correo al grupo " & ex.Message
                        HayError = True
                        NextButton.Text = "Siguiente>"
                        NamePanel.Dock = DockStyle.Fill
                        ResumePanel.Dock = DockStyle.None
                        ResumePanel.Visible = False
                        'Enable Name tab 
                        NamePanel.Visible = True
                    End Try

                End If

                Return True
            Else
                ' HayError is not changed on this path.
                MsgBox("Error al crear al usuario.")
                Return False
            End If
        Catch ex As Exception

            ' After the message is logged, End stops the whole process, so no further form code
            ' runs.
            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", String.Format("Error  – ‘{0}’", ex.Message), False, MessageBoxIcon.Information)
            End
        End Try
    End Function

    Private Sub ResumePanel_VisibleChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResumePanel.VisibleChanged
        ' The summary shows only the group name. It is rebuilt each time the panel becomes
        ' visible.
        If ResumePanel.Visible = True Then
            'Show the info 
            ResumeTextBox.Text = "Full name: " & GroupNameTextBox.Text
        End If
    End Sub

    Private Sub MailCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MailCheckBox.CheckedChanged
        'If MailCheckBox is unchecked then clear and disable the mail options 


        If MailCheckBox.Checked = False Then
            ' The combo items are cleared on uncheck so that checking again reloads the list
            ' through CargarServidores without duplicates.
            LimpiarComboBox()
            'Disable Mail options 
            AliasTextBox.Enabled = False
            AdminGroupComboBox.Enabled = False
            AliasTextBox.Text = ""

            'Else load the administrative groups and enable mail options 
        Else
            CargarServidores()
            AliasTextBox.Enabled = True
            AdminGroupComboBox.Enabled = True
        End If
    End Sub

    Private Sub LimpiarComboBox()
        AdminGroupComboBox.Items.Clear()
        AdminGroupComboBox.Text = ""

    End Sub
    Private Sub CargarServidores()
        Cursor = Cursors.WaitCursor

        ' Items are appended to whatever the combo already holds, so the list depends on
        ' LimpiarComboBox having run since the last load. The wait cursor covers the lookup.
        Dim strServers As List(Of String) = GenericClass.CargarGruposAdmin()

        For i = 0 To (strServers.Count - 1)
            AdminGroupComboBox.Items.Add(strServers(i))
        Next
        Cursor = Cursors.Default

    End Sub
    Private Function ComprobarPanelCorreo() As Boolean
        'Alias and administrative group are required when mail is enabled 
        If MailCheckBox.Checked = True Then
            ' When mail is enabled, both the alias and the admin group text must be non-empty.
            ' With the checkbox unchecked the step always passes.
            If AliasTextBox.Text <> "" And Not AdminGroupComboBox.Text = "" Then
                Return True
            Else
                MsgBox("Es necesario rellenar todos los campos")
                Return False
            End If
        Else
            Return True
        End If


    End Function
    Private Function checkRejexUName(ByVal strFindin As String) As Boolean
        '(following can notbe used : \ / [ ] : ; | = , + * ? < > and ")
        Dim reg As New System.Text.RegularExpressions.Regex("^([^\\/\[\]:;\|=,\+\*\?<>""])+$")
        ' The pattern needs one or more characters, none of them from the excluded set, so an
        ' empty string fails. For example, "Ventas" matches and "Ventas/2" does not.
        If reg.IsMatch(strFindin) Then
            Return True
        Else
            Return False
        End If
    End Function

End Class
