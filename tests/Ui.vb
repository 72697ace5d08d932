Imports System.Reflection

' Drives the program's windows from a test: scripted steps run when a window of a given type is
' shown (inside modal loops too), message boxes are answered and their texts kept.
Public Module Ui

    Private ReadOnly Pending As New List(Of KeyValuePair(Of Type, Action(Of Form)))
    Private ReadOnly Answers As New Queue(Of DialogResult)
    Private WithEvents Ticker As New Timer With {.Interval = 40}
    Private ReadOnly Handled As New HashSet(Of Form)
    Private Failure As Exception
    Public ReadOnly Messages As New List(Of String)

    ' Each test starts from the seed directory and with no window open.
    Public Sub Reset()
        CloseAll()
        Pending.Clear() : Answers.Clear() : Messages.Clear() : Handled.Clear() : Failure = Nothing
        Dim copy = Path.Combine(Path.GetTempPath(), "Directory-test-" & Process.GetCurrentProcess().Id & ".ldif")
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Directory.ldif"), copy, True)
        Stubs.DirectoryStore.FilePath = copy
        Ticker.Start()
    End Sub

    ' Starts the program as its user does: AdminTool, the area picked in the combo, Aceptar.
    ' Returns when the area's window closes.
    Public Sub Open(area As Integer)
        Dim admin = WindowsApplication1.My.MyProject.Forms.AdminTool
        admin.Show()
        admin.PrincipalComboBox.SelectedIndex = area
        admin.AcceptButton.PerformClick()
    End Sub

    ' Runs the step on the next window of type T that is shown.
    Public Sub OnShown(Of T As Form)(stepToRun As Action(Of T))
        Pending.Add(New KeyValuePair(Of Type, Action(Of Form))(GetType(T), Sub(f) stepToRun(DirectCast(f, T))))
    End Sub

    ' The next message box is answered with this button (OK when none is queued).
    Public Sub Answer(result As DialogResult)
        Answers.Enqueue(result)
    End Sub

    ' Fails the test when a step failed inside a modal loop.
    Public Sub Check()
        If Failure IsNot Nothing Then
            Dim f = Failure : Failure = Nothing
            Throw New Exception("A step inside a dialog failed", f)
        End If
    End Sub

    Public Sub Pump()
        For i = 1 To 5 : Application.DoEvents() : Next
    End Sub

    Public Sub CloseAll()
        For Each f In Application.OpenForms.Cast(Of Form)().ToList()
            f.Close()
            f.Dispose()
        Next
    End Sub

    Private Sub Tick(sender As Object, e As EventArgs) Handles Ticker.Tick
        Handled.RemoveWhere(Function(f) Not f.Visible)
        For Each f In Application.OpenForms.Cast(Of Form)().ToList()
            If Not f.Visible OrElse Not Handled.Add(f) Then Continue For
            ' A window hidden and shown again between two ticks is a new showing.
            AddHandler f.VisibleChanged, AddressOf Hidden
            If f.GetType().Name = "MessageBoxForm" Then
                Messages.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)?.GetValue(f)))
                f.DialogResult = If(Answers.Count > 0, Answers.Dequeue(), DialogResult.OK)
                Continue For
            End If
            Dim i = Pending.FindIndex(Function(p) p.Key Is f.GetType())
            If i < 0 Then Handled.Remove(f) : Continue For
            Dim stepToRun = Pending(i).Value
            Pending.RemoveAt(i)
            ' Run outside the timer's handler, so that the timer goes on answering the message
            ' boxes the step opens.
            f.BeginInvoke(New MethodInvoker(Sub() RunStep(stepToRun, f)))
        Next
    End Sub

    ' Arbol: selects the tree node of a container (its DN), opening the nodes above it as a user does.
    Public Sub Container(a As Arbol, dn As String)
        Dim node = a.TreeView1.Nodes(0)
        a.TreeView1.SelectedNode = node
        Dim parts = dn.Split(","c)
        For i = parts.Length - node.Name.Split(","c).Length - 1 To 0 Step -1
            node = node.Nodes(String.Join(",", parts.Skip(i)))
            a.TreeView1.SelectedNode = node
        Next
    End Sub

    ' Arbol: selects the grid row of the object whose CN is given.
    Public Sub Row(a As Arbol, cn As String)
        a.DataGridView1.ClearSelection()
        Dim r = a.DataGridView1.Rows.Cast(Of DataGridViewRow)().First(Function(x) CStr(x.Cells("distinguishedName").Value).StartsWith("CN=" & cn & ","))
        r.Selected = True
    End Sub

    ' Arbol: a right click on the row of the object whose CN is given, raised as Mono raises it
    ' (the grid's cell mouse click); returns Arbol's row menu.
    Public Function RightClick(a As Arbol, cn As String) As ContextMenuStrip
        Row(a, cn)
        Dim e As New DataGridViewCellMouseEventArgs(0, a.DataGridView1.SelectedRows(0).Index, 5, 5, New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0))
        GetType(DataGridView).GetMethod("OnCellMouseClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(a.DataGridView1, New Object() {e})
        Return DirectCast(GetType(Arbol).GetField("strip", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(a), ContextMenuStrip)
    End Function

    ' Arbol: the item with this text clicked in the row's menu that a right click opens.
    Public Sub RowMenu(a As Arbol, cn As String, item As String)
        RightClick(a, cn).Items.Cast(Of ToolStripItem)().First(Function(x) x.Text = item).PerformClick()
    End Sub

    Private Sub Hidden(sender As Object, e As EventArgs)
        Dim f = DirectCast(sender, Form)
        If Not f.Visible Then
            Handled.Remove(f)
            RemoveHandler f.VisibleChanged, AddressOf Hidden
        End If
    End Sub

    Private Sub RunStep(stepToRun As Action(Of Form), f As Form)
        Try
            stepToRun(f)
        Catch ex As Exception
            If Failure Is Nothing Then Failure = ex
            f.Close()
        End Try
    End Sub

    Public Sub Same(expected As Object, actual As Object, what As String)
        If Not Object.Equals(expected, actual) Then Throw New Exception(what & ": expected <" & CStr(expected) & "> but was <" & CStr(actual) & ">")
    End Sub

    Public Sub Holds(condition As Boolean, what As String)
        If Not condition Then Throw New Exception("Not so: " & what)
    End Sub

End Module
