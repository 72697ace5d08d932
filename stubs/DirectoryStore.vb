' Stand-in for the Active Directory server behind ADSI: the directory kept in an LDIF file, LDAP filters, attribute types, SIDs and ACLs.
Namespace Stubs

    ''' <summary>
    ''' The directory served to the System.DirectoryServices, ActiveDs and CDOEXM stand-ins. FilePath (default: the
    ''' STUB_DIRECTORY_FILE environment variable, else Directory.ldif beside the executable) is read on first use and
    ''' written back after every change; ServerName (default localhost) is the server name the paths may carry.
    ''' </summary>
    Public NotInheritable Class DirectoryStore

        Private Shared _path As String
        Private Shared _objects As List(Of DirObject)
        Private Shared _stamp As Date, _checked As Date
        Private Shared ReadOnly Gate As New Object

        Public Shared Property ServerName As String = "localhost"

        Public Shared Property FilePath As String
            Get
                If _path Is Nothing Then
                    _path = Environment.GetEnvironmentVariable("STUB_DIRECTORY_FILE")
                    If String.IsNullOrEmpty(_path) Then _path = System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Directory.ldif")
                End If
                Return _path
            End Get
            Set(ByVal value As String)
                SyncLock Gate
                    _path = value
                    _objects = Nothing
                End SyncLock
            End Set
        End Property

        ''' <summary>Drops the copy in memory: the next call reads the file again.</summary>
        Public Shared Sub Reload()
            SyncLock Gate
                _objects = Nothing
            End SyncLock
        End Sub

#Region "Errors"
        Friend Const NoSuchObject As Integer = &H80072030
        Friend Const AlreadyExists As Integer = &H80071392
        Friend Const NotInCache As Integer = &H8000500D
        Friend Const InvalidSyntax As Integer = &H8007200B
        Friend Const Unwilling As Integer = &H80072035
        Friend Const NotLeaf As Integer = &H80072015
        Friend Const ValueExists As Integer = &H8007200D
        Friend Const BadDn As Integer = &H80072032
        Friend Const Failed As Integer = &H80004005

        Friend Shared Function ComError(ByVal hr As Integer, Optional ByVal message As String = Nothing) As System.Runtime.InteropServices.COMException
            If message Is Nothing Then
                Select Case hr
                    Case NoSuchObject : message = "There is no such object on the server."
                    Case AlreadyExists : message = "The object already exists."
                    Case NotInCache : message = "The directory property cannot be found in the cache."
                    Case InvalidSyntax : message = "The attribute syntax specified to the directory service is invalid."
                    Case Unwilling : message = "The server is unwilling to process the request."
                    Case NotLeaf : message = "The directory service can perform the requested operation only on a leaf object."
                    Case ValueExists : message = "The specified directory service attribute or value already exists."
                    Case BadDn : message = "An invalid dn syntax has been specified."
                    Case Else : message = "Unspecified error"
                End Select
            End If
            Return New System.Runtime.InteropServices.COMException(message, hr)
        End Function

        Friend Shared Function Unreachable() As System.Runtime.InteropServices.COMException
            Return New System.Runtime.InteropServices.COMException("The server is not operational.", &H8007203A)
        End Function

        ''' <summary>A path's server part must be the served name (or the domain's DNS name); none means the current domain.</summary>
        Friend Shared Sub CheckServer(ByVal server As String)
            Objects()
            If String.IsNullOrEmpty(server) Then Return
            Dim host As String = server.Split(":"c)(0)
            If Not host.Equals(ServerName, StringComparison.OrdinalIgnoreCase) AndAlso
               Not host.Equals(DnsName(DomainDn()), StringComparison.OrdinalIgnoreCase) Then Throw Unreachable()
        End Sub
#End Region

#Region "File"
        Friend Shared Function Objects() As List(Of DirObject)
            SyncLock Gate
                ' A file changed behind the stand-in's back is seen within half a second.
                If _objects Is Nothing OrElse ((Date.UtcNow - _checked).TotalMilliseconds > 500 AndAlso System.IO.File.Exists(FilePath) AndAlso System.IO.File.GetLastWriteTimeUtc(FilePath) <> _stamp) Then Load()
                _checked = Date.UtcNow
                Return _objects
            End SyncLock
        End Function

        Private Shared Sub Load()
            If Not System.IO.File.Exists(FilePath) Then
                _objects = Nothing
                Throw Unreachable()
            End If
            Dim lines As New List(Of String)
            For Each raw As String In System.IO.File.ReadAllLines(FilePath)
                If raw.StartsWith(" ") AndAlso lines.Count > 0 Then
                    lines(lines.Count - 1) &= raw.Substring(1)
                Else
                    lines.Add(raw)
                End If
            Next
            Dim list As New List(Of DirObject)
            Dim cur As DirObject = Nothing
            For Each line As String In lines
                Dim c As Integer = line.IndexOf(":"c)
                If line.Trim() = "" Then cur = Nothing
                If c <= 0 OrElse line.StartsWith("#") Then Continue For
                Dim name As String = line.Substring(0, c)
                Dim b64 As Boolean = line.Length > c + 1 AndAlso line(c + 1) = ":"c
                Dim value As Object = line.Substring(c + If(b64, 2, 1)).TrimStart(" "c)
                If b64 Then
                    Dim bytes As Byte() = Convert.FromBase64String(CStr(value))
                    value = If(Syntax(name) = "x"c, CObj(bytes), System.Text.Encoding.UTF8.GetString(bytes))
                End If
                If Syntax(name) = "d"c Then value = NormDn(CStr(value))
                If name.Equals("dn", StringComparison.OrdinalIgnoreCase) Then
                    cur = New DirObject With {.Dn = NormDn(CStr(value))}
                    list.Add(cur)
                ElseIf cur IsNot Nothing Then
                    cur.Add(name, value)
                End If
            Next
            _objects = list
            _generation += 1
            _stamp = System.IO.File.GetLastWriteTimeUtc(FilePath)
        End Sub

        ''' <summary>Writes the whole directory back, parents before children.</summary>
        Friend Shared Sub Save()
            SyncLock Gate
                Dim sb As New System.Text.StringBuilder("version: 1" & vbLf)
                For Each o As DirObject In _objects.OrderBy(Function(x) String.Join(ChrW(1).ToString(), SplitDn(x.Dn.ToUpperInvariant()).AsEnumerable().Reverse().ToArray()), StringComparer.Ordinal)
                    sb.Append(vbLf).Append(LdifLine("dn", o.Dn))
                    For Each kv In o.Attrs
                        For Each v As Object In kv.Value
                            sb.Append(LdifLine(kv.Key, v))
                        Next
                    Next
                Next
                System.IO.File.WriteAllText(FilePath, sb.ToString())
                _generation += 1
                _stamp = System.IO.File.GetLastWriteTimeUtc(FilePath)
            End SyncLock
        End Sub

        Private Shared Function LdifLine(ByVal name As String, ByVal v As Object) As String
            Dim b As Byte() = TryCast(v, Byte())
            Dim s As String = TryCast(v, String)
            If b Is Nothing AndAlso (s = "" OrElse s.Any(Function(ch) ch < " "c OrElse ch > "~"c) OrElse " :<".IndexOf(s(0)) >= 0 OrElse s.EndsWith(" ")) Then
                b = System.Text.Encoding.UTF8.GetBytes(s)
            End If
            Return If(b Is Nothing, name & ": " & s, name & ":: " & Convert.ToBase64String(b)) & vbLf
        End Function
#End Region

#Region "Names"
        ''' <summary>Splits a DN into its RDNs; as AD does, it takes ; as a separator too (RFC 1779). An escaped one stays in its RDN.</summary>
        Friend Shared Function SplitDn(ByVal dn As String) As List(Of String)
            Dim parts As New List(Of String)
            If String.IsNullOrEmpty(dn) Then Return parts
            Dim sb As New System.Text.StringBuilder
            Dim i As Integer = 0
            While i < dn.Length
                If dn(i) = "\"c AndAlso i + 1 < dn.Length Then
                    sb.Append(dn(i)).Append(dn(i + 1))
                    i += 1
                ElseIf dn(i) = ","c OrElse dn(i) = ";"c Then
                    parts.Add(NormRdn(sb.ToString()))
                    sb.Length = 0
                Else
                    sb.Append(dn(i))
                End If
                i += 1
            End While
            parts.Add(NormRdn(sb.ToString()))
            If parts.Any(Function(p) p.IndexOf("="c) <= 0) Then Throw ComError(BadDn)
            Return parts
        End Function

        Private Shared Function NormRdn(ByVal rdn As String) As String
            Dim e As Integer = rdn.IndexOf("="c)
            If e <= 0 Then Return rdn.Trim()
            Return rdn.Substring(0, e).Trim() & "=" & rdn.Substring(e + 1).Trim()
        End Function

        Friend Shared Function NormDn(ByVal dn As String) As String
            Return String.Join(",", SplitDn(dn))
        End Function

        Friend Shared Function DnKey(ByVal dn As String) As String
            Return NormDn(dn).ToUpperInvariant()
        End Function

        Friend Shared Function ParentDn(ByVal dn As String) As String
            Return String.Join(",", SplitDn(dn).Skip(1))
        End Function

        Friend Shared Function RdnValue(ByVal rdn As String) As String
            Dim v As String = rdn.Substring(rdn.IndexOf("="c) + 1)
            Dim sb As New System.Text.StringBuilder
            For i As Integer = 0 To v.Length - 1
                If v(i) = "\"c AndAlso i + 1 < v.Length Then i += 1
                sb.Append(v(i))
            Next
            Return sb.ToString()
        End Function

        Friend Shared Function Find(ByVal dn As String) As DirObject
            If String.IsNullOrEmpty(dn) Then Return Nothing
            Dim key As String = DnKey(dn)
            Return Objects().FirstOrDefault(Function(o) o.Key = key)
        End Function

        ' What is worked out from the whole directory, kept until the next load or save.
        Private Shared _generation As Integer, _known As Integer = -1
        Private Shared _domainDn As String, _configDn As String, _memberOf As Dictionary(Of String, List(Of Object))

        Private Shared Sub Survey()
            Dim all As List(Of DirObject) = Objects()
            If _known = _generation Then Return
            Dim d As DirObject = all.FirstOrDefault(Function(o) o.IsA("domainDNS"))
            If d Is Nothing Then Throw Unreachable()
            _domainDn = d.Dn
            Dim c As DirObject = all.FirstOrDefault(Function(o) o.IsA("configuration"))
            _configDn = If(c Is Nothing, "CN=Configuration," & _domainDn, c.Dn)
            _memberOf = New Dictionary(Of String, List(Of Object))
            For Each g As DirObject In all.Where(Function(x) x.IsA("group"))
                For Each m As Object In g.Values("member")
                    Dim k As String = CStr(m).ToUpperInvariant()
                    If Not _memberOf.ContainsKey(k) Then _memberOf(k) = New List(Of Object)
                    _memberOf(k).Add(g.Dn)
                Next
            Next
            _known = _generation
        End Sub

        Friend Shared Function DomainDn() As String
            Survey()
            Return _domainDn
        End Function

        Friend Shared Function ConfigDn() As String
            Survey()
            Return _configDn
        End Function

        Friend Shared Function DnsName(ByVal dn As String) As String
            Return String.Join(".", SplitDn(dn).Where(Function(p) p.StartsWith("DC=", StringComparison.OrdinalIgnoreCase)).Select(Function(p) RdnValue(p)))
        End Function

        Friend Shared Function NetbiosName() As String
            Dim dom As String = DomainDn()
            Dim cr As DirObject = Objects().FirstOrDefault(Function(o) o.IsA("crossRef") AndAlso DnKey(o.Text("nCName")) = DnKey(dom))
            If cr IsNot Nothing AndAlso cr.Text("nETBIOSName") <> "" Then Return cr.Text("nETBIOSName")
            Return DnsName(dom).Split("."c)(0).ToUpperInvariant()
        End Function

        Friend Shared Function Canonical(ByVal dn As String) As String
            Dim parts As List(Of String) = SplitDn(dn)
            Dim path = parts.Where(Function(p) Not p.StartsWith("DC=", StringComparison.OrdinalIgnoreCase)).Reverse().Select(Function(p) RdnValue(p).Replace("/", "\/"))
            Return DnsName(dn) & "/" & String.Join("/", path)
        End Function
#End Region

#Region "Schema"
        ' class:superclass:object category
        Private Const ClassTable As String = "|person:top:Person|organizationalPerson:person:Person|user:organizationalPerson:Person|computer:user:Computer" &
            "|group:top:Group|organizationalUnit:top:Organizational-Unit|container:top:Container|builtinDomain:top:Builtin-Domain|domain:top:Domain" &
            "|domainDNS:domain:Domain-DNS|configuration:top:Configuration|crossRefContainer:top:Cross-Ref-Container|crossRef:top:Cross-Ref" &
            "|msExchConfigurationContainer:container:ms-Exch-Configuration-Container|msExchOrganizationContainer:container:ms-Exch-Organization-Container" &
            "|msExchAdminGroupContainer:container:ms-Exch-Admin-Group-Container|msExchAdminGroup:top:ms-Exch-Admin-Group|msExchServersContainer:container:ms-Exch-Servers-Container" &
            "|server:top:Server|msExchExchangeServer:server:ms-Exch-Exchange-Server|msExchInformationStore:container:ms-Exch-Information-Store" &
            "|msExchStorageGroup:container:ms-Exch-Storage-Group|msExchMDB:top:ms-Exch-MDB|msExchPrivateMDB:msExchMDB:ms-Exch-Private-MDB|"

        Private Shared Function ClassRow(ByVal cls As String) As String()
            Dim i As Integer = ClassTable.IndexOf("|" & cls & ":", StringComparison.OrdinalIgnoreCase)
            If i < 0 Then Return Nothing
            Return ClassTable.Substring(i + 1, ClassTable.IndexOf("|"c, i + 1) - i - 1).Split(":"c)
        End Function

        ''' <summary>objectClass values of a new object of class cls: top first, cls last.</summary>
        Friend Shared Function ClassChain(ByVal cls As String) As List(Of Object)
            Dim chain As New List(Of Object)
            Dim row As String() = ClassRow(cls)
            If row Is Nothing Then chain.Add(cls)
            While row IsNot Nothing
                chain.Insert(0, row(0))
                row = ClassRow(row(1))
            End While
            chain.Insert(0, "top")
            Return chain
        End Function

        ''' <summary>objectCategory of a class (or of a category name given in a filter), as AD resolves short names.</summary>
        Friend Shared Function CategoryDn(ByVal cls As String) As String
            Dim row As String() = ClassRow(cls)
            Return "CN=" & If(row Is Nothing, cls, row(2)) & ",CN=Schema," & ConfigDn()
        End Function

        Private Const Int8Attrs As String = "|pwdlastset|accountexpires|lockouttime|lastlogon|lastlogontimestamp|badpasswordtime|lastlogoff|usncreated|usnchanged|maxpwdage|minpwdage|lockoutduration|lockoutobservationwindow|forcelogoff|creationtime|"
        Private Const IntAttrs As String = "|useraccountcontrol|grouptype|primarygroupid|samaccounttype|primarygrouptoken|systemflags|instancetype|badpwdcount|logoncount|codepage|countrycode|admincount|serverrole|mdbstoragequota|mdboverquotalimit|mdboverhardquotalimit|delivcontlength|submissioncontlength|msexchreciplimit|msexchomaadminwirelessenable|minpwdlength|pwdproperties|pwdhistorylength|lockoutthreshold|msexchuseraccountcontrol|"
        Private Const BoolAttrs As String = "|iscriticalsystemobject|showinadvancedviewonly|msexchhidefromaddresslists|msexchrequireauthtosendto|mdbusedefaults|deliverandredirect|oofreplytooriginator|reporttooriginator|reporttoowner|msexchmixedmode|msexchdatabasecreated|"
        Private Const TimeAttrs As String = "|whencreated|whenchanged|"
        Private Const BinAttrs As String = "|objectsid|objectguid|netbootguid|msexchmailboxguid|securityprotocol|sidhistory|msexchmasteraccountsid|unicodepwd|"
        Private Const SdAttrs As String = "|ntsecuritydescriptor|msexchmailboxsecuritydescriptor|"
        Private Const DnAttrs As String = "|member|memberof|managedby|manager|authorig|unauthorig|publicdelegates|altrecipient|homemdb|homemta|msexchowningserver|dlmemsubmitperms|dlmemrejectperms|"
        Private Const SystemAttrs As String = "|objectsid|objectguid|whencreated|whenchanged|usncreated|usnchanged|distinguishedname|name|cn|ou|dc|memberof|canonicalname|primarygrouptoken|objectcategory|objectclass|samaccounttype|unicodepwd|instancetype|"

        Private Shared ReadOnly Syntaxes As New Dictionary(Of String, Char)(StringComparer.OrdinalIgnoreCase)

        ''' <summary>The attribute's syntax: 8 Integer8, i Integer, b Boolean, t time, x octets, s security descriptor, d DN, space for text.</summary>
        Friend Shared Function Syntax(ByVal name As String) As Char
            Dim syn As Char
            If Syntaxes.TryGetValue(name, syn) Then Return syn
            Dim key As String = "|" & name.ToLowerInvariant() & "|"
            syn = " "c
            For Each t In {Int8Attrs, IntAttrs, BoolAttrs, TimeAttrs, BinAttrs, SdAttrs, DnAttrs}.Zip("8ibtxsd", Function(list, c) New With {list, c})
                If t.list.Contains(key) Then syn = t.c
            Next
            SyncLock Syntaxes
                Syntaxes(name) = syn
            End SyncLock
            Return syn
        End Function

        ''' <summary>A stored value as ADSI hands it over.</summary>
        Friend Shared Function ToAdsi(ByVal name As String, ByVal stored As Object) As Object
            Dim s As String = TryCast(stored, String)
            If s Is Nothing Then Return stored
            Dim inv = Globalization.CultureInfo.InvariantCulture
            Dim n As Long
            Select Case Syntax(name)
                Case "8"c : If Long.TryParse(s, Globalization.NumberStyles.Integer, inv, n) Then Return New ActiveDs.LargeInteger(n)
                Case "i"c : If Long.TryParse(s, Globalization.NumberStyles.Integer, inv, n) Then Return CInt(n)
                Case "b"c : Return s.Equals("TRUE", StringComparison.OrdinalIgnoreCase)
                Case "t"c
                    Dim d As Date
                    If Date.TryParseExact(s.Split("."c)(0).TrimEnd("Z"c), "yyyyMMddHHmmss", inv, Globalization.DateTimeStyles.None, d) Then Return d
                Case "s"c : Return ActiveDs.SecurityDescriptor.FromText(s)
            End Select
            Return s
        End Function

        ''' <summary>A value the program wrote, as it is stored; what the attribute's syntax cannot take is refused as AD refuses it.</summary>
        Friend Shared Function ToStored(ByVal name As String, ByVal value As Object) As Object
            Dim inv = Globalization.CultureInfo.InvariantCulture
            Dim syn As Char = Syntax(name)
            If TypeOf value Is Byte() Then
                If syn = "x"c Then Return value
            ElseIf TypeOf value Is ActiveDs.IADsLargeInteger Then
                Dim li As ActiveDs.IADsLargeInteger = CType(value, ActiveDs.IADsLargeInteger)
                value = (CLng(li.HighPart) << 32) Or (li.LowPart And &HFFFFFFFFL)
            End If
            Select Case syn
                Case "8"c, "i"c
                    Dim n As Long
                    If TypeOf value Is String Then
                        If Not Long.TryParse(CStr(value), Globalization.NumberStyles.Integer, inv, n) Then Throw ComError(InvalidSyntax)
                    ElseIf value IsNot Nothing AndAlso (TypeOf value Is [Enum] OrElse TypeOf value Is Integer OrElse TypeOf value Is Long OrElse TypeOf value Is Short OrElse TypeOf value Is Byte OrElse TypeOf value Is Decimal OrElse TypeOf value Is Double) Then
                        n = Convert.ToInt64(value, inv)
                    Else
                        Throw ComError(InvalidSyntax)
                    End If
                    If syn = "i"c AndAlso (n < Integer.MinValue OrElse n > UInteger.MaxValue) Then Throw ComError(InvalidSyntax)
                    If syn = "i"c AndAlso n > Integer.MaxValue Then n -= &H100000000L
                    Return n.ToString(inv)
                Case "b"c
                    If TypeOf value Is Boolean Then Return If(CBool(value), "TRUE", "FALSE")
                    Dim t As String = TryCast(value, String)
                    If t IsNot Nothing AndAlso (t.Equals("TRUE", StringComparison.OrdinalIgnoreCase) OrElse t.Equals("FALSE", StringComparison.OrdinalIgnoreCase)) Then Return t.ToUpperInvariant()
                Case "t"c
                    If TypeOf value Is Date Then Return CDate(value).ToString("yyyyMMddHHmmss", inv) & ".0Z"
                Case "x"c
                    If TypeOf value Is Guid Then Return CType(value, Guid).ToByteArray()
                Case "s"c
                    If TypeOf value Is ActiveDs.SecurityDescriptor Then Return CType(value, ActiveDs.SecurityDescriptor).ToText()
                Case Else
                    If TypeOf value Is String AndAlso CStr(value) <> "" Then Return value
                    If value IsNot Nothing AndAlso Not TypeOf value Is String AndAlso Not TypeOf value Is Byte() AndAlso syn = " "c Then Return Convert.ToString(value, inv)
            End Select
            Throw ComError(InvalidSyntax)
        End Function
#End Region

#Region "Values"
        ''' <summary>
        ''' Stored values of an attribute, with the ones AD computes: distinguishedName, name, cn/ou/dc of the RDN,
        ''' objectCategory, memberOf, and (asked for by name only) canonicalName and primaryGroupToken.
        ''' </summary>
        Friend Shared Function Values(ByVal o As DirObject, ByVal name As String, Optional ByVal asked As Boolean = False) As List(Of Object)
            Dim rdn As String = o.Rdn
            Dim one = Function(v As Object) New List(Of Object) From {v}
            Select Case name.ToLowerInvariant()
                Case "distinguishedname" : Return one(o.Dn)
                Case "name" : Return one(RdnValue(rdn))
                Case "cn", "ou", "dc" : If rdn.StartsWith(name & "=", StringComparison.OrdinalIgnoreCase) Then Return one(RdnValue(rdn))
                Case "objectcategory" : Return one(CategoryDn(CStr(o.Classes().Last())))
                Case "memberof"
                    Survey()
                    Return If(_memberOf.ContainsKey(o.Key), New List(Of Object)(_memberOf(o.Key)), New List(Of Object))
                Case "canonicalname" : If asked Then Return one(Canonical(o.Dn))
                Case "primarygrouptoken" : If asked AndAlso o.IsA("group") Then Return one(Rid(o).ToString())
                Case "unicodepwd" : Return New List(Of Object)
            End Select
            Return New List(Of Object)(o.Values(name))
        End Function

        ''' <summary>The attribute names a GetInfo returns for the object.</summary>
        Friend Shared Function Names(ByVal o As DirObject) As List(Of String)
            Dim all As New List(Of String)(o.Attrs.Keys.Where(Function(k) Not k.Equals("unicodePwd", StringComparison.OrdinalIgnoreCase)))
            all.AddRange({"distinguishedName", "name", "objectCategory", o.Rdn.Split("="c)(0).ToLowerInvariant()})
            If Values(o, "memberOf").Count > 0 Then all.Add("memberOf")
            Return all.Distinct(StringComparer.OrdinalIgnoreCase).ToList()
        End Function

        Friend Shared Function Rid(ByVal o As DirObject) As Integer
            Dim sid As String = SidText(o.First("objectSid"))
            Return If(sid Is Nothing, 0, Integer.Parse(sid.Substring(sid.LastIndexOf("-"c) + 1)))
        End Function

        Friend Shared Function SidText(ByVal bytes As Object) As String
            Dim b As Byte() = TryCast(bytes, Byte())
            Return If(b Is Nothing, Nothing, New System.Security.Principal.SecurityIdentifier(b, 0).Value)
        End Function

        Friend Shared Function SidBytes(ByVal text As String) As Byte()
            Dim sid As New System.Security.Principal.SecurityIdentifier(text)
            Dim b(sid.BinaryLength - 1) As Byte
            sid.GetBinaryForm(b, 0)
            Return b
        End Function

        Private Const WellKnown As String = "|S-1-1-0=Everyone|S-1-3-0=CREATOR OWNER|S-1-5-7=NT AUTHORITY\ANONYMOUS LOGON|S-1-5-9=NT AUTHORITY\ENTERPRISE DOMAIN CONTROLLERS" &
            "|S-1-5-10=NT AUTHORITY\SELF|S-1-5-11=NT AUTHORITY\Authenticated Users|S-1-5-18=NT AUTHORITY\SYSTEM|"

        ''' <summary>ADSI's trustee text for a SID: Everyone, NT AUTHORITY\SELF, BUILTIN\x, CORP\x, or the SID itself.</summary>
        Friend Shared Function SidToName(ByVal sid As String) As String
            Dim i As Integer = WellKnown.IndexOf("|" & sid & "=", StringComparison.OrdinalIgnoreCase)
            If i >= 0 Then Return WellKnown.Substring(i + sid.Length + 2, WellKnown.IndexOf("|"c, i + 1) - i - sid.Length - 2)
            Dim o As DirObject = Objects().FirstOrDefault(Function(x) SidText(x.First("objectSid")) = sid)
            If o Is Nothing OrElse o.Text("sAMAccountName") = "" Then Return sid
            Return If(sid.StartsWith("S-1-5-32-"), "BUILTIN", NetbiosName()) & "\" & o.Text("sAMAccountName")
        End Function

        ''' <summary>The SID of a trustee text, or Nothing when the directory does not know it.</summary>
        Friend Shared Function NameToSid(ByVal name As String) As String
            If String.IsNullOrEmpty(name) Then Return Nothing
            If name.StartsWith("S-1-", StringComparison.OrdinalIgnoreCase) Then Return name.ToUpperInvariant()
            For Each pair As String In WellKnown.Split("|"c).Where(Function(p) p <> "")
                Dim kv As String() = pair.Split("="c)
                If kv(1).Equals(name, StringComparison.OrdinalIgnoreCase) OrElse kv(1).EndsWith("\" & name, StringComparison.OrdinalIgnoreCase) Then Return kv(0)
            Next
            Dim domain As String = Nothing, account As String = name
            If name.Contains("\") Then
                domain = name.Substring(0, name.IndexOf("\"c))
                account = name.Substring(name.IndexOf("\"c) + 1)
            End If
            Dim builtin As Boolean = domain IsNot Nothing AndAlso domain.Equals("BUILTIN", StringComparison.OrdinalIgnoreCase)
            If domain IsNot Nothing AndAlso Not builtin AndAlso Not domain.Equals(NetbiosName(), StringComparison.OrdinalIgnoreCase) AndAlso
               Not domain.Equals(DnsName(DomainDn()), StringComparison.OrdinalIgnoreCase) Then Return Nothing
            For Each o As DirObject In Objects()
                Dim sid As String = SidText(o.First("objectSid"))
                If sid IsNot Nothing AndAlso o.Text("sAMAccountName").Equals(account, StringComparison.OrdinalIgnoreCase) AndAlso
                   (domain Is Nothing OrElse builtin = sid.StartsWith("S-1-5-32-")) Then Return sid
            Next
            Return Nothing
        End Function
#End Region

#Region "Search"
        ''' <summary>The objects in scope that match; a search stays in the naming context (domain or configuration) of its base.</summary>
        Friend Shared Function Search(ByVal base As DirObject, ByVal scope As System.DirectoryServices.SearchScope, ByVal filter As LdapFilter) As List(Of DirObject)
            Dim heads As List(Of String) = Objects().Where(Function(o) o.IsA("domainDNS") OrElse o.IsA("configuration")).Select(Function(o) o.Key).OrderByDescending(Function(k) k.Length).ToList()
            Dim ncOf = Function(key As String) As String
                           Return heads.FirstOrDefault(Function(k) key = k OrElse key.EndsWith("," & k, StringComparison.Ordinal))
                       End Function
            Dim nc As String = ncOf(base.Key), baseKey As String = base.Key
            Dim found As New List(Of DirObject)
            For Each o As DirObject In Objects()
                Dim inScope As Boolean
                Select Case scope
                    Case System.DirectoryServices.SearchScope.Base : inScope = o Is base
                    Case System.DirectoryServices.SearchScope.OneLevel : inScope = o.ParentKey = baseKey AndAlso ncOf(o.Key) = nc
                    Case Else : inScope = o Is base OrElse (o.Key.EndsWith("," & baseKey, StringComparison.Ordinal) AndAlso ncOf(o.Key) = nc)
                End Select
                If inScope AndAlso filter.Match(o) Then found.Add(o)
            Next
            Return found
        End Function
#End Region

#Region "Changes"
        Private Shared Function NowText() As String
            Return Date.UtcNow.ToString("yyyyMMddHHmmss", Globalization.CultureInfo.InvariantCulture) & ".0Z"
        End Function

        Private Shared Function NextUsn() As String
            ' USNs here are the highest uSNChanged left in the file plus one. A deleted object's
            ' number can therefore come back. AD keeps a per-server counter that only grows.
            Return (Objects().Select(Function(o) CLng(Val(o.Text("uSNChanged")))).DefaultIfEmpty(0).Max() + 1).ToString()
        End Function

        Private Shared Sub Touch(ByVal o As DirObject)
            o.Attrs("whenChanged") = New List(Of Object) From {NowText()}
            o.Attrs("uSNChanged") = New List(Of Object) From {NextUsn()}
        End Sub

        ''' <summary>Checks and converts the new values of the changed attributes, then replaces them on o.</summary>
        Private Shared Sub Apply(ByVal o As DirObject, ByVal changes As IEnumerable(Of KeyValuePair(Of String, List(Of Object))), ByVal creating As Boolean)
            Dim ready As New List(Of KeyValuePair(Of String, List(Of Object)))
            Dim wasRecipient As Boolean = o.Text("legacyExchangeDN") <> ""
            For Each c In changes
                Dim name As String = If(Objects().Prepend(o).SelectMany(Function(x) x.Attrs.Keys).FirstOrDefault(Function(k) k.Equals(c.Key, StringComparison.OrdinalIgnoreCase)), c.Key)
                If SystemAttrs.Contains("|" & name.ToLowerInvariant() & "|") AndAlso Not (creating AndAlso Values(o, name).SequenceEqual(c.Value)) Then Throw ComError(Unwilling)
                Dim vals As New List(Of Object)
                For Each v As Object In c.Value
                    Dim s As Object = ToStored(name, v)
                    ' pwdLastSet takes 0 (change at next logon) or -1, which AD turns into the current time.
                    If name.Equals("pwdLastSet", StringComparison.OrdinalIgnoreCase) AndAlso CStr(s) <> "0" Then
                        If CStr(s) <> "-1" Then Throw ComError(Unwilling)
                        s = Date.UtcNow.ToFileTimeUtc().ToString()
                    End If
                    If Syntax(name) = "d"c Then
                        Dim target As DirObject = Find(CStr(s))
                        If target Is Nothing Then Throw ComError(NoSuchObject)
                        s = target.Dn
                    End If
                    If vals.Any(Function(x) SameValue(x, s)) Then Throw ComError(ValueExists)
                    vals.Add(s)
                Next
                If name.Equals("sAMAccountName", StringComparison.OrdinalIgnoreCase) AndAlso vals.Count > 0 AndAlso
                   Objects().Any(Function(x) x IsNot o AndAlso x.Text("sAMAccountName").Equals(CStr(vals(0)), StringComparison.OrdinalIgnoreCase)) Then Throw ComError(AlreadyExists)
                ready.Add(New KeyValuePair(Of String, List(Of Object))(name, vals))
            Next
            For Each c In ready
                If c.Value.Count = 0 Then o.Attrs.Remove(c.Key) Else o.Attrs(c.Key) = c.Value
                If c.Key.Equals("groupType", StringComparison.OrdinalIgnoreCase) AndAlso c.Value.Count > 0 Then
                    Dim gt As Integer = CInt(c.Value(0))
                    o.Attrs("sAMAccountType") = New List(Of Object) From {CStr(If((gt And 4) <> 0, &H20000000, &H10000000) + If(gt < 0, 0, 1))}
                End If
            Next
            ' The stub stamps mail and proxyAddresses at once, inside the same change that
            ' mail-enables the object. On a real Exchange organization, the Recipient Update
            ' Service does this later and asynchronously, so at first the program would see no
            ' addresses.
            If Not wasRecipient Then StampAddresses(o)
        End Sub

        ''' <summary>What Exchange's Recipient Update Service does to a recipient just mail-enabled (given an alias and legacyExchangeDN)
        ''' that has no addresses yet: mail from the alias and the domain, as the primary SMTP address beside an X400 one.</summary>
        Private Shared Sub StampAddresses(ByVal o As DirObject)
            Dim nick As String = o.Text("mailNickname")
            If nick = "" OrElse o.Text("legacyExchangeDN") = "" OrElse o.Values("proxyAddresses").Count > 0 Then Return
            Dim org As DirObject = Objects().First(Function(x) x.IsA("msExchOrganizationContainer"))
            If o.Text("mail") = "" Then o.Attrs("mail") = New List(Of Object) From {nick & "@" & DnsName(o.Dn)}
            o.Attrs("proxyAddresses") = New List(Of Object) From {"SMTP:" & o.Text("mail"), "X400:c=US;a= ;p=" & RdnValue(org.Rdn) & ";o=Exchange;s=" & nick & ";"}
        End Sub

        Private Shared Function SameValue(ByVal a As Object, ByVal b As Object) As Boolean
            If TypeOf a Is Byte() AndAlso TypeOf b Is Byte() Then Return CType(a, Byte()).SequenceEqual(CType(b, Byte()))
            Return TypeOf a Is String AndAlso TypeOf b Is String AndAlso String.Equals(a, b, StringComparison.OrdinalIgnoreCase)
        End Function

        Friend Shared Sub Modify(ByVal o As DirObject, ByVal changes As List(Of KeyValuePair(Of String, List(Of Object))))
            If changes.Count = 0 Then Return
            Apply(o, changes, False)
            Touch(o)
            Save()
        End Sub

        ''' <summary>Adds a new object as AD does: class chain, GUID, SID, security descriptor and the class's defaults.</summary>
        Friend Shared Function Create(ByVal dn As String, ByVal cls As String, ByVal changes As List(Of KeyValuePair(Of String, List(Of Object)))) As DirObject
            dn = NormDn(dn)
            If Find(dn) IsNot Nothing Then Throw ComError(AlreadyExists)
            Dim parent As DirObject = Find(ParentDn(dn))
            If parent Is Nothing Then Throw ComError(NoSuchObject)
            Dim o As New DirObject With {.Dn = dn}
            o.Attrs("objectClass") = ClassChain(cls)
            Apply(o, changes, True)
            Dim def = Sub(n As String, v As Object)
                          If Not o.Attrs.ContainsKey(n) Then o.Attrs(n) = New List(Of Object) From {v}
                      End Sub
            Dim usn As String = NextUsn()
            def("instanceType", "4")
            def("whenCreated", NowText())
            def("whenChanged", NowText())
            def("uSNCreated", usn)
            def("uSNChanged", usn)
            def("objectGUID", Guid.NewGuid().ToByteArray())
            If o.IsA("user") OrElse o.IsA("group") Then
                Dim domSid As String = SidText(Find(DomainDn()).First("objectSid"))
                Dim rids = Objects().Select(Function(x) SidText(x.First("objectSid"))).Where(Function(s) s IsNot Nothing AndAlso s.StartsWith(domSid & "-")).
                    Select(Function(s) Integer.Parse(s.Substring(domSid.Length + 1)))
                ' New RIDs are the domain's highest existing RID plus one, never below 1100. AD
                ' hands out RIDs from the domain controller's allocated RID pool, so real values
                ' need not follow one another and can jump between pools.
                Dim newRid As Integer = Math.Max(1100, rids.DefaultIfEmpty(0).Max() + 1)
                def("objectSid", SidBytes(domSid & "-" & newRid))
                def("sAMAccountName", "$" & newRid.ToString("X6") & "-" & Guid.NewGuid().ToString("N").Substring(0, 12).ToUpperInvariant())
            End If
            If o.IsA("computer") Then
                def("userAccountControl", "4130")
                def("primaryGroupID", "515")
                def("sAMAccountType", "805306369")
            ElseIf o.IsA("user") Then
                def("userAccountControl", "546")
                def("primaryGroupID", "513")
                def("sAMAccountType", "805306368")
            End If
            If o.IsA("user") Then
                For Each n As String In {"pwdLastSet", "badPwdCount", "logonCount", "codePage", "countryCode", "lastLogon", "lastLogoff", "badPasswordTime"}
                    def(n, "0")
                Next
                def("accountExpires", "9223372036854775807")
            End If
            If o.IsA("group") AndAlso Not o.Attrs.ContainsKey("groupType") Then Apply(o, {New KeyValuePair(Of String, List(Of Object))("groupType", New List(Of Object) From {-2147483646})}, True)
            def("nTSecurityDescriptor", DefaultSd(o, parent))
            Objects().Add(o)
            Save()
            Return o
        End Function

        ''' <summary>Deletes a leaf object; links to it (member, managedBy, homeMDB...) go with it.</summary>
        Friend Shared Sub Delete(ByVal o As DirObject)
            If Objects().Any(Function(x) x.ParentKey = o.Key) Then Throw ComError(NotLeaf)
            If (CLng(Val(o.Text("systemFlags"))) And &H80000000L) <> 0 Then Throw ComError(Unwilling)
            ' The object is dropped from the list and the file with no trace. AD keeps a deleted
            ' object as a tombstone in the domain's Deleted Objects container until it is garbage
            ' collected.
            Objects().Remove(o)
            Dim key As String = DnKey(o.Dn)
            For Each x As DirObject In Objects()
                For Each name As String In x.Attrs.Keys.Where(Function(k) Syntax(k) = "d"c).ToList()
                    x.Attrs(name).RemoveAll(Function(v) DnKey(CStr(v)) = key)
                    If x.Attrs(name).Count = 0 Then x.Attrs.Remove(name)
                Next
            Next
            Save()
        End Sub

        ''' <summary>Moves and/or renames o with its subtree; links follow, inherited ACEs come from the new parent.</summary>
        Friend Shared Sub Move(ByVal o As DirObject, ByVal newDn As String)
            newDn = NormDn(newDn)
            Dim oldKey As String = DnKey(o.Dn), newKey As String = DnKey(newDn)
            Dim parent As DirObject = Find(ParentDn(newDn))
            If parent Is Nothing Then Throw ComError(NoSuchObject)
            If newKey <> oldKey AndAlso Find(newDn) IsNot Nothing Then Throw ComError(AlreadyExists)
            If newKey.EndsWith("," & oldKey, StringComparison.Ordinal) Then Throw ComError(Unwilling)
            Dim rebase = Function(dn As String) As String
                             Dim k As String = DnKey(dn)
                             If k = oldKey Then Return newDn
                             If k.EndsWith("," & oldKey, StringComparison.Ordinal) Then Return String.Join(",", SplitDn(dn).Take(SplitDn(dn).Count - SplitDn(o.Dn).Count)) & "," & newDn
                             Return Nothing
                         End Function
            For Each x As DirObject In Objects()
                Dim moved As String = rebase(x.Dn)
                If moved IsNot Nothing Then x.Dn = moved
                For Each name As String In x.Attrs.Keys.Where(Function(k) Syntax(k) = "d"c).ToList()
                    x.Attrs(name) = x.Attrs(name).Select(Function(v) If(CObj(rebase(CStr(v))), v)).ToList()
                Next
            Next
            Reinherit(o, parent)
            Touch(o)
            Save()
        End Sub

        ''' <summary>Sets a password as the domain's policy (minPwdLength, pwdProperties complexity bit) allows it.</summary>
        Friend Shared Sub SetPassword(ByVal o As DirObject, ByVal password As String)
            Dim dom As DirObject = Find(DomainDn())
            Dim pwd As String = If(password, "")
            Dim kinds As Integer = {pwd.Any(AddressOf Char.IsUpper), pwd.Any(AddressOf Char.IsLower), pwd.Any(AddressOf Char.IsDigit), pwd.Any(Function(ch) Not Char.IsLetterOrDigit(ch))}.Count(Function(b) b)
            Dim sam As String = o.Text("sAMAccountName")
            ' The complexity rule here only looks for the sAMAccountName in the password. AD's
            ' complexity check also rejects passwords that contain parts of the displayName.
            If pwd.Length < CInt(Val(dom.Text("minPwdLength"))) OrElse ((CInt(Val(dom.Text("pwdProperties"))) And 1) <> 0 AndAlso
               (kinds < 3 OrElse (sam.Length >= 3 AndAlso pwd.IndexOf(sam, StringComparison.OrdinalIgnoreCase) >= 0))) Then
                Throw New System.Runtime.InteropServices.COMException("The password does not meet the password policy requirements. Check the minimum password length, password complexity and password history requirements.", &H800708C5)
            End If
            Using sha As System.Security.Cryptography.SHA256 = System.Security.Cryptography.SHA256.Create()
                ' AD never keeps this SHA-256 of the UTF-16 password; it stores its own hashes. In
                ' both, unicodePwd can't be read back, since Values and Names hide it here.
                o.Attrs("unicodePwd") = New List(Of Object) From {sha.ComputeHash(System.Text.Encoding.Unicode.GetBytes(pwd))}
            End Using
            o.Attrs("pwdLastSet") = New List(Of Object) From {Date.UtcNow.ToFileTimeUtc().ToString()}
            Touch(o)
            Save()
        End Sub
#End Region

#Region "Security descriptors"
        ' What a new object's DACL holds besides what it inherits (as AD's defaultSecurityDescriptor does); DA is Domain Admins.
        Private Const BaseAces As String = "(0;0x0;0xf01ff;;;DA)(0;0x0;0xf01ff;;;S-1-5-18)(0;0x0;0x20094;;;S-1-5-11)"
        Private Const PrincipalAces As String = "(0;0x0;0xf01ff;;;S-1-5-32-548)"
        Private Const UserAces As String = "(0;0x0;0x20094;;;S-1-5-10)(5;0x0;0x100;ab721a53-1e2f-11d0-9819-00aa0040529b;;S-1-1-0)" &
            "(5;0x0;0x100;ab721a53-1e2f-11d0-9819-00aa0040529b;;S-1-5-10)(5;0x0;0x30;77b5b886-944a-11d1-aebd-0000f80367c1;;S-1-5-10)"
        Private Const ComputerAces As String = "(5;0x0;0x8;72e39547-7b18-11d1-adef-00c04fd8d5cd;;S-1-5-10)"

        Friend Shared Function DomainAdmins() As String
            Return SidText(Find(DomainDn()).First("objectSid")) & "-512"
        End Function

        Private Shared Function DefaultSd(ByVal o As DirObject, ByVal parent As DirObject) As String
            Dim aces As String = BaseAces
            If o.IsA("user") OrElse o.IsA("group") Then aces &= PrincipalAces
            If o.IsA("user") AndAlso Not o.IsA("computer") Then aces &= UserAces
            If o.IsA("computer") Then aces &= ComputerAces
            Return "O:" & DomainAdmins() & "G:" & DomainAdmins() & "D:" & aces.Replace(";DA)", ";" & DomainAdmins() & ")") & InheritedAces(parent)
        End Function

        ''' <summary>The ACEs a child gets from parent: those marked container-inherit (and for all classes), flagged inherited.</summary>
        Private Shared Function InheritedAces(ByVal parent As DirObject) As String
            Dim sb As New System.Text.StringBuilder
            For Each ace As String() In AceFields(parent.Text("nTSecurityDescriptor"))
                Dim flags As Integer = Convert.ToInt32(ace(1), 16)
                ' An inheritable ACE that names an inherited object type (field 4) is dropped here
                ' for every child. AD instead hands such an ACE to the children of that class and
                ' skips only the rest.
                If (flags And 2) = 0 OrElse ace(4) <> "" Then Continue For
                flags = If((flags And 4) <> 0, &H10, (flags And Not 8) Or &H10)
                sb.Append("(" & ace(0) & ";0x" & Hex(flags).ToLowerInvariant() & ";" & String.Join(";", ace.Skip(2)) & ")")
            Next
            Return sb.ToString()
        End Function

        Friend Shared Function AceFields(ByVal sd As String) As List(Of String())
            Dim d As Integer = sd.IndexOf("D:", StringComparison.Ordinal)
            If d < 0 Then Return New List(Of String())
            Return sd.Substring(d + 2).Split(")"c).Where(Function(a) a.StartsWith("(")).Select(Function(a) a.Substring(1).Split(";"c)).ToList()
        End Function

        Private Shared Sub Reinherit(ByVal o As DirObject, ByVal parent As DirObject)
            Dim sd As String = o.Text("nTSecurityDescriptor")
            Dim d As Integer = sd.IndexOf("D:", StringComparison.Ordinal)
            If d >= 0 Then
                Dim own = AceFields(sd).Where(Function(a) (Convert.ToInt32(a(1), 16) And &H10) = 0).Select(Function(a) "(" & String.Join(";", a) & ")")
                o.Attrs("nTSecurityDescriptor") = New List(Of Object) From {sd.Substring(0, d + 2) & String.Join("", own) & InheritedAces(parent)}
            End If
            For Each child As DirObject In Objects().Where(Function(x) x.ParentKey = o.Key).ToList()
                Reinherit(child, o)
            Next
        End Sub
#End Region

    End Class

    ''' <summary>One directory object: its DN and its stored values (String, or Byte() for octet attributes).</summary>
    Friend Class DirObject
        Private _dn As String

        Public Property Dn As String
            Get
                Return _dn
            End Get
            Set(ByVal value As String)
                _dn = value
                Key = DirectoryStore.DnKey(value)
                Rdn = DirectoryStore.SplitDn(value)(0)
                ParentKey = DirectoryStore.DnKey(DirectoryStore.ParentDn(value))
            End Set
        End Property

        ''' <summary>The DN and the parent's DN, normalized and upper case, for lookups.</summary>
        Public Key As String, ParentKey As String, Rdn As String
        Public ReadOnly Attrs As New Dictionary(Of String, List(Of Object))(StringComparer.OrdinalIgnoreCase)

        Public Sub Add(ByVal name As String, ByVal value As Object)
            If Not Attrs.ContainsKey(name) Then Attrs(name) = New List(Of Object)
            Attrs(name).Add(value)
        End Sub

        Public Function Values(ByVal name As String) As List(Of Object)
            Dim l As List(Of Object) = Nothing
            Return If(Attrs.TryGetValue(name, l), l, New List(Of Object))
        End Function

        Public Function First(ByVal name As String) As Object
            Return Values(name).FirstOrDefault()
        End Function

        Public Function Text(ByVal name As String) As String
            Return If(TryCast(First(name), String), "")
        End Function

        Public Function Classes() As List(Of Object)
            Return Values("objectClass")
        End Function

        Public Function IsA(ByVal cls As String) As Boolean
            Return Classes().Any(Function(c) String.Equals(c, cls, StringComparison.OrdinalIgnoreCase))
        End Function
    End Class

    ''' <summary>An LDAP search filter (RFC 2254 text) parsed once and matched against directory objects.</summary>
    Friend Class LdapFilter
        Private Op As String
        Private Attr As String
        Private Raw As String
        Private ReadOnly Kids As New List(Of LdapFilter)
        Private _want As String, _isDn As Boolean

        Public Shared Function Parse(ByVal text As String) As LdapFilter
            Dim s As String = If(text, "").Trim()
            If s = "" Then s = "(objectClass=*)"
            If Not s.StartsWith("(") Then s = "(" & s & ")"
            Dim pos As Integer = 0
            Try
                Dim f As LdapFilter = ParseOne(s, pos)
                If s.Substring(pos).Trim() = "" Then Return f
            Catch ex As ArgumentOutOfRangeException
            Catch ex As IndexOutOfRangeException
            End Try
            Throw New ArgumentException("The (" & text & ") search filter is invalid.")
        End Function

        Private Shared Sub Skip(ByVal s As String, ByRef pos As Integer)
            While pos < s.Length AndAlso Char.IsWhiteSpace(s(pos))
                pos += 1
            End While
        End Sub

        Private Shared Function ParseOne(ByVal s As String, ByRef pos As Integer) As LdapFilter
            Skip(s, pos)
            If s(pos) <> "("c Then Throw New ArgumentOutOfRangeException()
            pos += 1
            Skip(s, pos)
            Dim f As New LdapFilter
            If "&|!(".IndexOf(s(pos)) >= 0 Then
                f.Op = If(s(pos) = "("c, "&", s(pos).ToString())
                If s(pos) <> "("c Then pos += 1
                Skip(s, pos)
                If f.Op = "!" AndAlso s(pos) <> "("c Then f.Kids.Add(ParseItem(s, pos))
                While s(pos) = "("c
                    f.Kids.Add(ParseOne(s, pos))
                    Skip(s, pos)
                End While
                If f.Kids.Count = 0 OrElse (f.Op = "!" AndAlso f.Kids.Count > 1) Then Throw New ArgumentOutOfRangeException()
            Else
                f = ParseItem(s, pos)
            End If
            Skip(s, pos)
            If s(pos) <> ")"c Then Throw New ArgumentOutOfRangeException()
            pos += 1
            Return f
        End Function

        Private Shared Function ParseItem(ByVal s As String, ByRef pos As Integer) As LdapFilter
            Dim e As Integer = s.IndexOf(")"c, pos)
            Dim item As String = s.Substring(pos, e - pos)
            pos = e
            Dim eq As Integer = item.IndexOf("="c)
            Dim f As New LdapFilter With {.Op = "=", .Raw = item.Substring(eq + 1)}
            If eq > 0 AndAlso "~<>:".IndexOf(item(eq - 1)) >= 0 Then
                ' Extensible matches (attr:oid:=value) are refused here as an invalid filter. AD
                ' accepts them, for instance its bitwise AND and OR matching rules on flag
                ' attributes such as userAccountControl or groupType, so a filter that works
                ' against AD fails in this stub.
                If item(eq - 1) = ":"c Then Throw New ArgumentOutOfRangeException()
                f.Op = item(eq - 1) & "="
                eq -= 1
            End If
            f.Attr = item.Substring(0, eq).Trim()
            If f.Attr = "" OrElse Not f.Attr.All(Function(ch) Char.IsLetterOrDigit(ch) OrElse ch = "-"c OrElse ch = "."c OrElse ch = ";"c) Then Throw New ArgumentOutOfRangeException()
            If f.Op = "=" AndAlso f.Raw = "*" Then
                f.Op = "*"
            ElseIf f.Op = "=" AndAlso f.Raw.Contains("*") Then
                f.Op = "sub"
            End If
            Return f
        End Function

        ''' <summary>Filter value text to octets: \xx escapes are bytes, the rest UTF-8.</summary>
        Private Shared Function Octets(ByVal raw As String) As Byte()
            Dim bytes As New List(Of Byte)
            Dim i As Integer = 0
            While i < raw.Length
                Dim b As Integer
                If raw(i) = "\"c AndAlso i + 2 < raw.Length AndAlso Integer.TryParse(raw.Substring(i + 1, 2), Globalization.NumberStyles.HexNumber, Nothing, b) Then
                    bytes.Add(CByte(b))
                    i += 3
                Else
                    bytes.AddRange(System.Text.Encoding.UTF8.GetBytes(raw(i).ToString()))
                    i += 1
                End If
            End While
            Return bytes.ToArray()
        End Function

        Private Shared Function Decode(ByVal raw As String) As String
            Return System.Text.Encoding.UTF8.GetString(Octets(raw)).ToUpperInvariant()
        End Function

        Public Function Match(ByVal o As DirObject) As Boolean
            Select Case Op
                Case "&" : Return Kids.All(Function(k) k.Match(o))
                Case "|" : Return Kids.Any(Function(k) k.Match(o))
                Case "!" : Return Not Kids(0).Match(o)
            End Select
            Dim vals As List(Of Object) = DirectoryStore.Values(o, Attr)
            If Op = "*" Then Return vals.Count > 0
            Return vals.Any(AddressOf MatchValue)
        End Function

        Private Function MatchValue(ByVal v As Object) As Boolean
            Dim syn As Char = DirectoryStore.Syntax(Attr)
            If TypeOf v Is Byte() Then
                Dim want As Byte() = Octets(Raw)
                If Raw.StartsWith("S-1-", StringComparison.OrdinalIgnoreCase) Then want = DirectoryStore.SidBytes(Raw)
                Return Op = "=" AndAlso want.SequenceEqual(CType(v, Byte()))
            End If
            Dim have As String = CStr(v).ToUpperInvariant()
            If Op = "sub" Then
                Dim parts As String() = Raw.Split("*"c).Select(AddressOf Decode).ToArray()
                If Not have.StartsWith(parts(0), StringComparison.Ordinal) Then Return False
                Dim at As Integer = parts(0).Length
                For i As Integer = 1 To parts.Length - 2
                    at = have.IndexOf(parts(i), at, StringComparison.Ordinal)
                    If at < 0 Then Return False
                    at += parts(i).Length
                Next
                Return have.Length - at >= parts.Last().Length AndAlso have.EndsWith(parts.Last(), StringComparison.Ordinal)
            End If
            If _want Is Nothing Then
                _want = Decode(Raw)
                If Attr.Equals("objectCategory", StringComparison.OrdinalIgnoreCase) AndAlso Not _want.Contains("=") Then _want = DirectoryStore.CategoryDn(_want)
                _isDn = syn = "d"c OrElse Attr.Equals("distinguishedName", StringComparison.OrdinalIgnoreCase) OrElse Attr.Equals("objectCategory", StringComparison.OrdinalIgnoreCase)
                If _isDn Then
                    Try
                        _want = DirectoryStore.DnKey(_want)
                    Catch ex As System.Runtime.InteropServices.COMException
                    End Try
                End If
                _want = _want.ToUpperInvariant()
            End If
            Dim cmp As Integer
            Dim a, b As Long
            If (syn = "i"c OrElse syn = "8"c) AndAlso Long.TryParse(have, a) AndAlso Long.TryParse(_want, b) Then
                cmp = a.CompareTo(b)
            Else
                ' Stored DNs are kept normalized, so their upper-case text is their key.
                cmp = String.CompareOrdinal(have, _want)
            End If
            Select Case Op
                Case ">=" : Return cmp >= 0
                Case "<=" : Return cmp <= 0
                Case Else : Return cmp = 0
            End Select
        End Function
    End Class

End Namespace
