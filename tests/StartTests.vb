Public Class StartTests

    ' J1: AdminTool_Load reads Conf\Conf.txt into Settings; Aceptar opens the area picked in the combo.
    Public Sub AdminToolReadsConfAndOpensEachArea()
        Dim admin = WindowsApplication1.My.MyProject.Forms.AdminTool
        admin.Show()
        Same("localhost", WindowsApplication1.Settings.ldapServerName, "server")
        Same("CORP\administrator", WindowsApplication1.Settings.adminLogon, "admin logon")
        Same("DC=corp,DC=example", WindowsApplication1.Settings.ADRoot, "AD root")
        Dim opened As New List(Of String)
        Ui.OnShown(Of Arbol)(Sub(f) opened.Add(f.Name) : f.Close())
        Ui.OnShown(Of recursosCompartidosArbol)(Sub(f) opened.Add(f.Name) : f.Close())
        Ui.OnShown(Of IExplorer)(Sub(f) opened.Add(f.Name) : f.Close())
        Ui.OnShown(Of RenombrarPerfil)(Sub(f) opened.Add(f.Name) : f.Close())
        For i = 0 To 3
            admin.PrincipalComboBox.SelectedIndex = i
            admin.AcceptButton.PerformClick()
        Next
        Same("Arbol recursosCompartidosArbol IExplorer RenombrarPerfil", String.Join(" ", opened), "areas opened")
    End Sub

End Class
