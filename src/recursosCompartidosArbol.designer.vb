<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class recursosCompartidosArbol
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(recursosCompartidosArbol))
        Me.BackPanel = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ServerComboBox = New System.Windows.Forms.ComboBox()
        Me.AddButton = New System.Windows.Forms.Button()
        Me.deleteButton = New System.Windows.Forms.Button()
        Me.TreeView1 = New System.Windows.Forms.TreeView()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.RenombrarCarpetaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SeguridadToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopiarDirecciónDeLaCarpetaAlPortapapelesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TreeImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.Label1 = New System.Windows.Forms.Label()
        Me.BackPanel.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'BackPanel
        '
        Me.BackPanel.BackColor = System.Drawing.Color.Gainsboro
        Me.BackPanel.Controls.Add(Me.Label2)
        Me.BackPanel.Controls.Add(Me.ServerComboBox)
        Me.BackPanel.Controls.Add(Me.AddButton)
        Me.BackPanel.Controls.Add(Me.deleteButton)
        Me.BackPanel.Controls.Add(Me.TreeView1)
        Me.BackPanel.Controls.Add(Me.Label1)
        Me.BackPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BackPanel.Location = New System.Drawing.Point(0, 0)
        Me.BackPanel.Name = "BackPanel"
        Me.BackPanel.Size = New System.Drawing.Size(485, 486)
        Me.BackPanel.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.Label2.Location = New System.Drawing.Point(12, 57)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(0, 13)
        Me.Label2.TabIndex = 5
        '
        'ServerComboBox
        '
        Me.ServerComboBox.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.ServerComboBox.FormattingEnabled = True
        Me.ServerComboBox.Location = New System.Drawing.Point(76, 16)
        Me.ServerComboBox.Name = "ServerComboBox"
        Me.ServerComboBox.Size = New System.Drawing.Size(294, 21)
        Me.ServerComboBox.TabIndex = 4
        '
        'AddButton
        '
        Me.AddButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.AddButton.Location = New System.Drawing.Point(137, 430)
        Me.AddButton.Name = "AddButton"
        Me.AddButton.Size = New System.Drawing.Size(100, 39)
        Me.AddButton.TabIndex = 3
        Me.AddButton.Text = "Añadir Carpeta"
        Me.AddButton.UseVisualStyleBackColor = True
        '
        'deleteButton
        '
        Me.deleteButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.deleteButton.Location = New System.Drawing.Point(252, 430)
        Me.deleteButton.Name = "deleteButton"
        Me.deleteButton.Size = New System.Drawing.Size(95, 39)
        Me.deleteButton.TabIndex = 2
        Me.deleteButton.Text = "Eliminar Carpeta"
        Me.deleteButton.UseVisualStyleBackColor = True
        '
        'TreeView1
        '
        Me.TreeView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TreeView1.ContextMenuStrip = Me.ContextMenuStrip1
        Me.TreeView1.ImageIndex = 1
        Me.TreeView1.ImageList = Me.TreeImageList
        Me.TreeView1.Location = New System.Drawing.Point(15, 73)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.SelectedImageIndex = 0
        Me.TreeView1.Size = New System.Drawing.Size(452, 337)
        Me.TreeView1.TabIndex = 1
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RenombrarCarpetaToolStripMenuItem, Me.SeguridadToolStripMenuItem, Me.CopiarDirecciónDeLaCarpetaAlPortapapelesToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(305, 92)
        '
        'RenombrarCarpetaToolStripMenuItem
        '
        Me.RenombrarCarpetaToolStripMenuItem.Name = "RenombrarCarpetaToolStripMenuItem"
        Me.RenombrarCarpetaToolStripMenuItem.Size = New System.Drawing.Size(304, 22)
        Me.RenombrarCarpetaToolStripMenuItem.Text = "Renombrar "
        '
        'SeguridadToolStripMenuItem
        '
        Me.SeguridadToolStripMenuItem.Name = "SeguridadToolStripMenuItem"
        Me.SeguridadToolStripMenuItem.Size = New System.Drawing.Size(304, 22)
        Me.SeguridadToolStripMenuItem.Text = "Seguridad"
        '
        'CopiarDirecciónDeLaCarpetaAlPortapapelesToolStripMenuItem
        '
        Me.CopiarDirecciónDeLaCarpetaAlPortapapelesToolStripMenuItem.Name = "CopiarDirecciónDeLaCarpetaAlPortapapelesToolStripMenuItem"
        Me.CopiarDirecciónDeLaCarpetaAlPortapapelesToolStripMenuItem.Size = New System.Drawing.Size(304, 22)
        Me.CopiarDirecciónDeLaCarpetaAlPortapapelesToolStripMenuItem.Text = "Copiar dirección de la carpeta al portapapeles"
        '
        'TreeImageList
        '
        Me.TreeImageList.ImageStream = CType(resources.GetObject("TreeImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.TreeImageList.TransparentColor = System.Drawing.Color.Black
        Me.TreeImageList.Images.SetKeyName(0, "folder-icon.png")
        Me.TreeImageList.Images.SetKeyName(1, "folder-close-icon.png")
        Me.TreeImageList.Images.SetKeyName(2, "paper_48.png")
        '
        'Label1
        '
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 19)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(58, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Servidor:"
        '
        'recursosCompartidosArbol
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.AutoScrollMinSize = New System.Drawing.Size(440, 480)
        Me.ClientSize = New System.Drawing.Size(485, 486)
        Me.Controls.Add(Me.BackPanel)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "recursosCompartidosArbol"
        Me.Text = "Recursos compartidos"
        Me.BackPanel.ResumeLayout(False)
        Me.BackPanel.PerformLayout()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BackPanel As System.Windows.Forms.Panel
    Friend WithEvents AddButton As System.Windows.Forms.Button
    Friend WithEvents deleteButton As System.Windows.Forms.Button
    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ServerComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents TreeImageList As System.Windows.Forms.ImageList
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents RenombrarCarpetaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SeguridadToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopiarDirecciónDeLaCarpetaAlPortapapelesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
