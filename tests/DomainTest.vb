Imports Xunit

''' <summary>
''' Runs one at a time with the other classes of the "Server" collection and shares their Server.
''' Every domain here belongs to the account domains, which no other test here uses.
''' </summary>
<Collection("Server")>
Public Class DomainTest
    Private ReadOnly Server As Server

    Public Sub New(ByVal Server As Server)
        Me.Server = Server
    End Sub

    Private Function Number(ByVal Method As String, ParamArray Args() As Object) As Long
        Return Server.Number("Domain", Method, Args)
    End Function

    ''' <summary>
    ''' Adds a domain under the account domains with no redirection hosts and redirection status 0.
    ''' It returns 1 when the domain is added, and the duplicate check below expects 0 for a name
    ''' already there.
    ''' </summary>
    Private Function AddDomain(ByVal DomainName As String, ByVal Status As Long) As Long
        Return Number("AddDomain", "AccountName", "domains", "DomainName", DomainName, "Status", Status, "RedirectionHosts", "",
                      "RedirectionStatus", 0)
    End Function

    Private Function Properties(ByVal DomainName As String) As XElement
        Return Server.Call("Domain", "GetDomainObjectProperties", "AccountName", "domains", "DomainName", DomainName)
    End Function

    <Fact>
    Public Sub AddsGetsListsEditsAndRemovesDomains()
        Assert.Equal(1L, AddDomain("north.domains.example", 1))
        Assert.Equal(1L, AddDomain("south.domains.example", 4))
        ' Adding north a second time gives 0, because that domain name is already stored.
        Assert.Equal(0L, AddDomain("north.domains.example", 1))
        Assert.Equal(1L, Number("GetDomain", "AccountName", "domains", "DomainName", "north.domains.example"))
        ' South was added with Status 4, yet the test expects its Status to read back as 0.
        Assert.Equal({"0"}, Values(Properties("south.domains.example"), "Status"))
        Dim Listed = Server.Call("Domain", "ListDomain", "AccountName", "domains", "DomainName", "", "Status", -1, "DomainRedirectionHosts", "",
                                 "DomainRedirectionStatus", -1, "MailAddress", "", "Top", 0, "MaxLength", 10)
        Assert.Equal({"north.domains.example", "south.domains.example"}, Values(Listed, "DomainName"))
        ' Only AccountName narrows these lists. Top 1 with MaxLength 1 gives south, the second
        ' domain added, and Top 0 with MaxLength 1 reports 2 matches in all.
        Listed = Server.Call("Domain", "ListDomain", "AccountName", "domains", "Top", 1, "MaxLength", 1)
        Assert.Equal({"south.domains.example"}, Values(Listed, "DomainName"))
        Listed = Server.Call("Domain", "ListDomain", "AccountName", "domains", "Top", 0, "MaxLength", 1)
        Assert.Equal({"2"}, Values(Listed, "ListDomainResult"))

        ' Renames north to west and turns on redirection to mx.example. Afterwards north is no
        ' longer found, and west carries the new hosts.
        Assert.Equal(1L, Number("EditDomain", "AccountName", "domains", "DomainName", "north.domains.example", "NewDomainName", "west.domains.example",
                                "NewStatus", 1, "NewRedirectionStatus", 1, "NewRedirectionHosts", "mx.example", "NewAccountName", "domains"))
        Assert.Equal(0L, Number("GetDomain", "AccountName", "domains", "DomainName", "north.domains.example"))
        Assert.Equal({"mx.example"}, Values(Properties("west.domains.example"), "DomainRedirectionHosts"))

        ' Removing south succeeds once, and the repeat gives 0.
        Assert.Equal(1L, Number("RemoveDomain", "AccountName", "domains", "DomainName", "south.domains.example"))
        Assert.Equal(0L, Number("RemoveDomain", "AccountName", "domains", "DomainName", "south.domains.example"))
    End Sub
End Class
