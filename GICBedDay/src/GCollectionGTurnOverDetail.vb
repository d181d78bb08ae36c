Option Strict Off
Option Explicit On

' Collection object
Public Class GCollectionGTurnOverDetail
  ''' <summary>
  ''' Collection positions are 1-based, as Item numbers them.
  ''' </summary>
  Dim coll As New Collection

  ''' <summary>
  ''' A key already in the collection makes Add throw. Keys are what FindItem looks up.
  ''' </summary>
  Public Sub Add(ByVal Value As GTurnOverDetail, Optional ByVal Key As String = Nothing, Optional ByVal Before As Object = Nothing, Optional ByVal After As Object = Nothing)
    coll.Add(Value, Key, Before, After)
  End Sub

  Default Public ReadOnly Property Item(ByVal Index As Integer) As GTurnOverDetail
    Get
      Item = coll.Item(Index)
    End Get
  End Property

  Public ReadOnly Property Count() As Integer
    Get
      Count = coll.Count
    End Get
  End Property

  ''' <summary>
  ''' Any failed lookup, such as an unknown key, returns Nothing instead of throwing.
  ''' </summary>
  Public Function FindItem(ByVal key As String) As GTurnOverDetail
    Try
      Return CType(coll.Item(key), GTurnOverDetail)
    Catch
      Return Nothing
    End Try
  End Function
End Class
