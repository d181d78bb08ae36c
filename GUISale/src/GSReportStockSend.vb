''' <summary>
''' Opens the stock-sent report, either for the cash desk or for one cash state. The bCashDesk flag
''' picks the title from message group 62. It also decides whether a selection formula limits rows
''' to the current cash state's internal reference. Slots 1 to 8 after lIndex carry an edit stamp,
''' the company name and column labels. PAPERLABEL connects to the GD data source, SENDDATE and the
''' main report connect to GUISale, and Action is assigned last.
''' </summary>
Friend Class GSReportStockSend

#Region "Enumeration"
   Private Enum ELabel
      ''' <summary>
      ''' The values are message indexes in group 62. ELHQuantity (3), ELHStartNum (4), ELHEndNum
      ''' (5) and ELHDate (8) also serve as slot offsets and fit between the literal offsets 1, 2, 6
      ''' and 7.
      ''' </summary>
      ELTitleCashDesk = 0
      ELTitleCashState
      ELHPaper
      ELHQuantity
      ELHStartNum
      ELHEndNum
      ELGeneral

      ELEdit

      ELHDate
   End Enum
#End Region

#Region "Declaration methode"
   Public Sub EditReport(ByRef bCashDesk As Boolean)

      Dim ReportFile As String = ""
      ' A failed read shows GB.Error and returns without opening anything.
      If GGlobal.Config.ReadString("Report", "SStockSendOnDesk", "DesignReport\SStockSendOnDesk.rpt", ReportFile, False) = False Then
         GUI.GErrorMessage.Display(UpgradeSupport.GBasicGBGlobal_definst.GB.Error, True, "", "", Nothing)
         Exit Sub
      End If

      Dim Report As GUI.GReportDoc = Nothing
      Dim lIndex As Integer
      lIndex = UpgradeSupport.GReportGRGlobal_definst.GR.RSHeader.Edit(Report)
      With Report
         .Destination = 0
         .WindowState = Windows.Forms.FormWindowState.Maximized
         .ReportFileName = UpgradeSupport.GBasicGBGlobal_definst.GB.G7Path & "\" & ReportFile
         .ReportTitle = GGlobal.MMessage.FindMessage(62, IIf(bCashDesk, ELabel.ELTitleCashDesk, ELabel.ELTitleCashState))
         .WindowTitle = .ReportTitle
         .SectionFormat(0) = ""
         ' The edit label, the current time and the season label form one caption. Now is turned
         ' into text by concatenation, so its format follows the current culture.
         .FFormulas(CShort(lIndex + 1)) = "FRHNow='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(62, ELabel.ELEdit)) & " " & Now & " - " & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(UpgradeSupport.GBasicGBGlobal_definst.GB.ActiveSeasonLabel) & "'"

         .FFormulas(CShort(lIndex + 2)) = "FRHEditComp='" & GGlobal.UI.CompanyLabel.VBtoCR() & " (" & GGlobal.UI.CompanyCode.VBtoCR() & ")'"

         .FFormulas(CShort(lIndex + ELabel.ELHQuantity)) = "FGH1Quantity='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(62, ELabel.ELHQuantity)) & "'"
         .FFormulas(CShort(lIndex + ELabel.ELHStartNum)) = "FGH1StartNum='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(62, ELabel.ELHStartNum)) & "'"
         .FFormulas(CShort(lIndex + ELabel.ELHEndNum)) = "FGH1EndNum='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(62, ELabel.ELHEndNum)) & "'"
         .FFormulas(CShort(lIndex + 6)) = "FRH3Paper='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(62, ELabel.ELHPaper)) & "'"
         .FFormulas(CShort(lIndex + 7)) = "FRFGeneral='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(62, ELabel.ELGeneral)) & "'"

         .FFormulas(CShort(lIndex + ELabel.ELHDate)) = "FGH1Date='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(62, ELabel.ELHDate)) & "'"

         .ParameterFields(0) = "PCompanyCode;" & GGlobal.UI.CompanyCode.Value & ";TRUE"
         .SelectionFormula = ""
         ' For a cash state, rows are filtered on its internal reference. A reference of R1 gives
         ' {SPaperOperation.SCashStateInternalRef} = "R1", with the doubled quotes producing the
         ' literal quotes.
         If bCashDesk = False Then
            .SelectionFormula = "{SPaperOperation.SCashStateInternalRef} = """ & UpgradeSupport.GSaleGSLGlobal_definst.GSL.SCashState.InternalRef.Value & """"
         End If
         .SubreportToChange = "PAPERLABEL"
         .Connect = "DSN=" & UpgradeSupport.GDataGDGlobal_definst.GD.DSN & ";UID=" & UpgradeSupport.GBasicGBGlobal_definst.GB.UserName & ";PWD=" & UpgradeSupport.GBasicGBGlobal_definst.GB.Password
         .SubreportToChange = "SENDDATE"
         .Connect = "DSN=GUISale;UID=" & UpgradeSupport.GBasicGBGlobal_definst.GB.UserName & ";PWD=" & UpgradeSupport.GBasicGBGlobal_definst.GB.Password
         .SubreportToChange = ""
         .Connect = "DSN=GUISale;UID=" & UpgradeSupport.GBasicGBGlobal_definst.GB.UserName & ";PWD=" & UpgradeSupport.GBasicGBGlobal_definst.GB.Password
         .Action = 1
      End With
   End Sub
#End Region

End Class
