' Stand-in for the mail server's administration library: keeps its records in memory.
Public Class GroupMember
    Inherits Record(Of GroupMember)

    Public Sub New()
        MyBase.New("Postoffice", "Mailbox", "Address")
    End Sub

    Public Property Postoffice As String
    Public Property Mailbox As String
    Public Property Address As String

    Public Function AddGroupMember() As Long
        Return Add()
    End Function

    Public Function GetGroupMember() As Long
        Return FindFirst()
    End Function

    Public Function FindFirstGroupMember() As Long
        Return FindFirst()
    End Function

    Public Function FindNextGroupMember() As Long
        Return FindNext()
    End Function

    Public Function RemoveGroupMember() As Long
        Return Remove()
    End Function

    Public Function EditGroupMember(ParamArray NewValues() As Object) As Long
        Return Edit(NewValues, "Address", "Postoffice", "Mailbox")
    End Function
End Class
