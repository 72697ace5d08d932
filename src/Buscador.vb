''' <summary>
''' Finds users, groups and computers whose name starts with the typed text, in the container
''' selected in Arbol's tree (the node's key is its distinguished name) and below it, and opens
''' the chosen one's properties as Arbol's double-click does.
''' </summary>
Public Class Buscador

    ' The Arbol that opened this form (Show(Me)); else Arbol's default instance.
    Private Function ArbolActual() As Arbol
        If TypeOf Me.Owner Is Arbol Then Return Me.Owner
        Return Arbol
    End Function

    Private Sub BuscarButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BuscarButton.Click
        ' With no node selected, the search starts at Settings.ADRoot; otherwise it starts at the
        ' distinguished name that the selected node keeps in its Name.
        Dim dn As String = Settings.ADRoot
        If ArbolActual().TreeView1.SelectedNode IsNot Nothing Then
            dn = ArbolActual().TreeView1.SelectedNode.Name
        End If
        ContenedorLabel.Text = "Buscar en: " & dn
        ResultadosListView.Items.Clear()
        Me.Cursor = Cursors.WaitCursor
        Try
            Dim Conexion As New DirectoryServices.DirectoryEntry("LDAP://" & Settings.ldapServerName & "/" & dn, Settings.adminLogon, Settings.adminPassword, DirectoryServices.AuthenticationTypes.Secure)
            ' Delegation is added to Secure after construction, the same pair of flags the
            ' GenericClass searches use.
            Conexion.AuthenticationType = DirectoryServices.AuthenticationTypes.Secure Or DirectoryServices.AuthenticationTypes.Delegation
            Dim buscador As New DirectoryServices.DirectorySearcher(Conexion)
            ' The typed text is escaped, so only the trailing "*" is a wildcard: a prefix match.
            Dim valor As String = NombreTextBox.Text.Replace("\", "\5c").Replace("*", "\2a").Replace("(", "\28").Replace(")", "\29").Replace(ChrW(0), "\00")
            ' Empty text leaves "(cn=*)", so every user, group and computer in the container and
            ' below it is listed, since Subtree scope includes the container itself.
            buscador.Filter = "(&(|(objectClass=user)(objectClass=group)(objectClass=computer))(cn=" & valor & "*))"
            buscador.SearchScope = DirectoryServices.SearchScope.Subtree
            For Each resultado As DirectoryServices.SearchResult In buscador.FindAll()
                Dim entrada As DirectoryServices.DirectoryEntry = resultado.GetDirectoryEntry()
                ' The type is read as ContenedorDataTable reads it: "CN=Person,CN=Schema,..." gives "PERSON".
                Dim categoria As String = entrada.Properties("objectCategory").Value.ToString().ToUpper()
                ' ToUpper runs first, so the "CN=" removal matches whatever case the directory
                ' returns.
                categoria = categoria.Substring(0, categoria.IndexOf(",")).Replace("CN=", "")
                Dim item As ListViewItem = ResultadosListView.Items.Add(entrada.Properties("Name").Value.ToString())
                item.SubItems.Add(categoria)
                ' AbrirPropiedades turns the DN kept in Tag back into a logon name for the
                ' properties window.
                item.Tag = entrada.Properties("distinguishedName").Value.ToString()
            Next
            ' This message appears only when the search finished with no rows; a failed search
            ' shows the error message below instead.
            If ResultadosListView.Items.Count = 0 Then
                MsgBox("No se ha encontrado ningún elemento")
            End If
        Catch ex As Exception
            ' An error ends the loop, and rows already added stay in the list.
            MsgBox("Error al buscar en el contenedor " & dn & " " & ex.Message)
        End Try
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub AbrirPropiedades()
        ' Both callers check that an item is selected, so SelectedItems(0) exists here.
        Dim dnthis As String = ResultadosListView.SelectedItems(0).Tag
        Me.Cursor = Cursors.WaitCursor
        ' Column 1 holds the category from the search, and any value other than these three opens
        ' nothing.
        Select Case ResultadosListView.SelectedItems(0).SubItems(1).Text
            Case "PERSON"
                Dim Propiedades As New UserProperties
                Propiedades.LoadUser(UserClass.GetUserlogonN(dnthis))
                ' Each properties window is owned by Arbol rather than by this form, so it stays
                ' open when AcceptButton_Click closes the search.
                Propiedades.Show(ArbolActual())
            Case "GROUP"
                Dim Propiedades As New PropiedadesGrupo
                Propiedades.LoadGroup(groupClass.GetGrouplogonN(dnthis))
                Propiedades.Show(ArbolActual())
            Case "COMPUTER"
                Dim Propiedades As New PropiedadesEquipo
                Propiedades.LoadComputer(GenericClass.GetComputerlogonN(dnthis))
                Propiedades.Show(ArbolActual())
        End Select
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub ResultadosListView_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResultadosListView.DoubleClick
        If ResultadosListView.SelectedItems.Count > 0 Then
            AbrirPropiedades()
        End If
    End Sub

    Private Sub AcceptButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AcceptButton.Click
        If ResultadosListView.SelectedItems.Count = 0 Then
            MsgBox("Seleccione un elemento de la lista")
        Else
            ' The properties window opens before Close, and because Arbol owns it, it survives
            ' this form closing.
            AbrirPropiedades()
            Me.Close()
        End If
    End Sub

    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        Me.Close()
    End Sub
End Class
