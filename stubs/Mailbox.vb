' Stand-in for the mail server's administration library: keeps its records in memory.
Public Class Mailbox
    Inherits Record(Of Mailbox)

    Public Sub New()
        MyBase.New("Postoffice", "MailboxName")
    End Sub

    Public Property Postoffice As String
    Public Property MailboxName As String
    Public Property RedirectAddress As String
    Public Property RedirectStatus As Long
    Public Property Status As Long
    Public Property Limit As Long
    Public Property Size As Long

    ' Kept on the stored mailbox only: none of these is a property that callers read.
    Private AutoResponderHeader As String
    Private AutoResponderBody As String
    Private AutoResponderStatus As Long
    Private Signature As String
    Private AutoSignatureStatus As Long

    Public Function AddMailbox() As Long
        Return Add()
    End Function

    Public Function GetMailbox() As Long
        Return FindFirst()
    End Function

    Public Function FindFirstMailbox() As Long
        Return FindFirst()
    End Function

    Public Function FindNextMailbox() As Long
        Return FindNext()
    End Function

    Public Function RemoveMailbox() As Long
        Return Remove()
    End Function

    Public Function EditMailbox(ParamArray NewValues() As Object) As Long
        Return Edit(NewValues, "Postoffice", "MailboxName", "RedirectAddress", "RedirectStatus", "Status", "Limit", "Size")
    End Function

    Public Function GetQuota() As Long
        Dim Item = Match()
        Return If(Item Is Nothing, 0, Item.Limit)
    End Function

    Public Function GetSize() As Long
        Dim Item = Match()
        Return If(Item Is Nothing, 0, Item.Size)
    End Function

    Public Function GetMailboxStringValue(ByVal Name As String, ByVal DefaultValue As String, ByVal Unused As Boolean) As String
        Return DefaultValue
    End Function

    Public Function SetAutoResponderContents(ByVal Header As String, ByVal Body As String) As Long
        Return Update(Match(), Sub(Item)
                                   Item.AutoResponderHeader = Header
                                   Item.AutoResponderBody = Body
                               End Sub)
    End Function

    Public Function GetAutoResponderContents() As String
        Dim Item = Match()
        If Item Is Nothing OrElse Item.AutoResponderHeader Is Nothing Then Return ""
        Return Item.AutoResponderHeader & vbCrLf & vbCrLf & Item.AutoResponderBody
    End Function

    Public Function GetAutoResponderSubject() As String
        Dim Item = Match()
        If Item Is Nothing OrElse Item.AutoResponderHeader Is Nothing Then Return ""
        For Each Line In Item.AutoResponderHeader.Split({vbCrLf, vbLf}, StringSplitOptions.None)
            If Line.StartsWith("Subject: ") Then Return Line.Substring(9)
        Next
        Return ""
    End Function

    Public Function SetAutoResponderStatus(ByVal Enabled As Boolean) As Long
        Return Update(Match(), Sub(Item) Item.AutoResponderStatus = If(Enabled, 1, 0))
    End Function

    Public Function GetAutoResponderStatus() As Long
        Dim Item = Match()
        Return If(Item Is Nothing, 0, Item.AutoResponderStatus)
    End Function

    Private Shared Function Named(ByVal Postoffice As String, ByVal MailboxName As String) As Mailbox
        Return New Mailbox With {.Postoffice = Postoffice, .MailboxName = MailboxName}.Match()
    End Function

    Public Function SetSignature(ByVal Postoffice As String, ByVal MailboxName As String, ByVal Text As String) As Long
        Return Update(Named(Postoffice, MailboxName), Sub(Item) Item.Signature = Text)
    End Function

    Public Function GetSignature(ByVal Postoffice As String, ByVal MailboxName As String) As String
        Dim Item = Named(Postoffice, MailboxName)
        Return If(Item Is Nothing OrElse Item.Signature Is Nothing, "", Item.Signature)
    End Function

    Public Function SetAutoSignatureStatus(ByVal Postoffice As String, ByVal MailboxName As String, ByVal Status As Long) As Long
        Return Update(Named(Postoffice, MailboxName), Sub(Item) Item.AutoSignatureStatus = Status)
    End Function

    Public Function GetAutoSignatureStatus(ByVal Postoffice As String, ByVal MailboxName As String) As Long
        Dim Item = Named(Postoffice, MailboxName)
        Return If(Item Is Nothing, 0, Item.AutoSignatureStatus)
    End Function
End Class
