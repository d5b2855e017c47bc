Imports Xunit

<Collection("Server")>
Public Class DomainTest
    Private ReadOnly Server As Server

    Public Sub New(ByVal Server As Server)
        Me.Server = Server
    End Sub

    Private Function Number(ByVal Method As String, ParamArray Args() As Object) As Long
        Return Server.Number("Domain", Method, Args)
    End Function

    Private Function AddDomain(ByVal DomainName As String, ByVal Status As Long) As Long
        Return Number("AddDomain", "AccountName", "jobs8", "DomainName", DomainName, "Status", Status, "RedirectionHosts", "",
                      "RedirectionStatus", 0)
    End Function

    Private Function Properties(ByVal DomainName As String) As XElement
        Return Server.Call("Domain", "GetDomainObjectProperties", "AccountName", "jobs8", "DomainName", DomainName)
    End Function

    <Fact>
    Public Sub AddsGetsListsEditsAndRemovesDomains()
        Assert.Equal(1L, AddDomain("north.jobs8.example", 1))
        Assert.Equal(1L, AddDomain("south.jobs8.example", 4))
        Assert.Equal(0L, AddDomain("north.jobs8.example", 1))
        Assert.Equal(1L, Number("GetDomain", "AccountName", "jobs8", "DomainName", "north.jobs8.example"))
        Assert.Equal({"0"}, Values(Properties("south.jobs8.example"), "Status"))
        Dim Listed = Server.Call("Domain", "ListDomain", "AccountName", "jobs8", "DomainName", "", "Status", -1, "DomainRedirectionHosts", "",
                                 "DomainRedirectionStatus", -1, "MailAddress", "", "Top", 0, "MaxLength", 10)
        Assert.Equal({"north.jobs8.example", "south.jobs8.example"}, Values(Listed, "DomainName"))
        Listed = Server.Call("Domain", "ListDomain", "AccountName", "jobs8", "Top", 1, "MaxLength", 1)
        Assert.Equal({"south.jobs8.example"}, Values(Listed, "DomainName"))
        Listed = Server.Call("Domain", "ListDomain", "AccountName", "jobs8", "Top", 0, "MaxLength", 1)
        Assert.Equal({"2"}, Values(Listed, "ListDomainResult"))

        Assert.Equal(1L, Number("EditDomain", "AccountName", "jobs8", "DomainName", "north.jobs8.example", "NewDomainName", "west.jobs8.example",
                                "NewStatus", 1, "NewRedirectionStatus", 1, "NewRedirectionHosts", "mx.example", "NewAccountName", "jobs8"))
        Assert.Equal(0L, Number("GetDomain", "AccountName", "jobs8", "DomainName", "north.jobs8.example"))
        Assert.Equal({"mx.example"}, Values(Properties("west.jobs8.example"), "DomainRedirectionHosts"))

        Assert.Equal(1L, Number("RemoveDomain", "AccountName", "jobs8", "DomainName", "south.jobs8.example"))
        Assert.Equal(0L, Number("RemoveDomain", "AccountName", "jobs8", "DomainName", "south.jobs8.example"))
    End Sub
End Class
