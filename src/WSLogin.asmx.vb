Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel

Imports MailEnable.Administration
Imports MailEnable.Administration.Providers
Imports MailEnable.Administration.LoginReports


''' <summary>
''' Each web method builds its own MailEnable.Administration.Login, fills the fields used for the
''' lookup, makes one library call and returns that call's Long code. No state is kept between
''' requests. A user name without "@" is qualified with the post office, so "bob" under post office
''' "po1" becomes "bob@po1".
''' </summary>
<WebService(Namespace:="http://webadmin.example/FenlaRex/Login")> _
Public Class Login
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

    ''' <summary>
    ''' The password is checked first, then the login is looked up, and the record is written only
    ''' when that lookup finds nothing.
    ''' </summary>
    <WebMethod(Description:="Add a new Login. Returns 1 if the Login was " & _
    "successfully added, otherwise returns 0 if it already exists.")> _
    Public Function AddLogin(ByVal PostOffice As String, ByVal Username As String, ByVal Password As String, ByVal Description As String, ByVal Status As Long, ByVal Rights As String) As Long
        Using loginData As New MailEnable.Administration.Login
            ' On a password that fails the UTF8 check, the method returns 0 before any GetLogin or
            ' AddLogin call. The random placeholder is written only to this local object, which
            ' the Using block then disposes.
            If Not MailEnable.Administration.Login.IsValidPassword(Password, "UTF8") Then
                loginData.Password = "InvalidCharacters_" & Guid.NewGuid.ToString("N")
                Return 0
            End If

            loginData.Account = PostOffice

            If Username.Contains("@") Then
                loginData.UserName = Username
            Else
                loginData.UserName = Username & "@" & PostOffice
            End If

            ' The same blank and -1 values are set before every lookup in this class, so GetLogin
            ' always starts from identical field values apart from the account and user name.
            loginData.Description = ""
            loginData.LastAttempt = -1
            loginData.LastSuccessfulLogin = -1
            loginData.LoginAttempts = -1
            loginData.Password = ""
            loginData.Rights = ""
            loginData.Status = -1

            ' A result of 0 means no login was found, and only then are the caller's values copied
            ' in and AddLogin run. When a login already exists, the If is skipped and the function
            ' returns the Long default of 0.
            If loginData.GetLogin = 0 Then
                loginData.Description = Description
                loginData.LastAttempt = 0
                loginData.LastSuccessfulLogin = 0
                loginData.LoginAttempts = 0
                loginData.Password = Password
                loginData.Rights = Rights
                ' A Status outside 0..1 is stored as 0, so 5 or -1 both become 0.
                If (Status < 0 Or Status > 1) Then
                    loginData.Status = 0
                Else
                    loginData.Status = Status
                End If
                Return loginData.AddLogin
            End If
        End Using
    End Function

    <WebMethod(Description:="Retrieve an existing Login. Returns 1 if the Login exists, otherwise returns 0.")> _
    Public Function GetLogin(ByVal PostOffice As String, ByVal Username As String) As Long
        Dim ObjectProperties As MailEnable.Administration.Login = Nothing
        ' Reuses GetLoginObjectProperties for the lookup and keeps only its return code. The
        ' object it creates is disposed here because nothing else holds it.
        GetLogin = GetLoginObjectProperties(PostOffice, Username, ObjectProperties)
        If Not ObjectProperties Is Nothing Then ObjectProperties.Dispose()
    End Function

    <WebMethod(Description:="Gets the Properties of a Login")> _
    Public Function GetLoginObjectProperties(ByVal PostOffice As String, ByVal Username As String, ByRef ObjectProperties As MailEnable.Administration.Login) As Long
        ' There is no Using here because the new object is handed back through ObjectProperties.
        ' The caller owns it and must dispose it, as GetLogin does.
        ObjectProperties = New MailEnable.Administration.Login
        ObjectProperties.Account = PostOffice
        ObjectProperties.LastAttempt = -1
        ObjectProperties.LastSuccessfulLogin = -1
        ObjectProperties.LoginAttempts = -1
        ObjectProperties.Password = ""
        ObjectProperties.Rights = ""
        ObjectProperties.Status = -1
        ' InStr is 1-based and returns 0 when "@" is absent. It also returns 0 when Username is
        ' Nothing, which yields "@" followed by PostOffice.
        If InStr(Username, "@") = 0 Then
            Username = Username & "@" & PostOffice
        End If
        ObjectProperties.UserName = Username

        GetLoginObjectProperties = ObjectProperties.GetLogin()
    End Function

    ''' <summary>
    ''' Skips the first Top matches and collects up to MaxLength after them. rc stays 0 with an
    ''' empty array when FindFirstLogin does not return 1, becomes 1 when the search runs out, and
    ''' becomes 2 when more records remained.
    ''' </summary>
    <WebMethod(Description:="Returns a list of Login Objects. Returns 0 if failure, 1 if complete, 2 if partial return")> _
    Public Function ListLogin(ByRef ObjectList As MailEnable.Administration.Login(), ByVal PostOffice As String, ByVal Username As String, ByVal Top As Long, ByVal MaxLength As Long) As Long
        Dim rc As Long = 0
        Dim LoginList As New List(Of MailEnable.Administration.Login)

        If InStr(Username, "@") = 0 Then
            Username = Username & "@" & PostOffice
        End If

        Using Obj As New MailEnable.Administration.Login
            Obj.Account = PostOffice
            Obj.LastAttempt = -1
            Obj.LastSuccessfulLogin = -1
            Obj.LoginAttempts = -1
            Obj.Password = ""
            Obj.Rights = ""
            Obj.Status = -1
            Obj.UserName = Username

            Dim Count As Long = 0

            If Obj.FindFirstLogin = 1 Then
                rc = 1
                Do
                    Count += 1
                    ' With Top=10 and MaxLength=5, records 11 to 15 are collected. Reading a 16th
                    ' sets rc to 2 and ends the loop before that record is added.
                    If Count > (Top + MaxLength) Then
                        rc = 2
                        Exit Do
                    End If

                    ' With MaxLength -1, nothing is collected, and the loop stops with rc=2 once
                    ' Count exceeds Top-1. For example, Top=0 ends on the first record.
                    If (MaxLength <> -1) And (Count > Top) Then
                        ' The clone is taken before the lines below overwrite Obj's fields.
                        LoginList.Add(Obj.Clone)
                    End If

                    ' These lines restore the values set before FindFirstLogin, so each
                    ' FindNextLogin call starts from the same field values as the first search.
                    Obj.Account = PostOffice
                    Obj.LastAttempt = -1
                    Obj.LastSuccessfulLogin = -1
                    Obj.LoginAttempts = -1
                    Obj.Password = ""
                    Obj.Rights = ""
                    Obj.Status = -1
                    Obj.UserName = Username
                Loop While Obj.FindNextLogin = 1
            End If
            ' ObjectList is assigned whether or not anything matched, so callers get an array,
            ' possibly empty. FindClose runs after every search.
            ObjectList = LoginList.ToArray()
            Obj.FindClose()
        End Using
        Return rc
    End Function

    <WebMethod(Description:="Remove an existing Login. Returns 1 if the " & _
    "Login was successfully removed, otherwise returns 0.")> _
   Public Function RemoveLogin(ByVal PostOffice As String, ByVal Username As String) As Long
        Dim rc As Long = 0

        Using loginData As New MailEnable.Administration.Login
            loginData.Account = PostOffice
            loginData.LastAttempt = -1
            loginData.LastSuccessfulLogin = -1
            loginData.LoginAttempts = -1
            loginData.Password = ""
            loginData.Rights = ""
            loginData.Status = -1

            If Username.Contains("@") Then
                loginData.UserName = Username
            Else
                loginData.UserName = Username & "@" & PostOffice
            End If

            ' RemoveLogin's code is returned directly, with no existence check first.
            rc = loginData.RemoveLogin
        End Using
        Return rc
    End Function

    <WebMethod(Description:="Update an existing Login. Returns 1 if the " & _
    "Login was successfully updated, otherwise returns 0.")> _
   Public Function EditLogin(ByVal PostOffice As String, ByVal Username As String, ByVal NewPostOffice As String, ByVal NewUsername As String, ByVal NewPassword As String, ByVal NewStatus As Long, ByVal NewDescription As String, ByVal NewRights As String) As Long
        Dim rc As Long = 0

        Using loginData As New MailEnable.Administration.Login
            loginData.Account = PostOffice
            loginData.LastAttempt = -1
            loginData.LastSuccessfulLogin = -1
            loginData.LoginAttempts = -1
            loginData.Password = ""
            loginData.Rights = ""
            loginData.Status = -1

            If Username.Contains("@") Then
                loginData.UserName = Username
            Else
                loginData.UserName = Username & "@" & PostOffice
            End If

            ' NewUsername is qualified with the old PostOffice, not NewPostOffice. For example,
            ' "bob" with PostOffice "po1" and NewPostOffice "po2" becomes "bob@po1".
            If Not NewUsername.Contains("@") Then
                NewUsername = NewUsername & "@" & PostOffice
            End If

            rc = loginData.EditLogin(NewUsername, NewStatus, NewPassword, NewPostOffice, NewDescription, 0, 0, 0, NewRights)
        End Using
        Return rc
    End Function
End Class
