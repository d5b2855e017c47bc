' Stand-in for the mail server's administration library: keeps its records in memory.
Public Class AddressMap
    Inherits Record(Of AddressMap)

    Public Sub New()
        MyBase.New("Account", "SourceAddress")
    End Sub

    Public Property Account As String
    Public Property SourceAddress As String
    Public Property DestinationAddress As String
    Public Property Scope As String
    Public Property Status As Long

    Public Function AddAddressMap() As Long
        Return Add()
    End Function

    Public Function GetAddressMap() As Long
        Return FindFirst()
    End Function

    Public Function FindFirstAddressMap() As Long
        Return FindFirst()
    End Function

    Public Function FindNextAddressMap() As Long
        Return FindNext()
    End Function

    Public Function RemoveAddressMap(ByVal Unused As Boolean) As Long
        Return Remove()
    End Function

    Public Function EditAddressMap(ParamArray NewValues() As Object) As Long
        Return Edit(NewValues, "Account", "SourceAddress", "DestinationAddress", "Scope", "Status")
    End Function
End Class
