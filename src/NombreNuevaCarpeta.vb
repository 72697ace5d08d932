''' <summary>
''' Dialog that passes the typed name to recursosCompartidosArbol.loadName on accept, then closes.
''' </summary>
Public Class NombreNuevaCarpeta

    Public Sub New()
        InitializeComponent()
        AddHandler AcceptButton.Click, AddressOf AcceptButton_Click
    End Sub

    Private Sub AcceptButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        recursosCompartidosArbol.loadName(NombreTextBox.Text)
        Me.Close()
    End Sub

End Class
