' Stand-in for ADSI's ActiveDs type library: large integers, security descriptors, ACLs, ACEs and the IADs object behind NativeObject and GetObject("LDAP://...").
Namespace ActiveDs

    Public Enum ADS_ACETYPE_ENUM
        ADS_ACETYPE_ACCESS_ALLOWED = 0
        ADS_ACETYPE_ACCESS_DENIED = 1
        ADS_ACETYPE_SYSTEM_AUDIT = 2
        ADS_ACETYPE_ACCESS_ALLOWED_OBJECT = 5
        ADS_ACETYPE_ACCESS_DENIED_OBJECT = 6
        ADS_ACETYPE_SYSTEM_AUDIT_OBJECT = 7
    End Enum

    Public Enum ADS_ACEFLAG_ENUM
        ADS_ACEFLAG_INHERIT_ACE = 2
        ADS_ACEFLAG_NO_PROPAGATE_INHERIT_ACE = 4
        ADS_ACEFLAG_INHERIT_ONLY_ACE = 8
        ADS_ACEFLAG_INHERITED_ACE = &H10
        ADS_ACEFLAG_VALID_INHERIT_FLAGS = &H1F
        ADS_ACEFLAG_SUCCESSFUL_ACCESS = &H40
        ADS_ACEFLAG_FAILED_ACCESS = &H80
    End Enum

    Public Enum ADS_FLAGTYPE_ENUM
        ADS_FLAG_OBJECT_TYPE_PRESENT = 1
        ADS_FLAG_INHERITED_OBJECT_TYPE_PRESENT = 2
    End Enum

    Public Enum ADS_RIGHTS_ENUM
        ADS_RIGHT_DS_CREATE_CHILD = 1
        ADS_RIGHT_DS_DELETE_CHILD = 2
        ADS_RIGHT_ACTRL_DS_LIST = 4
        ADS_RIGHT_DS_SELF = 8
        ADS_RIGHT_DS_READ_PROP = &H10
        ADS_RIGHT_DS_WRITE_PROP = &H20
        ADS_RIGHT_DS_DELETE_TREE = &H40
        ADS_RIGHT_DS_LIST_OBJECT = &H80
        ADS_RIGHT_DS_CONTROL_ACCESS = &H100
        ADS_RIGHT_DELETE = &H10000
        ADS_RIGHT_READ_CONTROL = &H20000
        ADS_RIGHT_WRITE_DAC = &H40000
        ADS_RIGHT_WRITE_OWNER = &H80000
        ADS_RIGHT_SYNCHRONIZE = &H100000
        ADS_RIGHT_ACCESS_SYSTEM_SECURITY = &H1000000
        ADS_RIGHT_GENERIC_ALL = &H10000000
        ADS_RIGHT_GENERIC_EXECUTE = &H20000000
        ADS_RIGHT_GENERIC_WRITE = &H40000000
        ADS_RIGHT_GENERIC_READ = &H80000000
    End Enum

    Public Interface IADsLargeInteger
        Property HighPart As Integer
        Property LowPart As Integer
    End Interface

    ''' <summary>An Integer8 value (pwdLastSet, accountExpires, uSNChanged...) as ADSI hands it over.</summary>
    <System.Runtime.InteropServices.ProgId("LargeInteger")>
    Public Class LargeInteger
        Implements IADsLargeInteger
        Private _value As Long

        Public Sub New()
        End Sub

        Public Sub New(ByVal value As Long)
            _value = value
        End Sub

        Public Property HighPart As Integer Implements IADsLargeInteger.HighPart
            Get
                Return CInt(_value >> 32)
            End Get
            Set(ByVal value As Integer)
                _value = (CLng(value) << 32) Or (_value And &HFFFFFFFFL)
            End Set
        End Property

        Public Property LowPart As Integer Implements IADsLargeInteger.LowPart
            Get
                Return BitConverter.ToInt32(BitConverter.GetBytes(_value), 0)
            End Get
            Set(ByVal value As Integer)
                _value = (_value And &HFFFFFFFF00000000L) Or (value And &HFFFFFFFFL)
            End Set
        End Property
    End Class

    Public Interface IADsSecurityDescriptor
        Property Revision As Integer
        Property Control As Integer
        Property Owner As String
        Property Group As String
        Property DiscretionaryAcl As Object
        Function CopySecurityDescriptor() As Object
    End Interface

    ''' <summary>A security descriptor; its ACEs name their trustees as ADSI does (CORP\name, NT AUTHORITY\SELF, Everyone).</summary>
    <System.Runtime.InteropServices.ProgId("SecurityDescriptor")>
    Public Class SecurityDescriptor
        Implements IADsSecurityDescriptor

        Private _text As String, _owner As String, _group As String
        Private _dacl As Object = New AccessControlList()

        Public Property Revision As Integer = 1 Implements IADsSecurityDescriptor.Revision
        Public Property Control As Integer = &H8C04 Implements IADsSecurityDescriptor.Control

        Public Property Owner As String Implements IADsSecurityDescriptor.Owner
            Get
                Expand()
                Return _owner
            End Get
            Set(ByVal value As String)
                Expand()
                _owner = value
            End Set
        End Property

        Public Property Group As String Implements IADsSecurityDescriptor.Group
            Get
                Expand()
                Return _group
            End Get
            Set(ByVal value As String)
                Expand()
                _group = value
            End Set
        End Property

        Public Property DiscretionaryAcl As Object Implements IADsSecurityDescriptor.DiscretionaryAcl
            Get
                Expand()
                Return _dacl
            End Get
            Set(ByVal value As Object)
                Expand()
                _dacl = value
            End Set
        End Property

        Public Function CopySecurityDescriptor() As Object Implements IADsSecurityDescriptor.CopySecurityDescriptor
            If _text IsNot Nothing Then Return FromText(_text)
            Return New SecurityDescriptor With {.Revision = Revision, .Control = Control, .Owner = Owner, .Group = Group,
                .DiscretionaryAcl = CType(DiscretionaryAcl, AccessControlList).CopyAccessList()}
        End Function

        ''' <summary>The stand-in's text form, O:sid G:sid D:(type;flags;mask;objectType;inheritedObjectType;sid)..., read when first used.</summary>
        Friend Shared Function FromText(ByVal text As String) As SecurityDescriptor
            Return New SecurityDescriptor With {._text = text}
        End Function

        Private Sub Expand()
            If _text Is Nothing Then Return
            Dim text As String = _text
            _text = Nothing
            Dim part = Function(tag As String, stopAt As String) As String
                           Dim i As Integer = text.IndexOf(tag, StringComparison.Ordinal)
                           If i < 0 Then Return Nothing
                           Dim e As Integer = text.IndexOf(stopAt, i, StringComparison.Ordinal)
                           Return text.Substring(i + 2, If(e < 0, text.Length, e) - i - 2)
                       End Function
            Dim o As String = part("O:", "G:"), g As String = part("G:", "D:")
            If o IsNot Nothing Then _owner = Stubs.DirectoryStore.SidToName(o)
            If g IsNot Nothing Then _group = Stubs.DirectoryStore.SidToName(g)
            For Each f As String() In Stubs.DirectoryStore.AceFields(text)
                Dim ace As New AccessControlEntry With {.AceType = CInt(f(0)), .AceFlags = Convert.ToInt32(f(1), 16), .AccessMask = Convert.ToInt32(f(2), 16),
                    .ObjectType = f(3), .InheritedObjectType = f(4), .Trustee = Stubs.DirectoryStore.SidToName(f(5))}
                ace.Flags = If(f(3) <> "", 1, 0) Or If(f(4) <> "", 2, 0)
                CType(_dacl, AccessControlList).AddAce(ace)
            Next
        End Sub

        ''' <summary>The text form; a trustee the directory cannot resolve is refused as ADSI refuses it.</summary>
        Friend Function ToText() As String
            If _text IsNot Nothing Then Return _text
            Dim sb As New System.Text.StringBuilder
            If Owner <> "" Then sb.Append("O:" & Sid(Owner))
            If Group <> "" Then sb.Append("G:" & Sid(Group))
            sb.Append("D:")
            For Each ace As AccessControlEntry In CType(DiscretionaryAcl, AccessControlList)
                Dim isObject As Boolean = ace.AceType >= 5
                sb.Append("(" & ace.AceType & ";0x" & Hex(ace.AceFlags).ToLowerInvariant() & ";0x" & Hex(ace.AccessMask).ToLowerInvariant() & ";" &
                          If(isObject, Bare(ace.ObjectType), "") & ";" & If(isObject, Bare(ace.InheritedObjectType), "") & ";" & Sid(ace.Trustee) & ")")
            Next
            Return sb.ToString()
        End Function

        Private Shared Function Sid(ByVal trustee As String) As String
            Dim s As String = Stubs.DirectoryStore.NameToSid(trustee)
            If s Is Nothing Then Throw Stubs.DirectoryStore.ComError(&H80070539, "The security ID structure is invalid.")
            Return s
        End Function

        Private Shared Function Bare(ByVal guid As String) As String
            Return If(guid, "").Trim("{"c, "}"c).ToLowerInvariant()
        End Function
    End Class

    ''' <summary>A DACL. For Each walks a copy, so RemoveAce inside the loop is safe.</summary>
    <System.Runtime.InteropServices.ProgId("AccessControlList")>
    Public Class AccessControlList
        Implements IEnumerable
        Private ReadOnly _aces As New List(Of AccessControlEntry)

        Public Property AclRevision As Integer = 4

        Public Sub AddAce(ByVal ace As Object)
            _aces.Add(CType(ace, AccessControlEntry))
        End Sub

        Public Sub RemoveAce(ByVal ace As Object)
            Dim a As AccessControlEntry = CType(ace, AccessControlEntry)
            Dim i As Integer = _aces.IndexOf(a)
            If i < 0 Then i = _aces.FindIndex(Function(x) x.SameAs(a))
            If i < 0 Then Throw Stubs.DirectoryStore.ComError(Stubs.DirectoryStore.Failed, "The ACE is not in the ACL.")
            _aces.RemoveAt(i)
        End Sub

        Public Function CopyAccessList() As Object
            Dim copy As New AccessControlList With {.AclRevision = AclRevision}
            For Each a As AccessControlEntry In _aces
                copy.AddAce(a.Copy())
            Next
            Return copy
        End Function

        Friend ReadOnly Property Aces As List(Of AccessControlEntry)
            Get
                Return _aces
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _aces.ToList().GetEnumerator()
        End Function
    End Class

    ''' <summary>An ACE as ADSI shows it; CreateObject("AccessControlEntry") makes a new one.</summary>
    <System.Runtime.InteropServices.ProgId("AccessControlEntry")>
    Public Class AccessControlEntry
        Private _objectType As String = "", _inheritedObjectType As String = ""

        Public Property AccessMask As Integer
        Public Property AceType As Integer
        Public Property AceFlags As Integer
        Public Property Flags As Integer
        Public Property Trustee As String

        ''' <summary>A GUID in ADSI's form, {XXXXXXXX-XXXX-...} upper case; "" when there is none.</summary>
        Public Property ObjectType As String
            Get
                Return _objectType
            End Get
            Set(ByVal value As String)
                _objectType = GuidText(value)
            End Set
        End Property

        Public Property InheritedObjectType As String
            Get
                Return _inheritedObjectType
            End Get
            Set(ByVal value As String)
                _inheritedObjectType = GuidText(value)
            End Set
        End Property

        Private Shared Function GuidText(ByVal value As String) As String
            If String.IsNullOrEmpty(value) Then Return ""
            Return New Guid(value).ToString("B").ToUpperInvariant()
        End Function

        Friend Function Copy() As AccessControlEntry
            Return CType(MemberwiseClone(), AccessControlEntry)
        End Function

        Friend Function SameAs(ByVal a As AccessControlEntry, Optional ByVal anyMask As Boolean = False) As Boolean
            Return (anyMask OrElse a.AccessMask = AccessMask) AndAlso a.AceType = AceType AndAlso a.AceFlags = AceFlags AndAlso a.ObjectType = ObjectType AndAlso
                a.InheritedObjectType = InheritedObjectType AndAlso
                (String.Equals(a.Trustee, Trustee, StringComparison.OrdinalIgnoreCase) OrElse
                 (Stubs.DirectoryStore.NameToSid(a.Trustee) IsNot Nothing AndAlso Stubs.DirectoryStore.NameToSid(a.Trustee) = Stubs.DirectoryStore.NameToSid(Trustee)))
        End Function
    End Class

    Public Interface IADsUser
        Property AccountDisabled As Boolean
        Property AccountExpirationDate As Date
        Property IsAccountLocked As Boolean
        Sub SetPassword(ByVal NewPassword As String)
    End Interface

    ''' <summary>
    ''' The ADSI object of a directory entry (IADs, IADsContainer, IADsUser, IADsGroup). It works on the entry's own
    ''' property cache, so what it sets lands with the entry's CommitChanges, as in ADSI.
    ''' </summary>
    Partial Public Class DirectoryObject
        Implements IADsUser
        Friend ReadOnly Entry As System.DirectoryServices.DirectoryEntry

        Friend Sub New(ByVal entry As System.DirectoryServices.DirectoryEntry)
            Me.Entry = entry
        End Sub

        ''' <summary>One value alone, several as Object(); an attribute without values is not in the cache.</summary>
        Public Function [Get](ByVal name As String) As Object
            Dim pv = Entry.Properties(name)
            If pv.Count = 0 Then Throw Stubs.DirectoryStore.ComError(Stubs.DirectoryStore.NotInCache)
            Return pv.Value
        End Function

        Public Sub Put(ByVal name As String, ByVal value As Object)
            Entry.Properties(name).Value = value
        End Sub

        ''' <summary>IADsContainer.MoveHere: moves (and renames, when newName is given) the object at sourceName into this container.</summary>
        Public Function MoveHere(ByVal sourceName As String, ByVal newName As String) As Object
            Dim source As New System.DirectoryServices.DirectoryEntry(sourceName, Entry.Username, Entry.Password, Entry.AuthenticationType)
            source.MoveTo(Entry, If(String.IsNullOrEmpty(newName), Nothing, newName))
            Return source.NativeObject
        End Function

        Public ReadOnly Property securityProtocol As Object
            Get
                Return [Get]("securityProtocol")
            End Get
        End Property

        Public Property AccountDisabled As Boolean Implements IADsUser.AccountDisabled
            Get
                Return (CInt(Entry.Properties("userAccountControl").Value) And 2) <> 0
            End Get
            Set(ByVal value As Boolean)
                Dim uac As Integer = CInt(Entry.Properties("userAccountControl").Value)
                Entry.Properties("userAccountControl").Value = If(value, uac Or 2, uac And Not 2)
            End Set
        End Property

        ''' <summary>accountExpires as a date; "never" (0 or the largest value) reads as 1/1/1970, as ADSI gives it.</summary>
        Public Property AccountExpirationDate As Date Implements IADsUser.AccountExpirationDate
            Get
                Dim li As IADsLargeInteger = TryCast(Entry.Properties("accountExpires").Value, IADsLargeInteger)
                If li Is Nothing Then Throw Stubs.DirectoryStore.ComError(Stubs.DirectoryStore.NotInCache)
                Dim ft As Long = (CLng(li.HighPart) << 32) Or (li.LowPart And &HFFFFFFFFL)
                If ft <= 0 OrElse ft = Long.MaxValue Then Return #1/1/1970#
                Return Date.FromFileTimeUtc(ft)
            End Get
            Set(ByVal value As Date)
                Entry.Properties("accountExpires").Value = New LargeInteger(If(value = #1/1/1970#, 0, DateTime.SpecifyKind(value, DateTimeKind.Utc).ToFileTimeUtc()))
            End Set
        End Property

        ''' <summary>Locked while lockoutTime is set; only unlocking (False) can be written.</summary>
        Public Property IsAccountLocked As Boolean Implements IADsUser.IsAccountLocked
            Get
                Dim li As IADsLargeInteger = TryCast(Entry.Properties("lockoutTime").Value, IADsLargeInteger)
                Return li IsNot Nothing AndAlso (li.HighPart <> 0 OrElse li.LowPart <> 0)
            End Get
            Set(ByVal value As Boolean)
                If value Then Throw Stubs.DirectoryStore.ComError(&H80005008, "One or more input parameters are invalid.")
                Entry.Properties("lockoutTime").Value = New LargeInteger(0)
            End Set
        End Property

        ''' <summary>Takes effect at once, as in ADSI; the domain's password policy applies.</summary>
        Public Sub SetPassword(ByVal NewPassword As String) Implements IADsUser.SetPassword
            Stubs.DirectoryStore.SetPassword(Entry.Bind(), NewPassword)
        End Sub

        ''' <summary>IADsGroup.Members: the member objects.</summary>
        Public Function Members() As Object
            ' This stub returns a plain List of the members' native objects. ADSI's
            ' IADsGroup.Members instead returns an IADsMembers collection object.
            Return Stubs.DirectoryStore.Values(Entry.Bind(), "member").Select(Function(dn) New System.DirectoryServices.DirectoryEntry(
                Entry.PathOf(CStr(dn)), Entry.Username, Entry.Password, Entry.AuthenticationType).NativeObject).ToList()
        End Function

        ''' <summary>IADsGroup.Add writes at once, as in ADSI.</summary>
        Public Sub Add(ByVal bstrNewItem As String)
            Dim group As Stubs.DirObject = Entry.Bind()
            Dim target As Stubs.DirObject = New System.DirectoryServices.DirectoryEntry(bstrNewItem).Bind()
            Dim members As New List(Of Object)(group.Values("member"))
            If members.Any(Function(m) Stubs.DirectoryStore.DnKey(CStr(m)) = Stubs.DirectoryStore.DnKey(target.Dn)) Then Throw Stubs.DirectoryStore.ComError(Stubs.DirectoryStore.ValueExists)
            members.Add(target.Dn)
            Stubs.DirectoryStore.Modify(group, New List(Of KeyValuePair(Of String, List(Of Object))) From {New KeyValuePair(Of String, List(Of Object))("member", members)})
        End Sub
    End Class

End Namespace
