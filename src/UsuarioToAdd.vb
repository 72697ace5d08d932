''' <summary>
''' Passes the typed user to OpcionesEnvio.LoadU and closes only when UserClass.UserExists accepts
''' it, otherwise it shows an error and stays open.
''' </summary>
Public Class UsuarioToAdd

    Private Sub AcceptButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AcceptButton.Click
        If (UserClass.UserExists(UsuTextBox.Text)) Then
            OpcionesEnvio.LoadU(UsuTextBox.Text)
            Me.Close()
        Else
            MsgBox("Ese usuario no existe en el directorio activo")
        End If
    End Sub
End Class
