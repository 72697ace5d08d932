<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NUsuario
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(NUsuario))
        Me.FondoPanel = New System.Windows.Forms.Panel()
        Me.ShapeContainer1 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
        Me.LineShape1 = New Microsoft.VisualBasic.PowerPacks.LineShape()
        Me.LineShape2 = New Microsoft.VisualBasic.PowerPacks.LineShape()
        Me.BackPanel = New System.Windows.Forms.Panel()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.NextButton = New System.Windows.Forms.Button()
        Me.BackButton = New System.Windows.Forms.Button()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.OULabel = New System.Windows.Forms.Label()
        Me.CreateInLabel = New System.Windows.Forms.Label()
        Me.NamePanel = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.FirstNameLabel = New System.Windows.Forms.Label()
        Me.NameTextBox = New System.Windows.Forms.TextBox()
        Me.UserMTextBox = New System.Windows.Forms.TextBox()
        Me.ChangeButton = New System.Windows.Forms.Button()
        Me.ManagedByPanel = New System.Windows.Forms.Panel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.AliasLabel = New System.Windows.Forms.Label()
        Me.GUIDTextBox = New System.Windows.Forms.TextBox()
        Me.ManagedByCheckBox = New System.Windows.Forms.CheckBox()
        Me.ResumePanel = New System.Windows.Forms.Panel()
        Me.FinishLabel = New System.Windows.Forms.Label()
        Me.ResumeTextBox = New System.Windows.Forms.TextBox()
        Me.FondoPanel.SuspendLayout()
        Me.BackPanel.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.NamePanel.SuspendLayout()
        Me.ManagedByPanel.SuspendLayout()
        Me.ResumePanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'FondoPanel
        '
        Me.FondoPanel.BackColor = System.Drawing.Color.Gainsboro
        Me.FondoPanel.Controls.Add(Me.OULabel)
        Me.FondoPanel.Controls.Add(Me.CreateInLabel)
        Me.FondoPanel.Controls.Add(Me.PictureBox1)
        Me.FondoPanel.Controls.Add(Me.BackButton)
        Me.FondoPanel.Controls.Add(Me.NextButton)
        Me.FondoPanel.Controls.Add(Me.CancelButton)
        Me.FondoPanel.Controls.Add(Me.BackPanel)
        Me.FondoPanel.Controls.Add(Me.ShapeContainer1)
        Me.FondoPanel.Location = New System.Drawing.Point(0, 0)
        Me.FondoPanel.Name = "FondoPanel"
        Me.FondoPanel.Size = New System.Drawing.Size(449, 430)
        Me.FondoPanel.TabIndex = 0
        '
        'ShapeContainer1
        '
        Me.ShapeContainer1.Location = New System.Drawing.Point(0, 0)
        Me.ShapeContainer1.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer1.Name = "ShapeContainer1"
        Me.ShapeContainer1.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.LineShape2, Me.LineShape1})
        Me.ShapeContainer1.Size = New System.Drawing.Size(449, 430)
        Me.ShapeContainer1.TabIndex = 0
        Me.ShapeContainer1.TabStop = False
        '
        'LineShape1
        '
        Me.LineShape1.Name = "LineShape1"
        Me.LineShape1.X1 = 33
        Me.LineShape1.X2 = 403
        Me.LineShape1.Y1 = 99
        Me.LineShape1.Y2 = 99
        '
        'LineShape2
        '
        Me.LineShape2.Name = "LineShape2"
        Me.LineShape2.X1 = 36
        Me.LineShape2.X2 = 407
        Me.LineShape2.Y1 = 338
        Me.LineShape2.Y2 = 338
        '
        'BackPanel
        '
        Me.BackPanel.Controls.Add(Me.ResumePanel)
        Me.BackPanel.Controls.Add(Me.ManagedByPanel)
        Me.BackPanel.Controls.Add(Me.NamePanel)
        Me.BackPanel.Location = New System.Drawing.Point(33, 108)
        Me.BackPanel.Name = "BackPanel"
        Me.BackPanel.Size = New System.Drawing.Size(375, 222)
        Me.BackPanel.TabIndex = 1
        '
        'CancelButton
        '
        Me.CancelButton.Location = New System.Drawing.Point(337, 366)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(89, 35)
        Me.CancelButton.TabIndex = 0
        Me.CancelButton.Text = "Cancelar"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'NextButton
        '
        Me.NextButton.Location = New System.Drawing.Point(204, 366)
        Me.NextButton.Name = "NextButton"
        Me.NextButton.Size = New System.Drawing.Size(89, 35)
        Me.NextButton.TabIndex = 2
        Me.NextButton.Text = "Siguiente>"
        Me.NextButton.UseVisualStyleBackColor = True
        '
        'BackButton
        '
        Me.BackButton.Location = New System.Drawing.Point(109, 366)
        Me.BackButton.Name = "BackButton"
        Me.BackButton.Size = New System.Drawing.Size(89, 35)
        Me.BackButton.TabIndex = 3
        Me.BackButton.Text = "<Atrás"
        Me.BackButton.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.InitialImage = CType(resources.GetObject("PictureBox1.InitialImage"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(33, 31)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(38, 39)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 13
        Me.PictureBox1.TabStop = False
        '
        'OULabel
        '
        Me.OULabel.AutoSize = True
        Me.OULabel.Location = New System.Drawing.Point(201, 48)
        Me.OULabel.Name = "OULabel"
        Me.OULabel.Size = New System.Drawing.Size(0, 13)
        Me.OULabel.TabIndex = 7
        '
        'CreateInLabel
        '
        Me.CreateInLabel.AutoSize = True
        Me.CreateInLabel.Location = New System.Drawing.Point(106, 48)
        Me.CreateInLabel.Name = "CreateInLabel"
        Me.CreateInLabel.Size = New System.Drawing.Size(59, 13)
        Me.CreateInLabel.TabIndex = 6
        Me.CreateInLabel.Text = "Creado en:"
        '
        'NamePanel
        '
        Me.NamePanel.Controls.Add(Me.ChangeButton)
        Me.NamePanel.Controls.Add(Me.UserMTextBox)
        Me.NamePanel.Controls.Add(Me.NameTextBox)
        Me.NamePanel.Controls.Add(Me.Label2)
        Me.NamePanel.Controls.Add(Me.Label1)
        Me.NamePanel.Controls.Add(Me.FirstNameLabel)
        Me.NamePanel.Location = New System.Drawing.Point(18, 14)
        Me.NamePanel.Name = "NamePanel"
        Me.NamePanel.Size = New System.Drawing.Size(114, 94)
        Me.NamePanel.TabIndex = 14
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(15, 107)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(87, 13)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Usuario o Grupo:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(15, 83)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(298, 13)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "El siguiente usuario o grupo puede añadir el equipo al dominio"
        '
        'FirstNameLabel
        '
        Me.FirstNameLabel.AutoSize = True
        Me.FirstNameLabel.Location = New System.Drawing.Point(15, 39)
        Me.FirstNameLabel.Name = "FirstNameLabel"
        Me.FirstNameLabel.Size = New System.Drawing.Size(100, 13)
        Me.FirstNameLabel.TabIndex = 4
        Me.FirstNameLabel.Text = "Nombre del Equipo:"
        '
        'NameTextBox
        '
        Me.NameTextBox.Location = New System.Drawing.Point(135, 36)
        Me.NameTextBox.Name = "NameTextBox"
        Me.NameTextBox.Size = New System.Drawing.Size(213, 20)
        Me.NameTextBox.TabIndex = 7
        '
        'UserMTextBox
        '
        Me.UserMTextBox.Location = New System.Drawing.Point(15, 148)
        Me.UserMTextBox.Name = "UserMTextBox"
        Me.UserMTextBox.Size = New System.Drawing.Size(241, 20)
        Me.UserMTextBox.TabIndex = 8
        '
        'ChangeButton
        '
        Me.ChangeButton.Location = New System.Drawing.Point(273, 145)
        Me.ChangeButton.Name = "ChangeButton"
        Me.ChangeButton.Size = New System.Drawing.Size(75, 23)
        Me.ChangeButton.TabIndex = 9
        Me.ChangeButton.Text = "Cambiar"
        Me.ChangeButton.UseVisualStyleBackColor = True
        '
        'ManagedByPanel
        '
        Me.ManagedByPanel.Controls.Add(Me.ManagedByCheckBox)
        Me.ManagedByPanel.Controls.Add(Me.GUIDTextBox)
        Me.ManagedByPanel.Controls.Add(Me.Label3)
        Me.ManagedByPanel.Controls.Add(Me.AliasLabel)
        Me.ManagedByPanel.Location = New System.Drawing.Point(197, 24)
        Me.ManagedByPanel.Name = "ManagedByPanel"
        Me.ManagedByPanel.Size = New System.Drawing.Size(120, 110)
        Me.ManagedByPanel.TabIndex = 15
        '
        'Label3
        '
        Me.Label3.AllowDrop = True
        Me.Label3.Location = New System.Drawing.Point(7, 16)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(359, 50)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = resources.GetString("Label3.Text")
        '
        'AliasLabel
        '
        Me.AliasLabel.AutoSize = True
        Me.AliasLabel.Location = New System.Drawing.Point(9, 134)
        Me.AliasLabel.Name = "AliasLabel"
        Me.AliasLabel.Size = New System.Drawing.Size(194, 13)
        Me.AliasLabel.TabIndex = 4
        Me.AliasLabel.Text = "ID unitaria del ordenador (GUID/UUID):"
        '
        'GUIDTextBox
        '
        Me.GUIDTextBox.Location = New System.Drawing.Point(12, 159)
        Me.GUIDTextBox.Name = "GUIDTextBox"
        Me.GUIDTextBox.Size = New System.Drawing.Size(340, 20)
        Me.GUIDTextBox.TabIndex = 6
        '
        'ManagedByCheckBox
        '
        Me.ManagedByCheckBox.AutoSize = True
        Me.ManagedByCheckBox.Location = New System.Drawing.Point(12, 88)
        Me.ManagedByCheckBox.Name = "ManagedByCheckBox"
        Me.ManagedByCheckBox.Size = New System.Drawing.Size(189, 17)
        Me.ManagedByCheckBox.TabIndex = 7
        Me.ManagedByCheckBox.Text = "Este es un ordenador administrado"
        Me.ManagedByCheckBox.UseVisualStyleBackColor = True
        '
        'ResumePanel
        '
        Me.ResumePanel.Controls.Add(Me.ResumeTextBox)
        Me.ResumePanel.Controls.Add(Me.FinishLabel)
        Me.ResumePanel.Location = New System.Drawing.Point(33, 119)
        Me.ResumePanel.Name = "ResumePanel"
        Me.ResumePanel.Size = New System.Drawing.Size(100, 84)
        Me.ResumePanel.TabIndex = 8
        '
        'FinishLabel
        '
        Me.FinishLabel.AutoSize = True
        Me.FinishLabel.Location = New System.Drawing.Point(12, 9)
        Me.FinishLabel.Name = "FinishLabel"
        Me.FinishLabel.Size = New System.Drawing.Size(277, 13)
        Me.FinishLabel.TabIndex = 1
        Me.FinishLabel.Text = "Al hacer click en finalizar, el siguiente objeto será creado:"
        '
        'ResumeTextBox
        '
        Me.ResumeTextBox.Location = New System.Drawing.Point(15, 32)
        Me.ResumeTextBox.Multiline = True
        Me.ResumeTextBox.Name = "ResumeTextBox"
        Me.ResumeTextBox.Size = New System.Drawing.Size(337, 166)
        Me.ResumeTextBox.TabIndex = 2
        '
        'NUsuario
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(448, 428)
        Me.Controls.Add(Me.FondoPanel)
        Me.Name = "NUsuario"
        Me.Text = "Nuevo Usuario"
        Me.FondoPanel.ResumeLayout(False)
        Me.FondoPanel.PerformLayout()
        Me.BackPanel.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.NamePanel.ResumeLayout(False)
        Me.NamePanel.PerformLayout()
        Me.ManagedByPanel.ResumeLayout(False)
        Me.ManagedByPanel.PerformLayout()
        Me.ResumePanel.ResumeLayout(False)
        Me.ResumePanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FondoPanel As System.Windows.Forms.Panel
    Friend WithEvents ShapeContainer1 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Friend WithEvents LineShape2 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents LineShape1 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents BackPanel As System.Windows.Forms.Panel
    Friend WithEvents BackButton As System.Windows.Forms.Button
    Friend WithEvents NextButton As System.Windows.Forms.Button
    Friend WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents OULabel As System.Windows.Forms.Label
    Friend WithEvents CreateInLabel As System.Windows.Forms.Label
    Friend WithEvents NamePanel As System.Windows.Forms.Panel
    Friend WithEvents NameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents FirstNameLabel As System.Windows.Forms.Label
    Friend WithEvents ChangeButton As System.Windows.Forms.Button
    Friend WithEvents UserMTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ManagedByPanel As System.Windows.Forms.Panel
    Friend WithEvents GUIDTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents AliasLabel As System.Windows.Forms.Label
    Friend WithEvents ManagedByCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ResumePanel As System.Windows.Forms.Panel
    Friend WithEvents FinishLabel As System.Windows.Forms.Label
    Friend WithEvents ResumeTextBox As System.Windows.Forms.TextBox
End Class
