' Stand-in for the control arrays of the VB6 compatibility library (Microsoft.VisualBasic.Compatibility.VB6),
' which is not on this machine. A VB6 control array lives on as a component of the form: the
' designer gives each control its index with SetIndex, the array raises the events of all its
' controls with the control as sender, and the code finds a control by index or the index of a
' control with GetIndex. Only the arrays and events that the sale program uses are here.

''' <summary>The controls of one VB6 control array, kept in the order of their indexes.</summary>
Public MustInherit Class ControlArray(Of T As Control)
    Inherits Component
    Implements ISupportInitialize, IEnumerable

    Private ReadOnly m_Controls As New SortedList(Of Short, T)

    ''' <summary>Makes the array a component of the form's container, which disposes it with the form.</summary>
    Protected Sub New(ByVal Container As IContainer)
        If Container IsNot Nothing Then Container.Add(Me)
    End Sub

    ''' <summary>Starts raising the array's events for a control that joins it.</summary>
    Protected Overridable Sub HookUpControl(ByVal Control As T)
    End Sub

    ''' <summary>Stops raising the array's events for a control that leaves it.</summary>
    Protected Overridable Sub UnhookControl(ByVal Control As T)
    End Sub

    ''' <summary>
    ''' Gives the control its index in the array. A control already in the array moves to the new
    ''' index; a control that held the index leaves the array.
    ''' </summary>
    Public Sub SetIndex(ByVal Control As T, ByVal Index As Short)
        Dim previous As Integer = m_Controls.IndexOfValue(Control)
        If previous >= 0 Then
            m_Controls.RemoveAt(previous)
        Else
            HookUpControl(Control)
        End If
        Dim holder As T = Nothing
        If m_Controls.TryGetValue(Index, holder) Then UnhookControl(holder)
        m_Controls(Index) = Control
    End Sub

    ''' <summary>The index of a control of the array, such as the sender of one of its events.</summary>
    Public Function GetIndex(ByVal Control As T) As Short
        Dim position As Integer = m_Controls.IndexOfValue(Control)
        If position < 0 Then Throw New ArgumentException("The control is not in this control array.", "Control")
        Return m_Controls.Keys(position)
    End Function

    ''' <summary>The control at the index; an index that no control holds is an error.</summary>
    Default Public ReadOnly Property Item(ByVal Index As Short) As T
        Get
            Dim control As T = Nothing
            If Not m_Controls.TryGetValue(Index, control) Then
                Throw New ArgumentOutOfRangeException("Index", Index, "No control of this control array has this index.")
            End If
            Return control
        End Get
    End Property

    ''' <summary>The number of controls in the array.</summary>
    Public Function Count() As Short
        Return CShort(m_Controls.Count)
    End Function

    ''' <summary>Walks the controls from the lowest index up.</summary>
    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return m_Controls.Values.GetEnumerator()
    End Function

    ' The designer brackets its SetIndex calls with BeginInit and EndInit; SetIndex takes each
    ' control at once, so nothing waits for the end.
    Private Sub BeginInit() Implements ISupportInitialize.BeginInit
    End Sub

    Private Sub EndInit() Implements ISupportInitialize.EndInit
    End Sub
End Class

''' <summary>A VB6 array of command buttons: Click, Enter, KeyDown and MouseDown of any button, with the button as sender.</summary>
Public Class ButtonArray
    Inherits ControlArray(Of Button)

    Public Event Click As EventHandler
    Public Event Enter As EventHandler
    Public Event KeyDown As KeyEventHandler
    Public Event MouseDown As MouseEventHandler

    Public Sub New(ByVal Container As IContainer)
        MyBase.New(Container)
    End Sub

    Protected Overrides Sub HookUpControl(ByVal Control As Button)
        AddHandler Control.Click, AddressOf OnButtonClick
        AddHandler Control.Enter, AddressOf OnButtonEnter
        AddHandler Control.KeyDown, AddressOf OnButtonKeyDown
        AddHandler Control.MouseDown, AddressOf OnButtonMouseDown
    End Sub

    Protected Overrides Sub UnhookControl(ByVal Control As Button)
        RemoveHandler Control.Click, AddressOf OnButtonClick
        RemoveHandler Control.Enter, AddressOf OnButtonEnter
        RemoveHandler Control.KeyDown, AddressOf OnButtonKeyDown
        RemoveHandler Control.MouseDown, AddressOf OnButtonMouseDown
    End Sub

    Private Sub OnButtonClick(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent Click(sender, e)
    End Sub

    Private Sub OnButtonEnter(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent Enter(sender, e)
    End Sub

    Private Sub OnButtonKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        RaiseEvent KeyDown(sender, e)
    End Sub

    Private Sub OnButtonMouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
        RaiseEvent MouseDown(sender, e)
    End Sub
End Class

''' <summary>A VB6 array of labels.</summary>
Public Class LabelArray
    Inherits ControlArray(Of Label)

    Public Sub New(ByVal Container As IContainer)
        MyBase.New(Container)
    End Sub
End Class

''' <summary>A VB6 array of frames, which are group boxes here.</summary>
Public Class GroupBoxArray
    Inherits ControlArray(Of GroupBox)

    Public Sub New(ByVal Container As IContainer)
        MyBase.New(Container)
    End Sub
End Class
