''' <summary>Places and titles a window (Frm) of an application.</summary>
Public Class GForm
    ''' <summary>The window that the members place and title.</summary>
    Public Property Frm As Form

    ''' <summary>Keeps the window within the working area of its screen: a larger window is made smaller.</summary>
    Public Sub Size()
        Dim area As Rectangle = Screen.FromControl(Frm).WorkingArea
        Frm.Size = New Size(Math.Min(Frm.Width, area.Width), Math.Min(Frm.Height, area.Height))
    End Sub

    ''' <summary>Puts the window in the middle of the working area of its screen.</summary>
    Public Sub CenterScreen()
        Dim area As Rectangle = Screen.FromControl(Frm).WorkingArea
        Frm.StartPosition = FormStartPosition.Manual
        Frm.Location = New Point(area.Left + (area.Width - Frm.Width) \ 2, area.Top + (area.Height - Frm.Height) \ 2)
    End Sub

    ''' <summary>
    ''' Titles the window with the application's title and then each of Items that is not empty,
    ''' joined by " - " (company, cash desk model, cashier, ...).
    ''' </summary>
    Public Sub Title(ByVal Application As GPLApplication.ApplicationEnum, ByVal ParamArray Items() As String)
        Dim parts As New List(Of String) From {New GPLApplication.GGPLApplication().GetApplicationTitle(Application)}
        parts.AddRange(Items.Where(Function(item) Not String.IsNullOrEmpty(item)))
        Frm.Text = String.Join(" - ", parts)
    End Sub

    ''' <summary>Puts a window in the middle of another one, within the working area of the screen.</summary>
    Public Shared Sub CenterParent(ByVal Form As Form, ByVal Parent As Form)
        Dim area As Rectangle = Screen.FromControl(Parent).WorkingArea
        Dim left As Integer = Parent.Left + (Parent.Width - Form.Width) \ 2
        Dim top As Integer = Parent.Top + (Parent.Height - Form.Height) \ 2
        Form.StartPosition = FormStartPosition.Manual
        Form.Location = New Point(Math.Max(area.Left, Math.Min(left, area.Right - Form.Width)), Math.Max(area.Top, Math.Min(top, area.Bottom - Form.Height)))
    End Sub
End Class
