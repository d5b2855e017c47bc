Imports System.Web.Services
Imports System.ComponentModel
''' <summary>
''' Each WebMethod below wraps one MailEnable.Administration.Domain call scoped to an account and
''' returns the library's Long code.
''' </summary>
<System.Web.Services.WebService(Namespace:="http://tempuri.org/FenlaRex/Domain")> _
Public Class Domain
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
    '   AddDomain 
    '   GetDomain 
    '   Remove Domain 
    '   GetDomain Object Properties
    '   EditDomain

    <WebMethod(Description:="Add a new Domain. A Status value of 1 will enable the Domain, while a Status value of 0 will disable it. RedirectionStatus value of 1 will enable Domain Redirection, whilst 0 will disable it. Returns 1 if the Domain was added successfully, otherwise returns 0 if the Domain already exists.")> _
   Public Function AddDomain(ByVal AccountName As String, _
                              ByVal DomainName As String, _
                              ByVal Status As Long, _
                              ByVal RedirectionHosts As String, _
                              ByVal RedirectionStatus As Long) As Long

        Dim result As Long
        result = 0
        Using AD As New MailEnable.Administration.Domain

            'Does the Domain already exist
            If GetDomain(AccountName, DomainName) = 1 Then
                ' Returning from inside Using still disposes AD. An existing domain yields 0
                ' without AddDomain being called.
                Return 0
            End If

            AD.AccountName = AccountName
            AD.DomainName = DomainName
            ' Status is limited to 0 or 1. Any other value, such as 2 or -1, is stored as 0.
            If (Status < 0 Or Status > 1) Then
                AD.Status = 0
            Else
                AD.Status = Status
            End If
            AD.DomainRedirectionHosts = RedirectionHosts
            ' RedirectionStatus is not range-checked. CInt throws an OverflowException outside the
            ' Integer range.
            AD.DomainRedirectionStatus = CInt(RedirectionStatus)

            result = AD.AddDomain()

        End Using
        Return (result)

    End Function

    <WebMethod(Description:="Get an existing Domain. Returns 1 if the Domain exists, otherwise returns 0.")> _
   Public Function GetDomain(ByVal AccountName As String, _
                             ByVal DomainName As String) As Long
        Dim ObjectProperties As MailEnable.Administration.Domain = Nothing
        ' Only the status code is returned, so the properties object filled by the helper is
        ' disposed here.
        GetDomain = GetDomainObjectProperties(AccountName, DomainName, ObjectProperties)
        If Not ObjectProperties Is Nothing Then ObjectProperties.Dispose()
    End Function

    <WebMethod(Description:="Returns a list of Domain Objects. Returns 0 if failure, 1 if complete, 2 if partial return")> _
    Public Function ListDomain(ByRef ObjectList() As MailEnable.Administration.Domain, _
                                  ByVal AccountName As String, _
                                 ByVal DomainName As String, _
                                  ByVal Status As Long, _
                                  ByVal DomainRedirectionHosts As String, _
                                  ByVal DomainRedirectionStatus As Long, _
                                  ByVal MailAddress As String, _
                                  ByVal Top As Long, _
                                ByVal MaxLength As Long) As Long


        Dim result As Long
        result = 0

        ' Clones are kept because AD is reused for every step of the search and disposed at End
        ' Using.
        Dim ObjectArray As New System.Collections.Generic.List(Of MailEnable.Administration.Domain)

        Using AD As New MailEnable.Administration.Domain
            'Setup the Object Properties
            AD.AccountName = AccountName
            ' The search values are AccountName and DomainName. Status and the redirection fields
            ' are set to -1 or empty, both for the first find and again before every later find.
            AD.DomainName = DomainName
            AD.Status = -1
            AD.DomainRedirectionHosts = ""
            AD.DomainRedirectionStatus = -1

            'Return only the top records
            Dim count As Long = 0L

            ' The paging rule is the same as in the other List methods. For example, Top = 5 and
            ' MaxLength = 2 keep records 6 and 7 and stop with result 2 on record 8. A search that
            ' ends by record 7 returns 1.
            If AD.FindFirstDomain = 1 Then
                result = 1
                Do
                    count = count + 1
                    If count > (Top + MaxLength) Then
                        result = 2
                        Exit Do
                    End If
                    ' We need to double check the enumeration returned records
                    If (MaxLength <> -1 And count > Top) Then
                        ObjectArray.Add(AD.Clone)
                    End If
                    'Update the Object Properties
                    AD.AccountName = AccountName
                    AD.DomainName = DomainName
                    AD.Status = -1
                    AD.DomainRedirectionHosts = ""
                    AD.DomainRedirectionStatus = -1

                Loop While AD.FindNextDomain = 1
            End If
            AD.FindClose()
            ' ObjectList is assigned after FindClose in every case, so a search with no match
            ' returns an empty array alongside result 0.
            ObjectList = ObjectArray.ToArray
        End Using
        Return (result)

    End Function


   'GetDomainObjectProperties
    <WebMethod(Description:="Get the properties of an existing Domain. Returns 1 if the Domain exists, otherwise returns 0.")> _
   Public Function GetDomainObjectProperties(ByVal AccountName As String, _
                              ByVal DomainName As String, _
                              ByRef ObjectProperties As MailEnable.Administration.Domain) _
           As Long


        ' The new object goes back to the caller by reference and is not disposed here.
        ObjectProperties = New MailEnable.Administration.Domain

        ObjectProperties.AccountName = AccountName
        ObjectProperties.DomainName = DomainName
        ' Only account and domain name identify the domain. The status fields are set to -1 and
        ' the hosts to empty before GetDomain.
        ObjectProperties.Status = -1
        ObjectProperties.DomainRedirectionHosts = ""
        ObjectProperties.DomainRedirectionStatus = -1

        Dim result As Long = ObjectProperties.GetDomain

        Return (result)

    End Function

    <WebMethod(Description:="Edit an existing Domain. Returns 1 if Domain successfully updated, otherwise returns 0.")> _
   Public Function EditDomain(ByVal AccountName As String, _
                              ByVal DomainName As String, _
                              ByVal NewDomainName As String, _
                              ByVal NewStatus As Long, _
                             ByVal NewRedirectionStatus As Long, _
                             ByVal NewRedirectionHosts As String, _
                             ByVal NewAccountName As String) As Long


        Dim result As Long
        Using AD As New MailEnable.Administration.Domain
            'Setup the Object Properties
            AD.AccountName = AccountName
            AD.DomainName = DomainName
            AD.Status = -1
            AD.DomainRedirectionHosts = ""
            AD.DomainRedirectionStatus = -1

            ' A NewStatus outside 0 to 1 becomes 0 before it is passed on, the same rule AddDomain
            ' applies. NewRedirectionStatus is only narrowed with CInt.
            If (NewStatus < 0 Or NewStatus > 1) Then
                NewStatus = 0
            End If

            ' There is no existence check here, so the result is whatever EditDomain returns for
            ' the domain identified by AccountName and DomainName.
            result = AD.EditDomain(NewDomainName, NewStatus, CInt(NewRedirectionStatus), NewRedirectionHosts, NewAccountName)

        End Using
        Return (result)

    End Function


    <WebMethod(Description:="Remove an existing Domain. Returns 1 if the Domain was successfully removed, otherwise returns 0.")> _
    Public Function RemoveDomain(ByVal AccountName As String, ByVal DomainName As String) As Long

        Dim result As Long

        Using AD As New MailEnable.Administration.Domain
            'Setup the Object Properties
            AD.AccountName = AccountName
            AD.DomainName = DomainName
            AD.Status = -1
            AD.DomainRedirectionHosts = ""
            AD.DomainRedirectionStatus = -1

            ' RemoveDomain is called directly, without the GetDomain check that AddDomain makes,
            ' so its own return code is the result.
            result = AD.RemoveDomain

        End Using
        Return (result)

    End Function

End Class
