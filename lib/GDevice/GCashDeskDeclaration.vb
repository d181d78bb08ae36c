''' <summary>The type codes of the cash desks that the device library knows beyond those of GData.</summary>
Public Class GCashDeskDeclaration
    ''' <summary>A cash desk at a fair (a salon): type code 5 of table CashDesk.</summary>
    Public Const E_TC_Salon As Integer = 5
End Class
