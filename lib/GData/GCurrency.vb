Imports GBasic

''' <summary>
''' A currency (table TCurrency): how its amounts are rounded and written, and its exchange rates
''' (table ExchangeRate: one TCurrency_Code1 is worth Rate TCurrency_Code2).
''' </summary>
Public Class GCurrency
    Implements IDataRowEntity

    Public ReadOnly CompanyCode As New GBString()
    Public ReadOnly Code As New GBString()
    Public ReadOnly Label As New GBString()
    ''' <summary>The symbol written beside the amounts, such as €.</summary>
    Public ReadOnly CodeAlpha As New GBString()
    ''' <summary>The Visual Basic format of the amounts, such as #,##0.00.</summary>
    Public ReadOnly CFormat As New GBString()
    Public CurrencyType As ECurrencyType
    ''' <summary>The smallest amount kept (0.01 for cents).</summary>
    Public ReadOnly CurrencyPrecision As New GBDouble()
    ''' <summary>The precision of the prices and amounts of a sale.</summary>
    Public ReadOnly BusinessRound As New GBDouble()
    ''' <summary>The smallest amount that is paid in cash (coins).</summary>
    Public ReadOnly CashPrecision As New GBDouble()
    Public CashRoundRule As ERoundDoubleMode
    Public ReadOnly SymbolFirst As New GBBoolean()
    ''' <summary>A blank stands between the amount and the symbol.</summary>
    Public ReadOnly WithBlank As New GBBoolean()

    Friend Sub Load(ByVal Row As DataRow) Implements IDataRowEntity.Load
        CompanyCode.SQLToVB(Row("CompanyCode"))
        Code.SQLToVB(Row("Code"))
        Label.SQLToVB(Row("Label"))
        CodeAlpha.SQLToVB(Row("CodeAlpha"))
        CFormat.SQLToVB(Row("CFormat"))
        CurrencyType = CType(CInt(GBConvert.FieldValue(Row("CurrencyType"))), ECurrencyType)
        CurrencyPrecision.SQLToVB(Row("CurrencyPrecision"))
        BusinessRound.SQLToVB(Row("BusinessRound"))
        CashPrecision.SQLToVB(Row("CashPrecision"))
        CashRoundRule = CType(CInt(GBConvert.FieldValue(Row("CashRoundRule"))), ERoundDoubleMode)
        SymbolFirst.SQLToVB(Row("SymbolFirst"))
        WithBlank.SQLToVB(Row("WithBlank"))
    End Sub

    ''' <summary>
    ''' Converts an amount of this currency into another; False, with GD.Error set, when no
    ''' exchange rate links them.
    ''' </summary>
    Public Function Convert(ByVal Amount As Double, ByVal ToCurrency As GCurrency, ByRef Result As Double) As Boolean
        Dim rate As New GBDouble()
        If Not FindExchangeRateIn(ToCurrency, rate) Then Return False
        Result = Amount * rate.Value
        Return True
    End Function

    ''' <summary>What one unit of this currency is worth in another.</summary>
    Public Function FindExchangeRateIn(ByVal Other As GCurrency, ByRef Rate As GBDouble) As Boolean
        If Rate Is Nothing Then Rate = New GBDouble()
        If Other Is Nothing Then Return False
        If String.Equals(Code.Value, Other.Code.Value, StringComparison.OrdinalIgnoreCase) Then
            Rate.Value = 1
            Return True
        End If
        Dim rows As DataTable = GGData.GD.Query("GCurrency", "FindExchangeRateIn", "SELECT TCurrency_Code1, Rate FROM ExchangeRate WHERE (TCurrency_Code1 = @p0 AND TCurrency_Code2 = @p1) OR (TCurrency_Code1 = @p1 AND TCurrency_Code2 = @p0)", Code.Value, Other.Code.Value)
        If rows Is Nothing Then Return False
        For Each row As DataRow In rows.Rows
            Dim value As Double = CDbl(row("Rate"))
            If value = 0 Then Continue For
            Rate.Value = If(String.Equals(CStr(row("TCurrency_Code1")), Code.Value, StringComparison.OrdinalIgnoreCase), value, 1 / value)
            Return True
        Next
        GGData.GD.Error.InitWithString("No exchange rate from " & Code.Value & " to " & Other.Code.Value, EErrorLevel.EError, "GCurrency", "FindExchangeRateIn", Code.Value & " " & Other.Code.Value, "", 0, "")
        Return False
    End Function

    ''' <summary>The Visual Basic format of the amounts: CFormat, or as many decimals as the precision has.</summary>
    Private Function AmountFormat() As String
        If CFormat.Value <> "" Then Return CFormat.Value
        Dim decimals As Integer = 0
        Dim precision As Double = CurrencyPrecision.Value
        Do While precision > 0 AndAlso precision < 1 AndAlso decimals < 6
            precision *= 10
            decimals += 1
        Loop
        Return If(decimals = 0, "0", "0." & New String("0"c, decimals))
    End Function

    ''' <summary>An amount written with the symbol, before or after it as the currency wants.</summary>
    Public Function FormatCurr(ByVal Amount As Double) As String
        Return FormatCurrency(Amount, True)
    End Function

    ''' <summary>An amount written without the symbol.</summary>
    Public Function FormatCurrWithoutCodeAlpha(ByVal Amount As Double) As String
        Return FormatCurrency(Amount, False)
    End Function

    ''' <summary>An amount written in the currency's format, with or without its symbol.</summary>
    Public Function FormatCurrency(ByVal Amount As Double, ByVal WithCodeAlpha As Boolean) As String
        Dim number As String = Format(RoundCurrencyPrecision(Amount), AmountFormat())
        If Not WithCodeAlpha OrElse CodeAlpha.Value = "" Then Return number
        Dim blank As String = If(WithBlank.Value, " ", "")
        Return If(SymbolFirst.Value, CodeAlpha.Value & blank & number, number & blank & CodeAlpha.Value)
    End Function

    ''' <summary>The amount rounded to the currency's precision, as a number (written with a point when shown).</summary>
    Public Function FormatCurrWithPointDouble(ByVal Amount As Double) As Double
        Return RoundCurrencyPrecision(Amount)
    End Function

    ''' <summary>The display format of an amount field, with the symbol as a literal when asked.</summary>
    Public Function GetFormatCurr(ByVal WithCodeAlpha As Boolean) As String
        If Not WithCodeAlpha OrElse CodeAlpha.Value = "" Then Return AmountFormat()
        Dim blank As String = If(WithBlank.Value, " ", "")
        Dim symbol As String = "'" & CodeAlpha.Value & "'"
        Return If(SymbolFirst.Value, symbol & blank & AmountFormat(), AmountFormat() & blank & symbol)
    End Function

    ''' <summary>The amount rounded to the nearest multiple of the currency's precision.</summary>
    Public Function RoundCurrencyPrecision(ByVal Amount As Double) As Double
        Return GGData.GB.RoundDoubleWithPrecisionSym(Amount, CurrencyPrecision.Value)
    End Function

    ''' <summary>The amount rounded to the business precision: to the nearest, or up (ERMOver).</summary>
    Public Function CalculateBusinessAmount(ByVal Amount As Double, ByVal Mode As ERoundMode) As Double
        Dim precision As Double = If(BusinessRound.Value = 0, CurrencyPrecision.Value, BusinessRound.Value)
        Return GGData.GB.RoundDoubleWithPrecisionSym(Amount, precision, If(Mode = ERoundMode.ERMOver, ERoundDoubleMode.Up, ERoundDoubleMode.Nearest))
    End Function

    ''' <summary>
    ''' The gap between what is due and what is paid that the payment settles: a gap below the cash
    ''' precision (the rounding of cash) is kept; a larger one is still due, so none is kept.
    ''' </summary>
    Public Function CalculPaymentDifference(ByVal Difference As Double) As Double
        If CashPrecision.Value = 0 OrElse Math.Abs(Difference) >= CashPrecision.Value - 0.000001 Then Return 0
        Return RoundCurrencyPrecision(Difference)
    End Function

    ''' <summary>The same rule for a repayment: only the rounding of cash is kept.</summary>
    Public Function CalculRepaymentDifference(ByVal Difference As Double) As Double
        Return CalculPaymentDifference(Difference)
    End Function

    ''' <summary>True when the amount rounds to zero in this currency.</summary>
    Public Function IsZero(ByVal Amount As Double) As Boolean
        Return RoundCurrencyPrecision(Amount) = 0
    End Function
End Class
