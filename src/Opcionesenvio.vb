''' <summary>
''' Shows and edits a mailbox owner's sending options on one dialog: which users may send on the
''' owner's behalf, where incoming mail is forwarded, and a per-message recipient limit. LoadUser
''' must set the owner before the form loads, because the Load handler reads every directory
''' attribute through the UserClass helpers. The CheckedChanged and TextChanged handlers only record
''' changes through the forwarding, recipients and UserP flags, and they are muted by primero while
''' Load fills the controls. AcceptButton_Click then writes back only the flagged sections and
''' appends every step to the Log file.
''' </summary>
Public Class OpcionesEnvio

    ''' <summary>
    ''' Usuario is the owner's logon name, passed to every read and write. NuevoUsu holds the last
    ''' name passed to LoadU and is read after the picker dialog closes.
    ''' </summary>
    Dim Usuario, NuevoUsu As String
    ''' <summary>
    ''' primero is True only while Load runs. forwarding, recipients and UserP each mark one section
    ''' for AcceptButton_Click to write. They are never cleared, so a failed accept that keeps the
    ''' form open writes those sections again on the next accept.
    ''' </summary>
    Dim primero, forwarding, recipients, UsersToRemove, UserP As Boolean
    Dim removeUsers() As String
    Dim lNewList As New List(Of String)
    ''' <summary>
    ''' The owner's distinguished name, read once at load and passed to every MailClass write.
    ''' </summary>
    Dim UsuDN As String
    ''' <summary>
    ''' Set by any failed step. At load it decides whether the log is written. On accept it decides
    ''' whether the form closes.
    ''' </summary>
    Dim HayError As Boolean = False

    ''' <summary>
    ''' Sets the owner before the form is shown, since OpcionesEnvio_Load reads Usuario.
    ''' </summary>
    Friend Sub LoadUser(ByVal User As String)
        Usuario = User
    End Sub
    ''' <summary>
    ''' Stores a chosen logon name. AddButton_Click and ModifyButton_Click read it after
    ''' Añadir.ShowDialog returns, and treat an empty value as no choice.
    ''' </summary>
    Friend Sub LoadU(ByVal User As String)
        NuevoUsu = User
    End Sub

    ''' <summary>
    ''' Each attribute is read in its own Try so one failure does not stop the rest. Each error is
    ''' shown, added to Datos and sets HayError. Datos is written to the log only when an error
    ''' occurred.
    ''' </summary>
    Private Sub OpcionesEnvio_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Datos As String

        Dim Datos2 As String
        Dim Delegado As String
        ' Setting the radio buttons, check box and text box below raises their change handlers.
        ' While primero is True those handlers do nothing, so loading enables neither Accept nor
        ' any change flag.
        primero = True
        Try

            UsuDN = UserClass.GetUserProperty(Usuario, "distinguishedName")
        Catch ex As Exception
            MsgBox("Error al obtener la dirección del usuario " & ex.Message)
            Datos = Datos & vbCr & vbLf & "Error al obtener la dirección del usuario " & Usuario & ex.Message
            HayError = True
        End Try
        UsersListView.ShowItemToolTips = True
        UsersListView.View = View.Details
        UsersListView.Clear()

        UsersListView.Columns.Add("Name", 150)
        Try
            ' publicDelegates comes back either as a single string, when there is one delegate, or
            ' as an object array, when there are several. Each value is a distinguished name that
            ' GetUserlogonN turns into the logon name shown in the list.
            If UserClass.GetUserPropertyObject(Usuario, "publicDelegates") IsNot Nothing Then
                If UserClass.isUserPropertyString(Usuario, "publicDelegates") = True Then

                    Delegado = UserClass.GetUserProperty(Usuario, "publicDelegates")
                    Datos2 = UserClass.GetUserlogonN(Delegado)
                    Dim lvitem As New ListViewItem(Datos2)
                    UsersListView.Items.Add(lvitem)

                Else
                    Dim Delegates() As Object
                    Delegates = UserClass.GetUserPropertyObject(Usuario, "publicDelegates")
                    For i As Integer = 0 To Delegates.Length - 1
                        Dim Aux As String
                        Aux = Delegates(i).ToString
                        Dim ValorDelegates() As String = Aux.Split(CChar(","))
                        Datos2 = UserClass.GetUserlogonN(Delegates(i).ToString)

                        Dim lvitem As New ListViewItem(Datos2)
                        UsersListView.Items.Add(lvitem)

                    Next
                End If
            End If
        Catch ex As Exception
            MsgBox("Error al obtener usuarios con permisos de envío como el usuario " & ex.Message)
            Datos = Datos & vbCr & vbLf & "Error al obtener usuarios con permisos de envío como el usuario " & Usuario & ex.Message
            HayError = True
        End Try
        Try
            ' A value of Nothing compares equal to "" in VB, so a missing altRecipient is treated
            ' the same as no forwarding.
            If UserClass.GetUserProperty(Usuario, "altRecipient") <> "" Then
                ForwardToRadioButton.Checked = True
                NoneRadioButton.Checked = False
                ' This local UsuDN hides the field of the same name, so the forwarding target's DN
                ' never overwrites the owner's DN used by the writes.
                Dim UsuDN As String = UserClass.GetUserProperty(Usuario, "altRecipient").ToString
                Dim Uid As String = GenericClass.GetlogonN(UsuDN)

                ForwardToTextBox.Text = Uid
                DeliverbothCheckBox.Enabled = True
                ' The attribute text is converted to Boolean implicitly, for example "True" checks
                ' the box. The next Try reads the same attribute again, even when there is no
                ' forwarding.
                If UserClass.GetUserProperty(Usuario, "DeliverAndRedirect") <> "" Then DeliverbothCheckBox.Checked = UserClass.GetUserProperty(Usuario, "DeliverAndRedirect")
            Else
                ForwardToTextBox.Text = ""
                NoneRadioButton.Checked = True
                ForwardToRadioButton.Checked = False
                DeliverbothCheckBox.Enabled = False
            End If

        Catch ex As Exception
            MsgBox("Error al obtener el usuario al que hay que redirigir el correo del usuario " & ex.Message)
            Datos = Datos & vbCr & vbLf & "Error al obtener el usuario al que hay que redirigir el correo del usuario " & Usuario & ex.Message
            HayError = True
        End Try
        Try
            If UserClass.GetUserProperty(Usuario, "DeliverAndRedirect") <> "" Then
                DeliverbothCheckBox.Checked = UserClass.GetUserProperty(Usuario, "DeliverAndRedirect")

            End If
        Catch ex As Exception
            MsgBox("Error al obtener el dato que establece si el se redirige el correo al dueño también " & ex.Message)
            Datos = Datos & vbCr & vbLf & "Error al obtener el dato que establece si el se redirige el correo al dueño también " & Usuario & ex.Message
            HayError = True
        End Try
        Try
            ' The Integer is compared with Nothing, which for Integer means 0. A stored limit of 0
            ' therefore shows as the default, with an empty, disabled text box. A limit of 50
            ' fills the box with "50".
            If UserClass.GetUserPropertyInteger(Usuario, "msExchRecipLimit") <> Nothing Then
                DefaultRecipientsRadioButton.Checked = False
                MaxRecipientsTextBox.Text = UserClass.GetUserPropertyInteger(Usuario, "msExchRecipLimit")
            Else
                DefaultRecipientsRadioButton.Checked = True
                MaxRecipientsTextBox.Text = ""
                MaxRecipientsTextBox.Enabled = False
            End If
        Catch ex As Exception
            MsgBox("Error al obtener el dato que establece el límite de destinatarios del correo del usuario " & ex.Message)
            Datos = Datos & vbCr & vbLf & "Error al obtener el dato que establece el límite de destinatarios del correo del usuario " & Usuario & ex.Message
            HayError = True
        End Try
        ' Load errors are logged only when one happened. Successful loads write nothing.
        If HayError = True Then
            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", Datos, False, MessageBoxIcon.Information)
        End If
        ' From here on the user's edits count as changes. Accept starts disabled until one of the
        ' handlers below enables it.
        primero = False
        AcceptButton.Enabled = False
    End Sub

    ''' <summary>
    ''' Choosing the default limit clears and locks the number box and marks the limit for writing,
    ''' so Accept sends the default value.
    ''' </summary>
    Private Sub DefaultRecipientsRadioButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DefaultRecipientsRadioButton.CheckedChanged
        If DefaultRecipientsRadioButton.Checked = True Then

            If primero = False Then
                MaxRecipientsTextBox.Text = ""
                MaxRecipientsTextBox.Enabled = False

                AcceptButton.Enabled = True
                cancelButton.Enabled = True
                MaxRecipientsTextBox.Enabled = False
                recipients = True
            End If
        End If
    End Sub

    Private Sub MaxRecipientsTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MaxRecipientsTextBox.KeyPress
        ' Drops any key press that is neither a numeric character nor a control key such as
        ' Backspace, so typing can only add digits.
        If Char.IsNumber(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then
            e.Handled = True
        End If
    End Sub

    Private Sub MaxRecipientsTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MaxRecipientsTextBox.TextChanged
        ' Any edit of the number after load marks the limit for writing.
        If primero = False Then
            AcceptButton.Enabled = True
            cancelButton.Enabled = True
            recipients = True
        End If
    End Sub


    ''' <summary>
    ''' This only unlocks the box. recipients becomes True once the text changes, so switching to a
    ''' custom limit without typing does not write a limit.
    ''' </summary>
    Private Sub MaxRecipientsRadioButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MaxRecipientsRadioButton.CheckedChanged
        If MaxRecipientsRadioButton.Checked = True Then

            If primero = False Then
                MaxRecipientsTextBox.Enabled = True

                AcceptButton.Enabled = True
                cancelButton.Enabled = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Clearing the target here is what makes Accept remove forwarding. The Modify button and the
    ''' deliver-both box are locked because they only matter when forwarding is on.
    ''' </summary>
    Private Sub NoneRadioButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NoneRadioButton.CheckedChanged
        If NoneRadioButton.Checked = True Then

            If primero = False Then
                ForwardToTextBox.Text = ""
                ModifyButton.Enabled = False
                AcceptButton.Enabled = True
                cancelButton.Enabled = True
                DeliverbothCheckBox.Enabled = False
                forwarding = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Unlocks Modify so a target can be picked. An empty target is rejected later, on Accept.
    ''' </summary>
    Private Sub ForwardToRadioButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ForwardToRadioButton.CheckedChanged
        If ForwardToRadioButton.Checked = True Then

            If primero = False Then
                ModifyButton.Enabled = True
                AcceptButton.Enabled = True
                cancelButton.Enabled = True
                DeliverbothCheckBox.Enabled = True
                forwarding = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Even a deliver-both change alone marks the whole forwarding section, so Accept also rewrites
    ''' the forwarding address.
    ''' </summary>
    Private Sub DeliverbothCheckBox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeliverbothCheckBox.CheckedChanged
        If primero = False Then
            AcceptButton.Enabled = True
            cancelButton.Enabled = True
            forwarding = True
        End If
    End Sub

    ''' <summary>
    ''' UserP is set before the dialog opens, so even a cancelled pick makes Accept rewrite the
    ''' delegate list. Duplicates are found by exact text match against the displayed logon names.
    ''' </summary>
    Private Sub AddButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddButton.Click

        UserP = True
        Añadir.Solo("userExch")
        Añadir.ShowDialog()

        If NuevoUsu = "" Then
            MsgBox("No se ha elegido ningún usuario")
        Else
            Dim add As Boolean = True
            For x As Integer = 0 To UsersListView.Items.Count - 1
                If UsersListView.Items(x).Text = NuevoUsu Then
                    add = False
                End If

            Next
            If add = True Then
                Dim lvitem As New ListViewItem(NuevoUsu)
                UsersListView.Items.Add(lvitem)
                AcceptButton.Enabled = True
                cancelButton.Enabled = True
            Else
                MsgBox("No se pueden repetir usuarios en la lista")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Removed entries vanish from the list view, and because UserP is set, Accept rebuilds
    ''' publicDelegates from the remaining items only.
    ''' </summary>
    Private Sub RemoveButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveButton.Click
        If UsersListView.SelectedItems.Count <> 0 Then
            Dim aux1 As Integer

            UserP = True

            ' This local removeUsers array hides the field of the same name. It holds the texts of
            ' the selected items for this click only.
            Dim selcoll As ListView.SelectedListViewItemCollection = UsersListView.SelectedItems
            aux1 = 0
            Dim removeUsers(selcoll.Count - 1) As String
            For Each item As ListViewItem In selcoll

                removeUsers(aux1) = item.Text
                lNewList.Add(item.Text)
                aux1 += 1
                item.Remove()
            Next
            If UsersToRemove = True Then
                For i As Integer = 0 To removeUsers.Count - 1
                    lNewList.Add(removeUsers(i))
                Next
            Else
                lNewList.AddRange(removeUsers)
            End If
            ' The Accept and Cancel buttons are enabled only after load has finished, in the same
            ' way as the other handlers.
            If primero <> True Then
                AcceptButton.Enabled = True
                cancelButton.Enabled = True

            End If

            UsersToRemove = True
        Else
            MsgBox("selecciona algún usuario")
        End If
    End Sub

    ''' <summary>
    ''' The picked logon name goes straight into the text box. Accept resolves it to a DN with
    ''' GetUserDN when it writes the forwarding address.
    ''' </summary>
    Private Sub ModifyButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ModifyButton.Click
        If primero = False Then
            Añadir.Solo("userExch")
            Añadir.ShowDialog()

            If NuevoUsu = "" Then
                MsgBox("No se ha seleccionado ningún usuario")
            Else
                forwarding = True

                ' GetUserProperty is called for the picked name before the text box is updated.
                Dim DN As String = UserClass.GetUserProperty(NuevoUsu, "distinguishedName")
                Dim DNSplit() As String = DN.Split(CChar(","))
                ForwardToTextBox.Text = NuevoUsu
                AcceptButton.Enabled = True
                cancelButton.Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes back only the sections whose flags were set, in a fixed order: forwarding, then
    ''' deliver-both, then recipient limit, then delegates. Each write has its own Try, so a failure
    ''' is logged and the later sections still run.
    ''' </summary>
    Private Sub AcceptButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AcceptButton.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            ' HayError is reset so only errors from this accept decide whether the form closes.
            HayError = False

            Dim Datos As String
            Datos = "-------Opciones de Envio-------" & vbCr & vbLf & "Dentro de Propiedades Usuario"
            Datos = Datos & vbCr & vbLf & "Dueño del buzón:" & Usuario
            If forwarding = True Then
                ' Passing an empty target to SetForwardingAddress removes the forwarding.
                If NoneRadioButton.Checked = True Then
                    Datos = Datos & vbCr & vbLf & "Eliminar redirección de correo"
                    Try
                        MailClass.SetForwardingAddress(UsuDN, "")
                        ForwardToTextBox.Text = ""
                    Catch ex As Exception
                        MsgBox("Error al modificar redireccion de mensajes : " & ex.Message)
                        Datos = Datos & vbCr & vbLf & "Error: al modificar redireccion de mensajes : " & ex.Message
                        HayError = True
                    End Try
                Else
                    ' Choosing Forward without picking a target only flags an error. No write
                    ' happens and the form stays open.
                    If ForwardToTextBox.Text = "" Then
                        MsgBox("No hay ningún usuario seleccionado al que redireccionar el correo")
                        HayError = True
                    Else
                        Datos = Datos & vbCr & vbLf & "Asignar dirección a la que redireccionar el correo:" & UserClass.GetUserProperty(ForwardToTextBox.Text, "distinguishedName")
                        Dim DNu As String = UserClass.GetUserDN(ForwardToTextBox.Text)
                        Try
                            MailClass.SetForwardingAddress(UsuDN, DNu)
                        Catch ex As Exception
                            MsgBox("Error al modificar redireccion de mensajes : " & ex.Message)
                            Datos = Datos & vbCr & vbLf & "Error: al modificar redireccion de mensajes : " & ex.Message
                            HayError = True
                        End Try

                    End If
                End If
                ' The deliver-both attribute is written whenever forwarding is flagged, as True or
                ' False according to the box, even when forwarding was just removed.
                If DeliverbothCheckBox.Checked = True Then
                    Datos = Datos & vbCr & vbLf & "Mensajes redireccionados los recibe el usuario también"
                    Try
                        UserClass.SetUserPropertyBoolR(Usuario, "DeliverAndRedirect", True)
                    Catch ex As Exception
                        MsgBox("Error al establecer que los mensajes redireccionados los reciba el usuario también " & ex.Message)
                        Datos = Datos & vbCr & vbLf & "Error: al establecer que los mensajes redireccionados los reciba el usuario también " & ex.Message
                        HayError = True
                    End Try

                Else
                    Datos = Datos & vbCr & vbLf & "Mensajes redireccionados no los recibe el usuario"
                    Try
                        UserClass.SetUserPropertyBoolR(Usuario, "DeliverAndRedirect", False)
                    Catch ex As Exception
                        MsgBox("Error al establecer que los mensajes redireccionados no los reciba el usuario también " & ex.Message)
                        Datos = Datos & vbCr & vbLf & "Error: al establecer que los mensajes redireccionados no los reciba el usuario también " & ex.Message
                        HayError = True
                    End Try
                End If
            End If
            If recipients = True Then
                ' The default choice sends -1 as the limit. A custom limit sends the digits typed
                ' in the box.
                If DefaultRecipientsRadioButton.Checked = True Then
                    Datos = Datos & vbCr & vbLf & "Número máximo de destinatarios por defecto"
                    Try
                        MailClass.SetReceptientLimits(UsuDN, -1)
                    Catch ex As Exception
                        MsgBox("Error al establecer el numero de destinatarios como número de destinatarios por defecto: " & ex.Message)
                        Datos = Datos & vbCr & vbLf & "Error: al establecer el numero de destinatarios como número de destinatarios por defecto: " & ex.Message
                        HayError = True
                    End Try
                Else
                    Datos = Datos & vbCr & vbLf & "Número máximo de destinatarios del mensaje:" & MaxRecipientsTextBox.Text
                    ' An empty number box blocks the write and keeps the form open.
                    If MaxRecipientsTextBox.Text = "" Then
                        MsgBox("Njo se ha establecido el número de destinatarios")
                        HayError = True
                    Else
                        Try
                            MailClass.SetReceptientLimits(UsuDN, MaxRecipientsTextBox.Text)
                        Catch ex As Exception
                            MsgBox("Error al modificar el numero de destinatarios del mensaje : " & ex.Message)
                            Datos = Datos & vbCr & vbLf & "Error: al modificar el numero de destinatarios del mensaje : " & ex.Message
                            HayError = True
                        End Try
                    End If
                End If
            End If
            ' The delegate list is replaced, not merged. The attribute is cleared, then each list
            ' entry is resolved back to its DN and inserted at its list index i, so the stored
            ' order follows the list order.
            If UserP = True Then
                UserClass.ClearUserProperty(Usuario, "publicDelegates")
                For i As Integer = 0 To UsersListView.Items.Count - 1

                    Datos = Datos & vbCr & vbLf & "Actualizar lista de usuarios con usuario:" & UsersListView.Items(i).Text
                    Try
                        UserClass.SetUserPropertyInsert(Usuario, "publicDelegates", UserClass.GetUserPropertyRefresh(UsersListView.Items(i).Text, "distinguishedName"), i)
                    Catch ex As Exception When UsersListView.Items(i).Text = ""
                        MsgBox("Error al añadir el usuario al grupo de los que es posible enviar como ellos(suplantarlos), el destinatario a añadir no puede ser vacio " & ex.Message)
                        Datos = Datos & vbCr & vbLf & "Error: al añadir el usuario al grupo de los que es posible enviar como ellos(suplantarlos), el destinatario a añadir no puede ser vacio " & ex.Message
                        HayError = True
                    Catch ex As Exception
                        MsgBox("Error al añadir el usuario al grupo de los que es posible enviar como ellos(suplantarlos) " & ex.Message)
                        Datos = Datos & vbCr & vbLf & "Error: al añadir el usuario al grupo de los que es posible enviar como ellos(suplantarlos) " & ex.Message
                        HayError = True
                    End Try
                Next
            End If
            Me.Cursor = Cursors.Default
            ' The log is written on every accept, whether or not it succeeded. The form closes
            ' only when no step set HayError.
            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", Datos, False, MessageBoxIcon.Information)
            If HayError = False Then
                Me.Close()
            End If
        Catch rror As Exception
            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", String.Format("Error  – ‘{0}’", rror.Message), False, MessageBoxIcon.Information)
            End
        End Try

    End Sub

    ''' <summary>
    ''' Closes the dialog without writing anything, so any pending flags and list edits are
    ''' discarded.
    ''' </summary>
    Private Sub cancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cancelButton.Click
        Me.Close()
    End Sub
End Class
