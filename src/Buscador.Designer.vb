<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Buscador
    Inherits System.Windows.Forms.Form

    'Form invalida a Dispose para limpiar la lista de componentes.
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.NombreTextBox = New System.Windows.Forms.TextBox()
        Me.BuscarButton = New System.Windows.Forms.Button()
        Me.ContenedorLabel = New System.Windows.Forms.Label()
        Me.ResultadosListView = New System.Windows.Forms.ListView()
        Me.NombreColumnHeader = New System.Windows.Forms.ColumnHeader()
        Me.TipoColumnHeader = New System.Windows.Forms.ColumnHeader()
        Me.AcceptButton = New System.Windows.Forms.Button()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 18)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(47, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Nombre:"
        '
        'NombreTextBox
        '
        Me.NombreTextBox.Location = New System.Drawing.Point(70, 15)
        Me.NombreTextBox.Name = "NombreTextBox"
        Me.NombreTextBox.Size = New System.Drawing.Size(220, 20)
        Me.NombreTextBox.TabIndex = 1
        '
        'BuscarButton
        '
        Me.BuscarButton.Location = New System.Drawing.Point(305, 13)
        Me.BuscarButton.Name = "BuscarButton"
        Me.BuscarButton.Size = New System.Drawing.Size(75, 23)
        Me.BuscarButton.TabIndex = 2
        Me.BuscarButton.Text = "Buscar"
        Me.BuscarButton.UseVisualStyleBackColor = True
        '
        'ContenedorLabel
        '
        Me.ContenedorLabel.AutoSize = True
        Me.ContenedorLabel.Location = New System.Drawing.Point(12, 45)
        Me.ContenedorLabel.Name = "ContenedorLabel"
        Me.ContenedorLabel.Size = New System.Drawing.Size(0, 13)
        Me.ContenedorLabel.TabIndex = 3
        '
        'ResultadosListView
        '
        Me.ResultadosListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.NombreColumnHeader, Me.TipoColumnHeader})
        Me.ResultadosListView.FullRowSelect = True
        Me.ResultadosListView.HideSelection = False
        Me.ResultadosListView.Location = New System.Drawing.Point(15, 65)
        Me.ResultadosListView.MultiSelect = False
        Me.ResultadosListView.Name = "ResultadosListView"
        Me.ResultadosListView.Size = New System.Drawing.Size(365, 200)
        Me.ResultadosListView.TabIndex = 4
        Me.ResultadosListView.UseCompatibleStateImageBehavior = False
        Me.ResultadosListView.View = System.Windows.Forms.View.Details
        '
        'NombreColumnHeader
        '
        Me.NombreColumnHeader.Text = "Nombre"
        Me.NombreColumnHeader.Width = 230
        '
        'TipoColumnHeader
        '
        Me.TipoColumnHeader.Text = "Tipo"
        Me.TipoColumnHeader.Width = 110
        '
        'AcceptButton
        '
        Me.AcceptButton.Location = New System.Drawing.Point(120, 280)
        Me.AcceptButton.Name = "AcceptButton"
        Me.AcceptButton.Size = New System.Drawing.Size(75, 23)
        Me.AcceptButton.TabIndex = 5
        Me.AcceptButton.Text = "Aceptar"
        Me.AcceptButton.UseVisualStyleBackColor = True
        '
        'CancelButton
        '
        Me.CancelButton.Location = New System.Drawing.Point(205, 280)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(75, 23)
        Me.CancelButton.TabIndex = 6
        Me.CancelButton.Text = "Cancelar"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'Buscador
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(394, 318)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.NombreTextBox)
        Me.Controls.Add(Me.BuscarButton)
        Me.Controls.Add(Me.ContenedorLabel)
        Me.Controls.Add(Me.ResultadosListView)
        Me.Controls.Add(Me.AcceptButton)
        Me.Controls.Add(Me.CancelButton)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Buscador"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Buscar"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents NombreTextBox As System.Windows.Forms.TextBox
    Friend WithEvents BuscarButton As System.Windows.Forms.Button
    Friend WithEvents ContenedorLabel As System.Windows.Forms.Label
    Friend WithEvents ResultadosListView As System.Windows.Forms.ListView
    Friend WithEvents NombreColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents TipoColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents AcceptButton As System.Windows.Forms.Button
    Friend WithEvents CancelButton As System.Windows.Forms.Button
End Class
