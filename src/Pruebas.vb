''' <summary>
''' A test panel of buttons, most of which open another window through Show or ShowDialog. The user
''' and group property buttons first check that the name typed in the matching text box exists. Only
''' when it exists do they pass that name to the target window's load method and then show it.
''' Otherwise they report the missing name in a message box.
''' </summary>
Public Class Pruebas

    Private Sub CrearGrupoButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CrearGrupoButton.Click
        NuevoGrupo.Show()
    End Sub

    Private Sub CrearUsuarioButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CrearUsuarioButton.Click
        NuevoUsuario.Show()
    End Sub

    Private Sub PropiedadesUsuarioButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PropiedadesUsuarioButton.Click
        ' LoadUser gets the same text that passed the UserExists check and is called before Show;
        ' an unknown name opens nothing and only shows the message.
        If UserClass.UserExists((UserTextBox.Text)) Then
            UserProperties.LoadUser((UserTextBox.Text))
            UserProperties.Show()
        Else
            MsgBox("el usuario no existe")
        End If
    End Sub

    Private Sub BuscarButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BuscarButton.Click
        Buscador.Show()
    End Sub

    Private Sub PropiedadesGrupoButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PropiedadesGrupoButton.Click
        ' Same check-then-load order as the user button, using GroupExists and LoadGroup on the
        ' group text box.
        If groupClass.GroupExists((GroupTextBox.Text)) Then
            PropiedadesGrupo.LoadGroup(GroupTextBox.Text)
            PropiedadesGrupo.Show()
        Else
            MsgBox("el grupo no existe")
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

    End Sub

    Private Sub MoveButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveButton.Click
        ' Each ShowDialog blocks until its dialog closes, so Mover opens only after Añadir is
        ' closed, and this handler returns only once both have closed.
        Añadir.ShowDialog()
        Mover.ShowDialog()
    End Sub

    Private Sub ArbolButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ArbolButton.Click
        Arbol.Show()
    End Sub

    Private Sub RCompartidosButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RCompartidosButton.Click
        RCompartidos.Show()
    End Sub

    Private Sub DeleteRcompartidoButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteRcompartidoButton.Click
        EliminarRecurso.Show()
    End Sub

    Private Sub RCompartidosArbolButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RCompartidosArbolButton.Click
        recursosCompartidosArbol.Show()
    End Sub

    Private Sub RenameProfileButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RenameProfileButton.Click
        RenombrarPerfil.Show()
    End Sub

    Private Sub IExplorerButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IExplorerButton.Click
        IExplorer.Show()
    End Sub
End Class
