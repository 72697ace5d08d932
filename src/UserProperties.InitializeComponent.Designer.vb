Partial Class UserProperties
    Inherits System.Windows.Forms.Form

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UserProperties))
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.GeneralStripButton = New System.Windows.Forms.ToolStripButton()
        Me.AccountToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ProfileToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ExchangeToolStripSplitButton = New System.Windows.Forms.ToolStripSplitButton()
        Me.CaracteristicasDeExchangeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DireccionesDeCorreoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpcionesGeneralesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpcionesAvanzadasToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MemberOfToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ObjectToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.SecurityToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.FondoPanel = New System.Windows.Forms.Panel()
        Me.GeneralPanel = New System.Windows.Forms.Panel()
        Me.WebTextBox = New System.Windows.Forms.TextBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.TelephoneTextBox = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.OfficeTextBox = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.DescriptionTextBox = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.DisplayNameTextBox = New System.Windows.Forms.TextBox()
        Me.NameLabel = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.emailTextBox = New System.Windows.Forms.TextBox()
        Me.emailLabel = New System.Windows.Forms.Label()
        Me.DNILabel = New System.Windows.Forms.Label()
        Me.LogonDomainTextBox = New System.Windows.Forms.TextBox()
        Me.LogonNameTextBox = New System.Windows.Forms.TextBox()
        Me.UserLogonNameLabel = New System.Windows.Forms.Label()
        Me.FullNameTextBox = New System.Windows.Forms.TextBox()
        Me.FullNameLabel = New System.Windows.Forms.Label()
        Me.LastNameTextBox = New System.Windows.Forms.TextBox()
        Me.LastNameLabel = New System.Windows.Forms.Label()
        Me.FirstNameTextBox = New System.Windows.Forms.TextBox()
        Me.FirstNameLabel = New System.Windows.Forms.Label()
        Me.ShapeContainer3 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
        Me.LineShape3 = New Microsoft.VisualBasic.PowerPacks.LineShape()
        Me.ProfilePanel = New System.Windows.Forms.Panel()
        Me.ProfileGroupBox = New System.Windows.Forms.GroupBox()
        Me.scriptdirTextBox = New System.Windows.Forms.TextBox()
        Me.DirpefilTextBox = New System.Windows.Forms.TextBox()
        Me.LogscriptLabel = New System.Windows.Forms.Label()
        Me.ProPathLabel = New System.Windows.Forms.Label()
        Me.HfolderGroupBox = New System.Windows.Forms.GroupBox()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.HConToLabel = New System.Windows.Forms.Label()
        Me.HConnComboBox1 = New System.Windows.Forms.ComboBox()
        Me.HlocPathTextBox = New System.Windows.Forms.TextBox()
        Me.HConnectRadioButton = New System.Windows.Forms.RadioButton()
        Me.LocalPathRadioButton = New System.Windows.Forms.RadioButton()
        Me.SecurityPanel = New System.Windows.Forms.Panel()
        Me.UGNameLabel = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PermisListView = New System.Windows.Forms.ListView()
        Me.AddPButton = New System.Windows.Forms.Button()
        Me.RemovePButton = New System.Windows.Forms.Button()
        Me.UsersGroupsListView = New System.Windows.Forms.ListView()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.EchGenFeaturesPanel = New System.Windows.Forms.Panel()
        Me.ExchDisableLabel = New System.Windows.Forms.LinkLabel()
        Me.EchEnableLabel = New System.Windows.Forms.LinkLabel()
        Me.ExchFeaturesListView = New System.Windows.Forms.ListView()
        Me.DescrGroupBox = New System.Windows.Forms.GroupBox()
        Me.ExchDescriptionLabel = New System.Windows.Forms.Label()
        Me.EchMailPanel = New System.Windows.Forms.Panel()
        Me.emailListView = New System.Windows.Forms.ListView()
        Me.OPrimarymailButton = New System.Windows.Forms.Button()
        Me.RemovemailButton = New System.Windows.Forms.Button()
        Me.NewmailButton = New System.Windows.Forms.Button()
        Me.EditmailButton = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.MemberOfPanel = New System.Windows.Forms.Panel()
        Me.GroupsListView = New System.Windows.Forms.ListView()
        Me.PrimaryGroupMemberOfLabel = New System.Windows.Forms.Label()
        Me.RemoveMemberOfButton = New System.Windows.Forms.Button()
        Me.AddMemberOfButton = New System.Windows.Forms.Button()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.ShapeContainer2 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
        Me.LineShape2 = New Microsoft.VisualBasic.PowerPacks.LineShape()
        Me.AccountPanel = New System.Windows.Forms.Panel()
        Me.AccountExpireGroupBox = New System.Windows.Forms.GroupBox()
        Me.ExDateTimePicker = New System.Windows.Forms.DateTimePicker()
        Me.AcExEofRadioButton = New System.Windows.Forms.RadioButton()
        Me.AcExNeverRadioButton = New System.Windows.Forms.RadioButton()
        Me.AccountOptionsLabel = New System.Windows.Forms.Label()
        Me.OptionsCheckedListBox = New System.Windows.Forms.CheckedListBox()
        Me.LockedCheckBox = New System.Windows.Forms.CheckBox()
        Me.ExchAdvFeaturesPanel = New System.Windows.Forms.Panel()
        Me.AdministrativeGroupLabel = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.MailboxRightsButton = New System.Windows.Forms.Button()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.ALtaPX400CheckBox = New System.Windows.Forms.CheckBox()
        Me.HideEchCheckBox = New System.Windows.Forms.CheckBox()
        Me.SimpleDisplayNameTextBox = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.ExchGneralPanel = New System.Windows.Forms.Panel()
        Me.StorageLimitsButton = New System.Windows.Forms.Button()
        Me.DeliveryOptionsButton = New System.Windows.Forms.Button()
        Me.DeliveryRestrictionsButton = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.AliasTextBox = New System.Windows.Forms.TextBox()
        Me.AliasLabel = New System.Windows.Forms.Label()
        Me.MailboxSTextBox = New System.Windows.Forms.TextBox()
        Me.MailBoxStoreLabel = New System.Windows.Forms.Label()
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
        Me.ShapeContainer1 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
        Me.LineShape1 = New Microsoft.VisualBasic.PowerPacks.LineShape()
        Me.ApplyButton = New System.Windows.Forms.Button()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.AcceptButton = New System.Windows.Forms.Button()
        Me.ToolStrip1.SuspendLayout()
        Me.FondoPanel.SuspendLayout()
        Me.GeneralPanel.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ProfilePanel.SuspendLayout()
        Me.ProfileGroupBox.SuspendLayout()
        Me.HfolderGroupBox.SuspendLayout()
        Me.SecurityPanel.SuspendLayout()
        Me.EchGenFeaturesPanel.SuspendLayout()
        Me.DescrGroupBox.SuspendLayout()
        Me.EchMailPanel.SuspendLayout()
        Me.MemberOfPanel.SuspendLayout()
        Me.AccountPanel.SuspendLayout()
        Me.AccountExpireGroupBox.SuspendLayout()
        Me.ExchAdvFeaturesPanel.SuspendLayout()
        Me.ExchGneralPanel.SuspendLayout()
        Me.ObjectPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.Left
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.GeneralStripButton, Me.AccountToolStripButton, Me.ProfileToolStripButton, Me.ExchangeToolStripSplitButton, Me.MemberOfToolStripButton, Me.ObjectToolStripButton, Me.SecurityToolStripButton})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(78, 362)
        Me.ToolStrip1.TabIndex = 0
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'GeneralStripButton
        '
        Me.GeneralStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.GeneralStripButton.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GeneralStripButton.Image = CType(resources.GetObject("GeneralStripButton.Image"), System.Drawing.Image)
        Me.GeneralStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.GeneralStripButton.Name = "GeneralStripButton"
        Me.GeneralStripButton.Size = New System.Drawing.Size(75, 17)
        Me.GeneralStripButton.Text = "General"
        '
        'AccountToolStripButton
        '
        Me.AccountToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.AccountToolStripButton.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AccountToolStripButton.Image = CType(resources.GetObject("AccountToolStripButton.Image"), System.Drawing.Image)
        Me.AccountToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.AccountToolStripButton.Name = "AccountToolStripButton"
        Me.AccountToolStripButton.Size = New System.Drawing.Size(75, 17)
        Me.AccountToolStripButton.Text = "Account"
        '
        'ProfileToolStripButton
        '
        Me.ProfileToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ProfileToolStripButton.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProfileToolStripButton.Image = CType(resources.GetObject("ProfileToolStripButton.Image"), System.Drawing.Image)
        Me.ProfileToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ProfileToolStripButton.Name = "ProfileToolStripButton"
        Me.ProfileToolStripButton.Size = New System.Drawing.Size(75, 17)
        Me.ProfileToolStripButton.Text = "Profile"
        '
        'ExchangeToolStripSplitButton
        '
        Me.ExchangeToolStripSplitButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ExchangeToolStripSplitButton.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CaracteristicasDeExchangeToolStripMenuItem, Me.DireccionesDeCorreoToolStripMenuItem, Me.OpcionesGeneralesToolStripMenuItem, Me.OpcionesAvanzadasToolStripMenuItem})
        Me.ExchangeToolStripSplitButton.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ExchangeToolStripSplitButton.Image = CType(resources.GetObject("ExchangeToolStripSplitButton.Image"), System.Drawing.Image)
        Me.ExchangeToolStripSplitButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ExchangeToolStripSplitButton.Name = "ExchangeToolStripSplitButton"
        Me.ExchangeToolStripSplitButton.Size = New System.Drawing.Size(75, 17)
        Me.ExchangeToolStripSplitButton.Text = "Exchange"
        '
        'CaracteristicasDeExchangeToolStripMenuItem
        '
        Me.CaracteristicasDeExchangeToolStripMenuItem.Name = "CaracteristicasDeExchangeToolStripMenuItem"
        Me.CaracteristicasDeExchangeToolStripMenuItem.Size = New System.Drawing.Size(274, 22)
        Me.CaracteristicasDeExchangeToolStripMenuItem.Text = "Opciones generales de Exchange"
        '
        'DireccionesDeCorreoToolStripMenuItem
        '
        Me.DireccionesDeCorreoToolStripMenuItem.Name = "DireccionesDeCorreoToolStripMenuItem"
        Me.DireccionesDeCorreoToolStripMenuItem.Size = New System.Drawing.Size(274, 22)
        Me.DireccionesDeCorreoToolStripMenuItem.Text = "Direcciones de correo"
        '
        'OpcionesGeneralesToolStripMenuItem
        '
        Me.OpcionesGeneralesToolStripMenuItem.Name = "OpcionesGeneralesToolStripMenuItem"
        Me.OpcionesGeneralesToolStripMenuItem.Size = New System.Drawing.Size(274, 22)
        Me.OpcionesGeneralesToolStripMenuItem.Text = "Características de Exchange"
        '
        'OpcionesAvanzadasToolStripMenuItem
        '
        Me.OpcionesAvanzadasToolStripMenuItem.Name = "OpcionesAvanzadasToolStripMenuItem"
        Me.OpcionesAvanzadasToolStripMenuItem.Size = New System.Drawing.Size(274, 22)
        Me.OpcionesAvanzadasToolStripMenuItem.Text = "Opciones avanzadas de Exchange"
        '
        'MemberOfToolStripButton
        '
        Me.MemberOfToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.MemberOfToolStripButton.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MemberOfToolStripButton.Image = CType(resources.GetObject("MemberOfToolStripButton.Image"), System.Drawing.Image)
        Me.MemberOfToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.MemberOfToolStripButton.Name = "MemberOfToolStripButton"
        Me.MemberOfToolStripButton.Size = New System.Drawing.Size(75, 17)
        Me.MemberOfToolStripButton.Text = "Member of"
        '
        'ObjectToolStripButton
        '
        Me.ObjectToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ObjectToolStripButton.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ObjectToolStripButton.Image = CType(resources.GetObject("ObjectToolStripButton.Image"), System.Drawing.Image)
        Me.ObjectToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ObjectToolStripButton.Name = "ObjectToolStripButton"
        Me.ObjectToolStripButton.Size = New System.Drawing.Size(75, 17)
        Me.ObjectToolStripButton.Text = "Object"
        '
        'SecurityToolStripButton
        '
        Me.SecurityToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.SecurityToolStripButton.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.SecurityToolStripButton.Image = CType(resources.GetObject("SecurityToolStripButton.Image"), System.Drawing.Image)
        Me.SecurityToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.SecurityToolStripButton.Name = "SecurityToolStripButton"
        Me.SecurityToolStripButton.Size = New System.Drawing.Size(75, 17)
        Me.SecurityToolStripButton.Text = "Security"
        '
        'FondoPanel
        '
        Me.FondoPanel.BackColor = System.Drawing.Color.Gainsboro
        Me.FondoPanel.Controls.Add(Me.GeneralPanel)
        Me.FondoPanel.Controls.Add(Me.ProfilePanel)
        Me.FondoPanel.Controls.Add(Me.SecurityPanel)
        Me.FondoPanel.Controls.Add(Me.EchGenFeaturesPanel)
        Me.FondoPanel.Controls.Add(Me.EchMailPanel)
        Me.FondoPanel.Controls.Add(Me.MemberOfPanel)
        Me.FondoPanel.Controls.Add(Me.AccountPanel)
        Me.FondoPanel.Controls.Add(Me.ExchAdvFeaturesPanel)
        Me.FondoPanel.Controls.Add(Me.ExchGneralPanel)
        Me.FondoPanel.Controls.Add(Me.ObjectPanel)
        Me.FondoPanel.Controls.Add(Me.ToolStrip1)
        Me.FondoPanel.Location = New System.Drawing.Point(-2, 0)
        Me.FondoPanel.Name = "FondoPanel"
        Me.FondoPanel.Size = New System.Drawing.Size(546, 362)
        Me.FondoPanel.TabIndex = 1
        '
        'GeneralPanel
        '
        Me.GeneralPanel.Controls.Add(Me.WebTextBox)
        Me.GeneralPanel.Controls.Add(Me.Label23)
        Me.GeneralPanel.Controls.Add(Me.TelephoneTextBox)
        Me.GeneralPanel.Controls.Add(Me.Label14)
        Me.GeneralPanel.Controls.Add(Me.OfficeTextBox)
        Me.GeneralPanel.Controls.Add(Me.Label13)
        Me.GeneralPanel.Controls.Add(Me.DescriptionTextBox)
        Me.GeneralPanel.Controls.Add(Me.Label9)
        Me.GeneralPanel.Controls.Add(Me.Label8)
        Me.GeneralPanel.Controls.Add(Me.DisplayNameTextBox)
        Me.GeneralPanel.Controls.Add(Me.NameLabel)
        Me.GeneralPanel.Controls.Add(Me.PictureBox1)
        Me.GeneralPanel.Controls.Add(Me.emailTextBox)
        Me.GeneralPanel.Controls.Add(Me.emailLabel)
        Me.GeneralPanel.Controls.Add(Me.DNILabel)
        Me.GeneralPanel.Controls.Add(Me.LogonDomainTextBox)
        Me.GeneralPanel.Controls.Add(Me.LogonNameTextBox)
        Me.GeneralPanel.Controls.Add(Me.UserLogonNameLabel)
        Me.GeneralPanel.Controls.Add(Me.FullNameTextBox)
        Me.GeneralPanel.Controls.Add(Me.FullNameLabel)
        Me.GeneralPanel.Controls.Add(Me.LastNameTextBox)
        Me.GeneralPanel.Controls.Add(Me.LastNameLabel)
        Me.GeneralPanel.Controls.Add(Me.FirstNameTextBox)
        Me.GeneralPanel.Controls.Add(Me.FirstNameLabel)
        Me.GeneralPanel.Controls.Add(Me.ShapeContainer3)
        Me.GeneralPanel.Location = New System.Drawing.Point(94, 9)
        Me.GeneralPanel.Name = "GeneralPanel"
        Me.GeneralPanel.Size = New System.Drawing.Size(100, 88)
        Me.GeneralPanel.TabIndex = 7
        '
        'WebTextBox
        '
        Me.WebTextBox.Location = New System.Drawing.Point(132, 274)
        Me.WebTextBox.Name = "WebTextBox"
        Me.WebTextBox.Size = New System.Drawing.Size(263, 20)
        Me.WebTextBox.TabIndex = 26
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(27, 278)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(37, 13)
        Me.Label23.TabIndex = 25
        Me.Label23.Text = "Web:"
        '
        'TelephoneTextBox
        '
        Me.TelephoneTextBox.Location = New System.Drawing.Point(132, 250)
        Me.TelephoneTextBox.Name = "TelephoneTextBox"
        Me.TelephoneTextBox.Size = New System.Drawing.Size(171, 20)
        Me.TelephoneTextBox.TabIndex = 24
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(28, 202)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(78, 13)
        Me.Label14.TabIndex = 23
        Me.Label14.Text = "Descripción:"
        '
        'OfficeTextBox
        '
        Me.OfficeTextBox.Location = New System.Drawing.Point(132, 224)
        Me.OfficeTextBox.Name = "OfficeTextBox"
        Me.OfficeTextBox.Size = New System.Drawing.Size(263, 20)
        Me.OfficeTextBox.TabIndex = 22
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(27, 257)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(108, 13)
        Me.Label13.TabIndex = 21
        Me.Label13.Text = "Número Teléfono:"
        '
        'DescriptionTextBox
        '
        Me.DescriptionTextBox.Location = New System.Drawing.Point(132, 198)
        Me.DescriptionTextBox.Name = "DescriptionTextBox"
        Me.DescriptionTextBox.Size = New System.Drawing.Size(263, 20)
        Me.DescriptionTextBox.TabIndex = 20
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(27, 227)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(51, 13)
        Me.Label9.TabIndex = 19
        Me.Label9.Text = "Oficina:"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(28, 147)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(84, 13)
        Me.Label8.TabIndex = 18
        Me.Label8.Text = "DisplayName:"
        '
        'DisplayNameTextBox
        '
        Me.DisplayNameTextBox.Location = New System.Drawing.Point(132, 143)
        Me.DisplayNameTextBox.MaxLength = 200
        Me.DisplayNameTextBox.Name = "DisplayNameTextBox"
        Me.DisplayNameTextBox.Size = New System.Drawing.Size(264, 20)
        Me.DisplayNameTextBox.TabIndex = 17
        '
        'NameLabel
        '
        Me.NameLabel.AutoSize = True
        Me.NameLabel.Location = New System.Drawing.Point(94, 49)
        Me.NameLabel.Name = "NameLabel"
        Me.NameLabel.Size = New System.Drawing.Size(0, 13)
        Me.NameLabel.TabIndex = 16
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.InitialImage = CType(resources.GetObject("PictureBox1.InitialImage"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(31, 9)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(38, 39)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 14
        Me.PictureBox1.TabStop = False
        '
        'emailTextBox
        '
        Me.emailTextBox.Location = New System.Drawing.Point(132, 170)
        Me.emailTextBox.Name = "emailTextBox"
        Me.emailTextBox.ReadOnly = True
        Me.emailTextBox.Size = New System.Drawing.Size(263, 20)
        Me.emailTextBox.TabIndex = 13
        '
        'emailLabel
        '
        Me.emailLabel.AutoSize = True
        Me.emailLabel.Location = New System.Drawing.Point(27, 174)
        Me.emailLabel.Name = "emailLabel"
        Me.emailLabel.Size = New System.Drawing.Size(40, 13)
        Me.emailLabel.TabIndex = 12
        Me.emailLabel.Text = "email:"
        '
        'DNILabel
        '
        Me.DNILabel.AutoSize = True
        Me.DNILabel.Location = New System.Drawing.Point(217, 314)
        Me.DNILabel.Name = "DNILabel"
        Me.DNILabel.Size = New System.Drawing.Size(53, 13)
        Me.DNILabel.TabIndex = 11
        Me.DNILabel.Text = "Domain:"
        '
        'LogonDomainTextBox
        '
        Me.LogonDomainTextBox.Location = New System.Drawing.Point(220, 330)
        Me.LogonDomainTextBox.Name = "LogonDomainTextBox"
        Me.LogonDomainTextBox.ReadOnly = True
        Me.LogonDomainTextBox.Size = New System.Drawing.Size(177, 20)
        Me.LogonDomainTextBox.TabIndex = 10
        '
        'LogonNameTextBox
        '
        Me.LogonNameTextBox.Location = New System.Drawing.Point(31, 330)
        Me.LogonNameTextBox.MaxLength = 20
        Me.LogonNameTextBox.Name = "LogonNameTextBox"
        Me.LogonNameTextBox.Size = New System.Drawing.Size(183, 20)
        Me.LogonNameTextBox.TabIndex = 9
        '
        'UserLogonNameLabel
        '
        Me.UserLogonNameLabel.AutoSize = True
        Me.UserLogonNameLabel.Location = New System.Drawing.Point(28, 314)
        Me.UserLogonNameLabel.Name = "UserLogonNameLabel"
        Me.UserLogonNameLabel.Size = New System.Drawing.Size(136, 13)
        Me.UserLogonNameLabel.TabIndex = 8
        Me.UserLogonNameLabel.Text = "Nombre Usuario Login:"
        '
        'FullNameTextBox
        '
        Me.FullNameTextBox.Location = New System.Drawing.Point(132, 116)
        Me.FullNameTextBox.MaxLength = 200
        Me.FullNameTextBox.Name = "FullNameTextBox"
        Me.FullNameTextBox.Size = New System.Drawing.Size(264, 20)
        Me.FullNameTextBox.TabIndex = 7
        '
        'FullNameLabel
        '
        Me.FullNameLabel.AutoSize = True
        Me.FullNameLabel.Location = New System.Drawing.Point(27, 118)
        Me.FullNameLabel.Name = "FullNameLabel"
        Me.FullNameLabel.Size = New System.Drawing.Size(110, 13)
        Me.FullNameLabel.TabIndex = 6
        Me.FullNameLabel.Text = "Nombre Completo:"
        '
        'LastNameTextBox
        '
        Me.LastNameTextBox.Location = New System.Drawing.Point(132, 89)
        Me.LastNameTextBox.MaxLength = 100
        Me.LastNameTextBox.Name = "LastNameTextBox"
        Me.LastNameTextBox.Size = New System.Drawing.Size(264, 20)
        Me.LastNameTextBox.TabIndex = 5
        '
        'LastNameLabel
        '
        Me.LastNameLabel.AutoSize = True
        Me.LastNameLabel.Location = New System.Drawing.Point(27, 92)
        Me.LastNameLabel.Name = "LastNameLabel"
        Me.LastNameLabel.Size = New System.Drawing.Size(62, 13)
        Me.LastNameLabel.TabIndex = 4
        Me.LastNameLabel.Text = "Apellidos:"
        '
        'FirstNameTextBox
        '
        Me.FirstNameTextBox.Location = New System.Drawing.Point(133, 64)
        Me.FirstNameTextBox.MaxLength = 100
        Me.FirstNameTextBox.Name = "FirstNameTextBox"
        Me.FirstNameTextBox.Size = New System.Drawing.Size(170, 20)
        Me.FirstNameTextBox.TabIndex = 1
        '
        'FirstNameLabel
        '
        Me.FirstNameLabel.AutoSize = True
        Me.FirstNameLabel.Location = New System.Drawing.Point(28, 67)
        Me.FirstNameLabel.Name = "FirstNameLabel"
        Me.FirstNameLabel.Size = New System.Drawing.Size(54, 13)
        Me.FirstNameLabel.TabIndex = 0
        Me.FirstNameLabel.Text = "Nombre:"
        '
        'ShapeContainer3
        '
        Me.ShapeContainer3.Location = New System.Drawing.Point(0, 0)
        Me.ShapeContainer3.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer3.Name = "ShapeContainer3"
        Me.ShapeContainer3.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.LineShape3})
        Me.ShapeContainer3.Size = New System.Drawing.Size(100, 88)
        Me.ShapeContainer3.TabIndex = 15
        Me.ShapeContainer3.TabStop = False
        '
        'LineShape3
        '
        Me.LineShape3.BorderColor = System.Drawing.SystemColors.ControlLight
        Me.LineShape3.Name = "LineShape3"
        Me.LineShape3.X1 = 30
        Me.LineShape3.X2 = 394
        Me.LineShape3.Y1 = 56
        Me.LineShape3.Y2 = 56
        '
        'ProfilePanel
        '
        Me.ProfilePanel.Controls.Add(Me.ProfileGroupBox)
        Me.ProfilePanel.Controls.Add(Me.HfolderGroupBox)
        Me.ProfilePanel.Location = New System.Drawing.Point(396, 21)
        Me.ProfilePanel.Name = "ProfilePanel"
        Me.ProfilePanel.Size = New System.Drawing.Size(113, 84)
        Me.ProfilePanel.TabIndex = 9
        '
        'ProfileGroupBox
        '
        Me.ProfileGroupBox.Controls.Add(Me.scriptdirTextBox)
        Me.ProfileGroupBox.Controls.Add(Me.DirpefilTextBox)
        Me.ProfileGroupBox.Controls.Add(Me.LogscriptLabel)
        Me.ProfileGroupBox.Controls.Add(Me.ProPathLabel)
        Me.ProfileGroupBox.Location = New System.Drawing.Point(18, 28)
        Me.ProfileGroupBox.Name = "ProfileGroupBox"
        Me.ProfileGroupBox.Size = New System.Drawing.Size(427, 100)
        Me.ProfileGroupBox.TabIndex = 0
        Me.ProfileGroupBox.TabStop = False
        Me.ProfileGroupBox.Text = "Perfil usuario"
        '
        'scriptdirTextBox
        '
        Me.scriptdirTextBox.Location = New System.Drawing.Point(162, 60)
        Me.scriptdirTextBox.Name = "scriptdirTextBox"
        Me.scriptdirTextBox.Size = New System.Drawing.Size(248, 20)
        Me.scriptdirTextBox.TabIndex = 3
        '
        'DirpefilTextBox
        '
        Me.DirpefilTextBox.Location = New System.Drawing.Point(162, 28)
        Me.DirpefilTextBox.Name = "DirpefilTextBox"
        Me.DirpefilTextBox.Size = New System.Drawing.Size(248, 20)
        Me.DirpefilTextBox.TabIndex = 1
        '
        'LogscriptLabel
        '
        Me.LogscriptLabel.AutoSize = True
        Me.LogscriptLabel.Location = New System.Drawing.Point(20, 63)
        Me.LogscriptLabel.Name = "LogscriptLabel"
        Me.LogscriptLabel.Size = New System.Drawing.Size(81, 13)
        Me.LogscriptLabel.TabIndex = 2
        Me.LogscriptLabel.Text = "Logon script:"
        '
        'ProPathLabel
        '
        Me.ProPathLabel.AutoSize = True
        Me.ProPathLabel.Location = New System.Drawing.Point(20, 31)
        Me.ProPathLabel.Name = "ProPathLabel"
        Me.ProPathLabel.Size = New System.Drawing.Size(118, 13)
        Me.ProPathLabel.TabIndex = 1
        Me.ProPathLabel.Text = "Dirección del perfil:"
        '
        'HfolderGroupBox
        '
        Me.HfolderGroupBox.Controls.Add(Me.TextBox3)
        Me.HfolderGroupBox.Controls.Add(Me.HConToLabel)
        Me.HfolderGroupBox.Controls.Add(Me.HConnComboBox1)
        Me.HfolderGroupBox.Controls.Add(Me.HlocPathTextBox)
        Me.HfolderGroupBox.Controls.Add(Me.HConnectRadioButton)
        Me.HfolderGroupBox.Controls.Add(Me.LocalPathRadioButton)
        Me.HfolderGroupBox.Location = New System.Drawing.Point(18, 148)
        Me.HfolderGroupBox.Name = "HfolderGroupBox"
        Me.HfolderGroupBox.Size = New System.Drawing.Size(426, 93)
        Me.HfolderGroupBox.TabIndex = 1
        Me.HfolderGroupBox.TabStop = False
        Me.HfolderGroupBox.Text = "poseedor de la Home"
        '
        'TextBox3
        '
        Me.TextBox3.Location = New System.Drawing.Point(258, 53)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(152, 20)
        Me.TextBox3.TabIndex = 7
        '
        'HConToLabel
        '
        Me.HConToLabel.AutoSize = True
        Me.HConToLabel.Location = New System.Drawing.Point(233, 56)
        Me.HConToLabel.Name = "HConToLabel"
        Me.HConToLabel.Size = New System.Drawing.Size(19, 13)
        Me.HConToLabel.TabIndex = 6
        Me.HConToLabel.Text = "A:"
        '
        'HConnComboBox1
        '
        Me.HConnComboBox1.FormattingEnabled = True
        Me.HConnComboBox1.Items.AddRange(New Object() {"D:", "E:", "F:", "G:", "H:", "I:", "J:", "K:", "L:", "M:", "N:", "O:", "P:", "Q:", "R:", "S:", "T:", "U:", "V:", "W:", "X:", "Y:", "Z:"})
        Me.HConnComboBox1.Location = New System.Drawing.Point(162, 53)
        Me.HConnComboBox1.Name = "HConnComboBox1"
        Me.HConnComboBox1.Size = New System.Drawing.Size(60, 21)
        Me.HConnComboBox1.TabIndex = 5
        '
        'HlocPathTextBox
        '
        Me.HlocPathTextBox.Location = New System.Drawing.Point(162, 28)
        Me.HlocPathTextBox.Name = "HlocPathTextBox"
        Me.HlocPathTextBox.Size = New System.Drawing.Size(248, 20)
        Me.HlocPathTextBox.TabIndex = 4
        '
        'HConnectRadioButton
        '
        Me.HConnectRadioButton.AutoSize = True
        Me.HConnectRadioButton.Location = New System.Drawing.Point(23, 54)
        Me.HConnectRadioButton.Name = "HConnectRadioButton"
        Me.HConnectRadioButton.Size = New System.Drawing.Size(71, 17)
        Me.HConnectRadioButton.TabIndex = 3
        Me.HConnectRadioButton.TabStop = True
        Me.HConnectRadioButton.Text = "Conectar:"
        Me.HConnectRadioButton.UseVisualStyleBackColor = True
        '
        'LocalPathRadioButton
        '
        Me.LocalPathRadioButton.AutoSize = True
        Me.LocalPathRadioButton.Location = New System.Drawing.Point(23, 31)
        Me.LocalPathRadioButton.Name = "LocalPathRadioButton"
        Me.LocalPathRadioButton.Size = New System.Drawing.Size(98, 17)
        Me.LocalPathRadioButton.TabIndex = 2
        Me.LocalPathRadioButton.TabStop = True
        Me.LocalPathRadioButton.Text = "Dirección local:"
        Me.LocalPathRadioButton.UseVisualStyleBackColor = True
        '
        'SecurityPanel
        '
        Me.SecurityPanel.BackColor = System.Drawing.Color.Gainsboro
        Me.SecurityPanel.Controls.Add(Me.UGNameLabel)
        Me.SecurityPanel.Controls.Add(Me.Label1)
        Me.SecurityPanel.Controls.Add(Me.PermisListView)
        Me.SecurityPanel.Controls.Add(Me.AddPButton)
        Me.SecurityPanel.Controls.Add(Me.RemovePButton)
        Me.SecurityPanel.Controls.Add(Me.UsersGroupsListView)
        Me.SecurityPanel.Controls.Add(Me.Label21)
        Me.SecurityPanel.Location = New System.Drawing.Point(94, 241)
        Me.SecurityPanel.Name = "SecurityPanel"
        Me.SecurityPanel.Size = New System.Drawing.Size(100, 86)
        Me.SecurityPanel.TabIndex = 21
        '
        'UGNameLabel
        '
        Me.UGNameLabel.AutoSize = True
        Me.UGNameLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UGNameLabel.Location = New System.Drawing.Point(109, 163)
        Me.UGNameLabel.Name = "UGNameLabel"
        Me.UGNameLabel.Size = New System.Drawing.Size(0, 13)
        Me.UGNameLabel.TabIndex = 6
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 163)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(90, 13)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Permisos para:"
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
        Me.UsersGroupsListView.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UsersGroupsListView.FullRowSelect = True
        Me.UsersGroupsListView.Location = New System.Drawing.Point(-166, 25)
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
        Me.Label21.Size = New System.Drawing.Size(182, 13)
        Me.Label21.TabIndex = 0
        Me.Label21.Text = "Nombres de grupos o usuarios:"
        '
        'EchGenFeaturesPanel
        '
        Me.EchGenFeaturesPanel.Controls.Add(Me.ExchDisableLabel)
        Me.EchGenFeaturesPanel.Controls.Add(Me.EchEnableLabel)
        Me.EchGenFeaturesPanel.Controls.Add(Me.ExchFeaturesListView)
        Me.EchGenFeaturesPanel.Controls.Add(Me.DescrGroupBox)
        Me.EchGenFeaturesPanel.Location = New System.Drawing.Point(424, 133)
        Me.EchGenFeaturesPanel.Name = "EchGenFeaturesPanel"
        Me.EchGenFeaturesPanel.Size = New System.Drawing.Size(102, 76)
        Me.EchGenFeaturesPanel.TabIndex = 12
        '
        'ExchDisableLabel
        '
        Me.ExchDisableLabel.AutoSize = True
        Me.ExchDisableLabel.Location = New System.Drawing.Point(128, 234)
        Me.ExchDisableLabel.Name = "ExchDisableLabel"
        Me.ExchDisableLabel.Size = New System.Drawing.Size(67, 13)
        Me.ExchDisableLabel.TabIndex = 7
        Me.ExchDisableLabel.TabStop = True
        Me.ExchDisableLabel.Text = "Desabilitar"
        '
        'EchEnableLabel
        '
        Me.EchEnableLabel.AutoSize = True
        Me.EchEnableLabel.Location = New System.Drawing.Point(60, 234)
        Me.EchEnableLabel.Name = "EchEnableLabel"
        Me.EchEnableLabel.Size = New System.Drawing.Size(54, 13)
        Me.EchEnableLabel.TabIndex = 6
        Me.EchEnableLabel.TabStop = True
        Me.EchEnableLabel.Text = "Habilitar"
        '
        'ExchFeaturesListView
        '
        Me.ExchFeaturesListView.Location = New System.Drawing.Point(18, 9)
        Me.ExchFeaturesListView.Name = "ExchFeaturesListView"
        Me.ExchFeaturesListView.Size = New System.Drawing.Size(421, 212)
        Me.ExchFeaturesListView.TabIndex = 5
        Me.ExchFeaturesListView.UseCompatibleStateImageBehavior = False
        '
        'DescrGroupBox
        '
        Me.DescrGroupBox.Controls.Add(Me.ExchDescriptionLabel)
        Me.DescrGroupBox.Location = New System.Drawing.Point(18, 263)
        Me.DescrGroupBox.Name = "DescrGroupBox"
        Me.DescrGroupBox.Size = New System.Drawing.Size(421, 70)
        Me.DescrGroupBox.TabIndex = 4
        Me.DescrGroupBox.TabStop = False
        Me.DescrGroupBox.Text = "Descripción"
        '
        'ExchDescriptionLabel
        '
        Me.ExchDescriptionLabel.Location = New System.Drawing.Point(10, 22)
        Me.ExchDescriptionLabel.Name = "ExchDescriptionLabel"
        Me.ExchDescriptionLabel.Size = New System.Drawing.Size(405, 43)
        Me.ExchDescriptionLabel.TabIndex = 5
        '
        'EchMailPanel
        '
        Me.EchMailPanel.Controls.Add(Me.emailListView)
        Me.EchMailPanel.Controls.Add(Me.OPrimarymailButton)
        Me.EchMailPanel.Controls.Add(Me.RemovemailButton)
        Me.EchMailPanel.Controls.Add(Me.NewmailButton)
        Me.EchMailPanel.Controls.Add(Me.EditmailButton)
        Me.EchMailPanel.Controls.Add(Me.Label6)
        Me.EchMailPanel.Controls.Add(Me.Label5)
        Me.EchMailPanel.Location = New System.Drawing.Point(315, 125)
        Me.EchMailPanel.Name = "EchMailPanel"
        Me.EchMailPanel.Size = New System.Drawing.Size(101, 95)
        Me.EchMailPanel.TabIndex = 11
        '
        'emailListView
        '
        Me.emailListView.FullRowSelect = True
        Me.emailListView.Location = New System.Drawing.Point(18, 77)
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
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(15, 58)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(129, 13)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = "Direcciones de email:"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(15, 9)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(414, 47)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "Cada tipo de dirección email tiene una cuenta predefinida. Para cambiar la selecc" & _
            "ionada, haga click en establecer como primaria una vez seleccionada la cuenta qu" & _
            "e se desea establecer como predefinida."
        '
        'MemberOfPanel
        '
        Me.MemberOfPanel.Controls.Add(Me.GroupsListView)
        Me.MemberOfPanel.Controls.Add(Me.PrimaryGroupMemberOfLabel)
        Me.MemberOfPanel.Controls.Add(Me.RemoveMemberOfButton)
        Me.MemberOfPanel.Controls.Add(Me.AddMemberOfButton)
        Me.MemberOfPanel.Controls.Add(Me.Label12)
        Me.MemberOfPanel.Controls.Add(Me.ShapeContainer2)
        Me.MemberOfPanel.Location = New System.Drawing.Point(246, 241)
        Me.MemberOfPanel.Name = "MemberOfPanel"
        Me.MemberOfPanel.Size = New System.Drawing.Size(101, 84)
        Me.MemberOfPanel.TabIndex = 14
        '
        'GroupsListView
        '
        Me.GroupsListView.Location = New System.Drawing.Point(18, 30)
        Me.GroupsListView.Name = "GroupsListView"
        Me.GroupsListView.Size = New System.Drawing.Size(421, 152)
        Me.GroupsListView.TabIndex = 9
        Me.GroupsListView.UseCompatibleStateImageBehavior = False
        '
        'PrimaryGroupMemberOfLabel
        '
        Me.PrimaryGroupMemberOfLabel.AutoSize = True
        Me.PrimaryGroupMemberOfLabel.Location = New System.Drawing.Point(133, 254)
        Me.PrimaryGroupMemberOfLabel.Name = "PrimaryGroupMemberOfLabel"
        Me.PrimaryGroupMemberOfLabel.Size = New System.Drawing.Size(0, 13)
        Me.PrimaryGroupMemberOfLabel.TabIndex = 6
        '
        'RemoveMemberOfButton
        '
        Me.RemoveMemberOfButton.Location = New System.Drawing.Point(104, 185)
        Me.RemoveMemberOfButton.Name = "RemoveMemberOfButton"
        Me.RemoveMemberOfButton.Size = New System.Drawing.Size(75, 23)
        Me.RemoveMemberOfButton.TabIndex = 3
        Me.RemoveMemberOfButton.Text = "Eliminar"
        Me.RemoveMemberOfButton.UseVisualStyleBackColor = True
        '
        'AddMemberOfButton
        '
        Me.AddMemberOfButton.Location = New System.Drawing.Point(18, 185)
        Me.AddMemberOfButton.Name = "AddMemberOfButton"
        Me.AddMemberOfButton.Size = New System.Drawing.Size(75, 23)
        Me.AddMemberOfButton.TabIndex = 2
        Me.AddMemberOfButton.Text = "Añadir"
        Me.AddMemberOfButton.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(15, 15)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(76, 13)
        Me.Label12.TabIndex = 0
        Me.Label12.Text = "Miembro de:"
        '
        'ShapeContainer2
        '
        Me.ShapeContainer2.Location = New System.Drawing.Point(0, 0)
        Me.ShapeContainer2.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer2.Name = "ShapeContainer2"
        Me.ShapeContainer2.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.LineShape2})
        Me.ShapeContainer2.Size = New System.Drawing.Size(101, 84)
        Me.ShapeContainer2.TabIndex = 4
        Me.ShapeContainer2.TabStop = False
        '
        'LineShape2
        '
        Me.LineShape2.Name = "LineShape2"
        Me.LineShape2.X1 = 18
        Me.LineShape2.X2 = 440
        Me.LineShape2.Y1 = 240
        Me.LineShape2.Y2 = 240
        '
        'AccountPanel
        '
        Me.AccountPanel.Controls.Add(Me.AccountExpireGroupBox)
        Me.AccountPanel.Controls.Add(Me.AccountOptionsLabel)
        Me.AccountPanel.Controls.Add(Me.OptionsCheckedListBox)
        Me.AccountPanel.Controls.Add(Me.LockedCheckBox)
        Me.AccountPanel.Location = New System.Drawing.Point(246, 9)
        Me.AccountPanel.Name = "AccountPanel"
        Me.AccountPanel.Size = New System.Drawing.Size(101, 93)
        Me.AccountPanel.TabIndex = 8
        '
        'AccountExpireGroupBox
        '
        Me.AccountExpireGroupBox.Controls.Add(Me.ExDateTimePicker)
        Me.AccountExpireGroupBox.Controls.Add(Me.AcExEofRadioButton)
        Me.AccountExpireGroupBox.Controls.Add(Me.AcExNeverRadioButton)
        Me.AccountExpireGroupBox.Location = New System.Drawing.Point(23, 217)
        Me.AccountExpireGroupBox.Name = "AccountExpireGroupBox"
        Me.AccountExpireGroupBox.Size = New System.Drawing.Size(404, 86)
        Me.AccountExpireGroupBox.TabIndex = 15
        Me.AccountExpireGroupBox.TabStop = False
        Me.AccountExpireGroupBox.Text = "La cuenta expira:"
        '
        'ExDateTimePicker
        '
        Me.ExDateTimePicker.Location = New System.Drawing.Point(139, 52)
        Me.ExDateTimePicker.MinDate = System.Windows.Forms.DateTimePicker.MinimumDateTime
        Me.ExDateTimePicker.Name = "ExDateTimePicker"
        Me.ExDateTimePicker.Size = New System.Drawing.Size(232, 20)
        Me.ExDateTimePicker.TabIndex = 16
        Me.ExDateTimePicker.Value = New Date(2012, 2, 24, 0, 0, 0, 0)
        '
        'AcExEofRadioButton
        '
        Me.AcExEofRadioButton.AutoSize = True
        Me.AcExEofRadioButton.Location = New System.Drawing.Point(18, 54)
        Me.AcExEofRadioButton.Name = "AcExEofRadioButton"
        Me.AcExEofRadioButton.Size = New System.Drawing.Size(89, 17)
        Me.AcExEofRadioButton.TabIndex = 17
        Me.AcExEofRadioButton.TabStop = True
        Me.AcExEofRadioButton.Text = "Al término de:"
        Me.AcExEofRadioButton.UseVisualStyleBackColor = True
        '
        'AcExNeverRadioButton
        '
        Me.AcExNeverRadioButton.AutoSize = True
        Me.AcExNeverRadioButton.Location = New System.Drawing.Point(18, 31)
        Me.AcExNeverRadioButton.Name = "AcExNeverRadioButton"
        Me.AcExNeverRadioButton.Size = New System.Drawing.Size(57, 17)
        Me.AcExNeverRadioButton.TabIndex = 16
        Me.AcExNeverRadioButton.TabStop = True
        Me.AcExNeverRadioButton.Text = "Nunca"
        Me.AcExNeverRadioButton.UseVisualStyleBackColor = True
        '
        'AccountOptionsLabel
        '
        Me.AccountOptionsLabel.AutoSize = True
        Me.AccountOptionsLabel.Location = New System.Drawing.Point(20, 55)
        Me.AccountOptionsLabel.Name = "AccountOptionsLabel"
        Me.AccountOptionsLabel.Size = New System.Drawing.Size(139, 13)
        Me.AccountOptionsLabel.TabIndex = 14
        Me.AccountOptionsLabel.Text = "Opciones de la cuenta:"
        '
        'OptionsCheckedListBox
        '
        Me.OptionsCheckedListBox.FormattingEnabled = True
        Me.OptionsCheckedListBox.Items.AddRange(New Object() {"El usuario debe cambiar el pasword en el siguiente Login", "El usuario no puede cambiar su password", "El password nunca expira", "Cuenta deshabilitada"})
        Me.OptionsCheckedListBox.Location = New System.Drawing.Point(23, 72)
        Me.OptionsCheckedListBox.Name = "OptionsCheckedListBox"
        Me.OptionsCheckedListBox.Size = New System.Drawing.Size(404, 109)
        Me.OptionsCheckedListBox.TabIndex = 13
        '
        'LockedCheckBox
        '
        Me.LockedCheckBox.AutoSize = True
        Me.LockedCheckBox.Location = New System.Drawing.Point(23, 22)
        Me.LockedCheckBox.Name = "LockedCheckBox"
        Me.LockedCheckBox.Size = New System.Drawing.Size(129, 17)
        Me.LockedCheckBox.TabIndex = 12
        Me.LockedCheckBox.Text = "Cuenta bloqueada"
        Me.LockedCheckBox.UseVisualStyleBackColor = True
        '
        'ExchAdvFeaturesPanel
        '
        Me.ExchAdvFeaturesPanel.Controls.Add(Me.AdministrativeGroupLabel)
        Me.ExchAdvFeaturesPanel.Controls.Add(Me.Label11)
        Me.ExchAdvFeaturesPanel.Controls.Add(Me.MailboxRightsButton)
        Me.ExchAdvFeaturesPanel.Controls.Add(Me.Label10)
        Me.ExchAdvFeaturesPanel.Controls.Add(Me.ALtaPX400CheckBox)
        Me.ExchAdvFeaturesPanel.Controls.Add(Me.HideEchCheckBox)
        Me.ExchAdvFeaturesPanel.Controls.Add(Me.SimpleDisplayNameTextBox)
        Me.ExchAdvFeaturesPanel.Controls.Add(Me.Label7)
        Me.ExchAdvFeaturesPanel.Location = New System.Drawing.Point(81, 124)
        Me.ExchAdvFeaturesPanel.Name = "ExchAdvFeaturesPanel"
        Me.ExchAdvFeaturesPanel.Size = New System.Drawing.Size(102, 84)
        Me.ExchAdvFeaturesPanel.TabIndex = 13
        '
        'AdministrativeGroupLabel
        '
        Me.AdministrativeGroupLabel.AutoSize = True
        Me.AdministrativeGroupLabel.Location = New System.Drawing.Point(144, 332)
        Me.AdministrativeGroupLabel.Name = "AdministrativeGroupLabel"
        Me.AdministrativeGroupLabel.Size = New System.Drawing.Size(0, 13)
        Me.AdministrativeGroupLabel.TabIndex = 11
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(3, 332)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(128, 13)
        Me.Label11.TabIndex = 10
        Me.Label11.Text = "Grupo Administrativo:"
        '
        'MailboxRightsButton
        '
        Me.MailboxRightsButton.Location = New System.Drawing.Point(283, 137)
        Me.MailboxRightsButton.Name = "MailboxRightsButton"
        Me.MailboxRightsButton.Size = New System.Drawing.Size(160, 23)
        Me.MailboxRightsButton.TabIndex = 9
        Me.MailboxRightsButton.Text = "Permisos del buzón..."
        Me.MailboxRightsButton.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(3, 134)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(241, 35)
        Me.Label10.TabIndex = 8
        Me.Label10.Text = "Ver y modificar permisos para acceder a este buzón"
        '
        'ALtaPX400CheckBox
        '
        Me.ALtaPX400CheckBox.AutoSize = True
        Me.ALtaPX400CheckBox.Location = New System.Drawing.Point(6, 82)
        Me.ALtaPX400CheckBox.Name = "ALtaPX400CheckBox"
        Me.ALtaPX400CheckBox.Size = New System.Drawing.Size(239, 17)
        Me.ALtaPX400CheckBox.TabIndex = 3
        Me.ALtaPX400CheckBox.Text = "Quitar alta prioridad para el tipo X400"
        Me.ALtaPX400CheckBox.UseVisualStyleBackColor = True
        '
        'HideEchCheckBox
        '
        Me.HideEchCheckBox.AutoSize = True
        Me.HideEchCheckBox.Location = New System.Drawing.Point(6, 59)
        Me.HideEchCheckBox.Name = "HideEchCheckBox"
        Me.HideEchCheckBox.Size = New System.Drawing.Size(287, 17)
        Me.HideEchCheckBox.TabIndex = 2
        Me.HideEchCheckBox.Text = "Ocultarla de la lista de direcciones Exchange "
        Me.HideEchCheckBox.UseVisualStyleBackColor = True
        '
        'SimpleDisplayNameTextBox
        '
        Me.SimpleDisplayNameTextBox.Location = New System.Drawing.Point(6, 25)
        Me.SimpleDisplayNameTextBox.Name = "SimpleDisplayNameTextBox"
        Me.SimpleDisplayNameTextBox.Size = New System.Drawing.Size(438, 20)
        Me.SimpleDisplayNameTextBox.TabIndex = 1
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(3, 9)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(91, 13)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "Simple display:"
        '
        'ExchGneralPanel
        '
        Me.ExchGneralPanel.Controls.Add(Me.StorageLimitsButton)
        Me.ExchGneralPanel.Controls.Add(Me.DeliveryOptionsButton)
        Me.ExchGneralPanel.Controls.Add(Me.DeliveryRestrictionsButton)
        Me.ExchGneralPanel.Controls.Add(Me.Label4)
        Me.ExchGneralPanel.Controls.Add(Me.Label3)
        Me.ExchGneralPanel.Controls.Add(Me.Label2)
        Me.ExchGneralPanel.Controls.Add(Me.AliasTextBox)
        Me.ExchGneralPanel.Controls.Add(Me.AliasLabel)
        Me.ExchGneralPanel.Controls.Add(Me.MailboxSTextBox)
        Me.ExchGneralPanel.Controls.Add(Me.MailBoxStoreLabel)
        Me.ExchGneralPanel.Location = New System.Drawing.Point(189, 128)
        Me.ExchGneralPanel.Name = "ExchGneralPanel"
        Me.ExchGneralPanel.Size = New System.Drawing.Size(114, 92)
        Me.ExchGneralPanel.TabIndex = 10
        '
        'StorageLimitsButton
        '
        Me.StorageLimitsButton.Location = New System.Drawing.Point(322, 240)
        Me.StorageLimitsButton.Name = "StorageLimitsButton"
        Me.StorageLimitsButton.Size = New System.Drawing.Size(106, 34)
        Me.StorageLimitsButton.TabIndex = 9
        Me.StorageLimitsButton.Text = "Límites de almacenamiento"
        Me.StorageLimitsButton.UseVisualStyleBackColor = True
        '
        'DeliveryOptionsButton
        '
        Me.DeliveryOptionsButton.Location = New System.Drawing.Point(322, 190)
        Me.DeliveryOptionsButton.Name = "DeliveryOptionsButton"
        Me.DeliveryOptionsButton.Size = New System.Drawing.Size(106, 34)
        Me.DeliveryOptionsButton.TabIndex = 8
        Me.DeliveryOptionsButton.Text = "Opciones de envío"
        Me.DeliveryOptionsButton.UseVisualStyleBackColor = True
        '
        'DeliveryRestrictionsButton
        '
        Me.DeliveryRestrictionsButton.Location = New System.Drawing.Point(322, 139)
        Me.DeliveryRestrictionsButton.Name = "DeliveryRestrictionsButton"
        Me.DeliveryRestrictionsButton.Size = New System.Drawing.Size(106, 34)
        Me.DeliveryRestrictionsButton.TabIndex = 7
        Me.DeliveryRestrictionsButton.Text = "Restricciones de envío"
        Me.DeliveryRestrictionsButton.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(27, 235)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(269, 44)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Establecer las alertas del mailbox, su tamaño máximo y el máximo tiempo que tiene " & _
            "que guardar los elementos borrados"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(27, 190)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(269, 44)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Establecer los permisos y una dirección de envío"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(27, 134)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(269, 44)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Establecer el tamaño máximo del mensaje y establece los mensajes aceptados por es" & _
            "te buzón"
        '
        'AliasTextBox
        '
        Me.AliasTextBox.Location = New System.Drawing.Point(23, 87)
        Me.AliasTextBox.Name = "AliasTextBox"
        Me.AliasTextBox.Size = New System.Drawing.Size(405, 20)
        Me.AliasTextBox.TabIndex = 3
        '
        'AliasLabel
        '
        Me.AliasLabel.AutoSize = True
        Me.AliasLabel.Location = New System.Drawing.Point(20, 67)
        Me.AliasLabel.Name = "AliasLabel"
        Me.AliasLabel.Size = New System.Drawing.Size(38, 13)
        Me.AliasLabel.TabIndex = 2
        Me.AliasLabel.Text = "Alias:"
        '
        'MailboxSTextBox
        '
        Me.MailboxSTextBox.Location = New System.Drawing.Point(23, 35)
        Me.MailboxSTextBox.Name = "MailboxSTextBox"
        Me.MailboxSTextBox.ReadOnly = True
        Me.MailboxSTextBox.Size = New System.Drawing.Size(405, 20)
        Me.MailboxSTextBox.TabIndex = 1
        '
        'MailBoxStoreLabel
        '
        Me.MailBoxStoreLabel.AutoSize = True
        Me.MailBoxStoreLabel.Location = New System.Drawing.Point(20, 15)
        Me.MailBoxStoreLabel.Name = "MailBoxStoreLabel"
        Me.MailBoxStoreLabel.Size = New System.Drawing.Size(88, 13)
        Me.MailBoxStoreLabel.TabIndex = 0
        Me.MailBoxStoreLabel.Text = "Mailbox Store:"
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
        Me.ObjectPanel.Location = New System.Drawing.Point(390, 235)
        Me.ObjectPanel.Name = "ObjectPanel"
        Me.ObjectPanel.Size = New System.Drawing.Size(141, 100)
        Me.ObjectPanel.TabIndex = 2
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
        Me.Label22.Size = New System.Drawing.Size(54, 13)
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
        Me.Label20.Size = New System.Drawing.Size(47, 13)
        Me.Label20.TabIndex = 9
        Me.Label20.Text = "Actual:"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(14, 176)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(210, 13)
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
        Me.Label19.Size = New System.Drawing.Size(73, 13)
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
        Me.Label17.Size = New System.Drawing.Size(51, 13)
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
        Me.Label16.Size = New System.Drawing.Size(102, 13)
        Me.Label16.TabIndex = 2
        Me.Label16.Text = "Clase del objeto:"
        '
        'canonicoTextBox
        '
        Me.canonicoTextBox.Location = New System.Drawing.Point(17, 35)
        Me.canonicoTextBox.Name = "canonicoTextBox"
        Me.canonicoTextBox.ReadOnly = True
        Me.canonicoTextBox.Size = New System.Drawing.Size(421, 20)
        Me.canonicoTextBox.TabIndex = 1
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(14, 15)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(170, 13)
        Me.Label15.TabIndex = 0
        Me.Label15.Text = "Nombre canónico del objeto:"
        '
        'ShapeContainer1
        '
        Me.ShapeContainer1.Location = New System.Drawing.Point(0, 0)
        Me.ShapeContainer1.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer1.Name = "ShapeContainer1"
        Me.ShapeContainer1.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.LineShape1})
        Me.ShapeContainer1.Size = New System.Drawing.Size(544, 433)
        Me.ShapeContainer1.TabIndex = 2
        Me.ShapeContainer1.TabStop = False
        '
        'LineShape1
        '
        Me.LineShape1.BorderColor = System.Drawing.SystemColors.ControlLightLight
        Me.LineShape1.Name = "LineShape1"
        Me.LineShape1.X1 = 30
        Me.LineShape1.X2 = 506
        Me.LineShape1.Y1 = 370
        Me.LineShape1.Y2 = 370
        '
        'ApplyButton
        '
        Me.ApplyButton.Location = New System.Drawing.Point(412, 392)
        Me.ApplyButton.Name = "ApplyButton"
        Me.ApplyButton.Size = New System.Drawing.Size(95, 29)
        Me.ApplyButton.TabIndex = 3
        Me.ApplyButton.Text = "Aplicar"
        Me.ApplyButton.UseVisualStyleBackColor = True
        '
        'CancelButton
        '
        Me.CancelButton.Location = New System.Drawing.Point(301, 392)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(95, 29)
        Me.CancelButton.TabIndex = 4
        Me.CancelButton.Text = "Cancelar"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'AcceptButton
        '
        Me.AcceptButton.Location = New System.Drawing.Point(191, 392)
        Me.AcceptButton.Name = "AcceptButton"
        Me.AcceptButton.Size = New System.Drawing.Size(95, 29)
        Me.AcceptButton.TabIndex = 5
        Me.AcceptButton.Text = "Aceptar"
        Me.AcceptButton.UseVisualStyleBackColor = True
        '
        'UserProperties
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Gainsboro
        Me.ClientSize = New System.Drawing.Size(544, 433)
        Me.Controls.Add(Me.FondoPanel)
        Me.Controls.Add(Me.AcceptButton)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.ApplyButton)
        Me.Controls.Add(Me.ShapeContainer1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "UserProperties"
        Me.Text = "Propiedades Usuario"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.FondoPanel.ResumeLayout(False)
        Me.FondoPanel.PerformLayout()
        Me.GeneralPanel.ResumeLayout(False)
        Me.GeneralPanel.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ProfilePanel.ResumeLayout(False)
        Me.ProfileGroupBox.ResumeLayout(False)
        Me.ProfileGroupBox.PerformLayout()
        Me.HfolderGroupBox.ResumeLayout(False)
        Me.HfolderGroupBox.PerformLayout()
        Me.SecurityPanel.ResumeLayout(False)
        Me.SecurityPanel.PerformLayout()
        Me.EchGenFeaturesPanel.ResumeLayout(False)
        Me.EchGenFeaturesPanel.PerformLayout()
        Me.DescrGroupBox.ResumeLayout(False)
        Me.EchMailPanel.ResumeLayout(False)
        Me.EchMailPanel.PerformLayout()
        Me.MemberOfPanel.ResumeLayout(False)
        Me.MemberOfPanel.PerformLayout()
        Me.AccountPanel.ResumeLayout(False)
        Me.AccountPanel.PerformLayout()
        Me.AccountExpireGroupBox.ResumeLayout(False)
        Me.AccountExpireGroupBox.PerformLayout()
        Me.ExchAdvFeaturesPanel.ResumeLayout(False)
        Me.ExchAdvFeaturesPanel.PerformLayout()
        Me.ExchGneralPanel.ResumeLayout(False)
        Me.ExchGneralPanel.PerformLayout()
        Me.ObjectPanel.ResumeLayout(False)
        Me.ObjectPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
