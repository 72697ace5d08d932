Imports Microsoft.Win32

Public Class ComputersTests

    ''' <summary>
    ''' The trailing backslash lets a profile name be appended directly to form that profile's
    ''' folder path.
    ''' </summary>
    Private Const ProfilesPath As String = "\\PC01\C$\Documents and Settings\"

    ' IExplorer reads a computer's proxy settings and saves them back.
    Public Sub ProxySettingsAreReadAndSaved()
        ' Seeds the current user's Internet Settings; the text expected from the form below is
        ' derived from these three values.
        Using k = Registry.CurrentUser.CreateSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Internet Settings")
            k.SetValue("ProxyEnable", 1, RegistryValueKind.DWord)
            k.SetValue("ProxyServer", "proxy.corp.example:3128")
            k.SetValue("ProxyOverride", "*.corp.example;<local>")
        End Using
        Dim shown As String = ""
        Ui.OnShown(Of IExplorer)(Sub(f)
                                      f.ComputerTextBox.Text = "PC01"
                                      f.SearchButton.PerformClick()
                                      ' Expected split: ProxyServer proxy.corp.example:3128 shows
                                      ' as proxy.corp.example and 3128, and ProxyOverride
                                      ' *.corp.example;<local> shows without its <local> entry.
                                      shown = f.EnabledRadioButton.Checked & " " & f.ProxyTextBox.Text & " " & f.PortTextBox.Text & " " & f.ExceptionsTextBox.Text
                                      f.DisabledRadioButton.Checked = True
                                      f.ProxyTextBox.Text = "proxy2.corp.example"
                                      f.PortTextBox.Text = "8080"
                                      f.AcceptButton.PerformClick()
                                      f.Close()
                                  End Sub)
        ' The handler must be registered before Ui.Open, and shown is only filled once it has run,
        ' so every check follows Open.
        Ui.Open(2)
        Same("True proxy.corp.example 3128 *.corp.example", shown, "settings shown")
        ' Saving is checked after the form is gone: Disabled writes ProxyEnable 0, host and port
        ' are joined back as proxy2.corp.example:8080, and the hidden <local> is back in
        ' ProxyOverride.
        Using k = Registry.CurrentUser.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Internet Settings")
            Same(0, k.GetValue("ProxyEnable"), "ProxyEnable")
            Same("proxy2.corp.example:8080", k.GetValue("ProxyServer"), "ProxyServer")
            Same("*.corp.example;<local>", k.GetValue("ProxyOverride"), "ProxyOverride")
        End Using
    End Sub

    ' A second computer's settings are shown as its own: no port kept from the first, and a
    ' "<local>" inside the exception list taken out whole.
    Public Sub ProxySettingsOfASecondLoadAreItsOwn()
        Using k = Registry.CurrentUser.CreateSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Internet Settings")
            k.SetValue("ProxyServer", "proxy.corp.example:3128")
        End Using
        Dim shown As String = ""
        Ui.OnShown(Of IExplorer)(Sub(f)
                                      f.ComputerTextBox.Text = "PC01"
                                      f.SearchButton.PerformClick()
                                      ' The key is rewritten between the two searches, so the FS01
                                      ' search has to read it again; a ProxyServer with no colon
                                      ' must leave the port empty instead of keeping 3128 from
                                      ' PC01.
                                      Using k = Registry.CurrentUser.CreateSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Internet Settings")
                                          k.SetValue("ProxyServer", "proxy2.corp.example")
                                          k.SetValue("ProxyOverride", "*.corp.example;<local>;10.*")
                                      End Using
                                      f.ComputerTextBox.Text = "FS01"
                                      f.SearchButton.PerformClick()
                                      shown = f.ProxyTextBox.Text & "|" & f.PortTextBox.Text & "|" & f.ExceptionsTextBox.Text
                                      f.Close()
                                  End Sub)
        Ui.Open(2)
        ' Removing <local> from *.corp.example;<local>;10.* together with one of its separators
        ' gives *.corp.example;10.*, with no doubled or trailing semicolon.
        Same("proxy2.corp.example||*.corp.example;10.*", shown, "second load shown")
    End Sub

    ' RenombrarPerfil renames the profile folder; a missing profile is refused.
    Public Sub ProfileFolderIsRenamed()
        ' Creates the only profile folder, which the second accept renames.
        IO.Directory.CreateDirectory(ProfilesPath & "perfiltest")
        Ui.OnShown(Of RenombrarPerfil)(Sub(f)
                                            f.EquipoTextBox.Text = "PC01"
                                            f.PerfilTextBox.Text = "noexiste"
                                            f.NuevoNombreTextBox.Text = "perfiltest2"
                                            ' The first accept names a profile with no folder and
                                            ' must be refused with a message, leaving the form
                                            ' open for the second try with perfiltest.
                                            f.AcceptButton.PerformClick()
                                            f.PerfilTextBox.Text = "perfiltest"
                                            f.AcceptButton.PerformClick()
                                        End Sub)
        Try
            Ui.Open(3)
            Holds(Ui.Messages(0).Contains("No existe el perfil noexiste"), "missing profile refused: " & Ui.Messages(0))
            Holds(IO.Directory.Exists(ProfilesPath & "perfiltest2") And Not IO.Directory.Exists(ProfilesPath & "perfiltest"), "folder renamed")
        Finally
            ' Removes the renamed folder and its contents even when a check above throws.
            IO.Directory.Delete(ProfilesPath & "perfiltest2", True)
        End Try
    End Sub

End Class
