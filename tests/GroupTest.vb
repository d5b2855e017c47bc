Imports Xunit

''' <summary>
''' The Server collection shares one running server across these classes, so this class keeps its
''' records in its own postoffices, groups and groupmembers, apart from the other tests.
''' </summary>
<Collection("Server")>
Public Class GroupTest
    Private ReadOnly Server As Server

    Public Sub New(ByVal Server As Server)
        Me.Server = Server
    End Sub

    ''' <summary>
    ''' Sends a Group web method through the shared server and reads the first value of its answer
    ''' as a number; the tests take 1 as success and 0 as refusal or not found.
    ''' </summary>
    Private Function Number(ByVal Method As String, ParamArray Args() As Object) As Long
        Return Server.Number("Group", Method, Args)
    End Function

    ''' <summary>
    ''' Like Number, but for the GroupMember service, whose methods name the postoffice PostOffice
    ''' with a capital O.
    ''' </summary>
    Private Function Member(ByVal Method As String, ParamArray Args() As Object) As Long
        Return Server.Number("GroupMember", Method, Args)
    End Function

    <Fact>
    Public Sub AddsGetsListsEditsAndRemovesGroups()
        Assert.Equal(1L, Number("AddGroup", "Postoffice", "groups", "GroupName", "sales", "GroupStatus", 1))
        Assert.Equal(1L, Number("AddGroup", "Postoffice", "groups", "GroupName", "staff", "GroupStatus", 9))
        ' A second add with a name that already exists answers 0 and does not replace the group.
        Assert.Equal(0L, Number("AddGroup", "Postoffice", "groups", "GroupName", "sales", "GroupStatus", 1))
        Assert.Equal(1L, Number("GetGroup", "Postoffice", "groups", "GroupName", "sales"))
        ' The staff group was added with status 9 but is expected to read back as 0, and its
        ' recipient address is built from the postoffice and the group name.
        Dim Found = Server.Call("Group", "GetGroupObjectProperties", "Postoffice", "groups", "GroupName", "staff")
        Assert.Equal({"0"}, Values(Found, "GroupStatus"))
        Assert.Equal({"[SF:groups/staff]"}, Values(Found, "RecipientAddress"))
        ' An empty GroupName does not filter; Top 0 with MaxLength 10 returns both groups in the
        ' order they were added.
        Dim Listed = Server.Call("Group", "GroupList", "Postoffice", "groups", "GroupName", "", "Top", 0, "MaxLength", 10)
        Assert.Equal({"sales", "staff"}, Values(Listed, "GroupName"))
        ' Top skips that many entries, so with two groups Top 1 and MaxLength 1 leave only the
        ' second one.
        Listed = Server.Call("Group", "GroupList", "Postoffice", "groups", "GroupName", "", "Top", 1, "MaxLength", 1)
        Assert.Equal({"staff"}, Values(Listed, "GroupName"))
        ' When MaxLength cuts the list short (1 of 2 groups), GroupListResult is expected to be 2.
        Listed = Server.Call("Group", "GroupList", "Postoffice", "groups", "GroupName", "", "Top", 0, "MaxLength", 1)
        Assert.Equal({"2"}, Values(Listed, "GroupListResult"))

        ' The edit renames sales to sellers, so the old name must stop resolving and the recipient
        ' address must follow the new name.
        Assert.Equal(1L, Number("EditGroup", "Postoffice", "groups", "GroupName", "sales", "NewGroupName", "sellers", "NewGroupStatus", 0))
        Assert.Equal(0L, Number("GetGroup", "Postoffice", "groups", "GroupName", "sales"))
        Found = Server.Call("Group", "GetGroupObjectProperties", "Postoffice", "groups", "GroupName", "sellers")
        Assert.Equal({"[SF:groups/sellers]"}, Values(Found, "RecipientAddress"))

        Assert.Equal(1L, Number("RemoveGroup", "Postoffice", "groups", "GroupName", "staff"))
        ' Removing the same group again checks that a missing group answers 0.
        Assert.Equal(0L, Number("RemoveGroup", "Postoffice", "groups", "GroupName", "staff"))
    End Sub

    <Fact>
    Public Sub AddsGetsListsEditsAndRemovesGroupMembers()
        ' The group is created without an assertion because only the member methods are under test
        ' here.
        Number("AddGroup", "Postoffice", "groupmembers", "GroupName", "team", "GroupStatus", 1)
        ' Adding a member to a group that does not exist answers 0.
        Assert.Equal(0L, Member("AddGroupMember", "PostOffice", "groupmembers", "Group", "nobody", "MemberAddress", "bob@groupmembers.example"))
        Assert.Equal(1L, Member("AddGroupMember", "PostOffice", "groupmembers", "Group", "team", "MemberAddress", "bob@groupmembers.example"))
        Assert.Equal(1L, Member("AddGroupMember", "PostOffice", "groupmembers", "Group", "team", "MemberAddress", "alice@groupmembers.example"))
        ' A member address that is already in the group answers 0.
        Assert.Equal(0L, Member("AddGroupMember", "PostOffice", "groupmembers", "Group", "team", "MemberAddress", "bob@groupmembers.example"))
        Assert.Equal(1L, Member("GetGroupMember", "PostOffice", "groupmembers", "Group", "team", "MemberAddress", "bob@groupmembers.example"))
        Dim Found = Server.Call("GroupMember", "GetGroupMemberObjectProperties", "PostOffice", "groupmembers", "Group", "team",
                                "MemberAddress", "alice@groupmembers.example")
        ' The Mailbox property of a member is expected to hold the group name, not the member
        ' address.
        Assert.Equal({"team"}, Values(Found, "Mailbox"))
        Dim Listed = Server.Call("GroupMember", "ListGroupMember", "PostOffice", "groupmembers", "Group", "team", "MemberAddress", "",
                                 "Top", 0, "MaxLength", 10)
        Assert.Equal({"bob@groupmembers.example", "alice@groupmembers.example"}, Values(Listed, "Address"))
        ' With no MemberAddress argument at all, the list is unfiltered; Top 1 skips bob and
        ' leaves alice.
        Listed = Server.Call("GroupMember", "ListGroupMember", "PostOffice", "groupmembers", "Group", "team", "Top", 1, "MaxLength", 1)
        Assert.Equal({"alice@groupmembers.example"}, Values(Listed, "Address"))
        Listed = Server.Call("GroupMember", "ListGroupMember", "PostOffice", "groupmembers", "Group", "team", "Top", 0, "MaxLength", 1)
        Assert.Equal({"2"}, Values(Listed, "ListGroupMemberResult"))

        ' An edit under an unknown group answers 0 and must leave bob in place for the next edit.
        Assert.Equal(0L, Member("EditGroupMember", "PostOffice", "groupmembers", "Group", "nobody", "MemberAddress", "bob@groupmembers.example",
                                "NewMemberAddress", "robert@groupmembers.example", "NewPostoffice", "groupmembers", "NewGroup", "team"))
        Assert.Equal(1L, Member("EditGroupMember", "PostOffice", "groupmembers", "Group", "team", "MemberAddress", "bob@groupmembers.example",
                                "NewMemberAddress", "robert@groupmembers.example", "NewPostoffice", "groupmembers", "NewGroup", "team"))
        Assert.Equal(0L, Member("GetGroupMember", "PostOffice", "groupmembers", "Group", "team", "MemberAddress", "bob@groupmembers.example"))
        Assert.Equal(1L, Member("GetGroupMember", "PostOffice", "groupmembers", "Group", "team", "MemberAddress", "robert@groupmembers.example"))

        Assert.Equal(1L, Member("RemoveGroupMember", "PostOffice", "groupmembers", "Group", "team", "MemberAddress", "alice@groupmembers.example"))
        ' Removing alice a second time answers 0 because she is already gone.
        Assert.Equal(0L, Member("RemoveGroupMember", "PostOffice", "groupmembers", "Group", "team", "MemberAddress", "alice@groupmembers.example"))
    End Sub
End Class
