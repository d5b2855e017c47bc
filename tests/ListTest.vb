Imports Xunit

<Collection("Server")>
Public Class ListTest
    Private ReadOnly Server As Server

    Public Sub New(ByVal Server As Server)
        Me.Server = Server
    End Sub

    Private Function Number(ByVal Method As String, ParamArray Args() As Object) As Long
        Return Server.Number("List", Method, Args)
    End Function

    Private Function Member(ByVal Method As String, ParamArray Args() As Object) As Long
        Return Server.Number("ListMember", Method, Args)
    End Function

    Private Function AddList(ByVal Postoffice As String, ByVal ListName As String, ByVal Status As Long, ByVal ListType As Long) As Long
        Return Number("AddList", "Postoffice", Postoffice, "ListName", ListName, "Description", ListName & " list", "Status", Status,
                      "ListType", ListType, "ModeratorAddress", "owner@" & Postoffice, "DefaultAddress", ListName & "@" & Postoffice)
    End Function

    Private Function Properties(ByVal Postoffice As String, ByVal ListName As String) As XElement
        Return Server.Call("List", "GetListObjectProperties", "Postoffice", Postoffice, "ListName", ListName)
    End Function

    <Fact>
    Public Sub AddsGetsListsAndRemovesLists()
        Assert.Equal(0L, AddList("jobs13", "", 1, 0))
        Assert.Equal(1L, AddList("jobs13", "news", 1, 1))
        Assert.Equal(1L, AddList("jobs13", "chat", 5, 7))
        Assert.Equal(0L, AddList("jobs13", "news", 1, 1))
        Assert.Equal(1L, Number("GetList", "Postoffice", "jobs13", "ListName", "news"))
        Dim Found = Properties("jobs13", "chat")
        Assert.Equal({"0"}, Values(Found, "ListStatus"))
        Assert.Equal({"0"}, Values(Found, "ListType"))
        Assert.Equal({"chat@jobs13"}, Values(Found, "ListAddress"))
        Assert.Equal(1L, AddList("jobs13", "fans", 1, 0))
        Assert.Equal(1L, Number("SetHeader", "Postoffice", "jobs13", "ListName", "news", "ListHeader", "News header"))
        Dim Listed = Server.Call("List", "ListList", "Postoffice", "jobs13", "ListName", "", "Top", 0, "MaxLength", 10)
        Assert.Equal({"news", "chat", "fans"}, Values(Listed, "ListName"))
        Listed = Server.Call("List", "ListList", "Postoffice", "jobs13", "ListName", "", "Top", 1, "MaxLength", 1)
        Assert.Equal({"chat"}, Values(Listed, "ListName"))
        Assert.Equal({"2"}, Values(Listed, "ListListResult"))

        Assert.Equal(1L, Number("RemoveList", "Postoffice", "jobs13", "ListName", "chat"))
        Assert.Equal(0L, Number("RemoveList", "Postoffice", "jobs13", "ListName", "chat"))
        Assert.Equal(0L, Number("GetList", "Postoffice", "jobs13", "ListName", "chat"))
    End Sub

    <Fact>
    Public Sub EditsTheSettingsThatAreSentAndKeepsTheRest()
        AddList("jobs14", "news", 1, 1)
        AddList("jobs14", "chat", 1, 0)
        Assert.Equal(1L, Number("EditList", "Postoffice", "jobs14", "ListName", "news", "NewDescription", "Daily news", "NewListType", -1,
                                "NewModeratorAddress", "editor@jobs14"))
        Dim Found = Properties("jobs14", "news")
        Assert.Equal({"Daily news"}, Values(Found, "Description"))
        Assert.Equal({"1"}, Values(Found, "ListType"))
        Assert.Equal({"1"}, Values(Found, "ListStatus"))
        Assert.Equal({"editor@jobs14"}, Values(Found, "ModeratorAddress"))
        Assert.Equal({"news@jobs14"}, Values(Found, "ListAddress"))

        Assert.Equal(1L, Number("EditListFull", "Postoffice", "jobs14", "ListName", "news", "NewStatus", 0, "NewSubjectPrefix", "[news]",
                                "NewMaxMessageSize", 2048, "NewDigestMode", -1))
        Found = Properties("jobs14", "news")
        Assert.Equal({"0"}, Values(Found, "ListStatus"))
        Assert.Equal({"[news]"}, Values(Found, "SubjectPrefix"))
        Assert.Equal({"2048"}, Values(Found, "MaxMessageSize"))
        Assert.Equal({"Daily news"}, Values(Found, "Description"))
        Assert.Equal({"chat list"}, Values(Properties("jobs14", "chat"), "Description"))

        Assert.Equal(0L, Number("EditList", "Postoffice", "jobs14", "ListName", "nothing", "NewDescription", "None"))
        Assert.Equal(0L, Number("EditListFull", "Postoffice", "jobs14", "ListName", "nothing", "NewDescription", "None"))
    End Sub

    <Fact>
    Public Sub SetsHeadersAndFooters()
        AddList("jobs15", "news", 1, 0)
        AddList("jobs15", "chat", 1, 0)
        Assert.Equal(1L, Number("SetHeader", "Postoffice", "jobs15", "ListName", "news", "ListHeader", "News follows"))
        Assert.Equal(1L, Number("SetFooter", "Postoffice", "jobs15", "ListName", "news", "ListFooter", "Unsubscribe here"))
        Assert.Equal(1L, Number("SetHeader", "Postoffice", "jobs15", "ListName", "chat", "ListHeader", "Chat follows"))
        Assert.Equal(0L, Number("SetHeader", "Postoffice", "jobs15", "ListName", "nothing", "ListHeader", "Lost"))
        Assert.Equal("News follows", Server.Text("List", "GetHeader", "Postoffice", "jobs15", "ListName", "news"))
        Assert.Equal("Unsubscribe here", Server.Text("List", "GetFooter", "Postoffice", "jobs15", "ListName", "news"))
        Assert.Equal("Chat follows", Server.Text("List", "GetHeader", "Postoffice", "jobs15", "ListName", "chat"))
    End Sub

    <Fact>
    Public Sub AddsGetsListsEditsAndRemovesListMembers()
        AddList("jobs16", "news", 1, 0)
        Assert.Equal(0L, Member("AddListMember", "PostOffice", "jobs16", "ListName", "nothing", "ListMemberAddress", "bob@jobs16.example"))
        Assert.Equal(1L, Member("AddListMember", "PostOffice", "jobs16", "ListName", "news", "ListMemberAddress", "bob@jobs16.example"))
        Assert.Equal(1L, Member("AddListMember", "PostOffice", "jobs16", "ListName", "news", "ListMemberAddress", "alice@jobs16.example"))
        Assert.Equal(0L, Member("AddListMember", "PostOffice", "jobs16", "ListName", "news", "ListMemberAddress", "bob@jobs16.example"))
        Assert.Equal(1L, Member("GetListMember", "PostOffice", "jobs16", "ListName", "news", "ListMemberAddress", "bob@jobs16.example"))
        Dim Found = Server.Call("ListMember", "GetListMemberObjectProperties", "PostOffice", "jobs16", "ListName", "news",
                                "ListMemberAddress", "alice@jobs16.example")
        Assert.Equal({"1"}, Values(Found, "Status"))
        Assert.Equal({"0"}, Values(Found, "ListMemberType"))
        Dim Listed = Server.Call("ListMember", "ListListMember", "PostOffice", "jobs16", "ListName", "news", "ListMemberAddress", "",
                                 "Status", -1, "ListMemberType", -1, "Top", 0, "MaxLength", 10)
        Assert.Equal({"bob@jobs16.example", "alice@jobs16.example"}, Values(Listed, "Address"))
        Listed = Server.Call("ListMember", "ListListMember", "PostOffice", "jobs16", "ListName", "news", "Status", -1, "ListMemberType", -1,
                             "Top", 1, "MaxLength", 1)
        Assert.Equal({"alice@jobs16.example"}, Values(Listed, "Address"))
        Listed = Server.Call("ListMember", "ListListMember", "PostOffice", "jobs16", "ListName", "news", "Status", -1, "ListMemberType", -1,
                             "Top", 0, "MaxLength", 1)
        Assert.Equal({"2"}, Values(Listed, "ListListMemberResult"))

        Assert.Equal(1L, Member("EditListMember", "PostOffice", "jobs16", "ListName", "news", "ListMemberAddress", "bob@jobs16.example",
                                "NewListMemberAddress", "robert@jobs16.example", "NewPostoffice", "jobs16", "NewListName", "news"))
        Assert.Equal(0L, Member("GetListMember", "PostOffice", "jobs16", "ListName", "news", "ListMemberAddress", "bob@jobs16.example"))
        Assert.Equal(1L, Member("GetListMember", "PostOffice", "jobs16", "ListName", "news", "ListMemberAddress", "robert@jobs16.example"))

        Assert.Equal(0L, Member("RemoveListMember", "PostOffice", "jobs16", "ListName", "nothing", "ListMemberAddress", "alice@jobs16.example"))
        Assert.Equal(1L, Member("RemoveListMember", "PostOffice", "jobs16", "ListName", "news", "ListMemberAddress", "alice@jobs16.example"))
        Assert.Equal(0L, Member("RemoveListMember", "PostOffice", "jobs16", "ListName", "news", "ListMemberAddress", "alice@jobs16.example"))
    End Sub
End Class
