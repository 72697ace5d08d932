''' <summary>
''' Passes the typed user name to PermisosBuzon.LoadU without checking it, then closes the dialog.
''' </summary>
Public Class UToGrant

    Private Sub AcceptButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AcceptButton.Click
        PermisosBuzon.LoadU(UsuTextBox.Text)
        Me.Close()
    End Sub
End Class
