Imports System.Web.Services
''' <summary>
''' Each WebMethod below wraps one MailEnable.Administration.Group call for a post office and group
''' name and returns the library's Long code.
''' </summary>
<System.Web.Services.WebService(Namespace:="http://webadmin.example/FenlaRex/Group")> _
Public Class Group
    Inherits System.Web.Services.WebService

#Region " Component Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Web Services Designer.
        InitializeComponent()

    End Sub

    'Required by the Web Services Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Web Services Designer
    'It can be modified using the Web Services Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
    End Sub

    ''' <summary>
    ''' The designer container is released only when disposing is True, and then the base cleanup
    ''' runs.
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


    '  Methods :-
    '   AddGroup
    '   GetGroup
    '   Remove Group
    '   GroupObject Properties
    '   EditGroup

    <WebMethod(Description:="Add a new Group. Returns 1 if the Group was successfully added, otherwise returns 0.")> _
   Public Function AddGroup(ByVal Postoffice As String, _
                              ByVal GroupName As String, _
                              ByVal GroupStatus As Long) As Long

        Dim result As Long
        result = 0


        Using GR As New MailEnable.Administration.Group
            'Setup the Object Properties
            GR.Postoffice = Postoffice

            GR.GroupName = GroupName
            ' GroupStatus is limited to 0 or 1. Any other value, such as 3, is stored as 0.
            If (GroupStatus < 0 Or GroupStatus > 1) Then
                GR.GroupStatus = 0
            Else
                GR.GroupStatus = GroupStatus
            End If

            ' The recipient address is built from the post office and group name. For example,
            ' Postoffice "Sales" with GroupName "Team" gives "[SF:Sales/Team]".
            GR.RecipientAddress = "[SF:" + Postoffice + "/" + GroupName + "]"

            result = GR.AddGroup()

        End Using
        Return (result)

    End Function

    <WebMethod(Description:="Get an existing Group. Returns 1 if the Group exists, otherwise returns 0.")> _
   Public Function GetGroup(ByVal Postoffice As String, _
                              ByVal GroupName As String) As Long

        Dim ObjectProperties As MailEnable.Administration.Group = Nothing
        GetGroup = GetGroupObjectProperties(Postoffice, GroupName, ObjectProperties)
        ' Only the status code leaves this method, so the object filled by
        ' GetGroupObjectProperties is disposed here.
        If Not ObjectProperties Is Nothing Then ObjectProperties.Dispose()

    End Function
   'GetGroupObjectProperties
    <WebMethod(Description:="Retrieves the Properties of an existing List. Returns 1 if the list exists, otherwise returns 0.")> _
   Public Function GetGroupObjectProperties(ByVal Postoffice As String, _
                              ByVal GroupName As String, _
                              ByRef ObjectProperties As MailEnable.Administration.Group) _
          As Long


        Dim result As Long

        ' The new object is returned by reference, so the caller owns and disposes it.
        ObjectProperties = New MailEnable.Administration.Group

        ObjectProperties.Postoffice = Postoffice
        ObjectProperties.GroupName = GroupName
        ' Only post office and group name identify the group. GroupStatus is set to -1 and
        ' RecipientAddress to empty before GetGroup.
        ObjectProperties.GroupStatus = -1
        ObjectProperties.RecipientAddress = ""

        result = ObjectProperties.GetGroup

        Return (result)

    End Function

    <WebMethod(Description:="Returns a list of List Objects. Returns 0 if failure, 1 if complete, 2 if partial return")> _
    Public Function GroupList(ByRef ObjectList() As MailEnable.Administration.Group, _
                                  ByVal Postoffice As String, _
                                 ByVal GroupName As String, _
                                ByVal Top As Long, _
                                ByVal MaxLength As Long) As Long


        Dim result As Long
        result = 0

        ' Clones are collected because GR is reused through the enumeration and disposed at End
        ' Using.
        Dim ObjectArray As New System.Collections.Generic.List(Of MailEnable.Administration.Group)
        Using GR As New MailEnable.Administration.Group
            'Setup the Object Properties
            GR.Postoffice = Postoffice

            GR.GroupName = GroupName
            GR.GroupStatus = -1
            GR.RecipientAddress = ""

            'Return only the top records
            Dim count As Long = 0L

            ' The paging rule is the same as in the other List methods. For example, Top = 0 and
            ' MaxLength = 1 keep record 1 and stop with result 2 when a second record appears.
            If GR.FindFirstGroup = 1 Then
                result = 1
                Do
                    count = count + 1
                    If count > (Top + MaxLength) Then
                        result = 2
                        Exit Do
                    End If
                    ' We need to double check the enumeration returned records
                    If (MaxLength <> -1 And count > Top) Then
                        ObjectArray.Add(GR.Clone)
                    End If
                    'Update the Object Properties
                    GR.Postoffice = Postoffice

                    GR.GroupName = GroupName
                    GR.GroupStatus = -1
                    GR.RecipientAddress = ""

                Loop While GR.FindNextGroup = 1
            End If
            GR.FindClose()
            ' ObjectList is assigned after FindClose whether or not anything matched. With no
            ' match it becomes an empty array and result is 0.
            ObjectList = ObjectArray.ToArray
        End Using
        Return (result)

    End Function



    <WebMethod(Description:="Remove an existing Group. Returns 1 if the Group was successfully removed, otherwise returns 0 if the Group doesn't exist.")> _
    Public Function RemoveGroup(ByVal Postoffice As String, _
                                ByVal GroupName As String) As Long

        Dim result As Long


        Using GR As New MailEnable.Administration.Group
            'Setup the Object Properties
            GR.Postoffice = Postoffice

            GR.GroupName = GroupName
            GR.GroupStatus = -1
            GR.RecipientAddress = ""
            ' Check if it exists
            If GetGroup(Postoffice, GroupName) = 1 Then

                ' GetGroup runs its own lookup with a separate object. When it does not report 1,
                ' result keeps its Long default of 0 and nothing is removed.
                result = GR.RemoveGroup
            End If

        End Using
        Return (result)

    End Function


    <WebMethod(Description:="Update an existing Group.")> _
    Public Function EditGroup(ByVal Postoffice As String, _
                              ByVal GroupName As String, _
                              ByVal NewGroupName As String, _
                              ByVal NewGroupStatus As Long) As Long

        Dim result As Long


        Using GR As New MailEnable.Administration.Group
            'Setup the Object Properties
            GR.Postoffice = Postoffice

            GR.GroupName = GroupName
            GR.GroupStatus = -1
            GR.RecipientAddress = ""

            ' The recipient address is rebuilt from NewGroupName in the same format as AddGroup.
            ' The current Postoffice is passed as the post office value. NewGroupStatus is
            ' narrowed with CInt and not range-checked.
            result = GR.EditGroup("[SF:" + Postoffice + "/" + NewGroupName + "]", Postoffice, NewGroupName, "1", CInt(NewGroupStatus))

        End Using
        Return (result)

    End Function

End Class
