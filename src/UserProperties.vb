' Partial form whose six Friend setters each copy one string argument into its own form field, and
' which calls PropertiesClosed on the Arbol form when it closes.
Imports Microsoft.VisualBasic.PowerPacks
Imports System.DirectoryServices


Partial Public Class UserProperties
    Inherits System.Windows.Forms.Form

    Friend Sub LoadUser(ByVal User As String)
        Usuario = User
    End Sub
    Friend Sub LoadObject(ByVal obj As String)
        Objeto = obj
    End Sub
    Friend Sub LoadGroup(ByVal Group As String)
        GrupoN = Group
    End Sub
    Friend Sub LoadAdress(ByVal Adress As String)
        GrupoA = Adress
    End Sub
    Friend Sub Loadtype(ByVal tipo As String)
        NType = tipo
    End Sub
    Friend Sub Loadmail(ByVal mail As String)
        Nmail = mail
    End Sub

    Private Sub UserProperties_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' FormClosing is raised for each close request, however it is made, so Arbol hears of
        ' every close.
        My.Forms.Arbol.PropertiesClosed()
    End Sub
End Class
