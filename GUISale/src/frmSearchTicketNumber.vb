' Lets the user pick or type a ticket number and locates the matching sale operations in the grid
' of frmSale, one window at a time through ShowMe. On load it sets captions through FindMessage
' and fills the combo with distinct nonzero ticket numbers. The configuration flag
' UseControlTicketNumber decides, both there and in the search, whether control or first ticket
' numbers are used. Search fills a shared recordset and count, highlights the first match, and
' enables Next only for several matches. Next walks forward until the last match, editing the
' combo text disables Next, and closing the form closes the recordset.
#Region "Imports"
Option Strict Off
Option Explicit On
#End Region
Friend Class frmSearchTicketNumber
    Inherits System.Windows.Forms.Form

#Region "Constants"
    ''' <summary>
    ''' The values are passed as the second argument to FindMessage in LoadMessage to pick each
    ''' caption.
    ''' </summary>
    Private Enum ELabel
        ETitle = 0
        ETicketNumber = 1
        EValue = 2
        ESearch = 3
        ENext = 4
        ECancel = 5
        EHelp = 6
    End Enum
#End Region

#Region "Public Procedure"
    ''' <summary>
    ''' Shared so ShowMe reuses one window; a disposed instance counts as absent, so after closing a
    ''' new form is created instead of showing the old one.
    ''' </summary>
    Shared m_vb6FormDefInstance As frmSearchTicketNumber
    Public Shared Sub ShowMe()
        If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
            m_vb6FormDefInstance = New frmSearchTicketNumber
            m_vb6FormDefInstance.Show()
        Else
            With m_vb6FormDefInstance
                .WindowState = Windows.Forms.FormWindowState.Normal
                .BringToFront()
            End With
        End If
    End Sub
#End Region

#Region "Variables"
    ''' <summary>
    ''' Search is true while further matches remain to step through, and UpdateContext copies it
    ''' into CmdNext.Enabled.
    ''' </summary>
    Private Search As Boolean
    ''' <summary>
    ''' SearchResult and SearchNbr are filled by the lookup methods; indice is the zero-based
    ''' position of the highlighted record in SearchResult.
    ''' </summary>
    Private SearchNbr As Integer
    Private SearchResult As DAO.Recordset
    Private indice As Short
#End Region

#Region "Control Procedures"
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdCancel.Click
        ' Reset Style effect on the grid
        frmSale.DefInstance.TDBGridSale.Styles.Item("HighlightRow").ForeColor = Color.Black
        frmSale.DefInstance.TDBGridSale.Styles.Item("Selected").ForeColor = Color.Black
        frmSale.DefInstance.TDBGridSale.Refresh()
        ' Closing raises the Closed handler, which closes the recordset and disposes the form.
        Close()
    End Sub

    Private Sub CmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdHelp.Click
        GGlobal.UI.Help.DisplayTopic(Me.Handle.ToInt32, "GUISale_Search.htm")
    End Sub

    Private Sub cmdNext_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdNext.Click
        ' With SearchNbr = 3, the first click moves indice to 1 and the second to 2, each stepping
        ' the recordset; after the second, indice equals SearchNbr - 1 and Next is disabled.
        indice += 1
        ' This guard keeps MoveNext from going past the last match.
        If indice < SearchNbr Then
            SearchResult.MoveNext()
            ' Turn to next line textbox
            Dim InternalRef As Integer
            InternalRef = SearchResult.Fields("InternalRef").Value
            ' Reset Style effect on the grid
            frmSale.DefInstance.TDBGridSale.Styles.Item("HighlightRow").ForeColor = Color.Black
            frmSale.DefInstance.TDBGridSale.Styles.Item("Selected").ForeColor = Color.Black
            frmSale.DefInstance.TDBGridSale.Refresh()
            ' Highlight grid
            frmSale.DefInstance.GridPosition(InternalRef)

        End If
        If indice = SearchNbr - 1 Then
            Search = False
            UpdateContext()
        End If

    End Sub

    Private Sub cmdSearch_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdSearch.Click
        Dim HighSOperation As New GBasic.GBString
        Dim MySelectString As New GBasic.GBString
        Dim Num As Integer

        ' Text that is not a whole number makes the click do nothing.
        If CmbValue.Text <> "" And Integer.TryParse(CmbValue.Text, Num) Then
            ' Purge SearchResult
            On Error Resume Next
            SearchResult.Close() 'purge SearchResult
            On Error GoTo 0

            ' The searched column matches the one LoadComboValue listed under the same flag.
            If GDataGDGlobal_definst.GD.GDConfig.UseControlTicketNumber.Value Then
                If GSaleGSLGlobal_definst.GSL.FindSOperationWithNumControlTicket(Num, SearchResult, SearchNbr) Then
                    ' Only more than one match raises Search; indice restarts at zero because the
                    ' first record is highlighted at once.
                    If SearchNbr > 1 Then
                        Search = True
                    End If
                    indice = 0
                    ' Turn to next line textbox
                    Dim InternalRef As Integer
                    InternalRef = SearchResult.Fields("InternalRef").Value
                    ' Update context
                    UpdateContext()
                    ' highlight grid
                    frmSale.DefInstance.GridPosition(InternalRef)
                End If
            Else
                If GSaleGSLGlobal_definst.GSL.FindSOperationWithNumTicket(Num, SearchResult, SearchNbr) Then
                    If SearchNbr > 1 Then
                        Search = True
                    End If
                    indice = 0
                    ' Turn to next line textbox
                    Dim InternalRef As Integer
                    InternalRef = SearchResult.Fields("InternalRef").Value
                    ' Update context
                    UpdateContext()
                    ' highlight grid
                    frmSale.DefInstance.GridPosition(InternalRef)
                End If
            End If

        End If

    End Sub

    Private Sub frmSearchTicketNumber_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Next starts disabled until a search finds several matches.
        Search = False

        UpdateContext()
        LoadMessage()
        LoadComboValue()
    End Sub

    Private Sub frmSearchTicketNumber_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Closed
        ' Errors are ignored because SearchResult is Nothing when no search ran.
        On Error Resume Next
        SearchResult.Close() 'purge SearchResult
        Me.Dispose()
    End Sub

#End Region

#Region "Public Procedures"

    ''' <summary>
    ''' Every caption uses FindMessage with the fixed first argument 38 and an ELabel value as the
    ''' second.
    ''' </summary>
    Private Sub LoadMessage()
        ' Titles
        Text = GGlobal.MMessage.FindMessage(38, ELabel.ETitle)
        LblTicketNumber.Text = GGlobal.MMessage.FindMessage(38, ELabel.ETicketNumber)

        ' Buttons
        CmdSearch.Text = GGlobal.MMessage.FindMessage(38, ELabel.ESearch) 'Button: Search
        CmdNext.Text = GGlobal.MMessage.FindMessage(38, ELabel.ENext) 'Button: Next
        CmdCancel.Text = GGlobal.MMessage.FindMessage(38, ELabel.ECancel) 'Button: Cancel
        CmdHelp.Text = GGlobal.MMessage.FindMessage(38, ELabel.EHelp) 'Button: Help

    End Sub
    Private Sub LoadComboValue()
        Dim MyRecordSet As DAO.Recordset = Nothing
        Dim MyRecordCount As Integer
        Dim MySelectString As New GBasic.GBString
        Dim SelectString As String
        Dim RecordR As String
        Dim i As Short

        ' The query returns distinct nonzero numbers from operations whose OperationType is 0, 4,
        ' 7 or 10, aliased GNum so the fill loop reads one field name in both cases.
        If GDataGDGlobal_definst.GD.GDConfig.UseControlTicketNumber.Value Then
            SelectString = "SELECT DISTINCT NumControlTicket AS GNum"
        Else
            SelectString = "SELECT DISTINCT NumFirstTicket AS GNum"
        End If
        SelectString = SelectString & " FROM SOperation "
        SelectString = SelectString & " WHERE (OperationType = " & CStr(0)
        SelectString = SelectString & " OR OperationType= " & CStr(4)
        SelectString = SelectString & " OR OperationType= " & CStr(7)
        SelectString = SelectString & " OR OperationType= " & CStr(10) & ")"

        If GDataGDGlobal_definst.GD.GDConfig.UseControlTicketNumber.Value Then
            SelectString = SelectString & " AND (NumControlTicket<>0)"
        Else
            SelectString = SelectString & " AND (NumFirstTicket<>0)"
        End If
        GSaleGSLGlobal_definst.GSL.ExecuteQueryWithResult(SelectString, MyRecordSet, MyRecordCount)

        ' Empty Combo
        CmbValue.Items.Clear()
        For i = 0 To CmbValue.Items.Count - 1
            CmbValue.Items.RemoveAt(i)
        Next i
        ' Fill Combo
        For i = 0 To MyRecordCount - 1
            ' The loop stops on MyRecordCount from ExecuteQueryWithResult rather than on the
            ' recordset's end.
            RecordR = MyRecordSet.Fields("GNum").Value
            CmbValue.Items.Add(RecordR)
            MyRecordSet.MoveNext()
        Next i
        ' Purge RecordSet
        If MyRecordSet Is Nothing = False Then
            MyRecordSet.Close()
        End If
    End Sub

#End Region

#Region "Private Procedures"
    ''' <summary>
    ''' Any edit to the number ends the current walk through results, so Next stays disabled until
    ''' Search runs again.
    ''' </summary>
    Private Sub CmbValue_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmbValue.TextChanged
        Search = False
        UpdateContext()
    End Sub
    ''' <summary>
    ''' Next is enabled exactly when Search is true.
    ''' </summary>
    Private Sub UpdateContext()
        CmdNext.Enabled = Search
    End Sub
#End Region

End Class
