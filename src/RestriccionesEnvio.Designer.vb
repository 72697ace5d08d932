<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RestriccionesEnvio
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
        Me.SendGroupBox = New System.Windows.Forms.GroupBox()
        Me.SendKBTextBox = New System.Windows.Forms.TextBox()
        Me.SendKBRadioButton = New System.Windows.Forms.RadioButton()
        Me.SendDefaultRadioButton = New System.Windows.Forms.RadioButton()
        Me.ReceiveGroupBox = New System.Windows.Forms.GroupBox()
        Me.ReceiveKBTextBox = New System.Windows.Forms.TextBox()
        Me.ReceiveKBRadioButton = New System.Windows.Forms.RadioButton()
        Me.ReceiveDefaultRadioButton = New System.Windows.Forms.RadioButton()
        Me.RestrictionsGroupBox = New System.Windows.Forms.GroupBox()
        Me.RemoveButton = New System.Windows.Forms.Button()
        Me.AddButton = New System.Windows.Forms.Button()
        Me.UsersListView = New System.Windows.Forms.ListView()
        Me.ExceptFromRadioButton = New System.Windows.Forms.RadioButton()
        Me.OnlyFromRadioButton = New System.Windows.Forms.RadioButton()
        Me.FromEveryoneRadioButton = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.AuthOnlyCheckBox = New System.Windows.Forms.CheckBox()
        Me.AcceptButton = New System.Windows.Forms.Button()
        Me.cancelButton = New System.Windows.Forms.Button()
        Me.SendGroupBox.SuspendLayout()
        Me.ReceiveGroupBox.SuspendLayout()
        Me.RestrictionsGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'SendGroupBox
        '
        Me.SendGroupBox.Controls.Add(Me.SendKBTextBox)
        Me.SendGroupBox.Controls.Add(Me.SendKBRadioButton)
        Me.SendGroupBox.Controls.Add(Me.SendDefaultRadioButton)
        Me.SendGroupBox.Location = New System.Drawing.Point(12, 12)
        Me.SendGroupBox.Name = "SendGroupBox"
        Me.SendGroupBox.Size = New System.Drawing.Size(356, 50)
        Me.SendGroupBox.TabIndex = 0
        Me.SendGroupBox.TabStop = False
        Me.SendGroupBox.Text = "Tamaño de los mensajes de salida"
        '
        'SendKBTextBox
        '
        Me.SendKBTextBox.Location = New System.Drawing.Point(260, 19)
        Me.SendKBTextBox.Name = "SendKBTextBox"
        Me.SendKBTextBox.Size = New System.Drawing.Size(80, 20)
        Me.SendKBTextBox.TabIndex = 2
        '
        'SendKBRadioButton
        '
        Me.SendKBRadioButton.AutoSize = True
        Me.SendKBRadioButton.Location = New System.Drawing.Point(150, 20)
        Me.SendKBRadioButton.Name = "SendKBRadioButton"
        Me.SendKBRadioButton.Size = New System.Drawing.Size(96, 17)
        Me.SendKBRadioButton.TabIndex = 1
        Me.SendKBRadioButton.Text = "Máximo en KB:"
        Me.SendKBRadioButton.UseVisualStyleBackColor = True
        '
        'SendDefaultRadioButton
        '
        Me.SendDefaultRadioButton.AutoSize = True
        Me.SendDefaultRadioButton.Location = New System.Drawing.Point(15, 20)
        Me.SendDefaultRadioButton.Name = "SendDefaultRadioButton"
        Me.SendDefaultRadioButton.Size = New System.Drawing.Size(109, 17)
        Me.SendDefaultRadioButton.TabIndex = 0
        Me.SendDefaultRadioButton.Text = "Límite por defecto"
        Me.SendDefaultRadioButton.UseVisualStyleBackColor = True
        '
        'ReceiveGroupBox
        '
        Me.ReceiveGroupBox.Controls.Add(Me.ReceiveKBTextBox)
        Me.ReceiveGroupBox.Controls.Add(Me.ReceiveKBRadioButton)
        Me.ReceiveGroupBox.Controls.Add(Me.ReceiveDefaultRadioButton)
        Me.ReceiveGroupBox.Location = New System.Drawing.Point(12, 68)
        Me.ReceiveGroupBox.Name = "ReceiveGroupBox"
        Me.ReceiveGroupBox.Size = New System.Drawing.Size(356, 50)
        Me.ReceiveGroupBox.TabIndex = 1
        Me.ReceiveGroupBox.TabStop = False
        Me.ReceiveGroupBox.Text = "Tamaño de los mensajes de entrada"
        '
        'ReceiveKBTextBox
        '
        Me.ReceiveKBTextBox.Location = New System.Drawing.Point(260, 19)
        Me.ReceiveKBTextBox.Name = "ReceiveKBTextBox"
        Me.ReceiveKBTextBox.Size = New System.Drawing.Size(80, 20)
        Me.ReceiveKBTextBox.TabIndex = 2
        '
        'ReceiveKBRadioButton
        '
        Me.ReceiveKBRadioButton.AutoSize = True
        Me.ReceiveKBRadioButton.Location = New System.Drawing.Point(150, 20)
        Me.ReceiveKBRadioButton.Name = "ReceiveKBRadioButton"
        Me.ReceiveKBRadioButton.Size = New System.Drawing.Size(96, 17)
        Me.ReceiveKBRadioButton.TabIndex = 1
        Me.ReceiveKBRadioButton.Text = "Máximo en KB:"
        Me.ReceiveKBRadioButton.UseVisualStyleBackColor = True
        '
        'ReceiveDefaultRadioButton
        '
        Me.ReceiveDefaultRadioButton.AutoSize = True
        Me.ReceiveDefaultRadioButton.Location = New System.Drawing.Point(15, 20)
        Me.ReceiveDefaultRadioButton.Name = "ReceiveDefaultRadioButton"
        Me.ReceiveDefaultRadioButton.Size = New System.Drawing.Size(109, 17)
        Me.ReceiveDefaultRadioButton.TabIndex = 0
        Me.ReceiveDefaultRadioButton.Text = "Límite por defecto"
        Me.ReceiveDefaultRadioButton.UseVisualStyleBackColor = True
        '
        'RestrictionsGroupBox
        '
        Me.RestrictionsGroupBox.Controls.Add(Me.RemoveButton)
        Me.RestrictionsGroupBox.Controls.Add(Me.AddButton)
        Me.RestrictionsGroupBox.Controls.Add(Me.UsersListView)
        Me.RestrictionsGroupBox.Controls.Add(Me.ExceptFromRadioButton)
        Me.RestrictionsGroupBox.Controls.Add(Me.OnlyFromRadioButton)
        Me.RestrictionsGroupBox.Controls.Add(Me.FromEveryoneRadioButton)
        Me.RestrictionsGroupBox.Controls.Add(Me.Label1)
        Me.RestrictionsGroupBox.Controls.Add(Me.AuthOnlyCheckBox)
        Me.RestrictionsGroupBox.Location = New System.Drawing.Point(12, 124)
        Me.RestrictionsGroupBox.Name = "RestrictionsGroupBox"
        Me.RestrictionsGroupBox.Size = New System.Drawing.Size(356, 250)
        Me.RestrictionsGroupBox.TabIndex = 2
        Me.RestrictionsGroupBox.TabStop = False
        Me.RestrictionsGroupBox.Text = "Restricciones del mensaje"
        '
        'RemoveButton
        '
        Me.RemoveButton.Location = New System.Drawing.Point(268, 168)
        Me.RemoveButton.Name = "RemoveButton"
        Me.RemoveButton.Size = New System.Drawing.Size(75, 23)
        Me.RemoveButton.TabIndex = 7
        Me.RemoveButton.Text = "Eliminar"
        Me.RemoveButton.UseVisualStyleBackColor = True
        '
        'AddButton
        '
        Me.AddButton.Location = New System.Drawing.Point(268, 134)
        Me.AddButton.Name = "AddButton"
        Me.AddButton.Size = New System.Drawing.Size(75, 23)
        Me.AddButton.TabIndex = 6
        Me.AddButton.Text = "Añadir"
        Me.AddButton.UseVisualStyleBackColor = True
        '
        'UsersListView
        '
        Me.UsersListView.Location = New System.Drawing.Point(15, 134)
        Me.UsersListView.Name = "UsersListView"
        Me.UsersListView.Size = New System.Drawing.Size(240, 105)
        Me.UsersListView.TabIndex = 5
        Me.UsersListView.UseCompatibleStateImageBehavior = False
        Me.UsersListView.View = System.Windows.Forms.View.List
        '
        'ExceptFromRadioButton
        '
        Me.ExceptFromRadioButton.AutoSize = True
        Me.ExceptFromRadioButton.Location = New System.Drawing.Point(15, 109)
        Me.ExceptFromRadioButton.Name = "ExceptFromRadioButton"
        Me.ExceptFromRadioButton.Size = New System.Drawing.Size(143, 17)
        Me.ExceptFromRadioButton.TabIndex = 4
        Me.ExceptFromRadioButton.Text = "De cualquiera menos de:"
        Me.ExceptFromRadioButton.UseVisualStyleBackColor = True
        '
        'OnlyFromRadioButton
        '
        Me.OnlyFromRadioButton.AutoSize = True
        Me.OnlyFromRadioButton.Location = New System.Drawing.Point(15, 86)
        Me.OnlyFromRadioButton.Name = "OnlyFromRadioButton"
        Me.OnlyFromRadioButton.Size = New System.Drawing.Size(64, 17)
        Me.OnlyFromRadioButton.TabIndex = 3
        Me.OnlyFromRadioButton.Text = "Solo de:"
        Me.OnlyFromRadioButton.UseVisualStyleBackColor = True
        '
        'FromEveryoneRadioButton
        '
        Me.FromEveryoneRadioButton.AutoSize = True
        Me.FromEveryoneRadioButton.Location = New System.Drawing.Point(15, 63)
        Me.FromEveryoneRadioButton.Name = "FromEveryoneRadioButton"
        Me.FromEveryoneRadioButton.Size = New System.Drawing.Size(91, 17)
        Me.FromEveryoneRadioButton.TabIndex = 2
        Me.FromEveryoneRadioButton.Text = "De cualquiera"
        Me.FromEveryoneRadioButton.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 45)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(108, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Mensajes aceptados:"
        '
        'AuthOnlyCheckBox
        '
        Me.AuthOnlyCheckBox.AutoSize = True
        Me.AuthOnlyCheckBox.Location = New System.Drawing.Point(15, 20)
        Me.AuthOnlyCheckBox.Name = "AuthOnlyCheckBox"
        Me.AuthOnlyCheckBox.Size = New System.Drawing.Size(168, 17)
        Me.AuthOnlyCheckBox.TabIndex = 0
        Me.AuthOnlyCheckBox.Text = "Solo de usuarios autenticados"
        Me.AuthOnlyCheckBox.UseVisualStyleBackColor = True
        '
        'AcceptButton
        '
        Me.AcceptButton.Location = New System.Drawing.Point(165, 385)
        Me.AcceptButton.Name = "AcceptButton"
        Me.AcceptButton.Size = New System.Drawing.Size(95, 31)
        Me.AcceptButton.TabIndex = 3
        Me.AcceptButton.Text = "Aceptar"
        Me.AcceptButton.UseVisualStyleBackColor = True
        '
        'cancelButton
        '
        Me.cancelButton.Location = New System.Drawing.Point(273, 385)
        Me.cancelButton.Name = "cancelButton"
        Me.cancelButton.Size = New System.Drawing.Size(95, 31)
        Me.cancelButton.TabIndex = 4
        Me.cancelButton.Text = "Cancelar"
        Me.cancelButton.UseVisualStyleBackColor = True
        '
        'RestriccionesEnvio
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(380, 428)
        Me.Controls.Add(Me.cancelButton)
        Me.Controls.Add(Me.AcceptButton)
        Me.Controls.Add(Me.RestrictionsGroupBox)
        Me.Controls.Add(Me.ReceiveGroupBox)
        Me.Controls.Add(Me.SendGroupBox)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "RestriccionesEnvio"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Restricciones de envío"
        Me.SendGroupBox.ResumeLayout(False)
        Me.SendGroupBox.PerformLayout()
        Me.ReceiveGroupBox.ResumeLayout(False)
        Me.ReceiveGroupBox.PerformLayout()
        Me.RestrictionsGroupBox.ResumeLayout(False)
        Me.RestrictionsGroupBox.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SendGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents SendKBTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SendKBRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents SendDefaultRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ReceiveGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents ReceiveKBTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ReceiveKBRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ReceiveDefaultRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents RestrictionsGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents RemoveButton As System.Windows.Forms.Button
    Friend WithEvents AddButton As System.Windows.Forms.Button
    Friend WithEvents UsersListView As System.Windows.Forms.ListView
    Friend WithEvents ExceptFromRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents OnlyFromRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents FromEveryoneRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents AuthOnlyCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents AcceptButton As System.Windows.Forms.Button
    Friend WithEvents cancelButton As System.Windows.Forms.Button
End Class
