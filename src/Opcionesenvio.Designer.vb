<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OpcionesEnvio
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(OpcionesEnvio))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.AcceptButton = New System.Windows.Forms.Button()
        Me.cancelButton = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.MaxRecipientsTextBox = New System.Windows.Forms.TextBox()
        Me.MaxRecipientsRadioButton = New System.Windows.Forms.RadioButton()
        Me.DefaultRecipientsRadioButton = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.ModifyButton = New System.Windows.Forms.Button()
        Me.DeliverbothCheckBox = New System.Windows.Forms.CheckBox()
        Me.ForwardToTextBox = New System.Windows.Forms.TextBox()
        Me.ForwardToRadioButton = New System.Windows.Forms.RadioButton()
        Me.NoneRadioButton = New System.Windows.Forms.RadioButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.RemoveButton = New System.Windows.Forms.Button()
        Me.AddButton = New System.Windows.Forms.Button()
        Me.UsersListView = New System.Windows.Forms.ListView()
        Me.ShapeContainer1 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
        Me.LineShape1 = New Microsoft.VisualBasic.PowerPacks.LineShape()
        Me.Panel1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Gainsboro
        Me.Panel1.Controls.Add(Me.AcceptButton)
        Me.Panel1.Controls.Add(Me.cancelButton)
        Me.Panel1.Controls.Add(Me.GroupBox3)
        Me.Panel1.Controls.Add(Me.GroupBox2)
        Me.Panel1.Controls.Add(Me.GroupBox1)
        Me.Panel1.Controls.Add(Me.ShapeContainer1)
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(381, 457)
        Me.Panel1.TabIndex = 0
        '
        'AcceptButton
        '
        Me.AcceptButton.Location = New System.Drawing.Point(165, 412)
        Me.AcceptButton.Name = "AcceptButton"
        Me.AcceptButton.Size = New System.Drawing.Size(95, 31)
        Me.AcceptButton.TabIndex = 5
        Me.AcceptButton.Text = "Aceptar"
        Me.AcceptButton.UseVisualStyleBackColor = True
        '
        'cancelButton
        '
        Me.cancelButton.Location = New System.Drawing.Point(273, 412)
        Me.cancelButton.Name = "cancelButton"
        Me.cancelButton.Size = New System.Drawing.Size(95, 31)
        Me.cancelButton.TabIndex = 4
        Me.cancelButton.Text = "Cancelar"
        Me.cancelButton.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.MaxRecipientsTextBox)
        Me.GroupBox3.Controls.Add(Me.MaxRecipientsRadioButton)
        Me.GroupBox3.Controls.Add(Me.DefaultRecipientsRadioButton)
        Me.GroupBox3.Location = New System.Drawing.Point(4, 278)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(374, 91)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Límites de destinatarios"
        '
        'MaxRecipientsTextBox
        '
        Me.MaxRecipientsTextBox.Location = New System.Drawing.Point(289, 35)
        Me.MaxRecipientsTextBox.Name = "MaxRecipientsTextBox"
        Me.MaxRecipientsTextBox.Size = New System.Drawing.Size(73, 20)
        Me.MaxRecipientsTextBox.TabIndex = 2
        '
        'MaxRecipientsRadioButton
        '
        Me.MaxRecipientsRadioButton.AutoSize = True
        Me.MaxRecipientsRadioButton.Location = New System.Drawing.Point(128, 36)
        Me.MaxRecipientsRadioButton.Name = "MaxRecipientsRadioButton"
        Me.MaxRecipientsRadioButton.Size = New System.Drawing.Size(155, 17)
        Me.MaxRecipientsRadioButton.TabIndex = 1
        Me.MaxRecipientsRadioButton.TabStop = True
        Me.MaxRecipientsRadioButton.Text = "Nº máximo de destinatarios:"
        Me.MaxRecipientsRadioButton.UseVisualStyleBackColor = True
        '
        'DefaultRecipientsRadioButton
        '
        Me.DefaultRecipientsRadioButton.AutoSize = True
        Me.DefaultRecipientsRadioButton.Location = New System.Drawing.Point(21, 36)
        Me.DefaultRecipientsRadioButton.Name = "DefaultRecipientsRadioButton"
        Me.DefaultRecipientsRadioButton.Size = New System.Drawing.Size(80, 17)
        Me.DefaultRecipientsRadioButton.TabIndex = 0
        Me.DefaultRecipientsRadioButton.TabStop = True
        Me.DefaultRecipientsRadioButton.Text = "Por defecto"
        Me.DefaultRecipientsRadioButton.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.ModifyButton)
        Me.GroupBox2.Controls.Add(Me.DeliverbothCheckBox)
        Me.GroupBox2.Controls.Add(Me.ForwardToTextBox)
        Me.GroupBox2.Controls.Add(Me.ForwardToRadioButton)
        Me.GroupBox2.Controls.Add(Me.NoneRadioButton)
        Me.GroupBox2.Location = New System.Drawing.Point(4, 146)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(374, 126)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Dirección a la que redireccionar el correo"
        '
        'ModifyButton
        '
        Me.ModifyButton.Location = New System.Drawing.Point(287, 63)
        Me.ModifyButton.Name = "ModifyButton"
        Me.ModifyButton.Size = New System.Drawing.Size(75, 23)
        Me.ModifyButton.TabIndex = 4
        Me.ModifyButton.Text = "Modificar"
        Me.ModifyButton.UseVisualStyleBackColor = True
        '
        'DeliverbothCheckBox
        '
        Me.DeliverbothCheckBox.AutoSize = True
        Me.DeliverbothCheckBox.Location = New System.Drawing.Point(21, 91)
        Me.DeliverbothCheckBox.Name = "DeliverbothCheckBox"
        Me.DeliverbothCheckBox.Size = New System.Drawing.Size(268, 17)
        Me.DeliverbothCheckBox.TabIndex = 3
        Me.DeliverbothCheckBox.Text = "Enviar mensajes tanto a la dirección como al buzón"
        Me.DeliverbothCheckBox.UseVisualStyleBackColor = True
        '
        'ForwardToTextBox
        '
        Me.ForwardToTextBox.Location = New System.Drawing.Point(21, 65)
        Me.ForwardToTextBox.Name = "ForwardToTextBox"
        Me.ForwardToTextBox.ReadOnly = True
        Me.ForwardToTextBox.Size = New System.Drawing.Size(254, 20)
        Me.ForwardToTextBox.TabIndex = 2
        '
        'ForwardToRadioButton
        '
        Me.ForwardToRadioButton.AutoSize = True
        Me.ForwardToRadioButton.Location = New System.Drawing.Point(21, 42)
        Me.ForwardToRadioButton.Name = "ForwardToRadioButton"
        Me.ForwardToRadioButton.Size = New System.Drawing.Size(103, 17)
        Me.ForwardToRadioButton.TabIndex = 1
        Me.ForwardToRadioButton.TabStop = True
        Me.ForwardToRadioButton.Text = "Redireccionar a:"
        Me.ForwardToRadioButton.UseVisualStyleBackColor = True
        '
        'NoneRadioButton
        '
        Me.NoneRadioButton.AutoSize = True
        Me.NoneRadioButton.Location = New System.Drawing.Point(21, 19)
        Me.NoneRadioButton.Name = "NoneRadioButton"
        Me.NoneRadioButton.Size = New System.Drawing.Size(65, 17)
        Me.NoneRadioButton.TabIndex = 0
        Me.NoneRadioButton.TabStop = True
        Me.NoneRadioButton.Text = "Ninguna"
        Me.NoneRadioButton.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.RemoveButton)
        Me.GroupBox1.Controls.Add(Me.AddButton)
        Me.GroupBox1.Controls.Add(Me.UsersListView)
        Me.GroupBox1.Location = New System.Drawing.Point(4, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(374, 126)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Envío como"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(18, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(127, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Conceder este permiso a:"
        '
        'RemoveButton
        '
        Me.RemoveButton.Location = New System.Drawing.Point(289, 62)
        Me.RemoveButton.Name = "RemoveButton"
        Me.RemoveButton.Size = New System.Drawing.Size(75, 23)
        Me.RemoveButton.TabIndex = 2
        Me.RemoveButton.Text = "Eliminar"
        Me.RemoveButton.UseVisualStyleBackColor = True
        '
        'AddButton
        '
        Me.AddButton.Location = New System.Drawing.Point(289, 33)
        Me.AddButton.Name = "AddButton"
        Me.AddButton.Size = New System.Drawing.Size(75, 23)
        Me.AddButton.TabIndex = 1
        Me.AddButton.Text = "Añadir"
        Me.AddButton.UseVisualStyleBackColor = True
        '
        'UsersListView
        '
        Me.UsersListView.Location = New System.Drawing.Point(21, 33)
        Me.UsersListView.Name = "UsersListView"
        Me.UsersListView.Size = New System.Drawing.Size(254, 78)
        Me.UsersListView.TabIndex = 0
        Me.UsersListView.UseCompatibleStateImageBehavior = False
        '
        'ShapeContainer1
        '
        Me.ShapeContainer1.Location = New System.Drawing.Point(0, 0)
        Me.ShapeContainer1.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer1.Name = "ShapeContainer1"
        Me.ShapeContainer1.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.LineShape1})
        Me.ShapeContainer1.Size = New System.Drawing.Size(381, 457)
        Me.ShapeContainer1.TabIndex = 3
        Me.ShapeContainer1.TabStop = False
        '
        'LineShape1
        '
        Me.LineShape1.Name = "LineShape1"
        Me.LineShape1.X1 = 13
        Me.LineShape1.X2 = 365
        Me.LineShape1.Y1 = 382
        Me.LineShape1.Y2 = 382
        '
        'OpcionesEnvio
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(380, 455)
        Me.Controls.Add(Me.Panel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "OpcionesEnvio"
        Me.Text = "Opciones de envío"
        Me.Panel1.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents AcceptButton As System.Windows.Forms.Button
    Friend WithEvents cancelButton As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents ShapeContainer1 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Friend WithEvents LineShape1 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents RemoveButton As System.Windows.Forms.Button
    Friend WithEvents AddButton As System.Windows.Forms.Button
    Friend WithEvents UsersListView As System.Windows.Forms.ListView
    Friend WithEvents MaxRecipientsTextBox As System.Windows.Forms.TextBox
    Friend WithEvents MaxRecipientsRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents DefaultRecipientsRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ModifyButton As System.Windows.Forms.Button
    Friend WithEvents DeliverbothCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ForwardToTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ForwardToRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents NoneRadioButton As System.Windows.Forms.RadioButton
End Class
