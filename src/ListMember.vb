' Exposes members of MailEnable mailing lists as web methods to add, read, page through, remove
' and edit them through MailEnable.Administration.ListMember. Add, read, remove and edit first ask
' the List web service's GetList whether the list exists, and return 0 without calling the member
' method when it does not. Lookups and removal set Status and ListMemberType to -1, while add and
' edit set them to 1 and 0. Paging follows the same Top and MaxLength walk as the other list
' services, with FindClose closing each search.
Imports System.Web.Services
Imports MailEnable
Imports MailEnable.Administration

<System.Web.Services.WebService(Namespace:="http://mailenable.com/FenlaRex/ListMember")> _
Public Class ListMember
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

    <WebMethod(Description:="Add a new List Member. Returns 1 if the List Member was successfully added, otherwise returns 0 if it already exists.")> Public Function AddListMember(ByVal PostOffice As String, ByVal ListName As String, ByVal ListMemberAddress As String) As Long

        ' rVal starts at 0, so a missing list returns 0 without touching members.
        Dim rVal As Long = 0

        ' List here is the List web service class, whose GetList(PostOffice, ListName) returns 1
        ' when the list exists; it serves only as an existence check.
        Using MyList As New List

            Using MyListMember As New MailEnable.Administration.ListMember

                MyListMember.AccountName = PostOffice
                MyListMember.ListName = ListName
                MyListMember.Address = ListMemberAddress
                ' New members are always added with Status 1 and ListMemberType 0; the caller
                ' cannot choose these values here.
                MyListMember.Status = 1
                MyListMember.ListMemberType = 0

                If MyList.GetList(PostOffice, ListName) = 1 Then
                    rVal = MyListMember.AddListMember
                End If
            End Using
        End Using

        Return rVal
      
    End Function

    <WebMethod(Description:="Retrieve an existing List Member. Returns 1 if the List Member exists, otherwise returns 0.")> Public Function GetListMember(ByVal PostOffice As String, ByVal ListName As String, ByVal ListMemberAddress As String) As Long

        Dim ObjectProperties As Administration.ListMember = Nothing
        ' Only the status code is returned; the filled object is disposed here once the lookup
        ' ends.
        GetListMember = GetListMemberObjectProperties(PostOffice, ListName, ListMemberAddress, ObjectProperties)
        If Not ObjectProperties Is Nothing Then ObjectProperties.Dispose()
    End Function

    <WebMethod(Description:="Retrieve the properties of an existing List Member. Returns 1 if the List Member exists, otherwise returns 0.")> Public Function GetListMemberObjectProperties(ByVal PostOffice As String, ByVal ListName As String, ByVal ListMemberAddress As String, ByRef ObjectProperties As Administration.ListMember) As Long


        ObjectProperties = New MailEnable.Administration.ListMember
        ObjectProperties.AccountName = PostOffice
        ObjectProperties.ListName = ListName
        ObjectProperties.Address = ListMemberAddress
        ' Status and ListMemberType are -1 for the lookup, while add and edit set 1 and 0.
        ObjectProperties.Status = -1
        ObjectProperties.ListMemberType = -1

        Dim rVal As Long

        Dim MyList As New List
        ' When the list is missing, rVal keeps its default 0, yet ObjectProperties has already
        ' been created and handed back to the caller.
        If MyList.GetList(PostOffice, ListName) = 1 Then

            rVal = ObjectProperties.GetListMember

        End If
     
        MyList = Nothing
        Return rVal
    End Function

    ''' <summary>
    ''' Status and ListMemberType are search criteria, so they are written again after each match
    ''' along with the other keys. Paging matches ListGroupMember: positions after Top up to Top +
    ''' MaxLength are copied, a MaxLength of -1 copies nothing, and 2 is returned when matches are
    ''' left after the page.
    ''' </summary>
    <WebMethod(Description:="Returns a list of ListMember Objects. Returns 0 if failure, 1 if complete, 2 if partial return")> Public Function ListListMember(ByRef ObjectList() As MailEnable.Administration.ListMember, ByVal PostOffice As String, ByVal ListName As String, ByVal ListMemberAddress As String, ByVal Status As Long, ByVal ListMemberType As Long, ByVal Top As Long, ByVal MaxLength As Long) As Long

        Dim rVal As Long = 0

        Dim ListArray As New List(Of Administration.ListMember)
        Using TempObject As New Administration.ListMember
            TempObject.AccountName = PostOffice
            TempObject.ListName = ListName
            TempObject.Address = ListMemberAddress
            TempObject.Status = Status
            TempObject.ListMemberType = ListMemberType
            Dim Counter As Long = 0
            ' rVal becomes 1 only on a first match; FindClose below runs either way.
            If TempObject.FindFirstListMember() = 1 Then
                rVal = 1
                Do
                    Counter += 1
                    ' The overflow test comes before the copy, so with Top 0 and MaxLength 10 the
                    ' eleventh match stops the walk with 2 and ten members are returned.
                    If Counter > Top + MaxLength Then rVal = 2 : Exit Do
                    If (MaxLength <> -1) And Counter > Top Then
                        ListArray.Add(TempObject.Clone)
                    End If
                    ' Keys and filters are written back before FindNextListMember, because at this
                    ' point TempObject holds the last match.
                    TempObject.AccountName = PostOffice
                    TempObject.ListName = ListName
                    TempObject.Address = ListMemberAddress
                    TempObject.Status = Status
                    TempObject.ListMemberType = ListMemberType
                Loop While TempObject.FindNextListMember() = 1
            End If
            TempObject.FindClose()

            ' Perform any required post back of data
            ObjectList = ListArray.ToArray
        End Using

        Return rVal

    End Function

    <WebMethod(Description:="Remove an existing List Member. Returns 1 if the List Member was successfully removed, otherwise returns 0.")> Public Function RemoveListMember(ByVal PostOffice As String, ByVal ListName As String, ByVal ListMemberAddress As String) As Long

        Dim ReturnValue As Long = 0

        Using MyListMember As New MailEnable.Administration.ListMember
            Dim MyList As New List

            MyListMember.AccountName = PostOffice
            MyListMember.ListName = ListName
            MyListMember.Address = ListMemberAddress
            MyListMember.Status = -1
            MyListMember.ListMemberType = -1

            ' Removal happens only when the list exists; otherwise 0 is returned without calling
            ' RemoveListMember.
            If MyList.GetList(PostOffice, ListName) = 1 Then
                ReturnValue = MyListMember.RemoveListMember
            End If
        End Using

        Return ReturnValue
    End Function

    <WebMethod(Description:="Update an existing List Member.")> Public Function EditListMember(ByVal PostOffice As String, ByVal ListName As String, ByVal ListMemberAddress As String, ByVal NewListMemberAddress As String, ByVal NewPostoffice As String, ByVal NewListName As String) As Long

        Dim ReturnValue As Long = 0

        Using MyListMember As New MailEnable.Administration.ListMember
            Using MyList As New List
                MyListMember.AccountName = PostOffice
                MyListMember.ListName = ListName
                MyListMember.Address = ListMemberAddress
                ' The member to edit is identified with Status 1 and ListMemberType 0, the same
                ' values AddListMember stores.
                MyListMember.Status = 1
                MyListMember.ListMemberType = 0

                If MyList.GetList(PostOffice, ListName) = 1 Then
                    ' The trailing 1, 1 are fixed values; only the new address, post office and
                    ' list name come from the caller.
                    ReturnValue = MyListMember.EditListMember(NewListMemberAddress, NewPostoffice, NewListName, 1, 1)
                End If
            End Using
        End Using
        Return ReturnValue
    End Function
End Class
