''' <summary>
''' Runs a wizard that applies one Exchange task to a directory user or group: create, move or
''' delete a user's mailbox, or set or remove a group's mail address. LoadUser must be called before
''' the form loads, because the Load handler reads the stored name and type to decide which tasks to
''' list. NextButton_Click then moves between panels by checking which one is visible, runs the
''' chosen MailClass call, and appends each step to a running text that is written to the Log file
''' on a clean finish. Each failed call sets a shared error flag, which keeps the form open at the
''' last step.
''' </summary>
Public Class TareasExch
    ''' <summary>
    ''' Name of the directory object the tasks act on; every MailClass, UserClass and groupClass
    ''' call in the form is passed this value.
    ''' </summary>
    Dim Usuario As String
    ''' <summary>
    ''' Object type given by the caller; only the value "GROUP" is tested, and any other value is
    ''' handled as a user.
    ''' </summary>
    Dim tipo As String
    Dim TempNode As ListViewItem

    ''' <summary>
    ''' Set by any failed Exchange or directory call; once True, the end panel does not write the
    ''' log or close the form.
    ''' </summary>
    Dim HayError As Boolean = False

    ''' <summary>
    ''' Activity text built up across the wizard, one vbCrLf-separated line per step, and written to
    ''' the Log file only when the wizard finishes without errors.
    ''' </summary>
    Dim salida As String

    ''' <summary>
    ''' Stores the target object and its type; it must run before the form is shown, since
    ''' TareasExch_Load builds the task list from these two fields.
    ''' </summary>
    Friend Sub LoadUser(ByVal User As String, ByVal tipe As String)

        Usuario = User
        tipo = tipe

    End Sub


    ''' <summary>
    ''' Resets the wizard to its first panel and fills the task list from the object's current
    ''' Exchange state, so only tasks that make sense for that state are offered.
    ''' </summary>
    Private Sub TareasExch_Load(sender As System.Object, _
    e As System.EventArgs) Handles MyBase.Load

        Dim BuzonExchange As String
        Dim CorreoExchangeDN As String

        Dim LinkBuzon As String

        Dim CrearBuzon As String

        Dim Correo As String
        Dim EliminarCorreo As String


        salida = "-----------Tareas Exchange------------"
        salida = salida + vbCrLf + "Sobre el objeto: " + Usuario + " del tipo: " + tipo

        GeneralPanel.Visible = True
        GeneralPanel.Dock = DockStyle.Fill
        NuevoBuzónPanel.Visible = False
        MoverPanel.Visible = False
        DeletePanel.Visible = False
        EndPanel.Visible = False
        MovingPanel.Visible = False
        NextButton.Text = "Siguiente>"
        CancelButton.Enabled = True

        DeleteGroupMailPanel.Visible = False
        MailPanel.Visible = False

        BackButton.Enabled = False

        TareasListView.ShowItemToolTips = True
        TareasListView.View = View.Details
        TareasListView.Columns.Clear()
        TareasListView.Columns.Add("Tarea", 300)
        Label1.Text = "Selecciona una de las tareas para ver su descripción"

        ' For groups, homeMDB is never read and BuzonExchange stays Nothing, which VB treats as
        ' equal to "" in the test below, so groups always reach the group branch.
        If tipo <> "GROUP" Then
            BuzonExchange = UserClass.GetUserProperty(Usuario, "homeMDB")
        End If

        ' A user with no homeMDB has no mailbox and is offered only "Crear Buzón"; a user who has
        ' one is offered "Mover Buzón" and "Eliminar Buzón".
        If BuzonExchange = "" Then

            If tipo <> "GROUP" Then

                TareasListView.Items.Clear()
                CrearBuzon = "Crear Buzón"
                TempNode = New ListViewItem(CrearBuzon)
                TareasListView.Items.Add(TempNode)

            Else

                ' A group counts as mail-enabled when it has a legacyExchangeDN; an empty value
                ' offers "Establecer correo", and any other value offers "Eliminar correo".
                CorreoExchangeDN = groupClass.GetGroupProperty(Usuario, "legacyExchangeDN")

                If CorreoExchangeDN = "" Then

                    TareasListView.Items.Clear()
                    Correo = "Establecer correo"
                    TempNode = New ListViewItem(Correo)
                    TareasListView.Items.Add(TempNode)

                Else

                    TareasListView.Items.Clear()
                    EliminarCorreo = "Eliminar correo"
                    TempNode = New ListViewItem(EliminarCorreo)
                    TareasListView.Items.Add(TempNode)

                End If

            End If

        Else

            TareasListView.Items.Clear()

            LinkBuzon = "Mover Buzón"
            TempNode = New ListViewItem(LinkBuzon)
            TareasListView.Items.Add(TempNode)

            LinkBuzon = "Eliminar Buzón"
            TempNode = New ListViewItem(LinkBuzon)
            TareasListView.Items.Add(TempNode)

        End If

    End Sub


    ''' <summary>
    ''' Advances the wizard from whichever panel is visible; the panels are tested in a fixed order,
    ''' so only one branch runs per click, and the outer Catch logs any unexpected exception instead
    ''' of letting it escape the handler.
    ''' </summary>
    Private Sub NextButton_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles NextButton.Click


        Try

            If GeneralPanel.Visible Then
                If TareasListView.SelectedItems.Count = 0 Then
                    MsgBox("No se ha seleccionado ninguna Tarea")
                Else

                    salida = salida + vbCrLf + "Acción a realizar: " + TareasListView.SelectedItems(0).Text

                    'Según la tarea elegida lanza el panel correspondiente
                    If TareasListView.SelectedItems(0).Text = "Crear Buzón" Then
                        GeneralPanel.Visible = False
                        NuevoBuzónPanel.Visible = True
                        NuevoBuzónPanel.Dock = DockStyle.Fill
                        MoverPanel.Visible = False
                        DeletePanel.Visible = False
                        EndPanel.Visible = False
                        MovingPanel.Visible = False
                        BackButton.Enabled = True
                        CargarNuevoBuzonPanel()

                    ElseIf TareasListView.SelectedItems(0).Text = "Mover Buzón" Then

                        GeneralPanel.Visible = False
                        NuevoBuzónPanel.Visible = False
                        MoverPanel.Dock = DockStyle.Fill
                        MoverPanel.Visible = True
                        DeletePanel.Visible = False
                        EndPanel.Visible = False
                        MovingPanel.Visible = False
                        BackButton.Enabled = True
                        CargarMoverPanel()

                    ElseIf TareasListView.SelectedItems(0).Text = "Eliminar Buzón" Then

                        GeneralPanel.Visible = False
                        NuevoBuzónPanel.Visible = False
                        DeletePanel.Dock = DockStyle.Fill
                        MoverPanel.Visible = False
                        DeletePanel.Visible = True
                        EndPanel.Visible = False
                        MovingPanel.Visible = False
                        BackButton.Enabled = True

                    ElseIf TareasListView.SelectedItems(0).Text = "Establecer correo" Then
                        GeneralPanel.Visible = False
                        MailPanel.Visible = True
                        MailPanel.Dock = DockStyle.Fill
                        MoverPanel.Visible = False
                        DeletePanel.Visible = False
                        EndPanel.Visible = False
                        MovingPanel.Visible = False
                        BackButton.Enabled = True
                        CargarMailPanel()


                    ElseIf TareasListView.SelectedItems(0).Text = "Eliminar correo" Then
                        GeneralPanel.Visible = False
                        NuevoBuzónPanel.Visible = False
                        DeleteGroupMailPanel.Dock = DockStyle.Fill
                        MoverPanel.Visible = False
                        DeleteGroupMailPanel.Visible = True
                        EndPanel.Visible = False
                        MovingPanel.Visible = False
                        BackButton.Enabled = True

                    Else
                        MsgBox("No se ha seleccionado ninguna Tarea")
                    End If


                End If


            ElseIf NuevoBuzónPanel.Visible Then

                ' Element 1 of the "/"-split store entry is passed as the store argument, so an
                ' entry with no "/" throws and is only logged by the outer Catch.
                Dim partes As String() = _
                    MailboxStoreComboBox.SelectedItem.ToString.Split("/")
                Me.Cursor = Cursors.WaitCursor

                Try
                    MailClass.User_MailEnable(Usuario, partes(1), ServerComboBox.SelectedItem.ToString())
                Catch ex As Exception
                    MsgBox("Error Creando buzón de usuario " & ex.Message)
                    salida = salida + vbCrLf + "Error Creando buzón de usuario " & ex.Message
                    HayError = True
                    Exit Try
                End Try
                salida = salida + vbCrLf + "Creado buzón de usuario"
                ' An empty alias clears mailNickName instead of writing an empty value; a failed
                ' alias write sets HayError but does not stop the move to the end panel.
                If AliasTextBox.Text <> "" Then
                    Try
                        UserClass.SetUserProperty(Usuario, "mailNickName", AliasTextBox.Text)

                    Catch ex As Exception
                        HayError = True
                        MsgBox("Error al asignar el nick del mail " & ex.Message)
                        Exit Try
                    End Try
                Else
                    UserClass.ClearUserProperty(Usuario, "mailNickName")
                End If

                Me.Cursor = Cursors.Default
                GeneralPanel.Visible = False
                NuevoBuzónPanel.Visible = False
                EndPanel.Dock = DockStyle.Fill
                MoverPanel.Visible = False
                DeletePanel.Visible = False
                EndPanel.Visible = True
                MovingPanel.Visible = False
                NextButton.Text = "Finalizar"
                CancelButton.Enabled = False


            ElseIf MoverPanel.Visible Then

                ' With nothing selected, SelectedItem is Nothing, which compares equal to "" here,
                ' so the warning appears instead of the move running.
                If MailboxMComboBox.SelectedItem = "" Or ServerMComboBox.SelectedItem = "" Then
                    MsgBox("Se han de seleccionar el MailboxStore y Servidor al que mover el buzón")
                Else


                    ' All three buttons are disabled while the move runs, so the wizard cannot be
                    ' left or repeated mid-call; only Next is re-enabled afterwards.
                    BackButton.Enabled = False
                    CancelButton.Enabled = False
                    NextButton.Enabled = False

                    Dim partes As String() = _
                        MailboxMComboBox.SelectedItem.ToString.Split("/")

                    Me.Cursor = Cursors.WaitCursor

                    Try
                        MailClass.MoveMailbox(Usuario, partes(1), ServerMComboBox.SelectedItem.ToString())
                    Catch ex As Exception
                        MsgBox("Error Moviendo el buzón del usuario " & ex.Message)
                        salida = salida + vbCrLf + "Error Moviendo el buzón del usuario " & ex.Message
                        HayError = True
                        Exit Try
                    End Try
                    salida = salida + vbCrLf + "Buzón Movido"
                    Me.Cursor = Cursors.Default
                    NextButton.Enabled = True
                    ' After a move, an intermediate panel is shown; the next click goes from there
                    ' to the end panel.
                    GeneralPanel.Visible = False
                    MovingPanel.Visible = True
                    NuevoBuzónPanel.Visible = False

                    MovingPanel.Dock = DockStyle.Fill

                    MoverPanel.Visible = False
                    DeletePanel.Visible = False
                    EndPanel.Visible = False

                End If


            ElseIf DeletePanel.Visible Then
                Me.Cursor = Cursors.WaitCursor
                Try
                    MailClass.DeleteMailbox(Usuario)
                Catch ex As Exception
                    MsgBox("Error eliminando el buzón del usuario " & ex.Message)
                    salida = salida + vbCrLf + "Error eliminando buzón de usuario " & ex.Message
                    HayError = True
                    Exit Try
                End Try
                salida = salida + vbCrLf + "Buzón eliminado"
                Me.Cursor = Cursors.Default
                GeneralPanel.Visible = False
                NuevoBuzónPanel.Visible = False
                EndPanel.Dock = DockStyle.Fill
                MoverPanel.Visible = False
                DeletePanel.Visible = False
                EndPanel.Visible = True
                MovingPanel.Visible = False
                NextButton.Text = "Finalizar"
                BackButton.Enabled = False
                CancelButton.Enabled = False

            ElseIf MovingPanel.Visible Then
                GeneralPanel.Visible = False
                NuevoBuzónPanel.Visible = False
                EndPanel.Dock = DockStyle.Fill
                MoverPanel.Visible = False
                DeletePanel.Visible = False
                EndPanel.Visible = True
                MovingPanel.Visible = False
                NextButton.Text = "Finalizar"
                BackButton.Enabled = False
                CancelButton.Enabled = False
            ElseIf MailPanel.Visible Then

                ' ComprobarPanelCorreo shows its own message when a field is empty, so the user
                ' sees two messages on a failed check.
                If ComprobarPanelCorreo() Then
                    Me.Cursor = Cursors.WaitCursor
                    Try
                        MailClass.Group_MailEnable(Usuario, AdminGroupComboBox.SelectedItem.ToString(), AliasSinBuzonTextBox.Text)

                    Catch ex As Exception
                        MsgBox("Error estableciendo el mail del grupo " & ex.Message)
                        salida = salida + vbCrLf + "Error estableciendo el mail del grupo " & ex.Message
                        HayError = True
                        Exit Try
                    End Try
                    salida = salida + vbCrLf + "Establecido mail del grupo"
                    Me.Cursor = Cursors.Default
                    GeneralPanel.Visible = False
                    NuevoBuzónPanel.Visible = False
                    MailPanel.Visible = False
                    EndPanel.Dock = DockStyle.Fill
                    MoverPanel.Visible = False
                    DeletePanel.Visible = False
                    EndPanel.Visible = True
                    MovingPanel.Visible = False
                    NextButton.Text = "Finalizar"
                    BackButton.Enabled = False
                    CancelButton.Enabled = False
                Else
                    MsgBox("Para crear el correo para el grupo se necesita el Alias y el Grupo Administrativo")
                End If

            ElseIf DeleteGroupMailPanel.Visible Then

                Me.Cursor = Cursors.WaitCursor
                Try
                    MailClass.Group_MailDisable(Usuario)
                Catch ex As Exception
                    MsgBox("Error eliminando el mail del grupo " & ex.Message)
                    salida = salida + vbCrLf + "Error eliminando el mail del grupo " & ex.Message
                    HayError = True
                    Exit Try

                End Try
                salida = salida + vbCrLf + "Eliminado mail del grupo"
                Me.Cursor = Cursors.Default
                GeneralPanel.Visible = False
                NuevoBuzónPanel.Visible = False
                DeleteGroupMailPanel.Visible = False
                EndPanel.Dock = DockStyle.Fill
                MoverPanel.Visible = False
                DeletePanel.Visible = False
                EndPanel.Visible = True
                MovingPanel.Visible = False
                NextButton.Text = "Finalizar"
                BackButton.Enabled = False
                CancelButton.Enabled = False

            ElseIf EndPanel.Visible Then
                If HayError = False Then
                    GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", salida, False, MessageBoxIcon.Information)

                    Me.Close()

                Else
                    CancelButton.Enabled = True
                End If
            End If


        Catch ex As Exception

            ' Any exception not caught by an inner Try ends up here and is written to the same Log
            ' file with the Information icon; the wizard stays on its current panel.
            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", String.Format("Error  – ‘{0}’", ex.Message), False, MessageBoxIcon.Information)

        End Try

    End Sub

    ''' <summary>
    ''' Fills the server list for a new mailbox; it runs only when the panel is already visible, so
    ''' callers must make NuevoBuzónPanel visible first.
    ''' </summary>
    Private Sub CargarNuevoBuzonPanel()


        If NuevoBuzónPanel.Visible Then

            Me.Cursor = Cursors.WaitCursor
            Dim Servers As List(Of String) = GenericClass.CargarServidoresExch()
            ServerComboBox.Items.Clear()

            For i As Integer = 0 To Servers.Count - 1

                ServerComboBox.Items.Add(Servers(i))

            Next
            Me.Cursor = Cursors.Default

        End If

    End Sub

    ''' <summary>
    ''' Reloads the store list whenever another server is picked, so MailboxStoreComboBox always
    ''' lists stores of the server currently selected.
    ''' </summary>
    Private Sub ServerComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ServerComboBox.SelectedIndexChanged

        Me.Cursor = Cursors.WaitCursor
        Dim Mailboxes As List(Of String) = GenericClass.CargarMailBoxes(ServerComboBox.SelectedItem.ToString())

        MailboxStoreComboBox.Items.Clear()

        For i As Integer = 0 To Mailboxes.Count - 1

            MailboxStoreComboBox.Items.Add(Mailboxes(i))

        Next
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Shows the mailbox's current location and fills the destination-server list, leaving out any
    ''' server where moving would not change the store.
    ''' </summary>
    Private Sub CargarMoverPanel()

        If MoverPanel.Visible Then

            Dim Servidor As String
            Me.Cursor = Cursors.WaitCursor
            Dim BuzonExchange As String
            Dim CorreoExchangeDN As String
            BuzonExchange = UserClass.GetUserProperty(Usuario, "homeMDB")
            CorreoExchangeDN = UserClass.GetUserProperty(Usuario, "legacyExchangeDN")

            If BuzonExchange <> "" Then

                ' homeMDB is read as a comma-separated DN: element 0 is the store and element 1
                ' the group that holds it, and the server is the element just before "CN=Servers".
                ' For example "CN=Store1,CN=SG1,CN=InformationStore,CN=SRV1,CN=Servers,..." gives
                ' "SRV1/SG1/Store1".
                Dim partes As String() = BuzonExchange.Split(",")
                Dim mailbox As String = partes(0).Replace("CN=", "")
                Dim ou As String = partes(1).Replace("CN=", "")

                ' If no element equals "CN=Servers", Servidor is never assigned and the displayed
                ' location starts with an empty server name.
                For i As Integer = 2 To partes.Length - 1

                    If partes(i) = "CN=Servers" Then

                        Servidor = partes(i - 1).Replace("CN=", "")

                    End If

                Next

                ActualMailboxTextBox.Text = Servidor + "/" + ou + "/" + mailbox

                ' legacyExchangeDN begins with "/", so element 0 is empty and the admin group is
                ' element 2, with any "ou=" text removed.
                Dim partes2 As String() = CorreoExchangeDN.Split("/")

                Dim adminGroup As String = partes2(2).Replace("ou=", "")

                ' Destination servers are limited to the admin group taken from the user's
                ' legacyExchangeDN.
                Dim Servers As List(Of String) = GenericClass.CargarServidoresExchMove(adminGroup)
                ServerMComboBox.Items.Clear()

                For i As Integer = 0 To Servers.Count - 1

                    ' Contains is a substring test, so a server whose name includes the current
                    ' server's name is handled like the current server.
                    If Not Servers(i).Contains(Servidor) Then

                        ServerMComboBox.Items.Add(Servers(i))

                    Else
                        ' The mailbox's own server is kept only when it has more than one store;
                        ' with one store, the only target there would be the store the mailbox is
                        ' already in.
                        If GenericClass.NumeroMailBoxes(Servers(i)) > 1 Then
                            ServerMComboBox.Items.Add(Servers(i))
                        End If
                    End If

                Next

                ' With no possible destination, the wizard returns to the task list; Next must be
                ' clicked again to choose another task.
                If ServerMComboBox.Items.Count <= 0 Then
                    MsgBox("No se puede mover el buzón porque solo hay un Almacén de buzones")
                    GeneralPanel.Visible = True
                    GeneralPanel.Dock = DockStyle.Fill
                    NuevoBuzónPanel.Visible = False
                    MoverPanel.Visible = False
                    DeletePanel.Visible = False
                    EndPanel.Visible = False
                    BackButton.Enabled = False
                End If
            End If
            Me.Cursor = Cursors.Default

        End If


    End Sub

    ''' <summary>
    ''' Rebuilds the destination-store list for the chosen server, reading homeMDB again to get the
    ''' name of the store that holds the mailbox now.
    ''' </summary>
    Private Sub ServerMComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ServerMComboBox.SelectedIndexChanged

        Me.Cursor = Cursors.WaitCursor
        Dim Mailboxes As List(Of String) = GenericClass.CargarMailBoxes(ServerMComboBox.SelectedItem.ToString())
        Dim BuzonExchange As String
        BuzonExchange = UserClass.GetUserProperty(Usuario, "homeMDB")

        Dim parte As String() = BuzonExchange.Split(",")
        Dim mailbox As String = parte(0).Replace("CN=", "")

        MailboxMComboBox.Items.Clear()

        ' Any store whose entry has a "/"-separated field equal to the current store's name is
        ' left out, so the mailbox is never offered its own store.
        For i As Integer = 0 To Mailboxes.Count - 1

            If Array.IndexOf(Mailboxes(i).Split("/"c), mailbox) < 0 Then
                MailboxMComboBox.Items.Add(Mailboxes(i))
            End If

        Next

        ' This happens when the chosen server's only stores are the current one; the wizard
        ' returns to the task list just as CargarMoverPanel does.
        If MailboxMComboBox.Items.Count <= 0 Then
            MsgBox("No se puede mover el buzón porque solo hay un Almacén de buzones")
            GeneralPanel.Visible = True
            GeneralPanel.Dock = DockStyle.Fill
            NuevoBuzónPanel.Visible = False
            MoverPanel.Visible = False
            DeletePanel.Visible = False
            EndPanel.Visible = False
            BackButton.Enabled = False
        End If
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Closes the form without writing the log, whatever steps have already run.
    ''' </summary>
    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' Returns to the task list from any input panel; no undo is done, and the activity text keeps
    ''' the "Acción a realizar" line already added.
    ''' </summary>
    Private Sub BackButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BackButton.Click

        If NuevoBuzónPanel.Visible Then
            GeneralPanel.Visible = True
            GeneralPanel.Dock = DockStyle.Fill
            NuevoBuzónPanel.Visible = False
            MoverPanel.Visible = False
            DeletePanel.Visible = False
            EndPanel.Visible = False
            BackButton.Enabled = False
        ElseIf MoverPanel.Visible Then
            GeneralPanel.Visible = True
            GeneralPanel.Dock = DockStyle.Fill
            NuevoBuzónPanel.Visible = False
            MoverPanel.Visible = False
            DeletePanel.Visible = False
            EndPanel.Visible = False
            BackButton.Enabled = False
        ElseIf DeletePanel.Visible Then
            GeneralPanel.Visible = True
            GeneralPanel.Dock = DockStyle.Fill
            NuevoBuzónPanel.Visible = False
            MoverPanel.Visible = False
            DeletePanel.Visible = False
            EndPanel.Visible = False
            BackButton.Enabled = False
        ElseIf MailPanel.Visible Then
            GeneralPanel.Visible = True
            GeneralPanel.Dock = DockStyle.Fill
            NuevoBuzónPanel.Visible = False
            MoverPanel.Visible = False
            DeletePanel.Visible = False
            EndPanel.Visible = False
            BackButton.Enabled = False
            MailPanel.Visible = False
        ElseIf DeleteGroupMailPanel.Visible Then
            GeneralPanel.Visible = True
            GeneralPanel.Dock = DockStyle.Fill
            NuevoBuzónPanel.Visible = False
            MoverPanel.Visible = False
            DeletePanel.Visible = False
            EndPanel.Visible = False
            BackButton.Enabled = False
            DeleteGroupMailPanel.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Shows a description of the selected task; a list with more than one item can only be a
    ''' user's move-and-delete list, so each text is checked at its known position.
    ''' </summary>
    Private Sub TareasListView_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TareasListView.SelectedIndexChanged

        Dim list As ListView.SelectedListViewItemCollection = TareasListView.SelectedItems

        ' The Load handler always adds at least one item, so Items(0) exists in both branches.
        If TareasListView.Items.Count > 1 Then

            If TareasListView.Items(0).Selected And TareasListView.Items(0).SubItems(0).Text = "Mover Buzón" Then
                Label1.Text = "Mover el buzón seleccionado a otro almacén"
            ElseIf TareasListView.Items(1).Selected And TareasListView.Items(1).SubItems(0).Text = "Eliminar Buzón" Then
                Label1.Text = "Eliminar el buzón del usuario seleccionado"
            Else
                Label1.Text = "Selecciona una de las tareas para ver su descripción"
            End If

        Else
            If TareasListView.Items(0).Selected And TareasListView.Items(0).SubItems(0).Text = "Crear Buzón" Then
                Label1.Text = "Crear un buzón para el usuario seleccionado"
            ElseIf TareasListView.Items(0).Selected And TareasListView.Items(0).SubItems(0).Text = "Establecer correo" Then
                Label1.Text = "Crear una dirección de correo para el grupo"
            ElseIf TareasListView.Items(0).Selected And TareasListView.Items(0).SubItems(0).Text = "Eliminar correo" Then
                Label1.Text = "Elimina la dirección de correo de el grupo"
            Else
                Label1.Text = "Selecciona una de las tareas para ver su descripción"

            End If

        End If

    End Sub

    ''' <summary>
    ''' Refills the admin-group list for the group-mail panel; like the other loaders, it does
    ''' nothing unless MailPanel is already visible.
    ''' </summary>
    Private Sub CargarMailPanel()

        If MailPanel.Visible Then
            Me.Cursor = Cursors.WaitCursor
            LimpiarComboBox()
            CargarServidores()
            Me.Cursor = Cursors.Default

        End If


    End Sub

    ''' <summary>
    ''' Clears both the items and the typed text, so a previous choice cannot pass
    ''' ComprobarPanelCorreo after the panel is loaded again.
    ''' </summary>
    Private Sub LimpiarComboBox()

        AdminGroupComboBox.Items.Clear()
        AdminGroupComboBox.Text = ""

    End Sub

    ''' <summary>
    ''' Despite its name, this fills AdminGroupComboBox with administrative groups, adding them in
    ''' the order CargarGruposAdmin returns them.
    ''' </summary>
    Private Sub CargarServidores()

        Dim groups As List(Of String) = GenericClass.CargarGruposAdmin()

        For i As Integer = 0 To groups.Count - 1

            AdminGroupComboBox.Items.Add(groups(i))

        Next


    End Sub

    ''' <summary>
    ''' Returns True only when both the alias and the admin-group text are non-empty; the group's
    ''' Text is checked, so a value typed into the box also passes.
    ''' </summary>
    Private Function ComprobarPanelCorreo() As Boolean

        ' And, not AndAlso, is used, but both sides are plain Text reads, so evaluating both does
        ' not matter.
        If AliasSinBuzonTextBox.Text <> "" And AdminGroupComboBox.Text <> "" Then
            Return True
        Else
            MsgBox("Es necesario rellenar todos los campos")
            Return False
        End If

    End Function

End Class
