''' <summary>A kind of printer or device that a driver can drive.</summary>
Public Class GPrinterType
    Public Property Code As EPrinterType
    Public Property Label As String

    ''' <summary>The printer type of a code, or Nothing for a code no driver knows.</summary>
    Public Shared Function GetKnownPrinterType(ByVal Code As EPrinterType) As GPrinterType
        If Not [Enum].IsDefined(GetType(EPrinterType), Code) Then Return Nothing
        Return New GPrinterType With {.Code = Code, .Label = Code.ToString()}
    End Function

    ''' <summary>True for printers that encode keycards (ticket printers and encoders).</summary>
    Public ReadOnly Property CanCodeKeycard As Boolean
        Get
            Return Code = EPrinterType.ePrinterTicket
        End Get
    End Property

    ''' <summary>True for printers whose reader reads the permissions on a ticket (ticket printers).</summary>
    Public ReadOnly Property CanReadPermission As Boolean
        Get
            Return Code = EPrinterType.ePrinterTicket
        End Get
    End Property
End Class

''' <summary>A printer declared in the GDevice database (table Printer).</summary>
Public Class GPrinter
    Public Property LocalPrinterCode As Short
    Public Property DistantPrinterCode As Short
    Public Property PrinterName As String = ""
    Public Property PrinterType As GPrinterType
    ''' <summary>The communication parameters, such as "DISC,PRINTER1".</summary>
    Public Property Param As String = ""
    ''' <summary>True when the printer is driven from this computer.</summary>
    Public Property IsLocal As Boolean

    Public ReadOnly Property PrinterTypeCode As EPrinterType
        Get
            Return PrinterType.Code
        End Get
    End Property

    ''' <summary>The printer of a local code; Nothing when none is declared.</summary>
    Public Shared Function GetPrinter(ByVal LocalPrinterCode As Short) As GPrinter
        Return GetAllPrinters().FirstOrDefault(Function(p) p.LocalPrinterCode = LocalPrinterCode)
    End Function

    Public Shared Function GetAllPrinters() As GPrinter()
        Dim rows As DataTable = Nothing
        Dim printers As New List(Of GPrinter)
        If Not New GDevGlobal().GDev.DB.ExecuteQueryWithResultNoNbr("SELECT LocalPrinterCode, DistantPrinterCode, PrinterName, PrinterTypeCode, Param, IsLocal FROM Printer ORDER BY LocalPrinterCode", rows) Then
            Return printers.ToArray()
        End If
        For Each row As DataRow In rows.Rows
            Dim printerType As GPrinterType = GPrinterType.GetKnownPrinterType(CType(CInt(row("PrinterTypeCode")), EPrinterType))
            If printerType Is Nothing Then Continue For
            printers.Add(New GPrinter With {.LocalPrinterCode = CShort(row("LocalPrinterCode")), .DistantPrinterCode = CShort(row("DistantPrinterCode")),
                .PrinterName = CStr(row("PrinterName")), .PrinterType = printerType, .Param = CStr(row("Param")), .IsLocal = CInt(row("IsLocal")) <> 0})
        Next
        Return printers.ToArray()
    End Function
End Class

''' <summary>What every printer driver does; the printer factory makes one per printer type.</summary>
Public MustInherit Class GPrinterDriver
    Implements IDisposable

    Public Property Printer As GPrinter

    ''' <summary>Connects to the printer; False with ErrorMessage set when it can't.</summary>
    Public MustOverride Function Init(ByVal Automatic As Boolean, ByRef ErrorMessage As String) As Boolean
    Public MustOverride Function GetStatus() As ERequestStatus
    ''' <summary>Prints one ticket of the request; Data gets what was sent to the printer.</summary>
    Public MustOverride Function Edit(ByVal Request As GRequest, ByRef Data As String) As ERequestStatus
    ''' <summary>Prints one copy of a request that is not a ticket: a cancellation or a document.</summary>
    Public MustOverride Function Cancel(ByVal Request As GRequest) As ERequestStatus
    ''' <summary>Shows the printer's settings and prints a test; Silent shows nothing.</summary>
    Public MustOverride Sub ConfigureAndTest(ByVal Silent As Boolean)

    Public Overridable Sub Dispose() Implements IDisposable.Dispose
    End Sub
End Class

Public Interface IPrinterReadPermission
    ''' <summary>Reads the permission on the ticket in the reader into the request.</summary>
    Function ReadPermission(ByVal Request As GRequest) As Boolean
    ''' <summary>Reads the serial number of the ticket in the reader into the request.</summary>
    Function GetSerialNumber(ByVal Request As GRequest) As Boolean
End Interface

Public Interface IPrinterRecycle
    ''' <summary>Takes back the ticket in the reader.</summary>
    Function Recycle(ByVal Request As GRequest) As Boolean
End Interface

Public Interface IPrinterRental
    Function RentalRead(ByVal Request As GRequest) As Boolean
    Function RentalWrite(ByVal Request As GRequest) As ERequestStatus
End Interface

Public Interface IPrinterMonetic
    ''' <summary>Asks the payment terminal for the request's amount.</summary>
    Function TreatMonetic(ByVal Request As GRequest) As Boolean
End Interface
