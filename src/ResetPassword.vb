''' <summary>
''' Resets the password of the account chosen in Arbol. Arbol uses the default instance: it calls
''' loadU and then ShowDialog, so loadU also clears what the previous use left in the form.
''' </summary>
Public Class ResetPassword
    Dim Usuario As String

    Friend Sub loadU(ByVal logon As String)
        Usuario = logon
        UsuarioLabel.Text = logon
        PasswordTextBox.Text = ""
        ConfirmPasswordTextBox.Text = ""
    End Sub

    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        Me.Close()
    End Sub

    Private Sub AcceptButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AcceptButton.Click
        ' Same rule as the new-user wizard: both entries equal and not empty.
        If PasswordTextBox.Text = "" Or PasswordTextBox.Text <> ConfirmPasswordTextBox.Text Then
            MsgBox("Las contraseñas no coinciden o no tienen ningún valor asignado.", MsgBoxStyle.OkOnly, "Active Directory")
            PasswordTextBox.Text = ""
            ConfirmPasswordTextBox.Text = ""
            Exit Sub
        End If
        Dim salida As String = "-------Restablecer contraseña-------"
        salida &= vbNewLine & "Restablecer contraseña: " & Usuario
        Try
            ' ChangePassword shows its own message when the directory refuses the password.
            UserClass.ChangePassword(Usuario, PasswordTextBox.Text)
            salida &= vbNewLine & "Contraseña restablecida"
        Catch ex As Exception
            MsgBox("Error al restablecer la contraseña " & ex.Message)
            salida &= vbNewLine & "Error: al restablecer la contraseña " & ex.Message
        End Try
        GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", salida, False, MessageBoxIcon.Information)
        Me.Close()
    End Sub
End Class
