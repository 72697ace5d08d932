' Form for deleting an item inside a network share: the user picks a server, then one of its
' shares, then an element of that share. Each selection clears and refills only the lists below
' it, so the delete always acts on the chain currently chosen.
Imports System.Management
Public Class EliminarRecurso
    Private servidores As List(Of String)

    Private Sub RCompartidos_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The server list is loaded once, when the form opens.
        servidores = GenericClass.CargarServidoresGeneral
        For i = 0 To servidores.Count - 1
            ServerComboBox.Items.Add(servidores(i))
        Next

    End Sub

    Private Sub ServerComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ServerComboBox.SelectedIndexChanged
        Dim rCompartidos As New List(Of String)
        ElementsComboBox.Items.Clear()
        SharedElementsComboBox.Items.Clear()
        ' The elements list is cleared too, since it belonged to the previous server's share.
        rCompartidos = WMIClass.getSharedElements(ServerComboBox.SelectedItem.ToString)
        For i = 0 To rCompartidos.Count - 1
            SharedElementsComboBox.Items.Add(rCompartidos(i))
        Next i
    End Sub

    Private Sub DeleteButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteButton.Click
        ' All three lists need a selection, because an empty one gives Nothing and the ToString
        ' call throws.
        WMIClass.deleteFolder(SharedElementsComboBox.SelectedItem.ToString, ServerComboBox.SelectedItem.ToString, ElementsComboBox.SelectedItem.ToString)
        Me.Close()
    End Sub

    Private Sub SharedElementsComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SharedElementsComboBox.SelectedIndexChanged
        Dim elementos As New List(Of String)
        ElementsComboBox.Items.Clear()
        ' This builds a UNC path, so server SRV1 and share Datos give \\SRV1\Datos.
        elementos = WMIClass.SFolderelements3("\\" & ServerComboBox.SelectedItem.ToString & "\" & SharedElementsComboBox.SelectedItem.ToString)
        For i = 0 To elementos.Count - 1
            ElementsComboBox.Items.Add(elementos(i))
        Next i
    End Sub
End Class
