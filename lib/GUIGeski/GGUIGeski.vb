Imports GBasic
Imports System.Windows.Forms

''' <summary>Hands out the one GGUIGeski object of the process.</summary>
Public Class GUIGlobal
    Private Shared ReadOnly m_GUG As New GGUIGeski()

    Public ReadOnly Property GUG() As GGUIGeski
        Get
            Return m_GUG
        End Get
    End Property
End Class

''' <summary>
''' The shared windows of the management programs. The one that the admin component opens asks a
''' period. The library keeps no database of its own here: its connection is only the state that
''' ConnectDB and DisconnectDB set.
''' </summary>
Public Class GGUIGeski
    Public ReadOnly Property IsConnected As Boolean

    Public Function Init() As Boolean
        Return ConnectDB()
    End Function

    Public Function ConnectDB() As Boolean
        _IsConnected = True
        Return True
    End Function

    Public Sub DisconnectDB()
        _IsConnected = False
    End Sub

    ''' <summary>Asks a period (from StartDate to EndDate); Cancel is True when the user cancels it.</summary>
    Public Sub ShowPeriod(ByVal StartDate As GBDate, ByVal EndDate As GBDate, ByVal Cancel As GBBoolean)
        Using form As New Form(), first As New DateTimePicker(), last As New DateTimePicker(), ok As New Button(), no As New Button()
            form.Text = "Period"
            form.FormBorderStyle = FormBorderStyle.FixedDialog
            form.ClientSize = New Drawing.Size(230, 100)
            first.SetBounds(10, 10, 210, 20)
            last.SetBounds(10, 40, 210, 20)
            first.Value = If(StartDate.DateIsNull, Date.Today, StartDate.Value)
            last.Value = If(EndDate.DateIsNull, Date.Today, EndDate.Value)
            ok.Text = "OK" : ok.DialogResult = DialogResult.OK : ok.SetBounds(10, 70, 100, 24)
            no.Text = "Cancel" : no.DialogResult = DialogResult.Cancel : no.SetBounds(120, 70, 100, 24)
            form.Controls.AddRange(New Control() {first, last, ok, no})
            form.AcceptButton = ok
            form.CancelButton = no
            Cancel.Value = form.ShowDialog() <> DialogResult.OK
            If Not Cancel.Value Then
                StartDate.Value = first.Value.Date
                EndDate.Value = last.Value.Date
            End If
        End Using
    End Sub
End Class
