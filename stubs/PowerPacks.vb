' Stand-in for Microsoft.VisualBasic.PowerPacks (not to be had here): the members the designers set.
' The container draws its lines.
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

        Protected Overrides Sub OnPaint(e As System.Windows.Forms.PaintEventArgs)
            MyBase.OnPaint(e)
            For Each s In Shapes.OfType(Of LineShape)()
                Using p As New System.Drawing.Pen(s.BorderColor)
                    e.Graphics.DrawLine(p, s.X1, s.Y1, s.X2, s.Y2)
                End Using
            Next
        End Sub
    End Class

End Namespace
