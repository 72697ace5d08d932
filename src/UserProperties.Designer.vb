<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UserProperties
    Inherits System.Windows.Forms.Form

    Private Usuario As String
    Private GrupoN As String = ""
    Private GrupoA As String = ""
    Private NType As String = ""
    Private Nmail As String = ""
    Private removeGroups As String()
    Private TempNode As System.Windows.Forms.ListViewItem
    Private tieneMAilbox As Boolean = False
    Private firstname As String
    Private lastname As String
    Private fullname As String
    Private displayname As String
    Private emailG As String
    Private logonname As String
    Private domain As String
    Private logonN As String
    Private logonDom As String
    Private office As String
    Private description As String
    Private telephone As String
    Private web As String
    Private deshabilitada As Boolean = False
    Private passNoexpira As Boolean = False
    Private locked As Boolean = False
    Private chpassnextlog As Boolean = False
    Private denychpass As Boolean = False
    Private expira As Boolean = False
    Private datechange As Boolean = False
    Private perfilpath As Boolean = False
    Private scriptpath As Boolean = False
    Private Hlocpath As Boolean = False
    Private HConnectPath As Boolean = False
    Private aliasEx As String
    Private emaillistchange As Boolean = False
    Private ExchOpGchange As Boolean = False
    Private displayNameP As String
    Private downgradeX400 As Boolean = False
    Private hidefromadress As Boolean = False
    Private groupslviewchanged As Boolean = False
    Private primera As Boolean = True
    Private groupsToRemove As Boolean = False
    Private bOWCheck As Boolean()
    Private TodosPermisos As New System.Collections.Generic.List(Of Permissions)
    Private UsuarioToGrant As String
    Private Objeto As String
    Private UsersToRemove As New System.Collections.Generic.List(Of String)
    Private seleccionado As Integer = 0
    Private usersremove As Boolean = False
    Private usersadd As Boolean = False
    Private permisChange As Boolean = False
    Private PrimeraSeguridad As Boolean = False
    Private falloAlAplicar As Boolean = False
    Public UserDname As String

    Public Sub New()
        InitializeComponent()
    End Sub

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

    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents GeneralStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents AccountToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ProfileToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ExchangeToolStripSplitButton As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents CaracteristicasDeExchangeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DireccionesDeCorreoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpcionesGeneralesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpcionesAvanzadasToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MemberOfToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ObjectToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents FondoPanel As System.Windows.Forms.Panel
    Friend WithEvents ShapeContainer1 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Friend WithEvents LineShape1 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents ApplyButton As System.Windows.Forms.Button
    Friend WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents AcceptButton As System.Windows.Forms.Button
    Friend WithEvents AccountPanel As System.Windows.Forms.Panel
    Friend WithEvents GeneralPanel As System.Windows.Forms.Panel
    Friend WithEvents LogonNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents UserLogonNameLabel As System.Windows.Forms.Label
    Friend WithEvents FullNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FullNameLabel As System.Windows.Forms.Label
    Friend WithEvents LastNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents LastNameLabel As System.Windows.Forms.Label
    Friend WithEvents FirstNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FirstNameLabel As System.Windows.Forms.Label
    Friend WithEvents AccountOptionsLabel As System.Windows.Forms.Label
    Friend WithEvents OptionsCheckedListBox As System.Windows.Forms.CheckedListBox
    Friend WithEvents LockedCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents AccountExpireGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents ExDateTimePicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents AcExEofRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents AcExNeverRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ProfilePanel As System.Windows.Forms.Panel
    Friend WithEvents HfolderGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents HConToLabel As System.Windows.Forms.Label
    Friend WithEvents HConnComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents HlocPathTextBox As System.Windows.Forms.TextBox
    Friend WithEvents HConnectRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents LocalPathRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ProfileGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents scriptdirTextBox As System.Windows.Forms.TextBox
    Friend WithEvents DirpefilTextBox As System.Windows.Forms.TextBox
    Friend WithEvents LogscriptLabel As System.Windows.Forms.Label
    Friend WithEvents ProPathLabel As System.Windows.Forms.Label
    Friend WithEvents ExchGneralPanel As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents AliasTextBox As System.Windows.Forms.TextBox
    Friend WithEvents AliasLabel As System.Windows.Forms.Label
    Friend WithEvents MailboxSTextBox As System.Windows.Forms.TextBox
    Friend WithEvents MailBoxStoreLabel As System.Windows.Forms.Label
    Friend WithEvents emailTextBox As System.Windows.Forms.TextBox
    Friend WithEvents emailLabel As System.Windows.Forms.Label
    Friend WithEvents StorageLimitsButton As System.Windows.Forms.Button
    Friend WithEvents DeliveryOptionsButton As System.Windows.Forms.Button
    Friend WithEvents DeliveryRestrictionsButton As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents EchMailPanel As System.Windows.Forms.Panel
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents OPrimarymailButton As System.Windows.Forms.Button
    Friend WithEvents RemovemailButton As System.Windows.Forms.Button
    Friend WithEvents NewmailButton As System.Windows.Forms.Button
    Friend WithEvents EditmailButton As System.Windows.Forms.Button
    Friend WithEvents EchGenFeaturesPanel As System.Windows.Forms.Panel
    Friend WithEvents DescrGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents ExchDescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents ObjectPanel As System.Windows.Forms.Panel
    Friend WithEvents ObjModifiedLabel As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents ObjCrateLabel As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents ObjClassLabel As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents canonicoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents MemberOfPanel As System.Windows.Forms.Panel
    Friend WithEvents PrimaryGroupMemberOfLabel As System.Windows.Forms.Label
    Friend WithEvents RemoveMemberOfButton As System.Windows.Forms.Button
    Friend WithEvents AddMemberOfButton As System.Windows.Forms.Button
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents ShapeContainer2 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Friend WithEvents LineShape2 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents ExchAdvFeaturesPanel As System.Windows.Forms.Panel
    Friend WithEvents AdministrativeGroupLabel As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents MailboxRightsButton As System.Windows.Forms.Button
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents ALtaPX400CheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents HideEchCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents SimpleDisplayNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents ObjUSNOriginalLabel As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents ObjUSNActualLabel As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents DNILabel As System.Windows.Forms.Label
    Friend WithEvents LogonDomainTextBox As System.Windows.Forms.TextBox
    Friend WithEvents emailListView As System.Windows.Forms.ListView
    Friend WithEvents ExchFeaturesListView As System.Windows.Forms.ListView
    Friend WithEvents GroupsListView As System.Windows.Forms.ListView
    Friend WithEvents WhenCreatedLabel As System.Windows.Forms.Label
    Friend WithEvents WhenChangedLabel As System.Windows.Forms.Label
    Friend WithEvents uSNChangedLabel As System.Windows.Forms.Label
    Friend WithEvents uSNCreatedLabel As System.Windows.Forms.Label
    Friend WithEvents SecurityToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents SecurityPanel As System.Windows.Forms.Panel
    Friend WithEvents UGNameLabel As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents PermisListView As System.Windows.Forms.ListView
    Friend WithEvents AddPButton As System.Windows.Forms.Button
    Friend WithEvents RemovePButton As System.Windows.Forms.Button
    Friend WithEvents UsersGroupsListView As System.Windows.Forms.ListView
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents NameLabel As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents ShapeContainer3 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Friend WithEvents LineShape3 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents ExchDisableLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents EchEnableLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents DisplayNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents WebTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents TelephoneTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents OfficeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents DescriptionTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
End Class
