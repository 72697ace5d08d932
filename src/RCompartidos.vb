''' <summary>
''' Form for creating a folder on a server: loading fills the server list, picking a server fills
''' the second list with what WMIClass.getSharedElements returns for it, and the button passes the
''' chosen element, server and typed folder name to WMIClass.createFolder.
''' </summary>
Public Class RCompartidos

    Dim servidores As List(Of String)

    Private Sub RCompartidos_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        servidores = GenericClass.CargarServidoresGeneral()
        For i = 0 To servidores.Count - 1
            ServerComboBox.Items.Add(servidores(i))
        Next
    End Sub

    Private Sub ServerComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ServerComboBox.SelectedIndexChanged
        Dim recursos As List(Of String) = WMIClass.getSharedElements(ServerComboBox.SelectedItem.ToString())
        ' Cleared before refilling so elements listed for a previously chosen server do not
        ' remain.
        SharedElementsComboBox.Items.Clear()
        For i = 0 To recursos.Count - 1
            SharedElementsComboBox.Items.Add(recursos(i))
        Next
    End Sub

    Private Sub CreateButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateButton.Click
        If FolderTextBox.Text <> "" AndAlso SharedElementsComboBox.SelectedItem IsNot Nothing AndAlso ServerComboBox.SelectedItem IsNot Nothing Then
            WMIClass.createFolder(SharedElementsComboBox.SelectedItem.ToString(), ServerComboBox.SelectedItem.ToString(), FolderTextBox.Text)
        End If
        ' Runs on every click, so incomplete input closes the form without creating anything.
        Me.Close()
    End Sub
End Class
