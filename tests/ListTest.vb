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

    ''' <summary>
    ''' Derives every field AddList needs from the postoffice and list name, so that chat in lists
    ''' gets the default address chat@lists, which the tests then read back as ListAddress.
    ''' </summary>
    Private Function AddList(ByVal Postoffice As String, ByVal ListName As String, ByVal Status As Long, ByVal ListType As Long) As Long
        Return Number("AddList", "Postoffice", Postoffice, "ListName", ListName, "Description", ListName & " list", "Status", Status,
                      "ListType", ListType, "ModeratorAddress", "owner@" & Postoffice, "DefaultAddress", ListName & "@" & Postoffice)
    End Function

    ''' <summary>
    ''' Returns the whole GetListObjectProperties response, so a test can read several fields from
    ''' it with Values.
    ''' </summary>
    Private Function Properties(ByVal Postoffice As String, ByVal ListName As String) As XElement
        Return Server.Call("List", "GetListObjectProperties", "Postoffice", Postoffice, "ListName", ListName)
    End Function

    <Fact>
    Public Sub AddsGetsListsAndRemovesLists()
        ' An empty list name is refused with 0.
        Assert.Equal(0L, AddList("lists", "", 1, 0))
        Assert.Equal(1L, AddList("lists", "news", 1, 1))
        Assert.Equal(1L, AddList("lists", "chat", 5, 7))
        Assert.Equal(0L, AddList("lists", "news", 1, 1))
        Assert.Equal(1L, Number("GetList", "Postoffice", "lists", "ListName", "news"))
        ' chat was added with status 5 and type 7, yet both are expected to read back as 0.
        Dim Found = Properties("lists", "chat")
        Assert.Equal({"0"}, Values(Found, "ListStatus"))
        Assert.Equal({"0"}, Values(Found, "ListType"))
        Assert.Equal({"chat@lists"}, Values(Found, "ListAddress"))
        ' fans is added after the header work starts, and the listing below expects news, chat and
        ' fans in the order they were added.
        Assert.Equal(1L, AddList("lists", "fans", 1, 0))
        Assert.Equal(1L, Number("SetHeader", "Postoffice", "lists", "ListName", "news", "ListHeader", "News header"))
        Dim Listed = Server.Call("List", "ListList", "Postoffice", "lists", "ListName", "", "Top", 0, "MaxLength", 10)
        Assert.Equal({"news", "chat", "fans"}, Values(Listed, "ListName"))
        ' Top 1 with MaxLength 1 on three lists returns only chat, and ListListResult 2 marks the
        ' page as cut short.
        Listed = Server.Call("List", "ListList", "Postoffice", "lists", "ListName", "", "Top", 1, "MaxLength", 1)
        Assert.Equal({"chat"}, Values(Listed, "ListName"))
        Assert.Equal({"2"}, Values(Listed, "ListListResult"))

        Assert.Equal(1L, Number("RemoveList", "Postoffice", "lists", "ListName", "chat"))
        ' After removal, both RemoveList and GetList answer 0 for chat.
        Assert.Equal(0L, Number("RemoveList", "Postoffice", "lists", "ListName", "chat"))
        Assert.Equal(0L, Number("GetList", "Postoffice", "lists", "ListName", "chat"))
    End Sub

    <Fact>
    Public Sub EditsTheSettingsThatAreSentAndKeepsTheRest()
        AddList("listsettings", "news", 1, 1)
        AddList("listsettings", "chat", 1, 0)
        ' Only some New fields are sent: NewListType -1 and the omitted status are expected to
        ' keep their stored values, while the sent fields replace theirs.
        Assert.Equal(1L, Number("EditList", "Postoffice", "listsettings", "ListName", "news", "NewDescription", "Daily news", "NewListType", -1,
                                "NewModeratorAddress", "editor@listsettings"))
        Dim Found = Properties("listsettings", "news")
        Assert.Equal({"Daily news"}, Values(Found, "Description"))
        Assert.Equal({"1"}, Values(Found, "ListType"))
        Assert.Equal({"1"}, Values(Found, "ListStatus"))
        Assert.Equal({"editor@listsettings"}, Values(Found, "ModeratorAddress"))
        ' ListAddress stays news@listsettings because the edit does not rename the list.
        Assert.Equal({"news@listsettings"}, Values(Found, "ListAddress"))

        ' EditListFull also keeps fields that are left out or given as -1, so the description from
        ' the earlier EditList survives.
        Assert.Equal(1L, Number("EditListFull", "Postoffice", "listsettings", "ListName", "news", "NewStatus", 0, "NewSubjectPrefix", "[news]",
                                "NewMaxMessageSize", 2048, "NewDigestMode", -1))
        Found = Properties("listsettings", "news")
        Assert.Equal({"0"}, Values(Found, "ListStatus"))
        Assert.Equal({"[news]"}, Values(Found, "SubjectPrefix"))
        Assert.Equal({"2048"}, Values(Found, "MaxMessageSize"))
        Assert.Equal({"Daily news"}, Values(Found, "Description"))
        ' The chat list in the same postoffice must not be touched by the edits to news.
        Assert.Equal({"chat list"}, Values(Properties("listsettings", "chat"), "Description"))

        ' Both edit methods answer 0 for an unknown list.
        Assert.Equal(0L, Number("EditList", "Postoffice", "listsettings", "ListName", "nothing", "NewDescription", "None"))
        Assert.Equal(0L, Number("EditListFull", "Postoffice", "listsettings", "ListName", "nothing", "NewDescription", "None"))
    End Sub

    <Fact>
    Public Sub SetsHeadersAndFooters()
        AddList("headerfooter", "news", 1, 0)
        ' Headers and footers are kept per list, so setting chat's header must not replace the
        ' header of news.
        AddList("headerfooter", "chat", 1, 0)
        Assert.Equal(1L, Number("SetHeader", "Postoffice", "headerfooter", "ListName", "news", "ListHeader", "News follows"))
        Assert.Equal(1L, Number("SetFooter", "Postoffice", "headerfooter", "ListName", "news", "ListFooter", "Unsubscribe here"))
        Assert.Equal(1L, Number("SetHeader", "Postoffice", "headerfooter", "ListName", "chat", "ListHeader", "Chat follows"))
        Assert.Equal(0L, Number("SetHeader", "Postoffice", "headerfooter", "ListName", "nothing", "ListHeader", "Lost"))
        ' GetHeader and GetFooter answer text, so they go through Server.Text rather than Number.
        Assert.Equal("News follows", Server.Text("List", "GetHeader", "Postoffice", "headerfooter", "ListName", "news"))
        Assert.Equal("Unsubscribe here", Server.Text("List", "GetFooter", "Postoffice", "headerfooter", "ListName", "news"))
        Assert.Equal("Chat follows", Server.Text("List", "GetHeader", "Postoffice", "headerfooter", "ListName", "chat"))
    End Sub

    <Fact>
    Public Sub AddsGetsListsEditsAndRemovesListMembers()
        AddList("listmembers", "news", 1, 0)
        ' ListMember methods name the postoffice PostOffice and pick the list by ListName; adding
        ' to an unknown list answers 0.
        Assert.Equal(0L, Member("AddListMember", "PostOffice", "listmembers", "ListName", "nothing", "ListMemberAddress", "bob@listmembers.example"))
        Assert.Equal(1L, Member("AddListMember", "PostOffice", "listmembers", "ListName", "news", "ListMemberAddress", "bob@listmembers.example"))
        Assert.Equal(1L, Member("AddListMember", "PostOffice", "listmembers", "ListName", "news", "ListMemberAddress", "alice@listmembers.example"))
        Assert.Equal(0L, Member("AddListMember", "PostOffice", "listmembers", "ListName", "news", "ListMemberAddress", "bob@listmembers.example"))
        Assert.Equal(1L, Member("GetListMember", "PostOffice", "listmembers", "ListName", "news", "ListMemberAddress", "bob@listmembers.example"))
        Dim Found = Server.Call("ListMember", "GetListMemberObjectProperties", "PostOffice", "listmembers", "ListName", "news",
                                "ListMemberAddress", "alice@listmembers.example")
        ' A member added without a status or type is expected to read back with Status 1 and
        ' ListMemberType 0.
        Assert.Equal({"1"}, Values(Found, "Status"))
        Assert.Equal({"0"}, Values(Found, "ListMemberType"))
        ' With -1 given for Status and ListMemberType and an empty address, the list returns both
        ' members in the order they were added.
        Dim Listed = Server.Call("ListMember", "ListListMember", "PostOffice", "listmembers", "ListName", "news", "ListMemberAddress", "",
                                 "Status", -1, "ListMemberType", -1, "Top", 0, "MaxLength", 10)
        Assert.Equal({"bob@listmembers.example", "alice@listmembers.example"}, Values(Listed, "Address"))
        Listed = Server.Call("ListMember", "ListListMember", "PostOffice", "listmembers", "ListName", "news", "Status", -1, "ListMemberType", -1,
                             "Top", 1, "MaxLength", 1)
        Assert.Equal({"alice@listmembers.example"}, Values(Listed, "Address"))
        Listed = Server.Call("ListMember", "ListListMember", "PostOffice", "listmembers", "ListName", "news", "Status", -1, "ListMemberType", -1,
                             "Top", 0, "MaxLength", 1)
        ' MaxLength 1 of 2 members gives ListListMemberResult 2, the same cut-short mark as the
        ' other lists.
        Assert.Equal({"2"}, Values(Listed, "ListListMemberResult"))

        ' The edit moves bob's address to robert within the same postoffice and list, so the old
        ' address must then be gone.
        Assert.Equal(1L, Member("EditListMember", "PostOffice", "listmembers", "ListName", "news", "ListMemberAddress", "bob@listmembers.example",
                                "NewListMemberAddress", "robert@listmembers.example", "NewPostoffice", "listmembers", "NewListName", "news"))
        Assert.Equal(0L, Member("GetListMember", "PostOffice", "listmembers", "ListName", "news", "ListMemberAddress", "bob@listmembers.example"))
        Assert.Equal(1L, Member("GetListMember", "PostOffice", "listmembers", "ListName", "news", "ListMemberAddress", "robert@listmembers.example"))

        ' Removing from an unknown list answers 0 and must leave alice in place for the next call.
        Assert.Equal(0L, Member("RemoveListMember", "PostOffice", "listmembers", "ListName", "nothing", "ListMemberAddress", "alice@listmembers.example"))
        Assert.Equal(1L, Member("RemoveListMember", "PostOffice", "listmembers", "ListName", "news", "ListMemberAddress", "alice@listmembers.example"))
        Assert.Equal(0L, Member("RemoveListMember", "PostOffice", "listmembers", "ListName", "news", "ListMemberAddress", "alice@listmembers.example"))
    End Sub
End Class
