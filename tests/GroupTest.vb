Imports Xunit

<Collection("Server")>
Public Class GroupTest
    Private ReadOnly Server As Server

    Public Sub New(ByVal Server As Server)
        Me.Server = Server
    End Sub

    Private Function Number(ByVal Method As String, ParamArray Args() As Object) As Long
        Return Server.Number("Group", Method, Args)
    End Function

    Private Function Member(ByVal Method As String, ParamArray Args() As Object) As Long
        Return Server.Number("GroupMember", Method, Args)
    End Function

    <Fact>
    Public Sub AddsGetsListsEditsAndRemovesGroups()
        Assert.Equal(1L, Number("AddGroup", "Postoffice", "jobs11", "GroupName", "sales", "GroupStatus", 1))
        Assert.Equal(1L, Number("AddGroup", "Postoffice", "jobs11", "GroupName", "staff", "GroupStatus", 9))
        Assert.Equal(0L, Number("AddGroup", "Postoffice", "jobs11", "GroupName", "sales", "GroupStatus", 1))
        Assert.Equal(1L, Number("GetGroup", "Postoffice", "jobs11", "GroupName", "sales"))
        Dim Found = Server.Call("Group", "GetGroupObjectProperties", "Postoffice", "jobs11", "GroupName", "staff")
        Assert.Equal({"0"}, Values(Found, "GroupStatus"))
        Assert.Equal({"[SF:jobs11/staff]"}, Values(Found, "RecipientAddress"))
        Dim Listed = Server.Call("Group", "GroupList", "Postoffice", "jobs11", "GroupName", "", "Top", 0, "MaxLength", 10)
        Assert.Equal({"sales", "staff"}, Values(Listed, "GroupName"))
        Listed = Server.Call("Group", "GroupList", "Postoffice", "jobs11", "GroupName", "", "Top", 1, "MaxLength", 1)
        Assert.Equal({"staff"}, Values(Listed, "GroupName"))
        Listed = Server.Call("Group", "GroupList", "Postoffice", "jobs11", "GroupName", "", "Top", 0, "MaxLength", 1)
        Assert.Equal({"2"}, Values(Listed, "GroupListResult"))

        Assert.Equal(1L, Number("EditGroup", "Postoffice", "jobs11", "GroupName", "sales", "NewGroupName", "sellers", "NewGroupStatus", 0))
        Assert.Equal(0L, Number("GetGroup", "Postoffice", "jobs11", "GroupName", "sales"))
        Found = Server.Call("Group", "GetGroupObjectProperties", "Postoffice", "jobs11", "GroupName", "sellers")
        Assert.Equal({"[SF:jobs11/sellers]"}, Values(Found, "RecipientAddress"))

        Assert.Equal(1L, Number("RemoveGroup", "Postoffice", "jobs11", "GroupName", "staff"))
        Assert.Equal(0L, Number("RemoveGroup", "Postoffice", "jobs11", "GroupName", "staff"))
    End Sub

    <Fact>
    Public Sub AddsGetsListsEditsAndRemovesGroupMembers()
        Number("AddGroup", "Postoffice", "jobs12", "GroupName", "team", "GroupStatus", 1)
        Assert.Equal(0L, Member("AddGroupMember", "PostOffice", "jobs12", "Group", "nobody", "MemberAddress", "bob@jobs12.example"))
        Assert.Equal(1L, Member("AddGroupMember", "PostOffice", "jobs12", "Group", "team", "MemberAddress", "bob@jobs12.example"))
        Assert.Equal(1L, Member("AddGroupMember", "PostOffice", "jobs12", "Group", "team", "MemberAddress", "alice@jobs12.example"))
        Assert.Equal(0L, Member("AddGroupMember", "PostOffice", "jobs12", "Group", "team", "MemberAddress", "bob@jobs12.example"))
        Assert.Equal(1L, Member("GetGroupMember", "PostOffice", "jobs12", "Group", "team", "MemberAddress", "bob@jobs12.example"))
        Dim Found = Server.Call("GroupMember", "GetGroupMemberObjectProperties", "PostOffice", "jobs12", "Group", "team",
                                "MemberAddress", "alice@jobs12.example")
        Assert.Equal({"team"}, Values(Found, "Mailbox"))
        Dim Listed = Server.Call("GroupMember", "ListGroupMember", "PostOffice", "jobs12", "Group", "team", "MemberAddress", "",
                                 "Top", 0, "MaxLength", 10)
        Assert.Equal({"bob@jobs12.example", "alice@jobs12.example"}, Values(Listed, "Address"))
        Listed = Server.Call("GroupMember", "ListGroupMember", "PostOffice", "jobs12", "Group", "team", "Top", 1, "MaxLength", 1)
        Assert.Equal({"alice@jobs12.example"}, Values(Listed, "Address"))
        Listed = Server.Call("GroupMember", "ListGroupMember", "PostOffice", "jobs12", "Group", "team", "Top", 0, "MaxLength", 1)
        Assert.Equal({"2"}, Values(Listed, "ListGroupMemberResult"))

        Assert.Equal(0L, Member("EditGroupMember", "PostOffice", "jobs12", "Group", "nobody", "MemberAddress", "bob@jobs12.example",
                                "NewMemberAddress", "robert@jobs12.example", "NewPostoffice", "jobs12", "NewGroup", "team"))
        Assert.Equal(1L, Member("EditGroupMember", "PostOffice", "jobs12", "Group", "team", "MemberAddress", "bob@jobs12.example",
                                "NewMemberAddress", "robert@jobs12.example", "NewPostoffice", "jobs12", "NewGroup", "team"))
        Assert.Equal(0L, Member("GetGroupMember", "PostOffice", "jobs12", "Group", "team", "MemberAddress", "bob@jobs12.example"))
        Assert.Equal(1L, Member("GetGroupMember", "PostOffice", "jobs12", "Group", "team", "MemberAddress", "robert@jobs12.example"))

        Assert.Equal(1L, Member("RemoveGroupMember", "PostOffice", "jobs12", "Group", "team", "MemberAddress", "alice@jobs12.example"))
        Assert.Equal(0L, Member("RemoveGroupMember", "PostOffice", "jobs12", "Group", "team", "MemberAddress", "alice@jobs12.example"))
    End Sub
End Class
