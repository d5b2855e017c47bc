Imports System.Web.Services
Imports MailEnable
Imports MailEnable.Administration.GroupMember
Imports MailEnable.Administration

''' <summary>
''' Web service for distribution group members. Each call builds and disposes its own MailEnable
''' objects, so no state is kept between requests.
''' </summary>
<System.Web.Services.WebService(Namespace:="http://mailenable.com/FenlaRex/GroupMember")> _
Public Class GroupMember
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

    ''' <summary>
    ''' The group must be found before the member is added. If GetGroup does not return 1, no Return
    ''' runs, so the caller gets the Long default of 0, the same value as "already exists".
    ''' </summary>
    <WebMethod(Description:="Add a Group Member. Returns 1 if the Group Member was successfully added, otherwise returns 0 if it already exists.")> Public Function AddGroupMember(ByVal PostOffice As String, ByVal Group As String, ByVal MemberAddress As String) As Long

        Using MyGroupMember As New MailEnable.Administration.GroupMember

            Using MyGroup As New MailEnable.Administration.Group

                MyGroupMember.Postoffice = PostOffice
                MyGroupMember.Mailbox = Group
                MyGroupMember.Address = MemberAddress

                ' Checking the group first means AddGroupMember is never called for a group that
                ' GetGroup cannot find.
                If MyGroup.GetGroup(PostOffice, Group) = 1 Then

                    Return MyGroupMember.AddGroupMember
                End If
            End Using
        End Using
    End Function

    <WebMethod(Description:="Retrieve a Group Member. Returns 1 if the Group Member exists, otherwise returns 0.")> Public Function GetGroupMember(ByVal PostOffice As String, ByVal Group As String, ByVal MemberAddress As String) As Long

        Dim ObjectProperties As MailEnable.Administration.GroupMember = Nothing
        GetGroupMember = GetGroupMemberObjectProperties(PostOffice, Group, MemberAddress, ObjectProperties)
        If Not ObjectProperties Is Nothing Then ObjectProperties.Dispose()
    End Function

    ''' <summary>
    ''' Whatever the caller passed in ObjectProperties is replaced by a new object. Only the three
    ''' key fields are set before the lookup.
    ''' </summary>
    <WebMethod(Description:="Retrieve the properties of an existing Group Member. Returns 1 if the Group Member exists, otherwise returns 0.")> Public Function GetGroupMemberObjectProperties(ByVal PostOffice As String, ByVal Group As String, ByVal MemberAddress As String, ByRef ObjectProperties As MailEnable.Administration.GroupMember) As Long

        ObjectProperties = New MailEnable.Administration.GroupMember
        ObjectProperties.Postoffice = PostOffice
        ObjectProperties.Mailbox = Group
        ObjectProperties.Address = MemberAddress

        Return ObjectProperties.GetGroupMember()

    End Function

    ''' <summary>
    ''' Counter is the 1-based position of each match. Matches after position Top up to Top +
    ''' MaxLength are copied. With Top = 3 and MaxLength = 2, positions 4 and 5 are copied and
    ''' the walk stops on reaching 6, which returns 2 for a partial return. A MaxLength of -1
    ''' copies nothing.
    ''' </summary>
    <WebMethod(Description:="Returns a list of GroupMember Objects. Returns 0 if failure, 1 if complete, 2 if partial return")> Public Function ListGroupMember(ByRef ObjectList() As Administration.GroupMember, ByVal PostOffice As String, ByVal Group As String, ByVal MemberAddress As String, ByVal Top As Long, ByVal MaxLength As Long) As Long

        ' Data required

        Dim rVal As Long = 0
        Dim ListArray As New List(Of Administration.GroupMember)
        Using TempObject As New Administration.GroupMember

            ' Setup the search object

            TempObject.Postoffice = PostOffice
            TempObject.Mailbox = Group
            TempObject.Address = MemberAddress

            Dim Counter As Long = 0

            ' rVal becomes 1 as soon as any match exists, even if no match falls inside the
            ' requested range.
            If TempObject.FindFirstGroupMember() = 1 Then
                rVal = 1
                Do
                    Counter += 1
                    ' Stops the walk once past the range, so the rest of the matches are not read.
                    If Counter > Top + MaxLength Then rVal = 2 : Exit Do
                    If (MaxLength <> -1) And Counter > Top Then

                        ' Is within range of the returned result
                        ListArray.Add(TempObject.Clone())
                    End If

                    ' Whether in range or not, loop until FindNext returns 0
                    ' Must reset the search parameters

                    TempObject.Postoffice = PostOffice
                    TempObject.Mailbox = Group
                    TempObject.Address = MemberAddress

                Loop While TempObject.FindNextGroupMember() = 1
            End If

            ' FindClose runs whether or not FindFirst matched. ObjectList is then always set, as
            ' an empty array when nothing was copied.
            TempObject.FindClose()

            ' Perform any required post back of data
            ObjectList = ListArray.ToArray()
        End Using

        Return rVal

    End Function

    <WebMethod(Description:="Remove an existing Group Member. Returns 1 if the Group Member was successfully removed, otherwise returns 0 if the Group Member doesn't exist.")> Public Function RemoveGroupMember(ByVal PostOffice As String, ByVal Group As String, ByVal MemberAddress As String) As Long

        Dim ReturnValue As Long = 0

        Using MyGroupMember As New MailEnable.Administration.GroupMember

            MyGroupMember.Postoffice = PostOffice
            MyGroupMember.Mailbox = Group
            MyGroupMember.Address = MemberAddress

            ' Existence is checked through a separate lookup object. Only when it returns 1 is the
            ' member removed; otherwise 0 is returned without a remove call.
            If GetGroupMember(PostOffice, Group, MemberAddress) = 1 Then
                ReturnValue = MyGroupMember.RemoveGroupMember
            End If
        End Using
        Return ReturnValue
    End Function

    ''' <summary>
    ''' The group named by PostOffice and Group must exist; otherwise no Return runs and the Long
    ''' default 0 comes back. The new address, postoffice and group are handed to EditGroupMember as
    ''' given.
    ''' </summary>
    <WebMethod(Description:="Update an existing Group Member. Returns 1 if the Group Member was successfully updated, otherwise returns 0 if the Group Member doesn't exist.")> Public Function EditGroupMember(ByVal PostOffice As String, ByVal Group As String, ByVal MemberAddress As String, ByVal NewMemberAddress As String, ByVal NewPostoffice As String, ByVal NewGroup As String) As Long

        Using MyGroupMember As New MailEnable.Administration.GroupMember

            Using MyGroup As New MailEnable.Administration.Group

                MyGroupMember.Postoffice = PostOffice
                MyGroupMember.Mailbox = Group
                MyGroupMember.Address = MemberAddress

                If MyGroup.GetGroup(PostOffice, Group) = 1 Then
                    Return MyGroupMember.EditGroupMember(NewMemberAddress, NewPostoffice, NewGroup)
                End If
            End Using
        End Using
    End Function
End Class
