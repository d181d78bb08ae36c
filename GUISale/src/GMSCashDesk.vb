''' <summary>
''' Persists the counters and paper stock for cash desks through SQL built as strings and run on
''' GGlobal.MDB. It stores one row per company and desk holding the ticket and invoice numbers, a
''' last-used number per company and paper code, and paper operations tied to a cash-state
''' reference. Each write method builds its statement and, when GCommit is True, wraps it in its own
''' transaction. On failure it fills GD.Error with class, method and key values and returns False.
''' Find methods succeed only when exactly one row matches, and then copy that row into the ByRef
''' record.
''' </summary>
Friend Class GMSCashDesk

    Public Function AddNewSCashDesk(ByVal SCashDesk As GSCashdesk, ByVal GCommit As Boolean) As Boolean
        Dim sSQL As String
        Dim MyResult As Boolean

        MyResult = True

        ' A new desk record starts its ticket counter at 1, overwriting whatever the caller set,
        ' while NumInvoice is written exactly as given.
        SCashDesk.NumTicket = 1

        sSQL = "INSERT INTO SCashDesk (CompanyCode,CashDeskCode,NumTicket,NumInvoice)"
        ' VBtoSQL renders each code as a SQL literal, while the numeric counters go in through
        ' CStr, so a counter of 0 is stored as the number 0.
        sSQL = sSQL & " VALUES (" & SCashDesk.CompanyCode.VBtoSQL
        sSQL = sSQL & "," & SCashDesk.CashDeskCode.VBtoSQL
        sSQL = sSQL & "," & CStr(SCashDesk.NumTicket)
        sSQL = sSQL & "," & CStr(SCashDesk.NumInvoice)
        sSQL = sSQL & ")"

        ' With GCommit True the statement runs in a transaction opened here; with False no
        ' transaction is opened, so the statement runs under whatever the caller has open. A
        ' failed BeginTransaction skips the query, and EndTransaction is handed the final outcome
        ' so it can finish the transaction to match.
        If GCommit Then
            MyResult = GGlobal.MDB.BeginTransaction()
        End If
        If MyResult Then
            MyResult = GGlobal.MDB.ExecuteQuery(sSQL)
        End If
        If GCommit Then
            GGlobal.MDB.EndTransaction(MyResult)
        End If

        ' Failure details are placed in the shared GD.Error object instead of being raised, so the
        ' caller reads them after a False return.
        If Not MyResult Then
            GDataGDGlobal_definst.GD.Error.Class = "GSCashDesk"
            GDataGDGlobal_definst.GD.Error.Method = "AddNewSCashDesk"
            GDataGDGlobal_definst.GD.Error.Info = (SCashDesk.CompanyCode.Value & " " & SCashDesk.CashDeskCode.Value)
        End If

        AddNewSCashDesk = MyResult

    End Function

    Public Function UpdateSCashDesk(ByVal SCashDesk As GSCashdesk, ByVal GCommit As Boolean) As Boolean
        Dim sSQL As String
        Dim MyResult As Boolean

        MyResult = True

        ' Only the two counters are rewritten, and the row is located by company and desk code,
        ' which never change here. No row count is checked, so success depends only on what
        ' ExecuteQuery returns.
        sSQL = "UPDATE SCashDesk SET"
        sSQL = sSQL & " NumTicket=" & CStr(SCashDesk.NumTicket)
        sSQL = sSQL & ", NumInvoice=" & CStr(SCashDesk.NumInvoice)
        ' VBtoSQLEgal is appended directly after the column name, so it supplies the comparison
        ' operator as well as the literal.
        sSQL = sSQL & " WHERE CompanyCode" & SCashDesk.CompanyCode.VBtoSQLEgal
        sSQL = sSQL & " AND CashDeskCode" & SCashDesk.CashDeskCode.VBtoSQLEgal

        If GCommit Then
            MyResult = GGlobal.MDB.BeginTransaction()
        End If
        If MyResult Then
            MyResult = GGlobal.MDB.ExecuteQuery(sSQL)
        End If
        If GCommit Then
            GGlobal.MDB.EndTransaction(MyResult)
        End If

        If Not MyResult Then
            GDataGDGlobal_definst.GD.Error.Class = "GMSCashDesk"
            GDataGDGlobal_definst.GD.Error.Method = "UpdateSCashDesk"
            GDataGDGlobal_definst.GD.Error.Info = (SCashDesk.CompanyCode.Value & " " & SCashDesk.CashDeskCode.Value)
        End If

        UpdateSCashDesk = MyResult

    End Function

    ''' <summary>
    ''' Looks up one desk's counters by company and desk code, filling SCashDesk only on success.
    ''' </summary>
    Public Function FindSCashDesk(ByVal CompanyCode As GBasic.GBString,
                                  ByVal CashDeskCode As GBasic.GBString,
                                  ByRef SCashDesk As GSCashdesk) As Boolean
        Dim SSQL As String
        Dim MyResult As Boolean
        Dim MySet As DAO.Recordset = Nothing
        Dim MyCount As Integer
        MyResult = True

        SSQL = "SELECT CompanyCode,CashDeskCode,NumTicket,NumInvoice"
        SSQL = SSQL & " FROM SCashDesk"
        SSQL = SSQL & " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
        SSQL = SSQL & " AND CashDeskCode" & CashDeskCode.VBtoSQLEgal

        MyResult = GGlobal.MDB.ExecuteQueryWithResult(SSQL, MySet, MyCount)

        If MyResult Then
            ' Zero rows and duplicate rows both give False and leave SCashDesk as it was. For
            ' example, two rows with the same company and desk code make the lookup fail instead
            ' of picking one.
            If MyCount <> 1 Then
                MyResult = False
            Else
                InitSCashDesk(MySet, SCashDesk)
            End If
        End If

        ' The recordset is closed on each path where one was returned, including the not-found and
        ' duplicate cases.
        If Not (MySet Is Nothing) Then MySet.Close()
        FindSCashDesk = MyResult

    End Function

    ''' <summary>
    ''' Copies the matched recordset row into SCashDesk, and is called by FindSCashDesk only after
    ''' it has confirmed exactly one row.
    ''' </summary>
    Private Sub InitSCashDesk(ByVal MyResult As DAO.Recordset, ByRef SCashDesk As GSCashdesk)

        SCashDesk.CompanyCode.SQLToVB(MyResult.Fields("CompanyCode").Value)
        SCashDesk.CashDeskCode.SQLToVB(MyResult.Fields("CashDeskCode").Value)

        ' NumTicket is converted without a check, whereas a NULL NumInvoice is skipped and leaves
        ' the record's previous invoice number in place.
        SCashDesk.NumTicket = CType(MyResult.Fields("NumTicket").Value, Integer)
        If Not IsDBNull(MyResult.Fields("NumInvoice").Value) Then SCashDesk.NumInvoice = CType(MyResult.Fields("NumInvoice").Value, Integer)

    End Sub

    ' PAPER

    Public Function AddNewSLastPaperNumber(ByVal SLastPaperNumber As GSLastPaperNumber, ByVal GCommit As Boolean) As Boolean
        Dim sSQL As String
        Dim MyResult As Boolean

        MyResult = True

        ' Stores a last-used number for a company and paper code. Number is written as given,
        ' unlike the cash-desk insert, which forces its counter to 1.
        sSQL = "Insert Into SLastPaperNumber (PaperCompanyCode,PaperCode,LNumber)"
        sSQL = sSQL & " Values (" & SLastPaperNumber.PaperCompanyCode.VBtoSQL
        sSQL = sSQL & "," & SLastPaperNumber.PaperCode.VBtoSQL
        sSQL = sSQL & "," & CStr(SLastPaperNumber.Number)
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

        If Not MyResult Then
            GDataGDGlobal_definst.GD.Error.Class = "GMSCashDesk"
            GDataGDGlobal_definst.GD.Error.Method = "AddNewSLastPaperNumber"
            GDataGDGlobal_definst.GD.Error.Info = (SLastPaperNumber.PaperCompanyCode.Value & " " & SLastPaperNumber.PaperCode.Value)
        End If

        AddNewSLastPaperNumber = MyResult

    End Function

    Public Function UpdateSLastPaperNumber(ByVal SLastPaperNumber As GSLastPaperNumber, ByVal GCommit As Boolean) As Boolean
        Dim sSQL As String
        Dim MyResult As Boolean

        MyResult = True

        ' Only LNumber is rewritten, and the row is found by company and paper code.
        sSQL = "UPDATE SLastPaperNumber SET LNumber =" & CStr(SLastPaperNumber.Number)
        sSQL = sSQL & " WHERE PaperCompanyCode" & SLastPaperNumber.PaperCompanyCode.VBtoSQLEgal
        sSQL = sSQL & " AND PaperCode" & SLastPaperNumber.PaperCode.VBtoSQLEgal

        If GCommit Then
            MyResult = GGlobal.MDB.BeginTransaction()
        End If
        If MyResult Then
            MyResult = GGlobal.MDB.ExecuteQuery(sSQL)
        End If
        If GCommit Then
            GGlobal.MDB.EndTransaction(MyResult)
        End If

        If Not MyResult Then
            GDataGDGlobal_definst.GD.Error.Class = "GMSCashDesk"
            GDataGDGlobal_definst.GD.Error.Method = "UpdateSLastPaperNumber"
            GDataGDGlobal_definst.GD.Error.Info = (SLastPaperNumber.PaperCompanyCode.Value & " " & SLastPaperNumber.PaperCode.Value)
        End If

        UpdateSLastPaperNumber = MyResult

    End Function

    ''' <summary>
    ''' Reads the last-used number for one company and paper code into SLastPaperNumber.
    ''' </summary>
    Public Function FindSLastPaperNumber(ByVal CompanyCode As GBasic.GBString,
                                         ByVal PaperCode As GBasic.GBString,
                                         ByRef SLastPaperNumber As GSLastPaperNumber) As Boolean
        Dim SSQL As String
        Dim MyResult As Boolean
        Dim MySet As DAO.Recordset = Nothing
        Dim MyCount As Integer
        MyResult = True

        SSQL = "SELECT PaperCompanyCode,PaperCode,LNumber"
        SSQL = SSQL & " FROM SLastPaperNumber "
        SSQL = SSQL & " WHERE PaperCompanyCode" & CompanyCode.VBtoSQLEgal
        SSQL = SSQL & " AND PaperCode" & PaperCode.VBtoSQLEgal

        MyResult = GGlobal.MDB.ExecuteQueryWithResult(SSQL, MySet, MyCount)

        If MyResult Then
            ' This follows the same exactly-one-row rule as FindSCashDesk. Here the three fields
            ' are copied inline with CStr and CType instead of through a helper.
            If MyCount <> 1 Then
                MyResult = False
            Else
                With SLastPaperNumber
                    .PaperCompanyCode.Value = CStr(MySet.Fields("PaperCompanyCode").Value)
                    .PaperCode.Value = CStr(MySet.Fields("PaperCode").Value)
                    .Number = CType(MySet.Fields("LNumber").Value, Integer)
                End With
            End If
        End If

        If Not (MySet Is Nothing) Then MySet.Close()
        FindSLastPaperNumber = MyResult

    End Function

    ' PAPER OPERATION

    Public Function AddNewSPaperOperation(ByVal SPaperOperation As GSPaperOperation, ByVal GCommit As Boolean) As Boolean
        Dim sSQL As String
        Dim MyResult As Boolean

        MyResult = True

        ' Each new operation takes a fresh reference from GB.InternalRef before the insert,
        ' replacing any value on the record. UpdateSPaperOperation later uses that reference to
        ' locate the row.
        SPaperOperation.InternalRef.Value = GBasicGBGlobal_definst.GB.InternalRef

        ' SCashStateInternalRef ties the operation to a cash-state record, and
        ' DeleteAllSPaperOperation removes operations by that value.
        sSQL = "Insert Into SPaperOperation (PaperCompanyCode,PaperCode,InternalRef,StartNum,EndNum,Quantity,SCashStateInternalRef)"
        sSQL = sSQL & " Values (" & SPaperOperation.PaperCompanyCode.VBtoSQL
        sSQL = sSQL & "," & SPaperOperation.PaperCode.VBtoSQL
        sSQL = sSQL & "," & SPaperOperation.InternalRef.VBtoSQL
        sSQL = sSQL & "," & CStr(SPaperOperation.StartNum)
        sSQL = sSQL & "," & CStr(SPaperOperation.EndNum)
        sSQL = sSQL & "," & CStr(SPaperOperation.Quantity)
        sSQL = sSQL & "," & SPaperOperation.SCashStateInternalRef.VBtoSQL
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

        If Not MyResult Then
            GDataGDGlobal_definst.GD.Error.Class = "GMSCashDesk"
            GDataGDGlobal_definst.GD.Error.Method = "AddNewSPaperOperation"
            GDataGDGlobal_definst.GD.Error.Info = (SPaperOperation.PaperCompanyCode.Value & " " & SPaperOperation.PaperCode.Value)
        End If

        AddNewSPaperOperation = MyResult

    End Function

    Public Function DeleteAllSPaperOperation(ByVal CompanyCode As GBasic.GBString, ByVal SCashStateInternalRef As GBasic.GBString, ByVal GCommit As Boolean) As Boolean
        Dim sSQL As String
        Dim MyResult As Boolean

        MyResult = True

        ' Removes every operation of the company linked to one cash-state reference, across all
        ' paper codes. Whether zero matching rows counts as success is left to ExecuteQuery.
        sSQL = "DELETE FROM SPaperOperation"
        sSQL = sSQL & " WHERE PaperCompanyCode" & CompanyCode.VBtoSQLEgal
        sSQL = sSQL & " AND SCashStateInternalRef" & SCashStateInternalRef.VBtoSQLEgal

        If GCommit Then
            MyResult = GGlobal.MDB.BeginTransaction()
        End If
        If MyResult Then
            MyResult = GGlobal.MDB.ExecuteQuery(sSQL)
        End If
        If GCommit Then
            GGlobal.MDB.EndTransaction(MyResult)
        End If

        If Not MyResult Then
            GDataGDGlobal_definst.GD.Error.Class = "GMSCashDesk"
            GDataGDGlobal_definst.GD.Error.Method = "DeleteAllSPaperOperation"
            ' Only the company code is logged, because this call is not tied to a single paper
            ' code.
            GDataGDGlobal_definst.GD.Error.Info = (CompanyCode.Value)
        End If

        DeleteAllSPaperOperation = MyResult

    End Function

    Public Function UpdateSPaperOperation(ByVal SPaperOperation As GSPaperOperation, ByVal GCommit As Boolean) As Boolean
        Dim sSQL As String
        Dim MyResult As Boolean

        MyResult = True

        ' Only the start number, end number and quantity change. The row is identified by company,
        ' paper code, its own internal reference and its cash-state reference together.
        sSQL = "UPDATE SPaperOperation SET StartNum =" & CStr(SPaperOperation.StartNum)
        sSQL = sSQL & " ,EndNum=" & CStr(SPaperOperation.EndNum)
        sSQL = sSQL & " ,Quantity=" & CStr(SPaperOperation.Quantity)

        sSQL = sSQL & " WHERE PaperCompanyCode" & SPaperOperation.PaperCompanyCode.VBtoSQLEgal
        sSQL = sSQL & " AND PaperCode" & SPaperOperation.PaperCode.VBtoSQLEgal
        sSQL = sSQL & " AND InternalRef=" & SPaperOperation.InternalRef.VBtoSQL
        sSQL = sSQL & " AND SCashStateInternalRef=" & SPaperOperation.SCashStateInternalRef.VBtoSQL

        If GCommit Then
            MyResult = GGlobal.MDB.BeginTransaction()
        End If
        If MyResult Then
            MyResult = GGlobal.MDB.ExecuteQuery(sSQL)
        End If
        If GCommit Then
            GGlobal.MDB.EndTransaction(MyResult)
        End If

        If Not MyResult Then
            GDataGDGlobal_definst.GD.Error.Class = "GMSCashDesk"
            GDataGDGlobal_definst.GD.Error.Method = "UpdateSPaperOperation"
            GDataGDGlobal_definst.GD.Error.Info = (SPaperOperation.PaperCompanyCode.Value & " " & SPaperOperation.PaperCode.Value)
        End If

        UpdateSPaperOperation = MyResult

    End Function

End Class
