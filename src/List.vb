' Exposes MailEnable mailing lists as web methods that add, read, page through, edit and remove
' lists and get or set their header and footer text. Each method builds its own
' MailEnable.Administration.List, sets the post office and list name keys on it, calls one library
' method, and disposes the object at End Using, so no state is kept between requests. Lookups give
' only the two keys real values and set the other fields to empty strings and -1. Both edit
' methods follow the same order: load the stored list, merge the caller's arguments over the
' stored values through UpdateLong and UpdateString, then save with one EditList call.
Imports System.Web.Services
Imports MailEnable

<System.Web.Services.WebService(Namespace:="http://mailenable.com/FenlaRex/List")> _
Public Class List
    Inherits System.Web.Services.WebService

#Region " Web Services Designer Generated Code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Web Services Designer.
        InitializeComponent()

        'Add your own initialization code after the InitializeComponent() call

    End Sub

    'Required by the Web Services Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Web Services Designer
    'It can be modified using the Web Services Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
    End Sub

    ''' <summary>
    ''' Releases the designer container only when disposing is True, then lets the base web service
    ''' clean up.
    ''' </summary>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        'CODEGEN: This procedure is required by the Web Services Designer
        'Do not modify it using the code editor.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

#End Region

    <WebMethod(Description:="Add a new List. A Status value of 1 will enable the List, while a Status value of 0 will disable it. A ListType value of 1 represents a moderated List, while a ListType value of 0 represents an unmoderated List. Returns 1 if the List was added successfully, otherwise returns 0 if the List already exists.")> _
    Public Function AddList(ByVal Postoffice As String, ByVal ListName As String, ByVal Description As String, ByVal Status As Long, ByVal ListType As Long, ByVal ModeratorAddress As String, ByVal DefaultAddress As String) As Long

        ' A new object per call means two requests never share the fields set below.
        Using MyList As New Administration.List
            MyList.AccountName = Postoffice
            MyList.ListName = ListName
            MyList.Description = Description

            ' Status outside 0..1 is stored as 0; for example Status 5 or -1 gives ListStatus 0,
            ' while 1 is kept as is.
            If Status < 0 Or Status > 1 Then
                MyList.ListStatus = 0
            Else
                MyList.ListStatus = Status
            End If
            ' ListType gets the same clamp, so any value other than 0 or 1 becomes 0.
            If ListType < 0 Or ListType > 1 Then
                MyList.ListType = 0
            Else
                MyList.ListType = ListType
            End If
            MyList.ModeratorAddress = ModeratorAddress
            MyList.ListAddress = DefaultAddress

            ' Len of Nothing is 0 in VB, so a missing or empty post office or list name skips
            ' AddList; the function then ends without a Return and yields the Long default 0.
            If Len(Postoffice) > 0 And Len(ListName) > 0 Then
                Return MyList.AddList
            End If
        End Using

    End Function

    <WebMethod(Description:="Retrieve an existing List. Returns 1 if the list exists, otherwise returns 0.")> Public Function GetList(ByVal Postoffice As String, ByVal ListName As String) As Long
        ' Only the status code leaves this method; the properties object is filled and then
        ' disposed here. The ListMember service calls this method to confirm a list exists before
        ' touching its members.
        Dim ObjectProperties As Administration.List = Nothing
        GetList = GetListObjectProperties(Postoffice, ListName, ObjectProperties)
        If Not ObjectProperties Is Nothing Then ObjectProperties.Dispose()
    End Function

    <WebMethod(Description:="Retrieves the Properties of an existing List. Returns 1 if the list exists, otherwise returns 0.")> Public Function GetListObjectProperties(ByVal Postoffice As String, ByVal ListName As String, ByRef ObjectProperties As MailEnable.Administration.List) As Long

        ' A new object is assigned to the ByRef argument whatever GetList returns, so the caller
        ' owns it even on a 0 result and must dispose it, as GetList does.
        ObjectProperties = New MailEnable.Administration.List
        ObjectProperties.AccountName = Postoffice
        ObjectProperties.ListName = ListName

        ' Only the two keys carry values; the other fields are set to empty strings and -1 before
        ' the lookup, the same pattern ListList, EditList and RemoveList use.
        ObjectProperties.Description = ""
        ObjectProperties.ListStatus = -1
        ObjectProperties.ListType = -1
        ObjectProperties.ModeratorAddress = ""
        ObjectProperties.ListAddress = ""

        Return ObjectProperties.GetList
    End Function

    ''' <summary>
    ''' Paging matches ListGroupMember. Matches after position Top up to Top + MaxLength are copied,
    ''' a MaxLength of -1 copies nothing, and 2 is returned when matches are left after the page.
    ''' </summary>
    <WebMethod(Description:="Returns a list of List Objects. Returns 0 if failure, 1 if complete, 2 if partial return")> Public Function ListList(ByRef ObjectList() As MailEnable.Administration.List, ByVal Postoffice As String, ByVal ListName As String, ByVal Top As Long, ByVal MaxLength As Long) As Long

        Dim rVal As Long = 0

        Dim ListArray As New List(Of Administration.List)
        Using TempObject As New Administration.List

            TempObject.AccountName = Postoffice
            TempObject.ListName = ListName

            TempObject.Description = ""
            TempObject.ListStatus = -1
            TempObject.ListType = -1
            TempObject.ModeratorAddress = ""
            TempObject.ListAddress = ""

            ' Counter counts every match, copied or skipped, so matches before Top still advance
            ' it.
            Dim Counter As Long = 0

            ' rVal stays 0 only when there is no first match; any match makes it at least 1.
            If TempObject.FindFirstList() = 1 Then
                rVal = 1
                Do
                    Counter += 1
                    ' This test runs before the copy, so the match that overflows the page is
                    ' never added. With MaxLength -1 the limit is Top - 1: for Top 5 the walk
                    ' stops at the fifth match with 2, and with fewer matches it ends with 1,
                    ' copying nothing either way.
                    If Counter > Top + MaxLength Then rVal = 2 : Exit Do
                    If (MaxLength <> -1) And Counter > Top Then
                        ' Clone keeps a copy of the current match, because TempObject is
                        ' overwritten by the key resets below and by the next FindNextList.
                        ListArray.Add(TempObject.Clone)
                    End If
                    ' The keys and blank criteria are written back before every FindNextList, so
                    ' the next step searches with the caller's filter rather than the fields of
                    ' the match just read.
                    TempObject.AccountName = Postoffice
                    TempObject.ListName = ListName
                    TempObject.Description = ""
                    TempObject.ListStatus = -1
                    TempObject.ListType = -1
                    TempObject.ModeratorAddress = ""
                    TempObject.ListAddress = ""
                Loop While TempObject.FindNextList() = 1
            End If

            ' FindClose runs on every path out of the search, including when FindFirstList found
            ' nothing and when the page filled early.
            TempObject.FindClose()

            ' Perform any required post back of data
            ObjectList = ListArray.ToArray
        End Using

        Return rVal
    End Function

#Region "Edit List, different variations"

    <WebMethod(Description:="Edit an existing List. (Minimum update)")> Public Function EditList(ByVal Postoffice As String, ByVal ListName As String, ByVal NewDescription As String, ByVal NewAccountName As String, ByVal NewListName As String, ByVal NewListType As Long?, ByVal NewStatus As Long?, ByVal NewHeaderAnnotationStatus As Long?, ByVal NewHeaderAnnotation As String, ByVal NewFooterAnnotationStatus As Long?, ByVal NewFooterAnnotation As String, ByVal NewModeratorAddress As String, ByVal NewDefaultAddress As String) As Long
        '    Variables

        Dim Returnvalue As Long = 0

        ' Both edit variants load the stored list first and replace each omitted argument with its
        ' stored value, so only supplied fields change.
        Using TempObject As New Administration.List
            TempObject.AccountName = Postoffice
            TempObject.ListName = ListName
            TempObject.Description = ""
            TempObject.ListStatus = -1
            TempObject.ListType = -1
            TempObject.ModeratorAddress = ""
            TempObject.ListAddress = ""

            ' Returnvalue holds the GetList result; anything other than 1 means the list was not
            ' found and nothing is edited.
            Returnvalue = TempObject.GetList

            If Returnvalue = 1 Then


                ' The NewAccountName and NewListName arguments are overwritten with the current
                ' keys, so whatever the caller sends, the list keeps its post office and name.
                NewAccountName = Postoffice 'These have already been determined - not updated like the other fields
                NewListName = ListName

                ' UpdateString only fills Nothing; an empty string from the caller is passed on as
                ' is and replaces the stored text.
                UpdateString(TempObject.Description, NewDescription)

                ' After each UpdateLong the Long? argument always has a value: a missing value or
                ' -1 becomes the stored one. For example, stored ListType 1 with NewListType -1
                ' gives 1, while NewListType 0 gives 0.
                UpdateLong(TempObject.ListType, NewListType)

                UpdateLong(TempObject.ListStatus, NewStatus)

                UpdateLong(TempObject.HeaderAnnotationStatus, NewHeaderAnnotationStatus)

                UpdateString(TempObject.HeaderAnnotation, NewHeaderAnnotation)

                UpdateLong(TempObject.FooterAnnotationStatus, NewFooterAnnotationStatus)

                UpdateString(TempObject.FooterAnnotation, NewFooterAnnotation)

                UpdateString(TempObject.ModeratorAddress, NewModeratorAddress)

                UpdateString(TempObject.ListAddress, NewDefaultAddress)

                ' Only the first eleven arguments come from the caller here; every later argument
                ' is the fixed -1 or "(Nil)", whereas EditListFull passes merged values in those
                ' positions.
                Returnvalue = TempObject.EditList(NewDescription, NewAccountName, NewListName, NewListType, NewStatus, NewHeaderAnnotationStatus, NewHeaderAnnotation, NewFooterAnnotationStatus, NewFooterAnnotation, _
                                          NewModeratorAddress, NewDefaultAddress, -1, "(Nil)", -1, "(Nil)", -1, _
                                           "(Nil)", -1, "(Nil)", "(Nil)", -1, "(Nil)", -1, "(Nil)", _
                                           -1, -1, -1, -1, -1, "(Nil)", -1, "(Nil)", _
                                           -1, -1, -1, -1, -1, -1, -1)

            Else
                ' Returning inside Using still disposes TempObject before the function exits.
                Return 0
            End If
        End Using
        Return Returnvalue

    End Function

    Private Sub FixLong(ByRef lItem As Long?)

        If Not lItem.HasValue Then lItem = -1

    End Sub

    ''' <summary>
    ''' lCurrentItem is only read; because callers pass properties ByRef, VB writes the unchanged
    ''' value back to the property after the call. lNewItem keeps any value other than -1.
    ''' </summary>
    Private Sub UpdateLong(ByRef lCurrentItem As Long, ByRef lNewItem As Long?)
        If lNewItem.HasValue Then
            If lNewItem = -1 Then
                ' Do not update
                lNewItem = lCurrentItem
            Else
                '  Not changing
            End If
        Else
            ' Not provided
            lNewItem = lCurrentItem
        End If
    End Sub

    Private Sub FixString(ByRef sItem As String)
        If String.IsNullOrEmpty(sItem) Then sItem = ""
    End Sub


    ''' <summary>
    ''' Only Nothing counts as not provided, so an empty string still overwrites the stored text;
    ''' the current value is read but never changed.
    ''' </summary>
    Private Sub UpdateString(ByRef sCurrentItem As String, ByRef sNewItem As String)
        ' Simply copy over if nothing provided
        If sNewItem Is Nothing Then
            sNewItem = sCurrentItem
        End If

    End Sub


    <WebMethod(Description:="Edit an existing List. (Full update)")> Public Function EditListFull(ByVal Postoffice As String, ByVal ListName As String, ByVal NewDescription As String, ByVal NewAccountName As String,
                                                                ByVal NewListName As String, ByVal NewListType As Long?, ByVal NewStatus As Long?, ByVal NewHeaderAnnotationStatus As Long?, ByVal NewHeaderAnnotation As String,
                                                                ByVal NewFooterAnnotationStatus As Long?, ByVal NewFooterAnnotation As String, ByVal NewModeratorAddress As String, ByVal NewDefaultAddress As String,
                                                                ByVal NewSubscribeMessageFileStatus As Long?, ByVal NewSubscribeMessageFile As String, ByVal NewUnsubscribeMessageFileStatus As Long?, ByVal NewUnsubscribeMessageFile As String,
                                                                ByVal NewSubjectSuffixStatus As Long?, ByVal NewSubjectSuffix As String, ByVal NewSubjectPrefixStatus As Long?, ByVal NewSubjectPrefix As String,
                                                                ByVal NewOwner As String, ByVal NewHelpMessageFileStatus As Long?, ByVal NewHelpMessageFile As String, ByVal NewRemovalMessageFileStatus As Long?, ByVal NewRemovalMessageFile As String,
                                                                ByVal NewReplyToMode As Long?, ByVal NewMaxMessageSize As Long?, ByVal NewPostingMode As Long?, ByVal NewSubScriptionMode As Long?, ByVal NewAuthenticationMode As Long?, ByVal NewPassword As String,
                                                                ByVal NewDigestMode As Long?, ByVal NewDigestMailbox As String, ByVal NewDigestAnnotationMode As Long?, ByVal NewDigestAttachmentMode As Long?, ByVal NewDigestMessageSeparationMode As Long?, ByVal NewDigestSchedulingStatus As Long?, ByVal NewDigestSchedulingMode As Long?, ByVal NewDigestSchedulingInterval As Long?, ByVal NewFromAddressMode As Long?) As Long
        '    Variables

        Dim Returnvalue As Long = 0

        ' Same load, merge and save sequence as EditList, applied to every setting this method
        ' accepts, so a caller can leave any field Nothing, or -1 for numbers, to keep its stored
        ' value.
        Using TempObject As New Administration.List
            TempObject.AccountName = Postoffice
            TempObject.ListName = ListName
            TempObject.Description = ""
            TempObject.ListStatus = -1
            TempObject.ListType = -1
            TempObject.ModeratorAddress = ""
            TempObject.ListAddress = ""

            Returnvalue = TempObject.GetList

            If Returnvalue = 1 Then


                ' As in EditList, the new post office and name are forced to the current keys, so
                ' this method never moves or renames a list.
                NewAccountName = Postoffice 'These have already been determined - not updated like the other fields
                NewListName = ListName

                UpdateString(TempObject.Description, NewDescription)

                UpdateLong(TempObject.ListType, NewListType)
                UpdateLong(TempObject.ListStatus, NewStatus)
                UpdateLong(TempObject.HeaderAnnotationStatus, NewHeaderAnnotationStatus)
                UpdateString(TempObject.HeaderAnnotation, NewHeaderAnnotation)
                UpdateLong(TempObject.FooterAnnotationStatus, NewFooterAnnotationStatus)
                UpdateString(TempObject.FooterAnnotation, NewFooterAnnotation)
                UpdateString(TempObject.ModeratorAddress, NewModeratorAddress)
                UpdateString(TempObject.ListAddress, NewDefaultAddress)
                UpdateLong(TempObject.SubscribeMessageFileStatus, NewSubscribeMessageFileStatus)
                UpdateString(TempObject.SubscribeMessageFile, NewSubscribeMessageFile)
                UpdateLong(TempObject.UnsubscribeMessageFileStatus, NewUnsubscribeMessageFileStatus)
                UpdateString(TempObject.UnsubscribeMessageFile, NewUnsubscribeMessageFile)
                UpdateLong(TempObject.SubjectSuffixStatus, NewSubjectSuffixStatus)
                UpdateString(TempObject.SubjectSuffix, NewSubjectSuffix)
                UpdateLong(TempObject.SubjectPrefixStatus, NewSubjectPrefixStatus)
                UpdateString(TempObject.SubjectPrefix, NewSubjectPrefix)
                UpdateString(TempObject.Owner, NewOwner)
                UpdateLong(TempObject.HelpMessageFileStatus, NewHelpMessageFileStatus)
                UpdateString(TempObject.HelpMessageFile, NewHelpMessageFile)
                UpdateLong(TempObject.RemovalMessageFileStatus, NewRemovalMessageFileStatus)
                UpdateString(TempObject.RemovalMessageFile, NewRemovalMessageFile)
                UpdateLong(TempObject.ReplyToMode, NewReplyToMode)
                UpdateLong(TempObject.MaxMessageSize, NewMaxMessageSize)
                UpdateLong(TempObject.PostingMode, NewPostingMode)
                UpdateLong(TempObject.SubScriptionMode, NewSubScriptionMode)
                UpdateLong(TempObject.AuthenticationMode, NewAuthenticationMode)
                ' Password follows the same rule as the other strings: Nothing keeps the stored
                ' value, and an empty string is passed on.
                UpdateString(TempObject.Password, NewPassword)
                UpdateLong(TempObject.DigestMode, NewDigestMode)
                UpdateString(TempObject.DigestMailbox, NewDigestMailbox)
                UpdateLong(TempObject.DigestAnnotationMode, NewDigestAnnotationMode)
                UpdateLong(TempObject.DigestAttachmentMode, NewDigestAttachmentMode)
                UpdateLong(TempObject.DigestMessageSeparationMode, NewDigestMessageSeparationMode)
                UpdateLong(TempObject.DigestSchedulingStatus, NewDigestSchedulingStatus)
                UpdateLong(TempObject.DigestSchedulingMode, NewDigestSchedulingMode)
                UpdateLong(TempObject.DigestSchedulingInterval, NewDigestSchedulingInterval)
                UpdateLong(TempObject.FromAddressMode, NewFromAddressMode)

                ' Every field is passed by position, so the argument order must match
                ' Administration.List.EditList exactly; swapping two Long? or String arguments
                ' would store values in the wrong settings without any error.
                Returnvalue = TempObject.EditList(NewDescription, NewAccountName, NewListName, NewListType, NewStatus, NewHeaderAnnotationStatus, NewHeaderAnnotation, NewFooterAnnotationStatus, NewFooterAnnotation,
                                          NewModeratorAddress, NewDefaultAddress, NewSubscribeMessageFileStatus, NewSubscribeMessageFile, NewUnsubscribeMessageFileStatus, NewUnsubscribeMessageFile,
                                          NewSubjectSuffixStatus, NewSubjectSuffix, NewSubjectPrefixStatus, NewSubjectPrefix, NewOwner, NewHelpMessageFileStatus, NewHelpMessageFile,
                                          NewRemovalMessageFileStatus, NewRemovalMessageFile, NewReplyToMode, NewMaxMessageSize, NewPostingMode, NewSubScriptionMode,
                                          NewAuthenticationMode, NewPassword, NewDigestMode, NewDigestMailbox, NewDigestAnnotationMode, NewDigestAttachmentMode,
                                          NewDigestMessageSeparationMode, NewDigestSchedulingStatus, NewDigestSchedulingMode, NewDigestSchedulingInterval, NewFromAddressMode)
            Else
                Return 0
            End If
        End Using
        Return Returnvalue
    End Function

#End Region

    <WebMethod(Description:="Remove an existing List. Returns 1 if List successfully removed, otherwise returns 0")> Public Function RemoveList(ByVal Postoffice As String, ByVal ListName As String) As Long
        Dim ReturnValue As Long = 0
        ' No existence check comes first; the return value comes straight from
        ' Administration.List.RemoveList.
        Using MyList As New Administration.List
            MyList.AccountName = Postoffice
            MyList.ListName = ListName
            MyList.Description = ""
            MyList.ListStatus = -1
            MyList.ListType = -1
            MyList.ModeratorAddress = ""
            MyList.ListAddress = ""

            ReturnValue = MyList.RemoveList

        End Using
        Return ReturnValue

    End Function

    <WebMethod(Description:="Get the header text for a List.")> Public Function GetHeader(ByVal Postoffice As String, ByVal ListName As String) As String

        Dim ReturnValue As String = String.Empty

        ' The header is read through a fresh object that receives the keys as arguments, so
        ' AccountName and ListName are never set on it.
        Using MyList As New Administration.List()
            ReturnValue = MyList.GetHeader(Postoffice, ListName)
        End Using

        Return ReturnValue
    End Function

    <WebMethod(Description:="Get the footer text for a List.")> Public Function GetFooter(ByVal Postoffice As String, ByVal ListName As String) As String
        Dim ReturnValue As String

        ' Same pattern as GetHeader, applied to the footer text.
        Using MyList As New Administration.List()
            ReturnValue = MyList.GetFooter(Postoffice, ListName)
        End Using

        Return ReturnValue
    End Function

    <WebMethod(Description:="Set the header text for a List.")> Public Function SetHeader(ByVal Postoffice As String, ByVal ListName As String, ByVal ListHeader As String) As Long
        Dim ReturnValue As Long

        Using MyList As New Administration.List()
            ' The result of the library call is passed straight back, with no existence check made
            ' here; SetFooter below works the same way.
            ReturnValue = MyList.SetHeader(Postoffice, ListName, ListHeader)
        End Using

        Return ReturnValue
    End Function

    <WebMethod(Description:="Set the footer text for a List.")> Public Function SetFooter(ByVal Postoffice As String, ByVal ListName As String, ByVal ListFooter As String) As Long
        Dim ReturnValue As Long

        Using MyList As New Administration.List()
            ReturnValue = MyList.SetFooter(Postoffice, ListName, ListFooter)
        End Using

        Return ReturnValue
    End Function


End Class
