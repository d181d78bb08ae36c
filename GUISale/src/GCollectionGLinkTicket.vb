' Wraps a Visual Basic Collection of GLinkTicket items behind typed Add, Remove and Item members,
' and passes the ICollection members straight through to it. Indexes are 1-based, as in
' Collection, and IndexOf converts IList's 0-based result to match. Lookups by key through Item or
' Remove throw when the key is missing. FindItem and ExistItem catch that exception and report
' absence instead.
Option Explicit On

#Region "Imports"
Imports VB = Microsoft.VisualBasic
#End Region

' Collection object
Friend Class GCollectionGLinkTicket
	Implements System.Collections.IEnumerable, System.Collections.ICollection

#Region "Attributes"
  ''' <summary>
  ''' This is the single backing store for every member, and assigning the Collection property
  ''' replaces it.
  ''' </summary>
  Dim coll As New Collection

#End Region

#Region "Property"

  ''' <summary>
  ''' Assigning a new Collection discards the current items, and every later call works on the new
  ''' object.
  ''' </summary>
  Public Property Collection() As Collection
    Get
      Collection = coll
    End Get
    Set(ByVal value As Collection)
      coll = value
    End Set
  End Property

#End Region

#Region "Subs & Functions"

  ''' <summary>
  ''' A Key already in use makes Collection.Add throw, and Before and After cannot both be given.
  ''' </summary>
  Public Sub Add(ByVal Value As GLinkTicket, Optional ByVal Key As String = Nothing, Optional ByVal Before As Object = Nothing, Optional ByVal After As Object = Nothing)
    coll.Add(Value, Key, Before, After)
  End Sub

  Public Sub Remove(ByVal Key As String)
    coll.Remove(Key)
  End Sub

  ''' <summary>
  ''' Index is 1-based, so Remove(1) removes the first item.
  ''' </summary>
  Public Sub Remove(ByVal Index As Integer)

    coll.Remove(Index)
  End Sub

  Default Public ReadOnly Property Item(ByVal Index As Integer) As GLinkTicket
    Get
      Item = coll.Item(Index)
    End Get
  End Property

  Default Public ReadOnly Property Item(ByVal Key As String) As GLinkTicket
    Get
      Return CType(coll.Item(Key), GLinkTicket)
    End Get
  End Property

	Public Overloads Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
		Return coll.GetEnumerator
	End Function

	Public Overloads Sub CopyTo(ByVal array As System.Array, ByVal index As Integer) Implements System.Collections.ICollection.CopyTo
		CType(coll, ICollection).CopyTo(array, index)
	End Sub

	Public ReadOnly Property Count() As Integer Implements System.Collections.ICollection.Count
		Get
			Count = coll.Count
		End Get
	End Property

	Public ReadOnly Property IsSynchronized() As Boolean Implements System.Collections.ICollection.IsSynchronized
		Get
      Return CType(coll, ICollection).IsSynchronized
		End Get
	End Property

	Public ReadOnly Property SyncRoot() As Object Implements System.Collections.ICollection.SyncRoot
		Get
      Return CType(coll, ICollection).SyncRoot
		End Get
	End Property
	Public Function Contains(ByVal value As GLinkTicket) As Boolean
		Return CType(coll, IList).Contains(value)
	End Function

	''' <summary>
	''' IList.IndexOf is 0-based and returns -1 when the item is absent, so adding 1 makes the first
	''' item 1 and a missing item 0.
	''' </summary>
	Public Function IndexOf(ByVal value As GLinkTicket) As Integer
		Return CType(coll, IList).IndexOf(value) + 1
	End Function

	''' <summary>
	''' Any exception from the lookup or the cast is caught, so a missing key yields Nothing instead
	''' of an error.
	''' </summary>
	Public Function FindItem(ByVal key As String) As GLinkTicket
		Try
			Return CType(coll.Item(key), GLinkTicket)
		Catch
			Return Nothing
		End Try

	End Function

	''' <summary>
	''' Presence is tested by attempting the lookup: an exception means the key is absent.
	''' </summary>
	Public Function ExistItem(ByVal key As String) As Boolean
		Try
      Dim c As Object = coll.Item(key)

			Return True


		Catch
			Return False

		End Try

	End Function
#End Region

End Class
