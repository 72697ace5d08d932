' Designer-side partial of a Windows Forms window that declares its controls and form-level state,
' builds the controls through InitializeComponent in the constructor, and releases them on
' disposal.
Imports System.DirectoryServices
Imports System.Management
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class PropiedadesEquipo
    Inherits System.Windows.Forms.Form

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses in this class bind to these controls' events once the fields
    ''' are assigned.
    ''' </summary>
    Friend WithEvents UsersGroupsListView As System.Windows.Forms.ListView
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents NameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label

    Dim Equipo As String
    Dim primera As Boolean
    ''' <summary>
    ''' Unlike the neighbouring flags, this one starts True.
    ''' </summary>
    Dim sinsec As Boolean = True
    Dim bOWCheck() As Boolean
    Dim TodosPermisos As New List(Of Permissions)

    Dim UsuarioToGrant As String
    ''' <summary>
    ''' These lists are created with the form, so they start empty rather than Nothing.
    ''' </summary>
    Dim UsersToRemove As New List(Of String)
    Dim seleccionado As Integer = 0
    Dim usersremove As Boolean = False
    Dim usersadd As Boolean = False
    Dim permisChange As Boolean = False

    Dim groupsToRemove As Boolean = False

    Dim Objeto As String
    Dim groupslviewchanged As Boolean = False
    Dim removeGroups As New List(Of String)
    Dim managerchange As Boolean = False
    Dim descriptionchanged As Boolean = False
    Dim Namechanged As Boolean = False

    Dim PrimeraSeguridad As Boolean = False

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block means base Form disposal still runs if disposing the container throws.
        Try
            ' The container is disposed only on an explicit Dispose call and only if it was
            ' created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
