' Stand-in for the mail server's administration library: keeps its records in memory.
Public Class SystemOption
    Inherits Record(Of SystemOption)

    Public Sub New()
        MyBase.New("Scope", "Query", "ValueName")
    End Sub

    Public Property Scope As Long
    Public Property Query As String
    Public Property ValueName As String
    Public Property Value As String

    Public Function SetOption() As Long
        Return Add(Replace:=True)
    End Function

    Public Function GetOption() As Long
        Return FindFirst()
    End Function
End Class
