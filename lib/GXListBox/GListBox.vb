''' <summary>
''' A list box. The callers fill it through a data source (GUI.GDBList sets the displayed and the
''' value columns) and choose or read the chosen row by its value (SelectedValue).
''' </summary>
Public Class GListBox
    Inherits ListBox

    Private m_Passing As Boolean

    ''' <summary>The value of the chosen row; setting a value that no row has chooses none.</summary>
    Public Shadows Property SelectedValue() As Object
        Get
            Return MyBase.SelectedValue
        End Get
        Set(ByVal value As Object)
            Dim index As Integer = IndexOfValue(value)
            If index < 0 AndAlso SelectedIndex > 0 Then
                ' Mono's list, bound to a data source, moves from a row other than the first to
                ' the first one instead of to none; it is taken through the first row, unseen.
                m_Passing = True
                SelectedIndex = 0
                m_Passing = False
            End If
            SelectedIndex = index
        End Set
    End Property

    Private Function IndexOfValue(ByVal Value As Object) As Integer
        If Value Is Nothing Then Return -1
        For i As Integer = 0 To Items.Count - 1
            If String.Equals(Convert.ToString(FilterItemOnProperty(Items(i), ValueMember)), Convert.ToString(Value)) Then Return i
        Next
        Return -1
    End Function

    Protected Overrides Sub OnSelectedValueChanged(ByVal e As EventArgs)
        If Not m_Passing Then MyBase.OnSelectedValueChanged(e)
    End Sub
End Class
