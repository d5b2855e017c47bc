Imports Xunit

''' <summary>
''' xUnit runs the classes of the "Server" collection one at a time and passes each one the same
''' Server through its constructor, so state held by the Server can outlive this test class. Every
''' map in this test is filed under the account addressmaps, which no other test here uses.
''' </summary>
<Collection("Server")>
Public Class AddressMapTest
    Private ReadOnly Server As Server

    Public Sub New(ByVal Server As Server)
        Me.Server = Server
    End Sub

    ''' <summary>
    ''' Calls an AddressMap method by name through Server.Number, with field names and values
    ''' alternating in Args, and returns its number. The tests read 1 as done and 0 as nothing
    ''' added, found, changed or removed.
    ''' </summary>
    Private Function Number(ByVal Method As String, ParamArray Args() As Object) As Long
        Return Server.Number("AddressMap", Method, Args)
    End Function

    ''' <summary>
    ''' Reads one map's properties as an XElement, looked up by source address. DestinationAddress
    ''' and Scope are blank and Status is -1, which the stub Record treats as matching any value, so
    ''' only the account and source address narrow the lookup.
    ''' </summary>
    Private Function Properties(ByVal SourceAddress As String) As XElement
        Return Server.Call("AddressMap", "GetAddressMapObjectProperties", "AccountName", "addressmaps", "SourceAddress", SourceAddress,
                           "DestinationAddress", "", "Scope", "", "Status", -1)
    End Function

    <Fact>
    Public Sub AddsGetsListsEditsAndRemovesAddressMaps()
        ' Bob is added first and Alice second. The list checks below expect the maps back in that
        ' order.
        Assert.Equal(1L, Number("AddAddressMap", "AccountName", "addressmaps", "SourceAddress", "[SMTP:bob@addressmaps.example]",
                                "DestinationAddress", "[SF:addressmaps/bob]", "Scope", "1", "Status", 1))
        Assert.Equal(1L, Number("AddAddressMap", "AccountName", "addressmaps", "SourceAddress", "[SMTP:alice@addressmaps.example]",
                                "DestinationAddress", "[SF:addressmaps/alice]", "Scope", "7", "Status", 1))
        Assert.Equal(1L, Number("GetAddressMap", "AccountName", "addressmaps", "SourceAddress", "[SMTP:bob@addressmaps.example]", "Scope", "", "Status", -1))
        Dim Found = Properties("[SMTP:alice@addressmaps.example]")
        Assert.Equal({"[SF:addressmaps/alice]"}, Values(Found, "DestinationAddress"))
        ' Alice was added with Scope 7, yet the test expects Scope to read back as 0.
        Assert.Equal({"0"}, Values(Found, "Scope"))
        Dim Listed = Server.Call("AddressMap", "ListAddressMap", "AccountName", "addressmaps", "SourceAddress", "", "DestinationAddress", "",
                                 "Scope", "", "Status", -1, "Top", 0, "MaxLength", 10)
        Assert.Equal({"[SMTP:bob@addressmaps.example]", "[SMTP:alice@addressmaps.example]"}, Values(Listed, "SourceAddress"))
        ' Top 1 with MaxLength 1 skips the first match and returns the next one, so of bob and
        ' alice only alice comes back.
        Listed = Server.Call("AddressMap", "ListAddressMap", "AccountName", "addressmaps", "Status", -1, "Top", 1, "MaxLength", 1)
        Assert.Equal({"[SMTP:alice@addressmaps.example]"}, Values(Listed, "SourceAddress"))
        ' Top 0 with MaxLength 1 returns one row, yet ListAddressMapResult must be 2. That is the
        ' count of all matching maps, not of the rows returned.
        Listed = Server.Call("AddressMap", "ListAddressMap", "AccountName", "addressmaps", "Status", -1, "Top", 0, "MaxLength", 1)
        Assert.Equal({"2"}, Values(Listed, "ListAddressMapResult"))

        ' Renames bob to robert and points him at a new destination. The properties read back
        ' under the new source address must show it.
        Assert.Equal(1L, Number("EditAddressMap", "AccountName", "addressmaps", "SourceAddress", "[SMTP:bob@addressmaps.example]", "DestinationAddress", "",
                                "Scope", "", "Status", -1, "NewAccountName", "addressmaps", "NewSourceAddress", "[SMTP:robert@addressmaps.example]",
                                "NewDestinationAddress", "[SF:addressmaps/robert]", "NewScope", "2", "NewStatus", 0))
        Assert.Equal({"[SF:addressmaps/robert]"}, Values(Properties("[SMTP:robert@addressmaps.example]"), "DestinationAddress"))
        ' The same edit on bob must now give 0, because after the rename no map has that source
        ' address.
        Assert.Equal(0L, Number("EditAddressMap", "AccountName", "addressmaps", "SourceAddress", "[SMTP:bob@addressmaps.example]", "DestinationAddress", "",
                                "Scope", "", "Status", -1, "NewAccountName", "addressmaps", "NewSourceAddress", "[SMTP:bob@addressmaps.example]",
                                "NewDestinationAddress", "[SF:addressmaps/bob]", "NewScope", "0", "NewStatus", 1))

        ' Removing alice gives 1 the first time and 0 the second time, once nothing matches.
        Assert.Equal(1L, Number("RemoveAddressMap", "AccountName", "addressmaps", "SourceAddress", "[SMTP:alice@addressmaps.example]",
                                "DestinationAddress", "", "Scope", "", "Status", -1))
        Assert.Equal(0L, Number("RemoveAddressMap", "AccountName", "addressmaps", "SourceAddress", "[SMTP:alice@addressmaps.example]",
                                "DestinationAddress", "", "Scope", "", "Status", -1))
    End Sub
End Class
