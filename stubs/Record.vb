' Stand-in for the mail server's administration library: keeps its records in memory.
' The piece that every class shares: one store per class for the life of the application, the
' matching of criteria, Get, Find, Add, Remove, Edit and Clone.
Imports System.Reflection

Public MustInherit Class Record(Of T As {Record(Of T), New})
    Implements IDisposable

    Private Shared ReadOnly Stored As New List(Of T)
    Private ReadOnly KeyNames As String()
    Private Position As Integer = -1
    Private Criteria As Record(Of T)

    ' A number that no caller set starts at -1, so that it matches anything.
    Protected Sub New(ParamArray KeyNames() As String)
        Me.KeyNames = KeyNames
        For Each Prop In Properties
            If Prop.PropertyType Is GetType(Long) Then Prop.SetValue(Me, -1L)
        Next
    End Sub

    Private Shared ReadOnly Properties As PropertyInfo() = GetType(T).GetProperties(BindingFlags.Public Or BindingFlags.Instance)

    Private Shared Function Same(A As Object, B As Object) As Boolean
        Return String.Equals(CStr(A), CStr(B), StringComparison.OrdinalIgnoreCase)
    End Function

    ' The value a property asks for: Nothing, "" or a number below 0 asks for any value.
    Protected Overridable Function Criterion(Name As String, Value As Object) As Object
        Return Value
    End Function

    Private Function Matches(Item As T) As Boolean
        For Each Prop In Properties
            Dim Wanted = Criterion(Prop.Name, Prop.GetValue(Me))
            If Wanted Is Nothing OrElse "".Equals(Wanted) OrElse (TypeOf Wanted Is Long AndAlso Wanted < 0) Then Continue For
            If Not Same(Wanted, Prop.GetValue(Item)) Then Return False
        Next
        Return True
    End Function

    Private Shared Sub Copy(Source As T, Target As T)
        For Each Prop In Properties
            Prop.SetValue(Target, Prop.GetValue(Source))
        Next
    End Sub

    Public Function Clone() As T
        Dim Result As New T
        Copy(Me, Result)
        Return Result
    End Function

    ' The first stored record that matches this object's properties, or Nothing.
    Friend Function Match() As T
        SyncLock Stored
            Return Stored.Find(AddressOf Matches)
        End SyncLock
    End Function

    ' Copies the first match at or after From into this object and remembers where it stood.
    ' FindNext goes on with the criteria this object held at FindFirst.
    Private Function Find(From As Integer) As Long
        SyncLock Stored
            For Index = From To Stored.Count - 1
                If Criteria.Matches(Stored(Index)) Then
                    Copy(Stored(Index), Me)
                    Position = Index
                    Return 1
                End If
            Next
        End SyncLock
        Return 0
    End Function

    Protected Function FindFirst() As Long
        Criteria = Clone()
        Return Find(0)
    End Function

    Protected Function FindNext() As Long
        Return Find(Position + 1)
    End Function

    Public Sub FindClose()
        Position = -1
    End Sub

    ' Stores a copy unless a record with the same key is there; Replace then overwrites it.
    Protected Function Add(Optional Replace As Boolean = False) As Long
        SyncLock Stored
            Dim Keys = Properties.Where(Function(Prop) KeyNames.Contains(Prop.Name))
            Dim Index = Stored.FindIndex(Function(Item) Keys.All(Function(Prop) Same(Prop.GetValue(Item), Prop.GetValue(Me))))
            If Index < 0 Then
                Stored.Add(Clone())
            ElseIf Replace Then
                Stored(Index) = Clone()
            Else
                Return 0
            End If
        End SyncLock
        Return 1
    End Function

    Protected Function Remove() As Long
        SyncLock Stored
            Dim Index = Stored.FindIndex(AddressOf Matches)
            If Index < 0 Then Return 0
            Stored.RemoveAt(Index)
        End SyncLock
        Return 1
    End Function

    ' The first match takes each new value for the property named in the same place; Nothing,
    ' "(Nil)", -1 or a name "" keeps what is stored.
    Protected Function Edit(NewValues As Object(), ParamArray Names() As String) As Long
        SyncLock Stored
            Dim Item = Match()
            If Item Is Nothing Then Return 0
            For Index = 0 To Names.Length - 1
                Dim NewValue = NewValues(Index)
                Dim Prop = GetType(T).GetProperty(Names(Index))
                If Prop Is Nothing OrElse NewValue Is Nothing OrElse "(Nil)".Equals(NewValue) OrElse CStr(NewValue) = "-1" Then Continue For
                Prop.SetValue(Item, Convert.ChangeType(NewValue, Prop.PropertyType))
            Next
        End SyncLock
        Return 1
    End Function

    ' Makes the change to a record found before, under the store's lock; 1, or 0 when none was found.
    Protected Shared Function Update(Item As T, Change As Action(Of T)) As Long
        If Item Is Nothing Then Return 0
        SyncLock Stored
            Change(Item)
        End SyncLock
        Return 1
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub
End Class
