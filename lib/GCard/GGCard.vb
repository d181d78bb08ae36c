Imports GBasic

''' <summary>Hands out the one GGCard engine of the process.</summary>
Public Class GCGlobal
    Private Shared ReadOnly m_GC As New GGCard()

    Public ReadOnly Property GC() As GGCard
        Get
            Return m_GC
        End Get
    End Property
End Class

''' <summary>
''' The card engine: the card in the private-card reader (MPrivateCard), the client's loyalty card
''' (MLoyaltyCard), and the components of the card applications (table CardComponent of the GCard
''' database), which give each kind of card its cards, its management models (the contracts of
''' the card program) and what it lets the sale do.
''' </summary>
Public Class GGCard
    Friend Const DSN As String = "GCard"

    Private m_DB As GMDB
    Private ReadOnly m_Components As New Dictionary(Of Integer, Object)

    ''' <summary>The last error of the engine.</summary>
    Public ReadOnly Property [Error] As New GError()

    ''' <summary>The company of the connected cashier.</summary>
    Public ReadOnly Property CompanyCode As String = ""

    ''' <summary>False while the card service of the company is locked (see Allow): no card is read.</summary>
    Public ReadOnly Property IsAllowed As Boolean

    Public ReadOnly Property MPrivateCard As GMCard
    Public ReadOnly Property MLoyaltyCard As GMCard

    Public Sub New()
        MPrivateCard = New GMCard(Me, GGCardSystem.GDeclaration.ECardSystem.ECardSystemCard)
        MLoyaltyCard = New GMCard(Me, Nothing)
    End Sub

    ''' <summary>True while the card database is open (after Init).</summary>
    Public ReadOnly Property IsConnected As Boolean
        Get
            Return m_DB IsNot Nothing
        End Get
    End Property

    ''' <summary>Opens the card database; False, with Error set, when it can't.</summary>
    Public Function Init() As Boolean
        If m_DB IsNot Nothing Then m_DB.Dispose()
        m_DB = New GMDB()
        m_Components.Clear()
        If m_DB.Init(DSN) Then Return True
        m_DB = Nothing
        Fail("Init", "Cannot open the card database", DSN)
        Return False
    End Function

    ''' <summary>Takes the company of the cashier who connected.</summary>
    Public Sub InitAfterConnect(ByVal Cashier As GData.GCashier)
        _CompanyCode = Cashier.CompanyCode.Value
    End Sub

    Friend Sub Fail(ByVal Method As String, ByVal Message As String, ByVal Info As String)
        [Error].InitWithString(Message, EErrorLevel.EError, "GGCard", Method, Info, "", 0, "")
    End Sub

    Private Function Query(ByVal Sql As String, ByVal ParamArray Values() As Object) As DataTable
        Dim rows As DataTable = Nothing
        If m_DB Is Nothing OrElse Not m_DB.ExecuteQueryWithResultNoNbr(Sql, rows, Values) Then Return Nothing
        Return rows
    End Function

    ''' <summary>
    ''' Lets the cards of a company be read unless its card service is locked; False, with Error
    ''' set, when it is.
    ''' </summary>
    Public Function Allow(ByVal CompanyCode As GBString) As Boolean
        Dim rows As DataTable = Query("SELECT Locked FROM CardService WHERE CompanyCode = @p0", CompanyCode.Value)
        _IsAllowed = rows Is Nothing OrElse rows.Rows.Count = 0 OrElse Not CBool(If(GBConvert.FieldValue(rows.Rows(0)("Locked")), False))
        If Not IsAllowed Then Fail("Allow", "The card service is locked", CompanyCode.Value)
        Return IsAllowed
    End Function

    ''' <summary>
    ''' The component of a card application (made once, from the class that table CardComponent
    ''' names); Nothing, with Error set, when the kind of card has none.
    ''' </summary>
    Public Function GetCardComponent(ByVal CardType As GData.GDeclaration.ECardType) As Object
        Dim component As Object = Nothing
        If m_Components.TryGetValue(CardType, component) Then Return component
        Dim rows As DataTable = Query("SELECT ProgId FROM CardComponent WHERE CardType = @p0", CInt(CardType))
        If rows IsNot Nothing AndAlso rows.Rows.Count > 0 Then component = CreateComponent(GBString.ConvertFromSQL(rows.Rows(0)("ProgId")))
        If component Is Nothing Then
            Fail("GetCardComponent", "No component for this kind of card", CStr(CInt(CardType)))
            Return Nothing
        End If
        m_Components(CardType) = component
        Return component
    End Function

    ''' <summary>An object of the class of a full name, from the loaded assemblies or the one named after its namespace.</summary>
    Private Shared Function CreateComponent(ByVal ProgId As String) As Object
        Dim componentType As Type = AppDomain.CurrentDomain.GetAssemblies().Select(Function(a) a.GetType(ProgId, False, True)).FirstOrDefault(Function(t) t IsNot Nothing)
        If componentType Is Nothing AndAlso ProgId.Contains(".") Then
            Dim assemblyFile As String = Path.Combine(GGBasic.GetExePath(), ProgId.Substring(0, ProgId.IndexOf(".")) & ".dll")
            If File.Exists(assemblyFile) Then componentType = Reflection.Assembly.LoadFrom(assemblyFile).GetType(ProgId, False, True)
        End If
        Return If(componentType Is Nothing, Nothing, Activator.CreateInstance(componentType))
    End Function

    ''' <summary>
    ''' The management model (contract) of a company's card program, as the component of the kind
    ''' of card finds it; False, with Error set, when there is none.
    ''' </summary>
    Public Function FindManagementModel(ByVal CompanyCode As String, ByVal CardType As GData.GDeclaration.ECardType, ByVal ContractCode As String, ByRef ManagementModel As Object) As Boolean
        Dim component As Object = GetCardComponent(CardType)
        If component Is Nothing Then Return False
        If component.FindManagementModel(CompanyCode, CardType, ContractCode, ManagementModel) Then Return True
        Fail("FindManagementModel", "Management model not found", CompanyCode & " " & ContractCode)
        Return False
    End Function

    ''' <summary>
    ''' Fills the sale parameters that a card under its management model gives the sale (limits of
    ''' quantity, discounts, maximum debit, the codes it may sell); the model works them out.
    ''' </summary>
    Public Sub GetSaleParameter(ByVal ManagementModel As Object, ByVal Card As Object, ByVal SaleParameter As Object)
        If ManagementModel Is Nothing Then Return
        ManagementModel.GetSaleParameter(Card, SaleParameter)
    End Sub

    ''' <summary>
    ''' The extra information of a sale that keeps a card value (OwnerCompanyCode, CardType,
    ''' CardNumber) for the company; False, with Code emptied, when there is none.
    ''' </summary>
    Public Function GetMoreInfoCode(ByVal Name As String, ByVal Code As GBString) As Boolean
        Dim rows As DataTable = Query("SELECT MoreInfoCode FROM CardMoreInfo WHERE CompanyCode = @p0 AND Name = @p1", CompanyCode, Name)
        Code.Value = If(rows Is Nothing OrElse rows.Rows.Count = 0, "", GBString.ConvertFromSQL(rows.Rows(0)("MoreInfoCode")))
        Return Code.Value <> ""
    End Function
End Class
