Partial Class PropiedadesGrupo
    Inherits System.Windows.Forms.Form

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PropiedadesGrupo))
        Me.FondoPanel = New System.Windows.Forms.Panel()
        Me.GeneralPanel = New System.Windows.Forms.Panel()
        Me.NameTextBox = New System.Windows.Forms.TextBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.TypeGroupBox = New System.Windows.Forms.GroupBox()
        Me.SecurityRadioButton = New System.Windows.Forms.RadioButton()
        Me.DistributionRadioButton = New System.Windows.Forms.RadioButton()
        Me.ScopeGroupBox = New System.Windows.Forms.GroupBox()
        Me.DomUniversalRadioButton = New System.Windows.Forms.RadioButton()
        Me.DomLocalRadioButton = New System.Windows.Forms.RadioButton()
        Me.DomGlobalRadioButton = New System.Windows.Forms.RadioButton()
        Me.emailTextBox = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.DescriptionTextBox = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.NameLabel = New System.Windows.Forms.Label()
        Me.ShapeContainer3 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
        Me.LineShape2 = New Microsoft.VisualBasic.PowerPacks.LineShape()
        Me.ExchGeneralPanel = New System.Windows.Forms.Panel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.RemoveExGenButton = New System.Windows.Forms.Button()
        Me.AddExGenButton = New System.Windows.Forms.Button()
        Me.UsersListView = New System.Windows.Forms.ListView()
        Me.ExceptfromRadioButton = New System.Windows.Forms.RadioButton()
        Me.OnlyFromRadioButton = New System.Windows.Forms.RadioButton()
        Me.FromEveryoneRadioButton = New System.Windows.Forms.RadioButton()
        Me.AuthentifiedOnlyCheckBox = New System.Windows.Forms.CheckBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ShapeContainer1 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
        Me.LineShape3 = New Microsoft.VisualBasic.PowerPacks.LineShape()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.AliasTextBox = New System.Windows.Forms.TextBox()
        Me.DisplayNameTextBox = New System.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.ReciveKBTextBox = New System.Windows.Forms.TextBox()
        Me.ReciveKBRadioButton = New System.Windows.Forms.RadioButton()
        Me.ReciveDefaultRadioButton = New System.Windows.Forms.RadioButton()
        Me.SecurityPanel = New System.Windows.Forms.Panel()
        Me.UGNameLabel = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.PermisListView = New System.Windows.Forms.ListView()
        Me.AddPButton = New System.Windows.Forms.Button()
        Me.RemovePButton = New System.Windows.Forms.Button()
        Me.UsersGroupsListView = New System.Windows.Forms.ListView()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.ManagedByPanel = New System.Windows.Forms.Panel()
        Me.ChangelistCheckBox = New System.Windows.Forms.CheckBox()
        Me.ClearButton = New System.Windows.Forms.Button()
        Me.PropertiesButton = New System.Windows.Forms.Button()
        Me.changeButton = New System.Windows.Forms.Button()
        Me.ManagerTextBox = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.ExchAdvFeaturesPanel = New System.Windows.Forms.Panel()
        Me.DontReportRadioButton = New System.Windows.Forms.RadioButton()
        Me.ReportOriginatorRadioButton = New System.Windows.Forms.RadioButton()
        Me.ReportOwnerRadioButton = New System.Windows.Forms.RadioButton()
        Me.ServerComboBox = New System.Windows.Forms.ComboBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.AdministrativeGroupLabel = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.OutOfOfficeCheckBox = New System.Windows.Forms.CheckBox()
        Me.HideEchCheckBox = New System.Windows.Forms.CheckBox()
        Me.SimpleDisplayNameTextBox = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.EchMailPanel = New System.Windows.Forms.Panel()
        Me.emailListView = New System.Windows.Forms.ListView()
        Me.OPrimarymailButton = New System.Windows.Forms.Button()
        Me.RemovemailButton = New System.Windows.Forms.Button()
        Me.NewmailButton = New System.Windows.Forms.Button()
        Me.EditmailButton = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.ObjectPanel = New System.Windows.Forms.Panel()
        Me.uSNCreatedLabel = New System.Windows.Forms.Label()
        Me.uSNChangedLabel = New System.Windows.Forms.Label()
        Me.WhenChangedLabel = New System.Windows.Forms.Label()
        Me.WhenCreatedLabel = New System.Windows.Forms.Label()
        Me.ObjUSNOriginalLabel = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.ObjUSNActualLabel = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.ObjModifiedLabel = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.ObjCrateLabel = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.ObjClassLabel = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.canonicoTextBox = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.MemberOfPanel = New System.Windows.Forms.Panel()
        Me.GroupsListView = New System.Windows.Forms.ListView()
        Me.PrimaryGroupMemberOfLabel = New System.Windows.Forms.Label()
        Me.RemoveMemberOfButton = New System.Windows.Forms.Button()
        Me.AddMemberOfButton = New System.Windows.Forms.Button()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.MembersPanel = New System.Windows.Forms.Panel()
        Me.RemoveButton = New System.Windows.Forms.Button()
        Me.AddButton = New System.Windows.Forms.Button()
        Me.MembersListView = New System.Windows.Forms.ListView()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.GeneralStripButton = New System.Windows.Forms.ToolStripButton()
        Me.MembersToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.MemberOfToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ExchangeToolStripSplitButton = New System.Windows.Forms.ToolStripSplitButton()
        Me.DireccionesDeCorreoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpcionesGeneralesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpcionesAvanzadasToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ManagedByToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ObjectToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.SecurityToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.LineShape1 = New Microsoft.VisualBasic.PowerPacks.LineShape()
        Me.ShapeContainer2 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
        Me.AcceptButton = New System.Windows.Forms.Button()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.ApplyButton = New System.Windows.Forms.Button()
        Me.CopyMembersButton = New System.Windows.Forms.Button()
        Me.FondoPanel.SuspendLayout()
        Me.GeneralPanel.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TypeGroupBox.SuspendLayout()
        Me.ScopeGroupBox.SuspendLayout()
        Me.ExchGeneralPanel.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SecurityPanel.SuspendLayout()
        Me.ManagedByPanel.SuspendLayout()
        Me.ExchAdvFeaturesPanel.SuspendLayout()
        Me.EchMailPanel.SuspendLayout()
        Me.ObjectPanel.SuspendLayout()
        Me.MemberOfPanel.SuspendLayout()
        Me.MembersPanel.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'FondoPanel
        '
        Me.FondoPanel.AutoSize = True
        Me.FondoPanel.Controls.Add(Me.MembersPanel)
        Me.FondoPanel.Controls.Add(Me.GeneralPanel)
        Me.FondoPanel.Controls.Add(Me.ExchGeneralPanel)
        Me.FondoPanel.Controls.Add(Me.SecurityPanel)
        Me.FondoPanel.Controls.Add(Me.ManagedByPanel)
        Me.FondoPanel.Controls.Add(Me.ExchAdvFeaturesPanel)
        Me.FondoPanel.Controls.Add(Me.EchMailPanel)
        Me.FondoPanel.Controls.Add(Me.ObjectPanel)
        Me.FondoPanel.Controls.Add(Me.MemberOfPanel)
        Me.FondoPanel.Controls.Add(Me.ToolStrip1)
        Me.FondoPanel.Location = New System.Drawing.Point(0, 0)
        Me.FondoPanel.Name = "FondoPanel"
        Me.FondoPanel.Size = New System.Drawing.Size(525, 363)
        Me.FondoPanel.TabIndex = 0
        '
        'GeneralPanel
        '
        Me.GeneralPanel.Controls.Add(Me.NameTextBox)
        Me.GeneralPanel.Controls.Add(Me.Label23)
        Me.GeneralPanel.Controls.Add(Me.PictureBox1)
        Me.GeneralPanel.Controls.Add(Me.TypeGroupBox)
        Me.GeneralPanel.Controls.Add(Me.ScopeGroupBox)
        Me.GeneralPanel.Controls.Add(Me.emailTextBox)
        Me.GeneralPanel.Controls.Add(Me.Label2)
        Me.GeneralPanel.Controls.Add(Me.DescriptionTextBox)
        Me.GeneralPanel.Controls.Add(Me.Label1)
        Me.GeneralPanel.Controls.Add(Me.NameLabel)
        Me.GeneralPanel.Controls.Add(Me.ShapeContainer3)
        Me.GeneralPanel.Location = New System.Drawing.Point(106, 16)
        Me.GeneralPanel.Name = "GeneralPanel"
        Me.GeneralPanel.Size = New System.Drawing.Size(101, 82)
        Me.GeneralPanel.TabIndex = 9
        '
        'NameTextBox
        '
        Me.NameTextBox.Location = New System.Drawing.Point(104, 91)
        Me.NameTextBox.MaxLength = 20
        Me.NameTextBox.Name = "NameTextBox"
        Me.NameTextBox.Size = New System.Drawing.Size(202, 20)
        Me.NameTextBox.TabIndex = 18
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(15, 94)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(47, 13)
        Me.Label23.TabIndex = 17
        Me.Label23.Text = "Nombre:"
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.InitialImage = CType(resources.GetObject("PictureBox1.InitialImage"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(18, 13)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(38, 39)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 16
        Me.PictureBox1.TabStop = False
        '
        'TypeGroupBox
        '
        Me.TypeGroupBox.Controls.Add(Me.SecurityRadioButton)
        Me.TypeGroupBox.Controls.Add(Me.DistributionRadioButton)
        Me.TypeGroupBox.Location = New System.Drawing.Point(227, 209)
        Me.TypeGroupBox.Name = "TypeGroupBox"
        Me.TypeGroupBox.Size = New System.Drawing.Size(192, 117)
        Me.TypeGroupBox.TabIndex = 15
        Me.TypeGroupBox.TabStop = False
        Me.TypeGroupBox.Text = "Tipo de Grupo"
        '
        'SecurityRadioButton
        '
        Me.SecurityRadioButton.AutoSize = True
        Me.SecurityRadioButton.Location = New System.Drawing.Point(11, 29)
        Me.SecurityRadioButton.Name = "SecurityRadioButton"
        Me.SecurityRadioButton.Size = New System.Drawing.Size(63, 17)
        Me.SecurityRadioButton.TabIndex = 2
        Me.SecurityRadioButton.TabStop = True
        Me.SecurityRadioButton.Text = "Security"
        Me.SecurityRadioButton.UseVisualStyleBackColor = True
        '
        'DistributionRadioButton
        '
        Me.DistributionRadioButton.AutoSize = True
        Me.DistributionRadioButton.Location = New System.Drawing.Point(11, 64)
        Me.DistributionRadioButton.Name = "DistributionRadioButton"
        Me.DistributionRadioButton.Size = New System.Drawing.Size(77, 17)
        Me.DistributionRadioButton.TabIndex = 3
        Me.DistributionRadioButton.TabStop = True
        Me.DistributionRadioButton.Text = "Dsitribution"
        Me.DistributionRadioButton.UseVisualStyleBackColor = True
        '
        'ScopeGroupBox
        '
        Me.ScopeGroupBox.Controls.Add(Me.DomUniversalRadioButton)
        Me.ScopeGroupBox.Controls.Add(Me.DomLocalRadioButton)
        Me.ScopeGroupBox.Controls.Add(Me.DomGlobalRadioButton)
        Me.ScopeGroupBox.Location = New System.Drawing.Point(18, 209)
        Me.ScopeGroupBox.Name = "ScopeGroupBox"
        Me.ScopeGroupBox.Size = New System.Drawing.Size(194, 117)
        Me.ScopeGroupBox.TabIndex = 14
        Me.ScopeGroupBox.TabStop = False
        Me.ScopeGroupBox.Text = "Scope del Grupo"
        '
        'DomUniversalRadioButton
        '
        Me.DomUniversalRadioButton.AutoSize = True
        Me.DomUniversalRadioButton.Location = New System.Drawing.Point(11, 75)
        Me.DomUniversalRadioButton.Name = "DomUniversalRadioButton"
        Me.DomUniversalRadioButton.Size = New System.Drawing.Size(110, 17)
        Me.DomUniversalRadioButton.TabIndex = 4
        Me.DomUniversalRadioButton.TabStop = True
        Me.DomUniversalRadioButton.Text = "Dominio Universal"
        Me.DomUniversalRadioButton.UseVisualStyleBackColor = True
        '
        'DomLocalRadioButton
        '
        Me.DomLocalRadioButton.AutoSize = True
        Me.DomLocalRadioButton.Location = New System.Drawing.Point(11, 29)
        Me.DomLocalRadioButton.Name = "DomLocalRadioButton"
        Me.DomLocalRadioButton.Size = New System.Drawing.Size(88, 17)
        Me.DomLocalRadioButton.TabIndex = 2
        Me.DomLocalRadioButton.TabStop = True
        Me.DomLocalRadioButton.Text = "Dominio local"
        Me.DomLocalRadioButton.UseVisualStyleBackColor = True
        '
        'DomGlobalRadioButton
        '
        Me.DomGlobalRadioButton.AutoSize = True
        Me.DomGlobalRadioButton.Location = New System.Drawing.Point(11, 52)
        Me.DomGlobalRadioButton.Name = "DomGlobalRadioButton"
        Me.DomGlobalRadioButton.Size = New System.Drawing.Size(94, 17)
        Me.DomGlobalRadioButton.TabIndex = 3
        Me.DomGlobalRadioButton.TabStop = True
        Me.DomGlobalRadioButton.Text = "Dominio global"
        Me.DomGlobalRadioButton.UseVisualStyleBackColor = True
        '
        'emailTextBox
        '
        Me.emailTextBox.Location = New System.Drawing.Point(104, 173)
        Me.emailTextBox.Name = "emailTextBox"
        Me.emailTextBox.ReadOnly = True
        Me.emailTextBox.Size = New System.Drawing.Size(315, 20)
        Me.emailTextBox.TabIndex = 13
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(15, 176)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(34, 13)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "email:"
        '
        'DescriptionTextBox
        '
        Me.DescriptionTextBox.Location = New System.Drawing.Point(104, 132)
        Me.DescriptionTextBox.Name = "DescriptionTextBox"
        Me.DescriptionTextBox.Size = New System.Drawing.Size(315, 20)
        Me.DescriptionTextBox.TabIndex = 11
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(15, 135)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(66, 13)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "Descripción:"
        '
        'NameLabel
        '
        Me.NameLabel.AutoSize = True
        Me.NameLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NameLabel.Location = New System.Drawing.Point(83, 30)
        Me.NameLabel.Name = "NameLabel"
        Me.NameLabel.Size = New System.Drawing.Size(84, 13)
        Me.NameLabel.TabIndex = 9
        Me.NameLabel.Text = "NombreGrupo"
        '
        'ShapeContainer3
        '
        Me.ShapeContainer3.Location = New System.Drawing.Point(0, 0)
        Me.ShapeContainer3.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer3.Name = "ShapeContainer3"
        Me.ShapeContainer3.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.LineShape2})
        Me.ShapeContainer3.Size = New System.Drawing.Size(101, 82)
        Me.ShapeContainer3.TabIndex = 0
        Me.ShapeContainer3.TabStop = False
        '
        'LineShape2
        '
        Me.LineShape2.BorderColor = System.Drawing.SystemColors.ControlLightLight
        Me.LineShape2.Name = "LineShape2"
        Me.LineShape2.X1 = 18
        Me.LineShape2.X2 = 424
        Me.LineShape2.Y1 = 72
        Me.LineShape2.Y2 = 72
        '
        'ExchGeneralPanel
        '
        Me.ExchGeneralPanel.Controls.Add(Me.GroupBox1)
        Me.ExchGeneralPanel.Controls.Add(Me.Label6)
        Me.ExchGeneralPanel.Controls.Add(Me.Label5)
        Me.ExchGeneralPanel.Controls.Add(Me.AliasTextBox)
        Me.ExchGeneralPanel.Controls.Add(Me.DisplayNameTextBox)
        Me.ExchGeneralPanel.Controls.Add(Me.GroupBox2)
        Me.ExchGeneralPanel.Location = New System.Drawing.Point(101, 135)
        Me.ExchGeneralPanel.Name = "ExchGeneralPanel"
        Me.ExchGeneralPanel.Size = New System.Drawing.Size(123, 92)
        Me.ExchGeneralPanel.TabIndex = 16
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RemoveExGenButton)
        Me.GroupBox1.Controls.Add(Me.AddExGenButton)
        Me.GroupBox1.Controls.Add(Me.UsersListView)
        Me.GroupBox1.Controls.Add(Me.ExceptfromRadioButton)
        Me.GroupBox1.Controls.Add(Me.OnlyFromRadioButton)
        Me.GroupBox1.Controls.Add(Me.FromEveryoneRadioButton)
        Me.GroupBox1.Controls.Add(Me.AuthentifiedOnlyCheckBox)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.ShapeContainer1)
        Me.GroupBox1.Location = New System.Drawing.Point(5, 137)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(438, 223)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Restricciones del mensaje"
        '
        'RemoveExGenButton
        '
        Me.RemoveExGenButton.Location = New System.Drawing.Point(325, 194)
        Me.RemoveExGenButton.Name = "RemoveExGenButton"
        Me.RemoveExGenButton.Size = New System.Drawing.Size(75, 23)
        Me.RemoveExGenButton.TabIndex = 12
        Me.RemoveExGenButton.Text = "Eliminar"
        Me.RemoveExGenButton.UseVisualStyleBackColor = True
        '
        'AddExGenButton
        '
        Me.AddExGenButton.Location = New System.Drawing.Point(325, 154)
        Me.AddExGenButton.Name = "AddExGenButton"
        Me.AddExGenButton.Size = New System.Drawing.Size(75, 23)
        Me.AddExGenButton.TabIndex = 11
        Me.AddExGenButton.Text = "Añadir"
        Me.AddExGenButton.UseVisualStyleBackColor = True
        '
        'UsersListView
        '
        Me.UsersListView.Location = New System.Drawing.Point(11, 154)
        Me.UsersListView.Name = "UsersListView"
        Me.UsersListView.Size = New System.Drawing.Size(283, 62)
        Me.UsersListView.TabIndex = 10
        Me.UsersListView.UseCompatibleStateImageBehavior = False
        '
        'ExceptfromRadioButton
        '
        Me.ExceptfromRadioButton.AutoSize = True
        Me.ExceptfromRadioButton.Location = New System.Drawing.Point(11, 124)
        Me.ExceptfromRadioButton.Name = "ExceptfromRadioButton"
        Me.ExceptfromRadioButton.Size = New System.Drawing.Size(143, 17)
        Me.ExceptfromRadioButton.TabIndex = 9
        Me.ExceptfromRadioButton.TabStop = True
        Me.ExceptfromRadioButton.Text = "De cualquiera menos de:"
        Me.ExceptfromRadioButton.UseVisualStyleBackColor = True
        '
        'OnlyFromRadioButton
        '
        Me.OnlyFromRadioButton.AutoSize = True
        Me.OnlyFromRadioButton.Location = New System.Drawing.Point(11, 101)
        Me.OnlyFromRadioButton.Name = "OnlyFromRadioButton"
        Me.OnlyFromRadioButton.Size = New System.Drawing.Size(64, 17)
        Me.OnlyFromRadioButton.TabIndex = 8
        Me.OnlyFromRadioButton.TabStop = True
        Me.OnlyFromRadioButton.Text = "Solo de:"
        Me.OnlyFromRadioButton.UseVisualStyleBackColor = True
        '
        'FromEveryoneRadioButton
        '
        Me.FromEveryoneRadioButton.AutoSize = True
        Me.FromEveryoneRadioButton.Location = New System.Drawing.Point(11, 73)
        Me.FromEveryoneRadioButton.Name = "FromEveryoneRadioButton"
        Me.FromEveryoneRadioButton.Size = New System.Drawing.Size(91, 17)
        Me.FromEveryoneRadioButton.TabIndex = 7
        Me.FromEveryoneRadioButton.TabStop = True
        Me.FromEveryoneRadioButton.Text = "De cualquiera"
        Me.FromEveryoneRadioButton.UseVisualStyleBackColor = True
        '
        'AuthentifiedOnlyCheckBox
        '
        Me.AuthentifiedOnlyCheckBox.AutoSize = True
        Me.AuthentifiedOnlyCheckBox.Location = New System.Drawing.Point(12, 39)
        Me.AuthentifiedOnlyCheckBox.Name = "AuthentifiedOnlyCheckBox"
        Me.AuthentifiedOnlyCheckBox.Size = New System.Drawing.Size(168, 17)
        Me.AuthentifiedOnlyCheckBox.TabIndex = 6
        Me.AuthentifiedOnlyCheckBox.Text = "Solo de usuarios autenticados"
        Me.AuthentifiedOnlyCheckBox.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(9, 20)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(108, 13)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "Mensajes aceptados:"
        '
        'ShapeContainer1
        '
        Me.ShapeContainer1.Location = New System.Drawing.Point(3, 16)
        Me.ShapeContainer1.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer1.Name = "ShapeContainer1"
        Me.ShapeContainer1.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.LineShape3})
        Me.ShapeContainer1.Size = New System.Drawing.Size(432, 204)
        Me.ShapeContainer1.TabIndex = 13
        Me.ShapeContainer1.TabStop = False
        '
        'LineShape3
        '
        Me.LineShape3.Name = "LineShape1"
        Me.LineShape3.X1 = 8
        Me.LineShape3.X2 = 396
        Me.LineShape3.Y1 = 80
        Me.LineShape3.Y2 = 80
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(14, 42)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(120, 13)
        Me.Label6.TabIndex = 8
        Me.Label6.Text = "Nombre del Display:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(13, 6)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(38, 13)
        Me.Label5.TabIndex = 7
        Me.Label5.Text = "Alias:"
        '
        'AliasTextBox
        '
        Me.AliasTextBox.Location = New System.Drawing.Point(17, 22)
        Me.AliasTextBox.Name = "AliasTextBox"
        Me.AliasTextBox.Size = New System.Drawing.Size(414, 20)
        Me.AliasTextBox.TabIndex = 6
        '
        'DisplayNameTextBox
        '
        Me.DisplayNameTextBox.Location = New System.Drawing.Point(17, 58)
        Me.DisplayNameTextBox.Name = "DisplayNameTextBox"
        Me.DisplayNameTextBox.Size = New System.Drawing.Size(414, 20)
        Me.DisplayNameTextBox.TabIndex = 5
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.ReciveKBTextBox)
        Me.GroupBox2.Controls.Add(Me.ReciveKBRadioButton)
        Me.GroupBox2.Controls.Add(Me.ReciveDefaultRadioButton)
        Me.GroupBox2.Location = New System.Drawing.Point(5, 82)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(438, 55)
        Me.GroupBox2.TabIndex = 4
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Tamaño del mensaje "
        '
        'ReciveKBTextBox
        '
        Me.ReciveKBTextBox.Location = New System.Drawing.Point(311, 17)
        Me.ReciveKBTextBox.Name = "ReciveKBTextBox"
        Me.ReciveKBTextBox.Size = New System.Drawing.Size(89, 20)
        Me.ReciveKBTextBox.TabIndex = 2
        '
        'ReciveKBRadioButton
        '
        Me.ReciveKBRadioButton.AutoSize = True
        Me.ReciveKBRadioButton.Location = New System.Drawing.Point(180, 18)
        Me.ReciveKBRadioButton.Name = "ReciveKBRadioButton"
        Me.ReciveKBRadioButton.Size = New System.Drawing.Size(96, 17)
        Me.ReciveKBRadioButton.TabIndex = 1
        Me.ReciveKBRadioButton.TabStop = True
        Me.ReciveKBRadioButton.Text = "Máximo en KB:"
        Me.ReciveKBRadioButton.UseVisualStyleBackColor = True
        '
        'ReciveDefaultRadioButton
        '
        Me.ReciveDefaultRadioButton.AutoSize = True
        Me.ReciveDefaultRadioButton.Location = New System.Drawing.Point(21, 19)
        Me.ReciveDefaultRadioButton.Name = "ReciveDefaultRadioButton"
        Me.ReciveDefaultRadioButton.Size = New System.Drawing.Size(109, 17)
        Me.ReciveDefaultRadioButton.TabIndex = 0
        Me.ReciveDefaultRadioButton.TabStop = True
        Me.ReciveDefaultRadioButton.Text = "Limite por defecto"
        Me.ReciveDefaultRadioButton.UseVisualStyleBackColor = True
        '
        'SecurityPanel
        '
        Me.SecurityPanel.BackColor = System.Drawing.Color.Gainsboro
        Me.SecurityPanel.Controls.Add(Me.UGNameLabel)
        Me.SecurityPanel.Controls.Add(Me.Label14)
        Me.SecurityPanel.Controls.Add(Me.PermisListView)
        Me.SecurityPanel.Controls.Add(Me.AddPButton)
        Me.SecurityPanel.Controls.Add(Me.RemovePButton)
        Me.SecurityPanel.Controls.Add(Me.UsersGroupsListView)
        Me.SecurityPanel.Controls.Add(Me.Label21)
        Me.SecurityPanel.Location = New System.Drawing.Point(395, 271)
        Me.SecurityPanel.Name = "SecurityPanel"
        Me.SecurityPanel.Size = New System.Drawing.Size(102, 73)
        Me.SecurityPanel.TabIndex = 20
        '
        'UGNameLabel
        '
        Me.UGNameLabel.AutoSize = True
        Me.UGNameLabel.Location = New System.Drawing.Point(91, 163)
        Me.UGNameLabel.Name = "UGNameLabel"
        Me.UGNameLabel.Size = New System.Drawing.Size(0, 13)
        Me.UGNameLabel.TabIndex = 6
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(12, 163)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(73, 13)
        Me.Label14.TabIndex = 5
        Me.Label14.Text = "Permisos para"
        '
        'PermisListView
        '
        Me.PermisListView.FullRowSelect = True
        Me.PermisListView.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.PermisListView.Location = New System.Drawing.Point(16, 179)
        Me.PermisListView.MultiSelect = False
        Me.PermisListView.Name = "PermisListView"
        Me.PermisListView.Size = New System.Drawing.Size(403, 141)
        Me.PermisListView.TabIndex = 4
        Me.PermisListView.UseCompatibleStateImageBehavior = False
        Me.PermisListView.View = System.Windows.Forms.View.Details
        '
        'AddPButton
        '
        Me.AddPButton.Location = New System.Drawing.Point(264, 136)
        Me.AddPButton.Name = "AddPButton"
        Me.AddPButton.Size = New System.Drawing.Size(75, 23)
        Me.AddPButton.TabIndex = 3
        Me.AddPButton.Text = "Añadir"
        Me.AddPButton.UseVisualStyleBackColor = True
        '
        'RemovePButton
        '
        Me.RemovePButton.Location = New System.Drawing.Point(345, 136)
        Me.RemovePButton.Name = "RemovePButton"
        Me.RemovePButton.Size = New System.Drawing.Size(75, 23)
        Me.RemovePButton.TabIndex = 2
        Me.RemovePButton.Text = "Eliminar"
        Me.RemovePButton.UseVisualStyleBackColor = True
        '
        'UsersGroupsListView
        '
        Me.UsersGroupsListView.Alignment = System.Windows.Forms.ListViewAlignment.Left
        Me.UsersGroupsListView.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.UsersGroupsListView.FullRowSelect = True
        Me.UsersGroupsListView.Location = New System.Drawing.Point(-154, 25)
        Me.UsersGroupsListView.MultiSelect = False
        Me.UsersGroupsListView.Name = "UsersGroupsListView"
        Me.UsersGroupsListView.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.UsersGroupsListView.ShowGroups = False
        Me.UsersGroupsListView.Size = New System.Drawing.Size(403, 99)
        Me.UsersGroupsListView.TabIndex = 1
        Me.UsersGroupsListView.UseCompatibleStateImageBehavior = False
        Me.UsersGroupsListView.View = System.Windows.Forms.View.List
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(12, 9)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(153, 13)
        Me.Label21.TabIndex = 0
        Me.Label21.Text = "Nombres de grupos o usuarios:"
        '
        'ManagedByPanel
        '
        Me.ManagedByPanel.Controls.Add(Me.ChangelistCheckBox)
        Me.ManagedByPanel.Controls.Add(Me.ClearButton)
        Me.ManagedByPanel.Controls.Add(Me.PropertiesButton)
        Me.ManagedByPanel.Controls.Add(Me.changeButton)
        Me.ManagedByPanel.Controls.Add(Me.ManagerTextBox)
        Me.ManagedByPanel.Controls.Add(Me.Label13)
        Me.ManagedByPanel.Location = New System.Drawing.Point(96, 252)
        Me.ManagedByPanel.Name = "ManagedByPanel"
        Me.ManagedByPanel.Size = New System.Drawing.Size(111, 96)
        Me.ManagedByPanel.TabIndex = 17
        '
        'ChangelistCheckBox
        '
        Me.ChangelistCheckBox.AutoSize = True
        Me.ChangelistCheckBox.Location = New System.Drawing.Point(103, 213)
        Me.ChangelistCheckBox.Name = "ChangelistCheckBox"
        Me.ChangelistCheckBox.Size = New System.Drawing.Size(238, 17)
        Me.ChangelistCheckBox.TabIndex = 5
        Me.ChangelistCheckBox.Text = "Puede cambiar la lista de miembros del grupo"
        Me.ChangelistCheckBox.UseVisualStyleBackColor = True
        '
        'ClearButton
        '
        Me.ClearButton.Location = New System.Drawing.Point(323, 165)
        Me.ClearButton.Name = "ClearButton"
        Me.ClearButton.Size = New System.Drawing.Size(95, 23)
        Me.ClearButton.TabIndex = 4
        Me.ClearButton.Text = "Quitar"
        Me.ClearButton.UseVisualStyleBackColor = True
        '
        'PropertiesButton
        '
        Me.PropertiesButton.Location = New System.Drawing.Point(213, 165)
        Me.PropertiesButton.Name = "PropertiesButton"
        Me.PropertiesButton.Size = New System.Drawing.Size(95, 23)
        Me.PropertiesButton.TabIndex = 3
        Me.PropertiesButton.Text = "Propiedades"
        Me.PropertiesButton.UseVisualStyleBackColor = True
        '
        'changeButton
        '
        Me.changeButton.Location = New System.Drawing.Point(103, 164)
        Me.changeButton.Name = "changeButton"
        Me.changeButton.Size = New System.Drawing.Size(95, 23)
        Me.changeButton.TabIndex = 2
        Me.changeButton.Text = "Cambio"
        Me.changeButton.UseVisualStyleBackColor = True
        '
        'ManagerTextBox
        '
        Me.ManagerTextBox.Location = New System.Drawing.Point(103, 120)
        Me.ManagerTextBox.Name = "ManagerTextBox"
        Me.ManagerTextBox.ReadOnly = True
        Me.ManagerTextBox.Size = New System.Drawing.Size(315, 20)
        Me.ManagerTextBox.TabIndex = 1
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(20, 123)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(54, 13)
        Me.Label13.TabIndex = 0
        Me.Label13.Text = "Nombre:"
        '
        'ExchAdvFeaturesPanel
        '
        Me.ExchAdvFeaturesPanel.Controls.Add(Me.DontReportRadioButton)
        Me.ExchAdvFeaturesPanel.Controls.Add(Me.ReportOriginatorRadioButton)
        Me.ExchAdvFeaturesPanel.Controls.Add(Me.ReportOwnerRadioButton)
        Me.ExchAdvFeaturesPanel.Controls.Add(Me.ServerComboBox)
        Me.ExchAdvFeaturesPanel.Controls.Add(Me.Label10)
        Me.ExchAdvFeaturesPanel.Controls.Add(Me.AdministrativeGroupLabel)
        Me.ExchAdvFeaturesPanel.Controls.Add(Me.Label11)
        Me.ExchAdvFeaturesPanel.Controls.Add(Me.OutOfOfficeCheckBox)
        Me.ExchAdvFeaturesPanel.Controls.Add(Me.HideEchCheckBox)
        Me.ExchAdvFeaturesPanel.Controls.Add(Me.SimpleDisplayNameTextBox)
        Me.ExchAdvFeaturesPanel.Controls.Add(Me.Label9)
        Me.ExchAdvFeaturesPanel.Location = New System.Drawing.Point(395, 151)
        Me.ExchAdvFeaturesPanel.Name = "ExchAdvFeaturesPanel"
        Me.ExchAdvFeaturesPanel.Size = New System.Drawing.Size(110, 87)
        Me.ExchAdvFeaturesPanel.TabIndex = 18
        '
        'DontReportRadioButton
        '
        Me.DontReportRadioButton.AutoSize = True
        Me.DontReportRadioButton.Location = New System.Drawing.Point(15, 224)
        Me.DontReportRadioButton.Name = "DontReportRadioButton"
        Me.DontReportRadioButton.Size = New System.Drawing.Size(113, 17)
        Me.DontReportRadioButton.TabIndex = 16
        Me.DontReportRadioButton.TabStop = True
        Me.DontReportRadioButton.Text = "No enviar informes"
        Me.DontReportRadioButton.UseVisualStyleBackColor = True
        '
        'ReportOriginatorRadioButton
        '
        Me.ReportOriginatorRadioButton.AutoSize = True
        Me.ReportOriginatorRadioButton.Location = New System.Drawing.Point(15, 198)
        Me.ReportOriginatorRadioButton.Name = "ReportOriginatorRadioButton"
        Me.ReportOriginatorRadioButton.Size = New System.Drawing.Size(182, 17)
        Me.ReportOriginatorRadioButton.TabIndex = 15
        Me.ReportOriginatorRadioButton.TabStop = True
        Me.ReportOriginatorRadioButton.Text = "Enviar informe de envío al emisor"
        Me.ReportOriginatorRadioButton.UseVisualStyleBackColor = True
        '
        'ReportOwnerRadioButton
        '
        Me.ReportOwnerRadioButton.AutoSize = True
        Me.ReportOwnerRadioButton.Location = New System.Drawing.Point(15, 173)
        Me.ReportOwnerRadioButton.Name = "ReportOwnerRadioButton"
        Me.ReportOwnerRadioButton.Size = New System.Drawing.Size(229, 17)
        Me.ReportOwnerRadioButton.TabIndex = 14
        Me.ReportOwnerRadioButton.TabStop = True
        Me.ReportOwnerRadioButton.Text = "Enviar informe de envío al dueño del grupo"
        Me.ReportOwnerRadioButton.UseVisualStyleBackColor = True
        '
        'ServerComboBox
        '
        Me.ServerComboBox.FormattingEnabled = True
        Me.ServerComboBox.Location = New System.Drawing.Point(15, 64)
        Me.ServerComboBox.Name = "ServerComboBox"
        Me.ServerComboBox.Size = New System.Drawing.Size(410, 21)
        Me.ServerComboBox.TabIndex = 13
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(12, 48)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(116, 13)
        Me.Label10.TabIndex = 12
        Me.Label10.Text = "Servidor de Expansión:"
        '
        'AdministrativeGroupLabel
        '
        Me.AdministrativeGroupLabel.AutoSize = True
        Me.AdministrativeGroupLabel.Location = New System.Drawing.Point(153, 332)
        Me.AdministrativeGroupLabel.Name = "AdministrativeGroupLabel"
        Me.AdministrativeGroupLabel.Size = New System.Drawing.Size(0, 13)
        Me.AdministrativeGroupLabel.TabIndex = 11
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(12, 332)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(107, 13)
        Me.Label11.TabIndex = 10
        Me.Label11.Text = "Grupo Administrativo:"
        '
        'OutOfOfficeCheckBox
        '
        Me.OutOfOfficeCheckBox.AutoSize = True
        Me.OutOfOfficeCheckBox.Location = New System.Drawing.Point(15, 121)
        Me.OutOfOfficeCheckBox.Name = "OutOfOfficeCheckBox"
        Me.OutOfOfficeCheckBox.Size = New System.Drawing.Size(248, 17)
        Me.OutOfOfficeCheckBox.TabIndex = 3
        Me.OutOfOfficeCheckBox.Text = "Envío de mensajes fuera-de-la-oficina al emisor"
        Me.OutOfOfficeCheckBox.UseVisualStyleBackColor = True
        '
        'HideEchCheckBox
        '
        Me.HideEchCheckBox.AutoSize = True
        Me.HideEchCheckBox.Location = New System.Drawing.Point(15, 98)
        Me.HideEchCheckBox.Name = "HideEchCheckBox"
        Me.HideEchCheckBox.Size = New System.Drawing.Size(241, 17)
        Me.HideEchCheckBox.TabIndex = 2
        Me.HideEchCheckBox.Text = "Ocultarla de la lista de direcciones Exchange "
        Me.HideEchCheckBox.UseVisualStyleBackColor = True
        '
        'SimpleDisplayNameTextBox
        '
        Me.SimpleDisplayNameTextBox.Location = New System.Drawing.Point(15, 25)
        Me.SimpleDisplayNameTextBox.Name = "SimpleDisplayNameTextBox"
        Me.SimpleDisplayNameTextBox.Size = New System.Drawing.Size(410, 20)
        Me.SimpleDisplayNameTextBox.TabIndex = 1
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(12, 9)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(76, 13)
        Me.Label9.TabIndex = 0
        Me.Label9.Text = "Simple display:"
        '
        'EchMailPanel
        '
        Me.EchMailPanel.Controls.Add(Me.emailListView)
        Me.EchMailPanel.Controls.Add(Me.OPrimarymailButton)
        Me.EchMailPanel.Controls.Add(Me.RemovemailButton)
        Me.EchMailPanel.Controls.Add(Me.NewmailButton)
        Me.EchMailPanel.Controls.Add(Me.EditmailButton)
        Me.EchMailPanel.Controls.Add(Me.Label7)
        Me.EchMailPanel.Controls.Add(Me.Label8)
        Me.EchMailPanel.Location = New System.Drawing.Point(248, 135)
        Me.EchMailPanel.Name = "EchMailPanel"
        Me.EchMailPanel.Size = New System.Drawing.Size(118, 101)
        Me.EchMailPanel.TabIndex = 17
        '
        'emailListView
        '
        Me.emailListView.FullRowSelect = True
        Me.emailListView.Location = New System.Drawing.Point(18, 77)
        Me.emailListView.MultiSelect = False
        Me.emailListView.Name = "emailListView"
        Me.emailListView.Size = New System.Drawing.Size(409, 186)
        Me.emailListView.TabIndex = 13
        Me.emailListView.UseCompatibleStateImageBehavior = False
        '
        'OPrimarymailButton
        '
        Me.OPrimarymailButton.Location = New System.Drawing.Point(304, 276)
        Me.OPrimarymailButton.Name = "OPrimarymailButton"
        Me.OPrimarymailButton.Size = New System.Drawing.Size(124, 43)
        Me.OPrimarymailButton.TabIndex = 11
        Me.OPrimarymailButton.Text = "Establecer como primaria"
        Me.OPrimarymailButton.UseVisualStyleBackColor = True
        '
        'RemovemailButton
        '
        Me.RemovemailButton.Location = New System.Drawing.Point(205, 276)
        Me.RemovemailButton.Name = "RemovemailButton"
        Me.RemovemailButton.Size = New System.Drawing.Size(80, 43)
        Me.RemovemailButton.TabIndex = 10
        Me.RemovemailButton.Text = "Eliminar"
        Me.RemovemailButton.UseVisualStyleBackColor = True
        '
        'NewmailButton
        '
        Me.NewmailButton.Location = New System.Drawing.Point(18, 276)
        Me.NewmailButton.Name = "NewmailButton"
        Me.NewmailButton.Size = New System.Drawing.Size(80, 43)
        Me.NewmailButton.TabIndex = 9
        Me.NewmailButton.Text = "Nuevo"
        Me.NewmailButton.UseVisualStyleBackColor = True
        '
        'EditmailButton
        '
        Me.EditmailButton.Location = New System.Drawing.Point(112, 276)
        Me.EditmailButton.Name = "EditmailButton"
        Me.EditmailButton.Size = New System.Drawing.Size(80, 43)
        Me.EditmailButton.TabIndex = 8
        Me.EditmailButton.Text = "Editar"
        Me.EditmailButton.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(15, 58)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(108, 13)
        Me.Label7.TabIndex = 1
        Me.Label7.Text = "Direcciones de email:"
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(15, 9)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(414, 47)
        Me.Label8.TabIndex = 0
        Me.Label8.Text = "Cada tipo de dirección email tiene una cuenta predefinida. Para cambiar la selecc" & _
    "ionada, haga click en establecer como primaria una vez seleccionada la cuenta qu" & _
    "e se desea establecer como predefinida."
        '
        'ObjectPanel
        '
        Me.ObjectPanel.Controls.Add(Me.uSNCreatedLabel)
        Me.ObjectPanel.Controls.Add(Me.uSNChangedLabel)
        Me.ObjectPanel.Controls.Add(Me.WhenChangedLabel)
        Me.ObjectPanel.Controls.Add(Me.WhenCreatedLabel)
        Me.ObjectPanel.Controls.Add(Me.ObjUSNOriginalLabel)
        Me.ObjectPanel.Controls.Add(Me.Label22)
        Me.ObjectPanel.Controls.Add(Me.ObjUSNActualLabel)
        Me.ObjectPanel.Controls.Add(Me.Label20)
        Me.ObjectPanel.Controls.Add(Me.Label18)
        Me.ObjectPanel.Controls.Add(Me.ObjModifiedLabel)
        Me.ObjectPanel.Controls.Add(Me.Label19)
        Me.ObjectPanel.Controls.Add(Me.ObjCrateLabel)
        Me.ObjectPanel.Controls.Add(Me.Label17)
        Me.ObjectPanel.Controls.Add(Me.ObjClassLabel)
        Me.ObjectPanel.Controls.Add(Me.Label16)
        Me.ObjectPanel.Controls.Add(Me.canonicoTextBox)
        Me.ObjectPanel.Controls.Add(Me.Label15)
        Me.ObjectPanel.Location = New System.Drawing.Point(248, 257)
        Me.ObjectPanel.Name = "ObjectPanel"
        Me.ObjectPanel.Size = New System.Drawing.Size(129, 96)
        Me.ObjectPanel.TabIndex = 19
        '
        'uSNCreatedLabel
        '
        Me.uSNCreatedLabel.AutoSize = True
        Me.uSNCreatedLabel.Location = New System.Drawing.Point(164, 240)
        Me.uSNCreatedLabel.Name = "uSNCreatedLabel"
        Me.uSNCreatedLabel.Size = New System.Drawing.Size(0, 13)
        Me.uSNCreatedLabel.TabIndex = 16
        '
        'uSNChangedLabel
        '
        Me.uSNChangedLabel.AutoSize = True
        Me.uSNChangedLabel.Location = New System.Drawing.Point(164, 209)
        Me.uSNChangedLabel.Name = "uSNChangedLabel"
        Me.uSNChangedLabel.Size = New System.Drawing.Size(0, 13)
        Me.uSNChangedLabel.TabIndex = 15
        '
        'WhenChangedLabel
        '
        Me.WhenChangedLabel.AutoSize = True
        Me.WhenChangedLabel.Location = New System.Drawing.Point(155, 137)
        Me.WhenChangedLabel.Name = "WhenChangedLabel"
        Me.WhenChangedLabel.Size = New System.Drawing.Size(0, 13)
        Me.WhenChangedLabel.TabIndex = 14
        '
        'WhenCreatedLabel
        '
        Me.WhenCreatedLabel.AutoSize = True
        Me.WhenCreatedLabel.Location = New System.Drawing.Point(155, 106)
        Me.WhenCreatedLabel.Name = "WhenCreatedLabel"
        Me.WhenCreatedLabel.Size = New System.Drawing.Size(0, 13)
        Me.WhenCreatedLabel.TabIndex = 13
        '
        'ObjUSNOriginalLabel
        '
        Me.ObjUSNOriginalLabel.AutoSize = True
        Me.ObjUSNOriginalLabel.Location = New System.Drawing.Point(108, 238)
        Me.ObjUSNOriginalLabel.Name = "ObjUSNOriginalLabel"
        Me.ObjUSNOriginalLabel.Size = New System.Drawing.Size(0, 13)
        Me.ObjUSNOriginalLabel.TabIndex = 12
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(31, 238)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(45, 13)
        Me.Label22.TabIndex = 11
        Me.Label22.Text = "Original:"
        '
        'ObjUSNActualLabel
        '
        Me.ObjUSNActualLabel.AutoSize = True
        Me.ObjUSNActualLabel.Location = New System.Drawing.Point(108, 209)
        Me.ObjUSNActualLabel.Name = "ObjUSNActualLabel"
        Me.ObjUSNActualLabel.Size = New System.Drawing.Size(0, 13)
        Me.ObjUSNActualLabel.TabIndex = 10
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(31, 209)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(40, 13)
        Me.Label20.TabIndex = 9
        Me.Label20.Text = "Actual:"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(14, 176)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(179, 13)
        Me.Label18.TabIndex = 8
        Me.Label18.Text = "Update Sequence Numbers (USNs):"
        '
        'ObjModifiedLabel
        '
        Me.ObjModifiedLabel.AutoSize = True
        Me.ObjModifiedLabel.Location = New System.Drawing.Point(179, 137)
        Me.ObjModifiedLabel.Name = "ObjModifiedLabel"
        Me.ObjModifiedLabel.Size = New System.Drawing.Size(0, 13)
        Me.ObjModifiedLabel.TabIndex = 7
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(14, 137)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(62, 13)
        Me.Label19.TabIndex = 6
        Me.Label19.Text = "Modificado:"
        '
        'ObjCrateLabel
        '
        Me.ObjCrateLabel.AutoSize = True
        Me.ObjCrateLabel.Location = New System.Drawing.Point(179, 106)
        Me.ObjCrateLabel.Name = "ObjCrateLabel"
        Me.ObjCrateLabel.Size = New System.Drawing.Size(0, 13)
        Me.ObjCrateLabel.TabIndex = 5
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(14, 106)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(44, 13)
        Me.Label17.TabIndex = 4
        Me.Label17.Text = "Creado:"
        '
        'ObjClassLabel
        '
        Me.ObjClassLabel.AutoSize = True
        Me.ObjClassLabel.Location = New System.Drawing.Point(179, 73)
        Me.ObjClassLabel.Name = "ObjClassLabel"
        Me.ObjClassLabel.Size = New System.Drawing.Size(0, 13)
        Me.ObjClassLabel.TabIndex = 3
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(14, 73)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(85, 13)
        Me.Label16.TabIndex = 2
        Me.Label16.Text = "Clase del objeto:"
        '
        'canonicoTextBox
        '
        Me.canonicoTextBox.Location = New System.Drawing.Point(17, 35)
        Me.canonicoTextBox.Name = "canonicoTextBox"
        Me.canonicoTextBox.ReadOnly = True
        Me.canonicoTextBox.Size = New System.Drawing.Size(400, 20)
        Me.canonicoTextBox.TabIndex = 1
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(14, 15)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(143, 13)
        Me.Label15.TabIndex = 0
        Me.Label15.Text = "Nombre canónico del objeto:"
        '
        'MemberOfPanel
        '
        Me.MemberOfPanel.Controls.Add(Me.GroupsListView)
        Me.MemberOfPanel.Controls.Add(Me.PrimaryGroupMemberOfLabel)
        Me.MemberOfPanel.Controls.Add(Me.RemoveMemberOfButton)
        Me.MemberOfPanel.Controls.Add(Me.AddMemberOfButton)
        Me.MemberOfPanel.Controls.Add(Me.Label12)
        Me.MemberOfPanel.Location = New System.Drawing.Point(395, 16)
        Me.MemberOfPanel.Name = "MemberOfPanel"
        Me.MemberOfPanel.Size = New System.Drawing.Size(118, 94)
        Me.MemberOfPanel.TabIndex = 15
        '
        'GroupsListView
        '
        Me.GroupsListView.Location = New System.Drawing.Point(15, 42)
        Me.GroupsListView.Name = "GroupsListView"
        Me.GroupsListView.Size = New System.Drawing.Size(411, 193)
        Me.GroupsListView.TabIndex = 9
        Me.GroupsListView.UseCompatibleStateImageBehavior = False
        '
        'PrimaryGroupMemberOfLabel
        '
        Me.PrimaryGroupMemberOfLabel.AutoSize = True
        Me.PrimaryGroupMemberOfLabel.Location = New System.Drawing.Point(133, 271)
        Me.PrimaryGroupMemberOfLabel.Name = "PrimaryGroupMemberOfLabel"
        Me.PrimaryGroupMemberOfLabel.Size = New System.Drawing.Size(0, 13)
        Me.PrimaryGroupMemberOfLabel.TabIndex = 6
        '
        'RemoveMemberOfButton
        '
        Me.RemoveMemberOfButton.Location = New System.Drawing.Point(101, 246)
        Me.RemoveMemberOfButton.Name = "RemoveMemberOfButton"
        Me.RemoveMemberOfButton.Size = New System.Drawing.Size(75, 23)
        Me.RemoveMemberOfButton.TabIndex = 3
        Me.RemoveMemberOfButton.Text = "Eliminar"
        Me.RemoveMemberOfButton.UseVisualStyleBackColor = True
        '
        'AddMemberOfButton
        '
        Me.AddMemberOfButton.Location = New System.Drawing.Point(15, 246)
        Me.AddMemberOfButton.Name = "AddMemberOfButton"
        Me.AddMemberOfButton.Size = New System.Drawing.Size(75, 23)
        Me.AddMemberOfButton.TabIndex = 2
        Me.AddMemberOfButton.Text = "Añadir"
        Me.AddMemberOfButton.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(12, 22)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(65, 13)
        Me.Label12.TabIndex = 0
        Me.Label12.Text = "Miembro de:"
        '
        'MembersPanel
        '
        Me.MembersPanel.Controls.Add(Me.CopyMembersButton)
        Me.MembersPanel.Controls.Add(Me.RemoveButton)
        Me.MembersPanel.Controls.Add(Me.AddButton)
        Me.MembersPanel.Controls.Add(Me.MembersListView)
        Me.MembersPanel.Controls.Add(Me.Label3)
        Me.MembersPanel.Location = New System.Drawing.Point(257, 16)
        Me.MembersPanel.Name = "MembersPanel"
        Me.MembersPanel.Size = New System.Drawing.Size(90, 82)
        Me.MembersPanel.TabIndex = 10
        '
        'RemoveButton
        '
        Me.RemoveButton.Location = New System.Drawing.Point(93, 314)
        Me.RemoveButton.Name = "RemoveButton"
        Me.RemoveButton.Size = New System.Drawing.Size(75, 23)
        Me.RemoveButton.TabIndex = 3
        Me.RemoveButton.Text = "Eliminar"
        Me.RemoveButton.UseVisualStyleBackColor = True
        '
        'AddButton
        '
        Me.AddButton.Location = New System.Drawing.Point(12, 314)
        Me.AddButton.Name = "AddButton"
        Me.AddButton.Size = New System.Drawing.Size(75, 23)
        Me.AddButton.TabIndex = 2
        Me.AddButton.Text = "Añadir"
        Me.AddButton.UseVisualStyleBackColor = True
        '
        'MembersListView
        '
        Me.MembersListView.Location = New System.Drawing.Point(12, 30)
        Me.MembersListView.Name = "MembersListView"
        Me.MembersListView.Size = New System.Drawing.Size(417, 262)
        Me.MembersListView.TabIndex = 1
        Me.MembersListView.UseCompatibleStateImageBehavior = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(9, 9)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(55, 13)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Miembros:"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.Left
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.GeneralStripButton, Me.MembersToolStripButton, Me.MemberOfToolStripButton, Me.ExchangeToolStripSplitButton, Me.ManagedByToolStripButton, Me.ObjectToolStripButton, Me.SecurityToolStripButton})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(81, 363)
        Me.ToolStrip1.TabIndex = 1
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'GeneralStripButton
        '
        Me.GeneralStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.GeneralStripButton.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GeneralStripButton.Image = CType(resources.GetObject("GeneralStripButton.Image"), System.Drawing.Image)
        Me.GeneralStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.GeneralStripButton.Name = "GeneralStripButton"
        Me.GeneralStripButton.Size = New System.Drawing.Size(78, 17)
        Me.GeneralStripButton.Text = "General"
        '
        'MembersToolStripButton
        '
        Me.MembersToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.MembersToolStripButton.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MembersToolStripButton.Image = CType(resources.GetObject("MembersToolStripButton.Image"), System.Drawing.Image)
        Me.MembersToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.MembersToolStripButton.Name = "MembersToolStripButton"
        Me.MembersToolStripButton.Size = New System.Drawing.Size(78, 17)
        Me.MembersToolStripButton.Text = "Members"
        '
        'MemberOfToolStripButton
        '
        Me.MemberOfToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.MemberOfToolStripButton.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MemberOfToolStripButton.Image = CType(resources.GetObject("MemberOfToolStripButton.Image"), System.Drawing.Image)
        Me.MemberOfToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.MemberOfToolStripButton.Name = "MemberOfToolStripButton"
        Me.MemberOfToolStripButton.Size = New System.Drawing.Size(78, 17)
        Me.MemberOfToolStripButton.Text = "Member of"
        '
        'ExchangeToolStripSplitButton
        '
        Me.ExchangeToolStripSplitButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ExchangeToolStripSplitButton.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DireccionesDeCorreoToolStripMenuItem, Me.OpcionesGeneralesToolStripMenuItem, Me.OpcionesAvanzadasToolStripMenuItem})
        Me.ExchangeToolStripSplitButton.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ExchangeToolStripSplitButton.Image = CType(resources.GetObject("ExchangeToolStripSplitButton.Image"), System.Drawing.Image)
        Me.ExchangeToolStripSplitButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ExchangeToolStripSplitButton.Name = "ExchangeToolStripSplitButton"
        Me.ExchangeToolStripSplitButton.Size = New System.Drawing.Size(78, 17)
        Me.ExchangeToolStripSplitButton.Text = "Exchange"
        '
        'DireccionesDeCorreoToolStripMenuItem
        '
        Me.DireccionesDeCorreoToolStripMenuItem.Name = "DireccionesDeCorreoToolStripMenuItem"
        Me.DireccionesDeCorreoToolStripMenuItem.Size = New System.Drawing.Size(207, 22)
        Me.DireccionesDeCorreoToolStripMenuItem.Text = "Direcciones de correo"
        '
        'OpcionesGeneralesToolStripMenuItem
        '
        Me.OpcionesGeneralesToolStripMenuItem.Name = "OpcionesGeneralesToolStripMenuItem"
        Me.OpcionesGeneralesToolStripMenuItem.Size = New System.Drawing.Size(207, 22)
        Me.OpcionesGeneralesToolStripMenuItem.Text = "Opciones generales"
        '
        'OpcionesAvanzadasToolStripMenuItem
        '
        Me.OpcionesAvanzadasToolStripMenuItem.Name = "OpcionesAvanzadasToolStripMenuItem"
        Me.OpcionesAvanzadasToolStripMenuItem.Size = New System.Drawing.Size(207, 22)
        Me.OpcionesAvanzadasToolStripMenuItem.Text = "Opciones avanzadas"
        '
        'ManagedByToolStripButton
        '
        Me.ManagedByToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ManagedByToolStripButton.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ManagedByToolStripButton.Image = CType(resources.GetObject("ManagedByToolStripButton.Image"), System.Drawing.Image)
        Me.ManagedByToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ManagedByToolStripButton.Name = "ManagedByToolStripButton"
        Me.ManagedByToolStripButton.Size = New System.Drawing.Size(78, 17)
        Me.ManagedByToolStripButton.Text = "Managed By"
        '
        'ObjectToolStripButton
        '
        Me.ObjectToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ObjectToolStripButton.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ObjectToolStripButton.Image = CType(resources.GetObject("ObjectToolStripButton.Image"), System.Drawing.Image)
        Me.ObjectToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ObjectToolStripButton.Name = "ObjectToolStripButton"
        Me.ObjectToolStripButton.Size = New System.Drawing.Size(78, 17)
        Me.ObjectToolStripButton.Text = "Object"
        '
        'SecurityToolStripButton
        '
        Me.SecurityToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.SecurityToolStripButton.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.SecurityToolStripButton.Image = CType(resources.GetObject("SecurityToolStripButton.Image"), System.Drawing.Image)
        Me.SecurityToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.SecurityToolStripButton.Name = "SecurityToolStripButton"
        Me.SecurityToolStripButton.Size = New System.Drawing.Size(78, 17)
        Me.SecurityToolStripButton.Text = "Security"
        '
        'LineShape1
        '
        Me.LineShape1.BorderColor = System.Drawing.SystemColors.ControlLightLight
        Me.LineShape1.Name = "LineShape1"
        Me.LineShape1.X1 = 22
        Me.LineShape1.X2 = 498
        Me.LineShape1.Y1 = 372
        Me.LineShape1.Y2 = 372
        '
        'ShapeContainer2
        '
        Me.ShapeContainer2.Location = New System.Drawing.Point(0, 0)
        Me.ShapeContainer2.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer2.Name = "ShapeContainer2"
        Me.ShapeContainer2.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.LineShape1})
        Me.ShapeContainer2.Size = New System.Drawing.Size(525, 432)
        Me.ShapeContainer2.TabIndex = 1
        Me.ShapeContainer2.TabStop = False
        '
        'AcceptButton
        '
        Me.AcceptButton.Location = New System.Drawing.Point(184, 391)
        Me.AcceptButton.Name = "AcceptButton"
        Me.AcceptButton.Size = New System.Drawing.Size(95, 29)
        Me.AcceptButton.TabIndex = 8
        Me.AcceptButton.Text = "Aceptar"
        Me.AcceptButton.UseVisualStyleBackColor = True
        '
        'CancelButton
        '
        Me.CancelButton.Location = New System.Drawing.Point(294, 391)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(95, 29)
        Me.CancelButton.TabIndex = 7
        Me.CancelButton.Text = "Cancelar"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'ApplyButton
        '
        Me.ApplyButton.Location = New System.Drawing.Point(405, 391)
        Me.ApplyButton.Name = "ApplyButton"
        Me.ApplyButton.Size = New System.Drawing.Size(95, 29)
        Me.ApplyButton.TabIndex = 6
        Me.ApplyButton.Text = "Aplicar"
        Me.ApplyButton.UseVisualStyleBackColor = True
        '
        'CopyMembersButton
        '
        Me.CopyMembersButton.Location = New System.Drawing.Point(174, 314)
        Me.CopyMembersButton.Name = "CopyMembersButton"
        Me.CopyMembersButton.Size = New System.Drawing.Size(98, 23)
        Me.CopyMembersButton.TabIndex = 4
        Me.CopyMembersButton.Text = "Copiar miembros"
        Me.CopyMembersButton.UseVisualStyleBackColor = True
        '
        'PropiedadesGrupo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Gainsboro
        Me.ClientSize = New System.Drawing.Size(525, 432)
        Me.Controls.Add(Me.AcceptButton)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.ApplyButton)
        Me.Controls.Add(Me.FondoPanel)
        Me.Controls.Add(Me.ShapeContainer2)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "PropiedadesGrupo"
        Me.Text = "Propiedades Grupo"
        Me.FondoPanel.ResumeLayout(False)
        Me.FondoPanel.PerformLayout()
        Me.GeneralPanel.ResumeLayout(False)
        Me.GeneralPanel.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TypeGroupBox.ResumeLayout(False)
        Me.TypeGroupBox.PerformLayout()
        Me.ScopeGroupBox.ResumeLayout(False)
        Me.ScopeGroupBox.PerformLayout()
        Me.ExchGeneralPanel.ResumeLayout(False)
        Me.ExchGeneralPanel.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.SecurityPanel.ResumeLayout(False)
        Me.SecurityPanel.PerformLayout()
        Me.ManagedByPanel.ResumeLayout(False)
        Me.ManagedByPanel.PerformLayout()
        Me.ExchAdvFeaturesPanel.ResumeLayout(False)
        Me.ExchAdvFeaturesPanel.PerformLayout()
        Me.EchMailPanel.ResumeLayout(False)
        Me.EchMailPanel.PerformLayout()
        Me.ObjectPanel.ResumeLayout(False)
        Me.ObjectPanel.PerformLayout()
        Me.MemberOfPanel.ResumeLayout(False)
        Me.MemberOfPanel.PerformLayout()
        Me.MembersPanel.ResumeLayout(False)
        Me.MembersPanel.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
