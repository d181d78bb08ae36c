' Holds one turnover detail row: operation date, quantity, group code, amount and invoiced amount.
Option Strict Off
Option Explicit On

Imports GBasic

Public Class GTurnOverDetail
    'Group Out Detail
    Public OpDate As GBasic.GBDate
    Public Quantity As Integer
    Public Group_Code As GBasic.GBString
    Public Amount As GBasic.GBDouble
    Public AmountInvoice As GBasic.GBDouble

    ''' <summary>
    ''' Creates each wrapper field so callers can fill them at once; Quantity starts at 0.
    ''' </summary>
    Public Sub New()
        OpDate = New GBasic.GBDate
        Group_Code = New GBasic.GBString
        Amount = New GBasic.GBDouble
        AmountInvoice = New GBasic.GBDouble
    End Sub
End Class
