Imports GBasic

''' <summary>
''' A cash desk (table CashDesk): a station that sells, found by the lock key of its computer. Its
''' models are listed in table CashDeskSaleProfile; the central desk that takes its accounting data
''' is MasterAccounting_Code.
''' </summary>
Public Class GCashDesk
    Implements IDataRowEntity

    Public ReadOnly CompanyCode As New GBString()
    Public ReadOnly Code As New GBString()
    Public ReadOnly Label As New GBString()
    ''' <summary>The desk may sell (for companies without dongle).</summary>
    Public ReadOnly Sale As New GBBoolean()
    ''' <summary>The desk may take orders.</summary>
    Public ReadOnly Order As New GBBoolean()
    ''' <summary>The shift is sent to the central at the cash desk stop.</summary>
    Public AutoSendShift As Boolean
    ''' <summary>A change of contract customer keeps the permissions already written.</summary>
    Public ReadOnly KeepPermissionData As New GBBoolean()
    Private m_TypeCode As ECashDeskType
    Private m_LockKey As String = ""
    Private m_Authorization As Integer
    Private m_MasterAccountingCode As String = ""

    Friend Sub Load(ByVal Row As DataRow) Implements IDataRowEntity.Load
        CompanyCode.SQLToVB(Row("CompanyCode"))
        Code.SQLToVB(Row("Code"))
        Label.SQLToVB(Row("Label"))
        Sale.SQLToVB(Row("Sale"))
        Order.SQLToVB(Row("Order"))
        AutoSendShift = GBConvert.FieldValue(Row("AutoSendShift")) IsNot Nothing AndAlso CBool(Row("AutoSendShift"))
        KeepPermissionData.SQLToVB(Row("KeepPermissionData"))
        m_TypeCode = CType(CInt(GBConvert.FieldValue(Row("TypeCode"))), ECashDeskType)
        m_LockKey = GBString.ConvertFromSQL(Row("LockKey"))
        m_Authorization = CInt(GBConvert.FieldValue(Row("Authorization")))
        m_MasterAccountingCode = GBString.ConvertFromSQL(Row("MasterAccounting_Code"))
    End Sub

    ''' <summary>The rights of the desk, one bit each (2: send its shifts itself).</summary>
    Public Function GetAuthorization() As Integer
        Return m_Authorization
    End Function

    Public Function IsCentral() As Boolean
        Return m_TypeCode = ECashDeskType.ECDTCentral
    End Function

    ''' <summary>
    ''' True when the desk is of the kind: ECDTAnyCentral takes a central or an auxiliary central,
    ''' EMyCashDesk the desk of this computer.
    ''' </summary>
    Public Function TypeCodeIs(ByVal TypeCode As ECashDeskType) As Boolean
        Select Case TypeCode
            Case ECashDeskType.ECDTAnyCentral
                Return m_TypeCode = ECashDeskType.ECDTCentral OrElse m_TypeCode = ECashDeskType.ECDTAuxiliary
            Case ECashDeskType.EMyCashDesk
                Return Code.Value <> "" AndAlso m_LockKey <> "" AndAlso String.Equals(m_LockKey, GGData.StationLockKey(), StringComparison.OrdinalIgnoreCase)
            Case Else
                Return m_TypeCode = TypeCode
        End Select
    End Function

    ''' <summary>The cash desk models that the desk may sell with (table CashDeskSaleProfile).</summary>
    Public Function GetSaleProfiles() As List(Of GCodeAndCompany)
        Dim profiles As New List(Of GCodeAndCompany)
        If Code.Value = "" Then Return profiles
        Dim rows As DataTable = GGData.GD.Query("GCashDesk", "GetSaleProfiles", "SELECT CashDeskModel_CompanyCode, CashDeskModel_Code FROM CashDeskSaleProfile WHERE CompanyCode = @p0 AND CashDesk_Code = @p1 ORDER BY CashDeskModel_Code", CompanyCode.Value, Code.Value)
        If rows Is Nothing Then Return profiles
        For Each row As DataRow In rows.Rows
            profiles.Add(New GCodeAndCompany(GBString.ConvertFromSQL(row("CashDeskModel_Code")), GBString.ConvertFromSQL(row("CashDeskModel_CompanyCode"))))
        Next
        Return profiles
    End Function

    ''' <summary>The central desk that takes this desk's accounting data; Nothing when none.</summary>
    Friend Function FindMasterAccountingDataCashDesk() As GCashDesk
        If m_MasterAccountingCode = "" Then Return Nothing
        Dim master As New GCashDesk()
        If Not GGData.GD.FindCashDesk(CompanyCode, New GBString(m_MasterAccountingCode), master) Then Return Nothing
        Return master
    End Function

    ''' <summary>
    ''' Starts selling with a model and a cashier: the lists of what the model sells (tables
    ''' TmpCDMCompany, TmpCDMTicket with one row per usage, TmpCDMPriceGroup and
    ''' TmpCDMContractCustomer) are made again from the companies of the model's configuration, and
    ''' the desk is recorded as connected (table CashDeskConnection, with the Mode). Mode 1 connects
    ''' for an adjustment or the configuration, where the desk may be unknown (code UNKNW).
    ''' </summary>
    Public Function Connect(ByVal CashDeskModel As GCashDeskModel, ByVal CashierCode As GBString, Optional ByVal Mode As Short = 0) As Boolean
        Dim gd As GGData = GGData.GD
        Dim company As New GCompany()
        If Not gd.FindCompany(CashDeskModel.CompanyCode, company) Then Return False
        Dim modelCompany As String = CashDeskModel.CompanyCode.Value
        Dim model As String = CashDeskModel.Code.Value
        If gd.DB Is Nothing OrElse Not gd.DB.BeginTransaction() Then Return False
        Dim ok As Boolean = True
        For Each table As String In {"TmpCDMCompany", "TmpCDMTicket", "TmpCDMPriceGroup", "TmpCDMContractCustomer"}
            If ok Then ok = gd.Execute("GCashDesk", "Connect", "DELETE FROM " & table & " WHERE CashDeskModel_CompanyCode = @p0 AND CashDeskModel_Code = @p1", modelCompany, model)
        Next
        For Each configCompany As GBString In company.ConfigCompanys
            If ok Then ok = gd.Execute("GCashDesk", "Connect", "INSERT INTO TmpCDMCompany (Company_Code, Company_Name, CashDeskModel_CompanyCode, CashDeskModel_Code) SELECT Code, Name, @p0, @p1 FROM Company WHERE Code = @p2", modelCompany, model, configCompany.Value)
            If ok Then ok = gd.Execute("GCashDesk", "Connect", "INSERT INTO TmpCDMPriceGroup (PriceGroup_CompanyCode, PriceGroup_Code, PriceGroup_Label, PriceGroup_Sale, PriceGroup_Loyalty, CashDeskModel_CompanyCode, CashDeskModel_Code) SELECT CompanyCode, Code, Label, Sale, Loyalty, @p0, @p1 FROM PriceGroup WHERE CompanyCode = @p2", modelCompany, model, configCompany.Value)
            If ok Then ok = gd.Execute("GCashDesk", "Connect", "INSERT INTO TmpCDMContractCustomer (ContractCustomer_CompanyCode, ContractCustomer_Code, ContractCustomer_Name, CashDeskModel_CompanyCode, CashDeskModel_Code) SELECT CompanyCode, Code, Name, @p0, @p1 FROM ContractCustomer WHERE CompanyCode = @p2", modelCompany, model, configCompany.Value)
            If ok Then ok = gd.InsertTicketUsages("TmpCDMTicket", configCompany.Value, modelCompany, model)
        Next
        If ok Then ok = gd.Execute("GCashDesk", "Connect", "DELETE FROM CashDeskConnection WHERE CompanyCode = @p0 AND CashDesk_Code = @p1", CompanyCode.Value, Code.Value)
        If ok Then ok = gd.Execute("GCashDesk", "Connect", "INSERT INTO CashDeskConnection (CompanyCode, CashDesk_Code, ConnectionMode, CashDeskModel_CompanyCode, CashDeskModel_Code, Cashier_Code, ConnectionDate) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6)",
                                    CompanyCode.Value, Code.Value, Mode, modelCompany, model, GGData.Text(CashierCode), GGData.DateParameter(Now))
        gd.DB.EndTransaction(ok)
        Return ok
    End Function

    ''' <summary>
    ''' Ends the desk's connection that Connect recorded, whatever its mode; the callers pass the
    ''' mode they connected with.
    ''' </summary>
    Public Sub Disconnect(Optional ByVal Mode As Short = 0)
        GGData.GD.Execute("GCashDesk", "Disconnect", "DELETE FROM CashDeskConnection WHERE CompanyCode = @p0 AND CashDesk_Code = @p1", CompanyCode.Value, Code.Value)
    End Sub
End Class

''' <summary>A cash desk model (table CashDeskModel): a point of sale, with its password.</summary>
Public Class GCashDeskModel
    Implements IDataRowEntity

    Public ReadOnly CompanyCode As New GBString()
    Public ReadOnly Code As New GBString()
    Public ReadOnly Label As New GBString()
    ''' <summary>The sale asks the client's place of origin.</summary>
    Public ReadOnly Geographic As New GBBoolean()
    ''' <summary>The contract customer of the till's configuration can't be changed.</summary>
    Public ReadOnly LockContractCustomer As New GBBoolean()
    Private m_Password As String = ""

    Friend Sub Load(ByVal Row As DataRow) Implements IDataRowEntity.Load
        CompanyCode.SQLToVB(Row("CompanyCode"))
        Code.SQLToVB(Row("Code"))
        Label.SQLToVB(Row("Label"))
        Geographic.SQLToVB(Row("Geographic"))
        LockContractCustomer.SQLToVB(Row("LockContractCustomer"))
        m_Password = GBString.ConvertFromSQL(Row("Password"))
    End Sub

    ''' <summary>Checks the model's password; False, with GD.Error set, when it is wrong.</summary>
    Public Function Validate(ByVal Password As GBString) As Boolean
        If m_Password = GGData.Text(Password) Then Return True
        GGData.GD.Error.InitWithString("Wrong password of the point of sale " & Code.Value, EErrorLevel.EError, "GCashDeskModel", "Validate", Code.Value, "", 0, "")
        Return False
    End Function
End Class

''' <summary>A cashier (table Cashier) and his rights (table CashierRight); an admin has them all.</summary>
Public Class GCashier
    Implements IDataRowEntity

    Public ReadOnly CompanyCode As New GBString()
    Public ReadOnly Code As New GBString()
    Public ReadOnly Name As New GBString()
    Public ReadOnly Surname As New GBString()
    Private m_Password As String = ""
    Private m_IsAdmin As Boolean

    Friend Sub Load(ByVal Row As DataRow) Implements IDataRowEntity.Load
        CompanyCode.SQLToVB(Row("CompanyCode"))
        Code.SQLToVB(Row("Code"))
        Name.SQLToVB(Row("Name"))
        Surname.SQLToVB(Row("Surname"))
        m_Password = GBString.ConvertFromSQL(Row("Password"))
        m_IsAdmin = GBConvert.FieldValue(Row("IsAdmin")) IsNot Nothing AndAlso CBool(Row("IsAdmin"))
    End Sub

    Public Function IsAdmin() As Boolean
        Return m_IsAdmin
    End Function

    ''' <summary>Checks the cashier's password; False, with GD.Error set, when it is wrong.</summary>
    Public Function ValidatePassword(ByVal Password As GBString) As Boolean
        If m_Password = GGData.Text(Password) Then Return True
        GGData.GD.Error.InitWithString("Wrong password of user " & Code.Value, EErrorLevel.EError, "GCashier", "ValidatePassword", Code.Value, "", 0, "")
        Return False
    End Function

    ''' <summary>True when the cashier has the right, such as SSale.</summary>
    Public Function Allow(ByVal RightCode As String) As Boolean
        If m_IsAdmin Then Return True
        Dim rows As DataTable = GGData.GD.Query("GCashier", "Allow", "SELECT RightCode FROM CashierRight WHERE CompanyCode = @p0 AND Cashier_Code = @p1 AND RightCode = @p2", CompanyCode.Value, Code.Value, RightCode)
        Return rows IsNot Nothing AndAlso rows.Rows.Count > 0
    End Function
End Class

''' <summary>The profile of a site (table SiteProfile) that a cash desk belongs to.</summary>
Public Class GSiteProfile
    Public ReadOnly Code As New GBString()

    ''' <summary>The profile of the cash desk of this computer; Nothing when it has none.</summary>
    Public Shared Function FindProfileOfCurrentCashDesk() As GSiteProfile
        Dim rows As DataTable = GGData.GD.Query("GSiteProfile", "FindProfileOfCurrentCashDesk", "SELECT P.Code FROM SiteProfile AS P, CashDesk AS C WHERE C.LockKey = @p0 AND P.CompanyCode = C.CompanyCode AND P.CashDesk_Code = C.Code", GGData.StationLockKey())
        If rows Is Nothing OrElse rows.Rows.Count = 0 Then Return Nothing
        Dim profile As New GSiteProfile()
        profile.Code.SQLToVB(rows.Rows(0)("Code"))
        Return profile
    End Function
End Class
