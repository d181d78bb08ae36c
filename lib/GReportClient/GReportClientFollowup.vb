Imports GBasic

''' <summary>
''' The follow-up of a client: who he is, then the cards handed to him (BadgeHisto), his orders
''' (subreport ORDERS) and his payment orders (subreport PAYMENTORDERS), read from the client
''' server. The layout is G7Path\DesignReport\CClientFollowup.rpt.
''' </summary>
Public Class GReportClientFollowup
    Private m_Client As GGCLient.GClient

    ''' <summary>Finds the client of the report; False, with GRC.Error set, when he is not found.</summary>
    Public Function Make(ByVal ClientCode As GBString) As Boolean
        Dim ggc As GGCLient.GGGCLient = GGReportClient.GGC
        Dim client As New GGCLient.GClient()
        m_Client = Nothing
        If Not ggc.FindClient(ggc.CompanyCode, ClientCode, client) Then
            Call New GRCGlobal().GRC.Error.InitWithString("Client not found", EErrorLevel.EError, "GReportClientFollowup", "Make", ClientCode.Value, "", 0, "")
            Return False
        End If
        m_Client = client
        Return True
    End Function

    ''' <summary>Writes out the follow-up of the client that Make found, to the screen or the printer.</summary>
    Public Sub Edit(ByVal ClientCode As GBString, ByVal Destination As GUI.GReportViewer.DestinationEnum)
        If m_Client Is Nothing OrElse m_Client.Code.Value <> ClientCode.Value Then
            If Not Make(ClientCode) Then Return
        End If
        Dim gb As GGBasic = New GBGlobal().GB
        Dim ggc As GGCLient.GGGCLient = GGReportClient.GGC
        Dim connect As String = "DSN=" & ggc.DSN & ";UID=" & gb.UserName & ";PWD=" & gb.Password
        Dim ofClient = Function(Table As String) "{" & Table & ".CompanyCode} = """ & m_Client.CompanyCode.Value.Replace("""", "") & """ and {" & Table & ".Client_Code} = """ & m_Client.Code.Value.Replace("""", "") & """"
        Dim report As New GUI.GReportDoc()
        With report
            .Destination = Destination
            .WindowState = Windows.Forms.FormWindowState.Maximized
            .ReportFileName = gb.ConcatDirectoryFile(gb.G7Path, "DesignReport\CClientFollowup.rpt")
            .ReportTitle = "Client follow-up " & m_Client.Code.Value
            .WindowTitle = .ReportTitle
            .Connect = connect
            .FFormulas(0) = "FClient='" & gb.VBtoCR(m_Client.Code.Value & " " & m_Client.Name.Value & " " & m_Client.SurName.Value) & "'"
            .FFormulas(1) = "FAddress='" & gb.VBtoCR(String.Join(", ", {m_Client.Address1.Value, m_Client.Address2.Value, m_Client.Address3.Value, (m_Client.PostCode.Value & " " & m_Client.Town.Value).Trim()}.Where(Function(t) t <> ""))) & "'"
            .FFormulas(2) = "FComment='" & gb.VBtoCR(m_Client.Comment.Value) & "'"
            .SelectionFormula = ofClient("BadgeHisto")
            .SubreportToChange = "ORDERS"
            .Connect = connect
            .SelectionFormula = ofClient("ClientOrder")
            .SubreportToChange = "PAYMENTORDERS"
            .Connect = connect
            .SelectionFormula = ofClient("PaymentOrder")
            .SubreportToChange = ""
            .Action = 1
        End With
    End Sub
End Class
