' Stand-in for the mail server's administration library: keeps its records in memory.
Public Class Postoffice
    Inherits Record(Of Postoffice)

    Public Sub New()
        MyBase.New("Name")
    End Sub

    Public Property Account As String
    Public Property Name As String
    Public Property Status As Long

    Public Function AddPostoffice() As Long
        Return Add()
    End Function

    Public Function GetPostoffice() As Long
        Return FindFirst()
    End Function

    Public Function FindFirstPostoffice() As Long
        Return FindFirst()
    End Function

    Public Function FindNextPostoffice() As Long
        Return FindNext()
    End Function

    Public Function RemovePostoffice() As Long
        Return Remove()
    End Function

    Public Function EditPostoffice(ParamArray NewValues() As Object) As Long
        Return Edit(NewValues, "Account", "Status", "Name")
    End Function
End Class
