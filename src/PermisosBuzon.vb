''' <summary>
''' Shows and edits the allow and deny entries that principals hold on one user's mailbox. It keeps
''' a per-principal cache of five permissions and writes the differences back through MailClass.
''' Load lists the principals found in the mailbox ACL and reads the permissions of the first row;
''' selecting another row reads and caches that principal the first time, and clicks on the grid
''' toggle the cached flags. AddButton_Click and RemoveButton_Click change the list and queue work.
''' The usersadd, permisChange and usersremove flags decide which of the add, modify and remove
''' passes ApplyButton_Click and AcceptButton_Click run. The caller has to set the mailbox owner
''' through LoadUser before the form loads, because Load reads it at once.
''' </summary>
Public Class PermisosBuzon

#Region "Estructuras de Datos"
    'Almacena los permisos de los users
    Private Structure Permissions
        ''' <summary>
        ''' One element per grid row, in the same order as the UsersView rows, so perms(k) is the
        ''' state of row k. Being an array, it is held by reference, so every copy of the structure
        ''' points at the same flags and writes made through a copy reach the cached entry.
        ''' </summary>
        Public perms() As allowDeny 'Permisos Asociados al user
        ''' <summary>
        ''' Principal name. Entries are matched to list rows and to ACL names by exact comparison
        ''' with this text.
        ''' </summary>
        Public usuario As String 'user
        ''' <summary>
        ''' Set when a grid click touches the entry. The modify pass of Apply and Accept writes back
        ''' only entries with this flag set.
        ''' </summary>
        Public modificado As Boolean
    End Structure
    'Usada para guardar permisos allow/deny y estado visual 
    Private Structure allowDeny
        ''' <summary>
        ''' Cached allow state of the permission. Grid clicks change it, and the write passes
        ''' compare it with the live entry.
        ''' </summary>
        Public allow As Boolean
        Public deny As Boolean
        ''' <summary>
        ''' Taken from element 2 of the GetAcePermission result. When this and allow are both set,
        ''' the Allow cell is drawn DarkGray, and MouseUp refuses clicks on a DarkGray cell.
        ''' </summary>
        Public fijoA As Boolean
        ''' <summary>
        ''' Taken from element 3 of the GetAcePermission result. It turns the Deny cell DarkGray,
        ''' and so blocks clicks on it, when deny is also set.
        ''' </summary>
        Public fijoD As Boolean
    End Structure
    'Estructura para ubicar la columna clicada en la parte alow deny del listview
    Private Structure MyCell
        ''' <summary>
        ''' Index of the focused UsersView row. WhichCell fills it from FocusedItem, not from the Y
        ''' of the click.
        ''' </summary>
        Public Row As Integer
        ''' <summary>
        ''' One-based column: 1 is the permission name, 2 is Allow and 3 is Deny, so subitem Col - 1
        ''' is the clicked cell. It is 0 when the click lies to the right of every column.
        ''' </summary>
        Public Col As Integer
    End Structure

#End Region

#Region "Declaraciones"
    'Usuario que posee el buzón del que modificamos permisos
    Dim Usuario As String
    Dim UsuarioToGrant As String
    'lista de users a eliminar
    Dim UsersToRemove As New List(Of String)
    'Nos indica si es la primera vez que cargamos el form
    Dim primero As Boolean
    'Indica si el cuadro del listview esta marcado
    Dim bOWCheck() As Boolean
    'Permisos de todos los usuarios y grupos cargados
    Dim TodosPermisos As New List(Of Permissions)
    ' Usuario/Grupo que se ha seleccionado
    Dim seleccionado As Integer = 0
    'Se quieren eliminr usuarios de la lista
    Dim usersremove As Boolean = False
    'Se quieren añadir usuarios a la lista
    Dim usersadd As Boolean = False
    'Se quieren cambiar valores de permisos
    Dim permisChange As Boolean = False
    'usuario a añadir
    Dim Objeto As String
#End Region

    Friend Sub LoadU(ByVal User As String)
        UsuarioToGrant = User
    End Sub
    ''' <summary>
    ''' Must run before the form loads, because PermisosBuzon_Load reads Usuario straight away to
    ''' fetch the mailbox ACL. Every later read and write uses this same owner.
    ''' </summary>
    Friend Sub LoadUser(ByVal User As String)
        Usuario = User
    End Sub
    ''' <summary>
    ''' AddButton_Click reads Objeto after the Añadir dialog closes. A non-empty value there is the
    ''' name added as a new principal row.
    ''' </summary>
    Friend Sub LoadObjeto(ByVal obje As String)
        Objeto = obje
    End Sub
    ''' <summary>
    ''' Runs while primero is True, so selection and mouse events raised while the lists are filled
    ''' are ignored; primero is cleared near the end. Errors reading single permissions are gathered
    ''' in Log and written once at the end. A failure to list the names closes the form instead.
    ''' </summary>
    Private Sub PermisosBuzon_Load(sender As Object, e As EventArgs) Handles MyBase.Load
#Region "Declaraciones"
        Dim toReturn As IList(Of String)
        Dim Log As String
        Dim err As Boolean = False
#End Region

        'Actualizamos estado
        primero = True

        ' Cargamos la lista con los nombres de usuarios y grupos
        UsersListView.ShowItemToolTips = True
        UsersListView.View = View.Details
        ' A single column holds the principal names. Details view is needed for the columns to
        ' show.
        UsersListView.Columns.Add("", 380, HorizontalAlignment.Left)

        Try
            ' Names of the principals that hold entries in the owner's ACL. One list row is made
            ' for each returned name.
            toReturn = MailClass.GetDaclNames(Usuario)
        Catch ex As Exception
            MsgBox("Error al obtener los objetos que poseen permisos sobre el buzón del usuario " + ex.Message)
            Log = Log + vbNewLine + "Error al obtener los objetos que poseen permisos sobre el buzón del usuario " + Usuario + ex.Message
            err = True
            ' With no list of names there is nothing to show: the error is logged and the window
            ' closes.
            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", Log, False, MessageBoxIcon.Information)
            Me.Close()
            Exit Sub
        End Try

        ' Rows are added in the returned order; Sort below may reorder them.
        For i As Integer = 0 To toReturn.Count - 1
            Dim lvitem As New ListViewItem(toReturn.Item(i))
            UsersListView.Items.Add(lvitem)
        Next

        ' Sorting happens before any permission is read, so index 0 used below is the first row as
        ' it is displayed.
        UsersListView.Sort()

        ' Creamos las columnas del otro listview
        Dim ft As Font = New Font("Wingdings", 12, FontStyle.Regular)
        ' These widths drive WhichCell: with 208, 50 and 50, the Allow cell spans X 208 to 258 and
        ' the Deny cell spans 258 to 308.
        UsersView.Columns.Add("Permiso", 208, HorizontalAlignment.Left)
        UsersView.Columns.Add("Allow", 50, HorizontalAlignment.Center)
        UsersView.Columns.Add("Deny", 50, HorizontalAlignment.Center)
        'Añadimos los items de la lista a elegir los permisos
        Dim str(5) As String
        ' The captions are passed to GetAcePermission, AddAceToDacl and RemoveAceFromDacl as the
        ' permission name, so changing a caption changes what MailClass is asked for. Row order
        ' fixes the perms index of each permission.
        str(0) = "Borrado de la memoria del buzón"
        str(1) = "Permisos de lectura"
        str(2) = "Permisos de modificación"
        str(3) = "Tomar posesión"
        str(4) = "Acceso total al buzón"
        With UsersView
            For i As Integer = 0 To 4
                .Items.Add(str(i))
                ' Per-subitem colours and fonts take effect only with UseItemStyleForSubItems off.
                ' Both check cells use the Wingdings font and start as Chr(168), the value the
                ' code treats as unset.
                .Items(i).UseItemStyleForSubItems = False
                .Items(i).SubItems.Add(Chr(168))
                .Items(i).SubItems.Add(Chr(168))
                .Items(i).SubItems(1).ForeColor = Color.Black
                .Items(i).SubItems(1).Font = ft
                .Items(i).SubItems(2).ForeColor = Color.Black
                .Items(i).SubItems(2).Font = ft
                ' ReDim without Preserve reallocates the array on each pass, so after the loop
                ' bOWCheck holds indexes 0 to 4, all False.
                ReDim bOWCheck(i)
            Next
        End With

        'Creamos las estructuras donde guardaremos los permisos como allow o deny de su acle
        Dim c As Integer = 0
        ' Five slots, one per grid row. A slot whose read fails keeps its default False flags.
        Dim permisosAD(4) As allowDeny
        For j As Integer = 0 To 4
            Try
                ' c stays 0, so only the first listed principal is read here; the others are read
                ' when first selected in UsersListView_SelectedIndexChanged. The result is used as
                ' 0 allow, 1 deny, 2 fixed allow and 3 fixed deny.
                Dim DaclType As Boolean() = MailClass.GetAcePermission(UsersListView.Items(c).Text, Usuario, UsersView.Items(j).SubItems(0).Text)
                permisosAD(j).fijoA = DaclType(2)
                permisosAD(j).fijoD = DaclType(3)
                If DaclType(0) = True Then
                    permisosAD(j).allow = True
                Else
                    permisosAD(j).allow = False
                End If
                If DaclType(1) = True Then
                    permisosAD(j).deny = True
                Else
                    permisosAD(j).deny = False
                End If
            Catch ex As Exception
                ' A failed read of one permission is shown and logged, and the loop goes on with
                ' the next permission.
                MsgBox("Error al obtener el permiso " + UsersView.Items(j).SubItems(0).Text + " para el objeto " + UsersListView.Items(c).Text + " sobre el buzón del usuario " + ex.Message)
                Log = Log + vbNewLine + "Error al obtener el permiso " + UsersView.Items(j).SubItems(0).Text + " para el objeto " + UsersListView.Items(c).Text + " sobre el buzón del usuario " + Usuario + ex.Message
                err = True
            End Try
        Next

        ' The entry is cached even when some reads failed. Its modificado is False, so the modify
        ' pass writes nothing for it until the grid is clicked.
        Dim tpermiso As New Permissions
        tpermiso.perms = permisosAD
        tpermiso.usuario = UsersListView.Items(c).Text
        tpermiso.modificado = False
        TodosPermisos.Add(tpermiso)

        ' Cuando se carga initComponents
        If TodosPermisos.Count <> 0 Then
            'Seleccionamos el primer elemento
            Me.UGNameLabel.Text = TodosPermisos(0).usuario

            ' Rendering rule used throughout. A set flag shows Chr(254), in DarkGray when fixed
            ' and Black otherwise; an unset flag shows Chr(168) in Black. DarkGray is the marker
            ' MouseUp checks to block edits.
            For i As Integer = 0 To 4

                If TodosPermisos(0).perms(i).allow Then
                    UsersView.Items(i).SubItems(1).Text = Chr(254)
                    If TodosPermisos(0).perms(i).fijoA Then
                        UsersView.Items(i).SubItems(1).ForeColor = Color.DarkGray
                    Else
                        UsersView.Items(i).SubItems(1).ForeColor = Color.Black
                    End If
                Else
                    UsersView.Items(i).SubItems(1).ForeColor = Color.Black
                    UsersView.Items(i).SubItems(1).Text = Chr(168)
                End If

                If TodosPermisos(0).perms(i).deny Then
                    UsersView.Items(i).SubItems(2).Text = Chr(254)
                    If TodosPermisos(0).perms(i).fijoD Then
                        UsersView.Items(i).SubItems(2).ForeColor = Color.DarkGray
                    Else
                        UsersView.Items(i).SubItems(2).ForeColor = Color.Black
                    End If
                Else
                    UsersView.Items(i).SubItems(2).ForeColor = Color.Black
                    UsersView.Items(i).SubItems(2).Text = Chr(168)
                End If
            Next
        End If
        ' Editing starts here. Clearing primero enables the selection and click handlers, and the
        ' three change flags start False, so Apply and Accept run no pass until something changes.
        primero = False
        usersremove = False
        usersadd = False
        permisChange = False

        ' Per-permission read errors reach the log file once, here; the form still opens with
        ' whatever was read.
        If err Then
            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", Log, False, MessageBoxIcon.Information)
        End If
        ' Both writing buttons stay disabled until a click, an add or a remove enables them.
        AcceptButton.Enabled = False
        ApplyButton.Enabled = False
        CancelButton.Enabled = True

    End Sub
    ''' <summary>
    ''' Toggles the clicked Allow or Deny cell of the shown principal and mirrors the change into
    ''' its cached entry. Allow and deny are kept exclusive unless the opposite side is fixed. The
    ''' cached entry is found by the name in UGNameLabel; if several entries match, the last one
    ''' wins, and with none iPermis stays 0.
    ''' </summary>
    Private Sub UsersView_MouseUp(sender As Object, e As MouseEventArgs) Handles UsersView.MouseUp

#Region "Declaraciones"
        Dim Cell As MyCell
        Dim iPermis As Integer
#End Region

        ' Events raised during form setup are ignored.
        If Not primero Then
            'Actualizamos estado de cambiar permisos
            permisChange = True
            'Nombre del usuario Seleccionado
            Dim SelectedCompName As String = UGNameLabel.Text
            'posicion en la lista de todos los permisos del user seleccionado
            iPermis = 0

            For j As Integer = 0 To TodosPermisos.Count - 1
                ' Lookup by the displayed name. The loop does not stop at the first match.
                If TodosPermisos.Item(j).usuario = SelectedCompName Then
                    iPermis = j
                End If
            Next

            'Obtenemos la columna y la fila seleccionada
            Cell = WhichCell(UsersView, e.X, e.Y)
            ' A release right of the last column (Col 0) names no cell.
            If Cell.Col = 0 Then Exit Sub

            'Click no se puede hacer sobre permisos no asignables
            If UsersView.Items(Cell.Row).SubItems(Cell.Col - 1).ForeColor <> Color.DarkGray Then

                ' A DarkGray cell is fixed and is left alone. Column 1 (the name) passes the
                ' colour test but toggles nothing, yet the code below still marks the entry
                ' modified and enables the buttons.
                If Cell.Col = 2 Or Cell.Col = 3 Then
                    ' A click clears the clicked cell when it shows a tick (Chr(254)); otherwise
                    ' the click sets it.
                    If UsersView.Items(Cell.Row).SubItems(Cell.Col - 1).Text = Chr(254) Then
                        ' Clearing one side leaves the opposite side as it was.
                        UsersView.Items(Cell.Row).SubItems(Cell.Col - 1).Text = Chr(168)
                        If Cell.Col = 2 Then
                            TodosPermisos(iPermis).perms(Cell.Row).allow = False
                        Else
                            TodosPermisos(iPermis).perms(Cell.Row).deny = False
                        End If
                        ' bOWCheck records the state last written for the row.
                        bOWCheck(Cell.Row) = False
                    Else
                        ' Setting one side clears the opposite side in both the grid and the
                        ' cache, unless that side is fixed (DarkGray); in that case both flags
                        ' stay set. Example: a click on an unset Allow (Col 2), on a row whose
                        ' Deny is set and Black, sets allow True and deny False.
                        UsersView.Items(Cell.Row).SubItems(Cell.Col - 1).Text = Chr(254)
                        If Cell.Col = 2 Then
                            If UsersView.Items(Cell.Row).SubItems(2).ForeColor <> Color.DarkGray Then
                                UsersView.Items(Cell.Row).SubItems(2).Text = Chr(168)
                                TodosPermisos(iPermis).perms(Cell.Row).deny = False
                            End If
                            TodosPermisos(iPermis).perms(Cell.Row).allow = True
                            bOWCheck(Cell.Row) = True
                        Else
                            If UsersView.Items(Cell.Row).SubItems(1).ForeColor <> Color.DarkGray Then
                                UsersView.Items(Cell.Row).SubItems(1).Text = Chr(168)
                                TodosPermisos(iPermis).perms(Cell.Row).allow = False
                            End If
                            TodosPermisos(iPermis).perms(Cell.Row).deny = True
                            bOWCheck(Cell.Row) = True
                        End If
                    End If
                End If

                'Si el registro ha sido modificado (clicado sobre él entonces actualizamos el estado) 
                If Not TodosPermisos(iPermis).modificado Then
                    Dim tempPermission As New Permissions
                    tempPermission.modificado = True
                    tempPermission.usuario = TodosPermisos(iPermis).usuario
                    tempPermission.perms = TodosPermisos(iPermis).perms
                    TodosPermisos.RemoveAt(iPermis)
                    TodosPermisos.Add(tempPermission)
                End If

                'Ya se pudo realizar un click, se puede actualizar o aceptar los permisos como se ve convenientes
                AcceptButton.Enabled = True
                ' Any accepted click makes Apply and Accept available, even when the same click
                ' undid an earlier one.
                ApplyButton.Enabled = True
                CancelButton.Enabled = True
            End If
        End If

    End Sub
    ''' <summary>
    ''' Maps a mouse X to a one-based column by adding up column widths from the left. The row comes
    ''' from the focused item, so an item must have focus. Example with widths 208, 50 and 50 and X
    ''' = 230: the first column ends at 208, so Progressor becomes 208; the second ends at 258, and
    ''' 208 &lt;= 230 &lt;= 258 gives Col 2, the Allow cell. Beyond 308 no column matches and Col
    ''' stays 0.
    ''' </summary>
    Private Function WhichCell(ByVal lvw As ListView, ByVal X As Integer, ByVal Y As Integer) As MyCell
        Dim Progressor As Integer = 0
        Dim HitPoint As Integer = 0
        For i As Integer = 0 To UsersView.Columns.Count - 1
            HitPoint += UsersView.Columns(i).Width
            ' An X that falls exactly on a boundary, such as 208, matches the column to its left
            ' because that column is tested first.
            If Progressor <= X And X <= HitPoint Then
                WhichCell.Col = i + 1
                Exit For
            Else
                Progressor += UsersView.Columns(i).Width
            End If
        Next
        ' Row 0 of the grid is the first permission caption, so Row indexes perms directly.
        WhichCell.Row = UsersView.FocusedItem.Index
        Return WhichCell
    End Function
    ''' <summary>
    ''' Shows the permissions of the selected principal. A cached entry is drawn as it stands,
    ''' including unsaved clicks. A principal not yet cached is read from the ACL, cached, and then
    ''' drawn. When nothing is selected the loop does nothing and the grid keeps its marks.
    ''' </summary>
    Private Sub UsersListView_SelectedIndexChanged(sender As Object, e As EventArgs) Handles UsersListView.SelectedIndexChanged
#Region "Declaraciones"
        Dim tPermiso As Permissions
#End Region
        If Not primero Then
            ' Cambiamos el cursos, y actualizamos el listview de permisos
            Cursor = Cursors.WaitCursor
            Dim selectedItems As ListView.SelectedListViewItemCollection = Me.UsersListView.SelectedItems
            ' Si es que hay un elemento seleccionado
            For Each selItem As ListViewItem In selectedItems

                Dim indice As Integer = 0
                ' seleccionado records the list row index of the principal shown.
                seleccionado = selItem.Index
                Me.UGNameLabel.Text = selItem.Text
                Dim creado As Boolean = False

                ' The first cached entry with the same name is used.
                For i As Integer = 0 To TodosPermisos.Count - 1
                    'Si ya existe entonces actualizamos el listview con los permisos
                    If TodosPermisos(i).usuario = selItem.Text Then
                        creado = True
                        indice = i
                        Exit For

                    End If
                Next

                ' Si no hemos creado un permiso para ese usuario
                If Not creado Then
                    'Indica la posicion que se va a crear del nuevo user
                    Dim sel As Integer = selItem.Index
                    'Estructura donde guardamos todos los permisos
                    Dim permisosAD(4) As allowDeny
                    ' Chequear cada uno de los 5 permisos
                    For j As Integer = 0 To 4
                        Try
                            ' Same read as in Load, with result elements 0 to 3 taken as allow,
                            ' deny, fixed allow and fixed deny. A failure here only shows a
                            ' message; it goes to no log, and the slot keeps False.
                            Dim DaclType As Boolean() = MailClass.GetAcePermission(UsersListView.Items(sel).Text, Usuario, UsersView.Items(j).SubItems(0).Text)
                            permisosAD(j).fijoA = DaclType(2)
                            permisosAD(j).fijoD = DaclType(3)
                            If DaclType(0) = True Then
                                permisosAD(j).allow = True
                            Else
                                permisosAD(j).allow = False
                            End If
                            If DaclType(1) = True Then
                                permisosAD(j).deny = True
                            Else
                                permisosAD(j).deny = False
                            End If
                        Catch ex As Exception
                            MsgBox("Error al obtener el permiso " + UsersView.Items(j).SubItems(0).Text + " para el objeto " + UsersListView.Items(sel).Text + " sobre el buzón del usuario " + ex.Message)
                        End Try
                    Next

                    'Creamos un permiso para el usuario seleccionado con lo obtenido directamente del Acl
                    tPermiso.perms = permisosAD
                    tPermiso.usuario = UsersListView.Items(sel).Text
                    ' The entry is cached before drawing, so a later reselection takes the cached
                    ' branch and shows any edits instead of reading the ACL again.
                    TodosPermisos.Add(tPermiso)

                    'Actualizamos estado
                    tPermiso.modificado = False

                    'Indica la posicion del permiso del usuario
                    indice = TodosPermisos.Count - 1

                    'Mostramos el nombre del usuario seleccionado
                    Me.UGNameLabel.Text = TodosPermisos(indice).usuario

                    ' Cambiamos las marcas de allow o deny
                    For i As Integer = 0 To 4
                        ' Same rendering rule as in Load.
                        If TodosPermisos(indice).perms(i).allow Then
                            UsersView.Items(i).SubItems(1).Text = Chr(254)
                            If TodosPermisos(indice).perms(i).fijoA Then
                                UsersView.Items(i).SubItems(1).ForeColor = Color.DarkGray
                            Else
                                UsersView.Items(i).SubItems(1).ForeColor = Color.Black
                            End If
                        Else
                            UsersView.Items(i).SubItems(1).Text = Chr(168)
                            UsersView.Items(i).SubItems(1).ForeColor = Color.Black
                        End If

                        If TodosPermisos(indice).perms(i).deny Then
                            UsersView.Items(i).SubItems(2).Text = Chr(254)
                            If TodosPermisos(indice).perms(i).fijoD Then
                                UsersView.Items(i).SubItems(2).ForeColor = Color.DarkGray
                            Else
                                UsersView.Items(i).SubItems(2).ForeColor = Color.Black
                            End If
                        Else
                            UsersView.Items(i).SubItems(2).Text = Chr(168)
                            UsersView.Items(i).SubItems(2).ForeColor = Color.Black
                        End If
                    Next
                Else
                    ' Cambiamos las marcas de allow o deny
                    For i As Integer = 0 To 4
                        ' Drawn from the cache, so clicks not yet written for this principal
                        ' reappear.
                        If TodosPermisos(indice).perms(i).allow Then
                            UsersView.Items(i).SubItems(1).Text = Chr(254)
                            If TodosPermisos(indice).perms(i).fijoA Then
                                UsersView.Items(i).SubItems(1).ForeColor = Color.DarkGray
                            Else
                                UsersView.Items(i).SubItems(1).ForeColor = Color.Black
                            End If
                        Else
                            UsersView.Items(i).SubItems(1).Text = Chr(168)
                            UsersView.Items(i).SubItems(1).ForeColor = Color.Black
                        End If

                        If TodosPermisos(indice).perms(i).deny Then
                            UsersView.Items(i).SubItems(2).Text = Chr(254)
                            If TodosPermisos(indice).perms(i).fijoD Then
                                UsersView.Items(i).SubItems(2).ForeColor = Color.DarkGray
                            Else
                                UsersView.Items(i).SubItems(2).ForeColor = Color.Black
                            End If
                        Else
                            UsersView.Items(i).SubItems(2).Text = Chr(168)
                            UsersView.Items(i).SubItems(2).ForeColor = Color.Black
                        End If
                    Next
                End If
            Next
            ' The cursor is restored after every selected item has been drawn.
            Cursor = Cursors.Default
        End If

    End Sub
    ''' <summary>
    ''' Asks for one more principal through the Añadir dialog. When the name is new to the list, it
    ''' adds a row and an all-unset cache entry and shows that entry. usersadd is set before the
    ''' dialog opens, so it stays True even if nothing is added; the add pass then looks only for
    ''' listed principals that are missing from the ACL.
    ''' </summary>
    Private Sub AddButton_Click(sender As Object, e As EventArgs) Handles AddButton.Click

#Region "Declaraciones"
        Dim tPermiso As Permissions
#End Region

        ' Añadir un usuario en la lista de usuarios, con lo que podemos cambiar sus permisos y por ende añadir el cambio
        usersadd = True
        Añadir.ShowDialog()
        ' The empty string means no name was chosen.
        If Objeto <> "" Then
            Dim cargar As Boolean = True
            ' Duplicate check by exact text against the rows now listed, so a name whose row was
            ' removed can be added again.
            For i As Integer = 0 To UsersListView.Items.Count - 1
                If UsersListView.Items(i).Text = Objeto Then
                    cargar = False
                End If
            Next
            If cargar Then
                ' Si no existe el objeto en la lista, entonces se añadió uno nuevo

                'Añadimos el usuario a la lista
                Dim lvitem As New ListViewItem(Objeto)
                UsersListView.Items.Add(lvitem)

                'Creamos la estructura que guardará los permisos (preseteamos para un nuevo perfil)
                Dim nuevosPermisos(6) As allowDeny
                ' The array has seven slots; indexes 0 to 4 match the grid rows and are the ones
                ' drawn and written. fijoA and fijoD stay False, so every cell of a new principal
                ' can be clicked.
                For i As Integer = 0 To 5
                    nuevosPermisos(i).allow = False
                    nuevosPermisos(i).deny = False
                Next
                tPermiso.perms = nuevosPermisos
                tPermiso.usuario = Objeto
                ' The new entry has modificado False and no ACL entry yet. The add pass of Apply
                ' or Accept writes it, because that pass picks listed principals that are absent
                ' from the ACL.
                TodosPermisos.Add(tPermiso)

                'Cambiamos el índice seleccionado
                seleccionado = TodosPermisos.Count - 1
                Me.UGNameLabel.Text = Objeto
                For i As Integer = 0 To 4
                    UsersView.Items(i).SubItems(1).Text = Chr(168)
                    UsersView.Items(i).SubItems(2).Text = Chr(168)
                    UsersView.Items(i).SubItems(1).ForeColor = Color.Black
                    UsersView.Items(i).SubItems(2).ForeColor = Color.Black
                Next

                ' Adding a principal is a pending change, so both writing buttons are enabled.
                AcceptButton.Enabled = True
                ApplyButton.Enabled = True
                CancelButton.Enabled = True

            Else
                ' Informar que el usuario o grupo ya está escogido
                MsgBox(Objeto + " ya tiene permisos")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Queues each selected principal for removal of all its mailbox entries, and drops it from the
    ''' cache and the list. The list row is removed only together with a cached entry of the same
    ''' name; a name with no cached entry is queued but its row stays. The entries are removed
    ''' later, in the remove pass of Apply or Accept.
    ''' </summary>
    Private Sub RemoveButton_Click(sender As Object, e As EventArgs) Handles RemoveButton.Click
        Dim selected As ListView.SelectedListViewItemCollection = Me.UsersListView.SelectedItems

        ' Añadimos el (los) item(s) que quieren ser eliminadas
        If selected.Count > 0 Then
            usersremove = True
            For Each lvitem In selected
                UsersToRemove.Add(lvitem.text)

                ' Removemos el permiso de los que existen
                Dim i As Integer = 0
                ' Stops at the first cached entry with the name.
                While (i <= TodosPermisos.Count - 1)
                    If TodosPermisos(i).usuario = lvitem.Text Then
                        TodosPermisos.RemoveAt(i)
                        lvitem.Remove()
                        Exit While
                    End If
                    i = i + 1
                End While

            Next

            'Cambiar seleccion a primer elemento para que no salga una excepción
            seleccionado = 0
            ' The grid is reset to the first cached entry, and UGNameLabel to its name. If none is
            ' left, both keep what they showed.
            If TodosPermisos.Count > 0 Then
                Me.UGNameLabel.Text = TodosPermisos(0).usuario
                For i As Integer = 0 To 4

                    If TodosPermisos(0).perms(i).allow Then
                        UsersView.Items(i).SubItems(1).Text = Chr(254)
                        If TodosPermisos(0).perms(i).fijoA Then
                            UsersView.Items(i).SubItems(1).ForeColor = Color.DarkGray
                        Else
                            UsersView.Items(i).SubItems(1).ForeColor = Color.Black
                        End If
                    Else
                        UsersView.Items(i).SubItems(1).ForeColor = Color.Black
                        UsersView.Items(i).SubItems(1).Text = Chr(168)
                    End If

                    If TodosPermisos(0).perms(i).deny Then
                        UsersView.Items(i).SubItems(2).Text = Chr(254)
                        If TodosPermisos(0).perms(i).fijoD Then
                            UsersView.Items(i).SubItems(2).ForeColor = Color.DarkGray
                        Else
                            UsersView.Items(i).SubItems(2).ForeColor = Color.Black
                        End If
                    Else
                        UsersView.Items(i).SubItems(2).ForeColor = Color.Black
                        UsersView.Items(i).SubItems(2).Text = Chr(168)
                    End If
                Next
            End If

            ' A queued removal is a pending change, so both writing buttons are enabled.
            AcceptButton.Enabled = True
            ApplyButton.Enabled = True
            CancelButton.Enabled = True
        End If

    End Sub
    ''' <summary>
    ''' Writes the pending changes in three passes, add, modify and remove, each gated by its flag,
    ''' logs them, and keeps the form open. A failed ACE call shows a message and goes into the log
    ''' without stopping its pass. Any other exception is logged, and the End statement then stops
    ''' the whole application.
    ''' </summary>
    Private Sub ApplyButton_Click(sender As Object, e As EventArgs) Handles ApplyButton.Click
        Try

            Cursor = Cursors.WaitCursor

            Dim ultimoEscrito As String = ""
            Dim Log As String = "---------Permisos Buzón---------" + vbNewLine + "Cambios al hacer click en el botón aplicar (Propiedades Usuario)"

            Log = Log + vbNewLine + "Dueño del buzón:" + Usuario

            'Add permissions
            If usersadd Then
                Log = Log + vbNewLine + "Añadir permisos a:"
                ' ACL names are read once before the loop, so a listed principal counts as new
                ' only if it was absent at this moment.
                Dim _dacl As IList(Of String) = MailClass.GetDaclNames(Usuario)
                ' Para cada contacto
                For p As Integer = 0 To UsersListView.Items.Count - 1
                    Dim found As Boolean = False
                    For i As Integer = 0 To _dacl.Count - 1 'Buscamos si el contacto ya tiene permisos 
                        If _dacl(i) = UsersListView.Items(p).Text Then
                            found = True
                        End If
                    Next
                    'Si no tiene permisos
                    If Not found Then
                        ' Every cached entry with this name is written.
                        For n As Integer = 0 To TodosPermisos.Count - 1
                            If TodosPermisos(n).usuario = UsersListView.Items(p).Text Then
                                Log = Log + vbNewLine + UsersListView.Items(p).Text
                                ' For each permission, Allow is written when allow is set, and
                                ' Deny only when allow is not set. A slot with both flags set
                                ' writes just the Allow entry.
                                For j As Integer = 0 To 4
                                    If TodosPermisos(n).perms(j).allow = True Then
                                        Try
                                            ' The caption of grid row j names the permission, and
                                            ' "Allow" or "deny" gives the type of entry.
                                            MailClass.AddAceToDacl(UsersListView.Items(p).Text, Usuario, UsersView.Items(j).SubItems(0).Text, "Allow")
                                        Catch ex As Exception
                                            MsgBox("Error al añadir un permiso al buzón para " + UsersListView.Items(p).Text + ex.Message)
                                            Log = Log + vbNewLine + "Error: al añadir un permiso al buzón para " + UsersListView.Items(p).Text + ex.Message
                                        End Try
                                    ElseIf TodosPermisos(n).perms(j).deny = True Then
                                        Try
                                            MailClass.AddAceToDacl(UsersListView.Items(p).Text, Usuario, UsersView.Items(j).SubItems(0).Text, "deny")
                                        Catch ex As Exception
                                            MsgBox("Error al añadir un permiso al buzón para " + UsersListView.Items(p).Text + ex.Message)
                                            Log = Log + vbNewLine + "Error: al añadir un permiso al buzón para " + UsersListView.Items(p).Text + ex.Message
                                        End Try
                                    End If
                                Next
                                ' ultimoEscrito ends up holding only the last principal written in
                                ' this pass, and the modify pass skips that name.
                                ultimoEscrito = TodosPermisos(n).usuario
                            End If
                        Next

                    End If

                Next
            End If
            'Modify those that have been modified.
            If permisChange Then
                Log = Log + vbNewLine + "Modificar permisos:"
                ' The ACL is read again after the add pass. Principals just added now count as
                ' present and reach the modify pass, except the one named in ultimoEscrito.
                Dim _dacl As IList(Of String) = MailClass.GetDaclNames(Usuario)
                ' Para cada contacto
                For p As Integer = 0 To UsersListView.Items.Count - 1
                    Dim found As Boolean = False
                    For i As Integer = 0 To _dacl.Count - 1 'Buscamos si el contacto ya tiene permisos 
                        If _dacl(i) = UsersListView.Items(p).Text Then
                            found = True
                        End If
                    Next
                    'Si tiene permisos
                    If found Then
                        ' The modify pass handles cached entries with modificado True whose name
                        ' is in the fresh ACL and differs from ultimoEscrito. For each of the five
                        ' permissions it reads the live entry, then adds or removes Allow and Deny
                        ' until both match the cache. Example: cache allow True, deny False
                        ' against live allow False, deny True gives one AddAceToDacl with Allow
                        ' and one RemoveAceFromDacl with deny.
                        For s As Integer = 0 To TodosPermisos.Count - 1
                            If Not ultimoEscrito = UsersListView.Items(p).Text Then
                                If TodosPermisos(s).usuario = UsersListView.Items(p).Text And TodosPermisos(s).modificado Then
                                    ' For each permission, we will check if the permission was turned on or off.
                                    For k As Integer = 0 To 4
                                        ' Read per permission right before the decision, so the
                                        ' comparison uses the live state rather than the values
                                        ' cached at selection. An exception from this read is
                                        ' outside the inner handlers and reaches the outer Catch.
                                        Dim aclActual As Boolean() = MailClass.GetAcePermission(UsersListView.Items(p).Text, Usuario, UsersView.Items(k).SubItems(0).Text)

                                        If TodosPermisos(s).perms(k).allow Then
                                            If Not aclActual(0) Then
                                                Log = Log + vbNewLine + "Añadir permiso a:" + UsersListView.Items(p).Text
                                                Try
                                                    MailClass.AddAceToDacl(UsersListView.Items(p).Text, Usuario, UsersView.Items(k).SubItems(0).Text, "Allow")
                                                Catch ex As Exception
                                                    MsgBox("Error al añadir un permiso al buzón para " + UsersListView.Items(p).Text + ex.Message)
                                                    Log = Log + vbNewLine + "Error: al añadir un permiso al buzón para " + UsersListView.Items(p).Text + ex.Message
                                                End Try
                                            End If
                                        End If
                                        If Not TodosPermisos(s).perms(k).allow Then
                                            If aclActual(0) Then
                                                Log = Log + vbNewLine + "Quitar permiso a:" + UsersListView.Items(p).Text
                                                Try
                                                    MailClass.RemoveAceFromDacl(UsersListView.Items(p).Text, Usuario, UsersView.Items(k).SubItems(0).Text, "Allow")
                                                Catch ex As Exception
                                                    MsgBox("Error al quitar un permiso al buzón para " + UsersListView.Items(p).Text + ex.Message)
                                                    Log = Log + vbNewLine + "Error: al quitar un permiso al buzón para " + UsersListView.Items(p).Text + ex.Message
                                                End Try
                                            End If
                                        End If
                                        If TodosPermisos(s).perms(k).deny Then
                                            If Not aclActual(1) Then
                                                Try
                                                    Log = Log + vbNewLine + "Añadir permiso a:" + UsersListView.Items(p).Text
                                                    MailClass.AddAceToDacl(UsersListView.Items(p).Text, Usuario, UsersView.Items(k).SubItems(0).Text, "deny")
                                                Catch ex As Exception
                                                    MsgBox("Error al añadir un permiso al buzón para " + UsersListView.Items(p).Text + ex.Message)
                                                    Log = Log + vbNewLine + "Error: al añadir un permiso al buzón para " + UsersListView.Items(p).Text + ex.Message
                                                End Try
                                            End If
                                        End If
                                        If Not TodosPermisos(s).perms(k).deny Then
                                            If aclActual(1) Then
                                                Log = Log + vbNewLine + "Quitar permiso a:" + UsersListView.Items(p).Text
                                                Try
                                                    MailClass.RemoveAceFromDacl(UsersListView.Items(p).Text, Usuario, UsersView.Items(k).SubItems(0).Text, "deny")
                                                Catch ex As Exception
                                                    MsgBox("Error al quitar un permiso al buzón para " + UsersListView.Items(p).Text + ex.Message)
                                                    Log = Log + vbNewLine + "Error: al quitar un permiso al buzón para " + UsersListView.Items(p).Text + ex.Message
                                                End Try
                                            End If
                                        End If
                                    Next
                                    ' Una vez realizado el cambio en el Dacl, se actualiza las 'posiciones' de los permisos
                                    ' Se llama porque en base a ese índice realizan los cambios en el listview de principal
                                    Dim tPermiso As New Permissions
                                    ' Once written, the entry is rebuilt with modificado False and
                                    ' moved to the end, as in MouseUp, so a later Apply does not
                                    ' write it again unless it is clicked anew.
                                    tPermiso.modificado = False
                                    tPermiso.usuario = TodosPermisos(s).usuario
                                    tPermiso.perms = TodosPermisos(s).perms
                                    TodosPermisos.RemoveAt(s)
                                    TodosPermisos.Add(tPermiso)
                                End If
                            End If
                        Next
                    End If
                Next

            End If
            ' RemoveAcesMailbox is called once for each queued name, to drop all of that
            ' principal's entries on the mailbox.
            If usersremove Then
                Log = Log + vbNewLine + "Quitar todos los permisos a:"
                For n As Integer = 0 To UsersToRemove.Count - 1
                    Log = Log + vbNewLine + UsersToRemove(n)
                    Try
                        MailClass.RemoveAcesMailbox(UsersToRemove(n), Usuario)
                    Catch ex As Exception
                        MsgBox("Error al quitar todos los permisos sobre el buzón para " + UsersToRemove(n) + ex.Message)
                        Log = Log + vbNewLine + "Error: al quitar un permiso al buzón para " + UsersToRemove(n) + ex.Message
                    End Try
                Next
            End If
            ' The log is written once, after all three passes.
            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", Log, False, MessageBoxIcon.Information)

            ' Clearing the flags means the next Apply runs only the passes whose flag has been set
            ' again since.
            permisChange = False
            usersremove = False
            usersadd = False
            AcceptButton.Enabled = True
            ' Apply stays disabled until the next change, while Accept stays available to close
            ' the form.
            ApplyButton.Enabled = False
            CancelButton.Enabled = True

            Cursor = Cursors.Default

        Catch ex As Exception
            ' The End statement terminates the application at once, so the form's closing handlers
            ' do not run.
            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", String.Format("Error  – ‘{0}’", ex.Message), False, MessageBoxIcon.Information)
            End
        End Try
    End Sub
    ''' <summary>
    ''' Discards every pending click, addition and queued removal without touching the ACL. Both
    ''' lists and the cache are emptied before the form closes.
    ''' </summary>
    Private Sub CancelButton_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        UsersListView.Clear()
        UsersView.Clear()
        TodosPermisos.Clear()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs the same add, modify and remove passes as ApplyButton_Click, but counts failures in err
    ''' and closes the form only when none occurred. Unlike Apply, it resets neither the change
    ''' flags nor modificado, so after a failure a second Accept repeats the modify pass against the
    ''' live ACL.
    ''' </summary>
    Private Sub AcceptButton_Click(sender As Object, e As EventArgs) Handles AcceptButton.Click
        Try


            Cursor = Cursors.WaitCursor

            Dim ultimoEscrito As String = ""
            Dim err As Boolean = False
            Dim Log As String = "---------Permisos Buzón---------" + vbNewLine + "Cambios al hacer click en el botón aplicar (Propiedades Usuario)"

            Log = Log + vbNewLine + "Dueño del buzón:" + Usuario

            ' Add pass, as in Apply: each listed principal absent from the ACL gets one entry for
            ' each set permission, Allow taking precedence over Deny.
            If usersadd Then
                Log = Log + vbNewLine + "Añadir permisos a:"
                Dim _dacl As IList(Of String) = MailClass.GetDaclNames(Usuario)
                ' Para cada contacto
                For p As Integer = 0 To UsersListView.Items.Count - 1
                    Dim found As Boolean = False
                    For i As Integer = 0 To _dacl.Count - 1 'Buscamos si el contacto ya tiene permisos 
                        If _dacl(i) = UsersListView.Items(p).Text Then
                            found = True
                        End If
                    Next
                    'Si no tiene permisos
                    If Not found Then
                        For n As Integer = 0 To TodosPermisos.Count - 1
                            If TodosPermisos(n).usuario = UsersListView.Items(p).Text Then
                                Log = Log + vbNewLine + UsersListView.Items(p).Text
                                For j As Integer = 0 To 4
                                    If TodosPermisos(n).perms(j).allow = True Then
                                        Try
                                            MailClass.AddAceToDacl(UsersListView.Items(p).Text, Usuario, UsersView.Items(j).SubItems(0).Text, "Allow")
                                        Catch ex As Exception
                                            MsgBox("Error al añadir un permiso al buzón para " + UsersListView.Items(p).Text + ex.Message)
                                            Log = Log + vbNewLine + "Error: al añadir un permiso al buzón para " + UsersListView.Items(p).Text + ex.Message
                                            ' err marks a failed write so that the form stays open
                                            ' at the end.
                                            err = True
                                        End Try
                                    ElseIf TodosPermisos(n).perms(j).deny = True Then
                                        Try
                                            MailClass.AddAceToDacl(UsersListView.Items(p).Text, Usuario, UsersView.Items(j).SubItems(0).Text, "deny")
                                        Catch ex As Exception
                                            MsgBox("Error al añadir un permiso al buzón para " + UsersListView.Items(p).Text + ex.Message)
                                            Log = Log + vbNewLine + "Error: al añadir un permiso al buzón para " + UsersListView.Items(p).Text + ex.Message
                                            err = True
                                        End Try
                                    End If
                                Next
                                ' As in Apply, the last principal written here is left out of the
                                ' modify pass.
                                ultimoEscrito = TodosPermisos(n).usuario
                            End If
                        Next
                    End If
                Next
            End If
            'Modify those that have been modified.
            If permisChange Then
                Log = Log + vbNewLine + "Modificar permisos:"
                ' Read after the add pass, so principals written just above now count as present.
                Dim _dacl As IList(Of String) = MailClass.GetDaclNames(Usuario)
                ' Para cada contacto
                For p As Integer = 0 To UsersListView.Items.Count - 1
                    Dim found As Boolean = False
                    For i As Integer = 0 To _dacl.Count - 1 'Buscamos si el contacto ya tiene permisos 
                        If _dacl(i) = UsersListView.Items(p).Text Then
                            found = True
                        End If
                    Next
                    'Si tiene permisos
                    If found Then
                        For s As Integer = 0 To TodosPermisos.Count - 1
                            If Not ultimoEscrito = UsersListView.Items(p).Text Then
                                If TodosPermisos(s).usuario = UsersListView.Items(p).Text And TodosPermisos(s).modificado Then
                                    ' For each permission, we will check if the permission was turned on or off.
                                    For k As Integer = 0 To 4
                                        ' Live state read per permission, as in Apply, so only
                                        ' real differences are written.
                                        Dim aclActual As Boolean() = MailClass.GetAcePermission(UsersListView.Items(p).Text, Usuario, UsersView.Items(k).SubItems(0).Text)

                                        If TodosPermisos(s).perms(k).allow Then
                                            If Not aclActual(0) Then
                                                Log = Log + vbNewLine + "Añadir permiso a:" + UsersListView.Items(p).Text
                                                Try
                                                    MailClass.AddAceToDacl(UsersListView.Items(p).Text, Usuario, UsersView.Items(k).SubItems(0).Text, "Allow")
                                                Catch ex As Exception
                                                    MsgBox("Error al añadir un permiso al buzón para " + UsersListView.Items(p).Text + ex.Message)
                                                    Log = Log + vbNewLine + "Error: al añadir un permiso al buzón para " + UsersListView.Items(p).Text + ex.Message
                                                    err = True
                                                End Try
                                            End If
                                        End If
                                        If Not TodosPermisos(s).perms(k).allow Then
                                            If aclActual(0) Then
                                                Log = Log + vbNewLine + "Quitar permiso a:" + UsersListView.Items(p).Text
                                                Try
                                                    MailClass.RemoveAceFromDacl(UsersListView.Items(p).Text, Usuario, UsersView.Items(k).SubItems(0).Text, "Allow")
                                                Catch ex As Exception
                                                    MsgBox("Error al quitar un permiso al buzón para " + UsersListView.Items(p).Text + ex.Message)
                                                    Log = Log + vbNewLine + "Error: al quitar un permiso al buzón para " + UsersListView.Items(p).Text + ex.Message
                                                    err = True
                                                End Try
                                            End If
                                        End If
                                        If TodosPermisos(s).perms(k).deny Then
                                            If Not aclActual(1) Then
                                                Log = Log + vbNewLine + "Añadir permiso a:" + UsersListView.Items(p).Text
                                                Try
                                                    MailClass.AddAceToDacl(UsersListView.Items(p).Text, Usuario, UsersView.Items(k).SubItems(0).Text, "deny")
                                                Catch ex As Exception
                                                    MsgBox("Error al añadir un permiso al buzón para " + UsersListView.Items(p).Text + ex.Message)
                                                    Log = Log + vbNewLine + "Error: al añadir un permiso al buzón para " + UsersListView.Items(p).Text + ex.Message
                                                    err = True
                                                End Try
                                            End If
                                        End If
                                        If Not TodosPermisos(s).perms(k).deny Then
                                            If aclActual(1) Then
                                                Log = Log + vbNewLine + "Quitar permiso a:" + UsersListView.Items(p).Text
                                                Try
                                                    MailClass.RemoveAceFromDacl(UsersListView.Items(p).Text, Usuario, UsersView.Items(k).SubItems(0).Text, "deny")
                                                Catch ex As Exception
                                                    MsgBox("Error al quitar un permiso al buzón para " + UsersListView.Items(p).Text + ex.Message)
                                                    Log = Log + vbNewLine + "Error: al quitar un permiso al buzón para " + UsersListView.Items(p).Text + ex.Message
                                                    err = True
                                                End Try
                                            End If
                                        End If
                                    Next

                                End If
                            End If
                        Next
                    End If
                Next
            End If
            If usersremove Then
                Log = Log + vbNewLine + "Quitar todos los permisos a:"
                ' As in Apply, one call per queued principal; a failure keeps the dialog open.
                For n As Integer = 0 To UsersToRemove.Count - 1
                    Log = Log + vbNewLine + UsersToRemove(n)
                    Try
                        MailClass.RemoveAcesMailbox(UsersToRemove(n), Usuario)
                    Catch ex As Exception
                        MsgBox("Error al quitar todos los permisos sobre el buzón para " + UsersToRemove(n) + ex.Message)
                        Log = Log + vbNewLine + "Error: al quitar un permiso al buzón para " + UsersToRemove(n) + ex.Message
                        err = True
                    End Try
                Next
            End If
            Cursor = Cursors.Default
            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", Log, False, MessageBoxIcon.Information)

            ' Any failed write keeps the dialog open after its error boxes, with its rows. With
            ' none, the rows, columns and cached permissions are dropped and the form closes.
            If Not err Then
                UsersView.Clear()
                UsersListView.Clear()
                TodosPermisos.Clear()
                Me.Close()
            End If

        Catch ex As Exception
            ' As in Apply, an unexpected exception is logged and End then stops the application.
            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", String.Format("Error  – ‘{0}’", ex.Message), False, MessageBoxIcon.Information)
            End
        End Try
    End Sub
End Class
