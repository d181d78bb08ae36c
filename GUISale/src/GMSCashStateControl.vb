''' <summary>
''' Keeps a control copy of the current cash state. Before each insert or update, the identity,
''' dates, ticket range and status are taken from the shared GSL.SCashState object. They are written
''' to the SCashStateControl table and then mirrored to a per-state text file under the Supervision
''' folder. TurnOver is the one stored value left as the caller set it. Lookups read back one row by
''' company and internal reference, and a separate query derives the next first ticket number from
''' the highest last ticket stored for a user, desk and model.
''' </summary>
Friend Class GMSCashStateControl

    Public Function AddNewSCashStateControl(ByVal SCashStateControl As GSCashStateControl, ByVal GCommit As Boolean) As Boolean

        Dim sSQL As String

        Dim MyResult As Boolean

        MyResult = True

        ' The record's identity, dates, counters and status are overwritten from the shared cash
        ' state first, so the caller's values in those fields are discarded, while TurnOver is
        ' kept.
        CopySCashStateToSCashStateControl(SCashStateControl)

        sSQL = "Insert Into SCashStateControl (CompanyCode,InternalRef,UserCode,CashDeskCode,"
        sSQL = sSQL & "CashDeskModelCode,CreationDate,PositionNumber,AccountingDate,NumFirstTicket,"
        sSQL = sSQL & "NumLastTicket,Status,TurnOver)"
        sSQL = sSQL & " Values (" & SCashStateControl.CompanyCode.VBtoSQL
        sSQL = sSQL & "," & SCashStateControl.InternalRef.VBtoSQL
        sSQL = sSQL & "," & SCashStateControl.UserCode.VBtoSQL
        sSQL = sSQL & "," & SCashStateControl.CashDeskCode.VBtoSQL
        sSQL = sSQL & "," & SCashStateControl.CashDeskModelCode.VBtoSQL
        ' Dates are formatted with the database's BaseType so the literal matches that engine.
        ' CreationDate is written with its time, while AccountingDate is written as a date only.
        sSQL = sSQL & "," & SCashStateControl.CreationDate.DateTimeVBtoSQL(GGlobal.MDB.BaseType)
        sSQL = sSQL & "," & CStr(SCashStateControl.PositionNumber)
        sSQL = sSQL & "," & SCashStateControl.AccountingDate.DateVBtoSQL(GGlobal.MDB.BaseType)
        sSQL = sSQL & "," & CStr(SCashStateControl.NumFirstTicket)
        sSQL = sSQL & "," & CStr(SCashStateControl.NumLastTicket)
        sSQL = sSQL & "," & CStr(SCashStateControl.Status)
        sSQL = sSQL & "," & SCashStateControl.TurnOver.VBtoSQL
        sSQL = sSQL & ")"

        If GCommit Then
            MyResult = GGlobal.MDB.BeginTransaction()
        End If
        If MyResult Then
            MyResult = GGlobal.MDB.ExecuteQuery(sSQL)
        End If
        If GCommit Then
            GGlobal.MDB.EndTransaction(MyResult)
        End If

        ' The supervision file is written after the transaction has ended, whether or not the
        ' database write succeeded.
        supervFilesManager(SCashStateControl)

        If Not MyResult Then
            GDataGDGlobal_definst.GD.Error.Class = "GSCashStateControl"
            GDataGDGlobal_definst.GD.Error.Method = "AddNewSCashStateControl"
            GDataGDGlobal_definst.GD.Error.Info = (SCashStateControl.InternalRef.Value & " " & SCashStateControl.CompanyCode.Value)
        End If

        AddNewSCashStateControl = MyResult

    End Function

    ''' <summary>
    ''' Fills the control record from GSL.SCashState. TurnOver is not among the copied fields, so it
    ''' must already be set on the record passed in.
    ''' </summary>
    Private Sub CopySCashStateToSCashStateControl(ByRef SCashStateControl As GSCashStateControl)

        SCashStateControl.CompanyCode.Value = GSaleGSLGlobal_definst.GSL.SCashState.CompanyCode.Value
        SCashStateControl.InternalRef.Value = GSaleGSLGlobal_definst.GSL.SCashState.InternalRef.Value
        SCashStateControl.UserCode.Value = GSaleGSLGlobal_definst.GSL.SCashState.UserCode.Value
        SCashStateControl.CashDeskCode.Value = GSaleGSLGlobal_definst.GSL.SCashState.CashDeskCode.Value
        SCashStateControl.CashDeskModelCode.Value = GSaleGSLGlobal_definst.GSL.SCashState.CashDeskModelCode.Value
        SCashStateControl.PositionNumber = GSaleGSLGlobal_definst.GSL.SCashState.PositionNumber
        SCashStateControl.AccountingDate.Value = GSaleGSLGlobal_definst.GSL.SCashState.AccountingDate.Value
        SCashStateControl.CreationDate.Value = GSaleGSLGlobal_definst.GSL.SCashState.CreationDate.Value
        SCashStateControl.NumFirstTicket = GSaleGSLGlobal_definst.GSL.SCashState.NumFirstTicket
        SCashStateControl.NumLastTicket = GSaleGSLGlobal_definst.GSL.SCashState.NumLastTicket
        SCashStateControl.Status = GSaleGSLGlobal_definst.GSL.SCashState.Status

    End Sub

    Public Function FindSCashStateControlFromInternalRef(ByVal CompanyCode As GBasic.GBString,
                                                         ByVal InternalRef As GBasic.GBString,
                                                         ByRef SCashStateControl As GSCashStateControl) As Boolean
        Dim SSQL As String
        Dim MyResult As Boolean
        Dim MySet As DAO.Recordset = Nothing
        Dim MyCount As Integer
        MyResult = True

        SSQL = "SELECT CompanyCode,InternalRef,UserCode,CashDeskCode,CashDeskModelCode,"
        SSQL = SSQL & "PositionNumber,CreationDate,AccountingDate,NumFirstTicket,NumLastTicket,Status,TurnOver"
        SSQL = SSQL & " FROM SCashStateControl "
        SSQL = SSQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        SSQL = SSQL & " AND InternalRef" & InternalRef.VBtoSQLEgal

        MyResult = GGlobal.MDB.ExecuteQueryWithResult(SSQL, MySet, MyCount)

        If MyResult Then
            ' Exactly one row must match; a missing or duplicated reference returns False without
            ' touching SCashStateControl.
            If MyCount <> 1 Then
                MyResult = False
            Else
                InitSCashStateControl(MySet, SCashStateControl)
            End If
        End If

        If Not (MySet Is Nothing) Then MySet.Close()
        FindSCashStateControlFromInternalRef = MyResult

    End Function

    ''' <summary>
    ''' Derives the first ticket number of a new cash state from the highest last ticket already
    ''' recorded for this company, user, desk and model.
    ''' </summary>
    Public Function FindNumFirstTicket(ByVal CompanyCode As GBasic.GBString,
                                       ByVal UserCode As GBasic.GBString,
                                       ByVal CashDeskModelCode As GBasic.GBString,
                                       ByVal CashDeskCode As GBasic.GBString,
                                       ByRef NumFirstTicket As Integer) As Boolean
        Dim SSQL As String
        Dim MyResult As Boolean
        Dim MySet As DAO.Recordset = Nothing
        Dim MyCount As Integer
        MyResult = True

        ' MAX yields one row even when nothing matches, holding NULL, so the NULL test below, not
        ' MyCount, tells whether any history exists.
        SSQL = "SELECT MAX(NumLastTicket) AS MaxNumLastTicket"
        SSQL = SSQL & " FROM SCashStateControl "
        SSQL = SSQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        SSQL = SSQL & " AND UserCode" & UserCode.VBtoSQLEgal
        SSQL = SSQL & " AND CashDeskCode" & CashDeskCode.VBtoSQLEgal
        SSQL = SSQL & " AND CashDeskModelCode" & CashDeskModelCode.VBtoSQLEgal

        MyResult = GGlobal.MDB.ExecuteQueryWithResult(SSQL, MySet, MyCount)

        If MyResult Then
            ' With no earlier rows, the number defaults to 1 but the function returns False; a
            ' failed query also returns False and leaves NumFirstTicket unchanged. For example, a
            ' stored maximum of 57 gives NumFirstTicket 58 and True.
            If IsDBNull(MySet.Fields("MaxNumLastTicket").Value) Then
                NumFirstTicket = 1
                MyResult = False
            Else
                NumFirstTicket = CInt(MySet.Fields("MaxNumLastTicket").Value + 1)
            End If
        End If

        If Not (MySet Is Nothing) Then MySet.Close()
        FindNumFirstTicket = MyResult

    End Function

    ''' <summary>
    ''' Unlike the cash-desk reader, no column is tested for NULL here; every field is converted
    ''' directly, and Status is cast back to ECashStateStatus.
    ''' </summary>
    Private Sub InitSCashStateControl(ByVal MyResult As DAO.Recordset, ByRef SCashStateControl As GSCashStateControl)

        SCashStateControl.CompanyCode.SQLToVB(MyResult.Fields("CompanyCode").Value)
        SCashStateControl.InternalRef.SQLToVB(MyResult.Fields("InternalRef").Value)

        SCashStateControl.UserCode.SQLToVB(MyResult.Fields("UserCode").Value)
        SCashStateControl.CashDeskCode.SQLToVB(MyResult.Fields("CashDeskCode").Value)
        SCashStateControl.CashDeskModelCode.SQLToVB(MyResult.Fields("CashDeskModelCode").Value)
        SCashStateControl.PositionNumber = CInt(MyResult.Fields("PositionNumber").Value)
        SCashStateControl.AccountingDate.Value = CDate(MyResult.Fields("AccountingDate").Value)
        SCashStateControl.CreationDate.Value = CDate(MyResult.Fields("CreationDate").Value)
        SCashStateControl.NumFirstTicket = CInt(MyResult.Fields("NumFirstTicket").Value)
        SCashStateControl.NumLastTicket = CInt(MyResult.Fields("NumLastTicket").Value)
        SCashStateControl.TurnOver.Value = CDbl(MyResult.Fields("TurnOver").Value)
        SCashStateControl.Status = CType(MyResult.Fields("Status").Value, GSale.GDeclaration.ECashStateStatus)

    End Sub

    Public Function UpdateSCashStateControl(ByVal SCashStateControl As GSCashStateControl, ByVal GCommit As Boolean) As Boolean

        Dim sSQL As String

        Dim MyResult As Boolean

        MyResult = True

        ' As in the insert, the shared state overwrites the record first. CreationDate is copied
        ' but is absent from the SET list, so the stored creation time stays as first inserted.
        CopySCashStateToSCashStateControl(SCashStateControl)

        sSQL = "UPDATE SCashStateControl SET UserCode=" & SCashStateControl.UserCode.VBtoSQL
        sSQL = sSQL & ", CashDeskCode=" & SCashStateControl.CashDeskCode.VBtoSQL
        sSQL = sSQL & ", CashDeskModelCode=" & SCashStateControl.CashDeskModelCode.VBtoSQL
        sSQL = sSQL & ", PositionNumber=" & CStr(SCashStateControl.PositionNumber)
        sSQL = sSQL & ", AccountingDate=" & SCashStateControl.AccountingDate.DateVBtoSQL(GGlobal.MDB.BaseType)
        sSQL = sSQL & ", NumFirstTicket=" & CStr(SCashStateControl.NumFirstTicket)
        sSQL = sSQL & ", NumLastTicket=" & CStr(SCashStateControl.NumLastTicket)
        sSQL = sSQL & ", Status=" & CStr(SCashStateControl.Status)
        sSQL = sSQL & ", TurnOver=" & SCashStateControl.TurnOver.VBtoSQL

        ' The key columns also come from the shared state, so the row updated is always the one
        ' for the current cash state.
        sSQL = sSQL & " WHERE CompanyCode" & SCashStateControl.CompanyCode.VBtoSQLEgal
        sSQL = sSQL & " AND InternalRef" & SCashStateControl.InternalRef.VBtoSQLEgal

        If GCommit Then
            MyResult = GGlobal.MDB.BeginTransaction()
        End If
        If MyResult Then
            MyResult = GGlobal.MDB.ExecuteQuery(sSQL)
        End If
        If GCommit Then
            GGlobal.MDB.EndTransaction(MyResult)
        End If

        ' The values just sent to the database are mirrored to the supervision file on each call,
        ' successful or not.
        supervFilesManager(SCashStateControl)

        If Not MyResult Then
            GDataGDGlobal_definst.GD.Error.Class = "GMSOperation"
            GDataGDGlobal_definst.GD.Error.Method = "UpdateSCashStateControl"
            GDataGDGlobal_definst.GD.Error.Info = (SCashStateControl.InternalRef.Value)
        End If

        UpdateSCashStateControl = MyResult

    End Function

    ''' <summary>
    ''' Writes the control record to a file named after its internal reference, with a General
    ''' section of state values and a Trans section. In the Trans section, Sender and Receiver are
    ''' both the cash desk code. The same file is rewritten on every insert and update of that cash
    ''' state.
    ''' </summary>
    Private Sub supervFilesManager(ByRef p_SCashStateControl As GSCashStateControl)
        Dim w_FilePath As String
        Dim w_FileName As String
        Dim w_FullFileName As String
        Dim w_Config As New GBasic.GConfig
        Dim w_Res As Boolean

        w_Res = True
        w_FilePath = GBasicGBGlobal_definst.GB.GPath & "\Supervision\"

        ' The Supervision folder is created if needed; if that fails, no file is written and the
        ' error is displayed.
        w_Res = GBasicGBGlobal_definst.GB.MakePath(w_FilePath, True)
        If w_Res Then
            w_FileName = p_SCashStateControl.InternalRef.Value & ".txt"
            w_FullFileName = w_FilePath & "\" & w_FileName
            w_Config.Init(w_FullFileName)

            ' w_Res accumulates with And, which in Visual Basic evaluates both operands, so every
            ' key is still written after an earlier write fails, and any single failure makes the
            ' result False.
            w_Res = w_Config.WriteString("General", "User", p_SCashStateControl.UserCode.Value)
            w_Res = w_Res And w_Config.WriteString("General", "CashDesk", p_SCashStateControl.CashDeskCode.Value)
            w_Res = w_Res And w_Config.WriteString("General", "CashDeskModel", p_SCashStateControl.CashDeskModelCode.Value)
            w_Res = w_Res And w_Config.WriteString("General", "PositionNumber", CStr(p_SCashStateControl.PositionNumber))
            w_Res = w_Res And w_Config.WriteDate("General", "CreationDate", p_SCashStateControl.CreationDate.Value)
            w_Res = w_Res And w_Config.WriteDate("General", "AccountingDate", p_SCashStateControl.AccountingDate.Value)
            w_Res = w_Res And w_Config.WriteString("General", "Status", CStr(p_SCashStateControl.Status))
            w_Res = w_Res And w_Config.WriteDouble("General", "Turnover", p_SCashStateControl.TurnOver.Value)
            w_Res = w_Res And w_Config.WriteString("Trans", "Sender", p_SCashStateControl.CashDeskCode.Value)
            w_Res = w_Res And w_Config.WriteString("Trans", "Receiver", p_SCashStateControl.CashDeskCode.Value)

        End If

        If Not w_Res Then
            ' The error shown is GB.Error, not GD.Error, and it does not change the Boolean
            ' returned by the calling insert or update.
            GUI.GErrorMessage.Display(GBasicGBGlobal_definst.GB.Error, True, "", "", Nothing)
        End If

    End Sub

End Class
