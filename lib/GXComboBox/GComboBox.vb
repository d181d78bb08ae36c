''' <summary>
''' A code combo whose rows are given by the program (SetItemList). Each item has a code, the one
''' typed or picked, a text shown for it, and a suffix carried along. SelectedItemChanged is raised
''' when the code comes to name another item, or none.
''' </summary>
Public Class GComboBox
    Inherits GXCombo.GCodeCombo

    Public Event SelectedItemChanged As EventHandler

    ''' <summary>Replaces the items; none is selected afterwards.</summary>
    Public Sub SetItemList(ByVal Items As IEnumerable(Of GComboBoxItem))
        Text = ""
        SetRows(If(Items, Enumerable.Empty(Of GComboBoxItem)()).Select(Function(i) New GRow(i.Code, i.Text, i)))
    End Sub

    ''' <summary>The selected GComboBoxItem; Nothing for none.</summary>
    Public Property SelectedItem() As Object
        Get
            Return If(SelectedRow Is Nothing, Nothing, SelectedRow.Item)
        End Get
        Set(ByVal value As Object)
            Dim item As GComboBoxItem = TryCast(value, GComboBoxItem)
            Text = If(item Is Nothing, "", item.Code)
        End Set
    End Property

    ''' <summary>The code of the selected item; "" for none.</summary>
    Public Function GetSelectedCode() As String
        Return If(SelectedRow Is Nothing, "", SelectedRow.Code)
    End Function

    ''' <summary>The suffix of the selected item; "" for none.</summary>
    Public Function GetSelectedSuffix() As String
        Return If(SelectedRow Is Nothing, "", DirectCast(SelectedRow.Item, GComboBoxItem).Suffix)
    End Function

    Protected Overrides Sub OnSelectedRowChanged()
        RaiseEvent SelectedItemChanged(Me, EventArgs.Empty)
    End Sub
End Class

''' <summary>An item of a GComboBox: its code, the text shown for it and its suffix.</summary>
Public Class GComboBoxItem
    Public ReadOnly Property Code As String
    Public ReadOnly Property Text As String
    Public ReadOnly Property Suffix As String

    Public Sub New(ByVal Code As String, ByVal Text As String, ByVal Suffix As String)
        Me.Code = If(Code, "")
        Me.Text = If(Text, "")
        Me.Suffix = If(Suffix, "")
    End Sub
End Class
