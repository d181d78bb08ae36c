Imports GBasic
Imports GSale

''' <summary>
''' A report of lines of the cash session that ends with their total amount: Make tells whether
''' there is none; Edit writes the report out.
''' </summary>
Public MustInherit Class GSessionTotalReport
    Friend ReadOnly m_Lines As GSessionLines

    Friend Sub New(ByVal Lines As GSessionLines)
        m_Lines = Lines
    End Sub

    ''' <summary>True when the session has no line of the report.</summary>
    Public Overridable Function Make() As Boolean
        Return m_Lines.Make(Me.GetType().Name)
    End Function

    Public Sub Edit(ByVal Destination As GUI.GReportViewer.DestinationEnum, ByVal Title As String)
        Dim index As Integer
        Dim report As GUI.GReportDoc = m_Lines.StartReport(Destination, Title, index)
        AddDetails(report, index)
        report.FFormulas(index + 1) = GSessionLines.Formula("FRFTotal", "Total: " & GSessionLines.Amount(m_Lines.Total))
        report.Action = 1
    End Sub

    ''' <summary>Adds formulas before the total, after Index, which moves to the last one.</summary>
    Protected Overridable Sub AddDetails(ByVal Report As GUI.GReportDoc, ByRef Index As Integer)
    End Sub
End Class

''' <summary>The sale book of the cash session: the ticket lines sold (sales and vouchers, with their link lines) and their total.</summary>
Public Class GReportSSaleBook
    Inherits GSessionTotalReport

    Public Sub New()
        MyBase.New(New GSessionLines("SSaleBook", "SOperation", EOperation.EOPSale, EOperation.EOPSaleNotCounted, EOperation.EOPAutomaticReturn, EOperation.EOPAutomaticReturnNotCounted))
    End Sub
End Class

''' <summary>The cancel book of the cash session: the ticket lines cancelled (with their link lines) and their total.</summary>
Public Class GReportSCancelBook
    Inherits GSessionTotalReport

    Public Sub New()
        MyBase.New(New GSessionLines("SCancelBook", "SOperation", EOperation.EOPCancellation, EOperation.EOPCancellationNotCounted, EOperation.EOPAutomaticReturnCancellation, EOperation.EOPAutomaticReturnCancellationNotCounted))
    End Sub
End Class

''' <summary>
''' The payments of the cash session (payments and change given back), each line, then the total
''' of each payment type in the main currency and the total of all.
''' </summary>
Public Class GReportSListPayment
    Inherits GSessionTotalReport

    Public Sub New()
        MyBase.New(New GSessionLines("SListPayment", "SOperation", EOperation.EOPPayment, EOperation.EOPChange))
    End Sub

    Protected Overrides Sub AddDetails(ByVal Report As GUI.GReportDoc, ByRef Index As Integer)
        GReportCashState.AddPaymentTotals(Report, Index, "GReportSListPayment")
    End Sub
End Class

''' <summary>The payments of the cash session made with the term payment type (GDConfig.TermPayment_Code), and their total.</summary>
Public Class GReportSListTerm
    Inherits GSessionTotalReport

    Public Sub New()
        MyBase.New(New GSessionLines("SListTerm", "SOperation", EOperation.EOPPayment, EOperation.EOPChange))
        m_Lines.AddFilter("PaymentTypeCode", New GData.GDGlobal().GD.GDConfig.TermPayment_Code.Value)
    End Sub
End Class

''' <summary>
''' The term book of the cash session: the ticket lines of the transactions paid, in part or in
''' full, with the term payment type, and their total.
''' </summary>
Public Class GReportSTermBook
    Inherits GSessionTotalReport

    Public Sub New()
        MyBase.New(New GSessionLines("STermBook", "SOperation", EOperation.EOPSale, EOperation.EOPSaleNotCounted, EOperation.EOPAutomaticReturn, EOperation.EOPAutomaticReturnNotCounted,
                                     EOperation.EOPCancellation, EOperation.EOPCancellationNotCounted, EOperation.EOPAutomaticReturnCancellation, EOperation.EOPAutomaticReturnCancellationNotCounted))
    End Sub

    ''' <summary>Finds the transactions paid on term; True when there is no line of them.</summary>
    Public Overrides Function Make() As Boolean
        Dim rows As DataTable = GSessionLines.Query("GReportSTermBook", "SELECT DISTINCT TransactionCode FROM SOperation WHERE OperationType IN (@p0, @p1) AND PaymentTypeCode = @p2",
                                                    CInt(EOperation.EOPPayment), CInt(EOperation.EOPChange), New GData.GDGlobal().GD.GDConfig.TermPayment_Code.Value)
        m_Lines.Filters.Clear()
        m_Lines.AddFilter("TransactionCode", If(rows Is Nothing, New Object() {}, rows.Rows.Cast(Of DataRow)().Select(Function(r) CObj(CInt(r("TransactionCode")))).ToArray()))
        Return MyBase.Make()
    End Function
End Class

''' <summary>
''' The free book of the cash session: the tickets of a company sold at no price, and how many;
''' detailed, with their link lines (link tickets and deposits).
''' </summary>
Public Class GReportSFreeBook
    Private m_Lines As GSessionLines

    ''' <summary>Reads the free tickets of the company; True when there is none.</summary>
    Public Function Make(ByVal Company As GData.GCompany, ByVal Detailed As Boolean) As Boolean
        If Detailed Then
            m_Lines = New GSessionLines("SFreeBookDetailed", "SOperation", EOperation.EOPSale, EOperation.EOPAutomaticReturn, EOperation.EOPSaleNotCounted, EOperation.EOPAutomaticReturnNotCounted)
        Else
            m_Lines = New GSessionLines("SFreeBook", "SOperation", EOperation.EOPSale, EOperation.EOPAutomaticReturn)
        End If
        m_Lines.AddFilter("CompanyCode", Company.Code.Value)
        m_Lines.AddFilter("TicketPrice", 0)
        Return m_Lines.Make("GReportSFreeBook")
    End Function

    Public Sub Edit(ByVal Company As GData.GCompany, ByVal Destination As GUI.GReportViewer.DestinationEnum, ByVal CompanyCode As GBString, ByVal Title As String, ByVal Detailed As Boolean)
        If m_Lines Is Nothing Then Make(Company, Detailed)
        Dim index As Integer
        Dim report As GUI.GReportDoc = m_Lines.StartReport(Destination, Title, index)
        report.FFormulas(index + 1) = GSessionLines.Formula("FRHEditComp", Company.Name.Value & " (" & CompanyCode.Value & ")")
        report.FFormulas(index + 2) = GSessionLines.Formula("FRFTotal", "Tickets: " & m_Lines.Count)
        report.Action = 1
    End Sub
End Class

''' <summary>The keycards taken back and recycled during the cash session (table SRecycledKeycard), for a company.</summary>
Public Class GReportSRecycledKeycard
    Private ReadOnly m_Lines As New GSessionLines("SRecycledKeycard", "SRecycledKeycard")

    ''' <summary>True when no keycard was recycled.</summary>
    Public Function Make() As Boolean
        Return m_Lines.Make("GReportSRecycledKeycard")
    End Function

    Public Sub Edit(ByVal Destination As GUI.GReportViewer.DestinationEnum, ByVal CompanyCode As GBString, ByVal Title As String)
        m_Lines.Filters.Clear()
        m_Lines.AddFilter("CompanyCode", CompanyCode.Value)
        m_Lines.Make("GReportSRecycledKeycard")
        Dim index As Integer
        Dim report As GUI.GReportDoc = m_Lines.StartReport(Destination, Title, index)
        report.FFormulas(index + 1) = GSessionLines.Formula("FRFTotal", "Keycards: " & m_Lines.Count)
        report.Action = 1
    End Sub
End Class

''' <summary>
''' The position of the cash session: what was sold and cancelled, then what was paid with each
''' payment type (in the main currency, and in its currency when another), each payment listed.
''' </summary>
Public Class GReportCashState
    Private ReadOnly m_Payments As New GSessionLines("SCashState", "SOperation", EOperation.EOPPayment, EOperation.EOPChange)
    Private ReadOnly m_Sales As New GSessionLines("SCashState", "SOperation", EOperation.EOPSale, EOperation.EOPSaleNotCounted, EOperation.EOPAutomaticReturn, EOperation.EOPAutomaticReturnNotCounted)
    Private ReadOnly m_Cancels As New GSessionLines("SCashState", "SOperation", EOperation.EOPCancellation, EOperation.EOPCancellationNotCounted, EOperation.EOPAutomaticReturnCancellation, EOperation.EOPAutomaticReturnCancellationNotCounted)

    ''' <summary>Reads the totals of the session; True when it has no line sold, cancelled or paid.</summary>
    Public Function Make() As Boolean
        Dim empty As Boolean = m_Payments.Make("GReportCashState")
        empty = m_Sales.Make("GReportCashState") And empty
        Return m_Cancels.Make("GReportCashState") And empty
    End Function

    ''' <summary>Writes out the position; Mode tells whether the cash desk is still open (at the till) or stopped (adjustment).</summary>
    Public Sub Edit(ByVal Destination As GUI.GReportViewer.DestinationEnum, ByVal Mode As EReportMode, ByVal Title As String)
        Dim index As Integer
        Dim report As GUI.GReportDoc = m_Payments.StartReport(Destination, Title, index)
        report.FFormulas(index + 1) = GSessionLines.Formula("FRHMode", If(Mode = EReportMode.ERMAdjustment, "Stopped cash desk", "Open cash desk, at " & Now.ToString()))
        report.FFormulas(index + 2) = GSessionLines.Formula("FRFSales", "Sold: " & GSessionLines.Amount(m_Sales.Total))
        report.FFormulas(index + 3) = GSessionLines.Formula("FRFCancels", "Cancelled: " & GSessionLines.Amount(m_Cancels.Total))
        index += 3
        AddPaymentTotals(report, index, "GReportCashState")
        report.FFormulas(index + 1) = GSessionLines.Formula("FRFTotal", "Paid: " & GSessionLines.Amount(m_Payments.Total))
        report.Action = 1
    End Sub

    ''' <summary>Adds a formula per payment type and currency with its total, after Index, which moves to the last one.</summary>
    Friend Shared Sub AddPaymentTotals(ByVal Report As GUI.GReportDoc, ByRef Index As Integer, ByVal [Class] As String)
        Dim gd As GData.GGData = New GData.GDGlobal().GD
        Dim rows As DataTable = GSessionLines.Query([Class], "SELECT MAX(CompanyCode) AS CompanyCode, PaymentTypeCode, CurrencyCode, SUM(Amount) AS Amount, SUM(CurrencyAmount) AS CurrencyAmount FROM SOperation" &
                                                    " WHERE OperationType IN (@p0, @p1) GROUP BY PaymentTypeCode, CurrencyCode ORDER BY PaymentTypeCode, CurrencyCode",
                                                    CInt(EOperation.EOPPayment), CInt(EOperation.EOPChange))
        If rows Is Nothing Then Return
        For Each row As DataRow In rows.Rows
            Dim code As String = GBString.ConvertFromSQL(row("PaymentTypeCode"))
            Dim currencyCode As String = GBString.ConvertFromSQL(row("CurrencyCode"))
            Dim paymentType As New GData.GPaymentType()
            Dim label As String = If(gd.FindPaymentType(New GBString(GBString.ConvertFromSQL(row("CompanyCode"))), New GBString(code), paymentType), paymentType.Label.Value, code)
            Dim text As String = label & ": " & GSessionLines.Amount(CDbl(If(GBConvert.FieldValue(row("Amount")), 0)))
            If currencyCode <> "" AndAlso currencyCode <> gd.MainCurrency.Code.Value Then
                text &= " (" & CDbl(If(GBConvert.FieldValue(row("CurrencyAmount")), 0)).ToString("0.00") & " " & currencyCode & ")"
            End If
            Index += 1
            Report.FFormulas(Index) = GSessionLines.Formula("FRFPaymentType" & Index, text)
        Next
    End Sub
End Class
