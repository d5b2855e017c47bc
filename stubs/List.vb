' Stand-in for the mail server's administration library: keeps its records in memory.
Public Class List
    Inherits Record(Of List)

    Public Sub New()
        MyBase.New("AccountName", "ListName")
    End Sub

    Public Property Description As String
    Public Property AccountName As String
    Public Property ListName As String
    Public Property ListType As Long
    Public Property ListStatus As Long
    Public Property HeaderAnnotationStatus As Long
    Public Property HeaderAnnotation As String
    Public Property FooterAnnotationStatus As Long
    Public Property FooterAnnotation As String
    Public Property ModeratorAddress As String
    Public Property ListAddress As String
    Public Property SubscribeMessageFileStatus As Long
    Public Property SubscribeMessageFile As String
    Public Property UnsubscribeMessageFileStatus As Long
    Public Property UnsubscribeMessageFile As String
    Public Property SubjectSuffixStatus As Long
    Public Property SubjectSuffix As String
    Public Property SubjectPrefixStatus As Long
    Public Property SubjectPrefix As String
    Public Property Owner As String
    Public Property HelpMessageFileStatus As Long
    Public Property HelpMessageFile As String
    Public Property RemovalMessageFileStatus As Long
    Public Property RemovalMessageFile As String
    Public Property ReplyToMode As Long
    Public Property MaxMessageSize As Long
    Public Property PostingMode As Long
    Public Property SubScriptionMode As Long
    Public Property AuthenticationMode As Long
    Public Property Password As String
    Public Property DigestMode As Long
    Public Property DigestMailbox As String
    Public Property DigestAnnotationMode As Long
    Public Property DigestAttachmentMode As Long
    Public Property DigestMessageSeparationMode As Long
    Public Property DigestSchedulingStatus As Long
    Public Property DigestSchedulingMode As Long
    Public Property DigestSchedulingInterval As Long
    Public Property FromAddressMode As Long

    Public Function AddList() As Long
        Return Add()
    End Function

    Public Function GetList() As Long
        Return FindFirst()
    End Function

    Public Function FindFirstList() As Long
        Return FindFirst()
    End Function

    Public Function FindNextList() As Long
        Return FindNext()
    End Function

    Public Function RemoveList() As Long
        Return Remove()
    End Function

    ' The new values come in the order of the properties above, but NewStatus goes to ListStatus
    ' and NewDefaultAddress to ListAddress.
    Public Function EditList(ParamArray NewValues() As Object) As Long
        Return Edit(NewValues, "Description", "AccountName", "ListName", "ListType", "ListStatus", "HeaderAnnotationStatus",
                    "HeaderAnnotation", "FooterAnnotationStatus", "FooterAnnotation", "ModeratorAddress", "ListAddress",
                    "SubscribeMessageFileStatus", "SubscribeMessageFile", "UnsubscribeMessageFileStatus", "UnsubscribeMessageFile",
                    "SubjectSuffixStatus", "SubjectSuffix", "SubjectPrefixStatus", "SubjectPrefix", "Owner", "HelpMessageFileStatus",
                    "HelpMessageFile", "RemovalMessageFileStatus", "RemovalMessageFile", "ReplyToMode", "MaxMessageSize", "PostingMode",
                    "SubScriptionMode", "AuthenticationMode", "Password", "DigestMode", "DigestMailbox", "DigestAnnotationMode",
                    "DigestAttachmentMode", "DigestMessageSeparationMode", "DigestSchedulingStatus", "DigestSchedulingMode",
                    "DigestSchedulingInterval", "FromAddressMode")
    End Function

    Private Shared Function Named(ByVal Postoffice As String, ByVal ListName As String) As List
        Return New List With {.AccountName = Postoffice, .ListName = ListName}.Match()
    End Function

    Public Function GetHeader(ByVal Postoffice As String, ByVal ListName As String) As String
        Dim Item = Named(Postoffice, ListName)
        Return If(Item Is Nothing, "", Item.HeaderAnnotation)
    End Function

    Public Function SetHeader(ByVal Postoffice As String, ByVal ListName As String, ByVal Text As String) As Long
        Return Update(Named(Postoffice, ListName), Sub(Item) Item.HeaderAnnotation = Text)
    End Function

    Public Function GetFooter(ByVal Postoffice As String, ByVal ListName As String) As String
        Dim Item = Named(Postoffice, ListName)
        Return If(Item Is Nothing, "", Item.FooterAnnotation)
    End Function

    Public Function SetFooter(ByVal Postoffice As String, ByVal ListName As String, ByVal Text As String) As Long
        Return Update(Named(Postoffice, ListName), Sub(Item) Item.FooterAnnotation = Text)
    End Function
End Class
