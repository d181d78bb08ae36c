Imports GBasic
Imports GDevice

''' <summary>
''' A support (table Support): a kind of ticket stock, card or paper that tickets are printed on.
''' Its Ticket is the deposit ticket sold with it, when it has one.
''' </summary>
Public Class GSupport
    Implements IDataRowEntity

    Public ReadOnly CompanyCode As New GBString()
    Public ReadOnly Code As New GBString()
    Public ReadOnly Label As New GBString()
    ''' <summary>What is printed on it is printed again as a duplicate.</summary>
    Public ReadOnly Duplicate As New GBBoolean()
    Public ReadOnly Ticket_CompanyCode As New GBString()
    Public ReadOnly Ticket_Code As New GBString()
    Public ReadOnly Ticket_MinUnit As New GBInteger()

    Friend Sub Load(ByVal Row As DataRow) Implements IDataRowEntity.Load
        CompanyCode.SQLToVB(Row("CompanyCode"))
        Code.SQLToVB(Row("Code"))
        Label.SQLToVB(Row("Label"))
        Duplicate.SQLToVB(Row("Duplicate"))
        Ticket_CompanyCode.SQLToVB(Row("Ticket_CompanyCode"))
        Ticket_Code.SQLToVB(Row("Ticket_Code"))
        Ticket_MinUnit.Value = CInt(If(GBConvert.FieldValue(Row("Ticket_MinUnit")), 0))
    End Sub
End Class

''' <summary>Where a printer takes a support from, and what that tells of the support.</summary>
Public Class GPaperSource
    Public Property Value As EPaperSource

    Public Sub New(ByVal Value As EPaperSource)
        Me.Value = Value
    End Sub

    ''' <summary>The source reads and writes cards without contact.</summary>
    Public ReadOnly Property IsContactless As Boolean
        Get
            Return Value = EPaperSource.EPSExternalTokenZone OrElse Value = EPaperSource.EPSOnitContactLess
        End Get
    End Property

    ''' <summary>Cards come from the card sources; paper from the others.</summary>
    Public ReadOnly Property MediaType As MediaTypeEnum
        Get
            Select Case Value
                Case EPaperSource.EPaperSourceDefault, EPaperSource.EPaperSourceAuto
                    Return MediaTypeEnum.Paper
                Case Else
                    Return MediaTypeEnum.Card
            End Select
        End Get
    End Property
End Class

''' <summary>
''' A support loaded in a printer of this computer (table PrintSupport, rows of this computer's
''' lock key): the printer (table Printer of the GDevice database), the source it is taken from and
''' the paper it is.
''' </summary>
Public Class GPrintSupport
    Public ReadOnly Property Support As GSupport
    Public ReadOnly Property Printer As GPrinter
    Public ReadOnly Property PrinterSource As GPaperSource
    ''' <summary>The paper of the support; Nothing when it is not a counted paper.</summary>
    Public Property DevPaper As GDevPaper

    Public Sub New(ByVal Support As GSupport, ByVal Printer As GPrinter, ByVal PrinterSource As GPaperSource)
        Me.Support = Support
        Me.Printer = Printer
        Me.PrinterSource = PrinterSource
    End Sub

    ''' <summary>How a list shows it: the support and its printer.</summary>
    Public Overrides Function ToString() As String
        Return Support.Label.Value & " (" & Printer.PrinterName & ")"
    End Function

    ''' <summary>
    ''' The supports of this computer of a kind: the kinds Support, CSupport and Printer take every
    ''' support loaded in a printer, EPaper those with a paper, the others those loaded as that kind.
    ''' </summary>
    Public Shared Function GetSupports(ByVal SupportType As SupportTypeEnum) As GPrintSupport()
        Dim supports As New List(Of GPrintSupport)
        Dim gd As GGData = GGData.GD
        Dim rows As DataTable = gd.Query("GPrintSupport", "GetSupports", "SELECT * FROM PrintSupport WHERE LockKey = @p0 ORDER BY LocalPrinterCode, Support_Code", GGData.StationLockKey())
        If rows Is Nothing Then Return supports.ToArray()
        For Each row As DataRow In rows.Rows
            Dim loaded As SupportTypeEnum = CType(CInt(GBConvert.FieldValue(row("SupportType"))), SupportTypeEnum)
            Dim paperCode As String = GBString.ConvertFromSQL(row("Paper_Code"))
            Select Case SupportType
                Case SupportTypeEnum.Support, SupportTypeEnum.CSupport, SupportTypeEnum.Printer
                Case SupportTypeEnum.EPaper
                    If paperCode = "" Then Continue For
                Case Else
                    If loaded <> SupportType Then Continue For
            End Select
            Dim printer As GPrinter = GPrinter.GetPrinter(CShort(GBConvert.FieldValue(row("LocalPrinterCode"))))
            Dim support As New GSupport()
            If printer Is Nothing OrElse Not gd.FindSupport(New GBString(GBString.ConvertFromSQL(row("Support_CompanyCode"))), New GBString(GBString.ConvertFromSQL(row("Support_Code"))), support) Then Continue For
            Dim printSupport As New GPrintSupport(support, printer, New GPaperSource(CType(CInt(GBConvert.FieldValue(row("PaperSource"))), EPaperSource)))
            If paperCode <> "" Then
                printSupport.DevPaper = New GDevPaper()
                printSupport.DevPaper.CompanyCode.SQLToVB(row("Paper_CompanyCode"))
                printSupport.DevPaper.PaperCode.Value = paperCode
            End If
            supports.Add(printSupport)
        Next
        Return supports.ToArray()
    End Function

    ''' <summary>The support of this computer with a company and a code, of a kind; Nothing when it isn't loaded here.</summary>
    Public Shared Function FindValidPrintSupport(ByVal CompanyCode As String, ByVal Code As String, ByVal SupportType As SupportTypeEnum) As GPrintSupport
        Return GetSupports(SupportType).FirstOrDefault(Function(s) s.Support.CompanyCode.Value = CompanyCode AndAlso s.Support.Code.Value = Code)
    End Function

    Public Shared Function FindValidPrintSupport(ByVal Support As GCodeAndCompany, ByVal SupportType As SupportTypeEnum) As GPrintSupport
        Return FindValidPrintSupport(Support.CompanyCode, Support.Code, SupportType)
    End Function
End Class

''' <summary>Supports of this computer, given as an array (GPrintSupport.GetSupports) and taken as one.</summary>
Public Class GPrintSupports
    Private ReadOnly m_Supports() As GPrintSupport

    Public Sub New(ByVal Supports() As GPrintSupport)
        m_Supports = Supports
    End Sub

    Public Shared Widening Operator CType(ByVal Supports() As GPrintSupport) As GPrintSupports
        Return New GPrintSupports(Supports)
    End Operator

    Public Shared Widening Operator CType(ByVal Supports As GPrintSupports) As GPrintSupport()
        Return If(Supports Is Nothing, Nothing, Supports.m_Supports)
    End Operator
End Class

''' <summary>
''' A support that a reader of this computer reads permissions from (table ViewSupport, rows of
''' this computer's lock key), and the source the reader takes it from.
''' </summary>
Public Class GViewSupport
    Friend Shared m_ViewPermissionSupports() As GViewSupport

    Public ReadOnly Property Support As GSupport
    Public ReadOnly Property ReaderSource As GPaperSource
    Private ReadOnly m_ReaderCode As String

    Public Sub New(ByVal Support As GSupport, ByVal ReaderSource As GPaperSource, Optional ByVal ReaderCode As String = "")
        Me.Support = Support
        Me.ReaderSource = ReaderSource
        m_ReaderCode = ReaderCode
    End Sub

    ''' <summary>The reader of this computer that reads the support; one of its code without a driver when it is not started (such as a card system's reader).</summary>
    Public ReadOnly Property Reader As GDevice.GReader
        Get
            Return If(New GDevice.GDevGlobal().GDev.Readers.FirstOrDefault(Function(r) r.ReaderCode = m_ReaderCode), New GDevice.GReader With {.ReaderCode = m_ReaderCode})
        End Get
    End Property

    ''' <summary>How a list shows it: the support's label.</summary>
    Public Overrides Function ToString() As String
        Return Support.Label.Value
    End Function

    ''' <summary>The supports of this computer that permissions are read from, read once each time the data database is opened.</summary>
    Public Shared ReadOnly Property ViewPermissionSupports As GViewSupport()
        Get
            If m_ViewPermissionSupports Is Nothing Then
                Dim supports As New List(Of GViewSupport)
                Dim gd As GGData = GGData.GD
                Dim rows As DataTable = gd.Query("GViewSupport", "ViewPermissionSupports", "SELECT * FROM ViewSupport WHERE LockKey = @p0 ORDER BY Support_Code", GGData.StationLockKey())
                If rows Is Nothing Then Return supports.ToArray()
                For Each row As DataRow In rows.Rows
                    Dim support As New GSupport()
                    If Not gd.FindSupport(New GBString(GBString.ConvertFromSQL(row("Support_CompanyCode"))), New GBString(GBString.ConvertFromSQL(row("Support_Code"))), support) Then Continue For
                    supports.Add(New GViewSupport(support, New GPaperSource(CType(CInt(GBConvert.FieldValue(row("ReaderSource"))), EPaperSource)), GBString.ConvertFromSQL(row("ReaderCode"))))
                Next
                m_ViewPermissionSupports = supports.ToArray()
            End If
            Return m_ViewPermissionSupports
        End Get
    End Property

    ''' <summary>The view support of this computer with a code and company; Nothing when there is none.</summary>
    Public Shared Function GetViewSupport(ByVal Support As GCodeAndCompany) As GViewSupport
        Return ViewPermissionSupports.FirstOrDefault(Function(v) v.Support.Code.Value = Support.Code AndAlso v.Support.CompanyCode.Value = Support.CompanyCode)
    End Function
End Class

''' <summary>A paper (table Paper): stock counted at the cash desk, numbered in sequence or not.</summary>
Public Class GPaper
    Implements IDataRowEntity

    Public ReadOnly CompanyCode As New GBString()
    Public ReadOnly Code As New GBString()
    Public ReadOnly Label As New GBString()
    ''' <summary>The cash desk counts its stock.</summary>
    Public ReadOnly CashDeskStock As New GBBoolean()
    ''' <summary>Its sheets are numbered in sequence.</summary>
    Public ReadOnly SequentialPaper As New GBBoolean()

    Friend Sub Load(ByVal Row As DataRow) Implements IDataRowEntity.Load
        CompanyCode.SQLToVB(Row("CompanyCode"))
        Code.SQLToVB(Row("Code"))
        Label.SQLToVB(Row("Label"))
        CashDeskStock.SQLToVB(Row("CashDeskStock"))
        SequentialPaper.SQLToVB(Row("SequentialPaper"))
    End Sub
End Class
