''' <summary>Hands out the one GGUI engine of the process.</summary>
Public Class GUIGlobal
    Private Shared ReadOnly m_GU As New GGUI()

    Public ReadOnly Property GU() As GGUI
        Get
            Return m_GU
        End Get
    End Property
End Class

''' <summary>The engine under its bare name GU, for the code that imports the GUI namespace.</summary>
Public Module GUIGlobals
    Public ReadOnly Property GU() As GGUI
        Get
            Return New GUIGlobal().GU
        End Get
    End Property
End Module

''' <summary>
''' The user interface engine: the texts of the windows (Translator), the splash and about windows
''' of the applications, and the helpers of the input fields: focus, enabling, and the marking of
''' a field's label in red while the field is not valid.
''' </summary>
Public Class GGUI
    Private m_Splash As Form

    Public ReadOnly Property Translator As New GTranslator()

    ''' <summary>An empty date field, as a date mask shows it.</summary>
    Public ReadOnly Property NODATE() As String
        Get
            Return "__/__/____"
        End Get
    End Property

    ''' <summary>An empty time field, as a time mask shows it.</summary>
    Public ReadOnly Property NOHOURMINSEC() As String
        Get
            Return "__:__:__"
        End Get
    End Property

    ''' <summary>The grey of what cannot be changed: disabled fields, locked cells.</summary>
    Public ReadOnly Property GGrey() As Color
        Get
            Return SystemColors.Control
        End Get
    End Property

    ''' <summary>Reads the texts of the windows; False, after telling the user, when the message file cannot be read.</summary>
    Public Function Init() As Boolean
        Dim fileName As String = ""
        If Translator.Load(fileName) Then Return True
        Dim gb As GBasic.GGBasic = New GBasic.GBGlobal().GB
        gb.ErrorInitMessage(GBasic.GGBasic.MessageForInit(GBasic.GGBasic.EInitMessages.EimCannotReadMessage), "GGUI", "Init", fileName)
        Return False
    End Function

    ''' <summary>Shows the splash window of an application until UnloadSplash.</summary>
    Public Sub ShowSplash(ByVal Application As GPLApplication.ApplicationEnum)
        UnloadSplash()
        Dim applications As New GPLApplication.GGPLApplication()
        Dim picture As New PictureBox With {.Dock = DockStyle.Fill, .SizeMode = PictureBoxSizeMode.StretchImage}
        Dim name As String = "GUI.Splash_" & applications.GetApplicationName(Application) & ".png"
        Dim stream As Stream = GetType(GGUI).Assembly.GetManifestResourceStream(name)
        If stream IsNot Nothing Then picture.Image = Image.FromStream(stream)
        Dim caption As New Label With {.Dock = DockStyle.Bottom, .Height = 40, .TextAlign = ContentAlignment.MiddleCenter,
                                       .Text = applications.GetApplicationTitle(Application) & vbCrLf & VersionText()}
        m_Splash = New Form With {.FormBorderStyle = FormBorderStyle.None, .StartPosition = FormStartPosition.CenterScreen,
                                  .ShowInTaskbar = False, .TopMost = True, .BackColor = Color.White,
                                  .ClientSize = New Size(If(picture.Image Is Nothing, 400, picture.Image.Width), If(picture.Image Is Nothing, 250, picture.Image.Height) + caption.Height)}
        m_Splash.Controls.Add(picture)
        m_Splash.Controls.Add(caption)
        m_Splash.Show()
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>Closes the splash window, if one is shown.</summary>
    Public Sub UnloadSplash()
        If m_Splash Is Nothing Then Return
        m_Splash.Close()
        m_Splash.Dispose()
        m_Splash = Nothing
    End Sub

    ''' <summary>Tells the title and version of an application.</summary>
    Public Sub ShowAbout(ByVal Application As GPLApplication.ApplicationEnum)
        Dim title As String = New GPLApplication.GGPLApplication().GetApplicationTitle(Application)
        MsgBox(title & vbCrLf & VersionText(), MsgBoxStyle.Information, Translator.FindMessage(5, 0) & " " & title)
    End Sub

    ''' <summary>"Version" and the version of the program that runs.</summary>
    Private Function VersionText() As String
        Dim program As Reflection.Assembly = If(Reflection.Assembly.GetEntryAssembly(), GetType(GGUI).Assembly)
        Return Translator.FindMessage(5, 1) & " " & program.GetName().Version.ToString()
    End Function

    ''' <summary>
    ''' Gives a control the focus, or makes it the one that gets it when its window is shown. A
    ''' control that cannot take the focus is left as it is.
    ''' </summary>
    Public Sub SetFocus(ByRef Control As Control)
        If Control Is Nothing Then Return
        If Control.CanFocus Then
            Control.Focus()
            Return
        End If
        Dim container As IContainerControl = Control.GetContainerControl()
        If container Is Nothing OrElse Not Control.Enabled Then Return
        Try
            container.ActiveControl = Control
        Catch ex As ArgumentException
        End Try
    End Sub

    ''' <summary>Enables or disables a control; an input field shows the grey of GGrey while disabled.</summary>
    Public Sub SetEnabled(ByVal Control As Control, ByVal Enabled As Boolean)
        Control.Enabled = Enabled
        If TypeOf Control Is TextBoxBase OrElse TypeOf Control Is ListControl Then
            Control.BackColor = If(Enabled, SystemColors.Window, GGrey)
        End If
    End Sub

    ''' <summary>Marks the label of a field in red while the field is not valid; returns Valid.</summary>
    Public Function IsFieldValid(ByVal Valid As Boolean, ByVal Label As Control) As Boolean
        If Valid Then
            Label.ResetForeColor()
        Else
            Label.ForeColor = Color.Red
        End If
        Return Valid
    End Function

    ''' <summary>Whether a date field holds a whole date: all of its positions typed, and a real date.</summary>
    Public Function IsDateFieldValid(ByVal Text As String) As Boolean
        Return Text IsNot Nothing AndAlso Text.Length = NODATE.Length AndAlso Not Text.Contains("_") AndAlso IsDate(Text)
    End Function

    ''' <summary>
    ''' Whether two date fields give a period: each a whole date, the start not after the end. The
    ''' label of each field that is not a date is marked; both are when the dates are reversed.
    ''' </summary>
    Public Function IsPeriodFieldValid(ByVal StartText As String, ByVal EndText As String, ByVal StartLabel As Control, ByVal EndLabel As Control) As Boolean
        Dim valid As Boolean = IsFieldValid(IsDateFieldValid(StartText), StartLabel) And IsFieldValid(IsDateFieldValid(EndText), EndLabel)
        If valid Then
            valid = CDate(StartText) <= CDate(EndText)
            IsFieldValid(valid, StartLabel)
            IsFieldValid(valid, EndLabel)
        End If
        Return valid
    End Function

    ''' <summary>Whether a field holds a whole number.</summary>
    Public Function IsIntegerFieldValid(ByVal Text As String) As Boolean
        Dim value As Integer
        Return Integer.TryParse(Trim(Text), Globalization.NumberStyles.Integer, Globalization.CultureInfo.CurrentCulture, value)
    End Function

    ''' <summary>
    ''' Lets the user choose among Items, those of SelectedItems chosen first, in a window with the
    ''' title Title and the text Message above the list. Sorted shows them in order; AllowCancel
    ''' gives the window a Cancel button. Returns the chosen items, none when the window is
    ''' cancelled.
    ''' </summary>
    Public Function AskItems(ByVal Items As IEnumerable, ByVal SelectedItems As IEnumerable, ByVal Title As String, ByVal Message As String, ByVal SelectionMode As SelectionMode, ByVal Sorted As Boolean, ByVal AllowCancel As Boolean, ByVal Icon As Icon) As Object()
        Dim list As New ListBox With {.SelectionMode = SelectionMode, .Sorted = Sorted, .Size = New Size(300, 200)}
        If Items IsNot Nothing Then
            For Each item As Object In Items
                list.Items.Add(item)
            Next
        End If
        If SelectedItems IsNot Nothing Then
            For Each item As Object In SelectedItems
                If list.Items.IndexOf(item) >= 0 Then list.SetSelected(list.Items.IndexOf(item), True)
            Next
        End If
        Using form As New GAskForm(Title, AllowCancel)
            If Icon IsNot Nothing Then form.Icon = Icon
            form.AddField(Message, list)
            If Not form.Ask() Then Return New Object() {}
            Return list.SelectedItems.Cast(Of Object)().ToArray()
        End Using
    End Function

    ''' <summary>An icon embedded in an assembly, found by the end of its resource name.</summary>
    Public Shared Function LoadIconFromAssembly(ByVal Name As String, ByVal Assembly As System.Reflection.Assembly) As System.Drawing.Icon
        Dim resource As String = Assembly.GetManifestResourceNames().FirstOrDefault(Function(n) n.EndsWith(Name, StringComparison.OrdinalIgnoreCase))
        If resource Is Nothing Then Return Nothing
        Return New System.Drawing.Icon(Assembly.GetManifestResourceStream(resource))
    End Function

    ''' <summary>Lets the user choose a folder, starting from StartFolder; "" when the user cancels.</summary>
    Public Shared Function ShowFolders(ByVal Title As String, ByVal StartFolder As String) As String
        Using dialog As New FolderBrowserDialog With {.Description = Title, .SelectedPath = If(StartFolder, "")}
            If dialog.ShowDialog() <> DialogResult.OK Then Return ""
            Return dialog.SelectedPath
        End Using
    End Function

    ''' <summary>
    ''' Prints a text in a font, line after line, on as many pages as it needs; a line wider than
    ''' the page goes on over the next lines. PrinterName Nothing or "" prints on the default
    ''' printer; AskPrinter lets the user choose the printer first, and cancel.
    ''' </summary>
    Public Shared Sub PrintText(ByVal Text As String, ByVal Font As Font, ByVal PrinterName As String, ByVal AskPrinter As Boolean)
        Dim lines() As String = Text.Replace(vbCrLf, vbLf).Split(ChrW(10))
        Dim nextLine As Integer = 0
        Using document As New Drawing.Printing.PrintDocument()
            If Not String.IsNullOrEmpty(PrinterName) Then document.PrinterSettings.PrinterName = PrinterName
            If AskPrinter Then
                Using dialog As New PrintDialog With {.Document = document}
                    If dialog.ShowDialog() <> DialogResult.OK Then Return
                End Using
            End If
            AddHandler document.PrintPage,
                Sub(sender As Object, e As Drawing.Printing.PrintPageEventArgs)
                    Dim top As Single = e.MarginBounds.Top
                    While nextLine < lines.Length
                        Dim height As Single = e.Graphics.MeasureString(lines(nextLine) & " ", Font, e.MarginBounds.Width).Height
                        If top + height > e.MarginBounds.Bottom AndAlso top > e.MarginBounds.Top Then Exit While
                        e.Graphics.DrawString(lines(nextLine), Font, Brushes.Black, New RectangleF(e.MarginBounds.Left, top, e.MarginBounds.Width, height))
                        top += height
                        nextLine += 1
                    End While
                    e.HasMorePages = nextLine < lines.Length
                End Sub
            document.Print()
        End Using
    End Sub
End Class
