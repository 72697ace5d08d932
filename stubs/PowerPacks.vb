' Stand-in for Microsoft.VisualBasic.PowerPacks (not to be had here): the members the designers set.
' The container draws its lines, scaled with the form, on its parent behind the controls beside it; it shows no surface of its own.
Namespace Microsoft.VisualBasic.PowerPacks

    Public Class Shape
        Public Property Name As String
        Public Property BorderColor As System.Drawing.Color = System.Drawing.SystemColors.WindowText
    End Class

    Public Class LineShape
        Inherits Shape
        Public Property X1 As Integer
        Public Property Y1 As Integer
        Public Property X2 As Integer
        Public Property Y2 As Integer
    End Class

    Public Class ShapeCollection
        Inherits List(Of Shape)
    End Class

    Public Class ShapeContainer
        Inherits System.Windows.Forms.UserControl

        Public ReadOnly Property Shapes As New ShapeCollection
        Private _host As System.Windows.Forms.Control

        Public Sub New()
            Visible = False
        End Sub

        Protected Overrides Sub OnParentChanged(e As EventArgs)
            MyBase.OnParentChanged(e)
            If _host IsNot Nothing Then RemoveHandler _host.Paint, AddressOf DrawLines
            _host = Parent
            If _host IsNot Nothing Then AddHandler _host.Paint, AddressOf DrawLines
        End Sub

        Protected Overrides Sub ScaleControl(factor As System.Drawing.SizeF, specified As System.Windows.Forms.BoundsSpecified)
            MyBase.ScaleControl(factor, specified)
            If (specified And System.Windows.Forms.BoundsSpecified.Size) = 0 Then Return ' Mono scales location and size apart
            For Each s In Shapes.OfType(Of LineShape)()
                s.X1 = CInt(s.X1 * factor.Width) : s.X2 = CInt(s.X2 * factor.Width)
                s.Y1 = CInt(s.Y1 * factor.Height) : s.Y2 = CInt(s.Y2 * factor.Height)
            Next
        End Sub

        Private Sub DrawLines(sender As Object, e As System.Windows.Forms.PaintEventArgs)
            For Each s In Shapes.OfType(Of LineShape)()
                Using p As New System.Drawing.Pen(s.BorderColor)
                    e.Graphics.DrawLine(p, Left + s.X1, Top + s.Y1, Left + s.X2, Top + s.Y2)
                End Using
            Next
        End Sub
    End Class

End Namespace
