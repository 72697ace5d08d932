Public Class StartTests

    ' AdminTool_Load reads Conf\Conf.txt into Settings; Aceptar opens the area picked in the combo.
    Public Sub AdminToolReadsConfAndOpensEachArea()
        Dim admin = WindowsApplication1.My.MyProject.Forms.AdminTool
        admin.Show()
        Same("localhost", WindowsApplication1.Settings.ldapServerName, "server")
        Same("CORP\administrator", WindowsApplication1.Settings.adminLogon, "admin logon")
        Same("DC=corp,DC=example", WindowsApplication1.Settings.ADRoot, "AD root")
        Ui.OnShown(Of Arbol)(AddressOf Note)
        Ui.OnShown(Of recursosCompartidosArbol)(AddressOf Note)
        Ui.OnShown(Of IExplorer)(AddressOf Note)
        Ui.OnShown(Of RenombrarPerfil)(AddressOf Note)
        For i = 0 To 3
            admin.PrincipalComboBox.SelectedIndex = i
            admin.AcceptButton.PerformClick()
        Next
        Same("Arbol recursosCompartidosArbol IExplorer RenombrarPerfil", String.Join(" ", opened), "areas opened")
    End Sub

    ' A blank line in Conf\Conf.txt is passed over, and the lines after it are still read.
    Public Sub AdminToolReadsConfPastABlankLine()
        Dim conf = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Conf", "Conf.txt")
        Dim text = File.ReadAllBytes(conf), server = WindowsApplication1.Settings.ldapServerName
        Try
            File.WriteAllBytes(conf, New Byte() {13, 10}.Concat(text).ToArray())
            WindowsApplication1.Settings.ldapServerName = ""
            WindowsApplication1.My.MyProject.Forms.AdminTool.Show()
            Same("localhost", WindowsApplication1.Settings.ldapServerName, "server")
        Finally
            ' A reader left open is closed by its finalizer before the file is put back.
            GC.Collect() : GC.WaitForPendingFinalizers()
            File.WriteAllBytes(conf, text)
            WindowsApplication1.Settings.ldapServerName = server
        End Try
    End Sub

    Private ReadOnly opened As New List(Of String)

    Private Sub Note(f As Form)
        opened.Add(f.Name)
        f.Close()
    End Sub

End Class
