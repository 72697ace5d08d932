''' <summary>
''' Text cell that, after the normal text-box painting, overlays an image from Arbol's
''' ContainerImageList and the row's HiddenName text.
''' </summary>
Public Class DataGridViewRolloverCell
    Inherits DataGridViewTextBoxCell

    ''' <summary>
    ''' Frees the unmanaged icon handle that Bitmap.GetHicon creates in Paint.
    ''' </summary>
    Private Declare Function DestroyIcon Lib "user32" (ByVal hIcon As IntPtr) As Boolean

    Protected Overrides Sub Paint(ByVal graphics As Graphics, ByVal clipBounds As Rectangle, ByVal cellBounds As Rectangle, ByVal rowIndex As Integer, ByVal elementState As DataGridViewElementStates, ByVal value As Object, ByVal formattedValue As Object, ByVal errorText As String, ByVal cellStyle As DataGridViewCellStyle, ByVal advancedBorderStyle As DataGridViewAdvancedBorderStyle, ByVal paintParts As DataGridViewPaintParts)
        MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, elementState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, paintParts)
        Dim newbrush As Brush
        Dim indx As Int16

        ' Row data is read from Arbol.DataGridView1 by column name, not from Me.DataGridView, so
        ' these cells expect that grid's columns.
        Dim Objetos As String = Arbol.DataGridView1.Item("objectCategory", rowIndex).Value
        If Objetos = "COMPUTER" Then
            Dim name As String = GenericClass.GetlogonN(Arbol.DataGridView1.Item("distinguishedName", rowIndex).Value)
            ' "No hay Datos": the row's object was moved or deleted since the grid was filled.
            If name <> "No hay Datos" AndAlso GenericClass.isDisabled(name) Then
                indx = 16
            Else
                indx = 15
            End If
        ElseIf Objetos = "PERSON" Then
            Dim name As String = GenericClass.GetlogonN(Arbol.DataGridView1.Item("distinguishedName", rowIndex).Value)
            ' Tested first so that isDisabled and isUserlocked are never called with "No hay
            ' Datos"; such a row gets the same image, 12, as an ordinary user.
            If name = "No hay Datos" Then
                indx = 12
            ElseIf GenericClass.isDisabled(name) = True Then
                indx = 13
            ElseIf UserClass.isUserlocked(name) Then
                indx = 14
            Else
                indx = 12
            End If
        ElseIf Objetos = "GROUP" Then
            indx = 17
        Else
            ' Any other category, including an empty one, uses image 3.
            indx = 3
        End If
        ' GetHicon makes a new native icon handle on each paint; Icon.FromHandle does not own it,
        ' so DestroyIcon below is what releases it.
        Dim bmp As New Bitmap(Arbol.ContainerImageList.Images(indx))
        Dim hIcon As IntPtr = bmp.GetHicon()
        Dim ico As Icon = Icon.FromHandle(hIcon)
        ' Exact equality: a selected row that also has another state flag, such as Frozen, still
        ' gets black text.
        If Arbol.DataGridView1.Rows(rowIndex).GetState(rowIndex) = (DataGridViewElementStates.Displayed Or DataGridViewElementStates.Selected Or DataGridViewElementStates.Visible) Then
            newbrush = Brushes.White
        Else
            newbrush = Brushes.Black
        End If

        graphics.DrawIconUnstretched(ico, New Rectangle(cellBounds.X + 1, cellBounds.Y + 1, cellBounds.Width - 4, cellBounds.Height - 4))
        ico.Dispose()
        DestroyIcon(hIcon)
        bmp.Dispose()
        Using textFont As New Font("Microsoft Sans Serif", 8)
            ' Text starts 32 pixels right of the cell edge, clear of the icon drawn at X + 1.
            graphics.DrawString(Me.DataGridView.Item("HiddenName", rowIndex).Value, textFont, newbrush, New PointF(cellBounds.X + 32, cellBounds.Y + 10))
        End Using

    End Sub

End Class

Public Class DataGridViewRolloverCellColumn
    Inherits DataGridViewColumn

    Public Sub New()
        ' Every cell added to this column is a DataGridViewRolloverCell.
        Me.CellTemplate = New DataGridViewRolloverCell()
        ' Arbol's header click sorts by the column to the right of the one named "Name".
        Me.Name = "Name"
    End Sub

End Class
