Imports System.Web.Services
''' <summary>
''' Each WebMethod below wraps one MailEnable.Administration.Directory call keyed by a post office
''' and returns the library's Long code.
''' </summary>
<System.Web.Services.WebService(Namespace:="http://webadmin.example/FenlaRex/Directory")> _
Public Class Directory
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
    '   AddDirectory 
    '   GetDirectory 
    '   Remove Directory 
    '   GetDirectoryObject Properties
    '   EditDirectory


    'AddDirectory 
    <WebMethod(Description:="Add a new Directory entry. Returns 1 if the Directory was successfully added, otherwise returns 0 if it already exists.")> _
    Public Function AddDirectory(ByVal PostOffice As String, _
                               ByVal DisplayName As String, _
                                  ByVal MailAddress As String) As Long
        Dim result As Long
        ' AB is created outside a Using block, so it is disposed explicitly once the call returns.
        Dim AB As New MailEnable.Administration.Directory

        AB.Account = PostOffice
        AB.DisplayName = DisplayName
        ' A new entry gets empty entry and locator IDs and EntryType 1. Only the post office,
        ' display name and mail address come from the caller.
        AB.DirectoryEntryID = ""
        AB.DirectoryLocatorID = ""
        AB.EntryType = 1
        AB.MailAddress = MailAddress

        result = AB.AddDirectory()

        AB.Dispose()
        AB = Nothing

        Return (result)

    End Function
    'GetDirectory 
    <WebMethod(Description:="Retrieve an existing Directory entry. Returns 1 if the Directory exists, otherwise returns 0.")> _
    Public Function GetDirectory(ByVal PostOffice As String, _
                                      ByVal DirectoryEntryID As String) As Long
        Dim ObjectProperties As MailEnable.Administration.Directory = Nothing
        ' Only the status code is returned. The object filled by GetDirectoryObjectProperties is
        ' disposed straight away.
        GetDirectory = GetDirectoryObjectProperties(PostOffice, DirectoryEntryID, ObjectProperties)
        If Not ObjectProperties Is Nothing Then ObjectProperties.Dispose()
    End Function
    'ListDirectory  
    <WebMethod(Description:="Returns a list of Directory Objects. Returns 0 if failure, 1 if complete, 2 if partial return")> _
    Public Function ListDirectory(ByRef ObjectList() As MailEnable.Administration.Directory, _
                                  ByVal Postoffice As String, _
                                 ByVal DisplayName As String, _
                                  ByVal DirectoryEntryID As String, _
                                  ByVal DirectoryLocatorID As String, _
                                 ByVal EntryType As Long, _
                                 ByVal MailAddress As String, _
                                  ByVal Top As Long, _
                                ByVal MaxLength As Long) As Long


        Dim result As Long
        result = 0

        ' Results are stored as clones because AB is reused across the enumeration and disposed at
        ' End Using.
        Dim ObjectArray As New System.Collections.Generic.List(Of MailEnable.Administration.Directory)

        Using AB As New MailEnable.Administration.Directory
            'Setup the Object Properties
            AB.Account = Postoffice
            ' Every search field here comes from the caller, including EntryType, and the same
            ' values are restored before each later find.
            AB.DisplayName = DisplayName
            AB.DirectoryEntryID = DirectoryEntryID
            AB.DirectoryLocatorID = DirectoryLocatorID
            AB.EntryType = EntryType
            AB.MailAddress = MailAddress

            'Return only the top records
            Dim count As Long = 0L

            ' Paging follows the same rule as the other List methods. With Top = 0 and MaxLength =
            ' 20, records 1 to 20 are kept and a 21st record ends the loop with result 2.
            ' MaxLength = -1 keeps nothing.
            If AB.FindFirstDirectory = 1 Then
                result = 1
                Do
                    count = count + 1
                    If count > (Top + MaxLength) Then
                        result = 2
                        Exit Do
                    End If
                    ' We need to double check the enumeration returned records
                    If (MaxLength <> -1 And count > Top) Then
                        ObjectArray.Add(AB.Clone)
                    End If
                    'Update the Object Properties
                    AB.Account = Postoffice
                    ' The criteria are rewritten so FindNextDirectory always searches with the
                    ' caller's original values.
                    AB.DisplayName = DisplayName
                    AB.DirectoryEntryID = DirectoryEntryID
                    AB.DirectoryLocatorID = DirectoryLocatorID
                    AB.EntryType = EntryType
                    AB.MailAddress = MailAddress

                Loop While AB.FindNextDirectory = 1
                ' ObjectList is assigned only after a successful first find. With no match it is
                ' left as passed, and result is 0.
                ObjectList = ObjectArray.ToArray
            End If
            ' FindClose runs in both branches before AB is disposed.
            AB.FindClose()
        End Using
        Return (result)

    End Function


    'GetDirectoryObjectProperties
    <WebMethod(Description:="Get the properties of an existing Directory Entry. Returns 1 if the Directory Entry exists, otherwise returns 0.")> _
    Public Function GetDirectoryObjectProperties(ByVal PostOffice As String, _
                    ByVal DirectoryEntryID As String, _
                    ByRef ObjectProperties As MailEnable.Administration.Directory) _
            As Long


        Dim result As Long
        result = 0

        ' The new object is returned by reference, so disposing it is the caller's job.
        ObjectProperties = New MailEnable.Administration.Directory

        ObjectProperties.Account = PostOffice
        ObjectProperties.DirectoryEntryID = DirectoryEntryID
        ' Only PostOffice and DirectoryEntryID identify the entry. The other fields are cleared,
        ' with EntryType set to -1, before GetDirectory runs.
        ObjectProperties.DisplayName = ""
        ObjectProperties.DirectoryLocatorID = ""
        ObjectProperties.EntryType = -1
        ObjectProperties.MailAddress = ""

        result = ObjectProperties.GetDirectory()

        Return (result)

    End Function


    'Remove Directory
    <WebMethod(Description:="Remove an existing Directory entry. Returns 1 if the Directory was successfully removed, otherwise returns 0.")> _
    Public Function RemoveDirectory(ByVal PostOffice As String, _
                                      ByVal MailAddress As String, _
                                         ByVal DirectoryEntryID As String) As Long

        Dim result As Long

        Dim AB As New MailEnable.Administration.Directory

        AB.Account = PostOffice
        ' The entry to remove is described by post office, mail address and entry ID, with the
        ' remaining fields cleared. There is no existence check, so the result is exactly what
        ' RemoveDirectory returns.
        AB.MailAddress = MailAddress
        AB.DirectoryEntryID = DirectoryEntryID
        AB.DisplayName = ""
        AB.EntryType = -1
        AB.DirectoryLocatorID = ""

        result = AB.RemoveDirectory

        AB.Dispose()
        AB = Nothing

        Return (result)

    End Function

    'EditDirectory  
    <WebMethod(Description:="Update an existing Directory entry. Returns 1 if the Directory was successfully updated, otherwise returns 0.")> _
    Public Function EditDirectory(ByVal PostOffice As String, _
                                  ByVal DirectoryEntryID As String, _
                                  ByVal NewDirectoryEntryID As String, _
                                  ByVal NewEntryType As String, _
                                  ByVal NewDirectoryLocatorID As String, _
                                  ByVal NewPostOffice As String, _
                                  ByVal NewMailAddress As String, _
                                  ByVal NewDisplayName As String _
                                                                 ) As Long

        Dim result As Long

        Dim AB As New MailEnable.Administration.Directory

        AB.Account = PostOffice
        ' The current entry is identified by post office and entry ID only. EditDirectory then
        ' receives every new value, with NewEntryType passed on as the String it arrived as.
        AB.DirectoryEntryID = DirectoryEntryID
        AB.MailAddress = ""
        AB.DisplayName = ""
        AB.DirectoryLocatorID = ""

        result = AB.EditDirectory(NewDirectoryEntryID, _
                                    NewEntryType, _
                                   NewDirectoryLocatorID, _
                                    NewPostOffice, _
                                    NewMailAddress, _
                                    NewDisplayName _
                                 )

        ' The object is disposed explicitly because it is not inside a Using block.
        AB.Dispose()
        AB = Nothing

        Return (result)

    End Function
End Class
