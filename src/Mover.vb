''' <summary>
''' A dialog that lets the user pick a destination node in a tree rooted at Settings.ADRoot and move
''' the object given to LoadObject there. Load builds the root and its first level. Each selection
''' stores the node's key in Actual_OU and fills that node's children on first visit, so the tree
''' grows one level at a time. Accept passes objeto and Actual_OU to MoveTo, logs the steps and
''' closes only on success. LoadObject must run before Accept, or objeto is still Nothing.
''' </summary>
Public Class Mover
    ''' <summary>
    ''' Key of the last selected node, used as the move destination; it stays Nothing until a node
    ''' is selected.
    ''' </summary>
    Private Actual_OU As String
    Private objeto
    Public Sub New()
        InitializeComponent()
        ' Mono lays an auto-sized form out smaller than its controls: there it keeps its designed size.
        If Type.GetType("Mono.Runtime") IsNot Nothing Then AutoSize = False
    End Sub
    Friend Sub LoadObject(ByVal obj As String)
        objeto = obj
    End Sub
    ''' <summary>
    ''' Adds one child per entry of ElementosNodo(dn), showing GetName's text with image index 1.
    ''' When the list is Nothing, nothing is added, and only one level is built per call.
    ''' </summary>
    Private Sub crearArbol(ByVal dn As String, ByRef NodoPadre As TreeNode)
        Dim cont As String
        Dim name As String
        Dim nodo As String
        Dim ListadoArbol As List(Of String) = ElementosNodo(dn)
        If ListadoArbol IsNot Nothing Then
            For i As Integer = 0 To ListadoArbol.Count - 1
                cont = ListadoArbol(i)
                name = GetName(ListadoArbol(i))
                nodo = cont
                ' The full entry is the key, so e.Node.Name later gives back the exact value to
                ' list children for and to move into.
                NodoPadre.Nodes.Add(nodo, name, 1)
            Next
        End If
    End Sub
    Private Sub Mover_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TreeView1.Nodes.Clear()
        ' The root is keyed by Settings.ADRoot so the next line can fetch it by that key.
        TreeView1.Nodes.Add(Settings.ADRoot, Settings.userDNSDomain)
        crearArbol(Settings.ADRoot, TreeView1.Nodes(Settings.ADRoot))
    End Sub

    Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
        Me.Cursor = Cursors.WaitCursor
        Dim pathName = e.Node.Name
        Actual_OU = pathName

        ' Loading only childless nodes keeps a re-selection from adding duplicates, but a node
        ' whose listing was empty is queried again each time.
        If e.Node.Nodes.Count = 0 Then
            crearArbol(pathName, e.Node)
        End If
        Me.Cursor = Cursors.Default
    End Sub
    Public Function GetNode(ByVal dnNode As String, ByVal Tree As System.Windows.Forms.TreeNode) As TreeNode
        ' IndexOfKey returns -1 when no child has the key, and indexing with -1 throws.
        Return Tree.Nodes(Tree.Nodes.IndexOfKey(dnNode))
    End Function
    Private Sub cancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cancelButton.Click
        Me.Close()
    End Sub

    Private Sub AcceptButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AcceptButton.Click

        Dim falloAlMover As Boolean = False
        Dim ActionPerformed As String = "-------Mover-------"

        Me.Cursor = Cursors.WaitCursor

        'Si el directorio es distinto de la raiz
        Try
            If TreeView1.SelectedNode IsNot Nothing Then
                ' A node without a parent is the root, and moving there is refused.
                If TreeView1.SelectedNode.Parent IsNot Nothing Then
                    ActionPerformed &= Chr(13) & Chr(10) & "objeto a mover:" & objeto
                    ActionPerformed &= Chr(13) & Chr(10) & "a la dirección:" & Actual_OU
                    ActionPerformed &= Chr(13) & Chr(10) & "Mover..."

                    Try
                        MoveTo(objeto, Actual_OU)
                    Catch ex As Exception When objeto = ""
                        MsgBox("Error al mover un objeto del directorio activo, el objeto no puede ser vacío " & ex.Message)
                        ActionPerformed &= Chr(13) & Chr(10) & "Error: al mover un objeto del directorio activo, el objeto no puede ser vacío " & ex.Message
                        falloAlMover = True
                    Catch ex As Exception When Actual_OU = ""
                        MsgBox("Error al mover un objeto del directorio activo, la dirección a la que mover el objeto no puede ser vacía " & ex.Message)
                        ActionPerformed &= Chr(13) & Chr(10) & "Error: al mover un objeto del directorio activo, la dirección a la que mover el objeto no puede ser vacía " & ex.Message
                        falloAlMover = True
                    Catch ex As Exception
                        MsgBox("Error al mover un objeto del directorio activo " & ex.Message)
                        ActionPerformed &= Chr(13) & Chr(10) & "Error: al mover un objeto del directorio activo " & ex.Message
                        falloAlMover = True
                    End Try
                    If Not falloAlMover Then ActionPerformed &= Chr(13) & Chr(10) & "objeto se ha movido"
                    ' The step text is logged whether the move failed or not.
                    Log(My.Application.Info.DirectoryPath & "\Log", ActionPerformed, False, MessageBoxIcon.Asterisk)

                    Me.Cursor = Cursors.Default
                    ' On failure the form stays open so another destination can be chosen.
                    If Not falloAlMover Then
                        Me.Close()
                    End If
                Else
                    Me.Cursor = Cursors.Default
                    MsgBox("No se puede mover un objeto a la raiz del directorio activo")
                End If

            Else
                Me.Cursor = Cursors.Default
                MsgBox("No se ha seleccionado donde mover el objeto")
            End If
        Catch ex As Exception
            ActionPerformed &= Chr(13) & Chr(10) & "Error: al mover un objeto del directorio activo " & ex.Message
            Log(My.Application.Info.DirectoryPath & "\Log", ActionPerformed, False, MessageBoxIcon.Asterisk)
            End
        End Try
    End Sub

End Class
