Public Class NombreNuevaCarpeta

    Public Sub New()
        InitializeComponent()
        ' This must follow InitializeComponent, which creates the button.
        AddHandler AcceptButton.Click, AddressOf AcceptButton_Click
    End Sub

End Class
