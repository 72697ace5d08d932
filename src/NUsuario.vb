''' <summary>
''' Runs a three-step wizard form (name, managed-by, summary) that creates a computer account, not a
''' user, under the container in DN_OU. Each step is one panel docked to fill the form while the
''' other two are hidden, and Next and Back move between them by swapping Visible and Dock. On the
''' last step crearequipo creates the account with "$" appended to the typed name, confirms that it
''' exists, then may grant rights to administrador and write netbootGUID, logging each step.
''' HayError carries the outcome from crearequipo back to NextButton_Click, and it decides whether
''' the form closes. Any failure in a step sends the wizard back to the panel whose input caused it.
''' </summary>
Public Class NUsuario
    ''' <summary>
    ''' Holds the object picked as the computer's administrator. It is passed to
    ''' GenericClass.RightsComputer only when UserMTextBox no longer holds the "Default"
    ''' placeholder.
    ''' </summary>
    Public administrador As String
    ''' <summary>
    ''' Set by crearequipo whenever a creation step fails; while True, NextButton_Click keeps the
    ''' form open after the final step.
    ''' </summary>
    Private HayError As Boolean = False

    ''' <summary>
    ''' variable donde se guarda la ruta donde se va a crear el usuario
    ''' </summary>
    ''' <value>Ruta donde se va a añadir al usuario</value>
    Public Property DN_OU As String
    Public Property MailBoxStore As String
    ''' <summary>
    ''' Método que asigna el valor asignado por el usuario de la base de datos
    ''' </summary>
    ''' <param name="user">Usuario asignado como administrador del equipo </param>
    Friend Sub loadObjectAdmin(ByVal user As String)
        ' ChangeButton_Click reads this field after its dialog closes, so a value set here during
        ' that dialog becomes the chosen administrator.
        administrador = user
        MsgBox("loadObjectAdmin: " & administrador)
    End Sub

    ''' <summary>
    ''' OULabel reads DN_OU only here, so DN_OU has to be set before the form loads for the label to
    ''' show it. Next stays disabled until a name is typed.
    ''' </summary>
    Private Sub LoadNuevoUsuario(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        NamePanel.Visible = True
        NamePanel.Dock = DockStyle.Fill
        ManagedByPanel.Visible = False
        ResumePanel.Visible = False
        NextButton.Enabled = False
        BackButton.Enabled = False
        OULabel.Text = DN_OU
        ' crearequipo finds the word "Default" in this placeholder and then skips granting rights,
        ' so the default administrator needs no call.
        If UserMTextBox.Text = "" Then
            UserMTextBox.Text = "Default: Domain Admins"
        End If
    End Sub

    Private Sub NextButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NextButton.Click
        If NamePanel.Visible Then
            Dim nombre As String = NameTextBox.Text
            ' Both "name" and "name$" are checked because crearequipo creates the account as name
            ' plus "$". Either match keeps the wizard on the first panel.
            If GenericClass.ComputerExists(nombre) Or GenericClass.ComputerExists(nombre + "$") Then
                MsgBox("El nombre de equipo ya existe en el dominio." & vbCrLf & _
                                    "Elija otro e intentelo de nuevo.", MsgBoxStyle.Exclamation + vbOKOnly, _
                                 "Nuevo usuario")
            Else
                NamePanel.Dock = DockStyle.None
                ManagedByPanel.Dock = DockStyle.Fill
                ManagedByPanel.Visible = True
                NamePanel.Visible = False
                BackButton.Enabled = True
            End If
        ElseIf ManagedByPanel.Visible Then
            ResumePanel.Dock = DockStyle.Fill
            ManagedByPanel.Dock = DockStyle.None
            ResumePanel.Visible = True
            ManagedByPanel.Visible = False
            NextButton.Text = "Finalizar"
        ElseIf ResumePanel.Visible Then
            ' The return value and HayError are separate. If granting rights fails, crearequipo
            ' still returns True, so "equipo creado" appears, but HayError keeps the form open on
            ' the managed-by panel. If the account is missing after creation with no exception, it
            ' returns False with HayError False, and the form closes.
            Dim creado As Boolean = crearequipo()
            If creado Then
                MsgBox("equipo creado")
            End If
            If Not HayError Then
                Close()
            End If
        End If


    End Sub

    Private Sub BackButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BackButton.Click
        ' Going back from the summary also restores the Next caption that was changed to
        ' "Finalizar".
        If ManagedByPanel.Visible Then
            NamePanel.Dock = DockStyle.Fill
            ManagedByPanel.Dock = DockStyle.None
            NamePanel.Visible = True
            ManagedByPanel.Visible = False
        ElseIf ResumePanel.Visible Then
            NextButton.Text = "Siguiente >"
            ResumePanel.Dock = DockStyle.None
            ManagedByPanel.Dock = DockStyle.Fill
            ResumePanel.Visible = False
            ManagedByPanel.Visible = True
        End If
    End Sub

    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        Me.Close()
    End Sub

    Private Sub NameTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NameTextBox.TextChanged
        ' This handler only ever enables Next; clearing the box does not disable it here.
        If NameTextBox.Text <> "" Then
            NextButton.Enabled = True
        End If
    End Sub


    Private Sub ChangeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeButton.Click
        ' ShowDialog blocks until the dialog closes, so administrador is read only after any
        ' selection made in it.
        Añadir.Solo("usergroup")
        Añadir.ShowDialog()
        MsgBox(administrador)

        If administrador <> "" Then
            UserMTextBox.ReadOnly = False

            ' The box shows the object's canonicalName, fetched through UserClass, in place of the
            ' "Default" placeholder. That change is what makes crearequipo grant rights.
            UserMTextBox.Text = UserClass.GetUserPropertyRefresh(administrador, "canonicalName")
            UserMTextBox.ReadOnly = True
        End If
    End Sub

    Private Sub ResumePanel_VisibleChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResumePanel.VisibleChanged
        ' Builds the summary each time the panel becomes visible, so edits made after going back
        ' show up. For example, name PC01 with GUID 1234 gives "Full name: PC01", the managed line
        ' and "GUID:{1234}".
        If ResumePanel.Visible Then
            Dim COMPNN As String = ""
            Dim GUID As String = ""
            Dim Resumen As String
            COMPNN = NameTextBox.Text
            GUID = GUIDTextBox.Text
            If GUID <> "" Then
                Resumen = "Full name: " & COMPNN & vbCrLf & _
                                 "Este es un PC administrado: " & vbCrLf & _
                                 "GUID:{" & GUID & "}"
            Else
                Resumen = "Full name: " & COMPNN
            End If
            ResumeTextBox.Text = Resumen
        End If
    End Sub

    Private Sub ManagedByCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ManagedByCheckBox.CheckedChanged
        ' Enabling the GUID box only controls input; crearequipo decides whether to write
        ' netbootGUID from the checkbox, not from this state.
        If ManagedByCheckBox.Checked Then
            GUIDTextBox.Enabled = True
        Else
            GUIDTextBox.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Creates the account and then runs the optional steps, building one log text that is written
    ''' only on the success path. It returns True whenever the account exists afterwards, even if a
    ''' later step set HayError.
    ''' </summary>
    Public Function crearequipo() As Boolean
        Try
            ' Cleared at the start so an earlier failed attempt does not keep the form open after
            ' a retry succeeds.
            HayError = False
            Dim logmessage As String = "-------Crear Equipo-------" & vbCrLf & "Datos del Equipo"
            logmessage += vbCrLf & "Nombre del equipo:" & NameTextBox.Text
            logmessage += vbCrLf & "Se crea el equipo..."

            Try
                GenericClass.CreateComputer(NameTextBox.Text + "$", DN_OU)
            Catch ex As Exception When (NameTextBox.Text = "")
                MsgBox("Error al crear un nuevo equipo, el nombre del equipo no puede ser vacío " & ex.Message)
                logmessage += vbCrLf & "Error: al crear un nuevo equipo, el nombre del equipo no puede ser vacío " & ex.Message
                HayError = True
                ' A creation failure sends the wizard back to the name panel with Next and Back
                ' disabled, as on first load.
                NamePanel.Visible = True
                NamePanel.Dock = DockStyle.Fill
                ManagedByPanel.Visible = False
                ResumePanel.Visible = False
                NextButton.Enabled = False
                BackButton.Enabled = False
            Catch ex As Exception When (DN_OU = "")
                MsgBox("Error al crear un nuevo equipo, la dirección en la que crear el equipo no puede ser vacío " & ex.Message)
                logmessage += vbCrLf & "Error: al crear un nuevo equipo, la dirección en la que crear el equipo no puede ser vacío " & ex.Message
                HayError = True
                NamePanel.Visible = True
                NamePanel.Dock = DockStyle.Fill
                ManagedByPanel.Visible = False
                ResumePanel.Visible = False
                NextButton.Enabled = False
                BackButton.Enabled = False
            Catch ex As Exception
                MsgBox("Error al crear un nuevo equipo " & ex.Message)
                logmessage += vbCrLf & "Error: al crear un nuevo equipo " & ex.Message
                HayError = True
                NamePanel.Visible = True
                NamePanel.Dock = DockStyle.Fill
                ManagedByPanel.Visible = False
                ResumePanel.Visible = False
                NextButton.Enabled = False
                BackButton.Enabled = False
            End Try

            ' Success is judged by the account existing, not by whether CreateComputer threw. A
            ' throw that still left the account in place proceeds to the optional steps.
            If (GenericClass.ComputerExists(NameTextBox.Text + "$")) Then
                logmessage += vbCrLf & "Equipo creado"
                ' Rights are granted only after a real selection replaced the "Default"
                ' placeholder; otherwise the account keeps whatever rights it is created with.
                If UserMTextBox.Text.Contains("Default") = False Then
                    Try
                        GenericClass.RightsComputer(NameTextBox.Text + "$", administrador)
                    Catch ex As Exception When NameTextBox.Text = ""
                        MsgBox("Error al conceder permisos de administrador sobre el equipo a un objeto, el nombre del equipo no puede ser vacío " & ex.Message)
                        logmessage += vbCrLf & "Error: al conceder permisos de administrador sobre el equipo a un objeto, el nombre del equipo no puede ser vacío " & ex.Message
                        HayError = True
                        NamePanel.Visible = True
                        NamePanel.Dock = DockStyle.Fill
                        ManagedByPanel.Visible = False
                        ResumePanel.Visible = False
                        NextButton.Enabled = False
                        BackButton.Enabled = False
                    Catch ex As Exception When (administrador = "")
                        MsgBox("Error al conceder permisos de administrador sobre el equipo a un objeto, el objeto al que conceder permisos de administración sobre el equipo no puede ser vacío " & ex.Message)
                        logmessage += vbCrLf & "Error: al conceder permisos de administrador sobre el equipo a un objeto, el objeto al que conceder permisos de administración sobre el equipo no puede ser vacío " & ex.Message
                        HayError = True
                        ' The account already exists at this point, so the wizard returns to the
                        ' managed-by panel rather than the name panel, and the Next caption is
                        ' restored.
                        NamePanel.Dock = DockStyle.None
                        ResumePanel.Dock = DockStyle.None
                        ResumePanel.Visible = False
                        NextButton.Text = "Siguiente >"
                        ManagedByPanel.Dock = DockStyle.Fill
                        ManagedByPanel.Visible = True
                        NamePanel.Visible = False
                        BackButton.Enabled = True
                    Catch ex As Exception
                        MsgBox("Error al conceder permisos de administrador sobre el equipo a un objeto " & ex.Message)
                        logmessage += vbCrLf & "Error: al conceder permisos de administrador sobre el equipo a un objeto " & ex.Message
                        HayError = True
                        NamePanel.Dock = DockStyle.None
                        ResumePanel.Dock = DockStyle.None
                        ResumePanel.Visible = False
                        NextButton.Text = "Siguiente >"
                        ManagedByPanel.Dock = DockStyle.Fill
                        ManagedByPanel.Visible = True
                        NamePanel.Visible = False
                        BackButton.Enabled = True
                    End Try
                    ' This line is logged even when the rights call failed, after the error text
                    ' above it.
                    logmessage += vbCrLf & "Administrador del equipo" & administrador
                End If
                If ManagedByCheckBox.Checked Then
                    Try
                        ' Runs only when the box is checked. The GUID goes to netbootGUID, as in
                        ' NuevoEquipo; the directory makes objectGUID itself.
                        GenericClass.SetComputerPropertyHex(NameTextBox.Text + "$", "netbootGUID", GUIDTextBox.Text)
                    Catch ex As Exception When (NameTextBox.Text = "")
                        MsgBox("Error al asignar el GUID al equipo, el nombre del equipo no puede ser vacío " & ex.Message)
                        logmessage += vbCrLf & "Error: al asignar el GUID al equipo, el nombre del equipo no puede ser vacío " & ex.Message
                        HayError = True
                        NamePanel.Visible = True
                        NamePanel.Dock = DockStyle.Fill
                        ManagedByPanel.Visible = False
                        ResumePanel.Visible = False
                        NextButton.Enabled = False
                        BackButton.Enabled = False
                    Catch ex As Exception When (GUIDTextBox.Text = "")
                        MsgBox("Error al asignar el GUID al equipo, el GUID del equipo no puede ser vacío " & ex.Message)
                        logmessage += vbCrLf & "Error: al asignar el GUID al equipo, el GUID del equipo no puede ser vacío " & ex.Message
                        HayError = True
                        ' A GUID failure also lands on the managed-by panel, where the checkbox
                        ' and GUID box live.
                        NamePanel.Dock = DockStyle.None
                        ResumePanel.Dock = DockStyle.None
                        ResumePanel.Visible = False
                        NextButton.Text = "Siguiente >"
                        ManagedByPanel.Dock = DockStyle.Fill
                        ManagedByPanel.Visible = True
                        NamePanel.Visible = False
                        BackButton.Enabled = True
                    Catch ex As Exception
                        MsgBox("Error al asignar el GUID al equipo " & ex.Message)
                        logmessage += vbCrLf & "Error: al asignar el GUID al equipo " & ex.Message
                        HayError = True
                        NamePanel.Dock = DockStyle.None
                        ResumePanel.Dock = DockStyle.None
                        ResumePanel.Visible = False
                        NextButton.Text = "Siguiente >"
                        ManagedByPanel.Dock = DockStyle.Fill
                        ManagedByPanel.Visible = True
                        NamePanel.Visible = False
                        BackButton.Enabled = True
                    End Try
                    logmessage += vbCrLf & "GUID del equipo" & GUIDTextBox.Text
                End If
                ' The log is written only when the account exists; the missing-account path below
                ' writes nothing.
                GenericClass.Log(My.Application.Info.DirectoryPath + "\Log", logmessage, False, MessageBoxIcon.Asterisk)
                Return True
            End If
            ' Reached only when the account is not found after creation.
            MsgBox("Error al crear al equipo.")
            Return False
        Catch ex As Exception
            ' An exception outside the inner handlers is logged, and the End that follows
            ' terminates the whole application, not just this form.
            GenericClass.Log(My.Application.Info.DirectoryPath + "\Log", String.Format("Error  – ‘{0}’", ex.Message), False, MessageBoxIcon.Asterisk)
            End
        End Try
    End Function

End Class
