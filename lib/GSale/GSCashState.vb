Imports GBasic

''' <summary>
''' A cash session: a cashier's shift on a cash desk model and desk (table SCashState, one row in
''' the session's own database, copied into the shared sale database).
''' </summary>
Public Class GSCashState
    Public ReadOnly CompanyCode As New GBString()
    Public ReadOnly InternalRef As New GBString()
    Public ReadOnly UserCode As New GBString()
    Public ReadOnly CashDeskCode As New GBString()
    Public ReadOnly CashDeskModelCode As New GBString()
    Public ReadOnly AccountingDate As New GBDate()
    Public ReadOnly CreationDate As New GBDate()
    ''' <summary>The rank of the session among the sessions of its desk on its day, once stopped.</summary>
    Public PositionNumber As Short
    Public Status As ECashStateStatus
    ''' <summary>The first ticket number of the session.</summary>
    Public NumFirstTicket As Integer
    ''' <summary>The last ticket number given; NumFirstTicket - 1 while none is.</summary>
    Public NumLastTicket As Integer

    ''' <summary>The file the session was read from, when it is not where its codes put it.</summary>
    Friend FileName As String = ""

    Private Shared ReadOnly Property Engine As GGSale
        Get
            Return GGSale.Engine
        End Get
    End Property

    ''' <summary>
    ''' The session's database file: GPath\DB\C\C-U-M-D.mdb while it is open, and once stopped
    ''' GPath\DB\C\yyyymmdd\C-U-M-D-position.mdb (C company, U cashier, M model, D desk).
    ''' </summary>
    Public Function GetFileName() As String
        If FileName <> "" Then Return FileName
        Dim folder As String = GGSale.GB.ConcatDirectoryFile(GGSale.GB.GPath, "DB\" & CompanyCode.Value)
        If IsStopped Then folder = Engine.DayFolder(CompanyCode.Value, AccountingDate.Value)
        Return GGSale.GB.ConcatDirectoryFile(folder, GetFileNameWithOutPath())
    End Function

    ''' <summary>The name of the session's database file, without its folder.</summary>
    Public Function GetFileNameWithOutPath() As String
        If FileName <> "" Then Return Path.GetFileName(FileName.Replace("\", "/"))
        Dim name As String = CompanyCode.Value & "-" & UserCode.Value & "-" & CashDeskModelCode.Value & "-" & CashDeskCode.Value
        If IsStopped Then name &= "-" & PositionNumber
        Return name & ".mdb" ' as the till and the admin component name a session's file
    End Function

    Private ReadOnly Property IsStopped As Boolean
        Get
            Return (Status And ECashStateStatus.CSSClosed) = ECashStateStatus.CSSClosed
        End Get
    End Property

    ''' <summary>
    ''' The first transaction of the adjustment: the last transaction of the session as it was
    ''' stopped (the one left open for the next sale).
    ''' </summary>
    Public ReadOnly Property FirstAdjustTransaction As Integer
        Get
            Dim folder As String = ""
            Dim name As String = ""
            GGSale.GB.AnalyzePath(GetFileName(), folder, name)
            Dim initName As String = GGSale.GB.ConcatDirectoryFile(GGSale.GB.ConcatDirectoryFile(folder, "Init"), name)
            If File.Exists(initName) Then
                Try
                    Dim database As DAO.Database = New DAO.DBEngine().OpenDatabase(initName)
                    Dim rows As DAO.Recordset = database.OpenRecordset("SELECT Max(TransactionCode) AS Last FROM SOperation")
                    Dim last As Object = rows.Fields("Last").Value
                    database.Close()
                    Return If(last Is Nothing OrElse TypeOf last Is DBNull, 1, CInt(last))
                Catch ex As Exception
                    Engine.Fail("GSCashState", "FirstAdjustTransaction", ex.Message, initName)
                End Try
            End If
            Dim current As DataTable = Engine.Query("GSCashState", "FirstAdjustTransaction", "SELECT Max(TransactionCode) AS Last FROM SOperation")
            If current Is Nothing OrElse current.Rows.Count = 0 OrElse TypeOf current.Rows(0)(0) Is DBNull Then Return 1
            Return CInt(current.Rows(0)(0))
        End Get
    End Property

    ''' <summary>Reads the session row of the open session database.</summary>
    Friend Function Read() As Boolean
        Dim rows As DataTable = Engine.Query("GSCashState", "Read", "SELECT * FROM SCashState")
        If rows Is Nothing Then Return False
        If rows.Rows.Count = 0 Then Return Engine.Fail("GSCashState", "Read", "The database holds no cash session")
        Read(rows.Rows(0))
        Return True
    End Function

    Friend Sub Read(ByVal Row As DataRow)
        CompanyCode.SQLToVB(Row("CompanyCode"))
        InternalRef.SQLToVB(Row("InternalRef"))
        UserCode.SQLToVB(Row("UserCode"))
        CashDeskCode.SQLToVB(Row("CashDeskCode"))
        CashDeskModelCode.SQLToVB(Row("CashDeskModelCode"))
        AccountingDate.SQLToVB(Row("AccountingDate"))
        CreationDate.SQLToVB(Row("CreationDate"))
        PositionNumber = CShort(ToInteger(Row("PositionNumber")))
        Status = CType(ToInteger(Row("Status")), ECashStateStatus)
        NumFirstTicket = ToInteger(Row("NumFirstTicket"))
        NumLastTicket = ToInteger(Row("NumLastTicket"))
    End Sub

    Friend Shared Function ToInteger(ByVal Field As Object) As Integer
        Dim value As Object = GBConvert.FieldValue(Field)
        Return If(value Is Nothing, 0, CInt(value))
    End Function

    Private Function Values() As Object()
        Return {CompanyCode.Value, InternalRef.Value, UserCode.Value, CashDeskCode.Value, CashDeskModelCode.Value, AccountingDate.Value, CreationDate.Value, CInt(PositionNumber), CInt(Status), NumFirstTicket, NumLastTicket}
    End Function

    Private Const InsertSql As String = "INSERT INTO SCashState (CompanyCode, InternalRef, UserCode, CashDeskCode, CashDeskModelCode, AccountingDate, CreationDate, PositionNumber, Status, NumFirstTicket, NumLastTicket) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10)"

    ''' <summary>Writes the session's row in its database and in the shared one.</summary>
    Friend Function AddNew(ByVal GCommit As Boolean) As Boolean
        Return Engine.Write(GCommit, Function() Engine.Execute("GSCashState", "AddNew", InsertSql, Values()) AndAlso WriteShared())
    End Function

    Private Function WriteShared() As Boolean
        Engine.ExecuteShared("DELETE FROM SCashState WHERE CompanyCode = @p0 AND InternalRef = @p1", CompanyCode.Value, InternalRef.Value)
        Engine.ExecuteShared(InsertSql, Values())
        Return True
    End Function

    ''' <summary>Writes the session's values back; ShowError shows why it can't.</summary>
    Public Function Update(ByVal GCommit As Boolean, Optional ByVal ShowError As Boolean = False) As Boolean
        Dim ok As Boolean = Engine.Write(GCommit, Function() Engine.Execute("GSCashState", "Update", "UPDATE SCashState SET UserCode = @p2, CashDeskCode = @p3, CashDeskModelCode = @p4, AccountingDate = @p5, CreationDate = @p6, PositionNumber = @p7, Status = @p8, NumFirstTicket = @p9, NumLastTicket = @p10 WHERE CompanyCode = @p0 AND InternalRef = @p1", Values()) AndAlso WriteShared())
        If Not ok AndAlso ShowError Then MsgBox(Engine.Error.ToString(), MsgBoxStyle.Exclamation)
        Return ok
    End Function

    ' ---- Operations of a transaction ----

    ''' <summary>
    ''' The first operation of a transaction, in order; with OnlyOperations the line that starts the
    ''' transaction is skipped. FindNextSOperationFromTransaction gives the next ones.
    ''' </summary>
    Public Function FindFirstSOperationFromTransaction(ByVal TransactionCode As Integer, Optional ByVal OnlyOperations As Boolean = False, Optional ByRef SOperation As GSOperation = Nothing) As Boolean
        Dim sql As String = "SELECT * FROM SOperation WHERE CompanyCode = @p0 AND SCashState_InternalRef = @p1 AND TransactionCode = @p2"
        If OnlyOperations Then sql &= " AND OperationType <> " & CInt(EOperation.EOPStar)
        Engine.StartCursor(GGSale.ECursor.Transaction, Engine.Query("GSCashState", "FindFirstSOperationFromTransaction", sql & " ORDER BY InternalRef", CompanyCode.Value, InternalRef.Value, TransactionCode))
        Return FindNextSOperationFromTransaction(SOperation)
    End Function

    Public Function FindNextSOperationFromTransaction(ByRef SOperation As GSOperation) As Boolean
        Return Engine.NextOfCursor(GGSale.ECursor.Transaction, SOperation)
    End Function

    ''' <summary>The first payment (or change) of a transaction; FindNextPaymentOperationFromTransaction gives the next ones.</summary>
    Public Function FindFirstPaymentOperationFromTransaction(ByVal TransactionCode As Integer, ByRef SOperation As GSOperation) As Boolean
        Return FindPayments(TransactionCode, "ASC", SOperation)
    End Function

    ''' <summary>The last payment (or change) of a transaction; FindNextPaymentOperationFromTransaction gives the ones before.</summary>
    Public Function FindLastPaymentOperationFromTransaction(ByVal TransactionCode As Integer, ByRef SOperation As GSOperation) As Boolean
        Return FindPayments(TransactionCode, "DESC", SOperation)
    End Function

    Private Function FindPayments(ByVal TransactionCode As Integer, ByVal Order As String, ByRef SOperation As GSOperation) As Boolean
        Engine.StartCursor(GGSale.ECursor.Payment, Engine.Query("GSCashState", "FindPayments", "SELECT * FROM SOperation WHERE CompanyCode = @p0 AND SCashState_InternalRef = @p1 AND TransactionCode = @p2 AND OperationType IN (@p3, @p4) ORDER BY InternalRef " & Order, CompanyCode.Value, InternalRef.Value, TransactionCode, CInt(EOperation.EOPPayment), CInt(EOperation.EOPChange)))
        Return FindNextPaymentOperationFromTransaction(SOperation)
    End Function

    Public Function FindNextPaymentOperationFromTransaction(ByRef SOperation As GSOperation) As Boolean
        Return Engine.NextOfCursor(GGSale.ECursor.Payment, SOperation)
    End Function

    ''' <summary>
    ''' The lines that start the transactions of the session, by transaction number and by amount
    ''' (Nothing for either leaves it out): SearchResult gives their InternalRef in order.
    ''' </summary>
    Public Function FindFirstTransaction(ByVal TransactionCode As GBDouble, ByVal Amount As GBDouble, ByRef SearchResult As DAO.Recordset, ByRef SearchNbr As Integer) As Boolean
        Dim sql As String = "SELECT InternalRef FROM SOperation WHERE CompanyCode = @p0 AND SCashState_InternalRef = @p1 AND OperationType = @p2"
        Dim values As New List(Of Object) From {CompanyCode.Value, InternalRef.Value, CInt(EOperation.EOPStar)}
        If TransactionCode IsNot Nothing Then
            sql &= " AND TransactionCode = @p" & values.Count
            values.Add(CInt(TransactionCode.Value))
        End If
        If Amount IsNot Nothing Then
            sql &= " AND ABS(Amount - @p" & values.Count & ") < 0.005"
            values.Add(Amount.Value)
        End If
        Return Engine.RecordsetOfOperations(Engine.Query("GSCashState", "FindFirstTransaction", sql, values.ToArray()), SearchResult, SearchNbr)
    End Function
End Class

''' <summary>Cash sessions, numbered from 1 and keyed by their InternalRef.</summary>
Public Class GCollectionGSCashState
    Inherits GGenericCollection(Of GSCashState)
End Class
