' Stand-in for the mail server's administration library: keeps its records in memory.
Public Class ListMember
    Inherits Record(Of ListMember)

    Public Sub New()
        MyBase.New("AccountName", "ListName", "Address")
    End Sub

    Public Property AccountName As String
    Public Property ListName As String
    Public Property Address As String
    Public Property Status As Long
    Public Property ListMemberType As Long

    Public Function AddListMember() As Long
        Return Add()
    End Function

    Public Function GetListMember() As Long
        Return FindFirst()
    End Function

    Public Function FindFirstListMember() As Long
        Return FindFirst()
    End Function

    Public Function FindNextListMember() As Long
        Return FindNext()
    End Function

    Public Function RemoveListMember() As Long
        Return Remove()
    End Function

    Public Function EditListMember(ParamArray NewValues() As Object) As Long
        Return Edit(NewValues, "Address", "AccountName", "ListName", "Status", "ListMemberType")
    End Function
End Class
