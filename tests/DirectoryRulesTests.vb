' Rules of the directory that the jobs rest on, through the program's classes.
Public Class DirectoryRulesTests

    Private Const Root As String = "DC=corp,DC=example"
    Private Const Empresa As String = "OU=Empresa," & Root
    Private Const Luis As String = "CN=Luis Martin," & Empresa

    ' Each test starts as the program does: AdminTool_Load reads Conf\Conf.txt into Settings.
    Public Sub New()
        WindowsApplication1.My.MyProject.Forms.AdminTool.Show()
    End Sub

    ' Filter characters in a name are escaped by the program and matched literally by the directory.
    Public Sub NamesWithFilterCharactersMatchOnlyThemselves()
        groupClass.CreateGroup("Ventas (2)", "Global", "Security", Empresa)
        Same("Ventas (2)", Joined(GenericClass.HavePart("Ventas (", "group")), "prefix with a parenthesis")
        Same("", Joined(GenericClass.HavePart("Ventas*", "group")), "a typed * is no wildcard")
        Same("Ventas|Ventas (2)", Joined(GenericClass.HavePart("Ventas", "group")), "plain prefix")
        Same("Ventas (2)", groupClass.GetGrouplogonN("CN=Ventas (2)," & Empresa), "found by its DN")
    End Sub

    ' Integer8 values come as large integers (a low part with its top bit set too): the program reads them as
    ' numbers and accountExpires as a date, whatever the machine's culture; pwdLastSet 0 is the "must change"
    ' flag, -1 lifts it.
    Public Sub LargeIntegersBecomeNumbersDatesAndFlags()
        Same(134431488000000000L, UserClass.GetUserPropertyInt("lmartin", "accountExpires"), "accountExpires")
        Same(Date.FromFileTimeUtc(134431488000000000L).AddHours(-2), UserClass.GetExpirationTime("lmartin"), "expiry date")
        Holds(UserClass.GetExpirationTime("agarcia") < Date.Today, "never expires reads as a past date")
        UserClass.SetExpirationTime("lmartin", #3/15/2027 10:00:00 AM#)
        Same(#3/15/2027 10:00:00 PM#, UserClass.GetExpirationTime("lmartin"), "expiry set (read back 2 hours before the next day)")
        UserClass.SetUserPropertyInt("lmartin", "pwdLastSet", 0)
        Same(0L, UserClass.GetUserPropertyInt("lmartin", "pwdLastSet"), "must change at next logon")
        UserClass.SetUserPropertyInt("lmartin", "pwdLastSet", -1)
        Holds(Math.Abs((Date.FromFileTimeUtc(UserClass.GetUserPropertyInt("lmartin", "pwdLastSet")) - Date.UtcNow).TotalMinutes) < 5, "-1 sets the current time")
    End Sub

    ' A user's groups: the primary group (found by its SID) first, then the groups whose member holds the user.
    Public Sub UserGroupsFollowGroupMembership()
        Same("Domain Users|Soporte", Groups("cdiaz"), "seed")
        ' As UserProperties' Member Of tab adds and removes a group.
        groupClass.SetGroupPropertyInsert("Ventas", "member", GenericClass.GetDN("cdiaz"), groupClass.GetGroupMembers("Ventas").Count)
        Same("Domain Users|Soporte|Ventas", Groups("cdiaz"), "after adding")
        Holds(groupClass.GetGroupMembers("Ventas").Contains("cdiaz"), "memberOf lists the group")
        groupClass.RemoveUserMemberOfGroup("cdiaz", "Ventas")
        Same("Domain Users|Soporte", Groups("cdiaz"), "after removing")
        Holds(Not groupClass.GetGroupMembers("Ventas").Contains("cdiaz"), "memberOf no longer lists it")
    End Sub

    ' An ACE added with MailClass's *UserNT functions is read back by its readers and removed.
    Public Sub AceAddedThroughMailClassIsReadBackAndRemoved()
        MailClass.AddAceToDaclUserNT("cdiaz", Luis, "Escritura de información  personal", "Allow")
        Same("True False False False", Flags("cdiaz", Luis, "Escritura de información  personal"), "allowed")
        Holds(MailClass.GetDaclNamesNT("lmartin").Contains("cdiaz"), "trustee listed")
        MailClass.RemoveAceFromDaclUserNT("cdiaz", Luis, "Escritura de información  personal", "Allow")
        Same("False False False False", Flags("cdiaz", Luis, "Escritura de información  personal"), "removed")
        Holds(Not MailClass.GetDaclNamesNT("lmartin").Contains("cdiaz"), "trustee gone")
    End Sub

    ' From AdminTool with a wrong server name, Arbol's first directory call fails as an unreachable server
    ' does; AdminTool logs the error and ends the program (End), so the run goes on in a child process.
    Public Sub WrongServerEndsTheProgramFromArbol()
        If Environment.GetEnvironmentVariable("RULES_CHILD") = "1" Then
            WindowsApplication1.Settings.ldapServerName = "dc99"
            Ui.OnShown(Of Arbol)(Sub(a) a.Close())
            Ui.Open(0)
            Return
        End If
        Dim logFile = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Log")
        Dim before = If(File.Exists(logFile), File.ReadAllText(logFile).Length, 0)
        Dim child As New ProcessStartInfo(Process.GetCurrentProcess().MainModule.FileName, """" & GetType(DirectoryRulesTests).Assembly.Location & """ WrongServerEndsTheProgramFromArbol") With
            {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
        child.EnvironmentVariables("RULES_CHILD") = "1"
        Using p = Process.Start(child)
            Dim output = p.StandardOutput.ReadToEndAsync(), errors = p.StandardError.ReadToEndAsync()
            If Not p.WaitForExit(120000) Then p.Kill()
            Holds(Not output.Result.Contains(" passed, "), "the program ended")
            Holds((output.Result & errors.Result).Contains("COMException (0x8007203A): The server is not operational."), "unreachable server")
        End Using
        Holds(File.ReadAllText(logFile).Substring(before).Contains("Error  – ‘"), "error logged")
    End Sub

    Private Shared Function Joined(items As IEnumerable(Of String)) As String
        Return String.Join("|", items.OrderBy(Function(s) s, StringComparer.Ordinal))
    End Function

    ' The primary group stays first; the others are sorted.
    Private Shared Function Groups(user As String) As String
        Dim all = UserClass.GetUserGroups(user)
        Return all(0) & "|" & Joined(all.Skip(1))
    End Function

    Private Shared Function Flags(user As String, dn As String, permission As String) As String
        Return String.Join(" ", MailClass.GetAcePermissionUserNT(user, dn, permission))
    End Function

End Class
