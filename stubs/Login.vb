' Stand-in for the mail server's administration library: keeps its records in memory.
Public Class Login
    Inherits Record(Of Login)

    Public Sub New()
        MyBase.New("UserName")
    End Sub

    Public Property Account As String
    Public Property UserName As String
    Public Property Description As String
    Public Property LastAttempt As Long
    Public Property LastSuccessfulLogin As Long
    Public Property LoginAttempts As Long
    Public Property Password As String
    Public Property Rights As String
    Public Property Status As Long

    Public Shared Function IsValidPassword(ByVal Password As String, ByVal EncodingName As String) As Boolean
        Return Not String.IsNullOrEmpty(Password) AndAlso Not Password.Any(AddressOf Char.IsControl)
    End Function

    ' A user name with nothing before its "@" asks for every user name.
    Protected Overrides Function Criterion(Name As String, Value As Object) As Object
        If Name = "UserName" AndAlso CStr(Value).StartsWith("@") Then Return Nothing
        Return Value
    End Function

    Public Function AddLogin() As Long
        Return Add()
    End Function

    Public Function GetLogin() As Long
        Return FindFirst()
    End Function

    Public Function FindFirstLogin() As Long
        Return FindFirst()
    End Function

    Public Function FindNextLogin() As Long
        Return FindNext()
    End Function

    Public Function RemoveLogin() As Long
        Return Remove()
    End Function

    Public Function EditLogin(ParamArray NewValues() As Object) As Long
        Return Edit(NewValues, "UserName", "Status", "Password", "Account", "Description", "LastAttempt", "LastSuccessfulLogin", "LoginAttempts", "Rights")
    End Function
End Class
