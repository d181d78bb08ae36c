' Shows a read-only list of the current sale line and the link tickets attached to it. Load first
' resets and binds the grid, and then adds the text rows in order. Those rows are the sale line in
' black, the obligatory link tickets in purple, a blank row, a message row, and then the optional
' link tickets in purple. Print stores each row's text and a colour hash in XTab. FetchRowStyle
' turns that hash back into the row's foreground colour when the grid draws the row. InitGrid must
' run before any Print call, because it sets nbList back to zero.
Option Strict Off
Option Explicit On
Imports GUI
Imports GData.GDataExtensions

Friend Class frmDetailLinkTicket
    Inherits System.Windows.Forms.Form
    

    ''' <summary>
    ''' Message indexes inside message group 16, used for the window caption and the OK button; the
    ''' literal 2 passed in Load has the same value as EmnuSepar.
    ''' </summary>
    Private Enum ELabel

        EmnuTitle = 0
        EmnuOk = 1

        EmnuSepar = 2

    End Enum
    ''' <summary>
    ''' Field widths passed to Tabul and TabulAmount, so that every row lines up in the same
    ''' columns.
    ''' </summary>
    Const STEP_Renamed As Short = 2
    Const QSTEP As Short = 3
    Const TSTEP As Short = 8
    Const LSTEP As Short = 30
    Const USTEP As Short = 15
    Const ASTEP As Short = 13
    ''' <summary>
    ''' Number of rows held in XTab; Print uses it as the index of the next row.
    ''' </summary>
    Private nbList As Integer

    Private XTab As New GXArray

    ''' <summary>
    ''' Column indexes in XTab, with the row text in column CINFO and the colour hash in CSTYLE.
    ''' </summary>
    Const CINFO As Integer = 0
    Const CSTYLE As Integer = 1
    Const NBCOL As Integer = 2

    
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click

        Me.Close()

        Exit Sub
    End Sub

    ''' <summary>
    ''' The order matters: InitGrid empties the table, the rows are added, the captions are set, and
    ''' the grid is refreshed last.
    ''' </summary>
    Private Sub frmDetailLinkTicket_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Dim S As String
        Dim SLine As String = ""
        Dim T As New GData.GTicket
        Dim LT As New GLinkTicket
        Dim Found As Boolean = True

        InitGrid()

        ' For example, a quantity of 3 fills a 3-wide field after a 2-wide blank field.
        S = GB.Tabul(" ", STEP_Renamed) & GB.Tabul(CStr(GGlobal.SOperation.Quantity), QSTEP)

        S = S & GB.Tabul(" ", STEP_Renamed)

        S = S & GB.Tabul(GGlobal.SOperation.TicketCode.Value & CStr(GGlobal.SOperation.Usage), TSTEP)

        S = S & GB.Tabul(GGlobal.SOperation.TicketLabel.Value, LSTEP)

        S = S & frmSale.DefInstance.TabulAmount(MainCurrency.FormatCurr(GGlobal.SOperation.TicketPrice.Value), USTEP)

        ' The total is worked out here, so a ticket price of 12.50 with a quantity of 3 shows
        ' 37.50.
        S = S & frmSale.DefInstance.TabulAmount(MainCurrency.FormatCurr(GGlobal.SOperation.TicketPrice.Value * GGlobal.SOperation.Quantity), ASTEP)

        'UPGRADE_WARNING: Color has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="252A5F48-B2CA-42CF-AF9F-E20BBEAB8E8B"'
        Call Print(S, Color.Black)

        ' This first pass shows only the link tickets whose LOptional is False.
        Found = GGlobal.MGUISale.FindFirstLinkTicket(LT)
        Do While Found

            ' First obligatory LinkTicket
            If LT.LOptional.Value = False Then

                Call ObligatoryLinkTicket(LT.Quantity, LT.LinkQuantity, LT.Code, LT.Usage, LT.MaxUnit, LT.Label, LT.UnitPrice, LT.Amount, GGlobal.SOperation.Quantity, SLine)
                'UPGRADE_WARNING: Color has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="252A5F48-B2CA-42CF-AF9F-E20BBEAB8E8B"'
                Call Print(SLine, frmSale.MePurple)

            End If

            Found = GGlobal.MGUISale.FindNextLinkTicket(LT)
        Loop

        'UPGRADE_WARNING: Color has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="252A5F48-B2CA-42CF-AF9F-E20BBEAB8E8B"'
        Call Print("", Color.Black)
        'UPGRADE_WARNING: Color has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="252A5F48-B2CA-42CF-AF9F-E20BBEAB8E8B"'
        Call Print(" " & GGlobal.MMessage.FindMessage(16, 2), Color.Black)

        ' Second optional LinkTicket
        Found = GGlobal.MGUISale.FindFirstLinkTicket(LT)
        ' This second pass starts again from FindFirstLinkTicket and keeps only the optional link
        ' tickets, so they are listed after the message row.
        Do While Found

            If LT.LOptional.Value = True Then

                Call ObligatoryLinkTicket(LT.Quantity, LT.LinkQuantity, LT.Code, LT.Usage, LT.MaxUnit, LT.Label, LT.UnitPrice, LT.Amount, GGlobal.SOperation.Quantity, SLine)
                'UPGRADE_WARNING: Color has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="252A5F48-B2CA-42CF-AF9F-E20BBEAB8E8B"'
                Call Print(SLine, frmSale.MePurple)

            End If

            Found = GGlobal.MGUISale.FindNextLinkTicket(LT)
        Loop

        ' The captions come from message group 16.
        Call LoadMessage()

        Call List.Refresh()

    End Sub

    ''' <summary>
    ''' Builds one link-ticket row into S with the same column widths as the sale line; it serves
    ''' both passes, and the amount is shown as given rather than recomputed.
    ''' </summary>
    Private Sub ObligatoryLinkTicket(ByRef Quantity As Short, ByRef LinkQuantity As Short, ByRef LinkTicketCode As GBasic.GBString, ByRef Usage As Short, ByRef MaxUnit As Short, ByRef Label As GBasic.GBString, ByRef UnitPrice As GBasic.GBDouble, ByRef Amount As GBasic.GBDouble, ByRef SaleQuantity As Short, ByRef S As String)


        S = GB.Tabul(" ", STEP_Renamed) & GB.Tabul(Trim(Str(Quantity)), QSTEP)

        S = S & GB.Tabul(Trim(Str(LinkQuantity)), STEP_Renamed)

        S = S & GB.Tabul(LinkTicketCode.Value & Trim(Str(Usage)), TSTEP)

        S = S & GB.Tabul(Label.Value, LSTEP)

        S = S & frmSale.DefInstance.TabulAmount(MainCurrency.FormatCurr(UnitPrice.Value), USTEP)

        S = S & frmSale.DefInstance.TabulAmount(MainCurrency.FormatCurr(Amount.Value), ASTEP)

    End Sub

    'UPGRADE_WARNING: Color has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="252A5F48-B2CA-42CF-AF9F-E20BBEAB8E8B"'
    Private Sub Print(ByVal s As String, ByVal color As System.Drawing.Color)

        ' The count goes up before the Redim, so the new row sits at index nbList - 1.
        nbList = nbList + 1
        XTab.Redim(0, nbList - 1, 0, NBCOL - 1)
        XTab.Value(nbList - 1, CINFO) = s
        'UPGRADE_WARNING: Color has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="252A5F48-B2CA-42CF-AF9F-E20BBEAB8E8B"'
        XTab.Value(nbList - 1, CSTYLE) = color.GetHashCode()

    End Sub

    Private Sub InitGrid()

        GTDBGrid.SetFlatStyle(List)

        nbList = 0
        ' With nbList at 0, the row upper bound is -1, so the table bound to the grid starts out
        ' empty.
        XTab.Redim(0, nbList - 1, 0, NBCOL - 1)
        Call XTab.BindToGrid(List)
        List.Style.BackColor = BackColor

        List.ColumnHeaders = False

    End Sub

    Private Sub LoadMessage()

        Text = GGlobal.MMessage.FindMessage(16, ELabel.EmnuTitle)
        cmdOK.Text = GGlobal.MMessage.FindMessage(16, ELabel.EmnuOk)

    End Sub

    ''' <summary>
    ''' Maps the stored hash back to black or purple; a row with any other value keeps the grid's
    ''' default colour.
    ''' </summary>
    Private Sub List_FetchRowStyle(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FetchRowStyleEventArgs) Handles List.FetchRowStyle

        Dim Style As Object

        Style = XTab.Value(e.Row, CSTYLE)

        If Style = Color.Black.GetHashCode Then

            e.CellStyle.ForeColor = Color.Black

        ElseIf Style = frmSale.MePurple.GetHashCode Then

            e.CellStyle.ForeColor = frmSale.MePurple

        End If

    End Sub

End Class
