Imports MailEnable.Administration
Imports MailEnable.Administration.Providers
Imports MailEnable.Administration.LoginReports
Imports System.Web.Services
''' <summary>
''' Name/value pair held in the arrays that ItemPropertyManager reads and rewrites.
''' </summary>
Public Structure ItemProperty
    Public Name As String
    Public Value As String
End Structure
Public Module ItemPropertyManager
    '** Get an Item Property
    Function GetProp(ByRef Props() As ItemProperty, ByVal PropName As String) As String
        ' Scans in order and returns the first matching Value. It returns Nothing when no name
        ' matches or the array is empty, and Props must not be Nothing.
        Dim rc As String = Nothing
        For Each PropField As ItemProperty In Props
            If (PropField.Name = PropName) Then
                rc = PropField.Value
                Exit For
            End If
        Next
        Return rc
    End Function
    '** Set an Item Property
    Function SetProp(ByRef Props() As ItemProperty, ByVal PropName As String, ByVal PropValue As String) As Long
        ' Every entry with the name is updated, so duplicates all get the value. Otherwise one
        ' entry is appended at the end. Props is replaced by a new array, and rc is never
        ' assigned, so 0 is returned.
        Dim rc As Long
        Dim PropsTemp As New List(Of ItemProperty)

        Dim Appended As Boolean = False
        For Each PropField As ItemProperty In Props
            If (PropField.Name = PropName) Then
                ' PropField is a copy of the structure, so this changes only the copy added to
                ' PropsTemp, not Props itself.
                PropField.Value = PropValue
                Appended = True
            End If
            PropsTemp.Add(PropField)
        Next

        If Not Appended Then
            Dim newPropField As ItemProperty
            newPropField.Name = PropName
            newPropField.Value = PropValue
            PropsTemp.Add(newPropField)
        End If

        Props = PropsTemp.ToArray()

        Return rc
    End Function
    '** Erase an Item Property
    Function EraseProp(ByRef Props() As ItemProperty, ByVal PropName As String) As Long
        ' Removes every entry with the name and keeps the order of the rest. Props becomes a new
        ' array, and 0 is returned.
        Dim rc As Long
        Dim PropsTemp As New List(Of ItemProperty)
        For Each PropField As ItemProperty In Props
            If (PropField.Name <> PropName) Then
                PropsTemp.Add(PropField)
            End If
        Next
        Props = PropsTemp.ToArray()
        Return rc
    End Function
End Module
