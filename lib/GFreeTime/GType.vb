''' <summary>
''' A free-time card: its credit and insurance are those of its ski pass permission, which the
''' access control reads; the card shows them, with what the cashier may do, in its window.
''' </summary>
Public Class GType
    Inherits GBCard.GCardCard

    ''' <summary>Shows the card's window with what Param tells of it; Action gets what the cashier chose.</summary>
    Public Sub ShowFreeTime(ByVal Param As GParamShow, ByRef Action As GDeclaration.EShowAction)
        Using window As New frmFreeTime(Param, CardNumber)
            window.ShowDialog()
            Action = window.Action
        End Using
    End Sub
End Class

''' <summary>What the window of a free-time card shows, as the sale works it out, and what it lets the cashier do.</summary>
Public Class GParamShow
    Public SerialNumber As String = ""
    Public DateValidity As String = ""
    Public ClientName As String = ""
    ''' <summary>When the card was last used.</summary>
    Public LastUse As String = ""
    Public CreditSki As String = ""
    Public CreditInsurance As String = ""
    Public InsuranceRemain As String = ""
    Public ContractName As String = ""
    Public ClientPhotoPath As String = ""
    ''' <summary>The card has nothing left on it: only its guarantee can be given back.</summary>
    Public RepayGuaranteeMode As Boolean
    ''' <summary>The key that reads another card.</summary>
    Public TapeNewRead As Keys
    ''' <summary>The key that opens the card's client.</summary>
    Public TapeOpenClient As Keys
    Public AllowDayAddOn As Boolean
    Public AllowHalfDayAddOn As Boolean
    Public AllowNightAddOn As Boolean
    Public AllowRepayment As Boolean
    Public AllowTransfert As Boolean
    ''' <summary>The card has a problem, the engine's error (GB.Error), which the window shows.</summary>
    Public ShowError As Boolean
    Public AddOnAmountDay As String = ""
    Public AddOnAmountHalfDay As String = ""
    Public AddOnAmountNight As String = ""
    Public AmountRepayment As String = ""
    Public AmountGuarantee As String = ""
End Class
