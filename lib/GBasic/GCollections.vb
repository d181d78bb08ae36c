''' <summary>
''' A collection in the manner of Visual Basic's: items numbered from 1, each with an optional key
''' (the keys ignore case). An item added without a key is found by its own text.
''' </summary>
Public Class GGenericCollection(Of T)
    Implements IEnumerable(Of T)

    Private ReadOnly m_Items As New List(Of T)
    Private ReadOnly m_Keys As New List(Of String)

    Public ReadOnly Property Count As Integer
        Get
            Return m_Items.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal Index As Integer) As T
        Get
            Return m_Items(Index - 1)
        End Get
    End Property

    ''' <summary>The item of a key; a key not there raises an error, as in Visual Basic.</summary>
    Default Public ReadOnly Property Item(ByVal Key As String) As T
        Get
            Dim index As Integer = IndexOfKey(Key)
            If index < 0 Then Throw New ArgumentException("Argument 'Index' is not a valid value")
            Return m_Items(index)
        End Get
    End Property

    ''' <summary>Adds an item; a key already there raises an error, as in Visual Basic.</summary>
    Public Sub Add(ByVal Value As T, Optional ByVal Key As String = Nothing, Optional ByVal Before As Object = Nothing, Optional ByVal After As Object = Nothing)
        If Key IsNot Nothing AndAlso IndexOfKey(Key) >= 0 Then Throw New ArgumentException("This key is already associated with an element of this collection")
        Dim position As Integer = m_Items.Count
        If Before IsNot Nothing Then position = PositionOf(Before)
        If After IsNot Nothing Then position = PositionOf(After) + 1
        m_Items.Insert(position, Value)
        m_Keys.Insert(position, Key)
    End Sub

    Private Function PositionOf(ByVal IndexOrKey As Object) As Integer
        If TypeOf IndexOrKey Is String Then Return IndexOfKey(CStr(IndexOrKey))
        Return CInt(IndexOrKey) - 1
    End Function

    Private Function IndexOfKey(ByVal Key As String) As Integer
        For i As Integer = 0 To m_Items.Count - 1
            Dim itemKey As String = If(m_Keys(i), If(m_Items(i) Is Nothing, Nothing, m_Items(i).ToString()))
            If String.Equals(itemKey, Key, StringComparison.OrdinalIgnoreCase) Then Return i
        Next
        Return -1
    End Function

    Public Function ExistItem(ByVal Key As String) As Boolean
        Return IndexOfKey(Key) >= 0
    End Function

    ''' <summary>The item of a key; the default value of T when the key is not there.</summary>
    Public Function FindItem(ByVal Key As String) As T
        Dim index As Integer = IndexOfKey(Key)
        Return If(index < 0, Nothing, m_Items(index))
    End Function

    Public Sub Remove(ByVal Key As String)
        Dim index As Integer = IndexOfKey(Key)
        If index < 0 Then Throw New ArgumentException("Argument 'Key' is not a valid value")
        RemoveAt(index)
    End Sub

    Public Sub Remove(ByVal Index As Integer)
        RemoveAt(Index - 1)
    End Sub

    Private Sub RemoveAt(ByVal Position As Integer)
        m_Items.RemoveAt(Position)
        m_Keys.RemoveAt(Position)
    End Sub

    Public Sub Clear()
        m_Items.Clear()
        m_Keys.Clear()
    End Sub

    Public Function GetEnumerator() As IEnumerator(Of T) Implements IEnumerable(Of T).GetEnumerator
        Return m_Items.GetEnumerator()
    End Function

    Private Function GetUntypedEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return m_Items.GetEnumerator()
    End Function
End Class

Public Class GCollectionString
    Inherits GGenericCollection(Of String)
End Class

Public Class GCollectionInteger
    Inherits GGenericCollection(Of Integer)
End Class

Public Class GCollectionDouble
    Inherits GGenericCollection(Of Double)
End Class

Public Class GCollectionBoolean
    Inherits GGenericCollection(Of Boolean)
End Class

Public Class GCollectionGBString
    Inherits GGenericCollection(Of GBString)
End Class

Public Class GCollectionGBDouble
    Inherits GGenericCollection(Of GBDouble)
End Class
