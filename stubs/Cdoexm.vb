' Stand-in for Exchange's CDOEXM mailbox interfaces: create, move and delete a user's mailbox and its mailbox rights, done on the stand-in directory.
Namespace CDOEXM

    Public Interface IMailboxStore
        ReadOnly Property HomeMDB As String
        Sub CreateMailbox(ByVal HomeMDBURL As String)
        Sub DeleteMailbox()
        Sub MoveMailbox(ByVal HomeMDBURL As String)
    End Interface

    ''' <summary>
    ''' Only MailboxRights is declared in this stub, whereas CDOEXM's IExchangeMailbox also carries
    ''' quota and delivery properties.
    ''' </summary>
    Public Interface IExchangeMailbox
        Property MailboxRights As Object
    End Interface

End Namespace

Namespace ActiveDs

    Partial Public Class DirectoryObject
        Implements CDOEXM.IMailboxStore, CDOEXM.IExchangeMailbox

        ' What Exchange's "Remove Exchange attributes" clears, besides every msExch* attribute.
        Private Const MailAttrs As String = "homeMDB|homeMTA|legacyExchangeDN|mailNickname|proxyAddresses|mail|mDBUseDefaults|mDBStorageQuota|mDBOverQuotaLimit|" &
            "mDBOverHardQuotaLimit|delivContLength|submissionContLength|authOrig|unauthOrig|publicDelegates|altRecipient|deliverAndRedirect|protocolSettings|textEncodedORAddress|showInAddressBook"

        Public ReadOnly Property HomeMDB As String Implements CDOEXM.IMailboxStore.HomeMDB
            Get
                Return CStr(Entry.Properties("homeMDB").Value)
            End Get
        End Property

        ''' <summary>Gives the user a mailbox in the store: homeMDB, home server, legacyExchangeDN, alias, mailbox GUID and rights; the directory stamps the addresses.</summary>
        Public Sub CreateMailbox(ByVal HomeMDBURL As String) Implements CDOEXM.IMailboxStore.CreateMailbox
            If Not Entry.Bind().IsA("user") Then Throw Stubs.DirectoryStore.ComError(Stubs.DirectoryStore.Failed, "Only a user can have a mailbox.")
            If Not String.IsNullOrEmpty(HomeMDB) Then Throw Stubs.DirectoryStore.ComError(Stubs.DirectoryStore.Failed, "The user already has a mailbox.")
            Dim store As Stubs.DirObject = MailStore(HomeMDBURL)
            Dim nick As String = CStr(Entry.Properties("mailNickname").Value)
            If String.IsNullOrEmpty(nick) Then nick = CStr(Entry.Properties("sAMAccountName").Value).Replace(" ", "")
            Dim sd As New SecurityDescriptor With {.Owner = "NT AUTHORITY\SELF", .Group = "NT AUTHORITY\SELF"}
            CType(sd.DiscretionaryAcl, AccessControlList).AddAce(New AccessControlEntry With {.Trustee = "NT AUTHORITY\SELF", .AccessMask = &H20001, .AceFlags = 2})
            Entry.Properties("homeMDB").Value = store.Dn
            Entry.Properties("msExchHomeServerName").Value = Ancestor(store, "msExchExchangeServer").Text("legacyExchangeDN")
            Entry.Properties("mailNickname").Value = nick
            Entry.Properties("legacyExchangeDN").Value = Ancestor(store, "msExchAdminGroup").Text("legacyExchangeDN") & "/cn=Recipients/cn=" & nick
            Entry.Properties("msExchMailboxGuid").Value = System.Guid.NewGuid().ToByteArray()
            Entry.Properties("msExchMailboxSecurityDescriptor").Value = sd
            Entry.Properties("mDBUseDefaults").Value = True
        End Sub

        Public Sub DeleteMailbox() Implements CDOEXM.IMailboxStore.DeleteMailbox
            If String.IsNullOrEmpty(HomeMDB) Then Throw Stubs.DirectoryStore.ComError(Stubs.DirectoryStore.Failed, "The user has no mailbox.")
            For Each name As String In Entry.Properties.PropertyNames.Cast(Of String)().ToList()
                If name.StartsWith("msExch", StringComparison.OrdinalIgnoreCase) OrElse MailAttrs.Split("|"c).Contains(name, StringComparer.OrdinalIgnoreCase) Then Entry.Properties(name).Clear()
            Next
        End Sub

        ''' <summary>
        ''' Only homeMDB and the home server are rewritten here, so no mailbox data moves between
        ''' stores, unlike CDOEXM's MoveMailbox, which moves the mailbox's content to the target
        ''' store.
        ''' </summary>
        Public Sub MoveMailbox(ByVal HomeMDBURL As String) Implements CDOEXM.IMailboxStore.MoveMailbox
            If String.IsNullOrEmpty(HomeMDB) Then Throw Stubs.DirectoryStore.ComError(Stubs.DirectoryStore.Failed, "The user has no mailbox.")
            Dim store As Stubs.DirObject = MailStore(HomeMDBURL)
            If Stubs.DirectoryStore.DnKey(store.Dn) = Stubs.DirectoryStore.DnKey(HomeMDB) Then Throw Stubs.DirectoryStore.ComError(Stubs.DirectoryStore.Failed, "The mailbox is already in that store.")
            Entry.Properties("homeMDB").Value = store.Dn
            Entry.Properties("msExchHomeServerName").Value = Ancestor(store, "msExchExchangeServer").Text("legacyExchangeDN")
        End Sub

        ''' <summary>The mailbox's rights (msExchMailboxSecurityDescriptor), kept on the user.</summary>
        Public Property MailboxRights As Object Implements CDOEXM.IExchangeMailbox.MailboxRights
            Get
                If String.IsNullOrEmpty(HomeMDB) Then Throw Stubs.DirectoryStore.ComError(Stubs.DirectoryStore.Failed, "The user has no mailbox.")
                Return If(Entry.Properties("msExchMailboxSecurityDescriptor").Value, New SecurityDescriptor)
            End Get
            Set(ByVal value As Object)
                Entry.Properties("msExchMailboxSecurityDescriptor").Value = value
            End Set
        End Property

        Private Shared Function MailStore(ByVal url As String) As Stubs.DirObject
            Dim store As Stubs.DirObject = Stubs.DirectoryStore.Find(System.DirectoryServices.DirectoryEntry.DnOf(url))
            If store Is Nothing OrElse Not store.IsA("msExchPrivateMDB") Then Throw Stubs.DirectoryStore.ComError(Stubs.DirectoryStore.NoSuchObject)
            Return store
        End Function

        Private Shared Function Ancestor(ByVal o As Stubs.DirObject, ByVal cls As String) As Stubs.DirObject
            Dim dn As String = o.Dn
            While dn <> ""
                Dim a As Stubs.DirObject = Stubs.DirectoryStore.Find(dn)
                If a IsNot Nothing AndAlso a.IsA(cls) Then Return a
                dn = Stubs.DirectoryStore.ParentDn(dn)
            End While
            Throw Stubs.DirectoryStore.ComError(Stubs.DirectoryStore.NoSuchObject)
        End Function
    End Class

End Namespace
