' Stand-in for the mail server's administration library: keeps its records in memory.
Public Class Group
    Inherits Record(Of Group)

    Public Sub New()
        MyBase.New("Postoffice", "GroupName")
    End Sub

    Public Property Postoffice As String
    Public Property GroupName As String
    Public Property GroupStatus As Long
    Public Property RecipientAddress As String

    Public Function AddGroup() As Long
        Return Add()
    End Function

    Public Function GetGroup() As Long
        Return FindFirst()
    End Function

    Public Function GetGroup(ByVal Postoffice As String, ByVal GroupName As String) As Long
        Me.Postoffice = Postoffice
        Me.GroupName = GroupName
        Return FindFirst()
    End Function

    Public Function FindFirstGroup() As Long
        Return FindFirst()
    End Function

    Public Function FindNextGroup() As Long
        Return FindNext()
    End Function

    Public Function RemoveGroup() As Long
        Return Remove()
    End Function

    Public Function EditGroup(ParamArray NewValues() As Object) As Long
        Return Edit(NewValues, "RecipientAddress", "Postoffice", "GroupName", "", "GroupStatus")
    End Function
End Class
