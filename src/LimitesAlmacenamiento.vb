''' <summary>
''' A Windows Forms dialog that edits a user's mailbox storage limits: whether the mailbox database
''' defaults apply, and three optional KB thresholds for a warning, for blocking sending, and for
''' blocking both sending and receiving. LoadUser must be called with the account name before the
''' form loads. Load then reads the current values through UserClass, fills the check boxes and text
''' boxes, and records what it read in the change-tracking flags. The click handlers update those
''' flags and enable Accept, while primero stops handlers from reacting during Load.
''' AcceptButton_Click turns the flags into MailClass writes keyed by the distinguished name, or
''' into UserClass property clears keyed by the account name, and logs the outcome.
''' </summary>
Public Class LimitesAlmacenamiento
    ''' <summary>
    ''' Account name set by LoadUser; every UserClass read and clear uses it.
    ''' </summary>
    Dim Usuario As String
    ''' <summary>
    ''' Stays True for all of Load, so handlers ignore events raised by code filling the controls.
    ''' Setting a TextBox's Text raises TextChanged, for example.
    ''' </summary>
    Dim primero As Boolean
    ''' <summary>
    ''' Distinguished name read in Load and passed to every MailClass setter. It stays unset if that
    ''' read fails.
    ''' </summary>
    Dim UDN As String

    'Control de cambios
    Dim defaultLimits As Boolean = False
    ''' <summary>
    ''' True means Accept writes the matching text box value. False means Accept clears the
    ''' property, unless the matching NoLeido flag is set.
    ''' </summary>
    Dim deniedSendLimit As Boolean = False
    Dim deniedSendRecieveLimit As Boolean = False
    Dim warningIssue As Boolean = False
    ''' <summary>
    ''' A NoLeido flag is True when reading that limit failed in Load. Accept then leaves the
    ''' property untouched, so an unknown value is not cleared. Clicking the matching check box
    ''' resets it.
    ''' </summary>
    Dim warningIssueNoLeido As Boolean = False
    Dim deniedSendLimitNoLeido As Boolean = False
    Dim deniedSendRecieveLimitNoLeido As Boolean = False

    ''' <summary>
    ''' Must run before the form loads, because Load reads Usuario.
    ''' </summary>
    Friend Sub LoadUser(ByVal User As String)
        Usuario = User
    End Sub

    Private Sub LimitesAlmacenamiento_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        'Limites almacén
        Dim todoCorrecto As Boolean = False
        primero = True
        Dim logString As String
        Try
            UDN = UserClass.GetUserProperty(Usuario, "distinguishedName")
        Catch ex As Exception
            MsgBox("Error al obtener el dato que establece la dirección del usuario " & ex.Message)
            logString &= vbNewLine & "Error al obtener el dato que establece la dirección del usuario " & Usuario & ex.Message
            todoCorrecto = True
        End Try

        'Obtiene si el usuario utiliza los limites por defecto para el buzón
        Try
            DefaultLimitsCheckBox.Checked = UserClass.GetUserPropertyBool(Usuario, "mDBUseDefaults")
        Catch ex As Exception
            MsgBox("Error al obtener el dato que establece si los límites para el buzón de correo utilizados son los establecidos por defecto para el usuario " & ex.Message)
            logString &= vbNewLine & "Error al obtener el dato que establece si los límites para el buzón de correo utilizados son los establecidos por defecto para el usuario " & Usuario & ex.Message
            todoCorrecto = True
        End Try

        ' Each text box starts disabled. Below, it is enabled only for a limit found to be
        ' nonzero.
        WarningIssueTextBox.Enabled = False
        DeniedSendLimitTextBox.Enabled = False
        DeniedSendRecieveLimitTextBox.Enabled = False

        ' When defaults are in use, the three limits are not read at all. Their flags and NoLeido
        ' flags keep their False initial values.
        If (DefaultLimitsCheckBox.Checked) Then
            WarningIssueCheckBox.Enabled = False
            DeniedSendLimitCheckBox.Enabled = False
            DeniedSendReciveLimitCheckBox.Enabled = False
        Else
            'Obtiene el listado de la propiedades señal de aviso a los KB
            Try
                ' A stored 0 counts as no limit: the box stays unchecked and the flag False, so
                ' Accept would clear it. A stored 51200 checks the box, shows "51200" and sets
                ' warningIssue. The property is read twice, once for the test and once for the
                ' text.
                If Not UserClass.GetUserPropertyInteger(Usuario, "mDBStorageQuota") = 0 Then
                    WarningIssueCheckBox.Enabled = True
                    WarningIssueTextBox.Enabled = True
                    WarningIssueCheckBox.Checked = True
                    WarningIssueTextBox.Text = UserClass.GetUserPropertyInteger(Usuario, "mDBStorageQuota").ToString
                    warningIssue = True
                End If
            Catch ex As Exception
                ' Marks the warning limit as unread, so Accept will not clear a property whose
                ' current value is unknown.
                warningIssueNoLeido = True
                MsgBox("Error al obtener el dato que establece el límite para el buzón de correo en el que salta la alarma por excesiva carga para el usuario " & ex.Message)
                logString &= vbNewLine & "Error al obtener el dato que establece el límite para el buzón de correo en el que salta la alarma por excesiva carga para el usuario " & Usuario & ex.Message
                todoCorrecto = True
            End Try

            'Obtiene el límite de KB a partir del cual se prohibe el envío
            Try
                If Not UserClass.GetUserPropertyInteger(Usuario, "mDBOverQuotaLimit") = 0 Then
                    DeniedSendLimitCheckBox.Enabled = True
                    DeniedSendLimitTextBox.Enabled = True
                    DeniedSendLimitCheckBox.Checked = True
                    DeniedSendLimitTextBox.Text = UserClass.GetUserPropertyInteger(Usuario, "mDBOverQuotaLimit").ToString
                    deniedSendLimit = True
                End If
            Catch ex As Exception
                deniedSendLimitNoLeido = True
                MsgBox("Error al obtener el dato que establece el límite para el buzón de correo en el que se prohibe el envío por excesiva carga para el usuario " & ex.Message)
                logString &= vbNewLine & "Error al obtener el dato que establece el límite para el buzón de correo en el que se prohibe el envío por excesiva carga para el usuario " & Usuario & ex.Message
                todoCorrecto = True
            End Try

            'Obtiene el límite de KB a partir del cual se prohibe el envío y la recepción
            Try
                If Not UserClass.GetUserPropertyInteger(Usuario, "mDBOverHardQuotaLimit") = 0 Then
                    DeniedSendRecieveLimitTextBox.Enabled = True
                    DeniedSendReciveLimitCheckBox.Enabled = True
                    DeniedSendRecieveLimitTextBox.Text = UserClass.GetUserPropertyInteger(Usuario, "mDBOverHardQuotaLimit").ToString
                    DeniedSendReciveLimitCheckBox.Checked = True
                    deniedSendRecieveLimit = True
                End If
            Catch ex As Exception
                deniedSendRecieveLimitNoLeido = True
                MsgBox("Error al obtener el dato que establece el límite para el buzón de correo en el que se prohibe el envío y recepción por excesiva carga para el usuario " & ex.Message)
                logString &= vbNewLine & "Error al obtener el dato que establece el límite para el buzón de correo en el que se prohibe el envío y recepción por excesiva carga para el usuario " & Usuario & ex.Message
                todoCorrecto = True
            End Try
        End If

        If todoCorrecto = True Then
            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", logString, False, MessageBoxIcon.Asterisk)
        End If

        ' From here on, handlers react to the user. Accept starts disabled, so it can only be
        ' pressed after a change.
        primero = False
        AcceptButton.Enabled = False
        CancelButton.Enabled = True
    End Sub

    ''' <summary>
    ''' Checking clears and disables all three limit controls. Setting Checked in code does not
    ''' raise Click, so the three limit flags keep their values until Accept resets them. Unchecking
    ''' only re-enables the three check boxes; they stay unchecked and their text boxes empty.
    ''' </summary>
    Private Sub DefaultLimitsCheckBox_Click(sender As System.Object, e As System.EventArgs) Handles DefaultLimitsCheckBox.Click
        If Not primero Then
            If DefaultLimitsCheckBox.Checked Then
                WarningIssueTextBox.Enabled = False
                WarningIssueTextBox.Text = ""
                DeniedSendLimitTextBox.Enabled = False
                DeniedSendLimitTextBox.Text = ""
                DeniedSendRecieveLimitTextBox.Enabled = False
                DeniedSendRecieveLimitTextBox.Text = ""

                WarningIssueCheckBox.Enabled = False
                WarningIssueCheckBox.Checked = False
                DeniedSendLimitCheckBox.Enabled = False
                DeniedSendLimitCheckBox.Checked = False
                DeniedSendReciveLimitCheckBox.Enabled = False
                DeniedSendReciveLimitCheckBox.Checked = False
            Else
                WarningIssueCheckBox.Enabled = True
                DeniedSendLimitCheckBox.Enabled = True
                DeniedSendReciveLimitCheckBox.Enabled = True
            End If
            AcceptButton.Enabled = True
            defaultLimits = True
        End If
    End Sub

    ''' <summary>
    ''' Any click resets deniedSendLimitNoLeido, because the user has now stated what they want.
    ''' Unchecking empties the text and clears the flag, so Accept will clear mDBOverQuotaLimit.
    ''' </summary>
    Private Sub DeniedSendLimitCheckBox_Click(sender As System.Object, e As System.EventArgs) Handles DeniedSendLimitCheckBox.Click
        If Not primero Then
            deniedSendLimitNoLeido = False
            If DeniedSendLimitCheckBox.Checked Then
                DeniedSendLimitTextBox.Enabled = True
                AcceptButton.Enabled = True
                deniedSendLimit = True

            Else
                DeniedSendLimitTextBox.Enabled = False
                DeniedSendLimitTextBox.Text = ""
                AcceptButton.Enabled = True
                deniedSendLimit = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as the send limit: a click resets the unread mark. Unchecking makes Accept
    ''' clear mDBOverHardQuotaLimit.
    ''' </summary>
    Private Sub DeniedSendReciveLimitCheckBox_Click(sender As System.Object, e As System.EventArgs) Handles DeniedSendReciveLimitCheckBox.Click
        If Not primero Then
            deniedSendRecieveLimitNoLeido = False
            If DeniedSendReciveLimitCheckBox.Checked Then
                DeniedSendRecieveLimitTextBox.Enabled = True
                AcceptButton.Enabled = True
                deniedSendRecieveLimit = True
            Else
                DeniedSendRecieveLimitTextBox.Enabled = False
                DeniedSendRecieveLimitTextBox.Text = ""
                deniedSendRecieveLimit = False
                AcceptButton.Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same pattern for the warning limit. Unchecking makes Accept clear mDBStorageQuota.
    ''' </summary>
    Private Sub WarningIssueCheckBox_Click(sender As System.Object, e As System.EventArgs) Handles WarningIssueCheckBox.Click
        If Not primero Then
            warningIssueNoLeido = False
            If WarningIssueCheckBox.Checked Then
                WarningIssueTextBox.Enabled = True
                AcceptButton.Enabled = True
                warningIssue = True
            Else
                warningIssue = False
                WarningIssueTextBox.Enabled = False
                WarningIssueTextBox.Text = ""
                AcceptButton.Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only enables Accept. Typing in the box raises TextChanged, which also enables it.
    ''' </summary>
    Private Sub WarningIssueTextBox_Click(sender As System.Object, e As System.EventArgs) Handles WarningIssueTextBox.Click
        If Not primero Then
            AcceptButton.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Accepts digits and control characters such as Backspace. Any other key is discarded by
    ''' setting Handled.
    ''' </summary>
    Private Sub WarningIssueTextBox_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles WarningIssueTextBox.KeyPress
        If Not (Char.IsNumber(e.KeyChar) Or Char.IsControl(e.KeyChar)) Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Enables Accept on every click, including during Load, since there is no primero check here.
    ''' </summary>
    Private Sub DeniedSendLimitTextBox_Click(sender As System.Object, e As System.EventArgs) Handles DeniedSendLimitTextBox.Click
        AcceptButton.Enabled = True
    End Sub

    Private Sub DeniedSendLimitTextBox_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles DeniedSendLimitTextBox.KeyPress
        If Not (Char.IsNumber(e.KeyChar) Or Char.IsControl(e.KeyChar)) Then
            e.Handled = True
        End If
    End Sub

    Private Sub DeniedSendRecieveLimitTextBox_Click(sender As System.Object, e As System.EventArgs) Handles DeniedSendRecieveLimitTextBox.Click
        AcceptButton.Enabled = True
    End Sub

    Private Sub DeniedSendRecieveLimitTextBox_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles DeniedSendRecieveLimitTextBox.KeyPress
        If Not (Char.IsNumber(e.KeyChar) Or Char.IsControl(e.KeyChar)) Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Closes without writing anything; nothing in this form has been saved at this point.
    ''' </summary>
    Private Sub CancelButton_Click(sender As System.Object, e As System.EventArgs) Handles CancelButton.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Any exception outside the inner Try blocks, including one from ClearUserProperty, lands in
    ''' the outer Catch, which logs and shows it and leaves the dialog open.
    ''' </summary>
    Private Sub AcceptButton_Click(sender As System.Object, e As System.EventArgs) Handles AcceptButton.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            ' Set True when a write fails or a required value is missing. The dialog then stays
            ' open, but the remaining steps still run and the log is still written.
            Dim todoCorrecto As Boolean = False
            Dim logString As String = "-------Límites Almacenamiento-------" & vbNewLine & "Dentro de Propiedades Usuario"
            logString &= vbNewLine & "Dueño del buzón:" & Usuario

            'Establece si el usuario puede utilizar los límites por defecto del buzón
            If defaultLimits Then
                If (DefaultLimitsCheckBox.Checked) Then
                    logString &= vbNewLine & "Establecer límites por defecto" & Usuario
                    Try
                        MailClass.SetUseMDBDefaults((UDN), True)
                    Catch ex As Exception
                        MsgBox("Error al establecer los límites del buzón como los límites por defecto " & ex.Message)
                        logString &= vbNewLine & "Error: al establecer los límites del buzón como los límites por defecto " & ex.Message
                        todoCorrecto = True
                    End Try
                    ' Resetting all six flags sends each of the three blocks below to its
                    ' ClearUserProperty branch. Choosing defaults therefore also removes the three
                    ' per-mailbox limits.
                    deniedSendLimit = False
                    warningIssue = False
                    warningIssueNoLeido = False
                    deniedSendRecieveLimit = False
                    deniedSendLimitNoLeido = False
                    deniedSendRecieveLimitNoLeido = False
                Else
                    logString &= vbNewLine & "Quitar límites por defecto" & Usuario
                    Try
                        MailClass.SetUseMDBDefaults((UDN), False)
                    Catch ex As Exception
                        MsgBox("Error al establecer los límites del buzón como los límites por defecto " & ex.Message)
                        logString &= vbNewLine & "Error: al establecer los límites del buzón como los límites por defecto " & ex.Message
                        todoCorrecto = True
                    End Try
                End If
            End If

            ' Three outcomes per limit. If the flag is True, the text value is written. If the
            ' flag is False and the value was read in Load, the property is cleared. If the flag
            ' is False and the read failed, nothing is touched.
            If warningIssue Then
                ' An empty box counts as a missing value: a prompt is shown, nothing is written,
                ' and the dialog stays open.
                If WarningIssueTextBox.Text = "" Then
                    MsgBox("Establece el tamaño en KB a partir del cual sonará la alarma")
                    todoCorrecto = True
                Else
                    logString &= vbNewLine & "límite de KB que una vez superado provocara que suene la alarma" & WarningIssueTextBox.Text
                    Try
                        ' A digits-only value above Integer.MaxValue makes CInt throw
                        ' OverflowException. The inner Catch handles it like a failed write.
                        MailClass.SetWarningLimit(UDN, CInt(WarningIssueTextBox.Text))
                    Catch ex As Exception
                        MsgBox("Error al establecer el valor de almacenamiento del buzón que una vez sobrepasado hace saltar un aviso " & ex.Message)
                        logString &= vbNewLine & "Error: al establecer el valor de almacenamiento del buzón que una vez sobrepasado hace saltar un aviso " & ex.Message
                        todoCorrecto = True
                    End Try

                End If
            ElseIf Not warningIssueNoLeido Then
                ' This clear is outside the inner Try blocks. If it fails, the remaining limits
                ' are skipped and the main log entry is not written.
                UserClass.ClearUserProperty(Usuario, "mDBStorageQuota")
            End If

            ' Same three-way rule as the warning limit, applied to the send limit.
            If deniedSendLimit Then
                If DeniedSendLimitTextBox.Text = "" Then
                    MsgBox("Establece el máximo en KB para envío")
                    todoCorrecto = True
                Else
                    logString &= vbNewLine & "límite de KB para envío" & DeniedSendLimitTextBox.Text
                    Try
                        ' CInt cannot fail on format here, because the KeyPress filter admits only
                        ' digits. Overflow is still possible.
                        MailClass.SetDeniedSendLimit(UDN, CInt(DeniedSendLimitTextBox.Text))
                    Catch ex As Exception
                        MsgBox("Error al establecer el valor de almacenamiento máximo, en el envío, del buzón : " & ex.Message)
                        logString &= vbNewLine & "Error: al establecer el valor de almacenamiento máximo, en el envío, del buzón : " & ex.Message
                        todoCorrecto = True
                    End Try
                End If
            ElseIf Not deniedSendLimitNoLeido Then
                UserClass.ClearUserProperty(Usuario, "mDBOverQuotaLimit")
            End If

            ' Same three-way rule, applied to the send-and-receive limit.
            If deniedSendRecieveLimit Then
                If DeniedSendRecieveLimitTextBox.Text = "" Then
                    MsgBox("Establece el máximo en KB para envío y recepción")
                    todoCorrecto = True
                Else
                    logString &= vbNewLine & "límite de KB para envío y recepción" & DeniedSendRecieveLimitTextBox.Text
                    Try
                        MailClass.SetDeniedSendAndReceiveLimit(UDN, CInt(DeniedSendRecieveLimitTextBox.Text))
                    Catch ex As Exception
                        MsgBox("Error al establecer el valor de almacenamiento máximo, en el envío y la recepción, del buzón : " & ex.Message)
                        logString &= vbNewLine & "Error: al establecer el valor de almacenamiento máximo, en el envío y la recepción, del buzón : " & ex.Message
                        todoCorrecto = True
                    End Try
                End If
            ElseIf Not deniedSendRecieveLimitNoLeido Then
                UserClass.ClearUserProperty(Usuario, "mDBOverHardQuotaLimit")
            End If

            Me.Cursor = Cursors.Default
            ' Written on every pass that reaches here, including passes where some steps failed.
            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", logString, False, MessageBoxIcon.Asterisk)

            ' Closes only when every step succeeded. Otherwise the user can correct the values and
            ' press Accept again.
            If Not todoCorrecto Then
                Me.Close()
            End If
        Catch ex As Exception
            ' The error is logged and shown, and the dialog stays open.
            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", String.Format("Error  – ‘{0}’", ex.Message), False, MessageBoxIcon.Asterisk)
            Me.Cursor = Cursors.Default
            MsgBox("Error " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Guarded by primero because Load sets Text, and that raises this event.
    ''' </summary>
    Private Sub DeniedSendLimitTextBox_TextChanged(sender As System.Object, e As System.EventArgs) Handles DeniedSendLimitTextBox.TextChanged
        If Not primero Then
            AcceptButton.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Guarded by primero for the same reason as the other limit text boxes.
    ''' </summary>
    Private Sub DeniedSendRecieveLimitTextBox_TextChanged(sender As System.Object, e As System.EventArgs) Handles DeniedSendRecieveLimitTextBox.TextChanged
        If Not primero Then
            AcceptButton.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Guarded by primero so that filling the warning value in Load does not enable Accept.
    ''' </summary>
    Private Sub WarningIssueTextBox_TextChanged(sender As System.Object, e As System.EventArgs) Handles WarningIssueTextBox.TextChanged
        If Not primero Then
            AcceptButton.Enabled = True
        End If
    End Sub
End Class
