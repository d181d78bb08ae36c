Imports GBasic

''' <summary>
''' The header of the sale reports: the companies, cashiers, points of sale, cash desks and
''' positions they are about, and their accounting period. The caller fills the codes and dates,
''' Make reads their names, and Edit starts each report with them, as its first formulas.
''' </summary>
Public Class GRSHeader
    Public ReadOnly CompanyCodes As New GCollectionString()
    Public ReadOnly UserCodes As New GCollectionString()
    Public ReadOnly PositionNumbers As New GCollectionString()
    Public ReadOnly CashDeskCodes As New GCollectionString()
    Public ReadOnly CashDeskModelCodes As New GCollectionString()
    Public ReadOnly AccountingBeginDate As New GBDate()
    Public ReadOnly AccountingEndDate As New GBDate()
    ''' <summary>The company of the connection, whose cashiers, points of sale and cash desks are named.</summary>
    Public ReadOnly ConnectCompanyCode As New GBString()

    ''' <summary>The formulas of the header (name, text), made by Make.</summary>
    Private m_Formulas As List(Of KeyValuePair(Of String, String))

    ''' <summary>Reads the names of the codes and makes the texts of the header.</summary>
    Public Sub Make()
        Dim gd As GData.GGData = New GData.GDGlobal().GD
        Dim company As New GBString(ConnectCompanyCode.Value)
        m_Formulas = New List(Of KeyValuePair(Of String, String)) From {
            Line("FRHCompany", "Company", CompanyCodes, Function(code)
                                                            Dim found As New GData.GCompany()
                                                            Return If(gd.FindCompany(New GBString(code), found), found.Name.Value, "")
                                                        End Function),
            Line("FRHUser", "Cashier", UserCodes, Function(code)
                                                      Dim found As New GData.GCashier()
                                                      Return If(gd.FindCashier(company, New GBString(code), found), (found.Name.Value & " " & found.Surname.Value).Trim(), "")
                                                  End Function),
            Line("FRHCashDeskModel", "Point of sale", CashDeskModelCodes, Function(code)
                                                                              Dim found As New GData.GCashDeskModel()
                                                                              Return If(gd.FindCashDeskModel(company, New GBString(code), found), found.Label.Value, "")
                                                                          End Function),
            Line("FRHCashDesk", "Cash desk", CashDeskCodes, Function(code)
                                                                Dim found As New GData.GCashDesk()
                                                                Return If(gd.FindCashDesk(company, New GBString(code), found), found.Label.Value, "")
                                                            End Function),
            Line("FRHPosition", "Position", PositionNumbers, Function(code) ""),
            New KeyValuePair(Of String, String)("FRHPeriod", "From " & AccountingBeginDate.DateFormatString & " " & AccountingBeginDate.TimeFormatString &
                                                             " to " & AccountingEndDate.DateFormatString & " " & AccountingEndDate.TimeFormatString)}
    End Sub

    ''' <summary>A line of the header: its label, then each code with its name.</summary>
    Private Shared Function Line(ByVal Formula As String, ByVal Label As String, ByVal Codes As GCollectionString, ByVal Name As Func(Of String, String)) As KeyValuePair(Of String, String)
        Dim items As New List(Of String)
        For Each code As String In Codes
            Dim text As String = Name(code)
            items.Add(If(text = "", code, text & " (" & code & ")"))
        Next
        Return New KeyValuePair(Of String, String)(Formula, Label & ": " & String.Join(", ", items))
    End Function

    ''' <summary>
    ''' Starts a report with the header: Report is a new report whose formulas 0 to the number
    ''' returned are those of the header; the report's own formulas follow.
    ''' </summary>
    Public Function Edit(ByRef Report As GUI.GReportDoc) As Integer
        If m_Formulas Is Nothing Then Make()
        Dim gb As GGBasic = GGReport.GB
        Report = New GUI.GReportDoc()
        For i As Integer = 0 To m_Formulas.Count - 1
            Report.FFormulas(i) = m_Formulas(i).Key & "='" & gb.VBtoCR(m_Formulas(i).Value) & "'"
        Next
        Return m_Formulas.Count - 1
    End Function

    ''' <summary>Releases what the header keeps for the reports: the next Edit reads the names again.</summary>
    Public Sub DisposeCR()
        m_Formulas = Nothing
    End Sub
End Class
