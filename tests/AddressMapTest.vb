Imports Xunit

<Collection("Server")>
Public Class AddressMapTest
    Private ReadOnly Server As Server

    Public Sub New(ByVal Server As Server)
        Me.Server = Server
    End Sub

    Private Function Number(ByVal Method As String, ParamArray Args() As Object) As Long
        Return Server.Number("AddressMap", Method, Args)
    End Function

    Private Function Properties(ByVal SourceAddress As String) As XElement
        Return Server.Call("AddressMap", "GetAddressMapObjectProperties", "AccountName", "jobs9", "SourceAddress", SourceAddress,
                           "DestinationAddress", "", "Scope", "", "Status", -1)
    End Function

    <Fact>
    Public Sub AddsGetsListsEditsAndRemovesAddressMaps()
        Assert.Equal(1L, Number("AddAddressMap", "AccountName", "jobs9", "SourceAddress", "[SMTP:bob@jobs9.example]",
                                "DestinationAddress", "[SF:jobs9/bob]", "Scope", "1", "Status", 1))
        Assert.Equal(1L, Number("AddAddressMap", "AccountName", "jobs9", "SourceAddress", "[SMTP:alice@jobs9.example]",
                                "DestinationAddress", "[SF:jobs9/alice]", "Scope", "7", "Status", 1))
        Assert.Equal(1L, Number("GetAddressMap", "AccountName", "jobs9", "SourceAddress", "[SMTP:bob@jobs9.example]", "Scope", "", "Status", -1))
        Dim Found = Properties("[SMTP:alice@jobs9.example]")
        Assert.Equal({"[SF:jobs9/alice]"}, Values(Found, "DestinationAddress"))
        Assert.Equal({"0"}, Values(Found, "Scope"))
        Dim Listed = Server.Call("AddressMap", "ListAddressMap", "AccountName", "jobs9", "SourceAddress", "", "DestinationAddress", "",
                                 "Scope", "", "Status", -1, "Top", 0, "MaxLength", 10)
        Assert.Equal({"[SMTP:bob@jobs9.example]", "[SMTP:alice@jobs9.example]"}, Values(Listed, "SourceAddress"))
        Listed = Server.Call("AddressMap", "ListAddressMap", "AccountName", "jobs9", "Status", -1, "Top", 1, "MaxLength", 1)
        Assert.Equal({"[SMTP:alice@jobs9.example]"}, Values(Listed, "SourceAddress"))
        Listed = Server.Call("AddressMap", "ListAddressMap", "AccountName", "jobs9", "Status", -1, "Top", 0, "MaxLength", 1)
        Assert.Equal({"2"}, Values(Listed, "ListAddressMapResult"))

        Assert.Equal(1L, Number("EditAddressMap", "AccountName", "jobs9", "SourceAddress", "[SMTP:bob@jobs9.example]", "DestinationAddress", "",
                                "Scope", "", "Status", -1, "NewAccountName", "jobs9", "NewSourceAddress", "[SMTP:robert@jobs9.example]",
                                "NewDestinationAddress", "[SF:jobs9/robert]", "NewScope", "2", "NewStatus", 0))
        Assert.Equal({"[SF:jobs9/robert]"}, Values(Properties("[SMTP:robert@jobs9.example]"), "DestinationAddress"))
        Assert.Equal(0L, Number("EditAddressMap", "AccountName", "jobs9", "SourceAddress", "[SMTP:bob@jobs9.example]", "DestinationAddress", "",
                                "Scope", "", "Status", -1, "NewAccountName", "jobs9", "NewSourceAddress", "[SMTP:bob@jobs9.example]",
                                "NewDestinationAddress", "[SF:jobs9/bob]", "NewScope", "0", "NewStatus", 1))

        Assert.Equal(1L, Number("RemoveAddressMap", "AccountName", "jobs9", "SourceAddress", "[SMTP:alice@jobs9.example]",
                                "DestinationAddress", "", "Scope", "", "Status", -1))
        Assert.Equal(0L, Number("RemoveAddressMap", "AccountName", "jobs9", "SourceAddress", "[SMTP:alice@jobs9.example]",
                                "DestinationAddress", "", "Scope", "", "Status", -1))
    End Sub
End Class
