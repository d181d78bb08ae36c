Imports GBasic

''' <summary>
''' A range of papers used by the cash session (table SStock): the tickets StartNum to EndNum of a
''' paper, Quantity papers of which NoPrintedPaperQty were spoiled (NPPQRemark tells why).
''' </summary>
Public Class GSStock
    Public InternalRef As Integer
    Public ReadOnly PaperCompanyCode As New GBString()
    Public ReadOnly PaperCode As New GBString()
    Public StartNum As Integer
    Public EndNum As Integer
    Public Quantity As Integer
    Public NoPrintedPaperQty As Integer
    Public ReadOnly NPPQRemark As New GBString()

    ''' <summary>Stores the range; it takes the next InternalRef of the session.</summary>
    Public Function AddNew(ByVal GCommit As Boolean) As Boolean
        Dim engine As GGSale = GGSale.Engine
        Dim last As DataTable = engine.Query("GSStock", "AddNew", "SELECT MAX(InternalRef) FROM SStock")
        If last Is Nothing Then Return False
        InternalRef = CInt(GBConvert.FieldNumber(last.Rows(0)(0))) + 1
        Return engine.Write(GCommit, Function() engine.Execute("GSStock", "AddNew", "INSERT INTO SStock (InternalRef, PaperCompanyCode, PaperCode, StartNum, EndNum, Quantity, NoPrintedPaperQty, NPPQRemark) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7)", InternalRef, PaperCompanyCode.Value, PaperCode.Value, StartNum, EndNum, Quantity, NoPrintedPaperQty, NPPQRemark.Value))
    End Function
End Class

''' <summary>
''' A range of papers that the cash session received in supply (table SPaperManagement): the
''' tickets StartNum to EndNum, Quantity papers.
''' </summary>
Public Class GSPaperManagement
    Public InternalRef As Integer
    Public ReadOnly PaperCompanyCode As New GBString()
    Public ReadOnly PaperCode As New GBString()
    Public StartNum As Integer
    Public EndNum As Integer
    Public Quantity As Integer

    ''' <summary>Stores the range; it takes the next InternalRef of the session.</summary>
    Public Function AddNew(ByVal GCommit As Boolean) As Boolean
        Dim engine As GGSale = GGSale.Engine
        Dim last As DataTable = engine.Query("GSPaperManagement", "AddNew", "SELECT MAX(InternalRef) FROM SPaperManagement")
        If last Is Nothing Then Return False
        InternalRef = CInt(GBConvert.FieldNumber(last.Rows(0)(0))) + 1
        Return engine.Write(GCommit, Function() engine.Execute("GSPaperManagement", "AddNew", "INSERT INTO SPaperManagement (InternalRef, PaperCompanyCode, PaperCode, StartNum, EndNum, Quantity) VALUES (@p0, @p1, @p2, @p3, @p4, @p5)", InternalRef, PaperCompanyCode.Value, PaperCode.Value, StartNum, EndNum, Quantity))
    End Function
End Class

''' <summary>A keycard taken back and recycled at the till (table SRecycledKeycard).</summary>
Public Class GSRecycledKeycard
    Public ReadOnly CompanyCode As New GBString()
    Public ReadOnly SCashState_InternalRef As New GBString()
    Public ReadOnly SerialNumber As New GBString()
    Public ReadOnly RecycledDate As New GBDate()

    Public Function AddNew(ByVal GCommit As Boolean) As Boolean
        Dim engine As GGSale = GGSale.Engine
        Return engine.Write(GCommit, Function() engine.Execute("GSRecycledKeycard", "AddNew", "INSERT INTO SRecycledKeycard (CompanyCode, SCashState_InternalRef, SerialNumber, RecycledDate) VALUES (@p0, @p1, @p2, @p3)", CompanyCode.Value, SCashState_InternalRef.Value, SerialNumber.Value, If(RecycledDate.DateIsNull, Now, RecycledDate.Value)))
    End Function

    ''' <summary>Clears the values, for the next keycard.</summary>
    Public Sub Raz()
        CompanyCode.Value = ""
        SCashState_InternalRef.Value = ""
        SerialNumber.Value = ""
        RecycledDate.SetDateNull()
    End Sub
End Class
