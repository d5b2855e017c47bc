Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel

Imports MailEnable.Administration
Imports MailEnable.Administration.Providers

''' <summary>
''' Each web method builds its own MailEnable.Administration.Mailbox, sets the post office and
''' mailbox name with -1 or blank in the other fields, and returns one library call's result. The
''' auto-signature methods instead pass the account and mailbox as arguments.
''' </summary>
<WebService(Namespace:="http://webadmin.example/FenlaRex/Mailbox")> _
Public Class Mailbox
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
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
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
    ''' The mailbox is looked up first, and a new one is added only if that lookup does not return
    ''' 1.
    ''' </summary>
    <WebMethod(Description:="Add a new Mailbox. A Status value of 1 will " & _
    "enable the Mailbox, while a Status value of 0 will disable it. " & _
    "Returns 1 if the Mailbox was successfully created, otherwise returns 0 " & _
    "if it cannot be created.")> _
    Public Function AddMailbox(ByVal Postoffice As String, ByVal MailboxName As String, ByVal Status As Long, ByVal Limit As Long, ByVal RedirectStatus As Long, ByVal RedirectAddress As String) As Long
        Using objMailbox As New MailEnable.Administration.Mailbox
            objMailbox.Postoffice = Postoffice
            objMailbox.MailboxName = MailboxName
            objMailbox.Status = -1
            objMailbox.RedirectStatus = -1
            objMailbox.RedirectAddress = ""
            objMailbox.Size = -4
            objMailbox.Limit = -1

            ' Any result other than 1 leads to the add. When the mailbox exists, the If is skipped
            ' and the function returns the Long default of 0.
            If objMailbox.GetMailbox <> 1 Then
                ' A Status outside 0..1 becomes 0, so a value of 3 is stored as disabled.
                If (Status < 0 Or Status > 1) Then
                    objMailbox.Status = 0
                Else
                    objMailbox.Status = Status
                End If
                ' A new mailbox starts with Size 0, whatever the lookup left in that field.
                objMailbox.Size = 0
                objMailbox.Limit = Limit
                objMailbox.RedirectStatus = RedirectStatus
                objMailbox.RedirectAddress = RedirectAddress
                Return objMailbox.AddMailbox
            End If
        End Using

    End Function

    <WebMethod(Description:="Get an existing Mailbox. Returns 1 if the " & _
    "Mailbox exists, otherwise returns 0.")> _
    Public Function GetMailbox(ByVal Postoffice As String, ByVal MailboxName As String) As Long
        Dim ObjectProperties As MailEnable.Administration.Mailbox = Nothing

        ' Only the lookup code is kept. The object handed back is disposed here because no caller
        ' receives it.
        GetMailbox = GetMailboxObjectProperties(Postoffice, MailboxName, ObjectProperties)

        If Not ObjectProperties Is Nothing Then
            ObjectProperties.Dispose()
        End If
    End Function

    <WebMethod(Description:="Gets the Properties of a Mailbox")> _
    Public Function GetMailboxObjectProperties(ByVal Postoffice As String, ByVal MailboxName As String, ByRef ObjectProperties As MailEnable.Administration.Mailbox) As Long
        ' There is no Using here because the object is returned through ObjectProperties. The
        ' caller owns it and must dispose it, as GetMailbox does.
        ObjectProperties = New MailEnable.Administration.Mailbox
        ObjectProperties.Postoffice = Postoffice
        ObjectProperties.MailboxName = MailboxName
        ObjectProperties.Status = -1
        ObjectProperties.Size = -1
        ObjectProperties.Limit = -1
        ObjectProperties.RedirectStatus = -1
        ObjectProperties.RedirectAddress = ""

        GetMailboxObjectProperties = ObjectProperties.GetMailbox
    End Function

    ''' <summary>
    ''' Paging works as in the login and post office lists: skip Top mailboxes, collect up to
    ''' MaxLength, and return 0 when none is found, 1 when the search runs out, or 2 when more
    ''' remained.
    ''' </summary>
    <WebMethod(Description:="Returns a list of Mailbox Objects. Returns 0 if failure, 1 if complete, 2 if partial return")> _
    Public Function ListMailbox(ByRef ObjectList As MailEnable.Administration.Mailbox(), ByVal Postoffice As String, ByVal Top As Long, ByVal MaxLength As Long) As Long
        Dim rc As Long = 0
        Dim MailboxList As New List(Of MailEnable.Administration.Mailbox)

        Using Obj As New MailEnable.Administration.Mailbox
            Obj.Postoffice = Postoffice
            ' A blank MailboxName is used for the first search and again for each later one.
            Obj.MailboxName = ""
            Obj.Status = -1
            Obj.Size = -4
            Obj.Limit = -1
            Obj.RedirectStatus = -1
            Obj.RedirectAddress = ""
            Dim Count As Long = 0

            If Obj.FindFirstMailbox = 1 Then
                rc = 1
                Do
                    Count += 1
                    ' With Top=0 and MaxLength=20, the first 20 mailboxes are collected. Reading a
                    ' 21st sets rc to 2 and ends the loop without adding it.
                    If Count > (Top + MaxLength) Then
                        rc = 2
                        Exit Do
                    End If

                    ' With MaxLength -1, nothing is collected, and the loop stops at the first
                    ' record whose Count exceeds Top-1.
                    If (MaxLength <> -1) And (Count > Top) Then
                        ' The clone is taken before the field reset below.
                        MailboxList.Add(Obj.Clone)
                    End If

                    ' These lines restore the values set before FindFirstMailbox, so each
                    ' FindNextMailbox starts from the same field values.
                    Obj.Postoffice = Postoffice
                    Obj.MailboxName = ""
                    Obj.Status = -1
                    Obj.Size = -4
                    Obj.Limit = -1
                    Obj.RedirectStatus = -1
                    Obj.RedirectAddress = ""

                Loop While Obj.FindNextMailbox = 1
            End If
            ' ObjectList is assigned on every path, so an empty search yields an empty array.
            ' FindClose then ends the search.
            ObjectList = MailboxList.ToArray()
            Obj.FindClose()
        End Using

        Return rc
    End Function

    <WebMethod(Description:="Remove an existing Mailbox. Returns 1 if the " & _
    "Mailbox was successfully removed, otherwise returns 0.")> _
    Public Function RemoveMailbox(ByVal Postoffice As String, ByVal MailboxName As String) As Long
        Dim rc As Long = 0
        Using objMailbox As New MailEnable.Administration.Mailbox
            objMailbox.Postoffice = Postoffice
            objMailbox.MailboxName = MailboxName
            objMailbox.Status = -1
            objMailbox.Size = -1
            objMailbox.Limit = -1
            objMailbox.RedirectStatus = -1
            objMailbox.RedirectAddress = ""
            ' RemoveMailbox's code is returned as is, with no lookup first.
            rc = objMailbox.RemoveMailbox
        End Using
        Return rc
    End Function

    <WebMethod(Description:="Edit an existing Mailbox.")> _
    Public Function EditMailbox(ByVal Postoffice As String, ByVal MailboxName As String, ByVal NewMailboxName As String, ByVal NewStatus As Long, ByVal NewSize As Long, ByVal NewLimit As Long, ByVal NewRedirectStatus As Long, ByVal NewRedirectAddress As String) As Long
        Using objMailbox As New MailEnable.Administration.Mailbox
            objMailbox.Postoffice = Postoffice
            objMailbox.MailboxName = MailboxName
            objMailbox.Status = -1
            objMailbox.Size = -1
            objMailbox.Limit = -1
            objMailbox.RedirectStatus = -1
            objMailbox.RedirectAddress = ""
            ' As in AddMailbox, any NewStatus other than 0 or 1 is sent as 0.
            If (NewStatus < 0 Or NewStatus > 1) Then
                NewStatus = 0
            End If
            ' The current Postoffice is passed again, while the name, redirect, status, limit and
            ' size come from the New parameters unchanged.
            EditMailbox = objMailbox.EditMailbox(Postoffice, NewMailboxName, NewRedirectAddress, NewRedirectStatus, NewStatus, NewLimit, NewSize)
        End Using
    End Function

    <WebMethod(Description:="Get the Auto Responder contents.")> _
    Public Function GetAutoResponderContents(ByVal Postoffice As String, ByVal MailboxName As String) As String
        Using objMailbox As New MailEnable.Administration.Mailbox
            objMailbox.Postoffice = Postoffice
            objMailbox.MailboxName = MailboxName
            objMailbox.Status = -1
            objMailbox.Size = -1
            objMailbox.Limit = -1
            objMailbox.RedirectStatus = -1
            objMailbox.RedirectAddress = ""
            ' The returned string comes straight from the library for the mailbox named by the two
            ' fields set above.
            GetAutoResponderContents = objMailbox.GetAutoResponderContents
        End Using
    End Function

    <WebMethod(Description:="Get the Auto Responder status. Returns 1 if " & _
    "enabled, otherwise returns 0.")> _
    Public Function GetAutoResponderStatus(ByVal Postoffice As String, ByVal MailboxName As String) As Long
        Using objMailbox As New MailEnable.Administration.Mailbox
            objMailbox.Postoffice = Postoffice
            objMailbox.MailboxName = MailboxName
            objMailbox.Status = -1
            objMailbox.Size = -1
            objMailbox.Limit = -1
            objMailbox.RedirectStatus = -1
            objMailbox.RedirectAddress = ""
            ' The returned value comes straight from the library.
            Return objMailbox.GetAutoResponderStatus
        End Using
    End Function

    <WebMethod(Description:="Get the Auto Responder subject.")> _
    Public Function GetAutoResponderSubject(ByVal Postoffice As String, ByVal MailboxName As String) As String
        Using objMailbox As New MailEnable.Administration.Mailbox
            objMailbox.Postoffice = Postoffice
            objMailbox.MailboxName = MailboxName
            objMailbox.Status = -1
            objMailbox.Size = -1
            objMailbox.Limit = -1
            objMailbox.RedirectStatus = -1
            objMailbox.RedirectAddress = ""
            ' This follows the same setup as GetAutoResponderContents but returns the subject
            ' string.
            GetAutoResponderSubject = objMailbox.GetAutoResponderSubject
        End Using
    End Function

    <WebMethod(Description:="Get the Auto Signature status. Returns 1 if " & _
    "enabled, otherwise returns 0.")> _
    Public Function GetAutoSignatureStatus(ByVal Account As String, ByVal Mailbox As String) As Long
        ' No fields are set because the account and mailbox go in as arguments. Status stays 0
        ' unless the call assigns it, and it is returned after the Using block disposes the
        ' object.
        Dim Status As Long = 0
        Using objMailbox As New MailEnable.Administration.Mailbox
            Status = objMailbox.GetAutoSignatureStatus(Account, Mailbox)
        End Using

        Return Status
    End Function

    <WebMethod(Description:="Get the mailbox quota.")> _
    Public Function GetQuota(ByVal Postoffice As String, ByVal MailboxName As String) As Long
        Using objMailbox As New MailEnable.Administration.Mailbox
            objMailbox.Postoffice = Postoffice
            objMailbox.MailboxName = MailboxName
            objMailbox.Status = -1
            objMailbox.Size = -1
            objMailbox.Limit = -1
            objMailbox.RedirectStatus = -1
            objMailbox.RedirectAddress = ""
            ' The quota comes straight from the library, with no conversion.
            GetQuota = objMailbox.GetQuota
        End Using
    End Function

    <WebMethod(Description:="Get the signature.")> _
    Public Function GetSignature(ByVal Postoffice As String, ByVal MailboxName As String) As String
        Using objMailbox As New MailEnable.Administration.Mailbox
            objMailbox.Postoffice = Postoffice
            objMailbox.MailboxName = MailboxName
            objMailbox.Status = -1
            objMailbox.Size = -1
            objMailbox.Limit = -1
            objMailbox.RedirectStatus = -1
            objMailbox.RedirectAddress = ""
            ' The post office and mailbox name are passed both as fields and as call arguments.
            GetSignature = objMailbox.GetSignature(Postoffice, MailboxName)
        End Using
    End Function

    <WebMethod(Description:="Get the current size of the mailbox.")> _
    Public Function GetSize(ByVal Postoffice As String, ByVal MailboxName As String) As Long
        Using objMailbox As New MailEnable.Administration.Mailbox
            objMailbox.Postoffice = Postoffice
            objMailbox.MailboxName = MailboxName
            objMailbox.Status = -1
            objMailbox.Size = -1
            objMailbox.Limit = -1
            objMailbox.RedirectStatus = -1
            objMailbox.RedirectAddress = ""
            GetSize = objMailbox.GetSize
        End Using
    End Function

    <WebMethod(Description:="Set the Auto Responder message.")> _
    Public Function SetAutoResponderContents(ByVal Postoffice As String, ByVal MailboxName As String, ByVal Header As String, ByVal MessageBody As String) As Long
        Using objMailbox As New MailEnable.Administration.Mailbox
            objMailbox.Postoffice = Postoffice
            objMailbox.MailboxName = MailboxName
            objMailbox.Status = -1
            objMailbox.Size = -1
            objMailbox.Limit = -1
            objMailbox.RedirectStatus = -1
            objMailbox.RedirectAddress = ""
            ' Header is stored as given. SetAutoResponderDetails is the method that builds one
            ' from a subject.
            Return objMailbox.SetAutoResponderContents(Header, MessageBody)
        End Using
    End Function

    <WebMethod(Description:="Set Basic Auto Responder Details using the " & _
    "Subject and Message Body.")> _
    Public Function SetAutoResponderDetails(ByVal Postoffice As String, ByVal MailboxName As String, ByVal Subject As String, ByVal MessageBody As String) As Long
        ' Builds the header text itself, with From, Subject and Reply-To, before storing it with
        ' the message body.
        Using objMailbox As New MailEnable.Administration.Mailbox
            objMailbox.Postoffice = Postoffice
            objMailbox.MailboxName = MailboxName
            objMailbox.Status = -1
            objMailbox.Size = -1
            objMailbox.Limit = -1
            objMailbox.RedirectStatus = -1
            objMailbox.RedirectAddress = ""

            Dim strFromAddress As String
            Dim strDisplayName As String
            Dim strHeader As String

            ' A ReplyAddress stored on the mailbox is preferred as the sender address.
            strFromAddress = objMailbox.GetMailboxStringValue("ReplyAddress", "", True)

            If strFromAddress.Length = 0 Then
                ' When no reply address is stored, the address map whose destination is this
                ' mailbox supplies one. For example, post office "po1" and mailbox "bob" look up
                ' "[SF:po1/bob]".
                Using objAddressMap As New MailEnable.Administration.AddressMap
                    objAddressMap.Account = Postoffice
                    objAddressMap.DestinationAddress = "[SF:" & Postoffice & "/" & MailboxName & "]"
                    objAddressMap.SourceAddress = ""
                    objAddressMap.Scope = ""
                    objAddressMap.Status = -1
                    If objAddressMap.GetAddressMap = 1 Then
                        ' The wrapper is stripped and the result trimmed, so "[SMTP:bob@domain]"
                        ' becomes "bob@domain". If no map is found, the address stays empty.
                        strFromAddress = Replace(objAddressMap.SourceAddress, "[SMTP:", "")
                        strFromAddress = Trim(Replace(strFromAddress, "]", ""))
                    End If
                End Using
            End If

            strDisplayName = objMailbox.GetMailboxStringValue("DisplayName", "", True)

            ' Len treats Nothing as 0, so a missing display name also takes the bare form.
            If Len(strDisplayName) = 0 Then
                strHeader = ("From: " & strFromAddress)
            Else
                ' A display name of Bob gives: From: "Bob" <bob@domain>.
                strHeader = ("From: """ & strDisplayName & """ <" & strFromAddress & ">")
            End If

            ' Lines are joined with vbNewLine (CR LF), giving three header lines: From, then
            ' "Subject: Hello", then "Reply-To: <bob@domain>".
            strHeader = strHeader & vbNewLine & "Subject: " & Subject
            strHeader = strHeader & vbNewLine & "Reply-To: <" & strFromAddress & ">"

            Return objMailbox.SetAutoResponderContents(strHeader, MessageBody)
        End Using
    End Function

    <WebMethod(Description:="Set the Auto Responder status. A Status value " & _
               "of 1 represents enabled, whilst 0 represents disabled.")> _
    Public Function SetAutoResponderStatus(ByVal Postoffice As String, ByVal MailboxName As String, ByVal Status As Long) As Long
        Using objMailbox As New MailEnable.Administration.Mailbox
            objMailbox.Postoffice = Postoffice
            objMailbox.MailboxName = MailboxName
            objMailbox.Status = -1
            objMailbox.Size = -1
            objMailbox.Limit = -1
            objMailbox.RedirectStatus = -1
            objMailbox.RedirectAddress = ""
            ' Only 1 enables the auto responder, so 0, 2 or -1 all disable it.
            If Status = 1 Then
                Return objMailbox.SetAutoResponderStatus(True)
            Else
                Return objMailbox.SetAutoResponderStatus(False)
            End If
        End Using
    End Function

    <WebMethod(Description:="Set the Auto Responder status. A Status value " & _
               "of 1 represents enabled, whilst 0 represents disabled.")> _
    Public Function SetAutoSignatureStatus(ByVal Account As String, ByVal MailboxName As String, ByVal Status As Long) As Long
        Using objMailbox As New MailEnable.Administration.Mailbox
            ' Status is passed through unchanged, unlike SetAutoResponderStatus, which maps it to
            ' a Boolean.
            Return objMailbox.SetAutoSignatureStatus(Account, MailboxName, Status)
        End Using
    End Function

    <WebMethod(Description:="Set the signature.")> _
    Public Function SetSignature(ByVal Postoffice As String, ByVal MailboxName As String, ByVal NewSignature As String) As Long
        Dim Ret As Long = 0
        Using objMailbox As New MailEnable.Administration.Mailbox
            objMailbox.Postoffice = Postoffice
            objMailbox.MailboxName = MailboxName
            objMailbox.Status = -1
            objMailbox.Size = -1
            objMailbox.Limit = -1
            objMailbox.RedirectStatus = -1
            objMailbox.RedirectAddress = ""
            ' Ret stays 0 unless SetSignature returns a value, and it is returned after disposal.
            Ret = objMailbox.SetSignature(Postoffice, MailboxName, NewSignature)
        End Using

        Return Ret
    End Function

End Class
