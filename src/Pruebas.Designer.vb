<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Pruebas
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
        Me.CrearUsuarioButton = New System.Windows.Forms.Button()
        Me.CrearGrupoButton = New System.Windows.Forms.Button()
        Me.PropiedadesUsuarioButton = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.UserTextBox = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.BuscarButton = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.GroupTextBox = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.PropiedadesGrupoButton = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.MoveButton = New System.Windows.Forms.Button()
        Me.ArbolButton = New System.Windows.Forms.Button()
        Me.RCompartidosButton = New System.Windows.Forms.Button()
        Me.DeleteRcompartidoButton = New System.Windows.Forms.Button()
        Me.ShapeContainer1 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
        Me.LineShape1 = New Microsoft.VisualBasic.PowerPacks.LineShape()
        Me.RCompartidosArbolButton = New System.Windows.Forms.Button()
        Me.RenameProfileButton = New System.Windows.Forms.Button()
        Me.IExplorerButton = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'CrearUsuarioButton
        '
        Me.CrearUsuarioButton.Location = New System.Drawing.Point(12, 12)
        Me.CrearUsuarioButton.Name = "CrearUsuarioButton"
        Me.CrearUsuarioButton.Size = New System.Drawing.Size(132, 47)
        Me.CrearUsuarioButton.TabIndex = 0
        Me.CrearUsuarioButton.Text = "Crear Usuario"
        Me.CrearUsuarioButton.UseVisualStyleBackColor = True
        '
        'CrearGrupoButton
        '
        Me.CrearGrupoButton.Location = New System.Drawing.Point(12, 81)
        Me.CrearGrupoButton.Name = "CrearGrupoButton"
        Me.CrearGrupoButton.Size = New System.Drawing.Size(132, 47)
        Me.CrearGrupoButton.TabIndex = 1
        Me.CrearGrupoButton.Text = "CrearGrupo"
        Me.CrearGrupoButton.UseVisualStyleBackColor = True
        '
        'PropiedadesUsuarioButton
        '
        Me.PropiedadesUsuarioButton.Location = New System.Drawing.Point(26, 47)
        Me.PropiedadesUsuarioButton.Name = "PropiedadesUsuarioButton"
        Me.PropiedadesUsuarioButton.Size = New System.Drawing.Size(132, 47)
        Me.PropiedadesUsuarioButton.TabIndex = 2
        Me.PropiedadesUsuarioButton.Text = "PropiedadesUsuario"
        Me.PropiedadesUsuarioButton.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.UserTextBox)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.PropiedadesUsuarioButton)
        Me.GroupBox1.Location = New System.Drawing.Point(176, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(171, 100)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Propiedades"
        '
        'UserTextBox
        '
        Me.UserTextBox.Location = New System.Drawing.Point(58, 14)
        Me.UserTextBox.Name = "UserTextBox"
        Me.UserTextBox.Size = New System.Drawing.Size(100, 20)
        Me.UserTextBox.TabIndex = 5
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 17)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(46, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Usuario:"
        '
        'BuscarButton
        '
        Me.BuscarButton.Location = New System.Drawing.Point(12, 144)
        Me.BuscarButton.Name = "BuscarButton"
        Me.BuscarButton.Size = New System.Drawing.Size(132, 49)
        Me.BuscarButton.TabIndex = 4
        Me.BuscarButton.Text = "Buscar"
        Me.BuscarButton.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.GroupTextBox)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.PropiedadesGrupoButton)
        Me.GroupBox2.Location = New System.Drawing.Point(176, 112)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(171, 100)
        Me.GroupBox2.TabIndex = 5
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Propiedades"
        '
        'GroupTextBox
        '
        Me.GroupTextBox.Location = New System.Drawing.Point(58, 14)
        Me.GroupTextBox.Name = "GroupTextBox"
        Me.GroupTextBox.Size = New System.Drawing.Size(100, 20)
        Me.GroupTextBox.TabIndex = 5
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 17)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(39, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Grupo:"
        '
        'PropiedadesGrupoButton
        '
        Me.PropiedadesGrupoButton.Location = New System.Drawing.Point(26, 47)
        Me.PropiedadesGrupoButton.Name = "PropiedadesGrupoButton"
        Me.PropiedadesGrupoButton.Size = New System.Drawing.Size(132, 47)
        Me.PropiedadesGrupoButton.TabIndex = 2
        Me.PropiedadesGrupoButton.Text = "PropiedadesGrupo"
        Me.PropiedadesGrupoButton.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(32, 199)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 6
        Me.Button1.Text = "Button1"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'MoveButton
        '
        Me.MoveButton.Location = New System.Drawing.Point(12, 228)
        Me.MoveButton.Name = "MoveButton"
        Me.MoveButton.Size = New System.Drawing.Size(132, 46)
        Me.MoveButton.TabIndex = 7
        Me.MoveButton.Text = "Mover"
        Me.MoveButton.UseVisualStyleBackColor = True
        '
        'ArbolButton
        '
        Me.ArbolButton.Location = New System.Drawing.Point(202, 228)
        Me.ArbolButton.Name = "ArbolButton"
        Me.ArbolButton.Size = New System.Drawing.Size(132, 46)
        Me.ArbolButton.TabIndex = 8
        Me.ArbolButton.Text = "Arbol"
        Me.ArbolButton.UseVisualStyleBackColor = True
        '
        'RCompartidosButton
        '
        Me.RCompartidosButton.Location = New System.Drawing.Point(202, 306)
        Me.RCompartidosButton.Name = "RCompartidosButton"
        Me.RCompartidosButton.Size = New System.Drawing.Size(132, 48)
        Me.RCompartidosButton.TabIndex = 9
        Me.RCompartidosButton.Text = "Recursos compartidos"
        Me.RCompartidosButton.UseVisualStyleBackColor = True
        '
        'DeleteRcompartidoButton
        '
        Me.DeleteRcompartidoButton.Location = New System.Drawing.Point(12, 306)
        Me.DeleteRcompartidoButton.Name = "DeleteRcompartidoButton"
        Me.DeleteRcompartidoButton.Size = New System.Drawing.Size(132, 48)
        Me.DeleteRcompartidoButton.TabIndex = 10
        Me.DeleteRcompartidoButton.Text = "Eliminar Recurso compartidos"
        Me.DeleteRcompartidoButton.UseVisualStyleBackColor = True
        '
        'ShapeContainer1
        '
        Me.ShapeContainer1.Location = New System.Drawing.Point(0, 0)
        Me.ShapeContainer1.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer1.Name = "ShapeContainer1"
        Me.ShapeContainer1.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.LineShape1})
        Me.ShapeContainer1.Size = New System.Drawing.Size(354, 510)
        Me.ShapeContainer1.TabIndex = 11
        Me.ShapeContainer1.TabStop = False
        '
        'LineShape1
        '
        Me.LineShape1.Name = "LineShape1"
        Me.LineShape1.X1 = 19
        Me.LineShape1.X2 = 329
        Me.LineShape1.Y1 = 292
        Me.LineShape1.Y2 = 292
        '
        'RCompartidosArbolButton
        '
        Me.RCompartidosArbolButton.Location = New System.Drawing.Point(96, 378)
        Me.RCompartidosArbolButton.Name = "RCompartidosArbolButton"
        Me.RCompartidosArbolButton.Size = New System.Drawing.Size(150, 48)
        Me.RCompartidosArbolButton.TabIndex = 12
        Me.RCompartidosArbolButton.Text = "Recursos Compartidos Arbol"
        Me.RCompartidosArbolButton.UseVisualStyleBackColor = True
        '
        'RenameProfileButton
        '
        Me.RenameProfileButton.Location = New System.Drawing.Point(12, 443)
        Me.RenameProfileButton.Name = "RenameProfileButton"
        Me.RenameProfileButton.Size = New System.Drawing.Size(132, 47)
        Me.RenameProfileButton.TabIndex = 13
        Me.RenameProfileButton.Text = "Renombrar Perfil"
        Me.RenameProfileButton.UseVisualStyleBackColor = True
        '
        'IExplorerButton
        '
        Me.IExplorerButton.Location = New System.Drawing.Point(202, 443)
        Me.IExplorerButton.Name = "IExplorerButton"
        Me.IExplorerButton.Size = New System.Drawing.Size(132, 47)
        Me.IExplorerButton.TabIndex = 14
        Me.IExplorerButton.Text = "IExplorer"
        Me.IExplorerButton.UseVisualStyleBackColor = True
        '
        'Pruebas
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(354, 510)
        Me.Controls.Add(Me.IExplorerButton)
        Me.Controls.Add(Me.RenameProfileButton)
        Me.Controls.Add(Me.RCompartidosArbolButton)
        Me.Controls.Add(Me.DeleteRcompartidoButton)
        Me.Controls.Add(Me.RCompartidosButton)
        Me.Controls.Add(Me.ArbolButton)
        Me.Controls.Add(Me.MoveButton)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.BuscarButton)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.CrearGrupoButton)
        Me.Controls.Add(Me.CrearUsuarioButton)
        Me.Controls.Add(Me.ShapeContainer1)
        Me.Name = "Pruebas"
        Me.Text = "Pruebas"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CrearUsuarioButton As System.Windows.Forms.Button
    Friend WithEvents CrearGrupoButton As System.Windows.Forms.Button
    Friend WithEvents PropiedadesUsuarioButton As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents UserTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents BuscarButton As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents PropiedadesGrupoButton As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents MoveButton As System.Windows.Forms.Button
    Friend WithEvents ArbolButton As System.Windows.Forms.Button
    Friend WithEvents RCompartidosButton As System.Windows.Forms.Button
    Friend WithEvents DeleteRcompartidoButton As System.Windows.Forms.Button
    Friend WithEvents ShapeContainer1 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Friend WithEvents LineShape1 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents RCompartidosArbolButton As System.Windows.Forms.Button
    Friend WithEvents RenameProfileButton As System.Windows.Forms.Button
    Friend WithEvents IExplorerButton As System.Windows.Forms.Button
End Class
