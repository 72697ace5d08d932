' Fills a group-properties dialog with directory data when the form loads. The General, Members,
' Member Of, Exchange (general, e-mail addresses, advanced features), Managed By, Object and
' Security panels are each filled from property lookups on the group named by Grupo. Most reads
' sit in their own Try, so one failed lookup leaves its controls at their designer values while
' the rest still load. Each Catch shows a message box, appends a line to logTemp and makes its own
' section's panel the visible one. The accumulated text is written to a log at the end, and the
' primera flag stays True for the whole load.
Imports Microsoft.VisualBasic.FileIO
Imports System.DirectoryServices
Imports System.DirectoryServices.ActiveDirectory
Imports System.Management
Imports System.IO
Imports System.Data.OleDb
Imports System.Security.Permissions
Imports System.Windows
Imports System.Security.Principal
Imports System.Security.AccessControl

Partial Public Class PropiedadesGrupo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs as the form's Load handler, top to bottom, with no early exit. The order matters in two
    ''' places. The Security section needs UsersGroupsListView filled and sorted before it reads
    ''' rights for its first row. The log write and the final button states come last, so they
    ''' follow every section's outcome. An exception from a call outside any Try (GetDN, the
    ''' systemFlags read, the list setup) is not handled here.
    ''' </summary>
    Private Sub PropiedadesGrupo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' logTemp starts as Nothing, and VB's & treats Nothing as an empty string. Each error is
        ' appended after vbNewLine, so the first logged error begins with a newline and every
        ' later one sits on its own line.
        Dim logTemp As String
        Dim GDN As String
        ' GDN is computed once, before any Try, and is used only in the Security section: it is
        ' the object argument to GetAcePermissionNT and appears in that section's error text.
        GDN = GenericClass.GetDN(Grupo)
        ' Starting layout: only General is visible and docked to Fill. Every Catch below repeats
        ' this pattern with its own section's panel. The panel on screen when loading ends
        ' therefore belongs to the last section that failed, or is General if none did.
        GeneralPanel.Visible = True
        GeneralPanel.Dock = DockStyle.Fill
        MembersPanel.Visible = False
        MemberOfPanel.Visible = False
        ExchGeneralPanel.Visible = False
        EchMailPanel.Visible = False
        ExchAdvFeaturesPanel.Visible = False
        ManagedByPanel.Visible = False
        ObjectPanel.Visible = False
        SecurityPanel.Visible = False
        ' Setting Checked, Text or SelectedIndex below raises those controls' change events
        ' synchronously, so any handler fired during this load sees primera as True. It is reset
        ' to False only after every section and the log write.
        primera = True

        ' loge decides whether logTemp is written out at the end. Most Catches set it. The
        ' Exchange General reads (alias, display name, size limit, authenticated-only, sender
        ' lists) and the outer legacyExchangeDN Catch append to logTemp without setting it, so
        ' their lines reach the log only when some other section also set loge.
        Dim loge As Boolean
        loge = False

        ' systemFlags is compared as a string against one exact value. Only a group whose flags
        ' equal it gets the Member Of add and remove buttons disabled and a read-only name box.
        ' This read is outside any Try.
        If (groupClass.GetGroupProperty(Grupo, "systemFlags") = "-1946157056") Then
            AddMemberOfButton.Enabled = False
            RemoveMemberOfButton.Enabled = False

            NameTextBox.ReadOnly = True
        End If

        ' Carga las propiedades del grupo
        'Pestaña General
        NameLabel.Text = Grupo

        ' The title label above and this box both show Grupo exactly as the form received it.
        ' Nothing is read back from the directory for the name.
        NameTextBox.Text = Grupo
        Try
            ' Each General read has its own Try, so a failed description still lets mail and group
            ' type load. The Catch keeps General as the visible panel because the failed field
            ' lives there.
            DescriptionTextBox.Text = groupClass.GetGroupProperty(Grupo, "description")
        Catch ex As Exception
            MsgBox("Error al obtener la descripción del grupo " & ex.Message)

            logTemp = logTemp & vbNewLine & "Error al obtener la descripción del grupo " & Grupo & ex.Message
            loge = True
            GeneralPanel.Visible = True
            GeneralPanel.Dock = DockStyle.Fill
            MembersPanel.Visible = False
            MemberOfPanel.Visible = False
            ExchGeneralPanel.Visible = False
            EchMailPanel.Visible = False
            ExchAdvFeaturesPanel.Visible = False
            ManagedByPanel.Visible = False
            ObjectPanel.Visible = False
            SecurityPanel.Visible = False
        End Try
        Try
            ' This mail value only fills the General box. The e-mail section reads mail again on
            ' its own to decide whether to list proxy addresses.
            emailTextBox.Text = groupClass.GetGroupProperty(Grupo, "mail")
        Catch ex As Exception
            MsgBox("Error al obtener el email del grupo " & ex.Message)

            logTemp = logTemp & vbNewLine & "Error al obtener la descripción del grupo " & Grupo & ex.Message
            loge = True
            GeneralPanel.Visible = True
            GeneralPanel.Dock = DockStyle.Fill
            MembersPanel.Visible = False
            MemberOfPanel.Visible = False
            ExchGeneralPanel.Visible = False
            EchMailPanel.Visible = False
            ExchAdvFeaturesPanel.Visible = False
            ManagedByPanel.Visible = False
            ObjectPanel.Visible = False
            SecurityPanel.Visible = False
        End Try

        Try
            Dim tipogrupo As String
            ' If the conversion in the first test throws, no type or scope radio button has been
            ' touched yet, so all six keep their designer state.
            tipogrupo = groupClass.GetGroupProperty(Grupo, "groupType")

            ' tipogrupo is a String converted to a number, and a non-numeric value throws into the
            ' Catch. The sign bit (Int32.MinValue) marks a security group, and 4, 2 and 8 are the
            ' domain-local, global and universal scope bits, tested as bits because a built-in
            ' group also carries bit 1. Example: Int32.MinValue + 2 = -2147483646 is a global
            ' security group, and plain 2 is a global distribution group.
            If (CInt(tipogrupo) And Int32.MinValue) <> 0 Then
                ' Checking the current type and disabling the other shows the type as read-only.
                ' The user sees the value but cannot choose the opposite type on this form.
                SecurityRadioButton.Checked = True
                DistributionRadioButton.Enabled = False
            Else
                SecurityRadioButton.Enabled = False
                DistributionRadioButton.Checked = True
            End If

            ' Any groupType without bit 4 or 2 falls to Universal. Only the matching scope stays
            ' enabled, so the user cannot switch scope from this form.
            If (CInt(tipogrupo) And 4) <> 0 Then
                DomLocalRadioButton.Checked = True
                DomGlobalRadioButton.Enabled = False
                DomUniversalRadioButton.Enabled = False
            ElseIf (CInt(tipogrupo) And 2) <> 0 Then
                DomLocalRadioButton.Enabled = False
                DomGlobalRadioButton.Checked = True
                DomUniversalRadioButton.Enabled = False
            Else
                DomLocalRadioButton.Enabled = False
                DomGlobalRadioButton.Enabled = False
                DomUniversalRadioButton.Checked = True
            End If

        Catch ex As Exception
            MsgBox("Error al obtener el tipo y dominio del grupo " & ex.Message)

            logTemp = logTemp & vbNewLine & "Error al obtener la descripción del grupo " & Grupo & ex.Message
            loge = True
            GeneralPanel.Visible = True
            GeneralPanel.Dock = DockStyle.Fill
            MembersPanel.Visible = False
            MemberOfPanel.Visible = False
            ExchGeneralPanel.Visible = False
            EchMailPanel.Visible = False
            ExchAdvFeaturesPanel.Visible = False
            ManagedByPanel.Visible = False
            ObjectPanel.Visible = False
            SecurityPanel.Visible = False
        End Try

        'Pestaña Miembros
        MembersListView.ShowItemToolTips = True
        ' The member columns are rebuilt on each load: login name, then canonical path. Each row
        ' therefore needs two strings, in that order.
        MembersListView.View = View.Details
        MembersListView.Columns.Clear()
        MembersListView.Columns.Add("Nombre", 150, HorizontalAlignment.Left)
        MembersListView.Columns.Add("Dirección", 250, HorizontalAlignment.Center)
        MembersListView.Items.Clear()

        Try
            ' member is read as a raw object because its shape varies. When it is Nothing, nothing
            ' is listed. A String is treated as one member's distinguished name, and anything else
            ' as an array of them; the two branches below handle those cases separately.
            If groupClass.GetGroupPropertyObject(Grupo, "member") IsNot Nothing Then
                If groupClass.GetGroupPropertyObject(Grupo, "member").GetType IsNot GetType(String) Then
                    Dim Members() As Object
                    ' The Object-to-Object() assignment relies on late binding. Each element's
                    ' ToString is taken as one member's distinguished name.
                    Members = groupClass.GetGroupPropertyObject(Grupo, "member")
                    Dim rdn() As String
                    Dim nom As String
                    For i = 0 To Members.Count - 1
                        ' rdn and nom take the value of the first comma-separated part. Example:
                        ' "CN=Ana Ruiz,OU=Ventas,DC=dom" splits to "CN=Ana Ruiz" first, and
                        ' Substring(3) drops the first three characters to give "Ana Ruiz". A
                        ' first part shorter than three characters makes Substring throw into this
                        ' member's Catch.
                        rdn = Members(i).ToString.Split(",")
                        nom = rdn(0).Substring(3)
                        Try
                            Dim user As String
                            ' Each member is resolved by trying three kinds in order: user, then
                            ' group, then computer. The string "No hay Datos" is the not-found
                            ' result that moves on to the next kind. The computer lookup is the
                            ' last resort, so its result is used without that check.
                            user = UserClass.GetUserlogonN(Members(i).ToString)
                            If user <> "No hay Datos" Then
                                ' ItemsArray(3) declares four slots, 0 to 3. Only the first two
                                ' are filled, matching the two columns; the rest stay Nothing.
                                Dim ItemsArray(3) As String
                                ItemsArray(0) = user
                                Try
                                    ' The canonical name is looked up by the login name just
                                    ' found, not by the DN, so the user lookup must succeed first.
                                    ' The row is added only if this read succeeds. Otherwise the
                                    ' member is skipped and the Members panel is brought forward.
                                    ItemsArray(1) = UserClass.GetUserPropertyRefresh(user, "canonicalName")
                                    Dim Member As New ListViewItem(ItemsArray)
                                    MembersListView.Items.Add(Member)
                                Catch ex As Exception
                                    MsgBox("Error al obtener el nombre canónico de los miembros del grupo que son usuarios " & ex.Message)

                                    logTemp = logTemp & vbNewLine & "Error al obtener el nombre canónico de los miembros del grupo que son usuarios " & Grupo & ex.Message
                                    loge = True
                                    ' Failures inside the loop are caught per member, so one
                                    ' unreadable member does not stop the others from being
                                    ' listed. Each failure still raises its own message box, so a
                                    ' group with many bad members shows one box per member.
                                    GeneralPanel.Visible = False
                                    MembersPanel.Dock = DockStyle.Fill
                                    MembersPanel.Visible = True
                                    MemberOfPanel.Visible = False
                                    ExchGeneralPanel.Visible = False
                                    EchMailPanel.Visible = False
                                    ExchAdvFeaturesPanel.Visible = False
                                    ManagedByPanel.Visible = False
                                    ObjectPanel.Visible = False
                                    SecurityPanel.Visible = False
                                End Try
                            Else
                                ' Reached only when the user lookup gave the not-found string. The
                                ' group lookup uses the same DN and the same sentinel rule.
                                user = groupClass.GetGrouplogonN(Members(i).ToString)
                                If user <> "No hay Datos" Then
                                    Dim ItemsArray(3) As String
                                    ItemsArray(0) = user
                                    Try
                                        ' For a nested group, the canonical name comes from the
                                        ' group-side Refresh lookup, keyed by the group's login
                                        ' name rather than its DN.
                                        ItemsArray(1) = groupClass.GetGroupPropertyRefresh(user, "canonicalName")
                                        Dim Member As New ListViewItem(ItemsArray)
                                        MembersListView.Items.Add(Member)
                                    Catch ex As Exception
                                        MsgBox("Error al obtener el nombre canónico de los miembros del grupo que son grupos " & ex.Message)

                                        logTemp = logTemp & vbNewLine & "Error al obtener el nombre canónico de los miembros del grupo que son grupos " & Grupo & ex.Message
                                        loge = True
                                        GeneralPanel.Visible = False
                                        MembersPanel.Dock = DockStyle.Fill
                                        MembersPanel.Visible = True
                                        MemberOfPanel.Visible = False
                                        ExchGeneralPanel.Visible = False
                                        EchMailPanel.Visible = False
                                        ExchAdvFeaturesPanel.Visible = False
                                        ManagedByPanel.Visible = False
                                        ObjectPanel.Visible = False
                                        SecurityPanel.Visible = False
                                    End Try
                                Else
                                    ' Reached when neither the user nor the group lookup found the
                                    ' DN. Whatever the computer lookup returns is listed, with no
                                    ' not-found check.
                                    user = GenericClass.GetComputerlogonN(Members(i).ToString)
                                    Dim ItemsArray(3) As String
                                    ItemsArray(0) = user
                                    Try
                                        ItemsArray(1) = GenericClass.GetComputerPropertyRefresh(user, "canonicalName")
                                        Dim Member As New ListViewItem(ItemsArray)
                                        MembersListView.Items.Add(Member)
                                    Catch ex As Exception
                                        MsgBox("Error al obtener el nombre canónico de los miembros del grupo que son equipos " & ex.Message)

                                        logTemp = logTemp & vbNewLine & "Error al obtener el nombre canónico de los miembros del grupo que son equipos " & Grupo & ex.Message
                                        loge = True
                                        GeneralPanel.Visible = False
                                        MembersPanel.Dock = DockStyle.Fill
                                        MembersPanel.Visible = True
                                        MemberOfPanel.Visible = False
                                        ExchGeneralPanel.Visible = False
                                        EchMailPanel.Visible = False
                                        ExchAdvFeaturesPanel.Visible = False
                                        ManagedByPanel.Visible = False
                                        ObjectPanel.Visible = False
                                        SecurityPanel.Visible = False
                                    End Try
                                End If
                            End If

                        Catch ex As Exception
                            ' This per-member Catch takes exceptions from the three kind lookups
                            ' and from the Substring above. The loop then goes on with the next
                            ' member.
                            MsgBox("Error al obtener el nombre de login y canónico de los miembros del grupo " & ex.Message)

                            logTemp = logTemp & vbNewLine & "Error al obtener el nombre de login y canónico de los miembros del grupo " & Grupo & ex.Message
                            loge = True
                            GeneralPanel.Visible = False
                            MembersPanel.Dock = DockStyle.Fill
                            MembersPanel.Visible = True
                            MemberOfPanel.Visible = False
                            ExchGeneralPanel.Visible = False
                            EchMailPanel.Visible = False
                            ExchAdvFeaturesPanel.Visible = False
                            ManagedByPanel.Visible = False
                            ObjectPanel.Visible = False
                            SecurityPanel.Visible = False
                        End Try
                    Next
                Else
                    ' Single-member case: the String is the one DN. Unlike the loop, the user path
                    ' here has no Try of its own. A failure in its canonical-name read falls to
                    ' the outer Catch for the whole Members section, after which the Member Of
                    ' section still runs.
                    Dim user As String
                    Dim rdn() As String
                    Dim nom As String
                    rdn = groupClass.GetGroupPropertyObject(Grupo, "member").ToString.Split(",")
                    nom = rdn(0).Substring(3)
                    user = UserClass.GetUserlogonN(groupClass.GetGroupPropertyObject(Grupo, "member").ToString)
                    If user <> "No hay Datos" Then
                        Dim ItemsArray(3) As String
                        ItemsArray(0) = user
                        ItemsArray(1) = UserClass.GetUserPropertyRefresh(user, "canonicalName")
                        Dim Member As New ListViewItem(ItemsArray)
                        MembersListView.Items.Add(Member)
                    Else
                        Try
                            ' If this lookup throws, user still holds the not-found string from
                            ' the user lookup. The code then goes on to the computer path.
                            user = groupClass.GetGrouplogonN(groupClass.GetGroupPropertyObject(Grupo, "member").ToString)
                        Catch ex As Exception
                            MsgBox("Error al obtener el nombre de login de los miembros del grupo que son usuarios " & ex.Message)

                            logTemp = logTemp & vbNewLine & "Error al obtener el nombre de login de los miembros del grupo que son usuarios " & Grupo & ex.Message
                            loge = True
                            GeneralPanel.Visible = False
                            MembersPanel.Dock = DockStyle.Fill
                            MembersPanel.Visible = True
                            MemberOfPanel.Visible = False
                            ExchGeneralPanel.Visible = False
                            EchMailPanel.Visible = False
                            ExchAdvFeaturesPanel.Visible = False
                            ManagedByPanel.Visible = False
                            ObjectPanel.Visible = False
                            SecurityPanel.Visible = False
                        End Try
                        If user <> "No hay Datos" Then
                            Dim ItemsArray(3) As String
                            ItemsArray(0) = user
                            Try
                                ' The row is added after this Try, not inside it. When the
                                ' canonical-name read fails, the group member is still listed,
                                ' with an empty second column.
                                ItemsArray(1) = groupClass.GetGroupPropertyRefresh(user, "canonicalName")
                            Catch ex As Exception
                                MsgBox("Error al obtener el nombre canónico de los miembros que son grupos del usuarios " & ex.Message)

                                logTemp = logTemp & vbNewLine & "Error al obtener el nombre canónico de los miembros que son grupos del usuarios " & Grupo & ex.Message
                                loge = True
                                GeneralPanel.Visible = False
                                MembersPanel.Dock = DockStyle.Fill
                                MembersPanel.Visible = True
                                MemberOfPanel.Visible = False
                                ExchGeneralPanel.Visible = False
                                EchMailPanel.Visible = False
                                ExchAdvFeaturesPanel.Visible = False
                                ManagedByPanel.Visible = False
                                ObjectPanel.Visible = False
                                SecurityPanel.Visible = False
                            End Try
                            Dim member As New ListViewItem(ItemsArray)
                            MembersListView.Items.Add(member)
                        Else
                            Try
                                ' If this lookup throws, user still holds the not-found string,
                                ' and the canonical-name read below is made with that value.
                                user = GenericClass.GetComputerlogonN(groupClass.GetGroupPropertyObject(Grupo, "member").ToString)
                            Catch ex As Exception
                                MsgBox("Error al obtener el nombre de login de los miembros del grupo que son equipos " & ex.Message)

                                logTemp = logTemp & vbNewLine & "Error al obtener el nombre de login de los miembros del grupo que son equipos " & Grupo & ex.Message
                                loge = True
                                GeneralPanel.Visible = False
                                MembersPanel.Dock = DockStyle.Fill
                                MembersPanel.Visible = True
                                MemberOfPanel.Visible = False
                                ExchGeneralPanel.Visible = False
                                EchMailPanel.Visible = False
                                ExchAdvFeaturesPanel.Visible = False
                                ManagedByPanel.Visible = False
                                ObjectPanel.Visible = False
                                SecurityPanel.Visible = False
                            End Try
                            Dim ItemsArray(3) As String
                            ItemsArray(0) = user
                            Try
                                ItemsArray(1) = GenericClass.GetComputerPropertyRefresh(user, "canonicalName")
                                Dim member As New ListViewItem(ItemsArray)
                                MembersListView.Items.Add(member)
                            Catch ex As Exception
                                MsgBox("Error al obtener el nombre canónico de los miembros del grupo que son equipos " & ex.Message)

                                logTemp = logTemp & vbNewLine & "Error al obtener el nombre canónico de los miembros del grupo que son equipos " & Grupo & ex.Message
                                loge = True
                                GeneralPanel.Visible = False
                                MembersPanel.Dock = DockStyle.Fill
                                MembersPanel.Visible = True
                                MemberOfPanel.Visible = False
                                ExchGeneralPanel.Visible = False
                                EchMailPanel.Visible = False
                                ExchAdvFeaturesPanel.Visible = False
                                ManagedByPanel.Visible = False
                                ObjectPanel.Visible = False
                                SecurityPanel.Visible = False
                            End Try

                        End If

                    End If
                End If
            End If
        Catch ex As Exception
            ' Catches anything not handled deeper: the member read itself, the type test, and the
            ' single-member user path. Rows already added stay in the list.
            MsgBox("Error al obtener los miembros del grupo " & ex.Message)

            logTemp = logTemp & vbNewLine & "Error al obtener los miembros del grupo " & Grupo & ex.Message
            loge = True
            GeneralPanel.Visible = False
            MembersPanel.Dock = DockStyle.Fill
            MembersPanel.Visible = True
            MemberOfPanel.Visible = False
            ExchGeneralPanel.Visible = False
            EchMailPanel.Visible = False
            ExchAdvFeaturesPanel.Visible = False
            ManagedByPanel.Visible = False
            ObjectPanel.Visible = False
            SecurityPanel.Visible = False
        End Try
        'Pestaña Miembro de
        Dim miembro As New ListViewItem
        ' ListView.Clear removes the columns as well as the items, which is why both columns are
        ' added again right after it.
        GroupsListView.ShowItemToolTips = True
        GroupsListView.View = View.Details
        GroupsListView.Clear()
        GroupsListView.Columns.Add("Name", 150)
        GroupsListView.Columns.Add("Active Directory Folder", 250)
        GroupsListView.Items.Clear()

        Try
            ' Each string in the returned list is used both as the row's name and as the key
            ' passed to getGroupadress for the folder column.
            Dim confgroups As List(Of String) = groupClass.GetGroupGroups(Grupo)
            Dim adress As String
            ' An empty list leaves the view with its two headers and no rows.
            If confgroups.Count > 0 Then
                For j As Integer = 0 To confgroups.Count - 1
                    Dim item(1) As String
                    item(0) = confgroups(j)

                    adress = groupClass.getGroupadress(confgroups(j))
                    ' The folder column is the group's address with "/name" removed. Example:
                    ' "dom/OU/G" for group "G" becomes "dom/OU". Only the trailing occurrence is
                    ' removed.
                    item(1) = If(adress.EndsWith("/" & confgroups(j), StringComparison.Ordinal), adress.Substring(0, adress.Length - confgroups(j).Length - 1), adress)

                    miembro = New ListViewItem(item)

                    GroupsListView.Items.Add(miembro)
                Next
            End If
        Catch ex As Exception
            ' A failure here leaves the rows added before it in place. Only the remaining parent
            ' groups are missing.
            MsgBox("Error al obtener los grupos de los que el grupo es miembro " & ex.Message)

            logTemp = logTemp & vbNewLine & "Error al obtener los grupos de los que el grupo es miembro " & ex.Message
            loge = True
            GeneralPanel.Visible = False
            MemberOfPanel.Dock = DockStyle.Fill
            MembersPanel.Visible = False
            MemberOfPanel.Visible = True
            ExchGeneralPanel.Visible = False
            EchMailPanel.Visible = False
            ExchAdvFeaturesPanel.Visible = False
            ManagedByPanel.Visible = False
            ObjectPanel.Visible = False
            SecurityPanel.Visible = False
        End Try
        'Pestaña Correo Exchange
        'Pestaña General

        Try
            Dim legacy As String
            ' legacyExchangeDN decides whether any Exchange panel is filled. A non-empty value
            ' sets tieneMAilbox and loads every Exchange section inside this block. Otherwise
            ' those controls keep their designer values, and tieneMAilbox is not assigned here.
            legacy = groupClass.GetGroupProperty(Grupo, "legacyExchangeDN")
            If legacy <> "" Then
                tieneMAilbox = True
                Try
                    ' Alias, display name, size limit and authenticated-only each have their own
                    ' Try inside the Exchange block, so one failure does not stop the others.
                    ' Their Catches bring ExchGeneralPanel forward.
                    AliasTextBox.Text = groupClass.GetGroupProperty(Grupo, "mailNickName")
                Catch ex As Exception
                    MsgBox("Error al obtener el alias del mail del grupo " & ex.Message)

                    logTemp = logTemp & vbNewLine & "Error al obtener el alias del mail del grupo " & ex.Message
                    GeneralPanel.Visible = False
                    ExchGeneralPanel.Dock = DockStyle.Fill
                    MembersPanel.Visible = False
                    MemberOfPanel.Visible = False
                    ExchGeneralPanel.Visible = True
                    EchMailPanel.Visible = False
                    ExchAdvFeaturesPanel.Visible = False
                    ManagedByPanel.Visible = False
                    ObjectPanel.Visible = False
                    SecurityPanel.Visible = False
                End Try

                Try
                    DisplayNameTextBox.Text = groupClass.GetGroupProperty(Grupo, "displayName")
                Catch ex As Exception
                    MsgBox("Error al obtener el nombre Display del grupo " & ex.Message)

                    logTemp = logTemp & vbNewLine & "Error al obtener el nombre Display del grupo " & ex.Message
                    GeneralPanel.Visible = False
                    ExchGeneralPanel.Dock = DockStyle.Fill
                    MembersPanel.Visible = False
                    MemberOfPanel.Visible = False
                    ExchGeneralPanel.Visible = True
                    EchMailPanel.Visible = False
                    ExchAdvFeaturesPanel.Visible = False
                    ManagedByPanel.Visible = False
                    ObjectPanel.Visible = False
                    SecurityPanel.Visible = False
                End Try

                Try
                    Dim limite As Integer
                    ' A delivContLength of 0 selects the default-size option and disables the KB
                    ' box. Any other value, for example 10240, selects the custom option, enables
                    ' the box and shows "10240". The number is shown as stored, with no unit
                    ' conversion.
                    limite = groupClass.GetGroupPropertyInteger(Grupo, "delivContLength")
                    If limite = 0 Then
                        ReciveDefaultRadioButton.Checked = True
                        ReciveKBTextBox.Enabled = False
                    Else
                        ReciveKBRadioButton.Checked = True
                        ReciveKBTextBox.Enabled = True
                        ReciveKBTextBox.Text = limite.ToString
                    End If
                Catch ex As Exception
                    MsgBox("Error al obtener el límite de peso del mensaje que puede recibir el grupo " & ex.Message)

                    logTemp = logTemp & vbNewLine & "Error al obtener el límite de peso del mensaje que puede recibir el grupo " & ex.Message
                    GeneralPanel.Visible = False
                    ExchGeneralPanel.Dock = DockStyle.Fill
                    MembersPanel.Visible = False
                    MemberOfPanel.Visible = False
                    ExchGeneralPanel.Visible = True
                    EchMailPanel.Visible = False
                    ExchAdvFeaturesPanel.Visible = False
                    ManagedByPanel.Visible = False
                    ObjectPanel.Visible = False
                    SecurityPanel.Visible = False
                End Try

                Try
                    AuthentifiedOnlyCheckBox.Checked = groupClass.GetGroupPropertyBool(Grupo, "msExchRequireAuthToSendTo")
                Catch ex As Exception
                    MsgBox("Error al obtener el dato que establece que solo puede recibir mensajes de usuarios autenticados el grupo " & ex.Message)

                    logTemp = logTemp & vbNewLine & "Error al obtener el dato que establece que solo puede recibir mensajes de usuarios autenticados el grupo " & ex.Message
                    GeneralPanel.Visible = False
                    ExchGeneralPanel.Dock = DockStyle.Fill
                    MembersPanel.Visible = False
                    MemberOfPanel.Visible = False
                    ExchGeneralPanel.Visible = True
                    EchMailPanel.Visible = False
                    ExchAdvFeaturesPanel.Visible = False
                    ManagedByPanel.Visible = False
                    ObjectPanel.Visible = False
                    SecurityPanel.Visible = False
                End Try
                '------------------------------------------------------------------
                UsersListView.ShowItemToolTips = True
                ' Clear drops any previous column and rows. The single Name column then holds
                ' either the accepted or the rejected senders, depending on which attribute is
                ' set.
                UsersListView.View = View.Details
                UsersListView.Clear()
                UsersListView.Columns.Add("Name", 150)

                Try
                    ' Sender restrictions come from two attributes. If neither is set, everyone
                    ' may send and both buttons are disabled. If authOrig is set, its entries are
                    ' listed under only-from, and it takes precedence even when unauthOrig is also
                    ' set. If only unauthOrig is set, its entries are listed under except-from.
                    ' Whenever a list is shown, Remove starts disabled and Add enabled. Both
                    ' operands of And are evaluated, so both attributes are always read.
                    If groupClass.GetGroupPropertyObject(Grupo, "authOrig") Is Nothing And groupClass.GetGroupPropertyObject(Grupo, "unauthOrig") Is Nothing Then
                        FromEveryoneRadioButton.Checked = True
                        AddExGenButton.Enabled = False
                        RemoveExGenButton.Enabled = False
                    ElseIf groupClass.GetGroupPropertyObject(Grupo, "authOrig") IsNot Nothing Then
                        ' A single-valued result comes back as a String and a multi-valued one as
                        ' an array, hence the type test. Both paths pass each entry through
                        ' GenericClass.GetlogonN and use the result as the row text.
                        If groupClass.GetGroupPropertyObject(Grupo, "authOrig").GetType Is GetType(String) Then
                            TempNode = New ListViewItem(GenericClass.GetlogonN(groupClass.GetGroupPropertyObject(Grupo, "authOrig").ToString))
                            UsersListView.Items.Add(TempNode)
                            ExceptfromRadioButton.Checked = False
                            OnlyFromRadioButton.Checked = True
                            AddExGenButton.Enabled = True
                            RemoveExGenButton.Enabled = False
                        Else
                            ' The Nothing check guards only this array path. If the array is
                            ' Nothing, no rows are added and no radio button or button state is
                            ' changed.
                            Dim UsuariosPermitidos() As Object = groupClass.GetGroupPropertyObject(Grupo, "authOrig")
                            If Not (UsuariosPermitidos) Is Nothing Then
                                For UsuarioPermitido As Integer = 0 To UsuariosPermitidos.Length - 1
                                    TempNode = New ListViewItem(GenericClass.GetlogonN(UsuariosPermitidos(UsuarioPermitido)))
                                    UsersListView.Items.Add(TempNode)
                                Next
                                OnlyFromRadioButton.Checked = True
                                AddExGenButton.Enabled = True
                                RemoveExGenButton.Enabled = False
                            End If
                        End If
                    ElseIf groupClass.GetGroupPropertyObject(Grupo, "unauthOrig") IsNot Nothing Then
                        If groupClass.GetGroupPropertyObject(Grupo, "unauthOrig").GetType Is GetType(String) Then
                            TempNode = New ListViewItem(GenericClass.GetlogonN(groupClass.GetGroupPropertyObject(Grupo, "unauthOrig").ToString))
                            UsersListView.Items.Add(TempNode)
                            ExceptfromRadioButton.Checked = True
                            OnlyFromRadioButton.Checked = False
                            AddExGenButton.Enabled = True
                            RemoveExGenButton.Enabled = False
                        Else
                            ' Same listing as the authOrig array path, without the Nothing check.
                            ' Afterwards except-from is checked, Add enabled and Remove disabled.
                            Dim UsuariosNOPermitidos() As Object = groupClass.GetGroupPropertyObject(Grupo, "unauthOrig")
                            For UsuarioNOPermitido As Integer = 0 To UsuariosNOPermitidos.Length - 1
                                TempNode = New ListViewItem(GenericClass.GetlogonN(UsuariosNOPermitidos(UsuarioNOPermitido)))
                                UsersListView.Items.Add(TempNode)
                            Next
                            ExceptfromRadioButton.Checked = True
                            AddExGenButton.Enabled = True
                            RemoveExGenButton.Enabled = False
                        End If
                    End If
                Catch ex As Exception
                    MsgBox("Error al obtener los usuarios de los que puede recibir mensajes el grupo " & ex.Message)

                    logTemp = logTemp & vbNewLine & "Error al obtener los usuarios de los que puede recibir mensajes el grupo " & ex.Message
                    GeneralPanel.Visible = False
                    ExchGeneralPanel.Dock = DockStyle.Fill
                    MembersPanel.Visible = False
                    MemberOfPanel.Visible = False
                    ExchGeneralPanel.Visible = True
                    EchMailPanel.Visible = False
                    ExchAdvFeaturesPanel.Visible = False
                    ManagedByPanel.Visible = False
                    ObjectPanel.Visible = False
                    SecurityPanel.Visible = False
                End Try

                'Pestaña correo electrónio
                Try
                    ' mail is read again here only to decide whether to list addresses at all. The
                    ' address list's column and rows are reset before that test, so with an empty
                    ' mail the list keeps just its header.
                    Dim proxy() As Object = groupClass.GetGroupPropertyArray(Grupo, "proxyAddresses")
                    Dim emailtemp As String
                    emailtemp = groupClass.GetGroupProperty(Grupo, "mail")


                    emailListView.ShowItemToolTips = True
                    emailListView.View = View.Details
                    emailListView.Columns.Clear()
                    emailListView.Columns.Add("dirección", 300)
                    emailListView.Items.Clear()
                    If emailtemp <> "" Then
                        For x As Integer = 0 To proxy.Length - 1
                            ' Each proxy entry is split on ":" into a prefix and the rest.
                            ' Example: "SMTP:abc" gives "SMTP" and "abc", and "abc" is listed in
                            ' MediumTurquoise. "smtp:abc" lists "abc" in the default colour.
                            ' Entries with any other prefix are skipped.
                            Dim arrayProxy() As String = proxy(x).split(":")
                            If arrayProxy(0) = "smtp" Then
                                ' After ":" is appended, the element no longer equals "SMTP", so
                                ' the uppercase test below cannot match an entry already handled
                                ' here.
                                arrayProxy(0) = arrayProxy(0) & ":"
                                TempNode = New ListViewItem(arrayProxy)
                                emailListView.Items.Add(arrayProxy(1))
                            End If
                            If arrayProxy(0) = "SMTP" Then
                                arrayProxy(0) = arrayProxy(0) & ":"
                                TempNode = New ListViewItem(arrayProxy(1))
                                TempNode.ForeColor = Color.MediumTurquoise
                                emailListView.Items.Add(TempNode)
                            End If
                        Next
                    End If
                Catch ex As Exception
                    MsgBox("Error al obtener las direcciones de correo del grupo " & ex.Message)

                    logTemp = logTemp & vbNewLine & "Error al obtener las direcciones de correo del grupo " & ex.Message
                    loge = True
                    GeneralPanel.Visible = False
                    EchMailPanel.Dock = DockStyle.Fill
                    MembersPanel.Visible = False
                    MemberOfPanel.Visible = False
                    ExchGeneralPanel.Visible = False
                    EchMailPanel.Visible = True
                    ExchAdvFeaturesPanel.Visible = False
                    ManagedByPanel.Visible = False
                    ObjectPanel.Visible = False
                    SecurityPanel.Visible = False
                End Try

                'Pestaña Caracteristicas avanzadas

                Try
                    Dim disname As String
                    ' The printable display name goes straight into its box. A failure brings the
                    ' advanced-features panel forward.
                    SimpleDisplayNameTextBox.Text = groupClass.GetGroupProperty(Grupo, "displayNamePrintable")
                    disname = SimpleDisplayNameTextBox.Text
                Catch ex As Exception
                    MsgBox("Error al obtener el displayName del grupo " & ex.Message)

                    logTemp = logTemp & vbNewLine & "Error al obtener el displayName del grupo " & ex.Message
                    loge = True
                    GeneralPanel.Visible = False
                    ExchAdvFeaturesPanel.Dock = DockStyle.Fill
                    MembersPanel.Visible = False
                    MemberOfPanel.Visible = False
                    ExchGeneralPanel.Visible = False
                    EchMailPanel.Visible = False
                    ExchAdvFeaturesPanel.Visible = True
                    ManagedByPanel.Visible = False
                    ObjectPanel.Visible = False
                    SecurityPanel.Visible = False
                End Try

                Try
                    Dim arrayServers As List(Of String) = GenericClass.CargarServidoresGeneral()
                    ' The fixed all-servers entry is added before the server names. If
                    ' CargarServidoresGeneral throws, not even this entry is added and the combo
                    ' stays empty.
                    ServerComboBox.Items.Add("Todos los servidores del sistema")
                    If arrayServers.Count > 0 Then
                        For servers As Integer = 0 To arrayServers.Count - 1
                            ServerComboBox.Items.Add(arrayServers.Item(servers))
                        Next
                    End If
                Catch ex As Exception
                    MsgBox("Error al obtener los servidores del dominio para el grupo " & ex.Message)

                    logTemp = logTemp & vbNewLine & "Error al obtener los servidores del dominio para el grupo " & ex.Message
                    loge = True
                    GeneralPanel.Visible = False
                    ExchAdvFeaturesPanel.Dock = DockStyle.Fill
                    MembersPanel.Visible = False
                    MemberOfPanel.Visible = False
                    ExchGeneralPanel.Visible = False
                    EchMailPanel.Visible = False
                    ExchAdvFeaturesPanel.Visible = True
                    ManagedByPanel.Visible = False
                    ObjectPanel.Visible = False
                    SecurityPanel.Visible = False
                End Try
                Try
                    Dim actualserver As String
                    ' An empty msExchExpansionServerName selects index 0. Otherwise each combo
                    ' entry's text is searched for inside the stored value, and the last match
                    ' wins. Example: a stored value ending in "cn=SRV2" with entries SRV1 and SRV2
                    ' selects SRV2. No match leaves the selection as it was. If the combo is
                    ' empty, setting index 0 throws into this Catch.
                    actualserver = groupClass.GetGroupProperty(Grupo, "msExchExpansionServerName")
                    If actualserver = "" Then
                        ServerComboBox.SelectedIndex = 0
                    Else
                        For k As Integer = 0 To ServerComboBox.Items.Count - 1
                            If actualserver.Contains(ServerComboBox.Items(k)) Then
                                ServerComboBox.SelectedIndex = k
                            End If
                        Next
                    End If
                Catch ex As Exception
                    MsgBox("Error al obtener el servidor de correo actual del grupo " & ex.Message)

                    logTemp = logTemp & vbNewLine & "Error al obtener el servidor de correo actual del grupo " & ex.Message
                    loge = True
                    GeneralPanel.Visible = False
                    ExchAdvFeaturesPanel.Dock = DockStyle.Fill
                    MembersPanel.Visible = False
                    MemberOfPanel.Visible = False
                    ExchGeneralPanel.Visible = False
                    EchMailPanel.Visible = False
                    ExchAdvFeaturesPanel.Visible = True
                    ManagedByPanel.Visible = False
                    ObjectPanel.Visible = False
                    SecurityPanel.Visible = False
                End Try

                Try
                    ' The stored flag decides whether the hide-from-lists box starts checked. A
                    ' failed read leaves the box at its designer state.
                    HideEchCheckBox.Checked = groupClass.GetGroupPropertyBool(Grupo, "msExchHideFromAddressLists")
                    Dim ocultarem As Boolean
                    ocultarem = HideEchCheckBox.Checked
                Catch ex As Exception
                    MsgBox("Error al obtener el dato que establece si el correo no aparece en las listas de direcciones de correo adjuntas " & ex.Message)

                    logTemp = logTemp & vbNewLine & "Error al obtener el dato que establece si el correo no aparece en las listas de direcciones de correo adjuntas " & ex.Message
                    loge = True
                    GeneralPanel.Visible = False
                    ExchAdvFeaturesPanel.Dock = DockStyle.Fill
                    MembersPanel.Visible = False
                    MemberOfPanel.Visible = False
                    ExchGeneralPanel.Visible = False
                    EchMailPanel.Visible = False
                    ExchAdvFeaturesPanel.Visible = True
                    ManagedByPanel.Visible = False
                    ObjectPanel.Visible = False
                    SecurityPanel.Visible = False
                End Try
                Try
                    ' Same pattern for the out-of-office reply flag, with its own Try so a failure
                    ' here does not affect the report options below.
                    OutOfOfficeCheckBox.Checked = groupClass.GetGroupPropertyBool(Grupo, "oOFReplyToOriginator")
                    Dim outooof As Boolean
                    outooof = OutOfOfficeCheckBox.Checked
                Catch ex As Exception
                    MsgBox("Error al obtener el dato que establece si el correo está en modo fuera-de-la-oficina " & ex.Message)

                    logTemp = logTemp & vbNewLine & "Error al obtener el dato que establece si el correo está en modo fuera-de-la-oficina " & ex.Message
                    loge = True
                    GeneralPanel.Visible = False
                    ExchAdvFeaturesPanel.Dock = DockStyle.Fill
                    MembersPanel.Visible = False
                    MemberOfPanel.Visible = False
                    ExchGeneralPanel.Visible = False
                    EchMailPanel.Visible = False
                    ExchAdvFeaturesPanel.Visible = True
                    ManagedByPanel.Visible = False
                    ObjectPanel.Visible = False
                    SecurityPanel.Visible = False
                End Try
                Try
                    ' Owner and originator reports are two independent stored flags shown as radio
                    ' buttons, each read in its own Try.
                    ReportOwnerRadioButton.Checked = groupClass.GetGroupPropertyBool(Grupo, "reportToOwner")
                    Dim reportowner As Boolean
                    reportowner = ReportOwnerRadioButton.Checked
                Catch ex As Exception
                    MsgBox("Error al obtener el dato que establece si la recepción de correo genera avisos para el dueño de la dirección de correo " & ex.Message)

                    logTemp = logTemp & vbNewLine & "Error al obtener el dato que establece si la recepción de correo genera avisos para el dueño de la dirección de correo " & ex.Message
                    loge = True
                    GeneralPanel.Visible = False
                    ExchAdvFeaturesPanel.Dock = DockStyle.Fill
                    MembersPanel.Visible = False
                    MemberOfPanel.Visible = False
                    ExchGeneralPanel.Visible = False
                    EchMailPanel.Visible = False
                    ExchAdvFeaturesPanel.Visible = True
                    ManagedByPanel.Visible = False
                    ObjectPanel.Visible = False
                    SecurityPanel.Visible = False
                End Try
                Try
                    ReportOriginatorRadioButton.Checked = groupClass.GetGroupPropertyBool(Grupo, "reportToOriginator")
                    Dim reportorigin As Boolean
                    reportorigin = ReportOriginatorRadioButton.Checked
                    ' Don't-report is checked only when neither flag is set, for example
                    ' reportToOwner False and reportToOriginator False. This test sits in the
                    ' originator's Try, so if that read throws, don't-report is not set either.
                    If ReportOwnerRadioButton.Checked = False And ReportOriginatorRadioButton.Checked = False Then
                        DontReportRadioButton.Checked = True
                    Else
                        DontReportRadioButton.Checked = False
                    End If
                    Dim dontreport As Boolean
                    dontreport = DontReportRadioButton.Checked
                Catch ex As Exception
                    MsgBox("Error al obtener el dato que establece si la recepción de correo genera avisos para el emisor del mensaje " & ex.Message)

                    logTemp = logTemp & vbNewLine & "Error al obtener el dato que establece si la recepción de correo genera avisos para el emisor del mensaje " & ex.Message
                    loge = True
                    GeneralPanel.Visible = False
                    ExchAdvFeaturesPanel.Dock = DockStyle.Fill
                    MembersPanel.Visible = False
                    MemberOfPanel.Visible = False
                    ExchGeneralPanel.Visible = False
                    EchMailPanel.Visible = False
                    ExchAdvFeaturesPanel.Visible = True
                    ManagedByPanel.Visible = False
                    ObjectPanel.Visible = False
                    SecurityPanel.Visible = False
                End Try
                Try
                    Dim legacy2 As String = groupClass.GetGroupProperty(Grupo, "legacyExchangeDN")
                    ' The administrative group is the third "/"-separated part of
                    ' legacyExchangeDN, with "ou=" removed. Example:
                    ' "/o=Org/ou=AG1/cn=Recipients/cn=g" splits to "", "o=Org", "ou=AG1" and more,
                    ' so the label shows "AG1". A value with fewer than three parts throws into
                    ' this Catch.
                    Dim splitlegacy() As String = legacy2.Split("/")
                    Dim admingro As String
                    admingro = splitlegacy(2).Replace("ou=", "")
                    AdministrativeGroupLabel.Text = admingro
                Catch ex As Exception
                    MsgBox("Error al obtener el grupo administrativo del correo del grupo " & ex.Message)

                    logTemp = logTemp & vbNewLine & "Error al obtener el grupo administrativo del correo del grupo " & ex.Message
                    loge = True
                    GeneralPanel.Visible = False
                    ExchAdvFeaturesPanel.Dock = DockStyle.Fill
                    MembersPanel.Visible = False
                    MemberOfPanel.Visible = False
                    ExchGeneralPanel.Visible = False
                    EchMailPanel.Visible = False
                    ExchAdvFeaturesPanel.Visible = True
                    ManagedByPanel.Visible = False
                    ObjectPanel.Visible = False
                    SecurityPanel.Visible = False
                End Try
            End If
        Catch ex As Exception
            ' Reached only if the legacyExchangeDN read itself throws. The inner Exchange sections
            ' have their own Catches, so their failures never arrive here.
            MsgBox("Error al obtener el dato que establece si el grupo tiene cuenta de correo " & ex.Message)

            logTemp = logTemp & vbNewLine & "Error al obtener el dato que establece si el grupo tiene cuenta de correo " & ex.Message
            GeneralPanel.Visible = False
            ExchGeneralPanel.Dock = DockStyle.Fill
            MembersPanel.Visible = False
            MemberOfPanel.Visible = False
            ExchGeneralPanel.Visible = True
            EchMailPanel.Visible = False
            ExchAdvFeaturesPanel.Visible = False
            ManagedByPanel.Visible = False
            ObjectPanel.Visible = False
            SecurityPanel.Visible = False
        End Try

        'Pestaña Administrado por
        Try
            ' With no managedBy value, only the change button is usable, and properties, clear and
            ' the membership-list box are disabled. With a value, all four are enabled.
            If groupClass.GetGroupProperty(Grupo, "managedBy") = "" Then
                ChangelistCheckBox.Enabled = False
                changeButton.Enabled = True

                PropertiesButton.Enabled = False
                ClearButton.Enabled = False
            Else
                ' managedBy is read a second time to fill the box. The text box then serves as the
                ' source of the manager's DN for the lookups below.
                ManagerTextBox.Text = groupClass.GetGroupProperty(Grupo, "managedBy")
                ChangelistCheckBox.Enabled = True
                changeButton.Enabled = True

                PropertiesButton.Enabled = True
                ClearButton.Enabled = True
                Dim manager As String
                ' The manager's DN is turned into a login name through the user lookup. That name,
                ' together with Grupo, decides whether the "manager can change membership list"
                ' box starts checked.
                manager = UserClass.GetUserlogonN(ManagerTextBox.Text)
                ChangelistCheckBox.Checked = MailClass.managerCanChangeMembershipList(manager, Grupo)
            End If
        Catch ex As Exception
            MsgBox("Error al obtener el administrador del grupo " & ex.Message)

            logTemp = logTemp & vbNewLine & "Error al obtener el administrador del grupo " & ex.Message
            loge = True
            GeneralPanel.Visible = False
            ManagedByPanel.Dock = DockStyle.Fill
            MembersPanel.Visible = False
            MemberOfPanel.Visible = False
            ExchGeneralPanel.Visible = False
            EchMailPanel.Visible = False
            ExchAdvFeaturesPanel.Visible = False
            ManagedByPanel.Visible = True
            ObjectPanel.Visible = False
            SecurityPanel.Visible = False
        End Try
        'Pestaña Objeto
        Try
            ' The canonical name uses the Refresh lookup variant, as the member rows do.
            canonicoTextBox.Text = groupClass.GetGroupPropertyRefresh(Grupo, "canonicalName")
        Catch ex As Exception
            MsgBox("Error al obtener el nombre canónico del grupo " & ex.Message)

            logTemp = logTemp & vbNewLine & "Error al obtener el nombre canónico del grupo " & ex.Message
            loge = True
            GeneralPanel.Visible = False
            ObjectPanel.Dock = DockStyle.Fill
            MembersPanel.Visible = False
            MemberOfPanel.Visible = False
            ExchGeneralPanel.Visible = False
            EchMailPanel.Visible = False
            ExchAdvFeaturesPanel.Visible = False
            ManagedByPanel.Visible = False
            ObjectPanel.Visible = True
            SecurityPanel.Visible = False
        End Try
        Try
            ' objectClass is read through the OIdentifier variant of the property lookup and shown
            ' as returned.
            ObjClassLabel.Text = groupClass.GetGroupPropertyOIdentifier(Grupo, "objectClass")
        Catch ex As Exception
            MsgBox("Error al obtener la clase de objeto del grupo " & ex.Message)

            logTemp = logTemp & vbNewLine & "Error al obtener la clase de objeto del grupo " & ex.Message
            loge = True
            GeneralPanel.Visible = False
            ObjectPanel.Dock = DockStyle.Fill
            MembersPanel.Visible = False
            MemberOfPanel.Visible = False
            ExchGeneralPanel.Visible = False
            EchMailPanel.Visible = False
            ExchAdvFeaturesPanel.Visible = False
            ManagedByPanel.Visible = False
            ObjectPanel.Visible = True
            SecurityPanel.Visible = False
        End Try
        Try
            Dim whencreated As Date
            ' WhenCreated comes through the generic date lookup rather than the group lookups. A
            ' failure here brings the Object panel forward.
            whencreated = GenericClass.GetDateProperty(Grupo, "WhenCreated")
            Dim tz As TimeZone = TimeZone.CurrentTimeZone
            ' The stored time is converted to the local zone, using the zone's actual offset for
            ' that date.
            whencreated = tz.ToLocalTime(whencreated)
            ' Assigning a Date to Text converts it with the current culture's date and time
            ' format.
            WhenCreatedLabel.Text = whencreated
        Catch ex As Exception
            MsgBox("Error al obtener la fecha de creación del grupo " & ex.Message)

            logTemp = logTemp & vbNewLine & "Error al obtener la fecha de creación del grupo " & ex.Message
            loge = True
            GeneralPanel.Visible = False
            ObjectPanel.Dock = DockStyle.Fill
            MembersPanel.Visible = False
            MemberOfPanel.Visible = False
            ExchGeneralPanel.Visible = False
            EchMailPanel.Visible = False
            ExchAdvFeaturesPanel.Visible = False
            ManagedByPanel.Visible = False
            ObjectPanel.Visible = True
            SecurityPanel.Visible = False
        End Try
        Try
            Dim whenchanged As Date
            whenchanged = GenericClass.GetDateProperty(Grupo, "WhenChanged")
            Dim tz As TimeZone = TimeZone.CurrentTimeZone
            ' Converted to local time as WhenCreated is, so both labels stay comparable.
            whenchanged = tz.ToLocalTime(whenchanged)
            WhenChangedLabel.Text = whenchanged
        Catch ex As Exception
            MsgBox("Error al obtener la fecha de modificación del grupo " & ex.Message)

            logTemp = logTemp & vbNewLine & "Error al obtener la fecha de modificación del grupo " & ex.Message
            loge = True
            GeneralPanel.Visible = False
            ObjectPanel.Dock = DockStyle.Fill
            MembersPanel.Visible = False
            MemberOfPanel.Visible = False
            ExchGeneralPanel.Visible = False
            EchMailPanel.Visible = False
            ExchAdvFeaturesPanel.Visible = False
            ManagedByPanel.Visible = False
            ObjectPanel.Visible = True
            SecurityPanel.Visible = False
        End Try
        Try
            ' The update sequence numbers are read through the LargeInterval variant and shown as
            ' the text it returns.
            uSNChangedLabel.Text = groupClass.GetGroupPropertyLargeInterval(Grupo, "uSNChanged")
        Catch ex As Exception
            MsgBox("Error al obtener la fecha de creación USN del grupo " & ex.Message)

            logTemp = logTemp & vbNewLine & "Error al obtener la fecha de creación USN del grupo " & ex.Message
            loge = True
            GeneralPanel.Visible = False
            ObjectPanel.Dock = DockStyle.Fill
            MembersPanel.Visible = False
            MemberOfPanel.Visible = False
            ExchGeneralPanel.Visible = False
            EchMailPanel.Visible = False
            ExchAdvFeaturesPanel.Visible = False
            ManagedByPanel.Visible = False
            ObjectPanel.Visible = True
            SecurityPanel.Visible = False
        End Try
        Try
            ' The created counter is read the same way. Each counter has its own Try, so one can
            ' show while the other fails.
            uSNCreatedLabel.Text = groupClass.GetGroupPropertyLargeInterval(Grupo, "usNCreated")
        Catch ex As Exception
            MsgBox("Error al obtener la fecha de modificación USN del grupo " & ex.Message)

            logTemp = logTemp & vbNewLine & "Error al obtener la fecha de modificación USN del grupo " & ex.Message
            loge = True
            GeneralPanel.Visible = False
            ObjectPanel.Dock = DockStyle.Fill
            MembersPanel.Visible = False
            MemberOfPanel.Visible = False
            ExchGeneralPanel.Visible = False
            EchMailPanel.Visible = False
            ExchAdvFeaturesPanel.Visible = False
            ManagedByPanel.Visible = False
            ObjectPanel.Visible = True
            SecurityPanel.Visible = False
        End Try
        'Pestaña Seguridad
        UsersGroupsListView.ShowItemToolTips = True
        UsersGroupsListView.View = View.Details
        UsersGroupsListView.Clear()
        ' Clear has just removed any previous column. One untitled column, wide enough for a
        ' principal's name, holds the names from the DACL.
        UsersGroupsListView.Columns.Add("", 380, HorizontalAlignment.Left)

        Try
            Dim dacl As IList(Of String)
            ' Each name returned for the group's DACL becomes one row. These rows are the
            ' principals the Security panel can show rights for.
            dacl = MailClass.GetDaclNamesNT(Grupo)
            For i As Integer = 0 To dacl.Count - 1
                TempNode = New ListViewItem(dacl(i))

                UsersGroupsListView.Items.Add(TempNode)
            Next
        Catch ex As Exception
            MsgBox("Error al obtener los objetos con permisos sobre el grupo " & ex.Message)

            logTemp = logTemp & vbNewLine & "Error al obtener los objetos con permisos sobre el grupo " & Grupo & ex.Message
            loge = True
            GeneralPanel.Visible = False
            SecurityPanel.Dock = DockStyle.Fill
            MembersPanel.Visible = False
            MemberOfPanel.Visible = False
            ExchGeneralPanel.Visible = False
            EchMailPanel.Visible = False
            ExchAdvFeaturesPanel.Visible = False
            ManagedByPanel.Visible = False
            ObjectPanel.Visible = False
            SecurityPanel.Visible = True
        End Try
        ' Setting Sorting to Ascending after the rows are in re-sorts them at once. Items(0) below
        ' therefore refers to the sorted order.
        UsersGroupsListView.Sorting = Windows.Forms.SortOrder.Ascending
        ' One Wingdings font object is shared by every Allow and Deny cell. The marker characters
        ' written into those cells are drawn in it.
        Dim wingdings As Font = New Font("Wingdings", 12, FontStyle.Regular)
        ' The three columns are added without a Clear first, unlike the other lists on this form.
        PermisListView.Columns.Add("Permiso", 300, HorizontalAlignment.Left)
        PermisListView.Columns.Add("Allow", 40, HorizontalAlignment.Center)
        PermisListView.Columns.Add("Deny", 40, HorizontalAlignment.Center)
        ' permisos is declared with eleven slots, 0 to 10, but only 0 to 9 are filled and used.
        ' Each label's text is also the right name passed to GetAcePermissionNT below, so changing
        ' a label changes what is queried.
        Dim permisos(10) As String
        permisos(0) = "Control total"
        permisos(1) = "Lectura"
        permisos(2) = "Escritura"
        permisos(3) = "Crear todos los objetos hijo"
        permisos(4) = "Eliminar todos los objetos hijo"
        permisos(5) = "Añadirse/Eliminarse a sí mismo como miembro"
        permisos(6) = "Enviar como"
        permisos(7) = "Enviar a"
        permisos(8) = "Leer opciones de teléfono y correo"
        permisos(9) = "Escribir opciones de teléfono y correo"
        With PermisListView
            For j As Integer = 0 To 9
                .Items.Add(permisos(j))
                ' Without UseItemStyleForSubItems set to False, a ListView draws every subitem
                ' with the item's own font and colour, and the Wingdings font and per-cell colours
                ' would not show.
                .Items(j).UseItemStyleForSubItems = False
                ' Each row starts with Chr(254) under Allow and Chr(168) under Deny. When a
                ' principal is listed, the display loop below overwrites both cells of every row,
                ' so these defaults remain only when the DACL list is empty.
                .Items(j).SubItems.Add(Chr(254))
                .Items(j).SubItems.Add(Chr(168))
                .Items(j).SubItems(1).ForeColor = Color.Black
                .Items(j).SubItems(1).Font = wingdings
                .Items(j).SubItems(2).ForeColor = Color.Black
                .Items(j).SubItems(2).Font = wingdings
                ' ReDim without Preserve reallocates bOWCheck on each pass. After the loop it has
                ' upper bound 9, and each element holds its type's default value.
                ReDim bOWCheck(j)
            Next
        End With
        If UsersGroupsListView.Items.Count > 0 Then
            Dim primero As Integer = 0
            ' perms(9) holds ten entries, one per right row, in the same order as permisos and the
            ' PermisListView rows.
            Dim perms(9) As allowDeny
            For j As Integer = 0 To 9
                Try
                    Dim resultado() As Boolean
                    ' Only one principal's rights are read: primero stays 0, so every pass asks about
                    ' UsersGroupsListView.Items(0). Setting Sorting to Ascending above re-sorts the
                    ' list first, so this is the alphabetically first name, not the first DACL entry.
                    ' This block runs only when that list holds a name.
                    resultado = MailClass.GetAcePermissionNT(UsersGroupsListView.Items(primero).Text, GDN, PermisListView.Items(j).SubItems(0).Text)
                    ' The returned array is read by position: 0 is allow, 1 is deny, 2 marks the
                    ' allow as fixed and 3 marks the deny as fixed. The fixed flags only change
                    ' the colour shown below.
                    perms(j).fijoA = resultado(2)
                    perms(j).fijoD = resultado(3)
                    If resultado(0) = True Then
                        perms(j).allow = True
                    Else
                        perms(j).allow = False
                    End If
                    If resultado(1) = True Then
                        perms(j).deny = True
                    Else
                        perms(j).deny = False
                    End If
                Catch ex As Exception

                    ' A failed right raises its own message and log line, and the loop goes on to
                    ' the next right. The entry for the failed right keeps whatever it held before
                    ' the call.
                    MsgBox("Error al obtener el permiso " & PermisListView.Items(j).SubItems(0).Text & "sobre el grupo" & GDN & "concedido a " & UsersGroupsListView.Items(primero).Text & ex.Message)

                    logTemp = logTemp & vbNewLine & "Error al obtener el permiso " & PermisListView.Items(j).SubItems(0).Text & "sobre el grupo" & GDN & "concedido a " & UsersGroupsListView.Items(primero).Text & ex.Message
                    loge = True
                    GeneralPanel.Visible = False
                    SecurityPanel.Dock = DockStyle.Fill
                    MembersPanel.Visible = False
                    MemberOfPanel.Visible = False
                    ExchGeneralPanel.Visible = False
                    EchMailPanel.Visible = False
                    ExchAdvFeaturesPanel.Visible = False
                    ManagedByPanel.Visible = False
                    ObjectPanel.Visible = False
                    SecurityPanel.Visible = True
                End Try
            Next
            Dim todosgeneral As Permissions
            todosgeneral.perms = perms
            todosgeneral.modificado = False
            todosgeneral.usuario = UsersGroupsListView.Items(primero).Text
            TodosPermisos.Add(todosgeneral)
            UGNameLabel.Text = TodosPermisos(0).usuario
            For xx As Integer = 0 To 9
                ' Example: a right read as allow True with fixed-allow True shows Chr(254) in
                ' DarkGray under Allow. With fixed-allow False it shows Chr(254) in black. A right
                ' read as allow False shows Chr(168) in black. Deny follows the same rule with its
                ' own fixed flag.
                If TodosPermisos(0).perms(xx).allow = True Then
                    PermisListView.Items(xx).SubItems(1).Text = Chr(254)
                    If TodosPermisos(0).perms(xx).fijoA = True Then
                        PermisListView.Items(xx).SubItems(1).ForeColor = Color.DarkGray
                    Else
                        PermisListView.Items(xx).SubItems(1).ForeColor = Color.Black
                    End If
                Else
                    PermisListView.Items(xx).SubItems(1).Text = Chr(168)
                    PermisListView.Items(xx).SubItems(1).ForeColor = Color.Black
                End If
                If TodosPermisos(0).perms(xx).deny = True Then
                    PermisListView.Items(xx).SubItems(2).Text = Chr(254)
                    If TodosPermisos(0).perms(xx).fijoD = True Then
                        PermisListView.Items(xx).SubItems(2).ForeColor = Color.DarkGray
                    Else
                        PermisListView.Items(xx).SubItems(2).ForeColor = Color.Black
                    End If
                Else
                    PermisListView.Items(xx).SubItems(2).Text = Chr(168)
                    PermisListView.Items(xx).SubItems(2).ForeColor = Color.Black
                End If
            Next
        End If

        If loge = True Then
            ' Everything gathered in logTemp is passed to GenericClass.Log in one call, under the
            ' path Log inside the application's directory. Nothing is written when loge stayed
            ' False, even if logTemp holds lines.
            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", logTemp, False, MessageBoxIcon.Asterisk)
        End If
        ' Clearing primera here, after all controls are filled, means later change events no
        ' longer see the loading state.
        primera = False
        ' After loading, Accept and Apply start disabled and only Cancel is enabled, whatever the
        ' sections above did.
        AcceptButton.Enabled = False
        CancelButton.Enabled = True
        ApplyButton.Enabled = False

    End Sub

End Class
