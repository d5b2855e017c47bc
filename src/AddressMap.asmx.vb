Imports System.Web.Services
''' <summary>
''' Each WebMethod below builds a MailEnable.Administration.AddressMap from its parameters and
''' returns that object's Long result code to the SOAP caller.
''' </summary>
<System.Web.Services.WebService(Namespace:="http://webadmin.example/FenlaRex/AddressMap")> _
Public Class AddressMap
    Inherits System.Web.Services.WebService

#Region " Component Designer generated code "

    ''' <summary>
    ''' InitializeComponent creates the components container that Dispose releases later.
    ''' </summary>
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
    ''' The designer container is released only on an explicit dispose (disposing True). The
    ''' WebService base is always given its own cleanup afterwards.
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


    'AddAddressMap
    <WebMethod(Description:="Add an Address Map.")> _
    Public Function AddAddressMap(ByVal AccountName As String, _
                            ByVal SourceAddress As String, _
                            ByVal DestinationAddress As String, _
                            ByVal Scope As String, _
                            ByVal Status As Long) As Long
        Dim result As Long

        result = 0

        ' Using disposes the administration object even if a property setter or AddAddressMap
        ' throws. result stays 0 unless the add call returns.
        Using AM As New MailEnable.Administration.AddressMap

            AM.Account = AccountName

            AM.SourceAddress = SourceAddress
            AM.DestinationAddress = DestinationAddress
            ' Scope is range-checked as text. A numeric value outside 0 to 2 becomes "0": "5"
            ' gives "0", while "2" is kept. A numeric string CLng cannot hold, such as "1e30",
            ' throws inside the Try and also becomes "0". A non-numeric value such as "abc" passes
            ' through unchanged.
            Try
                If IsNumeric(Scope) Then
                    Dim tmpScope As Long
                    tmpScope = CLng(Scope)
                    If tmpScope < 0 Or tmpScope > 2 Then
                        Scope = "0"
                    End If
                End If
            Catch ex As Exception
                Scope = "0"
            End Try

            AM.Scope = Scope
            ' CInt narrows the Long status and raises an OverflowException outside the Integer
            ' range, which is not caught here.
            AM.Status = CInt(Status)


            ' The library's return code is passed back unchanged as the web method's result.
            result = AM.AddAddressMap

        End Using
        Return (result)

    End Function
    'GetAddressMap
    <WebMethod(Description:="Retrieve an existing Address Map. Returns 1 if the Address Map exists, otherwise returns 0.")> _
    Public Function GetAddressMap(ByVal AccountName As String, _
                            ByVal SourceAddress As String, _
                            ByVal Scope As String, _
                            ByVal Status As Long) As Long
        Dim ObjectProperties As MailEnable.Administration.AddressMap = Nothing
        ' DestinationAddress is passed as an empty string, so this lookup supplies only account,
        ' source address, scope and status.
        GetAddressMap = GetAddressMapObjectProperties(AccountName, SourceAddress, "", Scope, Status, ObjectProperties)
        ' Only the status code leaves this method. The properties object filled by the helper is
        ' owned here once it returns, so it is disposed straight away.
        If Not ObjectProperties Is Nothing Then ObjectProperties.Dispose()
    End Function

    'ListAddressMap 
    <WebMethod(Description:="Returns a list of Address Objects. Returns 0 if failure, 1 if complete, 2 if partial return")> _
    Public Function ListAddressMap(ByRef ObjectList() As MailEnable.Administration.AddressMap, _
                                  ByVal AccountName As String, _
                                  ByVal SourceAddress As String, _
                                  ByVal DestinationAddress As String, _
                                  ByVal Scope As String, _
                                  ByVal Status As Long, _
                                   ByVal Top As Long, _
                                  ByVal MaxLength As Long) As Long


        Dim result As Long
        result = 0

        ' Matches are stored as clones because AM is reused for the whole enumeration and disposed
        ' at End Using.
        Dim ObjectArray As New System.Collections.Generic.List(Of MailEnable.Administration.AddressMap)

        Using AM As New MailEnable.Administration.AddressMap
            'Setup the Object Properties
            AM.Account = AccountName

            AM.SourceAddress = SourceAddress
            AM.DestinationAddress = DestinationAddress
            ' This is the same Scope normalization as in AddAddressMap, applied before the first
            ' find.
            Try
                If IsNumeric(Scope) Then
                    Dim tmpScope As Long
                    tmpScope = CLng(Scope)
                    If tmpScope < 0 Or tmpScope > 2 Then
                        Scope = "0"
                    End If
                End If
            Catch ex As Exception
                Scope = "0"
            End Try

            AM.Scope = Scope
            AM.Status = CInt(Status)

            'Return only the top records
            Dim count As Long = 0L

            ' count numbers each record the enumeration yields. Records after the first Top are
            ' kept, and the first record past Top + MaxLength ends the loop with result 2.
            ' Example: Top = 10 and MaxLength = 5 skip records 1 to 10, keep 11 to 15, and stop
            ' with 2 on record 16. If the enumeration ends by record 15, result stays 1.
            If AM.FindFirstAddressMap = 1 Then
                result = 1
                Do
                    count = count + 1
                    If count > (Top + MaxLength) Then
                        result = 2
                        Exit Do
                    End If
                    ' We need to double check the enumeration returned records
                    If (MaxLength <> -1 And count > Top) Then
                        ObjectArray.Add(AM.Clone)
                    End If
                    'Update the Object Properties
                    AM.Account = AccountName

                    ' The caller's criteria are written back before each FindNextAddressMap, so
                    ' every step searches with the same filters as the first find. Scope was
                    ' normalized already, so repeating the check leaves it as it is.
                    AM.SourceAddress = SourceAddress
                    AM.DestinationAddress = DestinationAddress
                    Try
                        If IsNumeric(Scope) Then
                            Dim tmpScope As Long
                            tmpScope = CLng(Scope)
                            If tmpScope < 0 Or tmpScope > 2 Then
                                Scope = "0"
                            End If
                        End If
                    Catch ex As Exception
                        Scope = "0"
                    End Try

                    AM.Scope = Scope
                    AM.Status = CInt(Status)

                Loop While AM.FindNextAddressMap = 1
                ' ObjectList is assigned only when the first find succeeds. With no match it keeps
                ' whatever the caller passed, and result is 0.
                ObjectList = ObjectArray.ToArray
            End If
            ' FindClose runs whether or not a record was found, and before AM is disposed.
            AM.FindClose()
        End Using
        Return (result)


    End Function

    'GetAddressMapObjectProperties
    <WebMethod(Description:="Retrieves the properties of an existing Address Map. Returns 1 if the Address Map exists, otherwise returns 0.")> _
    Public Function GetAddressMapObjectProperties(ByVal AccountName As String, _
                             ByVal SourceAddress As String, _
                             ByVal DestinationAddress As String, _
                             ByVal Scope As String, _
                             ByVal Status As Long, _
                             ByRef ObjectProperties As MailEnable.Administration.AddressMap) _
            As Long


        Dim result As Long
        ' The new object goes back to the caller by reference and is not disposed here. The caller
        ' owns it, as GetAddressMap shows.
        ObjectProperties = New MailEnable.Administration.AddressMap
        'Setup the Object Properties
        ObjectProperties.Account = AccountName

        ObjectProperties.SourceAddress = SourceAddress
        ObjectProperties.DestinationAddress = DestinationAddress
        ' Scope gets the same normalization as in AddAddressMap before the lookup.
        Try
            If IsNumeric(Scope) Then
                Dim tmpScope As Long
                tmpScope = CLng(Scope)
                If tmpScope < 0 Or tmpScope > 2 Then
                    Scope = "0"
                End If
            End If
        Catch ex As Exception
            Scope = "0"
        End Try

        ObjectProperties.Scope = Scope
        ObjectProperties.Status = CInt(Status)


        ' GetAddressMap's return code is passed back as is.
        result = ObjectProperties.GetAddressMap

        Return (result)

    End Function

    'RemoveAddressMap
    <WebMethod(Description:="Remove an existing Address Map. Returns 1 if the Address Map was successfully removed, otherwise returns 0 if it doesn't exist.")> _
    Public Function RemoveAddressMap(ByVal AccountName As String, _
                         ByVal SourceAddress As String, _
                            ByVal DestinationAddress As String, _
                         ByVal Scope As String, _
                         ByVal Status As Long) As Long
        Dim result As Long

        Using AM As New MailEnable.Administration.AddressMap

            AM.Account = AccountName

            AM.SourceAddress = SourceAddress
            AM.DestinationAddress = DestinationAddress
            Try
                If IsNumeric(Scope) Then
                    Dim tmpScope As Long
                    tmpScope = CLng(Scope)
                    If tmpScope < 0 Or tmpScope > 2 Then
                        Scope = "0"
                    End If
                End If
            Catch ex As Exception
                Scope = "0"
            End Try

            AM.Scope = Scope
            AM.Status = CInt(Status)
            'Check to see if the Address Map exists
            If GetAddressMap(AccountName, SourceAddress, Scope, Status) = 1 Then
                ' The existence check reuses GetAddressMap with the already normalized Scope and
                ' no destination. When it does not report 1, result keeps its Long default of 0
                ' and nothing is removed.
                result = AM.RemoveAddressMap(False)
            End If

        End Using
        Return (result)

    End Function

    'EditAddressMap
    <WebMethod(Description:="Update an existing Address Map. Returns 1 if the Address Map was successfully updated, otherwise returns 0 if it doesn't exist.")> _
    Public Function EditAddressMap(ByVal AccountName As String, _
                                   ByVal SourceAddress As String, _
                                   ByVal DestinationAddress As String, _
                                   ByVal Scope As String, _
                                   ByVal Status As Long, _
                                    ByVal NewAccountName As String, _
                                     ByVal NewSourceAddress As String, _
                                   ByVal NewDestinationAddress As String, _
                                   ByVal NewScope As String, _
                                   ByVal NewStatus As Long) As Long
        Dim result As Long

        Using AM As New MailEnable.Administration.AddressMap

            AM.Account = AccountName

            AM.SourceAddress = SourceAddress
            AM.DestinationAddress = DestinationAddress
            Try
                If IsNumeric(Scope) Then
                    Dim tmpScope As Long
                    tmpScope = CLng(Scope)
                    If tmpScope < 0 Or tmpScope > 2 Then
                        Scope = "0"
                    End If
                End If
            Catch ex As Exception
                Scope = "0"
            End Try

            AM.Scope = Scope
            AM.Status = CInt(Status)
            'Check to see if the Address Map exists
            If GetAddressMap(AccountName, SourceAddress, Scope, Status) = 1 Then
                ' Only the lookup Scope is range-checked. NewScope is forwarded as given, and
                ' NewStatus is narrowed with CInt, which throws outside the Integer range. Without
                ' a match, result keeps its Long default of 0.
                result = AM.EditAddressMap(NewAccountName, NewSourceAddress, NewDestinationAddress, NewScope, CInt(NewStatus))
            End If

        End Using
        Return (result)

    End Function
End Class
