Imports GBasic

''' <summary>
''' The component of the ski-time (Tempo-ski) card application (table CardComponent of the card
''' engine names it for ECardTypeSkiTime). A ski-time ticket buys minutes of skiing; the minutes
''' left unused when it is given back are worth a credit (avoir), part of the price paid for
''' them, which is put on the client's card or pays a sale at once, and the card's credit later
''' pays the tickets of a sale. The tickets, by their barcode, and the contracts of the card program
''' (management models) are kept in the ski-time database (DSN GTempo).
''' </summary>
Public Class GGTEMPO
    Inherits GBCard.GCardComponent

    Private Const Dsn As String = "GTempo"

    Private m_DB As GMDB
    Private m_CanUpdateWaitTime As Boolean

    ''' <summary>The last error of the component.</summary>
    Public ReadOnly Property [Error] As New GError()

    ''' <summary>Records an error; always False, for the callers that return it.</summary>
    Friend Function Fail(ByVal Method As String, ByVal Message As String, Optional ByVal Info As String = "") As Boolean
        [Error].InitWithString(Message, EErrorLevel.EError, "GGTEMPO", Method, Info, "", 0, "")
        Return False
    End Function

    ''' <summary>Opens the ski-time database at the first use; False, with Error set, when it can't.</summary>
    Private Function Connect() As Boolean
        If m_DB IsNot Nothing Then Return True
        Dim db As New GMDB()
        If Not db.Init(Dsn) Then Return Fail("Connect", "Cannot open the ski-time database", Dsn)
        m_DB = db
        Return True
    End Function

    ''' <summary>Runs a query on the ski-time database; Nothing, with Error set, when it fails.</summary>
    Friend Function Query(ByVal Method As String, ByVal Sql As String, ByVal ParamArray Values() As Object) As DataTable
        Dim rows As DataTable = Nothing
        If Not Connect() Then Return Nothing
        If m_DB.ExecuteQueryWithResultNoNbr(Sql, rows, Values) Then Return rows
        Fail(Method, "Cannot read the ski-time database", Sql)
        Return Nothing
    End Function

    ''' <summary>Runs a statement on the ski-time database; False, with Error set, when it fails.</summary>
    Friend Function Execute(ByVal Method As String, ByVal Sql As String, ByVal ParamArray Values() As Object) As Boolean
        If Not Connect() Then Return False
        If m_DB.ExecuteQuery(Sql, Values) Then Return True
        Return Fail(Method, "Cannot write the ski-time database", Sql)
    End Function

    ''' <summary>A new ski-time card.</summary>
    Public Overrides Function CreateCard() As GBCard.GCardCard
        Return New GType()
    End Function

    ''' <summary>The contract of a company's ski-time card program; ContractCode "" stands for the default contract.</summary>
    Public Overrides Function FindManagementModel(ByVal CompanyCode As String, ByVal CardType As GData.GDeclaration.ECardType, ByVal ContractCode As String, ByRef ManagementModel As GBCard.GCardManagementModel) As Boolean
        Dim rows As DataTable
        If ContractCode = "" Then
            rows = Query("FindManagementModel", "SELECT * FROM TempoManagementModel WHERE CompanyCode = @p0 AND IsDefault = @p1", CompanyCode, True)
        Else
            rows = Query("FindManagementModel", "SELECT * FROM TempoManagementModel WHERE CompanyCode = @p0 AND Code = @p1", CompanyCode, ContractCode)
        End If
        If rows Is Nothing Then Return False
        If rows.Rows.Count = 0 Then Return Fail("FindManagementModel", "No ski-time contract", CompanyCode & " " & ContractCode)
        Dim model As New GManagementModel()
        model.Load(rows.Rows(0))
        ManagementModel = model
        Return True
    End Function

    ''' <summary>The default contract of a company's ski-time card program; False, with Error set, when it has none.</summary>
    Public Function FindDefaultManagementModel(ByVal CompanyCode As String, ByVal CardType As GData.GDeclaration.ECardType, ByRef ManagementModel As GManagementModel) As Boolean
        Dim model As GBCard.GCardManagementModel = Nothing
        If Not FindManagementModel(CompanyCode, CardType, "", model) Then Return False
        ManagementModel = DirectCast(model, GManagementModel)
        Return True
    End Function

    ''' <summary>
    ''' Takes the cashier of the sale: with the right SSkiTimeWaitTime he may credit a ticket
    ''' before the wait after its last use is over.
    ''' </summary>
    Public Sub AllowCashierUpdateWaitTime(ByVal Cashier As GData.GCashier)
        m_CanUpdateWaitTime = Cashier IsNot Nothing AndAlso Cashier.Allow("SSkiTimeWaitTime")
    End Sub

    ''' <summary>
    ''' What the cards pay for the tickets of a sale: one card pass per unit (NumberOfUnit, the
    ''' tickets sold), each paying Debit, the price of one. The lines without a ticket or price, or
    ''' of the company's debit ticket (a payment with a card), count for nothing. False, with Error
    ''' set, when the tickets have different prices; NumberOfUnit 0 when there is none.
    ''' </summary>
    Public Function CalculateDebit(ByVal CompanyCode As GBString, ByVal Tickets As GCollectionGTTicket, ByRef Debit As Double, ByRef NumberOfUnit As Integer) As Boolean
        Dim debitCode As New GBString()
        Dim debitUsage As Short = -1
        Dim model As GManagementModel = Nothing
        If FindDefaultManagementModel(CompanyCode.Value, GData.GDeclaration.ECardType.ECardTypeSkiTime, model) Then model.GetDebitTicket(debitCode, debitUsage)
        Debit = 0
        NumberOfUnit = 0
        For Each ticket As GTTicket In Tickets
            If ticket.Code.Value = "" OrElse ticket.Quantity <= 0 OrElse ticket.Price.Value <= 0 Then Continue For
            If ticket.Code.Value = debitCode.Value AndAlso ticket.Usage = debitUsage Then Continue For
            If NumberOfUnit > 0 AndAlso Math.Abs(ticket.Price.Value - Debit) > 0.000001 Then Return Fail("CalculateDebit", "The tickets of the sale have different prices", ticket.Code.Value)
            Debit = ticket.Price.Value
            NumberOfUnit += ticket.Quantity
        Next
        Return True
    End Function

    ''' <summary>
    ''' The credit of the unused minutes of a ticket given back, by its barcode: its price for the
    ''' minutes not used, of which the contract's CreditRate becomes the avoir. False, with Message
    ''' telling why, when the ticket is unknown or already credited, or its wait is not over (a
    ''' cashier who may update the wait time is asked whether to credit it anyway).
    ''' </summary>
    Friend Function FindTicketCredit(ByVal CompanyCode As String, ByVal BarCode As String, ByVal Model As GManagementModel, ByVal OperationDate As Date, ByRef Detail As GDetailCredit, ByRef Message As String) As Boolean
        Dim rows As DataTable = Query("FindTicketCredit", "SELECT * FROM TempoTicket WHERE CompanyCode = @p0 AND BarCode = @p1", CompanyCode, BarCode)
        If rows Is Nothing Then
            Message = [Error].message.Message
            Return False
        End If
        If rows.Rows.Count = 0 Then
            Message = "Unknown ticket " & BarCode
            Return False
        End If
        Dim row As DataRow = rows.Rows(0)
        If GBConvert.FieldValue(row("CreditDate")) IsNot Nothing Then
            Message = "The ticket " & BarCode & " is already credited"
            Return False
        End If
        Dim lastUse As New GBDate()
        lastUse.SQLToVB(row("LastUseDate"))
        Dim waitEnd As Date = lastUse.Value.AddMinutes(Model.WaitTime)
        If Not lastUse.DateIsNull AndAlso waitEnd > OperationDate Then
            Message = "The ticket " & BarCode & " can be credited from " & waitEnd.ToShortTimeString()
            If Not m_CanUpdateWaitTime OrElse MsgBox(Message & vbCrLf & "Credit it now?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then Return False
        End If
        Dim minutes As Double = CDbl(If(GBConvert.FieldValue(row("Minutes")), 0))
        Dim unused As Double = Math.Max(0, minutes - CDbl(If(GBConvert.FieldValue(row("UsedMinutes")), 0)))
        Detail = New GDetailCredit With {.BarCode = BarCode}
        Detail.Credit = If(minutes <= 0, 0, Math.Round(CDbl(row("Price")) * unused / minutes, 2, MidpointRounding.AwayFromZero))
        Detail.Avoir = Math.Round(Detail.Credit * Model.CreditRate / 100, 2, MidpointRounding.AwayFromZero)
        Return True
    End Function

    ''' <summary>Marks the tickets of the credits as credited, on a date, to a card ("" for a credit that paid a sale).</summary>
    Private Function MarkCredited(ByVal CompanyCode As String, ByVal Details As GCollectionGDetailCredit, ByVal OperationDate As Date, ByVal CardNumber As String) As Boolean
        For Each detail As GDetailCredit In Details
            If Not Execute("MarkCredited", "UPDATE TempoTicket SET CreditDate = @p0, CardNumber = @p1 WHERE CompanyCode = @p2 AND BarCode = @p3",
                           OperationDate.ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture), CardNumber, CompanyCode, detail.BarCode) Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' Credits the card with the unused minutes of the tickets that the cashier gives the barcodes
    ''' of: their avoirs are added to the card's credit. NewAvoir gets the card's credit,
    ''' DetailCredits the credits. WantRetry tells that the cashier passes another card after this
    ''' one. False when nothing was credited.
    ''' </summary>
    Public Overrides Function CreditTemposkiCard(ByVal Card As GBCard.GCardCard, ByVal ManagementModel As GBCard.GCardManagementModel, ByVal OperationDate As Date, ByVal CashDeskCode As GBString, ByVal CashDeskModelCode As GBString, ByVal Owner As Form,
                                                 ByRef WantRetry As Boolean, ByRef NewAvoir As Double, ByRef DetailCredits As Object) As Boolean
        Dim tempoCard As GType = DirectCast(Card, GType)
        WantRetry = False
        Using window As New frmTempoCredit(Me, tempoCard.OwnerCompanyCode, DirectCast(ManagementModel, GManagementModel), OperationDate, "Credit of card " & tempoCard.CardNumber, 0, True)
            window.ShowDialog(Owner)
            WantRetry = window.WantRetry
            If Not window.Confirmed OrElse window.Details.Count = 0 Then Return False
            If Not MarkCredited(tempoCard.OwnerCompanyCode, window.Details, OperationDate, tempoCard.CardNumber) Then Return False
            tempoCard.AddAvoir(window.Details.Sum(Function(d) d.Avoir))
            NewAvoir = tempoCard.Avoir
            DetailCredits = window.Details
        End Using
        Return True
    End Function

    ''' <summary>
    ''' Credits at once, for a payment of PaymentAmount, the unused minutes of up to NumberOfUnit
    ''' tickets that the cashier gives the barcodes of: Avoir gets their avoirs, no more than the
    ''' payment, which they pay; DetailCredit the credits. The card keeps its own credit. False when
    ''' nothing was credited.
    ''' </summary>
    Public Overrides Function CreditInstantTemposkiCard(ByVal Card As GBCard.GCardCard, ByVal ManagementModel As GBCard.GCardManagementModel, ByVal OperationDate As Date, ByVal CompanyCode As GBString, ByVal CashDeskCode As GBString, ByVal CashDeskModelCode As GBString, ByVal Owner As Form,
                                                        ByRef Avoir As Double, ByRef DetailCredit As Object, ByVal PaymentAmount As Double, ByVal Debit As Double, ByVal NumberOfUnit As Short) As Boolean
        Using window As New frmTempoCredit(Me, CompanyCode.Value, DirectCast(ManagementModel, GManagementModel), OperationDate, "Credit of tickets for the sale", NumberOfUnit, False)
            window.ShowDialog(Owner)
            If Not window.Confirmed OrElse window.Details.Count = 0 Then Return False
            If Not MarkCredited(CompanyCode.Value, window.Details, OperationDate, "") Then Return False
            Avoir = Math.Min(window.Details.Sum(Function(d) d.Avoir), PaymentAmount)
            DetailCredit = window.Details
        End Using
        Return True
    End Function

    ''' <summary>
    ''' Pays with the card's credit up to Debit, the price of one unit of the sale: AvoirUsed gets
    ''' what the card pays, taken off its credit, once the cashier agrees. WantRetry is False when
    ''' the cashier stops passing cards. False when the card pays nothing.
    ''' </summary>
    Public Overrides Function DebitTemposkiCard(ByVal Card As GBCard.GCardCard, ByVal ManagementModel As GBCard.GCardManagementModel, ByVal OperationDate As Date, ByVal CashDeskCode As GBString, ByVal CashDeskModelCode As GBString, ByVal Owner As Form,
                                                ByRef WantRetry As Boolean, ByRef AvoirUsed As Double, ByVal PaymentAmount As Double, ByVal Debit As Double) As Boolean
        Dim tempoCard As GType = DirectCast(Card, GType)
        Dim currency As GData.GCurrency = New GData.GDGlobal().GD.MainCurrency
        AvoirUsed = 0
        WantRetry = True
        Dim used As Double = Math.Min(tempoCard.Avoir, Debit)
        If used <= 0 Then
            WantRetry = MsgBox("No credit on the card " & tempoCard.CardNumber & "." & vbCrLf & "Pass another card?", MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNo) = MsgBoxResult.Yes
            Return False
        End If
        Select Case MsgBox("Pay " & currency.FormatCurr(used) & " with the card " & tempoCard.CardNumber & " (credit " & currency.FormatCurr(tempoCard.Avoir) & ")?", MsgBoxStyle.Question Or MsgBoxStyle.YesNoCancel)
            Case MsgBoxResult.Yes
                tempoCard.AddAvoir(-used)
                AvoirUsed = used
                Return True
            Case MsgBoxResult.Cancel
                WantRetry = False
        End Select
        Return False
    End Function
End Class
