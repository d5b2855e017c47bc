Imports Xunit

''' <summary>
''' Runs one at a time with the other classes of the "Server" collection and shares their Server.
''' Every entry here sits under the post office named directory, which no other test here uses.
''' </summary>
<Collection("Server")>
Public Class DirectoryTest
    Private ReadOnly Server As Server

    Public Sub New(ByVal Server As Server)
        Me.Server = Server
    End Sub

    ''' <summary>
    ''' Calls a Directory method by name, with field names and values alternating, and returns its
    ''' number: 1 when done, 0 when nothing was done.
    ''' </summary>
    Private Function Number(ByVal Method As String, ParamArray Args() As Object) As Long
        Return Server.Number("Directory", Method, Args)
    End Function

    <Fact>
    Public Sub AddsGetsListsEditsAndRemovesDirectoryEntries()
        ' No DirectoryEntryID is given, so the stub's AddDirectory makes a fresh GUID for each new
        ' entry.
        Assert.Equal(1L, Number("AddDirectory", "PostOffice", "directory", "DisplayName", "Bob", "MailAddress", "bob@directory.example"))
        Assert.Equal(1L, Number("AddDirectory", "PostOffice", "directory", "DisplayName", "Alice", "MailAddress", "alice@directory.example"))
        Assert.Equal(0L, Number("AddDirectory", "PostOffice", "directory", "DisplayName", "Bob again", "MailAddress", "bob@directory.example"))
        Dim Listed = Server.Call("Directory", "ListDirectory", "Postoffice", "directory", "DisplayName", "", "DirectoryEntryID", "",
                                 "DirectoryLocatorID", "", "EntryType", 1, "MailAddress", "", "Top", 0, "MaxLength", 10)
        Assert.Equal({"Bob", "Alice"}, Values(Listed, "DisplayName"))
        ' Bob's generated ID is taken from the first listed row, and later steps use it to get,
        ' edit and remove him. It must differ from Alice's ID.
        Dim Bob = Values(Listed, "DirectoryEntryID")(0)
        Assert.NotEqual(Bob, Values(Listed, "DirectoryEntryID")(1))
        Listed = Server.Call("Directory", "ListDirectory", "Postoffice", "directory", "DirectoryEntryID", Bob, "EntryType", 1, "Top", 0, "MaxLength", 10)
        Assert.Equal({"Bob"}, Values(Listed, "DisplayName"))
        ' Top 1 with MaxLength 1 gives only Alice, the second entry. Top 0 with MaxLength 1 then
        ' reports 2, the count of all matches.
        Listed = Server.Call("Directory", "ListDirectory", "Postoffice", "directory", "EntryType", 1, "Top", 1, "MaxLength", 1)
        Assert.Equal({"Alice"}, Values(Listed, "DisplayName"))
        Listed = Server.Call("Directory", "ListDirectory", "Postoffice", "directory", "EntryType", 1, "Top", 0, "MaxLength", 1)
        Assert.Equal({"2"}, Values(Listed, "ListDirectoryResult"))
        Assert.Equal(1L, Number("GetDirectory", "PostOffice", "directory", "DirectoryEntryID", Bob))
        Assert.Equal(0L, Number("GetDirectory", "PostOffice", "directory", "DirectoryEntryID", "unknown"))

        ' Keeps Bob's ID but gives him a new mail address and display name. The properties read
        ' back by that ID must show both new values.
        Assert.Equal(1L, Number("EditDirectory", "PostOffice", "directory", "DirectoryEntryID", Bob, "NewDirectoryEntryID", Bob,
                                "NewEntryType", "1", "NewDirectoryLocatorID", "", "NewPostOffice", "directory",
                                "NewMailAddress", "robert@directory.example", "NewDisplayName", "Robert"))
        Dim Found = Server.Call("Directory", "GetDirectoryObjectProperties", "PostOffice", "directory", "DirectoryEntryID", Bob)
        Assert.Equal({"Robert"}, Values(Found, "DisplayName"))
        Assert.Equal({"robert@directory.example"}, Values(Found, "MailAddress"))

        ' The removal matches on the new mail address and the ID. The repeat finds nothing and
        ' gives 0.
        Assert.Equal(1L, Number("RemoveDirectory", "PostOffice", "directory", "MailAddress", "robert@directory.example", "DirectoryEntryID", Bob))
        Assert.Equal(0L, Number("RemoveDirectory", "PostOffice", "directory", "MailAddress", "robert@directory.example", "DirectoryEntryID", Bob))
    End Sub
End Class
