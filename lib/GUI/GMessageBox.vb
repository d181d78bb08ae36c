''' <summary>The message boxes of the applications. Each returns the button that the user chose.</summary>
Public Class GMessageBox
    ''' <summary>A warning, with an OK button.</summary>
    Public Shared Function Exclamation(ByVal Message As String, ByVal Title As String) As MsgBoxResult
        Return MsgBox(Message, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, Title)
    End Function

    ''' <summary>A question answered Yes or No; DefaultButton (MsgBoxStyle.DefaultButton1 or 2) is the one Enter chooses.</summary>
    Public Shared Function Question(ByVal Message As String, ByVal Title As String, Optional ByVal DefaultButton As MsgBoxStyle = MsgBoxStyle.DefaultButton1) As MsgBoxResult
        Return MsgBox(Message, MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or DefaultButton, Title)
    End Function

    ''' <summary>A question answered Yes, No or Cancel.</summary>
    Public Shared Function QuestionWithCancel(ByVal Message As String, ByVal Title As String) As MsgBoxResult
        Return MsgBox(Message, MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question, Title)
    End Function

    ''' <summary>One of the standard questions, answered Yes or No; with no type, whether to delete the chosen item.</summary>
    Public Shared Function Display(Optional ByVal Type As GDeclaration.ETypeMessageBox = GDeclaration.ETypeMessageBox.EDelete) As MsgBoxResult
        Dim translator As GTranslator = New GUIGlobal().GU.Translator
        Return Question(translator.FindMessage(1, Type), translator.FindMessage(2, Type))
    End Function

    Public Shared Function RetryCancel(ByVal Message As String, ByVal Title As String) As MsgBoxResult
        Return MsgBox(Message, MsgBoxStyle.RetryCancel Or MsgBoxStyle.Exclamation, Title)
    End Function
End Class

''' <summary>Shows an error that an engine has recorded (the Error of GB, GD, GSL, ...).</summary>
Public Class GErrorMessage
    ''' <summary>
    ''' Shows the error's message and what it was about (Info). ShowDetail adds where it happened
    ''' (class and method) and its number. Message, when given, comes before the error; Title
    ''' replaces the title "Error"; Owner is the window the box belongs to. The icon follows the
    ''' error's level: an error, a warning or a notice.
    ''' </summary>
    Public Shared Sub Display(ByVal [Error] As GBasic.GError, Optional ByVal ShowDetail As Boolean = True, Optional ByVal Title As String = "", Optional ByVal Message As String = "", Optional ByVal Owner As IWin32Window = Nothing)
        If [Error] Is Nothing Then Return
        Dim text As String
        If ShowDetail Then
            text = [Error].ToString()
        Else
            text = [Error].message.Message & If([Error].Info = "", "", vbCrLf & [Error].Info)
        End If
        If Not String.IsNullOrEmpty(Message) Then text = Message & vbCrLf & vbCrLf & text
        If String.IsNullOrEmpty(Title) Then Title = New GUIGlobal().GU.Translator.FindMessage(5, 5)
        Dim icon As MessageBoxIcon = MessageBoxIcon.Information
        If [Error].Level >= GBasic.EErrorLevel.EError Then
            icon = MessageBoxIcon.Error
        ElseIf [Error].Level >= GBasic.EErrorLevel.ERLWarning Then
            icon = MessageBoxIcon.Warning
        End If
        MessageBox.Show(Owner, text, Title, MessageBoxButtons.OK, icon)
    End Sub
End Class

''' <summary>Asks the user to type a value.</summary>
Public Class GInputBox
    ''' <summary>
    ''' Asks for a value in a window titled Title, under the text Prompt, the field holding
    ''' DefaultValue first. True, with Value set, when the user confirms; False, Value unchanged,
    ''' when the user cancels.
    ''' </summary>
    Public Function InputValue(ByVal Title As String, ByVal Prompt As String, ByRef Value As String, ByVal DefaultValue As String) As Boolean
        Dim field As New TextBox With {.Text = DefaultValue, .Width = 300}
        Using form As New GAskForm(Title, True)
            form.AddField(Prompt, field)
            If Not form.Ask() Then Return False
            Value = field.Text
        End Using
        Return True
    End Function
End Class

''' <summary>Asks the user for a login and a password.</summary>
Public Class GPassword
    ''' <summary>The login, shown first in the window and then the one typed.</summary>
    Public Property Login As String = ""
    ''' <summary>The password typed.</summary>
    Public Property Password As String = ""
    ''' <summary>Whether the user cancelled the last window.</summary>
    Public Property Canceled As Boolean

    Public Sub AskWithLogin()
        Dim translator As GTranslator = New GUIGlobal().GU.Translator
        Dim loginField As New TextBox With {.Text = Login, .Width = 200}
        Dim passwordField As New TextBox With {.UseSystemPasswordChar = True, .Width = 200}
        Using form As New GAskForm(translator.FindMessage(5, 3), True)
            form.AddField(translator.FindMessage(5, 4), loginField)
            form.AddField(translator.FindMessage(5, 3), passwordField)
            form.ActiveControl = passwordField
            Canceled = Not form.Ask()
            If Not Canceled Then
                Login = loginField.Text
                Password = passwordField.Text
            End If
        End Using
    End Sub
End Class

''' <summary>A dialog window: fields one under the other, each under its text, then OK and Cancel.</summary>
Friend Class GAskForm
    Inherits Form

    Private ReadOnly m_Fields As New FlowLayoutPanel With {.FlowDirection = FlowDirection.TopDown, .WrapContents = False, .AutoSize = True, .Padding = New Padding(8)}
    Private ReadOnly m_AllowCancel As Boolean

    Public Sub New(ByVal Title As String, ByVal AllowCancel As Boolean)
        Text = Title
        m_AllowCancel = AllowCancel
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterScreen
        AutoSize = True
        AutoSizeMode = AutoSizeMode.GrowAndShrink
        Controls.Add(m_Fields)
    End Sub

    Public Sub AddField(ByVal Label As String, ByVal Field As Control)
        m_Fields.Controls.Add(New Label With {.Text = Label, .AutoSize = True})
        m_Fields.Controls.Add(Field)
    End Sub

    ''' <summary>Shows the window; True when the user confirms with OK.</summary>
    Public Function Ask() As Boolean
        Dim translator As GTranslator = New GUIGlobal().GU.Translator
        Dim buttons As New FlowLayoutPanel With {.FlowDirection = FlowDirection.RightToLeft, .AutoSize = True, .Anchor = AnchorStyles.Right}
        Dim ok As New Button With {.Text = translator.GetGlobalMessage(GDeclaration.EGGUIDglobalMessages.EGGUIDGlobalOK), .DialogResult = DialogResult.OK}
        AcceptButton = ok
        If m_AllowCancel Then
            Dim cancel As New Button With {.Text = translator.GetGlobalMessage(GDeclaration.EGGUIDglobalMessages.EGGUIDGlobalCancel), .DialogResult = DialogResult.Cancel}
            buttons.Controls.Add(cancel)
            CancelButton = cancel
        End If
        buttons.Controls.Add(ok)
        m_Fields.Controls.Add(buttons)
        Return ShowDialog() = DialogResult.OK
    End Function
End Class
