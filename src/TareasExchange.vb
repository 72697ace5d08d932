''' <summary>
''' A wizard form that runs one Exchange mail task on a single user or group account. LoadUser must
''' run before the form loads, because the Load handler reads the account's homeMDB (or, for a
''' group, legacyExchangeDN) to decide which tasks to list. Several panels act as wizard pages: each
''' step hides the other pages and shows the next one by toggling Visible. NextButton_Click works
''' out the current step from whichever panel is visible, applies the change through MailClass, and
''' moves on to the end page. The VisibleChanged handlers fill the combo boxes from GenericClass
''' when their page appears, and BackButton returns to the task list.
''' </summary>
Public Class TareasExchange
    ''' <summary>
    ''' Account name set by LoadUser and passed to every UserClass, groupClass and MailClass call in
    ''' the form.
    ''' </summary>
    Private Usuario As String
    ''' <summary>
    ''' Only the exact value "GROUP" selects the group tasks; any other value, including Nothing, is
    ''' handled as a user.
    ''' </summary>
    Private tipo As String
    ''' <summary>
    ''' Scratch item reused each time a task is added to TareasListView in Load.
    ''' </summary>
    Private TempNode As ListViewItem
    ''' <summary>
    ''' Set only when writing mailNickName fails and never cleared, so once set the end page keeps
    ''' the form open instead of closing it.
    ''' </summary>
    Private HayError As Boolean = False

    ''' <summary>
    ''' Must be called before the form is shown, since the Load handler reads both fields and
    ''' nothing later re-reads the account type.
    ''' </summary>
    Friend Sub LoadUser(ByVal User As String, ByVal tipe As String)
        Usuario = User
        tipo = tipe
    End Sub

    ''' <summary>
    ''' Resets the pages so GeneralPanel is the one shown, then lists the tasks that fit the
    ''' account's current mail state: a user without homeMDB gets "Crear Buzón", a user with it gets
    ''' "Mover Buzón" and "Eliminar Buzón", and a group gets "Establecer correo" or "Eliminar
    ''' correo" depending on legacyExchangeDN.
    ''' </summary>
    Private Sub TareasExchange_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        MsgBox("2")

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

        Dim homemdb As String

        ' For a group this assignment is skipped and homemdb stays Nothing; VB's string = treats
        ' Nothing as equal to "", so groups always reach the group branch below.
        If tipo <> "GROUP" Then
            homemdb = UserClass.GetUserProperty(Usuario, "homeMDB")
        End If
        If homemdb = "" Then
            If tipo <> "GROUP" Then
                'Si es un usuario sin buzón...
                TareasListView.Items.Clear()
                Dim buzon As String = "Crear Buzón"
                TempNode = New ListViewItem(buzon)
                TareasListView.Items.Add(TempNode)
            Else
                'Si es un grupo sin direccion de correo
                Dim maildir As String = groupClass.GetGroupProperty(Usuario, "legacyExchangeDN")
                If maildir = "" Then
                    TareasListView.Items.Clear()
                    Dim EstablecerC As String = "Establecer correo"
                    TempNode = New ListViewItem(EstablecerC)
                    TareasListView.Items.Add(TempNode)
                Else
                    TareasListView.Items.Clear()
                    Dim EliminarC As String = "Eliminar correo"
                    TempNode = New ListViewItem(EliminarC)
                    TareasListView.Items.Add(TempNode)
                End If
            End If
        Else
            'Si es un usuario con buzón
            TareasListView.Items.Clear()
            Dim buzon As String = "Mover Buzón"
            TempNode = New ListViewItem(buzon)
            TareasListView.Items.Add(TempNode)
            buzon = "Eliminar Buzón"
            TempNode = New ListViewItem(buzon)
            TareasListView.Items.Add(TempNode)


        End If

    End Sub

    ''' <summary>
    ''' The visible panel is the wizard's current step, and the ElseIf chain tests the panels in
    ''' order, so only the first visible one acts on a click.
    ''' </summary>
    Private Sub NextButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NextButton.Click

        If GeneralPanel.Visible Then
            If TareasListView.SelectedItems.Count = 0 Then
                MsgBox("No se ha seleccionado ninguna Tarea")
            Else
                ' These task texts must match the strings added in Load character for character;
                ' any other text falls through to the final Else message.
                If TareasListView.SelectedItems(0).Text = "Crear Buzón" Then
                    GeneralPanel.Visible = False
                    ' Showing this panel fires NuevoBuzónPanel_VisibleChanged, which loads the
                    ' server list before the user sees the page.
                    NuevoBuzónPanel.Visible = True
                    NuevoBuzónPanel.Dock = DockStyle.Fill
                    MoverPanel.Visible = False
                    DeletePanel.Visible = False
                    EndPanel.Visible = False
                    MovingPanel.Visible = False
                    BackButton.Enabled = True

                ElseIf TareasListView.SelectedItems(0).Text = "Mover Buzón" Then
                    GeneralPanel.Visible = False
                    NuevoBuzónPanel.Visible = False
                    MoverPanel.Dock = DockStyle.Fill
                    ' Showing this panel fires MoverPanel_VisibleChanged, which may switch
                    ' straight back to the task list when no destination server exists.
                    MoverPanel.Visible = True
                    DeletePanel.Visible = False
                    EndPanel.Visible = False
                    MovingPanel.Visible = False
                    BackButton.Enabled = True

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
                    ' Showing this panel fires MailPanel_VisibleChanged, which reloads the
                    ' administrative group list.
                    MailPanel.Visible = True
                    MailPanel.Dock = DockStyle.Fill
                    MoverPanel.Visible = False
                    DeletePanel.Visible = False
                    EndPanel.Visible = False
                    MovingPanel.Visible = False
                    BackButton.Enabled = True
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
            ' The store name is the second "/"-separated field of the list entry, so an entry
            ' without "/" makes MailBoxStore(1) throw. A server and a store must be selected
            ' before continuing.
            If MailboxStoreComboBox.SelectedItem Is Nothing OrElse ServerComboBox.SelectedItem Is Nothing Then
                MsgBox("Se han de seleccionar el Servidor y el MailboxStore")
                Exit Sub
            End If
            Dim cadena As String = MailboxStoreComboBox.SelectedItem.ToString
            Dim MailBoxStore As String() = cadena.Split("/")

            'Creando el buzón
            Me.Cursor = Cursors.WaitCursor
            ' The mailbox is created before the alias is handled, so a failure while setting the
            ' alias leaves the mailbox in place.
            MailClass.User_MailEnable(Usuario, MailBoxStore(1), ServerComboBox.SelectedItem.ToString)
            'Poniendo el nickname
            If AliasTextBox.Text <> "" Then
                Try
                    UserClass.SetUserProperty(Usuario, "mailNickName", AliasTextBox.Text)
                Catch ex As Exception
                    HayError = True
                    MsgBox("Error al asignar el nick del mail " + ex.Message)
                End Try
            Else
                'Quitando el alias actual
                UserClass.ClearUserProperty(Usuario, "mailNickName")
            End If
            Me.Cursor = Cursors.Default


            ' Each applying branch disables Cancel and renames Next to "Finalizar", so after a
            ' change the only way out is the EndPanel branch below.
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

            ' Both a destination store and a destination server have to be chosen before the move
            ' is started.
            If MailboxMComboBox.SelectedItem = "" Or ServerMComboBox.SelectedItem = "" Then
                MsgBox("Se han de seleccionar el MailboxStore y Servidor al que mover el buzón")

            Else
                'Limpiamos los botones
                BackButton.Enabled = False
                CancelButton.Enabled = False
                NextButton.Enabled = False

                ' The destination store name is taken as the second "/"-separated field, the same
                ' way as in the create step.
                Dim cadena As String = MailboxMComboBox.SelectedItem.ToString
                Dim MailBoxStore As String() = cadena.Split("/")


                Me.Cursor = Cursors.WaitCursor
                MailClass.MoveMailbox(Usuario, MailBoxStore(1), ServerMComboBox.SelectedItem.ToString)
                Me.Cursor = Cursors.Default


                NextButton.Enabled = True
                GeneralPanel.Visible = False
                ' MovingPanel is an intermediate page; the next click reaches the MovingPanel
                ' branch below, which shows the end page.
                MovingPanel.Visible = True
                NuevoBuzónPanel.Visible = False
                MovingPanel.Dock = DockStyle.Fill
                MoverPanel.Visible = False
                DeletePanel.Visible = False
                EndPanel.Visible = False
            End If
        ElseIf DeletePanel.Visible Then
            ' The mailbox is deleted as soon as Next is clicked on this page, with no further
            ' prompt.
            Me.Cursor = Cursors.WaitCursor
            MailClass.DeleteMailbox(Usuario)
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
            'Comprobamos que se puede añadir el correo al grupo
            If ComprobarPanelCorreo() Then
                Me.Cursor = Cursors.WaitCursor
                MailClass.Group_MailEnable(Usuario, AdminGroupComboBox.SelectedItem.ToString, AliasSinBuzonTextBox.Text)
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
            MailClass.Group_MailDisable(Usuario)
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
            ' With no error the form closes; otherwise Cancel is enabled again, and that becomes
            ' the way to close the form.
            If HayError = False Then
                Close()
            Else
                CancelButton.Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' The server list is cleared and reloaded every time the page appears, so returning through
    ''' Back doesn't duplicate entries; the store list is filled later by
    ''' ServerComboBox_SelectedIndexChanged.
    ''' </summary>
    Private Sub NuevoBuzónPanel_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NuevoBuzónPanel.VisibleChanged
        If NuevoBuzónPanel.Visible Then
            Me.Cursor = Cursors.WaitCursor
            Dim ListaServidores As List(Of String) = GenericClass.CargarServidoresExch()
            ServerComboBox.Items.Clear()
            For i As Integer = 0 To ListaServidores.Count - 1
                ServerComboBox.Items.Add(ListaServidores(i))
            Next
            Me.Cursor = Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' Choosing a server replaces the store list with the stores GenericClass returns for that
    ''' server name.
    ''' </summary>
    Private Sub ServerComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ServerComboBox.SelectedIndexChanged
        Me.Cursor = Cursors.WaitCursor
        Dim ListaStores As List(Of String) = GenericClass.CargarMailBoxes(ServerComboBox.SelectedItem.ToString)
        MailboxStoreComboBox.Items.Clear()

        For i As Integer = 0 To ListaStores.Count - 1
            MailboxStoreComboBox.Items.Add(ListaStores(i))
        Next
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Shows the account's current location and lists the possible destination servers. homeMDB is
    ''' split on commas: field 0 gives the store and field 1 the server, and the field just before
    ''' "CN=Servers" gives Almacen. For example, "CN=A,CN=B,CN=C,CN=Servers,CN=D" has "CN=Servers"
    ''' at index 3, so Almacen is "C" and the text box shows "C/B/A".
    ''' </summary>
    Private Sub MoverPanel_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MoverPanel.VisibleChanged
        If MoverPanel.Visible Then
            Me.Cursor = Cursors.WaitCursor

            'Recogemos los datos del usuario
            Dim home As String = UserClass.GetUserProperty(Usuario, "homeMDB")
            Dim dn As String = UserClass.GetUserProperty(Usuario, "legacyExchangeDN")
            ' When homeMDB is empty, everything below is skipped and the combo boxes keep whatever
            ' they held before.
            If home <> "" Then
                'Cogemos el nombre del almacen y el servidor actual y los mostramos.
                Dim LDAPEntry As String() = home.Split(",")
                Dim Buzon As String = LDAPEntry(0).Replace("CN=", "")
                Dim Servidor As String = LDAPEntry(1).Replace("CN=", "")

                Dim Almacen As String
                For i As Integer = 2 To LDAPEntry.Length - 1
                    If LDAPEntry(i) = "CN=Servers" Then
                        Almacen = LDAPEntry(i - 1).Replace("CN=", "")
                    End If
                Next
                ActualMailboxTextBox.Text = Almacen + "/" + Servidor + "/" + Buzon

                'Listamos los servidores y mostramos los que no estan
                Dim ListaServidores As New List(Of String)

                ' The second "/"-separated field of legacyExchangeDN, with "ou=" removed, selects
                ' which servers CargarServidoresExchMove returns.
                Dim OrgUnit As String() = dn.Split("/")
                Dim nombredn As String = OrgUnit(1).Replace("ou=", "")
                ListaServidores = GenericClass.CargarServidoresExchMove(nombredn)
                ServerMComboBox.Items.Clear()
                For i As Integer = 0 To ListaServidores.Count - 1
                    ' - Exchange puede tener solo un buzon por BBDD.
                    If Not (ListaServidores.Item(i).Contains(Almacen)) Then
                        ServerMComboBox.Items.Add(ListaServidores(i))
                    Else

                        If GenericClass.NumeroMailBoxes(ListaServidores.Item(i)) > 1 Then
                            ServerMComboBox.Items.Add(ListaServidores(i))
                        End If
                    End If
                Next

                ' With no destination server the wizard returns to the task list. Hiding
                ' MoverPanel here fires this handler again, but the Visible check at its top makes
                ' that call do nothing.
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
    ''' Lists the stores of the chosen destination server, leaving out the store that already holds
    ''' the mailbox.
    ''' </summary>
    Private Sub ServerMComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ServerMComboBox.SelectedIndexChanged
        Me.Cursor = Cursors.WaitCursor

        'Listamos los MailBoxes y mostramos los que no estan
        Dim ListaMailboxes As List(Of String) = GenericClass.CargarMailBoxes(ServerMComboBox.SelectedItem.ToString)

        'Recogemos los datos del usuario quitando el servidor seleccionado 
        Dim home As String = UserClass.GetUserProperty(Usuario, "homeMDB")
        ' Every store whose entry has a "/"-separated field equal to the current store name is
        ' left out.
        Dim LDAPEntry As String() = home.Split(",")
        ' The current store is the first comma-separated field of homeMDB, with "CN=" removed.
        Dim BuzonActual As String = LDAPEntry(0).Replace("CN=", "")

        MailboxMComboBox.Items.Clear()
        For i As Integer = 0 To ListaMailboxes.Count - 1
            ' - Exchange puede tener solo un buzon por BBDD.
            Dim buzón As String = ListaMailboxes(i)
            ' Array.IndexOf compares whole fields, so a store whose name merely contains the
            ' current name as part of a longer one is still offered.
            If Array.IndexOf(buzón.Split("/"c), BuzonActual) < 0 Then
                MailboxMComboBox.Items.Add(ListaMailboxes(i))
            End If
        Next

        ' The same fallback as in MoverPanel_VisibleChanged: if no store is left, the wizard
        ' returns to the task list.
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
    ''' Cancel is enabled only before a task is applied, because every applying branch of
    ''' NextButton_Click disables it; the exception is the error case on the end page.
    ''' </summary>
    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Only the pages shown before a task is applied have a branch, since every applying step
    ''' disables Back. Each branch brings back the task list, and the two group branches also hide
    ''' their own panel.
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
    ''' Load always adds one or two items, so Items(0) is safe here. More than one item can only
    ''' mean the "Mover Buzón"/"Eliminar Buzón" list; any other list has a single task.
    ''' </summary>
    Private Sub TareasListView_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TareasListView.SelectedIndexChanged

        If TareasListView.Items.Count > 1 Then

            'Mover Buzón
            If TareasListView.Items(0).Selected = True And TareasListView.Items(0).SubItems(0).Text = "Mover Buzón" Then
                Label1.Text = "Mover el buzón seleccionado a otro almacén"
                'Eliminar Buzón
            ElseIf TareasListView.Items(1).Selected = True And TareasListView.Items(1).SubItems(0).Text = "Eliminar Buzón" Then
                Label1.Text = "Eliminar el buzón del usuario seleccionado"
            Else
                Label1.Text = "Selecciona una de las tareas para ver su descripción"
            End If

        Else
            'Si es un usuario
            'Crear Buzón
            If TareasListView.Items(0).Selected = True And TareasListView.Items(0).SubItems(0).Text = "Crear Buzón" Then
                Label1.Text = "Crear un buzón para el usuario seleccionado"
                'Si es un grupo
                'Establecer correo
            ElseIf TareasListView.Items(0).Selected = True And TareasListView.Items(0).SubItems(0).Text = "Establecer correo" Then
                Label1.Text = "Crear una dirección de correo para el grupo"
                'Eliminar correo
            ElseIf TareasListView.Items(0).Selected = True And TareasListView.Items(0).SubItems(0).Text = "Eliminar correo" Then
                Label1.Text = "Elimina la dirección de correo de el grupo"
            Else
                Label1.Text = "Selecciona una de las tareas para ver su descripción"
            End If
        End If

    End Sub

    ''' <summary>
    ''' The administrative group list is cleared and reloaded every time the group mail page
    ''' appears.
    ''' </summary>
    Private Sub MailPanel_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MailPanel.VisibleChanged
        If MailPanel.Visible Then
            Me.Cursor = Cursors.WaitCursor
            LimpiarComboBox()
            CargarServidores()
            Me.Cursor = Cursors.Default
        End If
    End Sub

#Region "AddDNSEntry"
    ''' <summary>
    ''' Clears the typed text as well as the items, so a value left from an earlier visit can't pass
    ''' ComprobarPanelCorreo.
    ''' </summary>
    Private Sub LimpiarComboBox()

        AdminGroupComboBox.Items.Clear()
        AdminGroupComboBox.Text = ("")

    End Sub

    ''' <summary>
    ''' Appends the groups from GenericClass.CargarGruposAdmin to AdminGroupComboBox. It doesn't
    ''' clear the list first, which is why LimpiarComboBox runs before it.
    ''' </summary>
    Private Sub CargarServidores()

        'Listamos los grupos administrativos
        Dim gruposList As List(Of String) = GenericClass.CargarGruposAdmin()

        For i As Integer = 0 To gruposList.Count - 1
            AdminGroupComboBox.Items.Add(gruposList(i))
        Next

    End Sub

    ''' <summary>
    ''' Checks AdminGroupComboBox.Text rather than SelectedItem, so typed text counts as a group
    ''' here; both fields must be non-empty for it to return True.
    ''' </summary>
    Private Function ComprobarPanelCorreo() As Boolean

        If AliasSinBuzonTextBox.Text <> "" And AdminGroupComboBox.Text <> "" Then
            Return (True)
        Else
            MsgBox("Es necesario rellenar todos los campos")
            Return (False)
        End If

    End Function
#End Region

End Class
