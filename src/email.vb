Public Class email


    Private Sub CancelButton_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        Me.Close()
    End Sub

    Private Sub AcceptButton_Click(sender As Object, e As EventArgs) Handles AcceptButton.Click
        If Me.mailTextBox.Text = "" Then
            MsgBox("Hay que rellenar el campo")
        Else
            '---Miramos que el dato no esté repetido comprobando que el mail no exista en la tabla argumento meremos el valor 
            If MailClass.EmailAddressExists(Me.mailTextBox.Text) Then
                MsgBox("El email ya está siendo utilizado")
            Else
                Dim elForm As Form
                '--Este bucle recorrerá el la coleccion formularios abiertos
                For Each elForm In Arbol.OwnedForms
                    If elForm.Visible Then
                        If elForm.Name = "PropiedadesGrupo" Then
                            Dim Prop As PropiedadesGrupo
                            Prop = elForm
                            Prop.Loadtype("smtp")
                            Prop.Loadmail(Me.mailTextBox.Text)
                        ElseIf elForm.Name = "UserProperties" Then
                            Dim Prop As UserProperties
                            Prop = elForm
                            Prop.Loadtype("smtp")
                            Prop.Loadmail(Me.mailTextBox.Text)
                        End If
                    End If
                Next
                Me.Close()
            End If

        End If
    End Sub

End Class
