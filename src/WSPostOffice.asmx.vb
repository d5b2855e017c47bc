Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel

Imports MailEnable.Administration
Imports MailEnable.Administration.Providers

''' <summary>
''' Each web method wraps one MailEnable.Administration.Postoffice call keyed by Account and Name.
''' Status is -1 when looking up, or clamped to 0..1 when writing.
''' </summary>
<WebService(Namespace:="http://webadmin.example/FenlaRex/PostOffice")> _
Public Class PostOffice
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
        components = New System.ComponentModel.Container()
    End Sub

    ''' <summary>
    ''' The designer container is released only on an explicit dispose, but the base class is
    ''' disposed either way.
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
    <WebMethod(Description:="Add a new Post Office. A Status value of 1 will " & _
       "enable the Post Office, while a Status value of 0 will disable it. " & _
       "Returns 1 if the Post Office was successfully added, otherwise " & _
       "returns 0 if it cannot be created.")> _
    Public Function AddPostoffice(ByVal Account As String, ByVal Name As String, ByVal Status As Long) As Long
        Dim rc As Long = 0
        Using objPostOffice As New MailEnable.Administration.Postoffice
            objPostOffice.Account = Account
            objPostOffice.Name = Name
            ' Any Status other than 0 or 1 is stored as 0.
            If (Status < 0 Or Status > 1) Then
                objPostOffice.Status = 0
            Else
                objPostOffice.Status = Status
            End If
            ' No existence check is made here, so AddPostoffice's own code is returned.
            rc = objPostOffice.AddPostoffice
        End Using
        Return rc
    End Function

    <WebMethod(Description:="Get a Post Office. Returns 1 if the " & _
       "PostOffice exists, otherwise returns 0.")> _
    Public Function GetPostoffice(ByVal Account As String, ByVal Name As String) As Long
        Dim ObjectProperties As MailEnable.Administration.Postoffice = Nothing

        ' Only the code is kept, and the object created for the lookup is disposed here.
        GetPostoffice = GetPostofficeObjectProperties(Account, Name, ObjectProperties)
        If Not ObjectProperties Is Nothing Then ObjectProperties.Dispose()
    End Function

    <WebMethod(Description:="Gets the Properties of a PostOffice")> _
    Public Function GetPostofficeObjectProperties(ByVal Account As String, ByVal Name As String, ByRef ObjectProperties As MailEnable.Administration.Postoffice) As Long
        ' The object is returned through ObjectProperties, so it is not disposed here. The caller
        ' must dispose it.
        ObjectProperties = New MailEnable.Administration.Postoffice
        ObjectProperties.Account = Account
        ObjectProperties.Name = Name
        ObjectProperties.Status = -1
        GetPostofficeObjectProperties = ObjectProperties.GetPostoffice()
    End Function

    ''' <summary>
    ''' Skips Top matches and collects up to MaxLength. Returns 0 if nothing is found, 1 when the
    ''' search runs out, or 2 when more remained. For example, Top=5 and MaxLength=5 collect matches
    ''' 6 to 10.
    ''' </summary>
    <WebMethod(Description:="Returns a list of Postoffice Objects. Returns 0 if failure, 1 if complete, 2 if partial return")> _
    Public Function ListPostoffice(ByRef ObjectList As MailEnable.Administration.Postoffice(), ByVal Account As String, ByVal Postoffice As String, ByVal Top As Long, ByVal MaxLength As Long) As Long
        Dim rc As Long = 0
        Dim PostOfficeList As New List(Of MailEnable.Administration.Postoffice)

        Using Obj As New MailEnable.Administration.Postoffice
            Obj.Account = Account
            ' The Postoffice parameter is the Name used for the first and each later search.
            Obj.Name = Postoffice
            Obj.Status = -1
            Dim Count As Long = 0
            If Obj.FindFirstPostoffice = 1 Then
                rc = 1
                Do
                    Count += 1
                    ' Once Count passes Top+MaxLength, rc becomes 2 and that record is not added.
                    ' With MaxLength -1, nothing is collected.
                    If Count > (Top + MaxLength) Then
                        rc = 2
                        Exit Do
                    End If

                    If (MaxLength <> -1) And (Count > Top) Then
                        PostOfficeList.Add(Obj.Clone)
                    End If

                    ' These lines restore the starting values so each FindNextPostoffice call sees
                    ' the same fields as the first search.
                    Obj.Account = Account
                    Obj.Name = Postoffice
                    Obj.Status = -1
                Loop While Obj.FindNextPostoffice = 1
                ' ObjectList is assigned only when FindFirstPostoffice returned 1. Otherwise it
                ' keeps whatever value the caller passed in.
                ObjectList = PostOfficeList.ToArray()
            End If
            ' FindClose runs whether or not any post office was found.
            Obj.FindClose()
        End Using
        Return rc
    End Function

    <WebMethod(Description:="Remove an existing Post Office. Returns 1 if " & _
        "the Post Office was successfully removed, otherwise returns 0.")> _
    Public Function RemovePostoffice(ByVal Account As String, ByVal Name As String) As Long
        Using objPostOffice As New MailEnable.Administration.Postoffice
            objPostOffice.Account = Account
            objPostOffice.Name = Name
            objPostOffice.Status = -1
            ' The return code comes straight from RemovePostoffice, with no lookup first.
            RemovePostoffice = objPostOffice.RemovePostoffice
        End Using
    End Function

    <WebMethod(Description:="Edit an existing Post Office. A Status value " & _
       "of 1 will enable the Post Office, while a Status value of 0 will " & _
       "disable it. Returns 1 if the Post Office was successfully " & _
       "updated, otherwise returns 0.")> _
   Public Function EditPostoffice(ByVal Account As String, ByVal Name As String, ByVal NewName As String, ByVal NewStatus As Long) As Long
        Dim rc As Long = 0
        Using objPostOffice As New MailEnable.Administration.Postoffice
            objPostOffice.Account = Account
            objPostOffice.Name = Name
            objPostOffice.Status = -1
            ' A NewStatus outside 0..1 is sent as 0.
            If (NewStatus < 0 Or NewStatus > 1) Then
                NewStatus = 0
            End If
            ' NewName is passed as both the first and third argument, and Account is not changed.
            rc = objPostOffice.EditPostoffice(NewName, NewStatus, NewName)
        End Using
        Return rc
    End Function
End Class
