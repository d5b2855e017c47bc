Imports Xunit

<Collection("Server")>
Public Class MailboxTest
    Private ReadOnly Server As Server

    Public Sub New(ByVal Server As Server)
        Me.Server = Server
    End Sub

    Private Function Number(ByVal Method As String, ParamArray Args() As Object) As Long
        Return Server.Number("WSMailbox", Method, Args)
    End Function

    Private Function Text(ByVal Method As String, ParamArray Args() As Object) As String
        Return Server.Text("WSMailbox", Method, Args)
    End Function

    ''' <summary>
    ''' Adds a mailbox with redirection off and an empty redirect address, so the tests vary only
    ''' name, status and limit.
    ''' </summary>
    Private Function AddMailbox(ByVal Postoffice As String, ByVal MailboxName As String, ByVal Status As Long, ByVal Limit As Long) As Long
        Return Number("AddMailbox", "Postoffice", Postoffice, "MailboxName", MailboxName, "Status", Status, "Limit", Limit,
                      "RedirectStatus", 0, "RedirectAddress", "")
    End Function

    <Fact>
    Public Sub AddsGetsListsEditsAndRemovesMailboxes()
        Assert.Equal(1L, AddMailbox("mailboxes", "bob", 1, 1000))
        ' alice is added with status 9, which is expected to read back as 0 below.
        Assert.Equal(1L, AddMailbox("mailboxes", "alice", 9, 500))
        Assert.Equal(0L, AddMailbox("mailboxes", "bob", 1, 1000))
        Assert.Equal(1L, Number("GetMailbox", "Postoffice", "mailboxes", "MailboxName", "bob"))
        Assert.Equal(0L, Number("GetMailbox", "Postoffice", "mailboxes", "MailboxName", "carol"))
        Dim Found = Server.Call("WSMailbox", "GetMailboxObjectProperties", "Postoffice", "mailboxes", "MailboxName", "alice")
        Assert.Equal({"0"}, Values(Found, "Status"))
        Assert.Equal({"500"}, Values(Found, "Limit"))
        ' ListMailbox takes no name filter, only Top and MaxLength, and returns mailboxes in the
        ' order they were added.
        Dim Listed = Server.Call("WSMailbox", "ListMailbox", "Postoffice", "mailboxes", "Top", 0, "MaxLength", 10)
        Assert.Equal({"bob", "alice"}, Values(Listed, "MailboxName"))
        Listed = Server.Call("WSMailbox", "ListMailbox", "Postoffice", "mailboxes", "Top", 1, "MaxLength", 1)
        Assert.Equal({"alice"}, Values(Listed, "MailboxName"))
        Listed = Server.Call("WSMailbox", "ListMailbox", "Postoffice", "mailboxes", "Top", 0, "MaxLength", 1)
        ' MaxLength 1 of 2 mailboxes gives ListMailboxResult 2.
        Assert.Equal({"2"}, Values(Listed, "ListMailboxResult"))

        ' The edit renames bob to robert; status 3 is expected to read back as 0, while the limit
        ' and redirect address take the new values.
        Assert.Equal(1L, Number("EditMailbox", "Postoffice", "mailboxes", "MailboxName", "bob", "NewMailboxName", "robert", "NewStatus", 3,
                                "NewSize", -1, "NewLimit", 2000, "NewRedirectStatus", -1, "NewRedirectAddress", "robert@example.org"))
        Found = Server.Call("WSMailbox", "GetMailboxObjectProperties", "Postoffice", "mailboxes", "MailboxName", "robert")
        Assert.Equal({"0"}, Values(Found, "Status"))
        Assert.Equal({"2000"}, Values(Found, "Limit"))
        Assert.Equal({"robert@example.org"}, Values(Found, "RedirectAddress"))

        Assert.Equal(1L, Number("RemoveMailbox", "Postoffice", "mailboxes", "MailboxName", "alice"))
        Assert.Equal(0L, Number("RemoveMailbox", "Postoffice", "mailboxes", "MailboxName", "alice"))
    End Sub

    <Fact>
    Public Sub SetsTheAutoResponderFromTheAddressMap()
        ' Both mailboxes exist, but only bob gets an address map entry below.
        AddMailbox("autoresponder", "bob", 1, 1000)
        AddMailbox("autoresponder", "alice", 1, 1000)
        Server.Number("AddressMap", "AddAddressMap", "AccountName", "autoresponder", "SourceAddress", "[SMTP:bob@example.org]",
                      "DestinationAddress", "[SF:autoresponder/bob]", "Scope", "0", "Status", 1)
        ' SetAutoResponderDetails takes a subject and a body; for alice, SetAutoResponderContents
        ' takes a raw header block, and the subject Holiday is expected to be read from it.
        Assert.Equal(1L, Number("SetAutoResponderDetails", "Postoffice", "autoresponder", "MailboxName", "bob", "Subject", "Away",
                                "MessageBody", "Back on Monday"))
        Assert.Equal(1L, Number("SetAutoResponderContents", "Postoffice", "autoresponder", "MailboxName", "alice",
                                "Header", "Subject: Holiday", "MessageBody", "Gone"))
        Assert.Equal("Away", Text("GetAutoResponderSubject", "Postoffice", "autoresponder", "MailboxName", "bob"))
        Assert.Equal("Holiday", Text("GetAutoResponderSubject", "Postoffice", "autoresponder", "MailboxName", "alice"))
        ' The contents for bob put the headers first and must end with the message body.
        Dim Contents = Text("GetAutoResponderContents", "Postoffice", "autoresponder", "MailboxName", "bob")
        Assert.Contains("From: bob@example.org", Contents)
        Assert.Contains("Reply-To: <bob@example.org>", Contents)
        Assert.EndsWith("Back on Monday", Contents)

        ' Status 1 turns bob's responder on; alice was never set and reads 0.
        Assert.Equal(1L, Number("SetAutoResponderStatus", "Postoffice", "autoresponder", "MailboxName", "bob", "Status", 1))
        Assert.Equal(1L, Number("GetAutoResponderStatus", "Postoffice", "autoresponder", "MailboxName", "bob"))
        Assert.Equal(0L, Number("GetAutoResponderStatus", "Postoffice", "autoresponder", "MailboxName", "alice"))
        ' A status of 7 is expected to read back as 0 rather than as on.
        Number("SetAutoResponderStatus", "Postoffice", "autoresponder", "MailboxName", "bob", "Status", 7)
        Assert.Equal(0L, Number("GetAutoResponderStatus", "Postoffice", "autoresponder", "MailboxName", "bob"))
    End Sub

    <Fact>
    Public Sub SetsSignatures()
        AddMailbox("signature", "bob", 1, 1000)
        AddMailbox("signature", "alice", 1, 1000)
        Assert.Equal(1L, Number("SetSignature", "Postoffice", "signature", "MailboxName", "bob", "NewSignature", "Bob, sales"))
        Assert.Equal(1L, Number("SetSignature", "Postoffice", "signature", "MailboxName", "alice", "NewSignature", "Alice"))
        ' Setting a signature on an unknown mailbox answers 0.
        Assert.Equal(0L, Number("SetSignature", "Postoffice", "signature", "MailboxName", "carol", "NewSignature", "Carol"))
        Assert.Equal("Bob, sales", Text("GetSignature", "Postoffice", "signature", "MailboxName", "bob"))
        Assert.Equal("Alice", Text("GetSignature", "Postoffice", "signature", "MailboxName", "alice"))

        ' The auto-signature methods name the postoffice Account, and GetAutoSignatureStatus takes
        ' Mailbox instead of MailboxName.
        Assert.Equal(1L, Number("SetAutoSignatureStatus", "Account", "signature", "MailboxName", "bob", "Status", 1))
        Assert.Equal(1L, Number("GetAutoSignatureStatus", "Account", "signature", "Mailbox", "bob"))
        Assert.Equal(0L, Number("GetAutoSignatureStatus", "Account", "signature", "Mailbox", "alice"))
    End Sub

    <Fact>
    Public Sub AnswersQuotaAndSize()
        AddMailbox("quota", "bob", 1, 5000)
        AddMailbox("quota", "alice", 1, 200)
        ' GetQuota answers the limit given at creation, and 0 for an unknown mailbox.
        Assert.Equal(5000L, Number("GetQuota", "Postoffice", "quota", "MailboxName", "bob"))
        Assert.Equal(200L, Number("GetQuota", "Postoffice", "quota", "MailboxName", "alice"))
        Assert.Equal(0L, Number("GetQuota", "Postoffice", "quota", "MailboxName", "carol"))
        ' A new mailbox starts with size 0.
        Assert.Equal(0L, Number("GetSize", "Postoffice", "quota", "MailboxName", "bob"))
        ' NewSize 1234 sets the size directly, while NewLimit -1 is expected to keep the quota at
        ' 5000, as the next two checks show.
        Number("EditMailbox", "Postoffice", "quota", "MailboxName", "bob", "NewMailboxName", "bob", "NewStatus", 1,
               "NewSize", 1234, "NewLimit", -1, "NewRedirectStatus", -1, "NewRedirectAddress", "")
        Assert.Equal(1234L, Number("GetSize", "Postoffice", "quota", "MailboxName", "bob"))
        Assert.Equal(5000L, Number("GetQuota", "Postoffice", "quota", "MailboxName", "bob"))
    End Sub
End Class
