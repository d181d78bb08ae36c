Imports GBasic

''' <summary>
''' An operation of a cash session (table SOperation): the start of a transaction, a ticket line
''' (sale, voucher, cancel, and their link lines), a payment or a change. It is keyed by its
''' company, its session and its InternalRef, a number the sale screen gives in sequence. Its
''' supports, extra information and print errors are kept in the tables SSaleSupport,
''' SSaleMoreInfo, SPaymentMoreInfo and SError, under the same key.
''' </summary>
Public Class GSOperation
    Public ReadOnly CompanyCode As New GBString()
    Public ReadOnly SCashState_InternalRef As New GBString()
    Public InternalRef As Double
    Public Property TransactionCode As Integer
    Public OperationType As EOperation
    Public ReadOnly OperationDate As New GBDate()
    ''' <summary>For a cancel: the desk, model and cashier that sold the cancelled tickets.</summary>
    Public ReadOnly CashDeskCode As New GBString()
    Public ReadOnly CashDeskModelCode As New GBString()
    Public ReadOnly UserCode As New GBString()
    Public ReadOnly TicketCompanyCode As New GBString()
    Public ReadOnly TicketCode As New GBString()
    Public TicketMinUnit As Short
    Public Usage As Short
    Public ReadOnly TicketLabel As New GBString()
    Public ReadOnly ContractCustomerCode As New GBString()
    Public ReadOnly Voucher As New GBString()
    Public ReadOnly PriceGroupCode As New GBString()
    Public Quantity As Short
    ''' <summary>For a link line: its quantity for one unit of the main line.</summary>
    Public LinkQuantity As Short
    Public NumberOfUnit As Short
    ''' <summary>For a link line: the InternalRef of its main line.</summary>
    Public MainInternalRef As Double
    ''' <summary>For a deposit line: the InternalRef of the line whose support asked for it.</summary>
    Public CautionInternalRef As Double
    ''' <summary>The ticket number of the first unit (or, for a deposit, minus its unit).</summary>
    Public NumFirstTicket As Integer
    Public NumControlTicket As Integer
    ''' <summary>-2 never printed, -1 to print, then the number of units printed.</summary>
    Public NumberOfPrinted As Short
    Public NumberOfDuplicate As Short
    Public RealNumberOfPrinted As Short
    Public RealNumberOfDuplicate As Short
    Public ReadOnly Label As New GBString()
    Public ReadOnly Amountlabel As New GBString()
    Public ReadOnly StartValidityDate As New GBDate()
    Public ReadOnly EndValidityDate As New GBDate()
    Public ReadOnly PaymentTypeCode As New GBString()
    Public ReadOnly CurrencyCode As New GBString()
    Public ReadOnly MainCurrencyCode As New GBString()
    Public ReadOnly TicketPrice As New GBDouble()
    Public ReadOnly CurrencyTicketPrice As New GBDouble()
    ''' <summary>The amount in the main currency (positive for a cancel, negative for a change).</summary>
    Public ReadOnly Amount As New GBDouble()
    Public ReadOnly CurrencyAmount As New GBDouble()
    ''' <summary>For a payment: what remains due after it, within the rounding of the currency.</summary>
    Public ReadOnly Difference As New GBDouble()
    Public ReadOnly TaxRate As New GBDouble()
    Public ReadOnly DiscountRate As New GBDouble()
    Public ReadOnly Deposit As New GBBoolean()
    Public ReadOnly ClientCompanyCode As New GBString()
    Public ReadOnly ClientCode As New GBString()
    Public ReadOnly OrderCompanyCode As New GBString()
    Public ReadOnly OrderCode As New GBString()
    ''' <summary>The reference of the operation outside the till (order files).</summary>
    Public ReadOnly ExternalRef As New GBString()
    ''' <summary>True once the stock of the articles sold has been moved.</summary>
    Public ReadOnly IsAlreadyStored As New GBBoolean()

    ''' <summary>The enumerations begun on this operation (link lines, supports, extra information, errors).</summary>
    Friend ReadOnly Cursors As New Dictionary(Of GGSale.ECursor, Queue(Of DataRow))

    Private Shared ReadOnly Property Engine As GGSale
        Get
            Return GGSale.Engine
        End Get
    End Property

    ' ---- The row ----

    ''' <summary>The columns of SOperation, in the order of Values.</summary>
    Friend Shared ReadOnly Columns() As String = {"CompanyCode", "SCashState_InternalRef", "InternalRef", "TransactionCode", "OperationType", "OperationDate",
        "CashDeskCode", "CashDeskModelCode", "UserCode", "TicketCompanyCode", "TicketCode", "TicketMinUnit", "Usage", "TicketLabel",
        "ContractCustomerCode", "Voucher", "PriceGroupCode", "Quantity", "LinkQuantity", "NumberOfUnit", "MainInternalRef", "CautionInternalRef",
        "NumFirstTicket", "NumControlTicket", "NumberOfPrinted", "NumberOfDuplicate", "RealNumberOfPrinted", "RealNumberOfDuplicate",
        "Label", "AmountLabel", "StartValidityDate", "EndValidityDate", "PaymentTypeCode", "CurrencyCode", "MainCurrencyCode",
        "TicketPrice", "CurrencyTicketPrice", "Amount", "CurrencyAmount", "Difference", "TaxRate", "DiscountRate", "Deposit",
        "ClientCompanyCode", "ClientCode", "OrderCompanyCode", "OrderCode", "ExternalRef", "IsAlreadyStored"}

    Private Shared Function DateValue(ByVal Value As GBDate) As Object
        Return If(Value.DateIsNull, CObj(DBNull.Value), Value.Value)
    End Function

    Friend Function Values() As Object()
        Return {CompanyCode.Value, SCashState_InternalRef.Value, InternalRef, TransactionCode, CInt(OperationType), DateValue(OperationDate),
            CashDeskCode.Value, CashDeskModelCode.Value, UserCode.Value, TicketCompanyCode.Value, TicketCode.Value, CInt(TicketMinUnit), CInt(Usage), TicketLabel.Value,
            ContractCustomerCode.Value, Voucher.Value, PriceGroupCode.Value, CInt(Quantity), CInt(LinkQuantity), CInt(NumberOfUnit), MainInternalRef, CautionInternalRef,
            NumFirstTicket, NumControlTicket, CInt(NumberOfPrinted), CInt(NumberOfDuplicate), CInt(RealNumberOfPrinted), CInt(RealNumberOfDuplicate),
            Label.Value, Amountlabel.Value, DateValue(StartValidityDate), DateValue(EndValidityDate), PaymentTypeCode.Value, CurrencyCode.Value, MainCurrencyCode.Value,
            TicketPrice.Value, CurrencyTicketPrice.Value, Amount.Value, CurrencyAmount.Value, Difference.Value, TaxRate.Value, DiscountRate.Value, Deposit.Value,
            ClientCompanyCode.Value, ClientCode.Value, OrderCompanyCode.Value, OrderCode.Value, ExternalRef.Value, IsAlreadyStored.Value}
    End Function

    Friend Sub Read(ByVal Row As DataRow)
        CompanyCode.SQLToVB(Row("CompanyCode"))
        SCashState_InternalRef.SQLToVB(Row("SCashState_InternalRef"))
        InternalRef = GBConvert.FieldNumber(Row("InternalRef"))
        TransactionCode = CInt(GBConvert.FieldNumber(Row("TransactionCode")))
        OperationType = CType(CInt(GBConvert.FieldNumber(Row("OperationType"))), EOperation)
        OperationDate.SQLToVB(Row("OperationDate"))
        CashDeskCode.SQLToVB(Row("CashDeskCode"))
        CashDeskModelCode.SQLToVB(Row("CashDeskModelCode"))
        UserCode.SQLToVB(Row("UserCode"))
        TicketCompanyCode.SQLToVB(Row("TicketCompanyCode"))
        TicketCode.SQLToVB(Row("TicketCode"))
        TicketMinUnit = CShort(GBConvert.FieldNumber(Row("TicketMinUnit")))
        Usage = CShort(GBConvert.FieldNumber(Row("Usage")))
        TicketLabel.SQLToVB(Row("TicketLabel"))
        ContractCustomerCode.SQLToVB(Row("ContractCustomerCode"))
        Voucher.SQLToVB(Row("Voucher"))
        PriceGroupCode.SQLToVB(Row("PriceGroupCode"))
        Quantity = CShort(GBConvert.FieldNumber(Row("Quantity")))
        LinkQuantity = CShort(GBConvert.FieldNumber(Row("LinkQuantity")))
        NumberOfUnit = CShort(GBConvert.FieldNumber(Row("NumberOfUnit")))
        MainInternalRef = GBConvert.FieldNumber(Row("MainInternalRef"))
        CautionInternalRef = GBConvert.FieldNumber(Row("CautionInternalRef"))
        NumFirstTicket = CInt(GBConvert.FieldNumber(Row("NumFirstTicket")))
        NumControlTicket = CInt(GBConvert.FieldNumber(Row("NumControlTicket")))
        NumberOfPrinted = CShort(GBConvert.FieldNumber(Row("NumberOfPrinted")))
        NumberOfDuplicate = CShort(GBConvert.FieldNumber(Row("NumberOfDuplicate")))
        RealNumberOfPrinted = CShort(GBConvert.FieldNumber(Row("RealNumberOfPrinted")))
        RealNumberOfDuplicate = CShort(GBConvert.FieldNumber(Row("RealNumberOfDuplicate")))
        Label.SQLToVB(Row("Label"))
        Amountlabel.SQLToVB(Row("AmountLabel"))
        StartValidityDate.SQLToVB(Row("StartValidityDate"))
        EndValidityDate.SQLToVB(Row("EndValidityDate"))
        PaymentTypeCode.SQLToVB(Row("PaymentTypeCode"))
        CurrencyCode.SQLToVB(Row("CurrencyCode"))
        MainCurrencyCode.SQLToVB(Row("MainCurrencyCode"))
        TicketPrice.SQLToVB(Row("TicketPrice"))
        CurrencyTicketPrice.SQLToVB(Row("CurrencyTicketPrice"))
        Amount.SQLToVB(Row("Amount"))
        CurrencyAmount.SQLToVB(Row("CurrencyAmount"))
        Difference.SQLToVB(Row("Difference"))
        TaxRate.SQLToVB(Row("TaxRate"))
        DiscountRate.SQLToVB(Row("DiscountRate"))
        Deposit.SQLToVB(Row("Deposit"))
        ClientCompanyCode.SQLToVB(Row("ClientCompanyCode"))
        ClientCode.SQLToVB(Row("ClientCode"))
        OrderCompanyCode.SQLToVB(Row("OrderCompanyCode"))
        OrderCode.SQLToVB(Row("OrderCode"))
        ExternalRef.SQLToVB(Row("ExternalRef"))
        IsAlreadyStored.SQLToVB(Row("IsAlreadyStored"))
    End Sub


    Private Shared ReadOnly Property InsertSql As String
        Get
            Return "INSERT INTO SOperation (" & String.Join(", ", Columns) & ") VALUES (" & String.Join(", ", Columns.Select(Function(c, i) "@p" & i)) & ")"
        End Get
    End Property

    Private Const KeySql As String = " WHERE CompanyCode = @p0 AND SCashState_InternalRef = @p1 AND InternalRef = @p2"

    ''' <summary>The operation @p2 with its link lines and deposits.</summary>
    Private Const WithInfosSql As String = "(InternalRef = @p2 OR (InternalRef > @p2 AND (MainInternalRef = @p2 OR CautionInternalRef = @p2)))"

    ''' <summary>The statements that remove the operation and everything kept under its key.</summary>
    Private Shared ReadOnly OwnedTables() As String = {"SSaleSupport", "SSaleMoreInfo", "SPaymentMoreInfo", "SError"}

    Friend Sub InsertShared()
        Engine.ExecuteShared(InsertSql, Values())
    End Sub

    ''' <summary>
    ''' Stores a new operation in the session in use: its company, session and date (now, unless
    ''' set) come from the session.
    ''' </summary>
    Public Function AddNew(ByVal GCommit As Boolean) As Boolean
        CompanyCode.Value = Engine.SCashState.CompanyCode.Value
        SCashState_InternalRef.Value = Engine.SCashState.InternalRef.Value
        If OperationDate.DateIsNull Then OperationDate.Value = Now
        Return Engine.Write(GCommit, Function()
                                         If Not Engine.Execute("GSOperation", "AddNew", InsertSql, Values()) Then Return False
                                         InsertShared()
                                         Return True
                                     End Function)
    End Function

    ''' <summary>Writes the operation's values back.</summary>
    Public Function Update(ByVal GCommit As Boolean) As Boolean
        Dim sql As String = "UPDATE SOperation SET " & String.Join(", ", Columns.Skip(3).Select(Function(c, i) c & " = @p" & (i + 3))) & KeySql
        Return Engine.Write(GCommit, Function()
                                         If Not Engine.Execute("GSOperation", "Update", sql, Values()) Then Return False
                                         Engine.ExecuteShared(sql, Values())
                                         Return True
                                     End Function)
    End Function

    ''' <summary>Writes the operation's control ticket number back.</summary>
    Public Function UpdateNumControlTicket(ByVal GCommit As Boolean) As Boolean
        Dim sql As String = "UPDATE SOperation SET NumControlTicket = @p3" & KeySql
        Return Engine.Write(GCommit, Function()
                                         If Not Engine.Execute("GSOperation", "UpdateNumControlTicket", sql, CompanyCode.Value, SCashState_InternalRef.Value, InternalRef, NumControlTicket) Then Return False
                                         Engine.ExecuteShared(sql, CompanyCode.Value, SCashState_InternalRef.Value, InternalRef, NumControlTicket)
                                         Return True
                                     End Function)
    End Function

    ''' <summary>Removes operations of the session and everything kept under their keys; Count gets how many. With NumberOn the operations after them take the freed references.</summary>
    Private Function DeleteOperations(ByVal Where As String, ByRef NbOperation As Short, ByRef NbSupport As Short, ByVal GCommit As Boolean, ByVal NumberOn As Boolean, ByVal ParamArray Values() As Object) As Boolean
        Dim refs As DataTable = Engine.Query("GSOperation", "Delete", "SELECT InternalRef FROM SOperation WHERE CompanyCode = @p0 AND SCashState_InternalRef = @p1 AND " & Where, Values)
        If refs Is Nothing Then Return False
        Dim operations As Short = 0
        Dim supports As Short = 0
        Dim ok As Boolean = Engine.Write(GCommit, Function()
                                                      For Each row As DataRow In refs.Rows
                                                          Dim key() As Object = {SCashState_InternalRef.Value, GBConvert.FieldNumber(row(0))}
                                                          Dim operationKey() As Object = {CompanyCode.Value, SCashState_InternalRef.Value, GBConvert.FieldNumber(row(0))}
                                                          Dim found As DataTable = Engine.Query("GSOperation", "Delete", "SELECT COUNT(*) FROM SSaleSupport" & OwnedKeySql, key)
                                                          If found Is Nothing Then Return False
                                                          supports += CShort(GBConvert.FieldNumber(found.Rows(0)(0)))
                                                          For Each table As String In OwnedTables
                                                              If Not Engine.Execute("GSOperation", "Delete", "DELETE FROM " & table & OwnedKeySql, key) Then Return False
                                                          Next
                                                          If Not Engine.Execute("GSOperation", "Delete", "DELETE FROM SOperation" & KeySql, operationKey) Then Return False
                                                          Engine.ExecuteShared("DELETE FROM SSaleMoreInfo" & OwnedKeySql, key)
                                                          Engine.ExecuteShared("DELETE FROM SOperation" & KeySql, operationKey)
                                                          operations += 1S
                                                      Next
                                                      Return Not NumberOn OrElse NumberOnLaterOperations()
                                                  End Function)
        If ok Then
            NbOperation = operations
            NbSupport = supports
        End If
        Return ok
    End Function

    ''' <summary>
    ''' Removes the operation with its link lines and deposits, and their supports, extra
    ''' information and errors. NbOperation and NbSupport get how many operations and supports went.
    ''' </summary>
    Public Function DeleteWithInfos(ByRef NbOperation As Short, ByRef NbSupport As Short, ByVal GCommit As Boolean) As Boolean
        Return DeleteOperations(WithInfosSql, NbOperation, NbSupport, GCommit, False, CompanyCode.Value, SCashState_InternalRef.Value, InternalRef)
    End Function

    ''' <summary>
    ''' Removes the operation with its link lines and deposits (as DeleteWithInfos) and numbers the
    ''' operations entered after it, with what is kept under their keys, on from the lines before
    ''' it, so that the session's references run on with no gap.
    ''' </summary>
    Public Function DeleteWithRepeat(ByRef NbOperation As Short, ByRef NbSupport As Short, ByVal GCommit As Boolean) As Boolean
        Return DeleteOperations(WithInfosSql, NbOperation, NbSupport, GCommit, True, CompanyCode.Value, SCashState_InternalRef.Value, InternalRef)
    End Function

    ''' <summary>Once the operation is removed, gives the operations of the session after it the next references from its own.</summary>
    Private Function NumberOnLaterOperations() As Boolean
        Dim later As DataTable = Engine.Query("GSOperation", "DeleteWithRepeat", "SELECT InternalRef FROM SOperation WHERE CompanyCode = @p0 AND SCashState_InternalRef = @p1 AND InternalRef > @p2 ORDER BY InternalRef", CompanyCode.Value, SCashState_InternalRef.Value, InternalRef)
        If later Is Nothing Then Return False
        Dim NewRef As Double = InternalRef
        For Each row As DataRow In later.Rows
            Dim Refs() As Object = {CompanyCode.Value, SCashState_InternalRef.Value, GBConvert.FieldNumber(row(0)), NewRef}
            For Each sql As String In {"UPDATE SOperation SET InternalRef = @p3" & KeySql,
                                       "UPDATE SOperation SET MainInternalRef = @p3 WHERE CompanyCode = @p0 AND SCashState_InternalRef = @p1 AND MainInternalRef = @p2",
                                       "UPDATE SOperation SET CautionInternalRef = @p3 WHERE CompanyCode = @p0 AND SCashState_InternalRef = @p1 AND CautionInternalRef = @p2"}
                If Not Engine.Execute("GSOperation", "DeleteWithRepeat", sql, Refs) Then Return False
                Engine.ExecuteShared(sql, Refs)
            Next
            For Each table As String In OwnedTables
                Dim sql As String = "UPDATE " & table & " SET SOperation_InternalRef = @p2 WHERE SCashState_InternalRef = @p0 AND SOperation_InternalRef = @p1"
                If Not Engine.Execute("GSOperation", "DeleteWithRepeat", sql, SCashState_InternalRef.Value, Refs(2), NewRef) Then Return False
                If table = "SSaleMoreInfo" Then Engine.ExecuteShared(sql, SCashState_InternalRef.Value, Refs(2), NewRef)
            Next
            NewRef += 1
        Next
        Return True
    End Function

    ' ---- Link lines and deposits ----

    ''' <summary>
    ''' The first link line of the operation (a main line), in order; with WithCaution its deposit
    ''' lines come too. FindNextSOperationLinkTicket gives the next ones.
    ''' </summary>
    Public Function FindFirstSOperationLinkTicket(ByRef SOperation As GSOperation, Optional ByVal WithCaution As Boolean = False) As Boolean
        Dim sql As String = "SELECT * FROM SOperation WHERE CompanyCode = @p0 AND SCashState_InternalRef = @p1 AND MainInternalRef = @p2 AND InternalRef <> @p2"
        If Not WithCaution Then sql &= " AND CautionInternalRef = 0"
        Engine.StartCursor(GGSale.ECursor.LinkTicket, Engine.Query("GSOperation", "FindFirstSOperationLinkTicket", sql & " ORDER BY InternalRef", CompanyCode.Value, SCashState_InternalRef.Value, InternalRef), Cursors)
        Return FindNextSOperationLinkTicket(SOperation)
    End Function

    Public Function FindNextSOperationLinkTicket(ByRef SOperation As GSOperation) As Boolean
        Return Engine.NextOfCursor(GGSale.ECursor.LinkTicket, SOperation, Cursors)
    End Function

    ''' <summary>The first deposit line asked for by the operation's supports; FindNextSOperationLinkCaution gives the next ones.</summary>
    Public Function FindFirstSOperationLinkCaution(ByRef SOperation As GSOperation) As Boolean
        Engine.StartCursor(GGSale.ECursor.LinkCaution, Engine.Query("GSOperation", "FindFirstSOperationLinkCaution", "SELECT * FROM SOperation WHERE CompanyCode = @p0 AND SCashState_InternalRef = @p1 AND CautionInternalRef = @p2 AND InternalRef <> @p2 ORDER BY InternalRef", CompanyCode.Value, SCashState_InternalRef.Value, InternalRef), Cursors)
        Return FindNextSOperationLinkCaution(SOperation)
    End Function

    Public Function FindNextSOperationLinkCaution(ByRef SOperation As GSOperation) As Boolean
        Return Engine.NextOfCursor(GGSale.ECursor.LinkCaution, SOperation, Cursors)
    End Function

    ' ---- Supports ----

    ''' <summary>The key of the rows kept under the operation, in the order of OwnedKeySql.</summary>
    Friend Function Key() As Object()
        Return {SCashState_InternalRef.Value, InternalRef}
    End Function

    Private Const OwnedKeySql As String = " WHERE SCashState_InternalRef = @p0 AND SOperation_InternalRef = @p1"

    ''' <summary>Stores a support of the operation (the printer and support of its units from NumOrder on).</summary>
    Public Function AddNewSSaleSupport(ByVal SSaleSupport As GSSaleSupport, ByVal GCommit As Boolean) As Boolean
        SSaleSupport.SetOwner(Me)
        Return Engine.Write(GCommit, Function() Engine.Execute("GSOperation", "AddNewSSaleSupport", GSSaleSupport.InsertSql, SSaleSupport.Values()))
    End Function

    Public Function UpdateSSaleSupport(ByVal SSaleSupport As GSSaleSupport, ByVal GCommit As Boolean) As Boolean
        SSaleSupport.SetOwner(Me)
        Return Engine.Write(GCommit, Function() Engine.Execute("GSOperation", "UpdateSSaleSupport", GSSaleSupport.UpdateSql, SSaleSupport.Values()))
    End Function

    ''' <summary>The support of the operation's unit NumOrder (from 1).</summary>
    Public Function FindSSaleSupport(ByVal NumOrder As Integer, ByRef SSaleSupport As GSSaleSupport) As Boolean
        Dim rows As DataTable = Engine.Query("GSOperation", "FindSSaleSupport", "SELECT * FROM SSaleSupport" & OwnedKeySql & " AND NumOrder <= @p2 AND NumOrder + MAX(Quantity, 1) > @p2 ORDER BY NumOrder", SCashState_InternalRef.Value, InternalRef, NumOrder)
        If rows Is Nothing OrElse rows.Rows.Count = 0 Then Return False
        If SSaleSupport Is Nothing Then SSaleSupport = New GSSaleSupport()
        SSaleSupport.Read(rows.Rows(0))
        Return True
    End Function

    ''' <summary>The first support of the operation, by unit; FindNextSSaleSupport gives the next ones.</summary>
    Public Function FindFirstSSaleSupport(ByRef SSaleSupport As GSSaleSupport) As Boolean
        Engine.StartCursor(GGSale.ECursor.SaleSupport, Engine.Query("GSOperation", "FindFirstSSaleSupport", "SELECT * FROM SSaleSupport" & OwnedKeySql & " ORDER BY NumOrder", Key()), Cursors)
        Return FindNextSSaleSupport(SSaleSupport)
    End Function

    Public Function FindNextSSaleSupport(ByRef SSaleSupport As GSSaleSupport) As Boolean
        Dim row As DataRow = Engine.NextRow(GGSale.ECursor.SaleSupport, Cursors)
        If row Is Nothing Then Return False
        If SSaleSupport Is Nothing Then SSaleSupport = New GSSaleSupport()
        SSaleSupport.Read(row)
        Return True
    End Function

    ' ---- Extra information of a ticket line ----

    ''' <summary>
    ''' Stores an extra information of the operation's unit NumOrder. While the extra information
    ''' is being edited (GGSale.StartEditingSSaleMoreInfos) an entry removed and stored again keeps
    ''' its InternalRef.
    ''' </summary>
    Public Function AddNewSSaleMoreInfo(ByVal SSaleMoreInfo As GSSaleMoreInfo, Optional ByVal GCommit As Boolean = True) As Boolean
        SSaleMoreInfo.SetOwner(Me)
        If SSaleMoreInfo.CompanyCode.Value = "" Then SSaleMoreInfo.CompanyCode.Value = If(TicketCompanyCode.Value = "", CompanyCode.Value, TicketCompanyCode.Value)
        If SSaleMoreInfo.Quantity = 0 Then SSaleMoreInfo.Quantity = 1
        Dim reused As Double = Engine.TakeEditedMoreInfoRef(SSaleMoreInfo)
        If reused <> 0 Then
            SSaleMoreInfo.InternalRef = reused
        Else
            Dim last As DataTable = Engine.Query("GSOperation", "AddNewSSaleMoreInfo", "SELECT MAX(InternalRef) FROM SSaleMoreInfo" & OwnedKeySql, Key())
            If last Is Nothing Then Return False
            SSaleMoreInfo.InternalRef = GBConvert.FieldNumber(last.Rows(0)(0)) + 1
        End If
        Return Engine.Write(GCommit, Function()
                                         If Not Engine.Execute("GSOperation", "AddNewSSaleMoreInfo", GSSaleMoreInfo.InsertSql, SSaleMoreInfo.Values()) Then Return False
                                         SSaleMoreInfo.InsertShared()
                                         Return True
                                     End Function)
    End Function

    Public Function UpdateSSaleMoreInfo(ByVal SSaleMoreInfo As GSSaleMoreInfo, Optional ByVal GCommit As Boolean = True) As Boolean
        SSaleMoreInfo.SetOwner(Me)
        Return Engine.Write(GCommit, Function()
                                         If Not Engine.Execute("GSOperation", "UpdateSSaleMoreInfo", GSSaleMoreInfo.UpdateSql, SSaleMoreInfo.Values()) Then Return False
                                         Engine.ExecuteShared(GSSaleMoreInfo.UpdateSql, SSaleMoreInfo.Values())
                                         Return True
                                     End Function)
    End Function

    Public Function DeleteSSaleMoreInfo(ByVal SSaleMoreInfo As GSSaleMoreInfo, Optional ByVal GCommit As Boolean = True) As Boolean
        SSaleMoreInfo.SetOwner(Me)
        Dim key() As Object = {SCashState_InternalRef.Value, InternalRef, SSaleMoreInfo.InternalRef}
        Dim sql As String = "DELETE FROM SSaleMoreInfo" & OwnedKeySql & " AND InternalRef = @p2"
        If Not Engine.Write(GCommit, Function()
                                         If Not Engine.Execute("GSOperation", "DeleteSSaleMoreInfo", sql, key) Then Return False
                                         Engine.ExecuteShared(sql, key)
                                         Return True
                                     End Function) Then Return False
        Engine.KeepEditedMoreInfoRef(SSaleMoreInfo)
        Return True
    End Function

    ''' <summary>The extra information Code of the operation's unit NumOrder.</summary>
    Public Function FindSSaleMoreInfo(ByVal Code As GBString, ByVal NumOrder As GBInteger, ByRef SSaleMoreInfo As GSSaleMoreInfo) As Boolean
        Return FindSSaleMoreInfo(Code.Value, NumOrder.Value, SSaleMoreInfo)
    End Function

    Public Function FindSSaleMoreInfo(ByVal Code As String, ByVal NumOrder As Integer, ByRef SSaleMoreInfo As GSSaleMoreInfo) As Boolean
        Dim rows As DataTable = QueryMoreInfos(Code, NumOrder)
        If rows Is Nothing OrElse rows.Rows.Count = 0 Then Return False
        If SSaleMoreInfo Is Nothing Then SSaleMoreInfo = New GSSaleMoreInfo()
        SSaleMoreInfo.Read(rows.Rows(0))
        Return True
    End Function

    ''' <summary>The extra information of the operation, of one code and one unit when given (Nothing, 0: all).</summary>
    Private Function QueryMoreInfos(ByVal Code As String, ByVal NumOrder As Integer) As DataTable
        Dim sql As String = "SELECT * FROM SSaleMoreInfo" & OwnedKeySql
        Dim values As New List(Of Object)(Key())
        If Code IsNot Nothing AndAlso Code <> "" Then
            sql &= " AND Code = @p" & values.Count
            values.Add(Code)
        End If
        If NumOrder > 0 Then
            sql &= " AND NumOrder <= @p" & values.Count & " AND NumOrder + MAX(Quantity, 1) > @p" & values.Count
            values.Add(NumOrder)
        End If
        Return Engine.Query("GSOperation", "FindSSaleMoreInfo", sql & " ORDER BY NumOrder, InternalRef", values.ToArray())
    End Function

    ''' <summary>
    ''' The first extra information of the operation (of one code, of one unit, when given); with
    ''' PerUnit an entry that covers several units is given as the entry of the unit asked.
    ''' FindNextSSaleMoreInfo gives the next ones.
    ''' </summary>
    Public Function FindFirstSSaleMoreInfo(ByRef SSaleMoreInfo As GSSaleMoreInfo, Optional ByVal PerUnit As Boolean = False, Optional ByVal Code As GBString = Nothing, Optional ByVal NumOrder As Short = 0) As Boolean
        Engine.StartCursor(GGSale.ECursor.SaleMoreInfo, QueryMoreInfos(If(Code Is Nothing, Nothing, Code.Value), NumOrder), Cursors)
        m_MoreInfoUnit = If(PerUnit, NumOrder, 0S)
        Return FindNextSSaleMoreInfo(SSaleMoreInfo, PerUnit)
    End Function

    Private m_MoreInfoUnit As Short

    Public Function FindNextSSaleMoreInfo(ByRef SSaleMoreInfo As GSSaleMoreInfo, Optional ByVal PerUnit As Boolean = False) As Boolean
        Dim row As DataRow = Engine.NextRow(GGSale.ECursor.SaleMoreInfo, Cursors)
        If row Is Nothing Then Return False
        If SSaleMoreInfo Is Nothing Then SSaleMoreInfo = New GSSaleMoreInfo()
        SSaleMoreInfo.Read(row)
        If PerUnit AndAlso m_MoreInfoUnit > 0 Then
            SSaleMoreInfo.NumOrder = m_MoreInfoUnit
            SSaleMoreInfo.Quantity = 1
        End If
        Return True
    End Function

    ''' <summary>All the extra information that FindFirstSSaleMoreInfo would give, in a list.</summary>
    Public Function FindAllSSaleMoreInfos(ByRef SSaleMoreInfos As List(Of GSSaleMoreInfo), Optional ByVal PerUnit As Boolean = False, Optional ByVal Code As GBString = Nothing, Optional ByVal NumOrder As Short = 0) As Boolean
        Dim rows As DataTable = QueryMoreInfos(If(Code Is Nothing, Nothing, Code.Value), NumOrder)
        If rows Is Nothing Then Return False
        If SSaleMoreInfos Is Nothing Then SSaleMoreInfos = New List(Of GSSaleMoreInfo)
        For Each row As DataRow In rows.Rows
            Dim info As New GSSaleMoreInfo()
            info.Read(row)
            If PerUnit AndAlso NumOrder > 0 Then
                info.NumOrder = NumOrder
                info.Quantity = 1
            End If
            SSaleMoreInfos.Add(info)
        Next
        Return True
    End Function

    ''' <summary>
    ''' The card number (CTNUM), access-control permission (UPID) and order item (OITID) stored for
    ''' the operation's unit NumOrder; False when the permission is not there.
    ''' </summary>
    Public Function FindPermissionIdInDB(ByVal NumOrder As Integer, ByRef SerialNumber As String, ByRef PermissionId As String, ByRef OrderItemId As String) As Boolean
        Dim info As GSSaleMoreInfo = Nothing
        SerialNumber = If(FindSSaleMoreInfo("CTNUM", NumOrder, info), info.Info.Value, "")
        OrderItemId = If(FindSSaleMoreInfo("OITID", NumOrder, info), info.Info.Value, "")
        If Not FindSSaleMoreInfo("UPID", NumOrder, info) Then Return Engine.Fail("GSOperation", "FindPermissionIdInDB", "No permission stored for the ticket", CStr(NumOrder))
        PermissionId = info.Info.Value
        Return True
    End Function

    ' ---- Extra information of a payment ----

    Public Function AddNewSPaymentMoreInfo(ByVal SPaymentMoreInfo As GSPaymentMoreInfo, Optional ByVal GCommit As Boolean = True) As Boolean
        SPaymentMoreInfo.SetOwner(Me)
        If SPaymentMoreInfo.CompanyCode.Value = "" Then SPaymentMoreInfo.CompanyCode.Value = If(TicketCompanyCode.Value = "", CompanyCode.Value, TicketCompanyCode.Value)
        Dim last As DataTable = Engine.Query("GSOperation", "AddNewSPaymentMoreInfo", "SELECT MAX(InternalRef) FROM SPaymentMoreInfo" & OwnedKeySql, Key())
        If last Is Nothing Then Return False
        SPaymentMoreInfo.InternalRef = GBConvert.FieldNumber(last.Rows(0)(0)) + 1
        Return Engine.Write(GCommit, Function() Engine.Execute("GSOperation", "AddNewSPaymentMoreInfo", GSPaymentMoreInfo.InsertSql, SPaymentMoreInfo.Values()))
    End Function

    Public Function DeleteSPaymentMoreInfo(ByVal SPaymentMoreInfo As GSPaymentMoreInfo, Optional ByVal GCommit As Boolean = True) As Boolean
        Return Engine.Write(GCommit, Function() Engine.Execute("GSOperation", "DeleteSPaymentMoreInfo", "DELETE FROM SPaymentMoreInfo" & OwnedKeySql & " AND InternalRef = @p2", SCashState_InternalRef.Value, InternalRef, SPaymentMoreInfo.InternalRef))
    End Function

    ''' <summary>The first extra information of the payment (of one code when given); FindNextSPaymentMoreInfo gives the next ones.</summary>
    Public Function FindFirstSPaymentMoreInfo(ByRef SPaymentMoreInfo As GSPaymentMoreInfo, Optional ByVal Code As GBString = Nothing) As Boolean
        Dim sql As String = "SELECT * FROM SPaymentMoreInfo" & OwnedKeySql
        Dim values As New List(Of Object)(Key())
        If Code IsNot Nothing AndAlso Code.Value <> "" Then
            sql &= " AND Code = @p2"
            values.Add(Code.Value)
        End If
        Engine.StartCursor(GGSale.ECursor.PaymentMoreInfo, Engine.Query("GSOperation", "FindFirstSPaymentMoreInfo", sql & " ORDER BY InternalRef", values.ToArray()), Cursors)
        Return FindNextSPaymentMoreInfo(SPaymentMoreInfo)
    End Function

    Public Function FindNextSPaymentMoreInfo(ByRef SPaymentMoreInfo As GSPaymentMoreInfo) As Boolean
        Dim row As DataRow = Engine.NextRow(GGSale.ECursor.PaymentMoreInfo, Cursors)
        If row Is Nothing Then Return False
        If SPaymentMoreInfo Is Nothing Then SPaymentMoreInfo = New GSPaymentMoreInfo()
        SPaymentMoreInfo.Read(row)
        Return True
    End Function

    ' ---- Print errors ----

    ''' <summary>Stores a print error of the operation.</summary>
    Public Function AddNewSError(ByVal SError As GSError, ByVal GCommit As Boolean) As Boolean
        SError.SetOwner(Me)
        Return Engine.Write(GCommit, Function() Engine.Execute("GSOperation", "AddNewSError", GSError.InsertSql, SError.Values()))
    End Function

    ''' <summary>The first print error of the operation; FindNextSError gives the next ones.</summary>
    Public Function FindFirstSError(ByRef SError As GSError) As Boolean
        Engine.StartCursor(GGSale.ECursor.Error, Engine.Query("GSOperation", "FindFirstSError", "SELECT * FROM SError" & OwnedKeySql & " ORDER BY ErrorInternalRef", Key()), Cursors)
        Return FindNextSError(SError)
    End Function

    Public Function FindNextSError(ByRef SError As GSError) As Boolean
        Dim row As DataRow = Engine.NextRow(GGSale.ECursor.Error, Cursors)
        If row Is Nothing Then Return False
        If SError Is Nothing Then SError = New GSError()
        SError.Read(row)
        Return True
    End Function

    ' ---- Labels ----

    ''' <summary>Adds the numbers of the operation's tickets to its label: " (first)" or " (first-last)".</summary>
    Public Sub SetLabelNumTicket()
        Dim first As Integer = If(New GData.GDGlobal().GD.GDConfig.UseControlTicketNumber.Value, NumControlTicket, NumFirstTicket)
        Dim last As Integer = first + Math.Abs(Quantity) - 1
        Label.Value &= " (" & first & If(last > first, "-" & last, "") & ")"
    End Sub

    ''' <summary>
    ''' Makes the label of the line that starts a transaction: its first line is the time of the
    ''' transaction (its day in adjustment), then the contract customer (with its code when the
    ''' sale is by folder) and the voucher; its second line, when there is a client, is the client's
    ''' name, code, "#" card number and "(order)".
    ''' </summary>
    Public Sub MakeTransactionLabel(ByVal Folder As Boolean, ByVal AdjustmentMode As Boolean, ByVal ContractCustomer As GData.GContractCustomer, ByVal Voucher As GBString, ByVal ClientCode As GBString, ByVal ClientName As GBString, ByVal CardNumber As GBString, ByVal OrderCode As GBString)
        Dim moment As Date = If(OperationDate.DateIsNull, Now, OperationDate.Value)
        Dim text As String = If(AdjustmentMode, moment.ToShortDateString(), moment.ToString("HH:mm"))
        If ContractCustomer IsNot Nothing Then
            text &= " " & ContractCustomer.Name.Value
            If Folder Then text &= " [" & ContractCustomer.Code.Value & "]"
        End If
        If Voucher IsNot Nothing AndAlso Voucher.Value <> "" Then text &= " (" & Voucher.Value & ")"
        If ClientCode IsNot Nothing AndAlso ClientCode.Value <> "" Then
            text &= vbCrLf & If(ClientName Is Nothing, "", ClientName.Value.Replace(" ", "_")) & " " & ClientCode.Value
            If CardNumber IsNot Nothing AndAlso CardNumber.Value <> "" Then text &= " #" & CardNumber.Value
            If OrderCode IsNot Nothing AndAlso OrderCode.Value <> "" Then text &= " (" & OrderCode.Value & ")"
        End If
        Label.Value = text
    End Sub
End Class

''' <summary>Operations, numbered from 1.</summary>
Public Class GCollectionGSOperation
    Inherits GGenericCollection(Of GSOperation)
End Class
