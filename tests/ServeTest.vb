Imports Xunit

<Collection("Server")>
Public Class ServeTest
    Private ReadOnly Server As Server

    Public Sub New(ByVal Server As Server)
        Me.Server = Server
    End Sub

    <Fact>
    Public Sub EveryServiceAnswersItsWsdl()
        ' For each service listed here, the WSDL must parse with a definitions root and declare at
        ' least one operation; a new service needs its name added to this array.
        For Each Service In {"AddressMap", "Directory", "Domain", "Group", "GroupMember", "List", "ListMember",
                             "WSLogin", "WSMailbox", "WSPostOffice", "WSSystemOptions"}
            Dim Wsdl = Server.Wsdl(Service)
            Assert.Equal("definitions", Wsdl.Root.Name.LocalName)
            Assert.NotEmpty(Wsdl.Descendants().Where(Function(Item) Item.Name.LocalName = "operation"))
        Next
    End Sub
End Class
