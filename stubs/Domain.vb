' Stand-in for the mail server's administration library: keeps its records in memory.
Public Class Domain
    Inherits Record(Of Domain)

    Public Sub New()
        MyBase.New("DomainName")
    End Sub

    Public Property AccountName As String
    Public Property DomainName As String
    Public Property Status As Long
    Public Property DomainRedirectionHosts As String
    Public Property DomainRedirectionStatus As Long

    Public Function AddDomain() As Long
        Return Add()
    End Function

    Public Function GetDomain() As Long
        Return FindFirst()
    End Function

    Public Function FindFirstDomain() As Long
        Return FindFirst()
    End Function

    Public Function FindNextDomain() As Long
        Return FindNext()
    End Function

    Public Function RemoveDomain() As Long
        Return Remove()
    End Function

    Public Function EditDomain(ParamArray NewValues() As Object) As Long
        Return Edit(NewValues, "DomainName", "Status", "DomainRedirectionStatus", "DomainRedirectionHosts", "AccountName")
    End Function
End Class
