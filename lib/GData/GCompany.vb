Imports GBasic

''' <summary>
''' A company (table Company): who sells, what it prints its receipts and duplicates on, and the
''' companies whose configuration it shares (those with the same ConfigCode), for which its tills
''' sell.
''' </summary>
Public Class GCompany
    Implements IDataRowEntity

    Public ReadOnly Code As New GBString()
    Public ReadOnly Name As New GBString()
    Public ReadOnly Address1 As New GBString()
    Public ReadOnly Address2 As New GBString()
    Public ReadOnly Address3 As New GBString()
    Public ReadOnly PostCode As New GBString()
    Public ReadOnly Town As New GBString()
    Public ReadOnly Country As New GBString()
    Public ReadOnly TelephonNumber As New GBString()
    Public ReadOnly FaxNumber As New GBString()
    ''' <summary>The company's official registration number.</summary>
    Public ReadOnly ExternRef As New GBString()
    Public ReadOnly Capital As New GBString()
    Public ReadOnly ActivityCode As New GBString()
    Public ReadOnly LegalStatus As New GBString()
    ''' <summary>Its invoices show the taxes.</summary>
    Public ReadOnly UseTax As New GBBoolean()
    ''' <summary>Its tills need the dongle (hardware key), but for admin cashiers.</summary>
    Public ReadOnly WithDongle As New GBBoolean()
    ''' <summary>A cancellation takes the more infos of the sale it cancels without asking.</summary>
    Public ReadOnly AutomaticMoreInfoCancel As New GBBoolean()
    ''' <summary>How its lists of contract customers are sorted.</summary>
    Public B2BOrderBy As EOrderContractCustomer
    ''' <summary>Its own price group (the default one of its sales).</summary>
    Public ReadOnly PriceGroup_Code As New GBString()
    ''' <summary>The support that duplicates of sales are printed on.</summary>
    Public ReadOnly DuplicateSupport_Code As New GBString()
    ''' <summary>The support that duplicates of cancellations are printed on.</summary>
    Public ReadOnly CDuplicateSupport_Code As New GBString()
    Public ReadOnly ReceiptSupport_Code As New GBString()
    ''' <summary>The codes of the companies that share its configuration, itself included.</summary>
    Public ReadOnly ConfigCompanys As New GCollectionCompanyCode()

    Friend Sub Load(ByVal Row As DataRow) Implements IDataRowEntity.Load
        Code.SQLToVB(Row("Code"))
        Name.SQLToVB(Row("Name"))
        Address1.SQLToVB(Row("Address1"))
        Address2.SQLToVB(Row("Address2"))
        Address3.SQLToVB(Row("Address3"))
        PostCode.SQLToVB(Row("PostCode"))
        Town.SQLToVB(Row("Town"))
        Country.SQLToVB(Row("Country"))
        TelephonNumber.SQLToVB(Row("TelephonNumber"))
        FaxNumber.SQLToVB(Row("FaxNumber"))
        ExternRef.SQLToVB(Row("ExternRef"))
        Capital.SQLToVB(Row("Capital"))
        ActivityCode.SQLToVB(Row("ActivityCode"))
        LegalStatus.SQLToVB(Row("LegalStatus"))
        UseTax.SQLToVB(Row("UseTax"))
        WithDongle.SQLToVB(Row("WithDongle"))
        AutomaticMoreInfoCancel.SQLToVB(Row("AutomaticMoreInfoCancel"))
        B2BOrderBy = CType(CInt(GBConvert.FieldValue(Row("B2BOrderBy"))), EOrderContractCustomer)
        PriceGroup_Code.SQLToVB(Row("PriceGroup_Code"))
        DuplicateSupport_Code.SQLToVB(Row("DuplicateSupport_Code"))
        CDuplicateSupport_Code.SQLToVB(Row("CDuplicateSupport_Code"))
        ReceiptSupport_Code.SQLToVB(Row("ReceiptSupport_Code"))

        ConfigCompanys.Clear()
        Dim configCode As String = GBString.ConvertFromSQL(Row("ConfigCode"))
        Dim rows As DataTable = GGData.GD.Query("GCompany", "Load", "SELECT Code FROM Company WHERE ConfigCode = @p0 OR Code = @p1 ORDER BY Code", If(configCode = "", Code.Value, configCode), Code.Value)
        If rows Is Nothing Then Return
        For Each companyRow As DataRow In rows.Rows
            ConfigCompanys.Add(New GBString(GBString.ConvertFromSQL(companyRow("Code"))))
        Next
    End Sub

    ''' <summary>
    ''' The end of an SQL condition on a company code: with AllCompanys, the companies of the
    ''' configuration (" IN (...)"); otherwise this company alone ("=...").
    ''' </summary>
    Public Function ConfigCodeToSQLEgal(ByVal AllCompanys As Boolean) As String
        If AllCompanys AndAlso ConfigCompanys.Count > 0 Then Return ConfigCompanys.VBToSQLEgal()
        Return Code.VBtoSQLEgal()
    End Function

    ''' <summary>
    ''' True when the company's licence has the module. No licence can be read on this computer, so
    ''' the check refuses every module, as the dongle check does.
    ''' </summary>
    Public Function Allow(ByVal ModuleCode As String) As Boolean
        Return False
    End Function

    ''' <summary>The printing format of the receipts on a kind of printer.</summary>
    Public Function FindReceiptPrintingFormat(ByVal PrinterTypeCode As GDevice.EPrinterType, ByRef PrintingFormat As GPrintingFormat) As Boolean
        Return FindCompanyPrintingFormat("FindReceiptPrintingFormat", "R", PrinterTypeCode, EPFType.EPFTTicket, PrintingFormat)
    End Function

    ''' <summary>The printing format of the duplicates of sales or cancellations on a kind of printer.</summary>
    Public Function FindDuplicatePrintingFormat(ByVal PrinterTypeCode As GDevice.EPrinterType, ByVal PFType As EPFType, ByRef PrintingFormat As GPrintingFormat) As Boolean
        Return FindCompanyPrintingFormat("FindDuplicatePrintingFormat", "D", PrinterTypeCode, PFType, PrintingFormat)
    End Function

    ''' <summary>
    ''' A format of table CompanyPrintingFormat: Kind R for receipts, D for duplicates; a PFType of
    ''' 0 serves every kind of print.
    ''' </summary>
    Private Function FindCompanyPrintingFormat(ByVal Method As String, ByVal Kind As String, ByVal PrinterTypeCode As GDevice.EPrinterType, ByVal PFType As EPFType, ByRef PrintingFormat As GPrintingFormat) As Boolean
        Dim row As DataRow = GGData.GD.FindRow("GCompany", Method, "Printing format of company " & Code.Value,
            "SELECT PrintingFormat_Code FROM CompanyPrintingFormat WHERE CompanyCode = @p0 AND Kind = @p1 AND PrinterTypeCode = @p2 AND (PFType = @p3 OR PFType = 0) ORDER BY PFType DESC",
            Code.Value, Kind, CInt(PrinterTypeCode), CInt(PFType))
        If row Is Nothing Then Return False
        Return GGData.GD.FindPrintingFormat(Code, New GBString(GBString.ConvertFromSQL(row("PrintingFormat_Code"))), PrintingFormat)
    End Function
End Class

''' <summary>Company codes, written into SQL as a list.</summary>
Public Class GCollectionCompanyCode
    Inherits GGenericCollection(Of GBString)

    ''' <summary>The end of an SQL condition: " IN ('A','B')".</summary>
    Public Function VBToSQLEgal() As String
        Return " IN (" & String.Join(",", Me.Select(Function(c) c.VBtoSQL())) & ")"
    End Function
End Class
