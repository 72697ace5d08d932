' Holds the state of a Windows Forms dialog: the constructor builds its controls, Dispose frees
' the component container before the base form, and fields keep group-type bit values, lists of
' names queued for removal and Boolean change flags.
Imports System.Management
Imports System.DirectoryServices

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class PropiedadesGrupo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' InitializeComponent must run first so the designer's controls exist before anything uses
    ''' them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' The container is released only on explicit disposal, not when Dispose is called from
            ' finalization with disposing False.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Because this is in Finally, the base Dispose still runs even if releasing the
            ' components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents CopyMembersButton As System.Windows.Forms.Button

    Dim Grupo As String
    Dim Objeto As String
    Dim TempNode As New ListViewItem
    Dim NType As String = ""
    Dim Nmail As String = ""


    'ADS_GROUP_TYPE Constants
    Const Globalgroup As Integer = &H2
    Const Domainlocalgroup As Integer = &H4
    Const Universalgroup As Integer = &H8
    ''' <summary>
    ''' Each security type is its plain type with bit &amp;H80000000 set; as Integer these literals
    ''' are negative, so &amp;H80000008 is -2147483640.
    ''' </summary>
    Const SecurityUniversalgroup As Integer = &H80000008
    Const SecurityGlobalgroup As Integer = &H80000002
    Const SecurityLocalgroup As Integer = &H80000004
    'end constants

    '############# GENERAL ######################
    Dim ToRemove As New List(Of String)
    Dim groupsToRemove As Boolean = False
    Dim removeGroups As New List(Of String)
    '############################################

    '############## OBJETO ######################'
    Dim ObjectsExchGToRemove As Boolean = False
    ''' <summary>
    ''' This array stays Nothing until one is assigned, and so does bOWCheck.
    ''' </summary>
    Dim removeObjExch As String()
    '##########################################'

    Dim tieneMAilbox As Boolean = False
    Dim bOWCheck() As Boolean

    '############## SECURITY #################'
    Dim TodosPermisos As New List(Of Permissions)
    Dim UsuarioToGrant As String
    Dim UsersToRemove As New List(Of String)
    '#########################################'

    Dim seleccionado As Integer = 0

    Dim usersremove As Boolean = False
    Dim usersadd As Boolean = False

    Dim permisChange As Boolean = False
    ''' <summary>
    ''' Like the other Boolean flags without initializers, these start False.
    ''' </summary>
    Dim primera As Boolean
    Dim generalchange As Boolean
    Dim descriptionchange As Boolean

    Dim memberchange As Boolean

    Dim memberofchange As Boolean

    Dim exchgeneralatr As Boolean
    Dim exchgeneralres As Boolean

    Dim elementsToRemove As New List(Of String)
    Dim ElToRemove As Boolean
    Dim emaillistchange As Boolean
    Dim exchAdvance As Boolean
    Dim managedbychanged As Boolean
End Class
