Imports Xunit

<Collection("Server")>
Public Class PostOfficeTest
    Private ReadOnly Server As Server

    Public Sub New(ByVal Server As Server)
        Me.Server = Server
    End Sub

    ''' <summary>
    ''' WSPostOffice methods name the account Account and the postoffice Name.
    ''' </summary>
    Private Function Number(ByVal Method As String, ParamArray Args() As Object) As Long
        Return Server.Number("WSPostOffice", Method, Args)
    End Function

    <Fact>
    Public Sub AddsGetsListsEditsAndRemovesPostoffices()
        Assert.Equal(1L, Number("AddPostoffice", "Account", "postoffices", "Name", "north.example", "Status", 1))
        ' south.example is added with status 7, which is expected to read back as 0.
        Assert.Equal(1L, Number("AddPostoffice", "Account", "postoffices", "Name", "south.example", "Status", 7))
        Assert.Equal(0L, Number("AddPostoffice", "Account", "postoffices", "Name", "north.example", "Status", 1))
        Assert.Equal(1L, Number("GetPostoffice", "Account", "postoffices", "Name", "north.example"))
        Dim Found = Server.Call("WSPostOffice", "GetPostofficeObjectProperties", "Account", "postoffices", "Name", "south.example")
        Assert.Equal({"0"}, Values(Found, "Status"))
        ' Postoffice is an empty filter here, so both postoffices come back in the order they were
        ' added.
        Dim Listed = Server.Call("WSPostOffice", "ListPostoffice", "Account", "postoffices", "Postoffice", "", "Top", 0, "MaxLength", 10)
        Assert.Equal({"north.example", "south.example"}, Values(Listed, "Name"))

        ' After the rename, lookups with an empty Account no longer find north.example but do find
        ' east.example, whose Account property reads back as its own name.
        Assert.Equal(1L, Number("EditPostoffice", "Account", "postoffices", "Name", "north.example", "NewName", "east.example", "NewStatus", 0))
        Assert.Equal(0L, Number("GetPostoffice", "Account", "", "Name", "north.example"))
        Found = Server.Call("WSPostOffice", "GetPostofficeObjectProperties", "Account", "", "Name", "east.example")
        Assert.Equal({"east.example"}, Values(Found, "Account"))
        Assert.Equal({"0"}, Values(Found, "Status"))

        Assert.Equal(1L, Number("RemovePostoffice", "Account", "postoffices", "Name", "south.example"))
        ' Removing the same postoffice again answers 0.
        Assert.Equal(0L, Number("RemovePostoffice", "Account", "postoffices", "Name", "south.example"))
    End Sub

    <Fact>
    Public Sub ListsMaxLengthPositionsAfterTopAndTellsAPartialReturn()
        ' Four postoffices in a fresh account, paging, keep the paging numbers easy to follow.
        For Each Name In {"a.paging", "b.paging", "c.paging", "d.paging"}
            Number("AddPostoffice", "Account", "paging", "Name", Name, "Status", 1)
        Next
        ' Top 2 skips a and b; MaxLength 1 returns only c, and result 2 says the page stopped
        ' before d.
        Dim Page = Server.Call("WSPostOffice", "ListPostoffice", "Account", "paging", "Postoffice", "", "Top", 2, "MaxLength", 1)
        Assert.Equal({"2"}, Values(Page, "ListPostofficeResult"))
        Assert.Equal({"c.paging"}, Values(Page, "Name"))
        ' MaxLength 2 from Top 2 reaches the last postoffice, so the result is 1.
        Page = Server.Call("WSPostOffice", "ListPostoffice", "Account", "paging", "Postoffice", "", "Top", 2, "MaxLength", 2)
        Assert.Equal({"1"}, Values(Page, "ListPostofficeResult"))
        Assert.Equal({"c.paging", "d.paging"}, Values(Page, "Name"))

        ' A negative MaxLength returns no names and reports 2.
        Page = Server.Call("WSPostOffice", "ListPostoffice", "Account", "paging", "Postoffice", "", "Top", 0, "MaxLength", -1)
        Assert.Equal({"2"}, Values(Page, "ListPostofficeResult"))
        Assert.Empty(Values(Page, "Name"))

        ' An account with no postoffices answers 0.
        Page = Server.Call("WSPostOffice", "ListPostoffice", "Account", "nobody", "Postoffice", "", "Top", 0, "MaxLength", 10)
        Assert.Equal({"0"}, Values(Page, "ListPostofficeResult"))
    End Sub
End Class
