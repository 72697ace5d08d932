<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PermisosBuzon
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PermisosBuzon))
        Me.BackPanel = New System.Windows.Forms.Panel()
        Me.AcceptButton = New System.Windows.Forms.Button()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.ApplyButton = New System.Windows.Forms.Button()
        Me.UGNameLabel = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.UsersView = New System.Windows.Forms.ListView()
        Me.AddButton = New System.Windows.Forms.Button()
        Me.RemoveButton = New System.Windows.Forms.Button()
        Me.UsersListView = New System.Windows.Forms.ListView()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ShapeContainer1 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
        Me.LineShape1 = New Microsoft.VisualBasic.PowerPacks.LineShape()
        Me.BackPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'BackPanel
        '
        Me.BackPanel.BackColor = System.Drawing.Color.Gainsboro
        Me.BackPanel.Controls.Add(Me.AcceptButton)
        Me.BackPanel.Controls.Add(Me.CancelButton)
        Me.BackPanel.Controls.Add(Me.ApplyButton)
        Me.BackPanel.Controls.Add(Me.UGNameLabel)
        Me.BackPanel.Controls.Add(Me.Label2)
        Me.BackPanel.Controls.Add(Me.UsersView)
        Me.BackPanel.Controls.Add(Me.AddButton)
        Me.BackPanel.Controls.Add(Me.RemoveButton)
        Me.BackPanel.Controls.Add(Me.UsersListView)
        Me.BackPanel.Controls.Add(Me.Label1)
        Me.BackPanel.Controls.Add(Me.ShapeContainer1)
        Me.BackPanel.Location = New System.Drawing.Point(0, 0)
        Me.BackPanel.Name = "BackPanel"
        Me.BackPanel.Size = New System.Drawing.Size(336, 396)
        Me.BackPanel.TabIndex = 0
        '
        'AcceptButton
        '
        Me.AcceptButton.Location = New System.Drawing.Point(94, 356)
        Me.AcceptButton.Name = "AcceptButton"
        Me.AcceptButton.Size = New System.Drawing.Size(72, 27)
        Me.AcceptButton.TabIndex = 10
        Me.AcceptButton.Text = "Aceptar"
        Me.AcceptButton.UseVisualStyleBackColor = True
        '
        'CancelButton
        '
        Me.CancelButton.Location = New System.Drawing.Point(173, 356)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(72, 27)
        Me.CancelButton.TabIndex = 9
        Me.CancelButton.Text = "Cancelar"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'ApplyButton
        '
        Me.ApplyButton.Location = New System.Drawing.Point(252, 356)
        Me.ApplyButton.Name = "ApplyButton"
        Me.ApplyButton.Size = New System.Drawing.Size(72, 27)
        Me.ApplyButton.TabIndex = 8
        Me.ApplyButton.Text = "Aplicar"
        Me.ApplyButton.UseVisualStyleBackColor = True
        '
        'UGNameLabel
        '
        Me.UGNameLabel.AutoSize = True
        Me.UGNameLabel.Location = New System.Drawing.Point(91, 163)
        Me.UGNameLabel.Name = "UGNameLabel"
        Me.UGNameLabel.Size = New System.Drawing.Size(0, 13)
        Me.UGNameLabel.TabIndex = 6
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 163)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(73, 13)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Permisos para"
        '
        'UsersView
        '
        Me.UsersView.FullRowSelect = True
        Me.UsersView.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.UsersView.Location = New System.Drawing.Point(12, 179)
        Me.UsersView.MultiSelect = False
        Me.UsersView.Name = "UsersView"
        Me.UsersView.Size = New System.Drawing.Size(312, 141)
        Me.UsersView.TabIndex = 4
        Me.UsersView.UseCompatibleStateImageBehavior = False
        Me.UsersView.View = System.Windows.Forms.View.Details
        '
        'AddButton
        '
        Me.AddButton.Location = New System.Drawing.Point(168, 130)
        Me.AddButton.Name = "AddButton"
        Me.AddButton.Size = New System.Drawing.Size(75, 23)
        Me.AddButton.TabIndex = 3
        Me.AddButton.Text = "Añadir"
        Me.AddButton.UseVisualStyleBackColor = True
        '
        'RemoveButton
        '
        Me.RemoveButton.Location = New System.Drawing.Point(249, 130)
        Me.RemoveButton.Name = "RemoveButton"
        Me.RemoveButton.Size = New System.Drawing.Size(75, 23)
        Me.RemoveButton.TabIndex = 2
        Me.RemoveButton.Text = "Eliminar"
        Me.RemoveButton.UseVisualStyleBackColor = True
        '
        'UsersListView
        '
        Me.UsersListView.Alignment = System.Windows.Forms.ListViewAlignment.Left
        Me.UsersListView.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.UsersListView.FullRowSelect = True
        Me.UsersListView.Location = New System.Drawing.Point(12, 25)
        Me.UsersListView.MultiSelect = False
        Me.UsersListView.Name = "UsersListView"
        Me.UsersListView.ShowGroups = False
        Me.UsersListView.Size = New System.Drawing.Size(312, 99)
        Me.UsersListView.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.UsersListView.TabIndex = 1
        Me.UsersListView.UseCompatibleStateImageBehavior = False
        Me.UsersListView.View = System.Windows.Forms.View.List
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(153, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Nombres de grupos o usuarios:"
        '
        'ShapeContainer1
        '
        Me.ShapeContainer1.Location = New System.Drawing.Point(0, 0)
        Me.ShapeContainer1.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer1.Name = "ShapeContainer1"
        Me.ShapeContainer1.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.LineShape1})
        Me.ShapeContainer1.Size = New System.Drawing.Size(336, 396)
        Me.ShapeContainer1.TabIndex = 7
        Me.ShapeContainer1.TabStop = False
        '
        'LineShape1
        '
        Me.LineShape1.Name = "LineShape1"
        Me.LineShape1.X1 = 8
        Me.LineShape1.X2 = 328
        Me.LineShape1.Y1 = 332
        Me.LineShape1.Y2 = 332
        '
        'PermisosBuzon
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(336, 395)
        Me.Controls.Add(Me.BackPanel)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PermisosBuzon"
        Me.Text = "Permisos del buzón"
        Me.BackPanel.ResumeLayout(False)
        Me.BackPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BackPanel As System.Windows.Forms.Panel
    Friend WithEvents AcceptButton As System.Windows.Forms.Button
    Friend WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents ApplyButton As System.Windows.Forms.Button
    Friend WithEvents UGNameLabel As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents UsersView As System.Windows.Forms.ListView
    Friend WithEvents AddButton As System.Windows.Forms.Button
    Friend WithEvents RemoveButton As System.Windows.Forms.Button
    Friend WithEvents UsersListView As System.Windows.Forms.ListView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ShapeContainer1 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Friend WithEvents LineShape1 As Microsoft.VisualBasic.PowerPacks.LineShape
End Class
