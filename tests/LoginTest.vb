Imports Xunit

<Collection("Server")>
Public Class LoginTest
    Private ReadOnly Server As Server

    Public Sub New(ByVal Server As Server)
        Me.Server = Server
    End Sub

    Private Function Number(ByVal Method As String, ParamArray Args() As Object) As Long
        Return Server.Number("WSLogin", Method, Args)
    End Function

    ''' <summary>
    ''' Every login goes into postoffice logins with USER rights and status 1; only the name and
    ''' password vary.
    ''' </summary>
    Private Function AddLogin(ByVal Username As String, ByVal Password As String) As Long
        Return Number("AddLogin", "PostOffice", "logins", "Username", Username, "Password", Password, "Description", Username,
                      "Status", 1, "Rights", "USER")
    End Function

    <Fact>
    Public Sub AddsGetsListsEditsAndRemovesLogins()
        ' Empty passwords and passwords that contain a tab are refused, and the refused adds must
        ' leave no bob behind, as the GetLogin check confirms.
        Assert.Equal(0L, AddLogin("bob", ""))
        Assert.Equal(0L, AddLogin("bob", "tab" & vbTab))
        Assert.Equal(0L, Number("GetLogin", "PostOffice", "logins", "Username", "bob"))
        Assert.Equal(1L, AddLogin("bob", "secret"))
        Assert.Equal(1L, AddLogin("alice@logins", "other"))
        Assert.Equal(0L, AddLogin("bob", "again"))
        Assert.Equal(1L, Number("GetLogin", "PostOffice", "logins", "Username", "bob"))
        ' alice was added as alice@logins and is found by the bare name alice, with UserName read
        ' back in full.
        Dim Found = Server.Call("WSLogin", "GetLoginObjectProperties", "PostOffice", "logins", "Username", "alice")
        Assert.Equal({"alice@logins"}, Values(Found, "UserName"))
        Assert.Equal({"other"}, Values(Found, "Password"))
        Dim Listed = Server.Call("WSLogin", "ListLogin", "PostOffice", "logins", "Username", "", "Top", 0, "MaxLength", 10)
        ' bob was added without a postoffice part but is listed as bob@logins, so names are
        ' expected to be stored with the postoffice.
        Assert.Equal({"bob@logins", "alice@logins"}, Values(Listed, "UserName"))
        Assert.Equal(1L, Number("GetLogin", "PostOffice", "logins", "Username", "alice@logins"))
        ' A non-empty Username filters the list down to that login.
        Listed = Server.Call("WSLogin", "ListLogin", "PostOffice", "logins", "Username", "alice@logins", "Top", 0, "MaxLength", 10)
        Assert.Equal({"alice@logins"}, Values(Listed, "UserName"))
        Listed = Server.Call("WSLogin", "ListLogin", "PostOffice", "logins", "Username", "", "Top", 1, "MaxLength", 1)
        Assert.Equal({"alice@logins"}, Values(Listed, "UserName"))
        Listed = Server.Call("WSLogin", "ListLogin", "PostOffice", "logins", "Username", "", "Top", 0, "MaxLength", 1)
        ' MaxLength 1 of 2 logins gives ListLoginResult 2.
        Assert.Equal({"2"}, Values(Listed, "ListLoginResult"))

        ' The edit renames bob to robert and changes his password and rights, after which bob no
        ' longer resolves.
        Assert.Equal(1L, Number("EditLogin", "PostOffice", "logins", "Username", "bob", "NewPostOffice", "logins", "NewUsername", "robert",
                                "NewPassword", "changed", "NewStatus", 0, "NewDescription", "Robert", "NewRights", "ADMIN"))
        Assert.Equal(0L, Number("GetLogin", "PostOffice", "logins", "Username", "bob"))
        Found = Server.Call("WSLogin", "GetLoginObjectProperties", "PostOffice", "logins", "Username", "robert")
        Assert.Equal({"changed"}, Values(Found, "Password"))
        Assert.Equal({"ADMIN"}, Values(Found, "Rights"))

        ' Removing by the short name alice succeeds and the full name then answers 0, so both
        ' forms must name the same login.
        Assert.Equal(1L, Number("RemoveLogin", "PostOffice", "logins", "Username", "alice"))
        Assert.Equal(0L, Number("RemoveLogin", "PostOffice", "logins", "Username", "alice@logins"))
    End Sub
End Class
