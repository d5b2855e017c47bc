Imports Xunit

''' <summary>
''' Classes in the "Server" collection share one Server, which xUnit passes to this constructor.
''' </summary>
<Collection("Server")>
Public Class SystemOptionsTest
    Private ReadOnly Server As Server

    Public Sub New(ByVal Server As Server)
        Me.Server = Server
    End Sub

    ''' <summary>
    ''' Both helpers pass scope 1, so reads see the values written here.
    ''' </summary>
    Private Function SetOption(ByVal ValueName As String, ByVal Value As String) As Long
        Return Server.Number("WSSystemOptions", "SetOption", "PostOffice", "options", "Scope", 1, "ValueName", ValueName, "Value", Value)
    End Function

    Private Function GetOption(ByVal ValueName As String) As String
        Return Server.Text("WSSystemOptions", "GetOption", "PostOffice", "options", "Scope", 1, "ValueName", ValueName)
    End Function

    <Fact>
    Public Sub SetsAndGetsOptions()
        Assert.Equal(1L, SetOption("Greeting", "Hello"))
        Assert.Equal(1L, SetOption("Colour", "blue"))
        ' Rewriting an existing name still returns 1, and the later read sees the newer value.
        Assert.Equal(1L, SetOption("Greeting", "Hi"))
        Assert.Equal("Hi", GetOption("Greeting"))
        Assert.Equal("blue", GetOption("Colour"))
        ' A name that was never set reads back as an empty string.
        Assert.Equal("", GetOption("Missing"))
    End Sub
End Class
