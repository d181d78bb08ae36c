Imports GBasic

''' <summary>Hands out the one GGDevice engine of the process.</summary>
Public Class GDevGlobal
    Private Shared ReadOnly m_GDev As New GGDevice()

    Public ReadOnly Property GDev() As GGDevice
        Get
            Return m_GDev
        End Get
    End Property
End Class

''' <summary>The engine under its bare name GDev, for the code that imports the GDevice namespace.</summary>
Public Module GDevGlobals
    Public ReadOnly Property GDev() As GGDevice
        Get
            Return New GDevGlobal().GDev
        End Get
    End Property
End Module

''' <summary>
''' The device engine: the request queue (request files in GLocalPath\PRINT\WAIT, their state in
''' PRINT\INPROCESS), the pause file PRINT\PAUSE and the last ticket numbers (GDevice database).
''' </summary>
Public Class GGDevice
    Public Shared ReadOnly TracePrintEngine As New GBasicCS.GTrace("GTSKPrinting")

    Friend DB As GMDB

    Friend Shared ReadOnly Property GB() As GGBasic
        Get
            Return New GBGlobal().GB
        End Get
    End Property

    Friend Shared Function PrintFolder(ByVal Folder As String) As String
        Return GB.ConcatDirectoryFile(GB.GLocalPath, "PRINT\" & Folder)
    End Function

    Public Shared Sub TraceWithRequest(ByVal Level As GBasicCS.TraceLevel, ByVal Message As String, ByVal Request As GRequest)
        TracePrintEngine.Print(Level, "{0} [{1}]", Message, Request.BuildFileName())
    End Sub

    Public Function Init() As Boolean
        Directory.CreateDirectory(PrintFolder("WAIT"))
        Directory.CreateDirectory(PrintFolder("INPROCESS"))
        If DB IsNot Nothing Then DB.Dispose()
        DB = New GMDB()
        Return DB.Init("GDevice")
    End Function

    ''' <summary>Label of a request status, as GRequest gives it.</summary>
    Public Function GetStatus(ByVal Status As ERequestStatus) As String
        Return GRequest.GetStatus(Status)
    End Function

    ''' <summary>Reads one request file.</summary>
    Public Function FindRequest(ByVal FileName As String, ByRef Request As GRequest) As Boolean
        Return Request.Load(FileName)
    End Function

    ''' <summary>Reads the oldest request waiting in PRINT\WAIT.</summary>
    Public Function FindRequestWait(ByRef Request As GRequest) As Boolean
        For Each fileName As String In Directory.GetFiles(PrintFolder("WAIT"), "*.REQ").OrderBy(Function(f) File.GetLastWriteTimeUtc(f)).ThenBy(Function(f) f)
            If Request.Load(fileName) Then Return True
        Next
        Return False
    End Function

    ''' <summary>Reads the state of a request from its PRINT\INPROCESS file.</summary>
    Public Function FindRequestInProcess(ByVal CashDeskCode As GBString, ByVal Code As GBString, ByVal LocalPrinterCode As Short, ByVal DistantPrinterCode As Short, ByRef Request As GRequest) As Boolean
        Return Request.Load(PrintFolder("INPROCESS") & "\" & GRequest.BuildFileName(CashDeskCode.Value, Code.Value, LocalPrinterCode, DistantPrinterCode))
    End Function

    ''' <summary>Takes back every request of PRINT\WAIT whose file name matches Pattern, before the print task takes it.</summary>
    Public Sub CancelRequest(ByVal Pattern As String)
        For Each fileName As String In Directory.GetFiles(PrintFolder("WAIT"), Pattern)
            File.Delete(fileName)
        Next
    End Sub

    ''' <summary>True while the pause file PRINT\PAUSE exists.</summary>
    Public Function GetPausePrint() As Boolean
        Return File.Exists(PrintFolder("PAUSE"))
    End Function

    Public Function FindLastTicketNumber(ByVal CompanyCode As GBString, ByVal CashDeskCode As GBString, ByRef LastTicketNumber As GLastTicketNumber) As Boolean
        Dim rows As DataTable = Nothing
        If Not DB.ExecuteQueryWithResultNoNbr("SELECT TicketNumber FROM LastTicketNumber WHERE CompanyCode = @p0 AND CashDeskCode = @p1", rows, CompanyCode.Value, CashDeskCode.Value) OrElse rows.Rows.Count = 0 Then
            Return False
        End If
        LastTicketNumber = New GLastTicketNumber()
        LastTicketNumber.CompanyCode.Value = CompanyCode.Value
        LastTicketNumber.CashDeskCode.Value = CashDeskCode.Value
        LastTicketNumber.TicketNumber.Value = CInt(rows.Rows(0)("TicketNumber"))
        Return True
    End Function

    Public Function SaveLastTicketNumber(ByVal CompanyCode As GBString, ByVal CashDeskCode As GBString, ByVal TicketNumber As Integer) As Boolean
        Return DB.ExecuteQuery("INSERT OR REPLACE INTO LastTicketNumber (CompanyCode, CashDeskCode, TicketNumber) VALUES (@p0, @p1, @p2)", CompanyCode.Value, CashDeskCode.Value, TicketNumber)
    End Function

    ''' <summary>The card readers of this computer, started by the reader factory.</summary>
    Public ReadOnly Property Readers As New List(Of GReader)

    ''' <summary>The last error of the engine.</summary>
    Public ReadOnly Property [Error] As New GError()

    ''' <summary>Fills the customer display of this computer; False when there is none.</summary>
    Public Function FindDisplay(ByRef Display As GDisplay) As Boolean
        Return Display.Find("DISPLAY")
    End Function

    ''' <summary>Fills the camera of this computer; False when there is none.</summary>
    Public Function FindCamera(ByRef Camera As GCamera) As Boolean
        Return Camera.Find("CAMERA")
    End Function

    ''' <summary>The name of the document printer that invoices go to; "" when none is declared.</summary>
    Public Function FindIWinPrinter() As String
        Dim printer As GPrinter = GPrinter.GetAllPrinters().FirstOrDefault(Function(p) p.IsLocal AndAlso p.PrinterTypeCode = EPrinterType.ePrinterDocument)
        Return If(printer Is Nothing, "", printer.PrinterName)
    End Function

    ''' <summary>Deletes the photos copied for printing (GLocalPath\PRINT\PHOTO) that match the filter.</summary>
    Public Sub DeletePhoto(ByVal Filter As String)
        Dim folder As String = PrintFolder("PHOTO")
        If Not Directory.Exists(folder) Then Return
        For Each fileName As String In Directory.GetFiles(folder, If(Filter = "*.*", "*", Filter))
            File.Delete(fileName)
        Next
    End Sub

    ''' <summary>Ends the pause of the print task (the pause file), so that it serves the printer again.</summary>
    Public Sub StopPausePrint(ByVal LocalPrinterCode As Short)
        File.Delete(PrintFolder("PAUSE"))
        TracePrintEngine.Print(GBasicCS.TraceLevel.INFORMATION, "StopPausePrint {0}", LocalPrinterCode)
    End Sub
End Class

''' <summary>The last ticket number printed for a company and cash desk.</summary>
Public Class GLastTicketNumber
    Public ReadOnly CompanyCode As New GBString()
    Public ReadOnly CashDeskCode As New GBString()
    Public ReadOnly TicketNumber As New GBInteger()
End Class
