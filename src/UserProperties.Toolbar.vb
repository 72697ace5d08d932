Partial Public Class UserProperties
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Shows only AccountPanel. Every navigation handler in this class repeats the full list of
    ''' panels, so a newly added panel has to be hidden in each of them. Otherwise two panels docked
    ''' to fill could be visible and overlap.
    ''' </summary>
    Private Sub AccountToolStripButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AccountToolStripButton.Click
        GeneralPanel.Visible = False
        AccountPanel.Dock = DockStyle.Fill
        AccountPanel.Visible = True
        ProfilePanel.Visible = False
        ExchGneralPanel.Visible = False
        EchMailPanel.Visible = False
        EchGenFeaturesPanel.Visible = False
        ExchAdvFeaturesPanel.Visible = False
        ObjectPanel.Visible = False
        MemberOfPanel.Visible = False
        SecurityPanel.Visible = False

    End Sub

    ''' <summary>
    ''' Same page switch as the account handler, showing ProfilePanel.
    ''' </summary>
    Private Sub ProfileToolStripButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProfileToolStripButton.Click
        GeneralPanel.Visible = False
        ProfilePanel.Dock = DockStyle.Fill
        AccountPanel.Visible = False
        ProfilePanel.Visible = True
        ExchGneralPanel.Visible = False
        EchMailPanel.Visible = False
        EchGenFeaturesPanel.Visible = False
        ExchAdvFeaturesPanel.Visible = False
        ObjectPanel.Visible = False
        MemberOfPanel.Visible = False
        SecurityPanel.Visible = False
    End Sub

    ''' <summary>
    ''' Same page switch, showing GeneralPanel.
    ''' </summary>
    Private Sub GeneralStripButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles GeneralStripButton.Click
        GeneralPanel.Visible = True
        GeneralPanel.Dock = DockStyle.Fill
        AccountPanel.Visible = False
        ProfilePanel.Visible = False
        ExchGneralPanel.Visible = False
        EchMailPanel.Visible = False
        EchGenFeaturesPanel.Visible = False
        ExchAdvFeaturesPanel.Visible = False
        ObjectPanel.Visible = False
        MemberOfPanel.Visible = False
        SecurityPanel.Visible = False
    End Sub

    ''' <summary>
    ''' Same page switch, showing MemberOfPanel.
    ''' </summary>
    Private Sub MemberOfToolStripButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MemberOfToolStripButton.Click
        GeneralPanel.Visible = False
        MemberOfPanel.Dock = DockStyle.Fill
        AccountPanel.Visible = False
        ProfilePanel.Visible = False
        ExchGneralPanel.Visible = False
        EchMailPanel.Visible = False
        EchGenFeaturesPanel.Visible = False
        ExchAdvFeaturesPanel.Visible = False
        ObjectPanel.Visible = False
        MemberOfPanel.Visible = True
        SecurityPanel.Visible = False
    End Sub

    ''' <summary>
    ''' Same page switch, showing ObjectPanel.
    ''' </summary>
    Private Sub ObjectToolStripButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ObjectToolStripButton.Click
        GeneralPanel.Visible = False
        ObjectPanel.Dock = DockStyle.Fill
        AccountPanel.Visible = False
        ProfilePanel.Visible = False
        ExchGneralPanel.Visible = False
        EchMailPanel.Visible = False
        EchGenFeaturesPanel.Visible = False
        ExchAdvFeaturesPanel.Visible = False
        ObjectPanel.Visible = True
        MemberOfPanel.Visible = False
        SecurityPanel.Visible = False
    End Sub
    ''' <summary>
    ''' Loads permissions on the first visit, then always ends by showing SecurityPanel. On later
    ''' visits only the final block runs, so the lists keep what the first load put in them.
    ''' </summary>
    Private Sub SecurityToolStripButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SecurityToolStripButton.Click
        Dim logMsg As String
        ' PrimeraSeguridad is cleared only when the load reaches its end. If no names are found
        ' the method exits early with the flag still set, so the next click tries the whole load
        ' again.
        If PrimeraSeguridad Then
            primera = True
            Me.Cursor = Cursors.WaitCursor
            ' This DN is the object every permission lookup below is asked about.
            Dim DN As String = GenericClass.GetDN(Usuario)
            UsersGroupsListView.ShowItemToolTips = True
            UsersGroupsListView.View = View.Details
            ' Clear also removes the columns, so the single name column is added again right after
            ' it.
            UsersGroupsListView.Clear()
            UsersGroupsListView.Columns.Add("", 380, HorizontalAlignment.Left)
            Try
                ' One list item is added per returned name, in returned order. The order changes
                ' when sorting is switched on below.
                Dim Nombres As Collections.Generic.IList(Of String) = MailClass.GetDaclNamesNT(Usuario)
                For i = 0 To Nombres.Count - 1
                    Dim item As New ListViewItem(Nombres(i))
                    UsersGroupsListView.Items.Add(item)
                Next
            Catch ex As Exception
                ' After this error the method still goes on to build the permission list if any
                ' names were loaded. It does not return here.
                MsgBox("Error al obtener los objetos con permisos sobre el usuario " + ex.Message)
                logMsg += vbNewLine + "Error al obtener los objetos con permisos sobre el usuario de " + Usuario + ex.Message
                ' The log is written to a Log path under the application directory.
                GenericClass.Log(My.Application.Info.DirectoryPath + "\Log", logMsg, False, MessageBoxIcon.Information)
                ' The security panel is shown here too, so the user lands on it even though the
                ' name lookup failed.
                GeneralPanel.Visible = False
                SecurityPanel.Dock = DockStyle.Fill
                AccountPanel.Visible = False
                ProfilePanel.Visible = False
                ExchGneralPanel.Visible = False
                EchMailPanel.Visible = False
                EchGenFeaturesPanel.Visible = False
                ExchAdvFeaturesPanel.Visible = False
                ObjectPanel.Visible = False
                MemberOfPanel.Visible = False
                SecurityPanel.Visible = True
            End Try
            ' Turning on ascending sorting reorders the existing items. Item 0, which is read
            ' later, is therefore the alphabetically first name, not the first one returned.
            UsersGroupsListView.Sorting = System.Windows.Forms.SortOrder.Ascending
            If UsersGroupsListView.Items.Count = 0 Then
                primera = False
                Me.Cursor = Cursors.Default
                GeneralPanel.Visible = False
                SecurityPanel.Dock = DockStyle.Fill
                AccountPanel.Visible = False
                ProfilePanel.Visible = False
                ExchGneralPanel.Visible = False
                EchMailPanel.Visible = False
                EchGenFeaturesPanel.Visible = False
                ExchAdvFeaturesPanel.Visible = False
                ObjectPanel.Visible = False
                MemberOfPanel.Visible = False
                SecurityPanel.Visible = True
                Exit Sub
            End If

            Dim fontAllowDeny As New Font("Wingdings", 12, FontStyle.Regular)
            PermisListView.Columns.Add("Permiso", 280, HorizontalAlignment.Left)
            PermisListView.Columns.Add("Allow", 50, HorizontalAlignment.Center)
            PermisListView.Columns.Add("Deny", 50, HorizontalAlignment.Center)
            ' Each label is also passed as the permission key to GetAcePermissionUserNT, so
            ' renaming an entry changes what is asked for, not only what is displayed.
            Dim Permisos(27) As String
            Permisos(0) = "Control total"
            Permisos(1) = "Lectura"
            Permisos(2) = "Escritura"
            Permisos(3) = "Crear todos los objetos hijo"
            Permisos(4) = "Eliminar todos los objetos hijo"
            Permisos(5) = "Permiso de autenticarse"
            Permisos(6) = "cambio Password"
            Permisos(7) = "Recibir como"
            Permisos(8) = "Reset password"
            Permisos(9) = "Enviar como"
            Permisos(10) = "Lectura de restricciones de la cuenta"
            Permisos(11) = "Escritura de restricciones de la cuenta"
            Permisos(12) = "Lectura de información general"
            Permisos(13) = "Escritura de información general"
            Permisos(14) = "Lectura de miembros de grupo"
            Permisos(15) = "Escritura de miembros de grupo"
            Permisos(16) = "Lectura de información  de Logon"
            Permisos(17) = "Escritura de información  de Logon"
            Permisos(18) = "Lectura de información  personal"
            Permisos(19) = "Escritura de información  personal"
            Permisos(20) = "Lectura de opciones de teléfono y correo"
            Permisos(21) = "Escritura de opciones de teléfono y correo"
            Permisos(22) = "Lectura de información pública"
            Permisos(23) = "Escritura de información pública"
            Permisos(24) = "Lectura de información de acceso remoto"
            Permisos(25) = "Escritura de información de acceso remoto"
            Permisos(26) = "Lectura de información Web"
            Permisos(27) = "Escritura de información Web"
            With PermisListView
                For i = 0 To 27
                    .Items.Add(Permisos(i))
                    ' This must be False for the per-subitem ForeColor and Font set below to
                    ' apply. Otherwise the item's own style is used for every column.
                    .Items(i).UseItemStyleForSubItems = False
                    ' Starting glyphs: Chr(254) in the allow column and Chr(168) in the deny
                    ' column. Both are replaced once the lookup results are painted.
                    .Items(i).SubItems.Add(CStr(Chr(254)))
                    .Items(i).SubItems.Add(CStr(Chr(168)))
                    .Items(i).SubItems(1).ForeColor = Color.Black
                    .Items(i).SubItems(1).Font = fontAllowDeny
                    .Items(i).SubItems(2).ForeColor = Color.Black
                    .Items(i).SubItems(2).Font = fontAllowDeny
                    ReDim bOWCheck(i)
                Next
            End With
            ' Cont is never changed, so every lookup is for the first sorted name only.
            Dim Cont As Integer = 0
            Dim fallo As Boolean = False
            Dim arrAllowDeny(27) As allowDeny
            For i = 0 To 27
                Try
                    ' The returned array is read by position: 0 is allow, 1 is deny, 2 is the
                    ' fixed flag for allow and 3 is the fixed flag for deny.
                    Dim arrPermisos() As Boolean = MailClass.GetAcePermissionUserNT(UsersGroupsListView.Items(Cont).Text, DN, PermisListView.Items(i).SubItems(0).Text)
                    arrAllowDeny(i).fijoA = arrPermisos(2)
                    arrAllowDeny(i).fijoD = arrPermisos(3)
                    If arrPermisos(0) Then
                        arrAllowDeny(i).allow = True
                    Else
                        arrAllowDeny(i).allow = False
                    End If
                    If arrPermisos(1) Then
                        arrAllowDeny(i).deny = True
                    Else
                        arrAllowDeny(i).deny = False
                    End If
                Catch ex As Exception
                    ' A failure for one permission is reported and marked in fallo, and the loop
                    ' moves on to the next index instead of stopping.
                    MsgBox("Error al obtener el permiso " + PermisListView.Items(i).SubItems(0).Text + "sobre el usuario " + DN + " de " + UsersGroupsListView.Items(Cont).Text + ex.Message)
                    fallo = True
                    GeneralPanel.Visible = False
                    SecurityPanel.Dock = DockStyle.Fill
                    AccountPanel.Visible = False
                    ProfilePanel.Visible = False
                    ExchGneralPanel.Visible = False
                    EchMailPanel.Visible = False
                    EchGenFeaturesPanel.Visible = False
                    ExchAdvFeaturesPanel.Visible = False
                    ObjectPanel.Visible = False
                    MemberOfPanel.Visible = False
                    SecurityPanel.Visible = True
                End Try
            Next
            ' Bundles the 28 results with the name they belong to. modificado starts False, which
            ' marks the record as unchanged.
            Dim Personal As Permissions
            Personal.perms = arrAllowDeny
            Personal.modificado = False
            Personal.usuario = UsersGroupsListView.Items(Cont).Text

            TodosPermisos.Add(Personal)
            UGNameLabel.Text = TodosPermisos.Item(0).usuario
            ' Worked example: for an entry with allow True and fijoA True, the allow column gets
            ' Chr(254) in DarkGray. With deny False, the deny column gets Chr(168) in Black. An
            ' unset column is always Black, whatever its fixed flag.
            For i = 0 To 27
                If TodosPermisos.Item(0).perms(i).allow = True Then
                    PermisListView.Items(i).SubItems(1).Text = CStr(Chr(254))
                    If TodosPermisos.Item(0).perms(i).fijoA Then
                        PermisListView.Items(i).SubItems(1).ForeColor = Color.DarkGray
                    Else
                        PermisListView.Items(i).SubItems(1).ForeColor = Color.Black
                    End If
                Else
                    PermisListView.Items(i).SubItems(1).Text = CStr(Chr(168))
                    PermisListView.Items(i).SubItems(1).ForeColor = Color.Black
                End If
                If TodosPermisos.Item(0).perms(i).deny = True Then
                    PermisListView.Items(i).SubItems(2).Text = CStr(Chr(254))
                    If TodosPermisos.Item(0).perms(i).fijoD Then
                        PermisListView.Items(i).SubItems(2).ForeColor = Color.DarkGray
                    Else
                        PermisListView.Items(i).SubItems(2).ForeColor = Color.Black
                    End If
                Else
                    PermisListView.Items(i).SubItems(2).Text = CStr(Chr(168))
                    PermisListView.Items(i).SubItems(2).ForeColor = Color.Black
                End If
            Next
            If fallo Then TodosPermisos.RemoveAt(0)
            primera = False
            PrimeraSeguridad = False
            Me.Cursor = Cursors.Default
        End If


        ' Runs on every click, whether or not the load happened, and makes SecurityPanel the
        ' visible page.
        GeneralPanel.Visible = False
        SecurityPanel.Dock = DockStyle.Fill
        AccountPanel.Visible = False
        ProfilePanel.Visible = False
        ExchGneralPanel.Visible = False
        EchMailPanel.Visible = False
        EchGenFeaturesPanel.Visible = False
        ExchAdvFeaturesPanel.Visible = False
        ObjectPanel.Visible = False
        MemberOfPanel.Visible = False
        SecurityPanel.Visible = True
    End Sub

    ''' <summary>
    ''' Same page switch, showing ExchGneralPanel.
    ''' </summary>
    Private Sub CaracteristicasDeExchangeToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CaracteristicasDeExchangeToolStripMenuItem.Click
        GeneralPanel.Visible = False
        ExchGneralPanel.Dock = DockStyle.Fill
        AccountPanel.Visible = False
        ProfilePanel.Visible = False
        ExchGneralPanel.Visible = True
        EchMailPanel.Visible = False
        EchGenFeaturesPanel.Visible = False
        ExchAdvFeaturesPanel.Visible = False
        ObjectPanel.Visible = False
        MemberOfPanel.Visible = False
        SecurityPanel.Visible = False
    End Sub

    ''' <summary>
    ''' Same page switch, showing EchMailPanel.
    ''' </summary>
    Private Sub DireccionesDeCorreoToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DireccionesDeCorreoToolStripMenuItem.Click
        GeneralPanel.Visible = False
        EchMailPanel.Dock = DockStyle.Fill
        AccountPanel.Visible = False
        ProfilePanel.Visible = False
        ExchGneralPanel.Visible = False
        EchMailPanel.Visible = True
        EchGenFeaturesPanel.Visible = False
        ExchAdvFeaturesPanel.Visible = False
        ObjectPanel.Visible = False
        MemberOfPanel.Visible = False
        SecurityPanel.Visible = False
    End Sub

    ''' <summary>
    ''' Same page switch, showing EchGenFeaturesPanel.
    ''' </summary>
    Private Sub OpcionesGeneralesToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OpcionesGeneralesToolStripMenuItem.Click
        GeneralPanel.Visible = False
        EchGenFeaturesPanel.Dock = DockStyle.Fill
        AccountPanel.Visible = False
        ProfilePanel.Visible = False
        ExchGneralPanel.Visible = False
        EchMailPanel.Visible = False
        EchGenFeaturesPanel.Visible = True
        ExchAdvFeaturesPanel.Visible = False
        ObjectPanel.Visible = False
        MemberOfPanel.Visible = False
        SecurityPanel.Visible = False
    End Sub

    ''' <summary>
    ''' Handles every selected item in turn. When several are selected, the last one decides the
    ''' final label states and description.
    ''' </summary>
    Private Sub ExchFeaturesListView_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExchFeaturesListView.SelectedIndexChanged
        For Each itm As ListViewItem In ExchFeaturesListView.SelectedItems
            If itm.SubItems(1).Text = "Enabled" Then
                If itm.SubItems(0).Text = "  Up-To-Date Notifications" Then
                    ' Reads the item at index 2 directly, so the list must hold at least three
                    ' items whenever Up-To-Date Notifications is selected.
                    If ExchFeaturesListView.Items(2).SubItems(1).Text = "Enabled" Then
                        ExchDisableLabel.Enabled = True
                        EchEnableLabel.Enabled = False
                    End If

                Else
                    ExchDisableLabel.Enabled = True
                    EchEnableLabel.Enabled = False
                End If

            End If
            ' This block runs for every item after the one above and sets both labels itself.
            ' Enabled shows only the disable label, Disabled shows only the enable label, and any
            ' other status text disables both.
            If itm.SubItems(1).Text = "Disabled" Then
                EchEnableLabel.Enabled = True
                ExchDisableLabel.Enabled = False
            ElseIf itm.SubItems(1).Text = "Enabled" Then
                EchEnableLabel.Enabled = False
                ExchDisableLabel.Enabled = True
            Else
                EchEnableLabel.Enabled = False
                ExchDisableLabel.Enabled = False
            End If
            ' Names are matched with their two leading spaces exactly as written. A name that
            ' matches none of them gets the generic prompt text.
            If itm.SubItems(0).Text = "  IMAP4" Then
                ExchDescriptionLabel.Text = "Autoriza al usuario a acceder al buzón con un cliente de email del tipo IMAP4"
            ElseIf itm.SubItems(0).Text = "  POP3" Then
                ExchDescriptionLabel.Text = "Autoriza al usuario a acceder al buzón con un cliente de email del tipo POP3"
            ElseIf itm.SubItems(0).Text = "  Outlook Web Access" Then
                ExchDescriptionLabel.Text = "Autoriza al usuario a acceder al buzón con un navegador web"
            ElseIf itm.SubItems(0).Text = "  Outlook Mobile Access" Then
                ExchDescriptionLabel.Text = "Autoriza al usuario a navegar por el buzón por medio del teléfono movil o cualquier otro dispositivo inalámbrico"
            ElseIf itm.SubItems(0).Text = "  User Initiated Synchronization" Then
                ExchDescriptionLabel.Text = "Autoriza al usuario a sincronizarse con el buzón por medio de dispositivos inalámbricos"
            ElseIf itm.SubItems(0).Text = "  Up-To-Date Notifications" Then
                ExchDescriptionLabel.Text = "Mantiene los datos del buzón al día en los dispositivos inalámbricos. Requiere habilitar User initiated Synchronization"
            Else : ExchDescriptionLabel.Text = "Haga click en cualquiera de los elementos para conocer su descripción"
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same page switch, showing ExchAdvFeaturesPanel.
    ''' </summary>
    Private Sub OpcionesAvanzadasToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OpcionesAvanzadasToolStripMenuItem.Click
        GeneralPanel.Visible = False
        ExchAdvFeaturesPanel.Dock = DockStyle.Fill
        AccountPanel.Visible = False
        ProfilePanel.Visible = False
        ExchGneralPanel.Visible = False
        EchMailPanel.Visible = False
        EchGenFeaturesPanel.Visible = False
        ExchAdvFeaturesPanel.Visible = True
        ObjectPanel.Visible = False
        MemberOfPanel.Visible = False
        SecurityPanel.Visible = False
    End Sub

    Private Sub CancelButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        Me.Close()
    End Sub
End Class
