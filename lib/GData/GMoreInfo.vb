Imports GBasic

''' <summary>
''' A more info (table MoreInfo): a piece of information asked at a sale or a payment, typed in or
''' chosen from an info list (table InfoListItem) or a calendar's periods.
''' </summary>
Public Class GMoreInfo
    Implements IDataRowEntity

    Public ReadOnly CompanyCode As New GBString()
    Public ReadOnly Code As New GBString()
    Public ReadOnly Label As New GBString()
    Public MIType As EMoreInfoType
    ''' <summary>The Visual Basic format (mask) of the value.</summary>
    Public ReadOnly Format As New GBString()
    Public ReadOnly DefaultValue As New GBString()
    ''' <summary>A value may be typed beside the info list.</summary>
    Public ReadOnly FreeEdit As New GBBoolean()
    ''' <summary>The info list (or calendar) the value is chosen from.</summary>
    Public ReadOnly InfoList_CompanyCode As New GBString()
    Public ReadOnly InfoListCode As New GBString()
    ''' <summary>The system fills it in; the cashier is not asked.</summary>
    Public ReadOnly InfoSys As New GBBoolean()
    Public MinLength As Integer
    Public MaxLength As Integer
    Public ReadOnly MultiLine As New GBBoolean()
    Public ProcessType As EMoreInfoProcess

    Friend Sub Load(ByVal Row As DataRow) Implements IDataRowEntity.Load
        CompanyCode.SQLToVB(Row("CompanyCode"))
        Code.SQLToVB(Row("Code"))
        Label.SQLToVB(Row("Label"))
        MIType = CType(CInt(GBConvert.FieldValue(Row("MIType"))), EMoreInfoType)
        Format.SQLToVB(Row("Format"))
        DefaultValue.SQLToVB(Row("DefaultValue"))
        FreeEdit.SQLToVB(Row("FreeEdit"))
        InfoList_CompanyCode.SQLToVB(Row("InfoList_CompanyCode"))
        InfoListCode.SQLToVB(Row("InfoList_Code"))
        InfoSys.SQLToVB(Row("InfoSys"))
        MinLength = CInt(If(GBConvert.FieldValue(Row("MinLength")), 0))
        MaxLength = CInt(If(GBConvert.FieldValue(Row("MaxLength")), 0))
        MultiLine.SQLToVB(Row("MultiLine"))
        ProcessType = CType(CInt(GBConvert.FieldValue(Row("ProcessType"))), EMoreInfoProcess)
    End Sub
End Class

''' <summary>An item of an info list (table InfoListItem).</summary>
Public Class GInfoListItem
End Class

''' <summary>
''' A payment type (table PaymentType) and the more infos that a payment of it asks (table
''' PaymentTypeMoreInfo).
''' </summary>
Public Class GPaymentType
    Implements IDataRowEntity

    Public ReadOnly CompanyCode As New GBString()
    Public ReadOnly Code As New GBString()
    Public ReadOnly Label As New GBString()
    ''' <summary>The payment is in cash: it is rounded to the coins of its currency.</summary>
    Public ReadOnly Cash As New GBBoolean()
    ''' <summary>The payment is in the main currency.</summary>
    Public ReadOnly PrincipalCurrency As New GBBoolean()
    ''' <summary>The cashier chooses the currency.</summary>
    Public ReadOnly SelectCurrency As New GBBoolean()
    Public ReadOnly DefaultCurrency_CompanyCode As New GBString()
    Public ReadOnly DefaultCurrency As New GBString()
    ''' <summary>The character code of the key that chooses it on the till's keyboard.</summary>
    Public Tape As Integer
    Private m_MoreInfos As DataTable
    Private m_MoreInfoPosition As Integer

    Friend Sub Load(ByVal Row As DataRow) Implements IDataRowEntity.Load
        CompanyCode.SQLToVB(Row("CompanyCode"))
        Code.SQLToVB(Row("Code"))
        Label.SQLToVB(Row("Label"))
        Cash.SQLToVB(Row("Cash"))
        PrincipalCurrency.SQLToVB(Row("PrincipalCurrency"))
        SelectCurrency.SQLToVB(Row("SelectCurrency"))
        DefaultCurrency_CompanyCode.SQLToVB(Row("DefaultCurrency_CompanyCode"))
        DefaultCurrency.SQLToVB(Row("DefaultCurrency"))
        Tape = CInt(If(GBConvert.FieldValue(Row("Tape")), 0))
    End Sub

    ''' <summary>The first more info that a payment of this type asks, in order; FindNextLinkMoreInfo gives the next ones.</summary>
    Public Function FindFirstLinkMoreInfo(ByRef MoreInfo As GMoreInfo, ByRef Obligatory As Boolean, ByRef Order As Short) As Boolean
        m_MoreInfoPosition = 0
        m_MoreInfos = GGData.GD.Query("GPaymentType", "FindFirstLinkMoreInfo", "SELECT * FROM PaymentTypeMoreInfo WHERE CompanyCode = @p0 AND PaymentType_Code = @p1 ORDER BY Num", CompanyCode.Value, Code.Value)
        Return FindNextLinkMoreInfo(MoreInfo, Obligatory, Order)
    End Function

    ''' <summary>The next more info of FindFirstLinkMoreInfo; False after the last.</summary>
    Public Function FindNextLinkMoreInfo(ByRef MoreInfo As GMoreInfo, ByRef Obligatory As Boolean, ByRef Order As Short) As Boolean
        If m_MoreInfos Is Nothing Then Return False
        Do While m_MoreInfoPosition < m_MoreInfos.Rows.Count
            Dim row As DataRow = m_MoreInfos.Rows(m_MoreInfoPosition)
            m_MoreInfoPosition += 1
            If MoreInfo Is Nothing Then MoreInfo = New GMoreInfo()
            If Not GGData.GD.FindMoreInfo(New GBString(GBString.ConvertFromSQL(row("MoreInfo_CompanyCode"))), New GBString(GBString.ConvertFromSQL(row("MoreInfo_Code"))), MoreInfo) Then Continue Do
            Obligatory = GBConvert.FieldValue(row("Obligatory")) IsNot Nothing AndAlso CBool(row("Obligatory"))
            Order = CShort(If(GBConvert.FieldValue(row("Num")), 0))
            Return True
        Loop
        Return False
    End Function
End Class

''' <summary>A bank account of a company (table Account), printed on its invoices.</summary>
Public Class GAccount
    Implements IDataRowEntity

    Public ReadOnly Label As New GBString()
    Public ReadOnly Num As New GBString()

    Friend Sub Load(ByVal Row As DataRow) Implements IDataRowEntity.Load
        Label.SQLToVB(Row("Label"))
        Num.SQLToVB(Row("Num"))
    End Sub
End Class
