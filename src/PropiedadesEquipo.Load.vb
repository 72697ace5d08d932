' Fills the computer properties form with directory attributes of the computer named in Equipo,
' which LoadComputer sets, so LoadComputer has to run before the form loads. The Load handler
' reads each attribute in its own Try block. A failed read leaves only its own control unfilled:
' it shows a message box, appends a line to Errores and switches the visible panel to that read's
' section. Reads go through GenericClass, with group names resolved through UserClass and
' groupClass. After the last read, any collected errors go to a single log call, the primera flag
' is cleared and the dialog buttons get their starting state.
Imports System.Windows.Forms
Partial Public Class PropiedadesEquipo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Stores the computer name that every read in the Load handler passes on, so call it before
    ''' the form is shown or Load reads whatever Equipo already holds.
    ''' </summary>
    Friend Sub LoadComputer(ByVal PC As String)
        Equipo = PC
    End Sub
    ''' <summary>
    ''' Stores Elem in Objeto, which the Load handler does not read.
    ''' </summary>
    Friend Sub loadObject(ByVal Elem As String)
        Objeto = Elem
    End Sub
    ''' <summary>
    ''' Runs on every close, whatever its cause, and only tells Arbol that the properties form has
    ''' closed; the close itself is never cancelled here.
    ''' </summary>
    Private Sub PropiedadesEquipo_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Arbol.PropertiesClosed()
    End Sub
    ''' <summary>
    ''' Starts with the General panel filling the form and the other five panels hidden. Each failed
    ''' read below then switches to its own section's panel, so the panel left showing is the one of
    ''' the last read that failed. For example, if description and canonicalName both fail,
    ''' ObjectPanel ends visible. If nothing fails, General stays.
    ''' </summary>
    Private Sub PropiedadesEquipo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        GeneralPanel.Visible = True
        GeneralPanel.Dock = DockStyle.Fill
        MemberOfPanel.Visible = False
        OSPanel.Visible = False
        ManagedByPanel.Visible = False
        ObjectPanel.Visible = False
        SecurityPanel.Visible = False
        ' primera and PrimeraSeguridad are set True before any control is filled, and primera goes
        ' back to False only after the last read, so code that checks it can tell these controls
        ' are still being filled by this load.
        primera = True
        PrimeraSeguridad = True
        ' Errores starts as Nothing and VB's & treats it as an empty string, so the collected text
        ' begins with a newline before the first message.
        Dim Errores As String
        Dim ErrorBool As Boolean
        ErrorBool = False

        '----------------------------------GENERAL-------------------------
        Dim nombre As String
        ' The cn value goes to both the header label and the editable name box.
        Try
            nombre = GenericClass.GetComputerProperty(Equipo, "cn")
            NameLabel.Text = nombre
            NameTextBox.Text = nombre
        Catch ex As Exception
            ' Each catch shows the error at once and also keeps a copy, with the computer name,
            ' for the single log write at the end. The panel lines after it decide which section
            ' is open when the form appears.
            MsgBox("Error al obtener el nombre del equipo " & ex.Message)
            Errores = Errores & vbNewLine & "Error al obtener el nombre del equipo " & Equipo & ex.Message
            ErrorBool = True
            GeneralPanel.Visible = True
            GeneralPanel.Dock = DockStyle.Fill
            MemberOfPanel.Visible = False
            OSPanel.Visible = False
            ManagedByPanel.Visible = False
            ObjectPanel.Visible = False
            SecurityPanel.Visible = False
        End Try

        Try
            DescriptionTextBox.Text = GenericClass.GetComputerProperty(Equipo, "description")
        Catch ex As Exception
            MsgBox("Error al obtener la descripción del equipo " & ex.Message)
            Errores = Errores & vbNewLine & "Error al obtener la descripción del equipo " & Equipo & ex.Message
            ErrorBool = True
            GeneralPanel.Visible = True
            GeneralPanel.Dock = DockStyle.Fill
            MemberOfPanel.Visible = False
            OSPanel.Visible = False
            ManagedByPanel.Visible = False
            ObjectPanel.Visible = False
            SecurityPanel.Visible = False
        End Try

        Try
            DNSTextBox.Text = GenericClass.GetComputerProperty(Equipo, "dNSHostName")
        Catch ex As Exception
            MsgBox("Error al obtener el nombre de Host del DNS del equipo " & ex.Message)
            Errores = Errores & vbNewLine & "Error al obtener el nombre de Host del DNS del equipo " & Equipo & ex.Message
            ErrorBool = True
            GeneralPanel.Visible = True
            GeneralPanel.Dock = DockStyle.Fill
            MemberOfPanel.Visible = False
            OSPanel.Visible = False
            ManagedByPanel.Visible = False
            ObjectPanel.Visible = False
            SecurityPanel.Visible = False
        End Try

        Try
            ' An empty serverReferenceBL value is shown as workstation or server. Any non-empty
            ' value is shown as domain controller.
            If GenericClass.GetComputerProperty(Equipo, "serverReferenceBL") = "" Then
                RoleTextBox.Text = "Estación de trabajo o servidor"
            Else
                RoleTextBox.Text = "Controlador de dominio"
            End If
        Catch ex As Exception
            MsgBox("Error al obtener el dato que establece el rol del equipo " & ex.Message)
            Errores = Errores & vbNewLine & "Error al obtener el dato que establece el rol del equipo " & Equipo & ex.Message
            ErrorBool = True
            GeneralPanel.Visible = True
            GeneralPanel.Dock = DockStyle.Fill
            MemberOfPanel.Visible = False
            OSPanel.Visible = False
            ManagedByPanel.Visible = False
            ObjectPanel.Visible = False
            SecurityPanel.Visible = False
        End Try

        Try
            OSTextBox.Text = GenericClass.GetComputerProperty(Equipo, "operatingSystem")
        Catch ex As Exception
            MsgBox("Error al obtener el dato que establece el SO del equipo " & ex.Message)
            Errores = Errores & vbNewLine & "Error al obtener el dato que establece el SO del equipo " & Equipo & ex.Message
            ErrorBool = True
            ' A failing OS-related read hides the General panel and fills the form with OSPanel
            ' instead.
            GeneralPanel.Visible = False
            OSPanel.Dock = DockStyle.Fill
            MemberOfPanel.Visible = False
            OSPanel.Visible = True
            ManagedByPanel.Visible = False
            ObjectPanel.Visible = False
            SecurityPanel.Visible = False
        End Try

        Try
            VersionTextBox.Text = GenericClass.GetComputerProperty(Equipo, "operatingSystemVersion")
        Catch ex As Exception
            MsgBox("Error al obtener el dato que establece la versión de SO del equipo " & ex.Message)
            Errores = Errores & vbNewLine & "Error al obtener el dato que establece el versión de SO del equipo " & Equipo & ex.Message
            ErrorBool = True
            GeneralPanel.Visible = False
            OSPanel.Dock = DockStyle.Fill
            MemberOfPanel.Visible = False
            OSPanel.Visible = True
            ManagedByPanel.Visible = False
            ObjectPanel.Visible = False
            SecurityPanel.Visible = False
        End Try


        Try
            ServicePackTextBox.Text = GenericClass.GetComputerProperty(Equipo, "operatingSystemServicePack")
        Catch ex As Exception
            MsgBox("Error al obtener el dato que establece la versión de service pack de el SO del equipo " & ex.Message)
            Errores = Errores & vbNewLine & "Error al obtener el dato que establece el versión de service pack de el SO del equipo " & Equipo & ex.Message
            ErrorBool = True
            GeneralPanel.Visible = False
            OSPanel.Dock = DockStyle.Fill
            MemberOfPanel.Visible = False
            OSPanel.Visible = True
            ManagedByPanel.Visible = False
            ObjectPanel.Visible = False
            SecurityPanel.Visible = False
        End Try

        '-------------------------------GRUPOS-----------------------------
        Dim ListViewGroupItem As New ListViewItem
        GroupsListView.ShowItemToolTips = True
        GroupsListView.View = View.Details
        ' Clear removes columns as well as items, so the two columns are added again here, and
        ' running the load again does not stack extra columns.
        GroupsListView.Clear()
        GroupsListView.Columns.Add("Name", 150)
        GroupsListView.Columns.Add("Active Directory Folder", 250)
        GroupsListView.Items.Clear()
        Dim PrimaryGroupID As String
        Dim PrimaryGroupString As String
        Dim PrimaryGroupAdress As String
        Try
            ' The primary group is resolved from the primaryGroupID value through UserClass and
            ' added as its own row after the other groups. A failure anywhere in this Try stops
            ' the table part-way, and the rows already added stay.
            PrimaryGroupID = GenericClass.GetComputerPropertyRefresh(Equipo, "primaryGroupID")
            PrimaryGroupString = UserClass.GetPrimaryGroup(PrimaryGroupID, Equipo)
            Dim Groups As List(Of String) = GenericClass.GetComputerGroups(Equipo)
            Dim LviStr() As String
            If Groups.Count > 0 Then
                For i As Integer = 0 To Groups.Count - 1
                    ' ReDim makes a fresh two-element array (indices 0 and 1) for each row,
                    ' holding the group name and then its folder.
                    ReDim LviStr(1)
                    LviStr(0) = Groups.Item(i)
                    PrimaryGroupAdress = groupClass.getGroupadress(Groups.Item(i))
                    ' The folder column is the group's address with "/" plus the group name
                    ' removed, e.g. "dom.local/Grupos/Ventas" for group "Ventas" gives
                    ' "dom.local/Grupos". Only the trailing occurrence is removed.
                    LviStr(1) = If(PrimaryGroupAdress.EndsWith("/" & Groups.Item(i), StringComparison.Ordinal), PrimaryGroupAdress.Substring(0, PrimaryGroupAdress.Length - Groups.Item(i).Length - 1), PrimaryGroupAdress)
                    ListViewGroupItem = New ListViewItem(LviStr)
                    GroupsListView.Items.Add(ListViewGroupItem)
                Next
            End If
            ' The primary group row is added even when GetComputerGroups returns no groups, and it
            ' is always the last row.
            ReDim LviStr(1)
            LviStr(0) = PrimaryGroupString
            PrimaryGroupAdress = groupClass.getGroupadress(PrimaryGroupString)
            LviStr(1) = If(PrimaryGroupAdress.EndsWith("/" & PrimaryGroupString, StringComparison.Ordinal), PrimaryGroupAdress.Substring(0, PrimaryGroupAdress.Length - PrimaryGroupString.Length - 1), PrimaryGroupAdress)
            ListViewGroupItem = New ListViewItem(LviStr)
            GroupsListView.Items.Add(ListViewGroupItem)
            ' Colouring the last item marks the primary group row; this depends on that row having
            ' just been appended.
            GroupsListView.Items.Item(GroupsListView.Items.Count - 1).ForeColor = Color.MediumTurquoise
        Catch ex As Exception
            MsgBox("Error al obtener los grupos de los que es miembro el equipo " & ex.Message)
            Errores = Errores & vbNewLine & "Error al obtener los grupos de los que es miembro el equipo " & Equipo & ex.Message
            ErrorBool = True
            ' Group failures show MemberOfPanel. Setting Visible before Dock here, unlike the
            ' other catches, gives the same end state.
            MemberOfPanel.Visible = True
            MemberOfPanel.Dock = DockStyle.Fill
            ManagedByPanel.Visible = False
            OSPanel.Visible = False
            GeneralPanel.Visible = False
            ObjectPanel.Visible = False
            SecurityPanel.Visible = False
        End Try

        '-----------------------------------ADMINISTRADO POR_---------------------
        Try
            ' With no managedBy value only Change is enabled, because there is no manager to show
            ' properties for or to clear. ManagerTextBox is left untouched in that case.
            If GenericClass.GetComputerProperty(Equipo, "managedBy") = "" Then
                changeButton.Enabled = True
                PropertiesButton.Enabled = False
                ClearButton.Enabled = False
            Else
                ' managedBy is read a second time here to fill the text box.
                ManagerTextBox.Text = GenericClass.GetComputerProperty(Equipo, "managedBy")
                changeButton.Enabled = True
                PropertiesButton.Enabled = True
                ClearButton.Enabled = True
            End If
        Catch ex As Exception
            MsgBox("Error al obtener el administrador del equipo " & ex.Message)
            Errores = Errores & vbNewLine & "Error al obtener el administrador del equipo " & Equipo & ex.Message
            ErrorBool = True
            ManagedByPanel.Visible = True
            ManagedByPanel.Dock = DockStyle.Fill
            MemberOfPanel.Visible = False
            OSPanel.Visible = False
            GeneralPanel.Visible = False
            ObjectPanel.Visible = False
            SecurityPanel.Visible = False
        End Try


        '-----------------------------------OBJETO-----------------------
        ' nombreCanónico, tipo de objeto
        Try
            ' canonicalName is read through GetComputerPropertyRefresh, as primaryGroupID is
            ' above, rather than through GetComputerProperty.
            canonicoTextBox.Text = GenericClass.GetComputerPropertyRefresh(Equipo, "canonicalName")
        Catch ex As Exception
            MsgBox("Error al obtener el nombre canónico del equipo " & ex.Message)
            Errores = Errores & vbNewLine & "Error al obtener el nombre canónico del equipo " & Equipo & ex.Message
            ErrorBool = True
            ManagedByPanel.Visible = False
            ObjectPanel.Dock = DockStyle.Fill
            MemberOfPanel.Visible = False
            OSPanel.Visible = False
            GeneralPanel.Visible = False
            ObjectPanel.Visible = True
            SecurityPanel.Visible = False
        End Try

        Try
            ' The objectClass value is read through GetComputerPropertyOIdentifier and shown as
            ' the object type label.
            ObjClassLabel.Text = GenericClass.GetComputerPropertyOIdentifier(Equipo, "objectClass")
        Catch ex As Exception
            MsgBox("Error al obtener el tipo de clase de objeto del equipo " & ex.Message)
            Errores = Errores & vbNewLine & "Error al obtener el tipo de clase de objeto del equipo " & Equipo & ex.Message
            ErrorBool = True
            ManagedByPanel.Visible = False
            ObjectPanel.Dock = DockStyle.Fill
            MemberOfPanel.Visible = False
            OSPanel.Visible = False
            GeneralPanel.Visible = False
            ObjectPanel.Visible = True
            SecurityPanel.Visible = False
        End Try

        Try
            Dim fechaCreador As Date
            ' WhenCreated is read as a Date and converted before display; WhenChanged below
            ' follows the same steps.
            fechaCreador = GenericClass.GetDateProperty(Equipo, "WhenCreated")
            Dim ts As TimeZone = TimeZone.CurrentTimeZone
            ' The stored UTC value is converted to the current zone's local time, daylight
            ' saving included.
            fechaCreador = ts.ToLocalTime(fechaCreador)

            ' Assigning a Date to Text converts it with the current culture's date and time
            ' format.
            WhenCreatedLabel.Text = fechaCreador
        Catch ex As Exception
            MsgBox("Error al obtener la fecha de creación del equipo " & ex.Message)
            Errores = Errores & vbNewLine & "Error al obtener la fecha de creación del equipo " & Equipo & ex.Message
            ErrorBool = True
            ManagedByPanel.Visible = False
            ObjectPanel.Dock = DockStyle.Fill
            MemberOfPanel.Visible = False
            OSPanel.Visible = False
            GeneralPanel.Visible = False
            ObjectPanel.Visible = True
            SecurityPanel.Visible = False
        End Try

        Try
            Dim fechaCreador As Date
            fechaCreador = GenericClass.GetDateProperty(Equipo, "WhenChanged")
            Dim ts As TimeZone = TimeZone.CurrentTimeZone
            fechaCreador = ts.ToLocalTime(fechaCreador)

            WhenChangedLabel.Text = fechaCreador
        Catch ex As Exception
            MsgBox("Error al obtener la fecha de modificación del equipo " & ex.Message)
            Errores = Errores & vbNewLine & "Error al obtener la fecha de modificación del equipo " & Equipo & ex.Message
            ErrorBool = True
            ManagedByPanel.Visible = False
            ObjectPanel.Dock = DockStyle.Fill
            MemberOfPanel.Visible = False
            OSPanel.Visible = False
            GeneralPanel.Visible = False
            ObjectPanel.Visible = True
            SecurityPanel.Visible = False
        End Try

        Try
            ' uSNChanged and uSNCreated are read through GetComputerPropertyLargeInterval and
            ' shown as label text; a failure in either switches to ObjectPanel, like the other
            ' object reads.
            uSNChangedLabel.Text = GenericClass.GetComputerPropertyLargeInterval(Equipo, "uSNChanged")
        Catch ex As Exception
            MsgBox("Error al obtener la fecha de creación USN del equipo " & ex.Message)
            Errores = Errores & vbNewLine & "Error al obtener la fecha de creación USN del equipo " & Equipo & ex.Message
            ErrorBool = True
            ManagedByPanel.Visible = False
            ObjectPanel.Dock = DockStyle.Fill
            MemberOfPanel.Visible = False
            OSPanel.Visible = False
            GeneralPanel.Visible = False
            ObjectPanel.Visible = True
            SecurityPanel.Visible = False
        End Try

        Try
            uSNCreatedLabel.Text = GenericClass.GetComputerPropertyLargeInterval(Equipo, "usNCreated")
        Catch ex As Exception
            MsgBox("Error al obtener la fecha de modificación USN del equipo " & ex.Message)
            Errores = Errores & vbNewLine & "Error al obtener la fecha de modificación USN del equipo " & Equipo & ex.Message
            ErrorBool = True
            ManagedByPanel.Visible = False
            ObjectPanel.Dock = DockStyle.Fill
            MemberOfPanel.Visible = False
            OSPanel.Visible = False
            GeneralPanel.Visible = False
            ObjectPanel.Visible = True
            SecurityPanel.Visible = False
        End Try

        ' Errors are logged in one call, to a Log path under the application directory, and only
        ' when at least one read failed.
        If ErrorBool = True Then
            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", Errores, False, MessageBoxIcon.Asterisk)
        End If
        ' Clearing primera here marks the end of the load's own filling of the controls.
        primera = False
        ' Nothing has been edited yet, so Accept and Apply start disabled and only Cancel is
        ' enabled.
        AcceptButton.Enabled = False
        CancelButton.Enabled = True
        ApplyButton.Enabled = False
    End Sub
End Class
