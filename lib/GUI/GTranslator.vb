''' <summary>
''' The texts that the windows show. Names of days and months come from the current culture; the
''' other texts from the GUI message file G7Path\Message\GUI.MSG. Its domains: 0 the shared texts
''' (GDeclaration.EGGUIDglobalMessages), 1 and 2 the questions of GMessageBox.Display and their
''' titles, 3 and 4 the units of time (singular, plural), 5 the texts of the library's windows.
''' </summary>
Public Class GTranslator
    Private Const MessageFile As String = "GUI.MSG"

    Private m_Messages As GBasic.GMMessage

    ''' <summary>Reads the message file, whose path FileName gets; False when it can't be read.</summary>
    Friend Function Load(ByRef FileName As String) As Boolean
        Dim gb As GBasic.GGBasic = New GBasic.GBGlobal().GB
        If gb.G7Path Is Nothing Then gb.Init(False)
        FileName = gb.ConcatDirectoryFile(gb.G7Path, "Message\" & MessageFile)
        m_Messages = New GBasic.GMMessage()
        Return m_Messages.Init(FileName)
    End Function

    ''' <summary>A text of the message file; the file is read at the first one when GU.Init has not read it.</summary>
    Friend Function FindMessage(ByVal Domain As Integer, ByVal Number As Integer) As String
        If m_Messages Is Nothing Then Load("")
        Return m_Messages.FindMessage(Domain, Number)
    End Function

    ''' <summary>A text shared by the windows, such as the caption of an OK or Cancel button.</summary>
    Public Function GetGlobalMessage(ByVal Message As GDeclaration.EGGUIDglobalMessages) As String
        Return FindMessage(0, Message)
    End Function

    ''' <summary>
    ''' A caption made fit for a title: without its access-key marks (&amp;, "&amp;&amp;" standing for
    ''' one &amp;) and without the colon that closes a label.
    ''' </summary>
    Public Function GetCleanMessage(ByVal Message As String) As String
        Dim text As String = Message.Replace("&&", ChrW(0)).Replace("&", "").Replace(ChrW(0), "&").Trim()
        If text.EndsWith(":") Then text = text.Substring(0, text.Length - 1).TrimEnd()
        Return text
    End Function

    Public Function GetDayLabel(ByVal Day As GDeclaration.EGUIDaylabel) As String
        Return Globalization.CultureInfo.CurrentCulture.DateTimeFormat.GetDayName(CType(Day - 1, DayOfWeek))
    End Function

    Public Function GetMonthLabel(ByVal Month As GDeclaration.EGUIMonthLabel) As String
        Return Globalization.CultureInfo.CurrentCulture.DateTimeFormat.GetMonthName(Month)
    End Function

    ''' <summary>The name of one unit of time, such as "day".</summary>
    Public Function GetDateTimeLabel(ByVal Label As GDeclaration.EGUIDateTimeLabel) As String
        Return FindMessage(3, Label)
    End Function

    ''' <summary>The name of several units of time, such as "days".</summary>
    Public Function GetDateTimeLabelPlural(ByVal Label As GDeclaration.EGUIDateTimeLabel) As String
        Return FindMessage(4, Label)
    End Function
End Class
