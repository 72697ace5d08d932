''' <summary>
''' Validates a name typed into the form against a rule chosen by the type set through loadtipo. A
''' valid name goes to Arbol.loadNewName and the form closes; an invalid or empty name shows a
''' message and leaves the form open.
''' </summary>
Public Class NuevoNombre
    Dim tipoObjeto As String

    ''' <summary>
    ''' Call this before the user accepts; with no call, tipoObjeto stays Nothing and the
    ''' computer-name rule applies.
    ''' </summary>
    Friend Sub loadtipo(ByVal tipo As String)
        tipoObjeto = tipo
    End Sub

    Private Sub AcceptButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AcceptButton.Click
        ' An empty name is rejected here, before either regex is tried.
        If NombreTextBox.Text <> "" Then
            Dim canContinue As Boolean = True
            ' Any other type gets the computer-name rule; the match is case-sensitive.
            If tipoObjeto = "GROUP" Then
                If checkRejexUName(NombreTextBox.Text) = False Then
                    canContinue = False
                    MsgBox("El nombre de grupo incluye caracteres no permitidos, no puede contener \/[]:;|=,+*?<>""")
                End If
            ElseIf checkRejexCName(NombreTextBox.Text) = False Then
                canContinue = False
                MsgBox("El nombre de equipo incluye caracteres no permitidos, solo puede contener letras, números y guiónes")
            End If
            If canContinue Then
                Arbol.loadNewName(NombreTextBox.Text)
                Me.Close()
            End If
        Else
            MsgBox("El nombre no puede ser un texto vacío")
        End If
    End Sub

    Private Function checkRejexUName(ByVal strFindin As String) As Boolean
        ' Only the listed characters are rejected, so spaces and non-ASCII letters pass: "Admins
        ' TI" matches.
        Dim nevvRE As New System.Text.RegularExpressions.Regex("^([^\\/\[\]:;\|=,\+\*\?<>""])+$")
        If nevvRE.IsMatch(strFindin) Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Function checkRejexCName(ByVal strFindin As String) As Boolean
        ' Allows ASCII letters, digits and hyphens only: "PC-01" passes, while "PC_01" and "Equipo
        ' ñ" fail.
        Dim nevvRE As New System.Text.RegularExpressions.Regex("^([0-9a-zA-Z]|-)+$")
        If nevvRE.IsMatch(strFindin) Then
            Return True
        Else
            Return False
        End If
    End Function
End Class
