Imports GBasic
Imports GDevice

''' <summary>
''' A printing format (table PrintingFormat): the layout of a ticket or a document, one text per
''' line (table PrintingFormatLine, in the order of Num). A line names the values to print between
''' braces, by the names of the engine's *ToEdit values without "ToEdit": {Ticket}, {Price},
''' {StartValidityDate}, {NumControlTicket}... (GGData.EditValue lists them).
''' </summary>
Public Class GPrintingFormat
    Implements IDataRowEntity

    Public ReadOnly CompanyCode As New GBString()
    Public ReadOnly Code As New GBString()

    Friend Sub Load(ByVal Row As DataRow) Implements IDataRowEntity.Load
        CompanyCode.SQLToVB(Row("CompanyCode"))
        Code.SQLToVB(Row("Code"))
    End Sub

    ''' <summary>
    ''' Lays out a request with the values that the sale till set on the engine: its printed lines,
    ''' its control number (NumControlTicketToEdit) and whether it is a specimen, then queues it
    ''' for the print task (GRequest.AddNew). False, with GD.Error set, when the format can't be
    ''' read or the request can't be queued.
    ''' </summary>
    Public Function PrepareToEdit(ByVal Request As GRequest, ByVal IsSpecimen As Boolean) As Boolean
        Dim gd As GGData = GGData.GD
        Dim rows As DataTable = gd.Query("GPrintingFormat", "PrepareToEdit", "SELECT Line FROM PrintingFormatLine WHERE CompanyCode = @p0 AND PrintingFormat_Code = @p1 ORDER BY Num", CompanyCode.Value, Code.Value)
        If rows Is Nothing Then Return False
        Request.Lines.Clear()
        For Each row As DataRow In rows.Rows
            Request.Lines.Add(gd.EditLine(GBString.ConvertFromSQL(row("Line"))))
        Next
        Request.ControlNumber = gd.NumControlTicketToEdit
        Request.IsSpecimen = IsSpecimen
        If Request.AddNew() Then Return True
        gd.Error.InitWithString("Cannot queue the print request", EErrorLevel.EError, "GPrintingFormat", "PrepareToEdit", Request.Code.Value, "", 0, "")
        Return False
    End Function
End Class
