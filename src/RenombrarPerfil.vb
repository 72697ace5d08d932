''' <summary>
''' Renames a user's profile folder (C$\Documents and Settings\name) on a computer. The dialog
''' stays open when nothing was renamed, so the names can be corrected.
''' </summary>
Public Class RenombrarPerfil

    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        Me.Close()
    End Sub

    Private Sub AcceptButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AcceptButton.Click
        Dim equipo As String = EquipoTextBox.Text
        Dim viejo As String = PerfilTextBox.Text
        Dim nuevo As String = NuevoNombreTextBox.Text
        ' An empty profile name would point at the profiles folder itself.
        If equipo = "" Or viejo = "" Or nuevo = "" Then
            MsgBox("El equipo, el perfil y el nuevo nombre deben tener algún valor")
            Exit Sub
        End If
        Dim salida As String = "-------Cambio de nombre de perfil-------"
        salida &= vbNewLine & "Equipo: " & equipo & " perfil: " & viejo & " nuevo nombre: " & nuevo
        Dim renombrado As Boolean = False
        Try
            If Not WMIClass.isProfile(equipo, viejo) Then
                MsgBox("No existe el perfil " & viejo & " en el equipo " & equipo)
                salida &= vbNewLine & "Error: no existe el perfil"
            Else
                ' renameProfile shows some failures itself and returns, and lets others through
                ' (an existing target), so the result is read back from the new folder.
                WMIClass.renameProfile(equipo, viejo, nuevo)
                renombrado = WMIClass.isProfile(equipo, nuevo)
                If renombrado Then
                    MsgBox("Se ha cambiado el nombre del perfil " & viejo & " a " & nuevo)
                    salida &= vbNewLine & "Perfil renombrado"
                Else
                    MsgBox("No se ha cambiado el nombre del perfil " & viejo)
                    salida &= vbNewLine & "Error: no se ha cambiado el nombre del perfil"
                End If
            End If
        Catch ex As Exception
            MsgBox("Error al cambiar el nombre del perfil " & ex.Message)
            salida &= vbNewLine & "Error: al cambiar el nombre del perfil " & ex.Message
        End Try
        GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", salida, False, MessageBoxIcon.Information)
        If renombrado Then
            Me.Close()
        End If
    End Sub
End Class
