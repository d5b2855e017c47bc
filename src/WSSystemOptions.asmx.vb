Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel

Imports MailEnable.Administration
Imports MailEnable.Administration.Providers

<WebService(Namespace:="http://webadmin.example/FenlaRex/SystemOptions")> _
Public Class SystemOptions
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

    <WebMethod(Description:="Get a system option.")> _
    Public Function GetOption(ByVal PostOffice As String, ByVal Scope As Long, ByVal ValueName As String) As String
        Dim retValue As String = String.Empty
        Dim rc As Long
        Dim sysOption As New SystemOption
        Try

            sysOption.Scope = Scope
            sysOption.Query = PostOffice
            sysOption.ValueName = ValueName

            rc = sysOption.GetOption()

            If (rc = 1) Then
                retValue = sysOption.Value
            End If
        Finally
            If (Not (sysOption Is Nothing)) Then
                sysOption.Dispose()
            End If
        End Try
        Return retValue
    End Function

    <WebMethod(Description:="Set a system option.")> _
    Public Function SetOption(ByVal PostOffice As String, ByVal Scope As Long, ByVal ValueName As String, ByVal Value As String) As Long

        Using sysOption As New SystemOption
            sysOption.Scope = Scope
            sysOption.Query = PostOffice
            sysOption.ValueName = ValueName
            sysOption.Value = Value

            Dim rc As Long = sysOption.SetOption()

            Return rc
        End Using

    End Function
End Class
