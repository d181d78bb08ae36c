Imports GBasic

''' <summary>
''' A ticket (table Ticket), keyed by its company, its code and its MinUnit: it is sold for a usage
''' (a number of units) from MinUnit to MaxUnit. Its links to other tickets (table LinkTicket), the
''' more infos that its sale asks (table LinkMoreInfo), its printing formats (table
''' TicketPrintingFormat) and the supports it may be printed on (table TicketSupport) are given
''' for a price group, or for all of them with an empty PriceGroup_Code.
''' </summary>
Public Class GTicket
    Implements IDataRowEntity

    Public ReadOnly CompanyCode As New GBString()
    Public ReadOnly Code As New GBString()
    Public MinUnit As Short
    Public MaxUnit As Short
    Public ReadOnly Label As New GBString()
    Public ReadOnly TaxCode As New GBString()
    Public PriceMode As ETicketPriceMode
    ''' <summary>A sale of the ticket is printed.</summary>
    Public ReadOnly Printable As New GBBoolean()
    ''' <summary>A cancellation of the ticket is printed (the ticket is taken back).</summary>
    Public ReadOnly CRetraining As New GBBoolean()
    Public CRetrainingType As ERetrainingType
    ''' <summary>A sale of the ticket is printed again as a duplicate.</summary>
    Public ReadOnly Duplicate As New GBBoolean()
    ''' <summary>A cancellation of the ticket is printed again as a duplicate.</summary>
    Public ReadOnly CDuplicate As New GBBoolean()
    Public ReadOnly Support_CompanyCode As New GBString()
    Public ReadOnly Support_Code As New GBString()
    Public ReadOnly CSupport_CompanyCode As New GBString()
    Public ReadOnly CSupport_Code As New GBString()
    ''' <summary>The sale may be printed on any support that the price group allows.</summary>
    Public ReadOnly VariableSupport As New GBBoolean()
    ''' <summary>The cancellation may be printed on any support that the price group allows.</summary>
    Public ReadOnly CVariableSupport As New GBBoolean()
    Public ReadOnly DuplicatePrintingFormat_CompanyCode As New GBString()
    Public ReadOnly DuplicatePrintingFormat_Code As New GBString()
    ''' <summary>The ticket sold back when a permission of this ticket is refunded.</summary>
    Public ReadOnly RefundTicket_CompanyCode As New GBString()
    Public ReadOnly RefundTicket_Code As New GBString()
    Public ReadOnly RefundTicket_MinUnit As New GBInteger()
    Public PermissionType As ETicketPermissionType
    Public ReadOnly PermissionNumberOfUnits As New GBInteger()
    Public SaleValidityRule As ESaleValidityRule
    Private m_UnitCode As String = ""
    Private m_SaleCalendarCode As String = ""
    Private m_Links As DataTable
    Private m_LinkPosition As Integer
    Private m_LinkFilter As ELinkTicketType
    Private m_MoreInfos As DataTable
    Private m_MoreInfoPosition As Integer

    Friend Sub Load(ByVal Row As DataRow) Implements IDataRowEntity.Load
        CompanyCode.SQLToVB(Row("CompanyCode"))
        Code.SQLToVB(Row("Code"))
        MinUnit = CShort(GBConvert.FieldValue(Row("MinUnit")))
        MaxUnit = CShort(GBConvert.FieldValue(Row("MaxUnit")))
        Label.SQLToVB(Row("Label"))
        TaxCode.SQLToVB(Row("TaxCode"))
        PriceMode = CType(CInt(GBConvert.FieldValue(Row("PriceMode"))), ETicketPriceMode)
        Printable.SQLToVB(Row("Printable"))
        CRetraining.SQLToVB(Row("CRetraining"))
        CRetrainingType = CType(CInt(GBConvert.FieldValue(Row("CRetrainingType"))), ERetrainingType)
        Duplicate.SQLToVB(Row("Duplicate"))
        CDuplicate.SQLToVB(Row("CDuplicate"))
        Support_CompanyCode.SQLToVB(Row("Support_CompanyCode"))
        Support_Code.SQLToVB(Row("Support_Code"))
        CSupport_CompanyCode.SQLToVB(Row("CSupport_CompanyCode"))
        CSupport_Code.SQLToVB(Row("CSupport_Code"))
        VariableSupport.SQLToVB(Row("VariableSupport"))
        CVariableSupport.SQLToVB(Row("CVariableSupport"))
        DuplicatePrintingFormat_CompanyCode.SQLToVB(Row("DuplicatePrintingFormat_CompanyCode"))
        DuplicatePrintingFormat_Code.SQLToVB(Row("DuplicatePrintingFormat_Code"))
        RefundTicket_CompanyCode.SQLToVB(Row("RefundTicket_CompanyCode"))
        RefundTicket_Code.SQLToVB(Row("RefundTicket_Code"))
        RefundTicket_MinUnit.Value = CInt(GBConvert.FieldValue(Row("RefundTicket_MinUnit")))
        PermissionType = CType(CInt(GBConvert.FieldValue(Row("PermissionType"))), ETicketPermissionType)
        PermissionNumberOfUnits.Value = CInt(GBConvert.FieldValue(Row("PermissionNumberOfUnits")))
        SaleValidityRule = CType(CInt(GBConvert.FieldValue(Row("SaleValidityRule"))), ESaleValidityRule)
        m_UnitCode = GBString.ConvertFromSQL(Row("Unit_Code"))
        m_SaleCalendarCode = GBString.ConvertFromSQL(Row("SaleCalendar_Code"))
    End Sub

    ''' <summary>
    ''' True when the ticket may be sold for the date: it has no sale calendar, or the date lies in a
    ''' period of it. False sets GD.Error.
    ''' </summary>
    Public Function ValidateSale(ByVal SaleDate As GBDate) As Boolean
        If m_SaleCalendarCode = "" Then Return True
        Dim rows As DataTable = GGData.GD.Query("GTicket", "ValidateSale", "SELECT StartDate FROM Period WHERE CompanyCode = @p0 AND Calendar_Type = @p1 AND Calendar_Code = @p2 AND StartDate <= @p3 AND EndDate >= @p3",
            CompanyCode.Value, CInt(ECalendarType.ECTSale), m_SaleCalendarCode, GGData.DateParameter(SaleDate.Value))
        If rows Is Nothing Then Return False
        If rows.Rows.Count > 0 Then Return True
        GGData.GD.Error.InitWithString("Ticket " & Code.Value & " can't be sold for " & SaleDate.DateFormatString, EErrorLevel.EError, "GTicket", "ValidateSale", Code.Value, "", 0, "")
        Return False
    End Function

    ''' <summary>
    ''' The end of validity of the ticket sold in a price group for a usage from a start date: the
    ''' usage times the units of its unit (table Unit), so a one-day ticket ends the day it starts.
    ''' False when the start date is null or the unit is unknown.
    ''' </summary>
    Public Function CalculateStopValidityDateInPG(ByVal PriceGroup As GPriceGroup, ByVal StartValidityDate As GBDate, ByVal Usage As Short, ByRef StopValidityDate As GBDate) As Boolean
        If StopValidityDate Is Nothing Then StopValidityDate = New GBDate()
        If StartValidityDate Is Nothing OrElse StartValidityDate.DateIsNull Then Return False
        Dim unit As New GUnit()
        If Not GGData.GD.FindUnit(CompanyCode, New GBString(m_UnitCode), unit) Then Return False
        Dim count As Integer = CInt(Usage * unit.NumberOfRefUnit.Value)
        If count <= 0 Then Return False
        Dim start As Date = StartValidityDate.Value
        Select Case unit.RefUnit
            Case TRef.ENumberOfMinute
                StopValidityDate.Value = start.AddMinutes(count)
            Case TRef.ENumberOfHour
                StopValidityDate.Value = start.AddHours(count)
            Case TRef.ENumberOfMonth
                StopValidityDate.Value = start.Date.AddMonths(count).AddDays(-1)
            Case Else
                StopValidityDate.Value = start.Date.AddDays(count - 1)
        End Select
        Return True
    End Function

    ''' <summary>
    ''' The printing format of the ticket in a price group for a support, a kind of printer and a
    ''' kind of print. An undefined support (no company, or GD.UndefinedSupport), a printer type 0
    ''' and EPFTTicket take any; a row of the price group wins over a row for all of them.
    ''' </summary>
    Public Function FindPrintingFormatInPG(ByVal PriceGroup As GPriceGroup, ByVal SupportCompanyCode As GBString, ByVal SupportCode As GBString, ByVal PrinterTypeCode As GDevice.EPrinterType, ByVal PFType As EPFType, ByRef PrintingFormat As GPrintingFormat) As Boolean
        Dim support As String = If(SupportCompanyCode Is Nothing, GGData.Text(GGData.GD.UndefinedSupport), GGData.Text(SupportCode))
        Dim row As DataRow = GGData.GD.FindRow("GTicket", "FindPrintingFormatInPG", "Printing format of ticket " & Code.Value,
            "SELECT PrintingFormat_CompanyCode, PrintingFormat_Code FROM TicketPrintingFormat WHERE CompanyCode = @p0 AND Ticket_Code = @p1 AND Ticket_MinUnit = @p2" &
            " AND (PriceGroup_Code = @p3 OR PriceGroup_Code = '') AND (@p4 = @p5 OR Support_Code = @p4 OR Support_Code = '')" &
            " AND (@p6 = 0 OR PrinterTypeCode = @p6 OR PrinterTypeCode = 0) AND (@p7 = 0 OR PFType = @p7 OR PFType = 0)" &
            " ORDER BY PriceGroup_Code DESC, Support_Code DESC, PrinterTypeCode DESC, PFType DESC",
            CompanyCode.Value, Code.Value, MinUnit, If(PriceGroup Is Nothing, "", PriceGroup.Code.Value), support, GGData.Text(GGData.GD.UndefinedSupport), CInt(PrinterTypeCode), CInt(PFType))
        If row Is Nothing Then Return False
        Return GGData.GD.FindPrintingFormat(New GBString(GBString.ConvertFromSQL(row("PrintingFormat_CompanyCode"))), New GBString(GBString.ConvertFromSQL(row("PrintingFormat_Code"))), PrintingFormat)
    End Function

    ''' <summary>
    ''' Adds to Supports the supports that a price group allows the ticket's sale or cancellation to
    ''' be printed on, but those already there; False when it allows none.
    ''' </summary>
    Public Function FindAllSupportsInPG(ByVal PriceGroupCompanyCode As GBString, ByVal PriceGroupCode As GBString, ByVal SupportType As ETicketSupportType, ByRef Supports As List(Of GSupport)) As Boolean
        If Supports Is Nothing Then Supports = New List(Of GSupport)
        Dim rows As DataTable = GGData.GD.Query("GTicket", "FindAllSupportsInPG",
            "SELECT Support_CompanyCode, Support_Code FROM TicketSupport WHERE CompanyCode = @p0 AND Ticket_Code = @p1 AND Ticket_MinUnit = @p2 AND (PriceGroup_Code = @p3 OR PriceGroup_Code = '') AND SupportType = @p4 ORDER BY Support_Code",
            CompanyCode.Value, Code.Value, MinUnit, GGData.Text(PriceGroupCode), CInt(SupportType))
        If rows Is Nothing Then Return False
        For Each row As DataRow In rows.Rows
            Dim support As New GSupport()
            If Not GGData.GD.FindSupport(New GBString(GBString.ConvertFromSQL(row("Support_CompanyCode"))), New GBString(GBString.ConvertFromSQL(row("Support_Code"))), support) Then Continue For
            If Not Supports.Any(Function(s) s IsNot Nothing AndAlso s.CompanyCode.Value = support.CompanyCode.Value AndAlso s.Code.Value = support.Code.Value) Then Supports.Add(support)
        Next
        Return rows.Rows.Count > 0
    End Function

    ''' <summary>
    ''' The first ticket linked to this one in a price group. LinkType filters on the way in
    ''' (eLinkMandatory: the mandatory links only; EPrintedOrNothing: the links not printed apart;
    ''' otherwise all) and gives the link's own type on the way out; the other values describe the
    ''' link. FindNextLinkTicketInPG gives the next ones.
    ''' </summary>
    Public Function FindFirstLinkTicketInPG(ByVal PriceGroup As GPriceGroup, ByRef Ticket As GTicket, ByRef LinkType As ELinkTicketType, ByRef LOptional As GBBoolean, ByRef LGreatGood As GBBoolean, ByRef LMandatory As GBBoolean, ByRef LinkQuantity As Short, ByRef LPrintedApart As GBBoolean, ByRef MoreInfo As GBBoolean) As Boolean
        m_LinkFilter = LinkType
        m_LinkPosition = 0
        m_Links = GGData.GD.Query("GTicket", "FindFirstLinkTicketInPG",
            "SELECT * FROM LinkTicket WHERE CompanyCode = @p0 AND Ticket_Code = @p1 AND Ticket_MinUnit = @p2 AND (PriceGroup_Code = @p3 OR PriceGroup_Code = '') ORDER BY Num",
            CompanyCode.Value, Code.Value, MinUnit, If(PriceGroup Is Nothing, "", PriceGroup.Code.Value))
        Return FindNextLinkTicketInPG(Ticket, LinkType, LOptional, LGreatGood, LMandatory, LinkQuantity, LPrintedApart, MoreInfo)
    End Function

    ''' <summary>The next linked ticket that FindFirstLinkTicketInPG's filter takes; False after the last.</summary>
    Public Function FindNextLinkTicketInPG(ByRef Ticket As GTicket, ByRef LinkType As ELinkTicketType, ByRef LOptional As GBBoolean, ByRef LGreatGood As GBBoolean, ByRef LMandatory As GBBoolean, ByRef LinkQuantity As Short, ByRef LPrintedApart As GBBoolean, ByRef MoreInfo As GBBoolean) As Boolean
        If m_Links Is Nothing Then Return False
        Do While m_LinkPosition < m_Links.Rows.Count
            Dim row As DataRow = m_Links.Rows(m_LinkPosition)
            m_LinkPosition += 1
            Dim rowType As ELinkTicketType = CType(CInt(GBConvert.FieldValue(row("LinkType"))), ELinkTicketType)
            Dim printedApart As Boolean = GBConvert.FieldValue(row("PrintedApart")) IsNot Nothing AndAlso CBool(row("PrintedApart"))
            If m_LinkFilter = ELinkTicketType.eLinkMandatory AndAlso rowType <> ELinkTicketType.eLinkMandatory Then Continue Do
            If m_LinkFilter = ELinkTicketType.EPrintedOrNothing AndAlso printedApart Then Continue Do
            If Ticket Is Nothing Then Ticket = New GTicket()
            If Not GGData.GD.FindTicket(New GBString(GBString.ConvertFromSQL(row("LinkTicket_CompanyCode"))), New GBString(GBString.ConvertFromSQL(row("LinkTicket_Code"))), CShort(row("LinkTicket_MinUnit")), Ticket) Then Continue Do
            If LOptional Is Nothing Then LOptional = New GBBoolean()
            If LGreatGood Is Nothing Then LGreatGood = New GBBoolean()
            If LMandatory Is Nothing Then LMandatory = New GBBoolean()
            If LPrintedApart Is Nothing Then LPrintedApart = New GBBoolean()
            If MoreInfo Is Nothing Then MoreInfo = New GBBoolean()
            LinkType = rowType
            LOptional.Value = rowType <> ELinkTicketType.eLinkMandatory
            LMandatory.Value = rowType = ELinkTicketType.eLinkMandatory
            LGreatGood.SQLToVB(row("GreatGood"))
            LinkQuantity = CShort(GBConvert.FieldValue(row("Quantity")))
            LPrintedApart.Value = printedApart
            MoreInfo.SQLToVB(row("MoreInfo"))
            Return True
        Loop
        Return False
    End Function

    ''' <summary>
    ''' The first more info that the sale of this ticket asks in a price group: whether it is stored
    ''' and obligatory, the dates between which it is asked (null: open), the usages it is asked
    ''' for and whether it is always asked. FindNextLinkMoreInfoInPG gives the next ones.
    ''' </summary>
    Public Function FindFirstLinkMoreInfoInPG(ByVal PriceGroup As GPriceGroup, ByRef MoreInfo As GMoreInfo, ByRef Save As GBBoolean, ByRef Obligatory As GBBoolean, ByRef StartDate As GBDate, ByRef EndDate As GBDate, ByRef UsageMin As Short, ByRef UsageMax As Short, ByRef Always As GBBoolean) As Boolean
        m_MoreInfoPosition = 0
        m_MoreInfos = GGData.GD.Query("GTicket", "FindFirstLinkMoreInfoInPG",
            "SELECT * FROM LinkMoreInfo WHERE CompanyCode = @p0 AND Ticket_Code = @p1 AND Ticket_MinUnit = @p2 AND (PriceGroup_Code = @p3 OR PriceGroup_Code = '') ORDER BY Num",
            CompanyCode.Value, Code.Value, MinUnit, If(PriceGroup Is Nothing, "", PriceGroup.Code.Value))
        Return FindNextLinkMoreInfoInPG(MoreInfo, Save, Obligatory, StartDate, EndDate, UsageMin, UsageMax, Always)
    End Function

    ''' <summary>The next more info of FindFirstLinkMoreInfoInPG; False after the last.</summary>
    Public Function FindNextLinkMoreInfoInPG(ByRef MoreInfo As GMoreInfo, ByRef Save As GBBoolean, ByRef Obligatory As GBBoolean, ByRef StartDate As GBDate, ByRef EndDate As GBDate, ByRef UsageMin As Short, ByRef UsageMax As Short, ByRef Always As GBBoolean) As Boolean
        If m_MoreInfos Is Nothing Then Return False
        Do While m_MoreInfoPosition < m_MoreInfos.Rows.Count
            Dim row As DataRow = m_MoreInfos.Rows(m_MoreInfoPosition)
            m_MoreInfoPosition += 1
            If MoreInfo Is Nothing Then MoreInfo = New GMoreInfo()
            If Not GGData.GD.FindMoreInfo(New GBString(GBString.ConvertFromSQL(row("MoreInfo_CompanyCode"))), New GBString(GBString.ConvertFromSQL(row("MoreInfo_Code"))), MoreInfo) Then Continue Do
            If Save Is Nothing Then Save = New GBBoolean()
            If Obligatory Is Nothing Then Obligatory = New GBBoolean()
            If StartDate Is Nothing Then StartDate = New GBDate()
            If EndDate Is Nothing Then EndDate = New GBDate()
            If Always Is Nothing Then Always = New GBBoolean()
            Save.SQLToVB(row("Store"))
            Obligatory.SQLToVB(row("Obligatory"))
            StartDate.SQLToVB(row("StartDate"))
            EndDate.SQLToVB(row("EndDate"))
            UsageMin = CShort(GBConvert.FieldValue(row("UsageMin")))
            UsageMax = CShort(GBConvert.FieldValue(row("UsageMax")))
            Always.SQLToVB(row("Always"))
            Return True
        Loop
        Return False
    End Function
End Class

''' <summary>A unit (table Unit): what one unit of a ticket's usage is worth in minutes, hours, days or months.</summary>
Public Class GUnit
    Implements IDataRowEntity

    Public RefUnit As TRef
    Public ReadOnly NumberOfRefUnit As New GBDouble()

    Friend Sub Load(ByVal Row As DataRow) Implements IDataRowEntity.Load
        RefUnit = CType(CInt(GBConvert.FieldValue(Row("RefUnit"))), TRef)
        NumberOfRefUnit.SQLToVB(Row("NumberOfRefUnit"))
    End Sub
End Class

''' <summary>A ticket printed with the main ticket of a request (GGData.LinkTicketCodesToEdit).</summary>
Public Class LinkTicketInfo
    Public CompanyCode As String = ""
    Public Code As String = ""
    Public Label As String = ""
    Public MinUnit As Short
    Public Usage As Short
    Public Quantity As Short
    Public UnitPrice As Double
    Public TaxRate As Double
End Class
