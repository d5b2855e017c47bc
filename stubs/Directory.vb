' Stand-in for the mail server's administration library: keeps its records in memory.
Public Class Directory
    Inherits Record(Of Directory)

    Public Sub New()
        MyBase.New("Account", "MailAddress")
    End Sub

    Public Property Account As String
    Public Property DisplayName As String
    Public Property DirectoryEntryID As String
    Public Property DirectoryLocatorID As String
    Public Property EntryType As Long
    Public Property MailAddress As String

    Public Function AddDirectory() As Long
        If String.IsNullOrEmpty(DirectoryEntryID) Then DirectoryEntryID = Guid.NewGuid().ToString("N")
        Return Add()
    End Function

    Public Function GetDirectory() As Long
        Return FindFirst()
    End Function

    Public Function FindFirstDirectory() As Long
        Return FindFirst()
    End Function

    Public Function FindNextDirectory() As Long
        Return FindNext()
    End Function

    Public Function RemoveDirectory() As Long
        Return Remove()
    End Function

    Public Function EditDirectory(ParamArray NewValues() As Object) As Long
        Return Edit(NewValues, "DirectoryEntryID", "EntryType", "DirectoryLocatorID", "Account", "MailAddress", "DisplayName")
    End Function
End Class
