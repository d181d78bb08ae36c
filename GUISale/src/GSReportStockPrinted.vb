''' <summary>
''' Opens the printed stock report for the current company. EditReport reads the report file name
''' from the SStockPrintedOnDesk key and fills slots after lIndex with labels from message group 61.
''' It passes the company code as PCompanyCode, then sets slots 0 to 2 and the connections for the
''' PRINTEDQUANTITY and PAPERLABEL subreports. Finally it clears the subreport name, connects to
''' GCashState and assigns Action.
''' </summary>
Friend Class GSReportStockPrinted

#Region "Enumeration"
   Private Enum ELabel
      ''' <summary>
      ''' The values are message indexes in group 61, and ELHNPrQty and ELHRemark are also used as
      ''' slot offsets, so reordering members changes both the text and the slots.
      ''' </summary>
      ELTitle = 0
      ELGeneral
      ELHPaper
      ELHQuantity
      ELHStartNum
      ELHEndNum
      ELHNPrQty
      ELHRemark

      ELEdit

      ELHLowerQty
      ELHGreaterQty
      ELHPrintedQty

   End Enum
#End Region

#Region "Declaration methode"
   Public Sub EditReport()

      Dim ReportFile As String = ""

      ' If the read fails, the GB.Error message is shown and nothing is opened.
      If GGlobal.Config.ReadString("Report", "SStockPrintedOnDesk", "DesignReport\SStockPrintedOnDesk.rpt", ReportFile, False) = False Then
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
         .SectionFormat(0) = ""
         .ReportTitle = GGlobal.MMessage.FindMessage(61, ELabel.ELTitle)
         .WindowTitle = .ReportTitle
         .FFormulas(CShort(lIndex + 1)) = "FGH1Quantity='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(61, ELabel.ELHQuantity)) & "'"
         .FFormulas(CShort(lIndex + 2)) = "FGH1StartNum='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(61, ELabel.ELHStartNum)) & "'"
         .FFormulas(CShort(lIndex + 3)) = "FGH1EndNum='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(61, ELabel.ELHEndNum)) & "'"
         .FFormulas(CShort(lIndex + 4)) = "FRH3Paper='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(61, ELabel.ELHPaper)) & "'"
         .FFormulas(CShort(lIndex + 5)) = "FRFGeneral='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(61, ELabel.ELGeneral)) & "'"
         ' ELHNPrQty is 6 and ELHRemark is 7, so these slots continue the literal offsets 1 to 5.
         ' A member inserted above them would move both slots.
         .FFormulas(CShort(lIndex + ELabel.ELHNPrQty)) = "FGH1NPrQty='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(61, ELabel.ELHNPrQty)) & "'"
         .FFormulas(CShort(lIndex + ELabel.ELHRemark)) = "FGH1Remark='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(61, ELabel.ELHRemark)) & "'"
         '

         .ParameterFields(0) = "PCompanyCode;" & GGlobal.UI.CompanyCode.Value & ";TRUE"
         .SelectionFormula = ""
         .SubreportToChange = "PRINTEDQUANTITY"
         .Connect = "DSN=GCashState;UID=" & UpgradeSupport.GBasicGBGlobal_definst.GB.UserName & ";PWD=" & UpgradeSupport.GBasicGBGlobal_definst.GB.Password & ";"

         ' Slots 0 to 2 are written after PRINTEDQUANTITY is selected and connected, and before
         ' PAPERLABEL is selected; keep them in that position when reordering.
         .FFormulas(0) = "FRHLowerQty='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(61, ELabel.ELHLowerQty)) & "'"
         .FFormulas(1) = "FRHGreaterQty='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(61, ELabel.ELHGreaterQty)) & "'"
         .FFormulas(2) = "FRHPrintedQty='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(61, ELabel.ELHPrintedQty)) & "'"
         .SubreportToChange = "PAPERLABEL"
         .Connect = "DSN=" & UpgradeSupport.GDataGDGlobal_definst.GD.DSN & ";UID=" & UpgradeSupport.GBasicGBGlobal_definst.GB.UserName & ";PWD=" & UpgradeSupport.GBasicGBGlobal_definst.GB.Password & ";"
         ' The name is cleared first so that the final GCashState Connect is not paired with
         ' PAPERLABEL.
         .SubreportToChange = ""
         .Connect = "DSN=GCashState;UID=" & UpgradeSupport.GBasicGBGlobal_definst.GB.UserName & ";PWD=" & UpgradeSupport.GBasicGBGlobal_definst.GB.Password & ";"
         .Action = 1
      End With
   End Sub

#End Region

End Class
