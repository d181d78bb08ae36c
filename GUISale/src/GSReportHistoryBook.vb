''' <summary>
''' Builds and opens the history book report for a range of transactions. EditReport first reads the
''' report file name from configuration. It then gets a report document and a base formula slot from
''' RSHeader.Edit and fills the slots after that base with currency settings and translated labels.
''' Labels come from message group 64, indexed by the private enumeration, and operation names come
''' from group 7. The first and last transaction numbers go in both as captions and as parameters,
''' then the main report and each named subreport are given a data source, and Action is assigned
''' only after everything else.
''' </summary>
Friend Class GSReportHistoryBook

#Region "Enumeration"
'TEnumeration Of label in the desing report
   Private Enum EGSReportHistoryBook
      ''' <summary>
      ''' The values are also message indexes in group 64, so the members must keep this order;
      ''' inserting one would shift every label after it.
      ''' </summary>
      ETitle = 0
      EFHQuantity
      EFHTicket
      EFHDesignation
      EFHUnitPrice
      EFHAmount
      EFHPG
      EFHMoreInfo
      EFHOperationDate
      EFHOperationType
      EFRHFirstTrans
      EFRHLastTrans
      EFPrinterLabel
      EFUserLabel
      EFHEdited
   End Enum
#End Region

#Region "Declarations Of method"
   ''' <summary>
   ''' firstTrans and LastTrans are only read here. Each is used twice, once in a caption formula
   ''' and once as a report parameter, so both always show the same range.
   ''' </summary>
   Public Sub EditReport(ByRef destination As GUI.GReportViewer.DestinationEnum, ByRef firstTrans As Integer, ByRef LastTrans As Integer)

      Dim ReportFile As String = ""

      ' When the Report/SHistoryBook key cannot be read, the error held in GB.Error is shown and
      ' no report document is requested.
      If GGlobal.Config.ReadString("Report", "SHistoryBook", "DesignReport\SHistoryBook.rpt", ReportFile, False) = False Then
         GUI.GErrorMessage.Display(UpgradeSupport.GBasicGBGlobal_definst.GB.Error, True, "", "", Nothing)
         Exit Sub
      End If

      Dim Report As GUI.GReportDoc = Nothing
      Dim lIndex As Integer
      ' Report is Nothing until Edit hands a document back through its ByRef argument. The index
      ' Edit returns is the base for the formula slots below, which run from lIndex + 1 to lIndex
      ' + 27.
      lIndex = UpgradeSupport.GReportGRGlobal_definst.GR.RSHeader.Edit(Report)
      With Report
         .Destination = destination
         .WindowState = Windows.Forms.FormWindowState.Maximized

         .ReportFileName = UpgradeSupport.GBasicGBGlobal_definst.GB.G7Path & "\" & ReportFile
         ' This is the main report's connection; it is set before any SubreportToChange is
         ' assigned.
         .Connect = "DSN=GCashState;UID=" & UpgradeSupport.GBasicGBGlobal_definst.GB.UserName & ";PWD=" & UpgradeSupport.GBasicGBGlobal_definst.GB.Password & ";"
         .SectionFormat(0) = ""
         .ReportTitle = GGlobal.MMessage.FindMessage(64, EGSReportHistoryBook.ETitle)
         .WindowTitle = .ReportTitle

         'global currency option
         Dim lCodeAlpha As String = UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.CodeAlpha.VBtoCR()
         ' With WithBlank set, a space goes between code and amount on the side given by
         ' SymbolFirst. If VBtoCR yields ABC, SymbolFirst true gives "ABC " and false gives "
         ' ABC"; without WithBlank the code stays unpadded.
         If UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.WithBlank.Value Then
            If UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.SymbolFirst.Value Then
               lCodeAlpha = lCodeAlpha & " "
            Else
               lCodeAlpha = " " & lCodeAlpha
            End If
         End If
         ' Each formula has the text form Name='value', so a code of ABC becomes FCodeAlpha='ABC'.
         .FFormulas(CShort(lIndex + 1)) = "FCodeAlpha='" & lCodeAlpha & "'"
         .FFormulas(CShort(lIndex + 2)) = "FFormat='" & UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.CFormat.VBtoCR() & "'"
         'end global currency option

         .FFormulas(CShort(lIndex + 3)) = "FHPG='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(64, EGSReportHistoryBook.EFHPG)) & "'"
         .FFormulas(CShort(lIndex + 4)) = "FHQuantity='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(64, EGSReportHistoryBook.EFHQuantity)) & "'"
         .FFormulas(CShort(lIndex + 5)) = "FHTicket='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(64, EGSReportHistoryBook.EFHTicket)) & "'"
         .FFormulas(CShort(lIndex + 6)) = "FHDesignation='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(64, EGSReportHistoryBook.EFHDesignation)) & "'"
         .FFormulas(CShort(lIndex + 7)) = "FHUnitPrice='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(64, EGSReportHistoryBook.EFHUnitPrice)) & "'"
         .FFormulas(CShort(lIndex + 8)) = "FHAmount='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(64, EGSReportHistoryBook.EFHAmount)) & "'"
         .FFormulas(CShort(lIndex + 9)) = "FHMoreInfo='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(64, EGSReportHistoryBook.EFHMoreInfo)) & "'"
         .FFormulas(CShort(lIndex + 10)) = "FHOperationDate='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(64, EGSReportHistoryBook.EFHOperationDate)) & "'"
         .FFormulas(CShort(lIndex + 11)) = "FHOperation='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(64, EGSReportHistoryBook.EFHOperationType)) & "'"

         '20020116
         .FFormulas(CShort(lIndex + 12)) = "FOSale='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(7, 0)) & "'"
         .FFormulas(CShort(lIndex + 13)) = "FOPayment='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(7, 1)) & "'"
         .FFormulas(CShort(lIndex + 14)) = "FORepayment='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(7, 1)) & "'"
         .FFormulas(CShort(lIndex + 15)) = "FOCancel='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(7, 4)) & "'"
         ' The link-ticket operations get empty text, so the report receives '' for each of the
         ' four *LinkTicket formulas.
         .FFormulas(CShort(lIndex + 16)) = "FOLinkTicket=''"
         .FFormulas(CShort(lIndex + 17)) = "FOVoucher='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(7, 2)) & "'"
         .FFormulas(CShort(lIndex + 18)) = "FOVoucherLinkTicket=''"
         .FFormulas(CShort(lIndex + 19)) = "FOCancelLinkTicket=''"
         .FFormulas(CShort(lIndex + 20)) = "FOVoucherCancel='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(7, 5)) & "'"
         .FFormulas(CShort(lIndex + 21)) = "FOVoucherCancelLinkTicket=''"
         .FFormulas(CShort(lIndex + 22)) = "FOCreditTemposki='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(7, 6)) & "'"
         '20020306
         .FFormulas(CShort(lIndex + 23)) = "FRHFirstTrans='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(64, EGSReportHistoryBook.EFRHFirstTrans)) & " : " & firstTrans & "'"
         ' The label and the number are joined with " : ". If the label converts to Last and
         ' LastTrans is 250, this gives FRHLastTrans='Last : 250'.
         .FFormulas(CShort(lIndex + 24)) = "FRHLastTrans='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(64, EGSReportHistoryBook.EFRHLastTrans)) & " : " & LastTrans & "'"
         .FFormulas(CShort(lIndex + 25)) = "FHEdited='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(64, EGSReportHistoryBook.EFHEdited)) & "'"
         ' The connection state goes in as the text 1 or 0; the CLIENT subreport further down is
         ' reconnected under the same condition.
         .FFormulas(CShort(lIndex + 26)) = String.Format("FGGClientConnected='{0}'", IIf(UpgradeSupport.GGCLientGGCGlobal_definst.GGC.IsConnected, "1", "0"))
         '20020115
         .FFormulas(CShort(lIndex + 27)) = "FSymbolPlace='" & IIf(UpgradeSupport.GDataGDGlobal_definst.GD.MainCurrency.SymbolFirst.Value, "Before", "After") & "'"
         '
         .ParameterFields(0) = "PFirstTrans;" & firstTrans & ";TRUE"
         ' Parameters take the form name;value;TRUE, so LastTrans 250 becomes PLastTrans;250;TRUE.
         .ParameterFields(1) = "PLastTrans;" & LastTrans & ";TRUE"
         .ParameterFields(2) = "PUseNumControl;" & UpgradeSupport.GDataGDGlobal_definst.GD.GDConfig.UseControlTicketNumber.Value & ";TRUE"

         ' Each subreport name is followed at once by its Connect. CUSTOMER uses the GD data
         ' source, while MOREINFO, PAYMENTMI and ERRORS use GCashState.
         .SubreportToChange = "CUSTOMER"
         .Connect = "DSN=" & UpgradeSupport.GDataGDGlobal_definst.GD.DSN & ";UID=" & UpgradeSupport.GBasicGBGlobal_definst.GB.UserName & ";PWD=" & UpgradeSupport.GBasicGBGlobal_definst.GB.Password
         .SubreportToChange = "MOREINFO"
         .Connect = "DSN=GCashState;UID=" & UpgradeSupport.GBasicGBGlobal_definst.GB.UserName & ";PWD=" & UpgradeSupport.GBasicGBGlobal_definst.GB.Password & ";"
         .SubreportToChange = "PAYMENTMI"
         .Connect = "DSN=GCashState;UID=" & UpgradeSupport.GBasicGBGlobal_definst.GB.UserName & ";PWD=" & UpgradeSupport.GBasicGBGlobal_definst.GB.Password & ";"
         .SubreportToChange = "ERRORS"
         .Connect = "DSN=GCashState;UID=" & UpgradeSupport.GBasicGBGlobal_definst.GB.UserName & ";PWD=" & UpgradeSupport.GBasicGBGlobal_definst.GB.Password & ";"

         ' informations about the printer
         'set the lable of the printer

         .FFormulas(0) = "FPrinterLabel='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(64, EGSReportHistoryBook.EFPrinterLabel)) & "'"
         ' Slots 0 and 1 lie below the lIndex-based range and are written while SubreportToChange
         ' still holds ERRORS.
         .FFormulas(1) = "FUserLabel='" & UpgradeSupport.GBasicGBGlobal_definst.GB.VBtoCR(GGlobal.MMessage.FindMessage(64, EGSReportHistoryBook.EFUserLabel)) & "'"

         ' Print the Company
         If UpgradeSupport.GGCLientGGCGlobal_definst.GGC.IsConnected Then
            ' The GGC data source is used for CLIENT only while GGC.IsConnected is true.
            .SubreportToChange = "CLIENT"
            .Connect = "DSN=" & UpgradeSupport.GGCLientGGCGlobal_definst.GGC.DSN & ";UID=" & UpgradeSupport.GBasicGBGlobal_definst.GB.UserName & ";PWD=" & UpgradeSupport.GBasicGBGlobal_definst.GB.Password
         End If

         ' The name is cleared so that no subreport is left selected when Action is assigned.
         .SubreportToChange = ""

         .Action = 1
      End With
   End Sub

#End Region

End Class
