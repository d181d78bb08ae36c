Imports GBasic

''' <summary>Hands out the one GGAccount engine of the process.</summary>
Public Class GAGlobal
    Private Shared ReadOnly m_GA As New GGAccount()

    Public ReadOnly Property GA() As GGAccount
        Get
            Return m_GA
        End Get
    End Property
End Class

''' <summary>
''' The accounting engine: the accounting database (DSN GAccount, the file GPath\DB\GAccount.MDB
''' unless LocalIni\ODBC.INI names another), where the sales of the cash desks are kept, one row
''' per sale operation (table SaleOperation).
''' </summary>
Public Class GGAccount
    Inherits GDsnEngine

    Public Sub New()
        MyBase.New("GAccount")
    End Sub

    ''' <summary>The last error of the engine.</summary>
    Public ReadOnly Property [Error] As New GError()
    ''' <summary>The company whose accounts the engine was opened for.</summary>
    Public ReadOnly Property CompanyCode As New GBString()

    ''' <summary>Opens the accounting database for a company; False, said to the user, when it can't.</summary>
    Public Function Init(ByVal CompanyCode As GBString) As Boolean
        Me.CompanyCode.Value = CompanyCode.Value
        If DB IsNot Nothing Then DB.Dispose()
        DB = New GMDB()
        If DB.Init("GAccount") Then Return True
        DB = Nothing
        Call New GBGlobal().GB.ErrorInitMessage("Cannot open the accounting database", "GGAccount", "Init", "GAccount")
        Return False
    End Function

    ''' <summary>
    ''' Runs a query whose values are @p0, @p1, ...; Result reads its rows (none when it fails,
    ''' with Error set).
    ''' </summary>
    Public Function ExecuteQueryWithResultNoNbr(ByVal Sql As String, ByRef Result As GMDBResultSet, ByVal ParamArray Values() As Object) As Boolean
        Dim rows As DataTable = Nothing
        Dim ok As Boolean = DB IsNot Nothing AndAlso DB.ExecuteQueryWithResultNoNbr(Sql, rows, Values)
        If Not ok Then [Error].InitWithString("Cannot read the accounting database", EErrorLevel.EError, "GGAccount", "ExecuteQueryWithResultNoNbr", Sql, "", 0, "")
        Result = New GMDBResultSet(If(ok, rows, Nothing))
        Return ok
    End Function
End Class
