''' <summary>
''' Confirmation dialog for deleting a directory object: loadObject must run before the form is
''' shown, because Load writes the stored name into the label. On accept, a PERSON whose homeMDB is
''' set first loses its mailbox, then the object is removed from its OU. Each step is appended to a
''' running text, which is written to the Log folder under the application directory before the form
''' closes. Removal errors are shown and added to that text, while any other error is logged on its
''' own and leaves the form open.
''' </summary>
Public Class EliminarAviso
    Dim objeto As String
    Dim tipo As String
    Dim Nlogin As String
    Dim OU As String
    ''' <summary>
    ''' This is a field that is never reset, so a second accept on the same form appends to the text
    ''' from the first.
    ''' </summary>
    Dim salida As String = "-------Eliminando-------"
    Friend Sub loadObject(ByVal Elem As String, ByVal tipoobj As String, ByVal LogU As String, ByVal ActualOU As String)
        objeto = Elem
        tipo = tipoobj
        Nlogin = LogU
        OU = ActualOU
    End Sub


    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        Me.Close()
    End Sub

    Private Sub AcceptButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AcceptButton.Click
        salida &= vbNewLine & "Eliminar: " & Nlogin & " tipo: " & tipo


        salida &= vbNewLine & "Eliminar..."
        Try
            If tipo = "PERSON" Then
                ' The mailbox is deleted only when homeMDB is non-empty, and types other than
                ' PERSON skip this step.
                If Not UserClass.GetUserProperty(Nlogin, "homeMDB") = "" Then
                    MailClass.DeleteMailbox(Nlogin)

                End If
            End If
            ' The catch filters pick the message in order: an empty login first, then an empty OU,
            ' otherwise the generic one; every case still continues to the log write and closes.
            Try

                GenericClass.RemoveFromOU(Nlogin, OU)
                salida &= vbNewLine & "Se ha eliminado"
            Catch ex1 As Exception When Nlogin = ""
                MsgBox("Error al eliminar un objeto del directorio activo, el objeto no puede ser vacío " & ex1.Message)
                salida &= vbNewLine & "Error: al eliminar un objeto del directorio activo, el objeto no puede ser vacío " & ex1.Message
            Catch ex3 As Exception When OU = ""
                MsgBox("Error al eliminar un objeto del directorio activo, la dirección del objeto no puede ser vacía " & ex3.Message)
                salida &= vbNewLine & "Error: aal eliminar un objeto del directorio activo, la dirección del objeto no puede ser vacía " & ex3.Message
            Catch ex As Exception
                MsgBox("Error al eliminar un objeto del directorio activo " & ex.Message)
                salida &= vbNewLine & "Error: al eliminar un objeto del directorio activo " & ex.Message
            End Try
            ' This runs whether the removal succeeded or was caught above.
            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", salida, False, MessageBoxIcon.Information)
            Me.Close()
        Catch ex2 As Exception
            ' Errors from the mailbox step or the log write are logged and shown; the form stays
            ' open.
            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", _
            String.Format("Error  – ‘{0}’", _
            ex2.Message), _
            False, MessageBoxIcon.Information)
            MsgBox("Error al eliminar " & ex2.Message)
        End Try

    End Sub

    Private Sub EliminarAviso_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Label2.Text = objeto & " ?"
    End Sub
End Class
