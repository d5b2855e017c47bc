Imports Xunit

<Collection("Server")>
Public Class DirectoryTest
    Private ReadOnly Server As Server

    Public Sub New(ByVal Server As Server)
        Me.Server = Server
    End Sub

    Private Function Number(ByVal Method As String, ParamArray Args() As Object) As Long
        Return Server.Number("Directory", Method, Args)
    End Function

    <Fact>
    Public Sub AddsGetsListsEditsAndRemovesDirectoryEntries()
        Assert.Equal(1L, Number("AddDirectory", "PostOffice", "jobs10", "DisplayName", "Bob", "MailAddress", "bob@jobs10.example"))
        Assert.Equal(1L, Number("AddDirectory", "PostOffice", "jobs10", "DisplayName", "Alice", "MailAddress", "alice@jobs10.example"))
        Assert.Equal(0L, Number("AddDirectory", "PostOffice", "jobs10", "DisplayName", "Bob again", "MailAddress", "bob@jobs10.example"))
        Dim Listed = Server.Call("Directory", "ListDirectory", "Postoffice", "jobs10", "DisplayName", "", "DirectoryEntryID", "",
                                 "DirectoryLocatorID", "", "EntryType", 1, "MailAddress", "", "Top", 0, "MaxLength", 10)
        Assert.Equal({"Bob", "Alice"}, Values(Listed, "DisplayName"))
        Dim Bob = Values(Listed, "DirectoryEntryID")(0)
        Assert.NotEqual(Bob, Values(Listed, "DirectoryEntryID")(1))
        Listed = Server.Call("Directory", "ListDirectory", "Postoffice", "jobs10", "DirectoryEntryID", Bob, "EntryType", 1, "Top", 0, "MaxLength", 10)
        Assert.Equal({"Bob"}, Values(Listed, "DisplayName"))
        Listed = Server.Call("Directory", "ListDirectory", "Postoffice", "jobs10", "EntryType", 1, "Top", 1, "MaxLength", 1)
        Assert.Equal({"Alice"}, Values(Listed, "DisplayName"))
        Listed = Server.Call("Directory", "ListDirectory", "Postoffice", "jobs10", "EntryType", 1, "Top", 0, "MaxLength", 1)
        Assert.Equal({"2"}, Values(Listed, "ListDirectoryResult"))
        Assert.Equal(1L, Number("GetDirectory", "PostOffice", "jobs10", "DirectoryEntryID", Bob))
        Assert.Equal(0L, Number("GetDirectory", "PostOffice", "jobs10", "DirectoryEntryID", "unknown"))

        Assert.Equal(1L, Number("EditDirectory", "PostOffice", "jobs10", "DirectoryEntryID", Bob, "NewDirectoryEntryID", Bob,
                                "NewEntryType", "1", "NewDirectoryLocatorID", "", "NewPostOffice", "jobs10",
                                "NewMailAddress", "robert@jobs10.example", "NewDisplayName", "Robert"))
        Dim Found = Server.Call("Directory", "GetDirectoryObjectProperties", "PostOffice", "jobs10", "DirectoryEntryID", Bob)
        Assert.Equal({"Robert"}, Values(Found, "DisplayName"))
        Assert.Equal({"robert@jobs10.example"}, Values(Found, "MailAddress"))

        Assert.Equal(1L, Number("RemoveDirectory", "PostOffice", "jobs10", "MailAddress", "robert@jobs10.example", "DirectoryEntryID", Bob))
        Assert.Equal(0L, Number("RemoveDirectory", "PostOffice", "jobs10", "MailAddress", "robert@jobs10.example", "DirectoryEntryID", Bob))
    End Sub
End Class
