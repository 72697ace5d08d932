' Stand-in for System.DirectoryServices (entries, searches, ACL view) and System.DirectoryServices.ActiveDirectory.Domain, served by the stand-in directory.
Namespace System.DirectoryServices

    <Flags>
    Public Enum AuthenticationTypes
        None = 0
        Secure = 1
        Encryption = 2
        SecureSocketsLayer = 2
        ReadonlyServer = 4
        Anonymous = 16
        FastBind = 32
        Signing = 64
        Sealing = 128
        Delegation = 256
        ServerBind = 512
    End Enum

    Public Enum SearchScope
        Base = 0
        OneLevel = 1
        Subtree = 2
    End Enum

    <Flags>
    Public Enum ActiveDirectoryRights
        CreateChild = 1
        DeleteChild = 2
        ListChildren = 4
        Self = 8
        ReadProperty = 16
        WriteProperty = 32
        DeleteTree = 64
        ListObject = 128
        ExtendedRight = 256
        Delete = &H10000
        ReadControl = &H20000
        GenericExecute = &H20004
        GenericWrite = &H20028
        GenericRead = &H20094
        WriteDacl = &H40000
        WriteOwner = &H80000
        GenericAll = &HF01FF
        Synchronize = &H100000
        AccessSystemSecurity = &H1000000
    End Enum

    ''' <summary>
    ''' An entry of the stand-in directory. Paths are LDAP://[server/]DN, LDAP://[server/]RootDSE, or empty for the
    ''' domain; the server must be the one served. As in ADSI it binds on first use and keeps a property cache that
    ''' CommitChanges writes back.
    ''' </summary>
    Public Class DirectoryEntry
        Inherits ComponentModel.Component

        Private _path As String = ""
        Private _native As ActiveDs.DirectoryObject
        Private _security As ActiveDirectorySecurity
        Private _loaded As Boolean
        Private _disposed As Boolean
        Friend NewClass As String
        Friend ReadOnly Cache As New Dictionary(Of String, PropertyValueCollection)(StringComparer.OrdinalIgnoreCase)

        Public Sub New()
        End Sub

        Public Sub New(ByVal path As String)
            Me.Path = path
        End Sub

        Public Sub New(ByVal path As String, ByVal username As String, ByVal password As String)
            Me.New(path, username, password, AuthenticationTypes.Secure)
        End Sub

        Public Sub New(ByVal path As String, ByVal username As String, ByVal password As String, ByVal authenticationType As AuthenticationTypes)
            Me.Path = path
            Me.Username = username
            Me.Password = password
            Me.AuthenticationType = authenticationType
        End Sub

        ''' <summary>Wraps an ADSI object, such as the members Invoke("Members") hands out.</summary>
        Public Sub New(ByVal adsObject As Object)
            ' An argument that is not an ADSI object is taken here as a path string and bound as
            ' one; the public class does not do this and throws an ArgumentException for any
            ' object that does not implement IADs.
            Dim ads As ActiveDs.DirectoryObject = TryCast(adsObject, ActiveDs.DirectoryObject)
            If ads Is Nothing Then
                Path = CStr(adsObject)
            Else
                Path = ads.Entry.Path
                Username = ads.Entry.Username
                Password = ads.Entry.Password
                AuthenticationType = ads.Entry.AuthenticationType
            End If
        End Sub

        Public Property Path As String
            Get
                Return _path
            End Get
            Set(ByVal value As String)
                _path = If(value, "")
                Close()
            End Set
        End Property

        Public Property Username As String
        Public Property Password As String
        Public Property AuthenticationType As AuthenticationTypes = AuthenticationTypes.Secure

#Region "Binding"
        Private Shared Sub SplitPath(ByVal path As String, ByRef server As String, ByRef dn As String)
            server = ""
            dn = ""
            If path = "" OrElse path.Equals("LDAP:", StringComparison.OrdinalIgnoreCase) Then Return
            If Not path.StartsWith("LDAP://", StringComparison.OrdinalIgnoreCase) Then Throw New Runtime.InteropServices.COMException("Unknown error (0x80005000)", &H80005000)
            Dim rest As String = path.Substring(7)
            Dim slash As Integer = rest.IndexOf("/"c)
            If slash >= 0 AndAlso rest.Substring(0, slash).IndexOf("="c) < 0 Then
                server = rest.Substring(0, slash)
                rest = rest.Substring(slash + 1)
            ElseIf rest.IndexOf("="c) < 0 AndAlso Not rest.Equals("RootDSE", StringComparison.OrdinalIgnoreCase) Then
                server = rest
                rest = ""
            End If
            dn = If(rest.Equals("RootDSE", StringComparison.OrdinalIgnoreCase), Nothing, rest)
        End Sub

        ''' <summary>The DN part of an ADsPath (a bare DN is taken as it is).</summary>
        Friend Shared Function DnOf(ByVal path As String) As String
            If Not path.StartsWith("LDAP:", StringComparison.OrdinalIgnoreCase) Then Return path
            Dim server As String = Nothing, dn As String = Nothing
            SplitPath(path, server, dn)
            Return dn
        End Function

        ''' <summary>The DN this entry names (the domain's when the path names none), Nothing for RootDSE; checks the server.</summary>
        Friend Function Dn() As String
            If _disposed Then Throw New ObjectDisposedException(GetType(DirectoryEntry).Name)
            Dim server As String = Nothing, d As String = Nothing
            SplitPath(_path, server, d)
            Stubs.DirectoryStore.CheckServer(server)
            If d Is Nothing Then Return Nothing
            If d = "" Then Return Stubs.DirectoryStore.DomainDn()
            Dim o As Stubs.DirObject = Stubs.DirectoryStore.Find(d)
            Return If(o Is Nothing, Stubs.DirectoryStore.NormDn(d), o.Dn)
        End Function

        Friend Function Bind() As Stubs.DirObject
            Dim d As String = Dn()
            Dim o As Stubs.DirObject = If(d Is Nothing OrElse NewClass IsNot Nothing, Nothing, Stubs.DirectoryStore.Find(d))
            If o Is Nothing Then Throw Stubs.DirectoryStore.ComError(Stubs.DirectoryStore.NoSuchObject)
            Return o
        End Function

        ''' <summary>The path of another object through the same server as this entry.</summary>
        Friend Function PathOf(ByVal dn As String) As String
            Dim server As String = Nothing, d As String = Nothing
            SplitPath(_path, server, d)
            Return "LDAP://" & If(server = "", "", server & "/") & dn
        End Function

        Private Function IsRootDse() As Boolean
            Return Dn() Is Nothing
        End Function

        Friend Sub EnsureLoaded()
            If _loaded OrElse NewClass IsNot Nothing Then Return
            If IsRootDse() Then
                If Not Cache.ContainsKey("configurationNamingContext") Then
                    Cache("configurationNamingContext") = New PropertyValueCollection("configurationNamingContext", New List(Of Object) From {Stubs.DirectoryStore.ConfigDn()})
                End If
            Else
                Dim o As Stubs.DirObject = Bind()
                For Each n As String In Stubs.DirectoryStore.Names(o)
                    If Not Cache.ContainsKey(n) Then Cache(n) = New PropertyValueCollection(n, Stubs.DirectoryStore.Values(o, n))
                Next
            End If
            _loaded = True
        End Sub
#End Region

        ''' <summary>The RDN, e.g. CN=Ana Garcia.</summary>
        Public ReadOnly Property Name As String
            Get
                Dim d As String = Dn()
                Return If(d Is Nothing, "RootDSE", Stubs.DirectoryStore.SplitDn(d)(0))
            End Get
        End Property

        Public ReadOnly Property SchemaClassName As String
            Get
                If NewClass IsNot Nothing Then Return NewClass
                Return CStr(Bind().Classes().Last())
            End Get
        End Property

        Public ReadOnly Property Properties As PropertyCollection
            Get
                Return New PropertyCollection(Me)
            End Get
        End Property

        ''' <summary>The container of this object, bound with the same credentials.</summary>
        Public ReadOnly Property Parent As DirectoryEntry
            Get
                Return New DirectoryEntry(PathOf(Stubs.DirectoryStore.ParentDn(Bind().Dn)), Username, Password, AuthenticationType)
            End Get
        End Property

        Public ReadOnly Property Children As DirectoryEntries
            Get
                Return New DirectoryEntries(Me)
            End Get
        End Property

        ''' <summary>The ADSI object (IADs, IADsUser, IADsGroup and CDOEXM's mailbox interfaces) over this entry's cache.</summary>
        Public ReadOnly Property NativeObject As Object
            Get
                Bind()
                If _native Is Nothing Then _native = New ActiveDs.DirectoryObject(Me)
                Return _native
            End Get
        End Property

        ''' <summary>The object's ACL; changes made to it are written by CommitChanges.</summary>
        Public Property ObjectSecurity As ActiveDirectorySecurity
            Get
                If _security Is Nothing Then
                    Dim sd As ActiveDs.SecurityDescriptor = TryCast(Properties("nTSecurityDescriptor").Value, ActiveDs.SecurityDescriptor)
                    _security = New ActiveDirectorySecurity(If(sd Is Nothing, New ActiveDs.SecurityDescriptor, CType(sd.CopySecurityDescriptor(), ActiveDs.SecurityDescriptor)))
                End If
                Return _security
            End Get
            Set(ByVal value As ActiveDirectorySecurity)
                _security = value
                _security.Modified = True
            End Set
        End Property

        Public Sub CommitChanges()
            If NewClass Is Nothing AndAlso IsRootDse() Then Return
            Dim changes = Cache.Values.Where(Function(p) p.Changed).Select(Function(p) New KeyValuePair(Of String, List(Of Object))(p.PropertyName, p.Cast(Of Object)().ToList())).ToList()
            If _security IsNot Nothing AndAlso _security.Modified Then changes.Add(New KeyValuePair(Of String, List(Of Object))("nTSecurityDescriptor", New List(Of Object) From {_security.Sd}))
            If NewClass IsNot Nothing Then
                Stubs.DirectoryStore.Create(Dn(), NewClass, changes)
                NewClass = Nothing
                _loaded = False
            ElseIf changes.Count > 0 Then
                Stubs.DirectoryStore.Modify(Bind(), changes)
            End If
            For Each p As PropertyValueCollection In Cache.Values
                p.Changed = False
            Next
            If _security IsNot Nothing Then _security.Modified = False
        End Sub

        ''' <summary>Reloads the named attributes, the constructed ones (canonicalName, primaryGroupToken) included.</summary>
        Public Sub RefreshCache(ByVal propertyNames As String())
            Dim o As Stubs.DirObject = Bind()
            For Each n As String In propertyNames
                Cache(n) = New PropertyValueCollection(n, Stubs.DirectoryStore.Values(o, n, True))
            Next
        End Sub

        ''' <summary>Drops the property cache (pending changes included); the next use binds again.</summary>
        Public Sub Close()
            Cache.Clear()
            _loaded = False
            _security = Nothing
            _native = Nothing
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then Close()
            _disposed = True
            MyBase.Dispose(disposing)
        End Sub

        Public Sub MoveTo(ByVal newParent As DirectoryEntry)
            MoveTo(newParent, Nothing)
        End Sub

        Public Sub MoveTo(ByVal newParent As DirectoryEntry, ByVal newName As String)
            Dim o As Stubs.DirObject = Bind()
            Dim parentDn As String = newParent.Bind().Dn
            Stubs.DirectoryStore.Move(o, If(String.IsNullOrEmpty(newName), Stubs.DirectoryStore.SplitDn(o.Dn)(0), newName) & "," & parentDn)
            _path = PathOf(o.Dn)
            Close()
        End Sub

        Public Sub Rename(ByVal newName As String)
            Dim o As Stubs.DirObject = Bind()
            Stubs.DirectoryStore.Move(o, newName & "," & Stubs.DirectoryStore.ParentDn(o.Dn))
            _path = PathOf(o.Dn)
            Close()
        End Sub

        ''' <summary>Calls an ADSI method (SetPassword, Members, Add); errors come wrapped, as through COM.</summary>
        Public Function Invoke(ByVal methodName As String, ParamArray ByVal args As Object()) As Object
            Return Dispatch(methodName, Reflection.BindingFlags.InvokeMethod, args)
        End Function

        Public Function InvokeGet(ByVal propertyName As String) As Object
            Return Dispatch(propertyName, Reflection.BindingFlags.GetProperty, Nothing)
        End Function

        Public Sub InvokeSet(ByVal propertyName As String, ParamArray ByVal args As Object())
            Dispatch(propertyName, Reflection.BindingFlags.SetProperty, args)
        End Sub

        Private Function Dispatch(ByVal name As String, ByVal kind As Reflection.BindingFlags, ByVal args As Object()) As Object
            Dim native As ActiveDs.DirectoryObject = CType(NativeObject, ActiveDs.DirectoryObject)
            Try
                Return GetType(ActiveDs.DirectoryObject).InvokeMember(name, kind Or Reflection.BindingFlags.IgnoreCase Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance, Nothing, native, args)
            Catch ex As MissingMemberException When kind <> Reflection.BindingFlags.InvokeMethod
                ' Any attribute is a property of the ADSI object.
                Try
                    If kind = Reflection.BindingFlags.GetProperty Then Return native.Get(name)
                    native.Put(name, If(args.Length = 1, args(0), args))
                    Return Nothing
                Catch e As Exception
                    Throw New Reflection.TargetInvocationException(e)
                End Try
            End Try
        End Function
    End Class

    ''' <summary>The children of an entry.</summary>
    Public Class DirectoryEntries
        Implements IEnumerable
        Private ReadOnly _parent As DirectoryEntry

        Friend Sub New(ByVal parent As DirectoryEntry)
            _parent = parent
        End Sub

        ''' <summary>A new child (name is its RDN, e.g. CN=x); it is created by its CommitChanges.</summary>
        Public Function Add(ByVal name As String, ByVal schemaClassName As String) As DirectoryEntry
            Dim child As New DirectoryEntry(_parent.PathOf(name & "," & _parent.Bind().Dn), _parent.Username, _parent.Password, _parent.AuthenticationType)
            child.NewClass = schemaClassName
            Return child
        End Function

        ''' <summary>Deletes a child, which must be a leaf.</summary>
        Public Sub Remove(ByVal entry As DirectoryEntry)
            Dim o As Stubs.DirObject = entry.Bind()
            If Stubs.DirectoryStore.DnKey(Stubs.DirectoryStore.ParentDn(o.Dn)) <> Stubs.DirectoryStore.DnKey(_parent.Bind().Dn) Then Throw Stubs.DirectoryStore.ComError(Stubs.DirectoryStore.NoSuchObject)
            Stubs.DirectoryStore.Delete(o)
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Dim key As String = Stubs.DirectoryStore.DnKey(_parent.Bind().Dn)
            Return Stubs.DirectoryStore.Objects().Where(Function(o) o.ParentKey = key).
                Select(Function(o) New DirectoryEntry(_parent.PathOf(o.Dn), _parent.Username, _parent.Password, _parent.AuthenticationType)).ToList().GetEnumerator()
        End Function
    End Class

    ''' <summary>An entry's properties; reading one loads the cache (GetInfo) the first time.</summary>
    Public Class PropertyCollection
        Implements IEnumerable
        Private ReadOnly _entry As DirectoryEntry

        Friend Sub New(ByVal entry As DirectoryEntry)
            _entry = entry
        End Sub

        Default Public ReadOnly Property Item(ByVal propertyName As String) As PropertyValueCollection
            Get
                Dim pv As PropertyValueCollection = Nothing
                If _entry.Cache.TryGetValue(propertyName, pv) Then Return pv
                _entry.EnsureLoaded()
                If Not _entry.Cache.TryGetValue(propertyName, pv) Then
                    pv = New PropertyValueCollection(propertyName, Nothing)
                    _entry.Cache(propertyName) = pv
                End If
                Return pv
            End Get
        End Property

        Public Function Contains(ByVal propertyName As String) As Boolean
            Return Item(propertyName).Count > 0
        End Function

        Public ReadOnly Property Values As ICollection
            Get
                _entry.EnsureLoaded()
                Return _entry.Cache.Values.Where(Function(p) p.Count > 0).ToList()
            End Get
        End Property

        Public ReadOnly Property PropertyNames As ICollection
            Get
                Return Values.Cast(Of PropertyValueCollection)().Select(Function(p) p.PropertyName).ToList()
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return Values.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Values.GetEnumerator()
        End Function
    End Class

    ''' <summary>The values of one property, typed as ADSI types them; any change marks the property for CommitChanges.</summary>
    Public Class PropertyValueCollection
        Inherits CollectionBase
        Friend Changed As Boolean

        Public ReadOnly Property PropertyName As String

        Friend Sub New(ByVal name As String, ByVal stored As List(Of Object))
            PropertyName = name
            If stored IsNot Nothing Then
                For Each v As Object In stored
                    InnerList.Add(Stubs.DirectoryStore.ToAdsi(name, v))
                Next
            End If
        End Sub

        ''' <summary>Nothing for no value, the value alone, or Object() for several; setting an array sets several values.</summary>
        Public Property Value As Object
            Get
                Select Case Count
                    Case 0 : Return Nothing
                    Case 1 : Return InnerList(0)
                    Case Else : Return InnerList.ToArray()
                End Select
            End Get
            Set(ByVal value As Object)
                InnerList.Clear()
                Changed = True
                If value Is Nothing Then Return
                If TypeOf value Is Array AndAlso Not TypeOf value Is Byte() Then
                    For Each v As Object In CType(value, Array)
                        InnerList.Add(v)
                    Next
                Else
                    InnerList.Add(value)
                End If
            End Set
        End Property

        Default Public Property Item(ByVal index As Integer) As Object
            Get
                Return List(index)
            End Get
            Set(ByVal value As Object)
                List(index) = value
            End Set
        End Property

        Public Function Add(ByVal value As Object) As Integer
            Return List.Add(value)
        End Function

        Public Sub AddRange(ByVal value As Object())
            For Each v As Object In value
                List.Add(v)
            Next
        End Sub

        Public Function Contains(ByVal value As Object) As Boolean
            Return List.Contains(value)
        End Function

        Public Function IndexOf(ByVal value As Object) As Integer
            Return List.IndexOf(value)
        End Function

        Public Sub Insert(ByVal index As Integer, ByVal value As Object)
            List.Insert(index, value)
        End Sub

        Public Sub Remove(ByVal value As Object)
            List.Remove(value)
        End Sub

        Protected Overrides Sub OnClearComplete()
            Changed = True
        End Sub

        Protected Overrides Sub OnInsertComplete(ByVal index As Integer, ByVal value As Object)
            Changed = True
        End Sub

        Protected Overrides Sub OnRemoveComplete(ByVal index As Integer, ByVal value As Object)
            Changed = True
        End Sub

        Protected Overrides Sub OnSetComplete(ByVal index As Integer, ByVal oldValue As Object, ByVal newValue As Object)
            Changed = True
        End Sub
    End Class

    ''' <summary>LDAP searches of the stand-in directory: filter, scope, attributes to load.</summary>
    Public Class DirectorySearcher
        Inherits ComponentModel.Component

        Public Sub New()
        End Sub

        Public Sub New(ByVal searchRoot As DirectoryEntry)
            Me.SearchRoot = searchRoot
        End Sub

        Public Property SearchRoot As DirectoryEntry
        Public Property Filter As String = "(objectClass=*)"
        Public Property SearchScope As SearchScope = SearchScope.Subtree
        Public ReadOnly Property PropertiesToLoad As New Specialized.StringCollection
        Public Property PropertyNamesOnly As Boolean
        ''' <summary>The stand-in has no server size limit, so every page comes back at once.</summary>
        Public Property PageSize As Integer

        Public Function FindOne() As SearchResult
            Dim all As SearchResultCollection = FindAll()
            Return If(all.Count = 0, Nothing, all(0))
        End Function

        Public Function FindAll() As SearchResultCollection
            Dim root As DirectoryEntry = If(SearchRoot, New DirectoryEntry())
            Dim f As Stubs.LdapFilter = Stubs.LdapFilter.Parse(Filter)
            Dim found As List(Of Stubs.DirObject) = Stubs.DirectoryStore.Search(root.Bind(), SearchScope, f)
            Dim names As List(Of String) = PropertiesToLoad.Cast(Of String)().ToList()
            Return New SearchResultCollection(found.Select(Function(o) New SearchResult(root, o, names, PropertyNamesOnly)).ToList())
        End Function
    End Class

    Public Class SearchResult
        Private ReadOnly _root As DirectoryEntry

        Public ReadOnly Property Path As String
        Public ReadOnly Property Properties As New ResultPropertyCollection

        Friend Sub New(ByVal root As DirectoryEntry, ByVal o As Stubs.DirObject, ByVal names As List(Of String), ByVal namesOnly As Boolean)
            _root = root
            Path = root.PathOf(o.Dn)
            For Each n As String In If(names.Count = 0, Stubs.DirectoryStore.Names(o), names)
                Dim vals = Stubs.DirectoryStore.Values(o, n, True).Select(Function(v) Stubs.DirectoryStore.ToAdsi(n, v)).
                    Select(Function(v) If(TypeOf v Is ActiveDs.LargeInteger, CObj((CLng(CType(v, ActiveDs.LargeInteger).HighPart) << 32) Or (CType(v, ActiveDs.LargeInteger).LowPart And &HFFFFFFFFL)), v)).ToList()
                If namesOnly Then vals.Clear()
                If namesOnly OrElse vals.Count > 0 Then Properties.Add(n, vals)
            Next
            Properties.Add("adspath", New List(Of Object) From {Path})
        End Sub

        Public Function GetDirectoryEntry() As DirectoryEntry
            Return New DirectoryEntry(Path, _root.Username, _root.Password, _root.AuthenticationType)
        End Function
    End Class

    Public Class SearchResultCollection
        Implements IEnumerable, IDisposable
        Private ReadOnly _results As List(Of SearchResult)

        Friend Sub New(ByVal results As List(Of SearchResult))
            _results = results
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _results.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As SearchResult
            Get
                Return _results(index)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _results.GetEnumerator()
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class ResultPropertyCollection
        Inherits DictionaryBase

        Default Public ReadOnly Property Item(ByVal name As String) As ResultPropertyValueCollection
            Get
                Return If(CType(Dictionary(name.ToLowerInvariant()), ResultPropertyValueCollection), New ResultPropertyValueCollection(New List(Of Object)))
            End Get
        End Property

        Public ReadOnly Property PropertyNames As ICollection
            Get
                Return Dictionary.Keys
            End Get
        End Property

        Public ReadOnly Property Values As ICollection
            Get
                Return Dictionary.Values
            End Get
        End Property

        Public Function Contains(ByVal propertyName As String) As Boolean
            Return Dictionary.Contains(propertyName.ToLowerInvariant())
        End Function

        Friend Sub Add(ByVal name As String, ByVal values As List(Of Object))
            Dictionary(name.ToLowerInvariant()) = New ResultPropertyValueCollection(values)
        End Sub
    End Class

    Public Class ResultPropertyValueCollection
        Inherits ReadOnlyCollectionBase

        Friend Sub New(ByVal values As List(Of Object))
            InnerList.AddRange(values)
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Integer) As Object
            Get
                Return InnerList(index)
            End Get
        End Property

        Public Function Contains(ByVal value As Object) As Boolean
            Return InnerList.Contains(value)
        End Function

        Public Function IndexOf(ByVal value As Object) As Integer
            Return InnerList.IndexOf(value)
        End Function
    End Class

    Public Class ActiveDirectoryAccessRule
        Inherits Security.AccessControl.ObjectAccessRule

        Public Sub New(ByVal identity As Security.Principal.IdentityReference, ByVal adRights As ActiveDirectoryRights, ByVal type As Security.AccessControl.AccessControlType)
            Me.New(identity, adRights, type, Global.System.Guid.Empty)
        End Sub

        Public Sub New(ByVal identity As Security.Principal.IdentityReference, ByVal adRights As ActiveDirectoryRights, ByVal type As Security.AccessControl.AccessControlType, ByVal objectType As Guid)
            MyBase.New(identity, CInt(adRights), False, Security.AccessControl.InheritanceFlags.None, Security.AccessControl.PropagationFlags.None, objectType, Global.System.Guid.Empty, type)
        End Sub

        Friend Sub New(ByVal identity As Security.Principal.IdentityReference, ByVal accessMask As Integer, ByVal isInherited As Boolean, ByVal inheritance As Security.AccessControl.InheritanceFlags,
                       ByVal propagation As Security.AccessControl.PropagationFlags, ByVal objectType As Guid, ByVal inheritedObjectType As Guid, ByVal type As Security.AccessControl.AccessControlType)
            MyBase.New(identity, accessMask, isInherited, inheritance, propagation, objectType, inheritedObjectType, type)
        End Sub

        Public ReadOnly Property ActiveDirectoryRights As ActiveDirectoryRights
            Get
                Return CType(AccessMask, Global.System.DirectoryServices.ActiveDirectoryRights)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A view of an entry's ACL as .NET rules (Security.Principal.SecurityIdentifier or Security.Principal.NTAccount identities). The ACEs themselves stay
    ''' in the stand-in's own list, which CommitChanges writes back.
    ''' </summary>
    Public Class ActiveDirectorySecurity
        Inherits Security.AccessControl.DirectoryObjectSecurity
        Friend ReadOnly Sd As ActiveDs.SecurityDescriptor
        Friend Modified As Boolean

        Public Sub New()
            Me.New(New ActiveDs.SecurityDescriptor)
        End Sub

        Friend Sub New(ByVal sd As ActiveDs.SecurityDescriptor)
            Me.Sd = sd
        End Sub

        Private ReadOnly Property Aces As List(Of ActiveDs.AccessControlEntry)
            Get
                Return CType(Sd.DiscretionaryAcl, ActiveDs.AccessControlList).Aces
            End Get
        End Property

        Public Overrides ReadOnly Property AccessRightType As Type
            Get
                Return GetType(ActiveDirectoryRights)
            End Get
        End Property

        Public Overrides ReadOnly Property AccessRuleType As Type
            Get
                Return GetType(ActiveDirectoryAccessRule)
            End Get
        End Property

        Public Overrides ReadOnly Property AuditRuleType As Type
            Get
                ' Audit rules are not modelled in this stub. AuditRuleType names the generic
                ' ObjectAuditRule, and both AuditRuleFactory overloads throw
                ' NotSupportedException. The public class instead reports ActiveDirectoryAuditRule
                ' and builds one.
                Return GetType(Security.AccessControl.ObjectAuditRule)
            End Get
        End Property

        Public Overrides Function AccessRuleFactory(ByVal identityReference As Security.Principal.IdentityReference, ByVal accessMask As Integer, ByVal isInherited As Boolean,
                ByVal inheritanceFlags As Security.AccessControl.InheritanceFlags, ByVal propagationFlags As Security.AccessControl.PropagationFlags, ByVal type As Security.AccessControl.AccessControlType) As Security.AccessControl.AccessRule
            Return New ActiveDirectoryAccessRule(identityReference, accessMask, isInherited, inheritanceFlags, propagationFlags, Global.System.Guid.Empty, Global.System.Guid.Empty, type)
        End Function

        Public Overrides Function AccessRuleFactory(ByVal identityReference As Security.Principal.IdentityReference, ByVal accessMask As Integer, ByVal isInherited As Boolean,
                ByVal inheritanceFlags As Security.AccessControl.InheritanceFlags, ByVal propagationFlags As Security.AccessControl.PropagationFlags, ByVal type As Security.AccessControl.AccessControlType,
                ByVal objectType As Guid, ByVal inheritedObjectType As Guid) As Security.AccessControl.AccessRule
            Return New ActiveDirectoryAccessRule(identityReference, accessMask, isInherited, inheritanceFlags, propagationFlags, objectType, inheritedObjectType, type)
        End Function

        Public Overrides Function AuditRuleFactory(ByVal identityReference As Security.Principal.IdentityReference, ByVal accessMask As Integer, ByVal isInherited As Boolean,
                ByVal inheritanceFlags As Security.AccessControl.InheritanceFlags, ByVal propagationFlags As Security.AccessControl.PropagationFlags, ByVal flags As Security.AccessControl.AuditFlags) As Security.AccessControl.AuditRule
            Throw New NotSupportedException()
        End Function

        Public Overrides Function AuditRuleFactory(ByVal identityReference As Security.Principal.IdentityReference, ByVal accessMask As Integer, ByVal isInherited As Boolean,
                ByVal inheritanceFlags As Security.AccessControl.InheritanceFlags, ByVal propagationFlags As Security.AccessControl.PropagationFlags, ByVal flags As Security.AccessControl.AuditFlags,
                ByVal objectType As Guid, ByVal inheritedObjectType As Guid) As Security.AccessControl.AuditRule
            Throw New NotSupportedException()
        End Function

        ''' <summary>Merges the rights into an ACE that differs only in them, else adds the ACE (denies first).</summary>
        Public Overloads Sub AddAccessRule(ByVal rule As ActiveDirectoryAccessRule)
            Dim ace As ActiveDs.AccessControlEntry = ToAce(rule)
            Dim same As ActiveDs.AccessControlEntry = Aces.FirstOrDefault(Function(a) a.SameAs(ace, True))
            If same IsNot Nothing Then
                same.AccessMask = same.AccessMask Or ace.AccessMask
            Else
                Dim at As Integer = If(ace.AceType = 1 OrElse ace.AceType = 6, 0, Aces.FindIndex(Function(a) (a.AceFlags And &H10) <> 0))
                Aces.Insert(If(at < 0, Aces.Count, at), ace)
            End If
            Modified = True
        End Sub

        Public Overloads Sub RemoveAccessRuleSpecific(ByVal rule As ActiveDirectoryAccessRule)
            Dim ace As ActiveDs.AccessControlEntry = ToAce(rule)
            Aces.RemoveAll(Function(a) a.SameAs(ace))
            Modified = True
        End Sub

        Public Shadows Function GetAccessRules(ByVal includeExplicit As Boolean, ByVal includeInherited As Boolean, ByVal targetType As Type) As Security.AccessControl.AuthorizationRuleCollection
            Dim rules As New Security.AccessControl.AuthorizationRuleCollection
            For Each a As ActiveDs.AccessControlEntry In Aces
                Dim inherited As Boolean = (a.AceFlags And &H10) <> 0
                If If(inherited, Not includeInherited, Not includeExplicit) Then Continue For
                Dim sid As String = Stubs.DirectoryStore.NameToSid(a.Trustee)
                Dim id As Security.Principal.IdentityReference
                If sid IsNot Nothing AndAlso (targetType Is GetType(Security.Principal.SecurityIdentifier) OrElse a.Trustee.StartsWith("S-1-")) Then
                    id = New Security.Principal.SecurityIdentifier(sid)
                Else
                    id = New Security.Principal.NTAccount(a.Trustee)
                End If
                Dim inh As Security.AccessControl.InheritanceFlags = If((a.AceFlags And 2) <> 0, Security.AccessControl.InheritanceFlags.ContainerInherit, Security.AccessControl.InheritanceFlags.None) Or If((a.AceFlags And 1) <> 0, Security.AccessControl.InheritanceFlags.ObjectInherit, Security.AccessControl.InheritanceFlags.None)
                Dim prop As Security.AccessControl.PropagationFlags = If(inh = Security.AccessControl.InheritanceFlags.None, Security.AccessControl.PropagationFlags.None,
                    If((a.AceFlags And 4) <> 0, Security.AccessControl.PropagationFlags.NoPropagateInherit, Security.AccessControl.PropagationFlags.None) Or If((a.AceFlags And 8) <> 0, Security.AccessControl.PropagationFlags.InheritOnly, Security.AccessControl.PropagationFlags.None))
                rules.AddRule(New ActiveDirectoryAccessRule(id, a.AccessMask, inherited, inh, prop, GuidOf(a.ObjectType), GuidOf(a.InheritedObjectType),
                                                            If(a.AceType = 1 OrElse a.AceType = 6, Security.AccessControl.AccessControlType.Deny, Security.AccessControl.AccessControlType.Allow)))
            Next
            Return rules
        End Function

        Private Shared Function GuidOf(ByVal text As String) As Guid
            Return If(text = "", Global.System.Guid.Empty, New Guid(text))
        End Function

        Private Shared Function ToAce(ByVal rule As ActiveDirectoryAccessRule) As ActiveDs.AccessControlEntry
            Dim sid As Security.Principal.SecurityIdentifier = TryCast(rule.IdentityReference, Security.Principal.SecurityIdentifier)
            Dim isObject As Boolean = rule.ObjectType <> Global.System.Guid.Empty OrElse rule.InheritedObjectType <> Global.System.Guid.Empty
            Dim deny As Boolean = rule.AccessControlType = Security.AccessControl.AccessControlType.Deny
            Dim flags As Integer = If(rule.IsInherited, &H10, 0) Or If((rule.InheritanceFlags And Security.AccessControl.InheritanceFlags.ContainerInherit) <> 0, 2, 0) Or
                If((rule.InheritanceFlags And Security.AccessControl.InheritanceFlags.ObjectInherit) <> 0, 1, 0) Or If((rule.PropagationFlags And Security.AccessControl.PropagationFlags.NoPropagateInherit) <> 0, 4, 0) Or
                If((rule.PropagationFlags And Security.AccessControl.PropagationFlags.InheritOnly) <> 0, 8, 0)
            Return New ActiveDs.AccessControlEntry With {
                .Trustee = If(sid Is Nothing, rule.IdentityReference.Value, Stubs.DirectoryStore.SidToName(sid.Value)),
                .AccessMask = CInt(rule.ActiveDirectoryRights), .AceType = If(isObject, If(deny, 6, 5), If(deny, 1, 0)), .AceFlags = flags,
                .ObjectType = If(rule.ObjectType = Global.System.Guid.Empty, "", rule.ObjectType.ToString()),
                .InheritedObjectType = If(rule.InheritedObjectType = Global.System.Guid.Empty, "", rule.InheritedObjectType.ToString()),
                .Flags = If(rule.ObjectType <> Global.System.Guid.Empty, 1, 0) Or If(rule.InheritedObjectType <> Global.System.Guid.Empty, 2, 0)}
        End Function
    End Class

End Namespace

Namespace System.DirectoryServices.ActiveDirectory

    ''' <summary>The domain the stand-in serves (this machine's current domain).</summary>
    Public Class Domain
        Public ReadOnly Property Name As String

        Private Sub New(ByVal name As String)
            Me.Name = name
        End Sub

        Public Shared Function GetCurrentDomain() As Domain
            Return New Domain(Stubs.DirectoryStore.DnsName(Stubs.DirectoryStore.DomainDn()))
        End Function

        Public Function GetDirectoryEntry() As DirectoryEntry
            Return New DirectoryEntry("LDAP://" & Name & "/" & Stubs.DirectoryStore.DomainDn())
        End Function
    End Class

End Namespace
