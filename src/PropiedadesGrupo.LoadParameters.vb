' Stores the group, object, type and mail strings a caller passes in as form fields, and calls
' Arbol.PropertiesClosed whenever the form starts closing.
Imports System.DirectoryServices

Partial Public Class PropiedadesGrupo
    Inherits System.Windows.Forms.Form


    '________________________________________________________________________________
    '--------------- CARGA DE DATOS --------------
    '________________________________________________________________________________

    Friend Sub LoadGroup(ByVal group As String)
        ' Each loader only assigns its field without checking, so a Nothing or empty string is
        ' kept exactly as given.
        Grupo = group
    End Sub
    Friend Sub LoadObject(ByVal obj As String)
        Objeto = obj
    End Sub
    Friend Sub Loadtype(ByVal tipo As String)
        NType = tipo
    End Sub
    Friend Sub Loadmail(ByVal mail As String)
        Nmail = mail
    End Sub

    Private Sub PropiedadesGrupo_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        Arbol.PropertiesClosed()
    End Sub
End Class
