' Drives a three-step wizard that creates a computer account in Active Directory. The Next and
' Back buttons move between the name, managed-by and summary panels by swapping which one is
' visible and docked to fill, and each handler works out the current step from which panel is
' visible. On the last step crearequipo creates the account in DN_OU and enables it, optionally
' grants rights to the chosen object and sets netbootGUID, appending each step to a text that is
' written to the log. The HayError field links the two: crearequipo sets it, and NextButton_Click
' closes the form only while it is false.
Imports System.Text
Imports System.DirectoryServices
Imports System.DirectoryServices.ActiveDirectory
Imports System.Security.AccessControl

Public Class NuevoEquipo
    ''' <summary>
    ''' Logon name of the object that receives rights on the new computer; set by loadObjectAdmin or
    ''' by the picker in ChangeButton_Click and passed to RightsComputer.
    ''' </summary>
    Public administrador As String
    Dim bool As Boolean = False
    ''' <summary>
    ''' True after any failure in crearequipo; reset at the start of each attempt and read by
    ''' NextButton_Click to decide whether to close.
    ''' </summary>
    Dim HayError As Boolean = False
    ''' <summary>
    ''' Distinguished name of the container where the account is created; OULabel is filled from it
    ''' only on load, so it has to be set before the form is shown.
    ''' </summary>
    Property DN_OU As String
    Property MailBoxStore As String
    ''' <summary>
    ''' An empty argument is ignored, so a previous value of administrador is kept rather than
    ''' cleared.
    ''' </summary>
    Friend Sub loadObjectAdmin(ByVal user As String)
        If user <> "" Then administrador = user
    End Sub


    ''' <summary>
    ''' Runs on every close path (Cancel, the successful finish and the window's own close box), so
    ''' Arbol.PropertiesClosed is called however the wizard ends.
    ''' </summary>
    Private Sub NuevoEquipo_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Arbol.PropertiesClosed()
    End Sub
    ''' <summary>
    ''' Puts the wizard on its first step: only the name panel shows, and both buttons stay disabled
    ''' until NameTextBox gets text.
    ''' </summary>
    Private Sub LoadNuevoUsuario(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        NextButton.Text = "Siguiente>"

        NamePanel.Visible = True
        NamePanel.Dock = DockStyle.Fill

        ManagedByPanel.Visible = False
        ResumePanel.Visible = False

        NextButton.Enabled = False
        BackButton.Enabled = False

        OULabel.Text = DN_OU
        ' This placeholder text also works as a flag: crearequipo skips the rights grant while the
        ' box still holds this exact placeholder.
        If UserMTextBox.Text = "" Then UserMTextBox.Text = "Default: Domain Admins"

    End Sub

    Private Sub NextButton_Click(sender As System.Object, e As System.EventArgs) Handles NextButton.Click

        ' The visible panel is the only record of the current step, so exactly one of the three
        ' branches runs per click.
        If NamePanel.Visible = True Then

            Dim nombre As String = NameTextBox.Text

            ' Or, unlike OrElse, evaluates all three lookups even when an earlier one already
            ' found the name; a name held by a user or group is refused as well as one held by a
            ' computer.
            If GenericClass.ComputerExists(nombre) Or UserClass.UserNameExists(nombre) Or groupClass.GroupExists(nombre) = True Then
                MsgBox("El nombre de equipo ya existe en el dominio." & vbCrLf &
                       "Elija otro e intentelo de nuevo.", MsgBoxStyle.Exclamation, "Nuevo usuario")
            ElseIf checkRejexCName(nombre) = False Then
                MsgBox("El nombre de equipo no tiene el formato adecuado, solo se pueden utilizar letras, números o el símbolo -" & vbCrLf &
                      "Elija otro e intentelo de nuevo.", MsgBoxStyle.Exclamation, "Nuevo usuario")
            Else

                ' Only after both checks pass does the wizard move on; after either message the
                ' user stays on the name step.
                NamePanel.Dock = DockStyle.None
                ManagedByPanel.Dock = DockStyle.Fill

                ManagedByPanel.Visible = True
                NamePanel.Visible = False

                BackButton.Enabled = True
            End If


        ElseIf ManagedByPanel.Visible = True Then
            ' Making ResumePanel visible fires ResumePanel_VisibleChanged, which rebuilds the
            ' summary text.
            ResumePanel.Dock = DockStyle.Fill
            ManagedByPanel.Dock = DockStyle.None

            ResumePanel.Visible = True
            ManagedByPanel.Visible = False

            NextButton.Text = "Finalizar"

        ElseIf ResumePanel.Visible = True Then

            ' The Boolean returned by crearequipo is not used here; HayError alone decides whether
            ' the form closes, so on failure the form stays open on whatever panel the error
            ' handler left visible.
            Me.Cursor = Cursors.WaitCursor 'Diseñador
            crearequipo()
            Me.Cursor = Cursors.Default 'Diseñador
            If HayError = False Then
                Close()
            End If
        End If

    End Sub

    Private Sub BackButton_Click(sender As System.Object, e As System.EventArgs) Handles BackButton.Click

        If ManagedByPanel.Visible = True Then

            NamePanel.Dock = DockStyle.Fill
            ManagedByPanel.Dock = DockStyle.None


            NamePanel.Visible = True
            ManagedByPanel.Visible = False
            ' Next is re-enabled from the name text alone, since the GUID checks on the managed-by
            ' step may have disabled it.
            NextButton.Enabled = NameTextBox.Text <> ""


        ElseIf ResumePanel.Visible = True Then
            ' Restores the button label that the summary step replaced with "Finalizar".
            NextButton.Text = "Siguiente >"
            ResumePanel.Dock = DockStyle.None
            ManagedByPanel.Dock = DockStyle.Fill

            ResumePanel.Visible = False
            ManagedByPanel.Visible = True


        End If
    End Sub

    Private Sub CancelButton_Click(sender As System.Object, e As System.EventArgs) Handles CancelButton.Click
        Close()
    End Sub

    Private Sub NameTextBox_TextChanged(sender As System.Object, e As System.EventArgs) Handles NameTextBox.TextChanged

        ' An empty name leaves Next disabled, so the name step cannot be passed with an empty box.
        If NameTextBox.Text <> "" Then
            NextButton.Enabled = True
        Else
            NextButton.Enabled = False
        End If
    End Sub

    Private Sub ChangeButton_Click(sender As System.Object, e As System.EventArgs) Handles ChangeButton.Click


        ' Restricts the picker to users and groups before showing it modally; an empty logU
        ' afterwards is treated as no selection and leaves administrador unchanged.
        Añadir.Solo("usergroup")

        Añadir.ShowDialog()
        If Añadir.logU <> "" Then
            administrador = Añadir.logU
            UserMTextBox.ReadOnly = False
            ' The name is first resolved as a user; an empty result is taken to mean a group, and
            ' the group lookup fills the box instead. Replacing the placeholder text here is what
            ' later makes crearequipo grant rights.
            UserMTextBox.Text = UserClass.GetUserPropertyRefresh(administrador, "canonicalName")
            If UserMTextBox.Text = "" Then
                UserMTextBox.Text = groupClass.GetGroupPropertyRefresh(administrador, "canonicalName")
            End If
            UserMTextBox.ReadOnly = True
        End If
    End Sub

    Private Sub ResumePanel_VisibleChanged(sender As System.Object, e As System.EventArgs) Handles ResumePanel.VisibleChanged
        ' Rebuilt each time the panel becomes visible, so going Back and changing the name or GUID
        ' is reflected; hiding the panel does nothing.
        If ResumePanel.Visible Then


            Dim Full As String = ""
            Dim GUID As String = ""
            Dim [resume] As String

            Full = Me.NameTextBox.Text
            GUID = Me.GuidTextBox.Text


            ' The GUID line depends only on GuidTextBox having text, not on ManagedByCheckBox.
            If GUID <> "" Then
                [resume] = ("Full name: " & Full & vbCrLf & "Este es un PC administrado: " & vbCrLf & "GUID:{" & GUID & "}")
            Else
                [resume] = ("Full name: " & Full)
            End If


            Me.ResumeTextBox.Text = [resume]

        End If
    End Sub

    Private Sub ManagedByCheckBox_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles ManagedByCheckBox.CheckedChanged
        ' Re-runs the same 32-hex-digit check as GuidTextBox_TextChanged, because text typed
        ' earlier is not re-validated when the box is enabled again; unchecking enables Next
        ' unconditionally because crearequipo then skips the GUID.
        If ManagedByCheckBox.Checked Then
            GuidTextBox.Enabled = True

            Dim IsValid As Boolean
            IsValid = System.Text.RegularExpressions.Regex.IsMatch(GuidTextBox.Text, "\A\b[0-9a-fA-F]+\b\Z")
            If GuidTextBox.Text.Length = 32 And IsValid = True Then
                NextButton.Enabled = True
            Else
                NextButton.Enabled = False
            End If


        Else
            GuidTextBox.Enabled = False
            NextButton.Enabled = True

        End If

    End Sub

    ''' <summary>
    ''' Performs the directory changes in order: create, verify existence, enable, grant rights, set
    ''' GUID, then log. VB evaluates the When filters top to bottom, so an empty name gets the
    ''' name-specific message even if DN_OU is also empty. Each failure sets HayError and moves the
    ''' wizard to the panel holding the blamed input, and execution continues with the next step.
    ''' </summary>
    Function crearequipo() As Boolean

        Try

            HayError = False
            ' s collects a readable account of every step and error; it is written to the log only
            ' when the account is found to exist.
            Dim s As String = "-------Crear Equipo-------" & vbCrLf & "Datos del Equipo"
            s &= (vbCrLf + "Nombre del equipo:" & NameTextBox.Text)
            s &= (vbCrLf + "Se crea el equipo...")

            Try
                GenericClass.CreateComputer(NameTextBox.Text, DN_OU) 'Peligro
            Catch ex As Exception When NameTextBox.Text = ""
                MsgBox("Error al crear un nuevo equipo, el nombre del equipo no puede ser vacío " & ex.Message)
                s &= (vbCrLf + "Error: al crear un nuevo equipo, el nombre del equipo no puede ser vacío " & ex.Message)
                HayError = True
                NamePanel.Visible = True
                NamePanel.Dock = DockStyle.Fill
                ManagedByPanel.Visible = False
                ResumePanel.Visible = False

                NextButton.Enabled = False
                BackButton.Enabled = False
            Catch ex As Exception When DN_OU = ""
                MsgBox("Error al crear un nuevo equipo, la dirección en la que crear el equipo no puede ser vacío " & ex.Message)
                s &= (vbCrLf + "Error: al crear un nuevo equipo, la dirección en la que crear el equipo no puede ser vacío " & ex.Message)
                HayError = True
                NamePanel.Visible = True
                NamePanel.Dock = DockStyle.Fill
                ManagedByPanel.Visible = False
                ResumePanel.Visible = False

                NextButton.Enabled = False
                BackButton.Enabled = False
            Catch ex As Exception
                MsgBox("Error al crear un nuevo equipo " & ex.Message)
                s &= (vbCrLf + "Error: al crear un nuevo equipo " & ex.Message)
                HayError = True
                NamePanel.Visible = True
                NamePanel.Dock = DockStyle.Fill
                ManagedByPanel.Visible = False
                ResumePanel.Visible = False

                NextButton.Enabled = False
                BackButton.Enabled = False
            End Try


            ' Existence is checked again rather than relying on the create call, so a creation
            ' that left no account ends in the plain message and False, with no log entry.
            If GenericClass.ComputerExists(NameTextBox.Text) = True Then
                ' Computer accounts are addressed by their sAMAccountName, which ends in "$", e.g.
                ' "PC-01$".
                GenericClass.EnableAccount(NameTextBox.Text & "$") 'Peligro
                s &= (vbCrLf + "Equipo creado")


                ' An administrador set only through loadObjectAdmin does not trigger a grant while
                ' the placeholder is still shown.
                If UserMTextBox.Text <> "Default: Domain Admins" Then

                    Try
                        GenericClass.RightsComputer(NameTextBox.Text & "$", administrador) 'Peligro

                    Catch ex As Exception When NameTextBox.Text = ""
                        MsgBox("Error al conceder permisos de administrador sobre el equipo a un objeto, el nombre del equipo no puede ser vacío " & ex.Message)
                        s &= (vbCrLf + "Error: al conceder permisos de administrador sobre el equipo a un objeto, el nombre del equipo no puede ser vacío " & ex.Message)
                        HayError = True
                        NamePanel.Visible = True
                        NamePanel.Dock = DockStyle.Fill
                        ManagedByPanel.Visible = False
                        ResumePanel.Visible = False

                        NextButton.Enabled = False
                        BackButton.Enabled = False

                    Catch ex As Exception When administrador = ""
                        MsgBox("Error al conceder permisos de administrador sobre el equipo a un objeto, el objeto al que conceder permisos de administración sobre el equipo no puede ser vacío " & ex.Message)
                        s &= (vbCrLf + "Error: al conceder permisos de administrador sobre el equipo a un objeto, el objeto al que conceder permisos de administración sobre el equipo no puede ser vacío " & ex.Message)
                        HayError = True


                        ' An empty administrador is blamed on the managed-by step, so the user is
                        ' sent there to pick an object rather than back to the name step.
                        NamePanel.Dock = DockStyle.None
                        ManagedByPanel.Dock = DockStyle.Fill

                        ManagedByPanel.Visible = True
                        NamePanel.Visible = False

                        BackButton.Enabled = True

                    Catch ex As Exception
                        MsgBox("Error al conceder permisos de administrador sobre el equipo a un objeto " & ex.Message)
                        s &= (vbCrLf + "Error: al conceder permisos de administrador sobre el equipo a un objeto " & ex.Message)
                        HayError = True

                        NamePanel.Dock = DockStyle.None
                        ManagedByPanel.Dock = DockStyle.Fill

                        ManagedByPanel.Visible = True
                        NamePanel.Visible = False

                        BackButton.Enabled = True
                    End Try

                    s &= (vbCrLf + "Administrador del equipo" & administrador)

                End If

                ' The GUID is written only when the box is checked; the validated GuidTextBox
                ' value, 32 hex digits, is passed as text.
                If ManagedByCheckBox.Checked Then
                    Try
                        GenericClass.SetComputerPropertyHex(NameTextBox.Text & "$", "netbootGUID", GuidTextBox.Text)

                    Catch ex As Exception When NameTextBox.Text = ""
                        MsgBox("Error al asignar el GUID al equipo, el nombre del equipo no puede ser vacío " & ex.Message)
                        s &= (vbCrLf + "Error: al asignar el GUID al equipo, el nombre del equipo no puede ser vacío " & ex.Message)
                        HayError = True
                        NamePanel.Visible = True
                        NamePanel.Dock = DockStyle.Fill
                        ManagedByPanel.Visible = False
                        ResumePanel.Visible = False
                        NextButton.Enabled = False
                        BackButton.Enabled = False
                    Catch ex As Exception When GuidTextBox.Text = ""
                        MsgBox("Error al asignar el GUID al equipo, el GUID del equipo no puede ser vacío " & ex.Message)
                        s &= (vbCrLf + "Error: al asignar el GUID al equipo, el GUID del equipo no puede ser vacío " & ex.Message)
                        HayError = True

                        NamePanel.Dock = DockStyle.None
                        ManagedByPanel.Dock = DockStyle.Fill

                        ManagedByPanel.Visible = True
                        NamePanel.Visible = False

                        BackButton.Enabled = True

                    Catch ex As Exception

                        MsgBox("Error al asignar el GUID al equipo " & ex.Message)
                        s &= (vbCrLf + "Error: al asignar el GUID al equipo " & ex.Message)
                        HayError = True
                        NamePanel.Dock = DockStyle.None
                        ManagedByPanel.Dock = DockStyle.Fill

                        ManagedByPanel.Visible = True
                        NamePanel.Visible = False

                        BackButton.Enabled = True

                    End Try
                    s &= (vbCrLf + "GUID del equipo" & GuidTextBox.Text)
                End If

                ' The log file is the Log entry under the application directory. This point is
                ' reached even when the rights or GUID step failed, so those errors are logged
                ' too, and True here only means the account exists while HayError may still be
                ' set.
                GenericClass.Log(My.Application.Info.DirectoryPath + "\Log", s, False, MessageBoxIcon.Information)
                Return True
            Else
                MsgBox("Error al crear al equipo.")
                Return False
            End If
        Catch ex As Exception
            ' Any exception the inner handlers do not catch is logged here, and the method then
            ' reports failure and returns False, leaving the form open.
            HayError = True
            MsgBox("Error al crear un nuevo equipo " & ex.Message)
            ' This handler logs only the exception message; the step text gathered in s is not
            ' written on this path.
            GenericClass.Log(My.Application.Info.DirectoryPath + "\Log", String.Format("Error  – ‘{0}’", ex.Message), False, MessageBoxIcon.Information)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Next is enabled only for exactly 32 characters matching a run of hexadecimal digits, i.e. a
    ''' GUID written without braces or hyphens; "{...}" or hyphenated forms are refused.
    ''' </summary>
    Private Sub GuidTextBox_TextChanged(sender As System.Object, e As System.EventArgs) Handles GuidTextBox.TextChanged

        Dim IsValid As Boolean
        IsValid = System.Text.RegularExpressions.Regex.IsMatch(GuidTextBox.Text, "\A\b[0-9a-fA-F]+\b\Z")
        If GuidTextBox.Text.Length = 32 And IsValid = True Then
            NextButton.Enabled = True
        Else
            NextButton.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Accepts one or more ASCII letters, digits or hyphens and nothing else: "PC-01" passes, while
    ''' "PC_01", "PC 01" and the empty string fail.
    ''' </summary>
    Private Function checkRejexCName(ByVal strFindin As String) As Boolean
        Dim sPattern As String = "^([0-9a-zA-Z]|-)+$"
        Dim r As New System.Text.RegularExpressions.Regex(sPattern)
        If r.IsMatch(strFindin) Then
            Return True
        Else
            Return False
        End If
    End Function

End Class
