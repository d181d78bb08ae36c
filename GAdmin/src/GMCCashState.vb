' Builds SQL Insert and Update statements for CCashState rows from a GCCashState object and runs
' them on the ControlSale connection MDBCS. Values are turned into SQL literals by the GBasic
' converters. When GCommit is True, each method wraps its one statement in its own transaction.
' When GCommit is False, no transaction is begun or ended here. On failure, both methods record
' their class, method name and the row's InternalRef in the shared GA.Error object and return
' False.
#Region " Class "
Public Class GMCCashState

  'Insert
  Public Function AddNewCCashState(ByVal CCashState As GCCashState, ByVal GCommit As Boolean) As Boolean

    Dim GRes As Boolean
    Dim GRequest As String

    ' GRes starts True so that when GCommit is False the query runs directly.
    GRes = True

    ' The fifteen columns listed here match the fifteen values appended below one for one, so the
    ' two lists must keep the same order.
    GRequest = "Insert Into CCashState (CompanyCode,InternalRef,UserCode,CashDeskCode,"
    GRequest = GRequest + "CashDeskModelCode,CreationDate,PositionNumber,AccountingDate,NumFirstTicket,"
    GRequest = GRequest + "NumLastTicket,Status,TurnOver, IsAjusted, ControlState, Comment)"
    GRequest = GRequest + " Values (" & CCashState.CompanyCode.VBtoSQL
    GRequest = GRequest + "," & CCashState.InternalRef.VBtoSQL
    GRequest = GRequest + "," & CCashState.UserCode.VBtoSQL
    GRequest = GRequest + "," & CCashState.CashDeskCode.VBtoSQL
    GRequest = GRequest + "," & CCashState.CashDeskModelCode.VBtoSQL
    ' CreationDate is written with its time part and AccountingDate as a date only. Both
    ' converters take the connection's BaseType to format the value for that database.
    GRequest = GRequest + "," & GBasic.GBDate.DateTimeVBtoSQL(CCashState.CreationDate, GADMI.ControlSale.MDBCS.BaseType)
    GRequest = GRequest + "," & CCashState.PositionNumber
    GRequest = GRequest + "," & GBasic.GBDate.DateVBtoSQL(CCashState.AccountingDate, GADMI.ControlSale.MDBCS.BaseType)
    GRequest = GRequest + "," & CCashState.NumFirstTicket
    GRequest = GRequest + "," & CCashState.NumLastTicket
    GRequest = GRequest + "," & CCashState.Status
    GRequest = GRequest + "," & New GBasic.GBDouble(CCashState.TurnOver).VBtoSQL
    GRequest = GRequest + "," & GBasic.GBBoolean.VBtoSQL(CCashState.IsAjusted, GADMI.ControlSale.MDBCS.BaseType)
    GRequest = GRequest + "," & CCashState.ControlState
    GRequest = GRequest + "," & GBasic.GBString.VBtoSQL(CCashState.Comment)
    GRequest = GRequest + ")"

    ' If BeginTransaction fails, GRes becomes False, the query is skipped, and EndTransaction
    ' receives False.
    If GCommit Then GRes = GADMI.ControlSale.MDBCS.BeginTransaction()
    If GRes Then GRes = GADMI.ControlSale.MDBCS.ExecuteQuery(GRequest)
    If GCommit Then GADMI.ControlSale.MDBCS.EndTransaction(GRes)

    ' Failure details go to the shared error object for the caller to read after this returns
    ' False.
    If Not GRes Then
      GAccountGAGlobal_definst.GA.Error.Class = "GMCCashState"
      GAccountGAGlobal_definst.GA.Error.Method = "AddNewCCashState"
      GAccountGAGlobal_definst.GA.Error.Info = CCashState.InternalRef.Value
    End If

    AddNewCCashState = GRes

  End Function

  'Update
  Public Function UpdateCCashState(ByVal CCashState As GCCashState, ByVal GCommit As Boolean) As Boolean

    Dim GRes As Boolean
    Dim GRequest As String

    GRes = True

    ' CompanyCode and InternalRef are not in the set list because they pick the row in the Where
    ' clause. CreationDate is also absent, so the stored value from the insert stays unchanged.
    GRequest = "Update CCashState set UserCode=" & CCashState.UserCode.VBtoSQL
    GRequest = GRequest & ", CashDeskCode=" & CCashState.CashDeskCode.VBtoSQL
    GRequest = GRequest & ", CashDeskModelCode=" & CCashState.CashDeskModelCode.VBtoSQL
    GRequest = GRequest & ", PositionNumber=" & CCashState.PositionNumber
    GRequest = GRequest & ", AccountingDate=" & GBasic.GBDate.DateVBtoSQL(CCashState.AccountingDate, GADMI.ControlSale.MDBCS.BaseType)
    GRequest = GRequest & ", NumFirstTicket=" & CCashState.NumFirstTicket
    GRequest = GRequest & ", NumLastTicket=" & CCashState.NumLastTicket
    GRequest = GRequest & ", Status=" & CCashState.Status
    GRequest = GRequest & ", TurnOver=" & New GBasic.GBDouble(CCashState.TurnOver).VBtoSQL
    GRequest = GRequest & ", IsAjusted=" & GBasic.GBBoolean.VBtoSQL(CCashState.IsAjusted, GADMI.ControlSale.MDBCS.BaseType)
    GRequest = GRequest & ", ControlState=" & CCashState.ControlState
    GRequest = GRequest & ", Comment=" & GBasic.GBString.VBtoSQL(CCashState.Comment)
    ' VBtoSQLEgal is appended straight after the column name, so it must supply the comparison
    ' operator as well as the value.
    GRequest = GRequest & " Where CompanyCode" & CCashState.CompanyCode.VBtoSQLEgal
    GRequest = GRequest & " And InternalRef" & CCashState.InternalRef.VBtoSQLEgal

    If GCommit Then GRes = GADMI.ControlSale.MDBCS.BeginTransaction()
    If GRes Then GRes = GADMI.ControlSale.MDBCS.ExecuteQuery(GRequest)
    If GCommit Then GADMI.ControlSale.MDBCS.EndTransaction(GRes)

    If Not GRes Then
      GAccountGAGlobal_definst.GA.Error.Class = "GMCCashState"
      GAccountGAGlobal_definst.GA.Error.Method = "UpdateCCashState"
      GAccountGAGlobal_definst.GA.Error.Info = CCashState.InternalRef.Value
    End If

    UpdateCCashState = GRes

  End Function

End Class
#End Region
