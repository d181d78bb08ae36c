Imports GBasic

''' <summary>
''' The support of units of a ticket line (table SSaleSupport): from unit NumOrder on, Quantity
''' units are printed on this support, printer and paper.
''' </summary>
Public Class GSSaleSupport
    Public ReadOnly CompanyCode As New GBString()
    Public ReadOnly SCashState_InternalRef As New GBString()
    Public SOperation_InternalRef As Double
    Public NumOrder As Short
    Public Quantity As Short
    Public ReadOnly SupportCode As New GBString()
    Public LocalPrinterCode As Short
    Public DistantPrinterCode As Short
    Public PrinterTypeCode As Integer
    Public PaperSource As Integer
    Public ReadOnly PaperCode As New GBString()
    ''' <summary>True when a duplicate is printed with each ticket.</summary>
    Public ReadOnly Duplicate As New GBBoolean()
    ''' <summary>The number of papers really used (printed, spoiled or retried).</summary>
    Public RealQuantityUsed As Integer

    Friend Const InsertSql As String = "INSERT INTO SSaleSupport (CompanyCode, SCashState_InternalRef, SOperation_InternalRef, NumOrder, Quantity, SupportCode, LocalPrinterCode, DistantPrinterCode, PrinterTypeCode, PaperSource, PaperCode, Duplicate, RealQuantityUsed) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10, @p11, @p12)"
    Friend Const UpdateSql As String = "UPDATE SSaleSupport SET Quantity = @p4, SupportCode = @p5, LocalPrinterCode = @p6, DistantPrinterCode = @p7, PrinterTypeCode = @p8, PaperSource = @p9, PaperCode = @p10, Duplicate = @p11, RealQuantityUsed = @p12 WHERE SCashState_InternalRef = @p1 AND SOperation_InternalRef = @p2 AND NumOrder = @p3"

    Friend Sub SetOwner(ByVal Operation As GSOperation)
        CompanyCode.Value = Operation.CompanyCode.Value
        SCashState_InternalRef.Value = Operation.SCashState_InternalRef.Value
        SOperation_InternalRef = Operation.InternalRef
    End Sub

    Friend Function Values() As Object()
        Return {CompanyCode.Value, SCashState_InternalRef.Value, SOperation_InternalRef, CInt(NumOrder), CInt(Quantity), SupportCode.Value, CInt(LocalPrinterCode), CInt(DistantPrinterCode), PrinterTypeCode, PaperSource, PaperCode.Value, Duplicate.Value, RealQuantityUsed}
    End Function

    Friend Sub Read(ByVal Row As DataRow)
        CompanyCode.SQLToVB(Row("CompanyCode"))
        SCashState_InternalRef.SQLToVB(Row("SCashState_InternalRef"))
        SOperation_InternalRef = GBConvert.FieldNumber(Row("SOperation_InternalRef"))
        NumOrder = CShort(GBConvert.FieldNumber(Row("NumOrder")))
        Quantity = CShort(GBConvert.FieldNumber(Row("Quantity")))
        SupportCode.SQLToVB(Row("SupportCode"))
        LocalPrinterCode = CShort(GBConvert.FieldNumber(Row("LocalPrinterCode")))
        DistantPrinterCode = CShort(GBConvert.FieldNumber(Row("DistantPrinterCode")))
        PrinterTypeCode = CInt(GBConvert.FieldNumber(Row("PrinterTypeCode")))
        PaperSource = CInt(GBConvert.FieldNumber(Row("PaperSource")))
        PaperCode.SQLToVB(Row("PaperCode"))
        Duplicate.SQLToVB(Row("Duplicate"))
        RealQuantityUsed = CInt(GBConvert.FieldNumber(Row("RealQuantityUsed")))
    End Sub
End Class

''' <summary>
''' An extra information of a ticket line (table SSaleMoreInfo, copied into the shared sale
''' database): the value Info of the information Code for Quantity units from NumOrder on. Store
''' tells whether the value (a photo) is kept beyond the sale.
''' </summary>
Public Class GSSaleMoreInfo
    Public ReadOnly CompanyCode As New GBString()
    Public ReadOnly SCashState_InternalRef As New GBString()
    Public SOperation_InternalRef As Double
    Public InternalRef As Double
    Public ReadOnly Code As New GBString()
    Public NumOrder As Short
    Public Quantity As Short
    Public ReadOnly Info As New GBString()
    Public ReadOnly Store As New GBBoolean()

    Friend Const InsertSql As String = "INSERT INTO SSaleMoreInfo (CompanyCode, SCashState_InternalRef, SOperation_InternalRef, InternalRef, Code, NumOrder, Quantity, Info, Store) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8)"
    Friend Const UpdateSql As String = "UPDATE SSaleMoreInfo SET CompanyCode = @p0, Code = @p4, NumOrder = @p5, Quantity = @p6, Info = @p7, Store = @p8 WHERE SCashState_InternalRef = @p1 AND SOperation_InternalRef = @p2 AND InternalRef = @p3"

    Friend Sub SetOwner(ByVal Operation As GSOperation)
        SCashState_InternalRef.Value = Operation.SCashState_InternalRef.Value
        SOperation_InternalRef = Operation.InternalRef
    End Sub

    Friend Function Values() As Object()
        Return {CompanyCode.Value, SCashState_InternalRef.Value, SOperation_InternalRef, InternalRef, Code.Value, CInt(NumOrder), CInt(Quantity), Info.Value, Store.Value}
    End Function

    Friend Sub InsertShared()
        GGSale.Engine.ExecuteShared(InsertSql, Values())
    End Sub

    Friend Sub Read(ByVal Row As DataRow)
        CompanyCode.SQLToVB(Row("CompanyCode"))
        SCashState_InternalRef.SQLToVB(Row("SCashState_InternalRef"))
        SOperation_InternalRef = GBConvert.FieldNumber(Row("SOperation_InternalRef"))
        InternalRef = GBConvert.FieldNumber(Row("InternalRef"))
        Code.SQLToVB(Row("Code"))
        NumOrder = CShort(GBConvert.FieldNumber(Row("NumOrder")))
        Quantity = CShort(GBConvert.FieldNumber(Row("Quantity")))
        Info.SQLToVB(Row("Info"))
        Store.SQLToVB(Row("Store"))
    End Sub
End Class

''' <summary>An extra information of a payment (table SPaymentMoreInfo): the value Info of the information Code.</summary>
Public Class GSPaymentMoreInfo
    Public CompanyCode As New GBString()
    Public ReadOnly SCashState_InternalRef As New GBString()
    Public SOperation_InternalRef As Double
    Public InternalRef As Double
    Public Code As New GBString()
    Public Info As New GBString()

    Friend Const InsertSql As String = "INSERT INTO SPaymentMoreInfo (CompanyCode, SCashState_InternalRef, SOperation_InternalRef, InternalRef, Code, Info) VALUES (@p0, @p1, @p2, @p3, @p4, @p5)"

    Friend Sub SetOwner(ByVal Operation As GSOperation)
        SCashState_InternalRef.Value = Operation.SCashState_InternalRef.Value
        SOperation_InternalRef = Operation.InternalRef
    End Sub

    Friend Function Values() As Object()
        Return {CompanyCode.Value, SCashState_InternalRef.Value, SOperation_InternalRef, InternalRef, Code.Value, Info.Value}
    End Function

    Friend Sub Read(ByVal Row As DataRow)
        CompanyCode.SQLToVB(Row("CompanyCode"))
        SCashState_InternalRef.SQLToVB(Row("SCashState_InternalRef"))
        SOperation_InternalRef = GBConvert.FieldNumber(Row("SOperation_InternalRef"))
        InternalRef = GBConvert.FieldNumber(Row("InternalRef"))
        Code.SQLToVB(Row("Code"))
        Info.SQLToVB(Row("Info"))
    End Sub
End Class

''' <summary>
''' A print error of a ticket line (table SError): the ticket it hit, the printer, the state of
''' the request (ErrorCode) and its text, and where it came from (Source).
''' </summary>
Public Class GSError
    ''' <summary>What made the error.</summary>
    Public Enum SErrorSource
        ''' <summary>The printer was off: the ticket was printed later, nothing is missing.</summary>
        ESESOFF = 0
        ''' <summary>One ticket failed and was retried: that ticket is missing.</summary>
        ESESError = 1
        ''' <summary>The printing of the line was stopped: its tickets from this one on are missing.</summary>
        SOperation = 2
    End Enum

    Public ReadOnly CompanyCode As New GBString()
    Public ReadOnly SCashState_InternalRef As New GBString()
    ''' <summary>The InternalRef of the operation.</summary>
    Public InternalRef As Double
    Public TransactionCode As Integer
    ''' <summary>The number of the error in the session.</summary>
    Public ErrorInternalRef As Integer
    Public ReadOnly ErrorDate As New GBDate()
    Public ErrorCode As Integer
    Public PrinterCode As Short
    Public ReadOnly PrinterLabel As New GBString()
    Public PrinterTypeCode As Integer
    ''' <summary>The number of the ticket that failed.</summary>
    Public TicketNumber As Integer
    Public Source As SErrorSource
    Public ReadOnly Label As New GBString()

    Friend Const InsertSql As String = "INSERT INTO SError (CompanyCode, SCashState_InternalRef, SOperation_InternalRef, TransactionCode, ErrorInternalRef, ErrorDate, ErrorCode, PrinterCode, PrinterLabel, PrinterTypeCode, TicketNumber, Source, Label) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10, @p11, @p12)"

    Friend Sub SetOwner(ByVal Operation As GSOperation)
        CompanyCode.Value = Operation.CompanyCode.Value
        SCashState_InternalRef.Value = Operation.SCashState_InternalRef.Value
        InternalRef = Operation.InternalRef
        TransactionCode = Operation.TransactionCode
        If ErrorDate.DateIsNull Then ErrorDate.Value = Now
    End Sub

    Friend Function Values() As Object()
        Return {CompanyCode.Value, SCashState_InternalRef.Value, InternalRef, TransactionCode, ErrorInternalRef, ErrorDate.Value, ErrorCode, CInt(PrinterCode), PrinterLabel.Value, PrinterTypeCode, TicketNumber, CInt(Source), Label.Value}
    End Function

    Friend Sub Read(ByVal Row As DataRow)
        CompanyCode.SQLToVB(Row("CompanyCode"))
        SCashState_InternalRef.SQLToVB(Row("SCashState_InternalRef"))
        InternalRef = GBConvert.FieldNumber(Row("SOperation_InternalRef"))
        TransactionCode = CInt(GBConvert.FieldNumber(Row("TransactionCode")))
        ErrorInternalRef = CInt(GBConvert.FieldNumber(Row("ErrorInternalRef")))
        ErrorDate.SQLToVB(Row("ErrorDate"))
        ErrorCode = CInt(GBConvert.FieldNumber(Row("ErrorCode")))
        PrinterCode = CShort(GBConvert.FieldNumber(Row("PrinterCode")))
        PrinterLabel.SQLToVB(Row("PrinterLabel"))
        PrinterTypeCode = CInt(GBConvert.FieldNumber(Row("PrinterTypeCode")))
        TicketNumber = CInt(GBConvert.FieldNumber(Row("TicketNumber")))
        Source = CType(CInt(GBConvert.FieldNumber(Row("Source"))), SErrorSource)
        Label.SQLToVB(Row("Label"))
    End Sub
End Class

''' <summary>Extra information of payments, numbered from 1.</summary>
Public Class GCollectionGSPaymentMoreInfo
    Inherits GGenericCollection(Of GSPaymentMoreInfo)
End Class
