' Drives auto-printing of sale files kept in an AutoPrint folder under the local path, with Wait,
' InProcess and Out subfolders. Run shows the auto-print dialog modally and then resets the sale
' screen. The Find methods walk numbered sections (Sale_Operation1, Sale_Operation2, …,
' MoreInfo_OperationN, Payment_OperationN) of a GConfig file. Each walk keeps a private counter
' that its First call resets and its Next call advances. The Culture loaded by FindFirstSOperation
' is passed to every later operation and more-info read. EndPrint writes printed ticket numbers
' back into a file, copies it to Out and ends its edition.
Option Strict Off
Option Explicit On
Friend Class GSMAutoPrint
    Private mvarAutoPrinting As Boolean

    ''' <summary>
    ''' Filled by FindFirstSOperation from the file's Head section, or fr-FR when that read fails.
    ''' It is then handed to each section read.
    ''' </summary>
    Private Culture As String
	
	''' <summary>
	''' Section counters: CurrentMISection for MoreInfo sections, CurrentSection shared by the sale
	''' and link walks, and CurrentPaymentSection for Payment sections.
	''' </summary>
	Private CurrentMISection As Short
	Private CurrentSection As Short
	Private CurrentPaymentSection As Short
    Private CurrentSaleSection As Short
	
	''' <summary>
	''' Creates the three working folders and empties Out, so each new instance starts with no files
	''' in Out; Wait and InProcess are not cleared here.
	''' </summary>
	Private Sub Class_Initialize_Renamed()
		
		
		GBasicGBGlobal_definst.GB.MakeDirectory(GetInProcessPath)
		GBasicGBGlobal_definst.GB.MakeDirectory(GetOutPath)
		GBasicGBGlobal_definst.GB.MakeDirectory(GetWaitPath)
		GBasicGBGlobal_definst.GB.DeleteFilesInDirectory(GetOutPath, "*.*", Nothing)
		
	End Sub
	Public Sub New()
		Class_Initialize_Renamed()
	End Sub
	Public ReadOnly Property AutoPrinting() As Boolean
		Get
			
            AutoPrinting = mvarAutoPrinting
			
		End Get
	End Property
	
    ''' <summary>
    ''' An NbFiles above zero puts the form into counting mode with that count; zero or below leaves
    ''' the form's own settings. AutoPrinting reads True only while the modal dialog is open.
    ''' </summary>
    Public Sub Run(Optional ByRef StopEnabled As Boolean = True, Optional ByRef NbFiles As Short = 0, Optional ByRef WindowTitle As String = "", Optional ByRef SupportCode As String = "")
		Dim frm As New frmAutoPrint
		
		If NbFiles > 0 Then
			frm.TreatNbFiles = True
			frm.NbFiles = NbFiles
		End If
		
        mvarAutoPrinting = True
		
		frm.StopEnabled = StopEnabled
		frm.WindowTitle = WindowTitle
		frm.SupportCode = SupportCode
		
		frm.ShowDialog()
		frm.Dispose()
		
		frm = Nothing
		
        mvarAutoPrinting = False

        ' Once the dialog closes, the sale screen is set back to no operation.
        frmSale.DefInstance.UpdateOperationType((GSale.GDeclaration.EOperation.None), True)

	End Sub
	
	Public Function GetAutoPrintPath() As String
		
		GetAutoPrintPath = GBasicGBGlobal_definst.GB.GLocalPath & "\AutoPrint"
		
	End Function
	
	Public Function GetWaitPath() As String
		
		GetWaitPath = GetAutoPrintPath & "\Wait"
		
	End Function
	
	Public Function GetInProcessPath() As String
		
		GetInProcessPath = GetAutoPrintPath & "\InProcess"
		
	End Function
	
	Public Function GetOutPath() As String
		
		GetOutPath = GetAutoPrintPath & "\Out"
		
	End Function
	
	Public Function IsWaitEmpty() As Boolean
		
		' Dir returns an empty string when nothing matches, so True means Wait holds no files.
		IsWaitEmpty = (Dir(GetWaitPath & "\*.*") = "")
		
	End Function
	
	''' <summary>
	''' For each sale operation of the transaction before the current one (TransactionCode - 1),
	''' writes NumFirstTicket and RealNumberOfPrinted into Sale_Operation1, Sale_Operation2, … in
	''' find order. Each step runs only if every earlier one succeeded. For example, if a write for
	''' section 2 fails, no copy or EndEdition happens and False is returned.
	''' </summary>
	Public Function EndPrint(ByRef FilePath As String) As Boolean
		Dim TmpFile As New GBasic.GBasicFile
		Dim PrintedFile As New GBasic.GConfig
		Dim Rslt As Boolean
		Dim SOperation As New GSale.GSOperation
		Dim Find As Boolean
		Dim TmpStr As String
		Dim i As Short
		
		Rslt = True
		
		PrintedFile.Init(FilePath)

        Find = GSaleGSLGlobal_definst.GSL.SCashState.FindFirstSOperationFromTransaction(GGlobal.SOperation.TransactionCode - 1, True, SOperation)

		Do While Find
			
			i = i + 1
			If Rslt Then Rslt = PrintedFile.WriteString("Sale_Operation" & CStr(i), "NumFirstTicket", CStr(SOperation.NumFirstTicket))
			If Rslt Then Rslt = PrintedFile.WriteString("Sale_Operation" & CStr(i), "RealNumberOfPrinted", CStr(SOperation.RealNumberOfPrinted))

            Find = GSaleGSLGlobal_definst.GSL.SCashState.FindNextSOperationFromTransaction(SOperation)
			
		Loop 
		
		If Rslt Then
			TmpFile.Path = FilePath
            ' The copy keeps the file's name inside Out, and EndEdition receives the copy's path
            ' rather than FilePath.
            TmpStr = GGlobal.SMAutoPrint.GetOutPath & "\" & TmpFile.GetName
			Rslt = TmpFile.Copy(TmpStr, True)
		End If
		
		If Rslt Then Rslt = GGlobal.SMOrder.EndEdition(TmpStr)
		
		EndPrint = Rslt
		
    End Function
	
	''' <summary>
	''' Resets the sale counter, loads Culture, then reads Sale_Operation1. Call this before
	''' FindNextSOperation or the link walk, since both depend on the counter and on Culture.
	''' </summary>
	Public Function FindFirstSOperation(ByVal File As GBasic.GConfig, ByRef MainSOperation As GSale.GSOperation) As Boolean
		
		CurrentSection = 0
		If Not ReadCulture(File, Culture) Then
			Culture = "fr-FR"
		End If
		
		FindFirstSOperation = FindNextSOperation(File, MainSOperation)
	End Function
	
	''' <summary>
	''' A walk ends at the first section number whose read returns False.
	''' </summary>
	Public Function FindNextSOperation(ByRef File As GBasic.GConfig, ByRef MainSOperation As GSale.GSOperation) As Boolean
		
		CurrentSection = CurrentSection + 1
		
		FindNextSOperation = ReadSaleOperationFromFile(File, "Sale_Operation" & CStr(CurrentSection), MainSOperation)
		
	End Function
	
	Public Function FindFirstMoreInfo(ByRef File As GBasic.GConfig, ByRef SMoreInfo As GSale.GSSaleMoreInfo) As Boolean
		
		CurrentMISection = 0
		
		FindFirstMoreInfo = FindNextMoreInfo(File, SMoreInfo)
	End Function
	
	Public Function FindNextMoreInfo(ByRef File As GBasic.GConfig, ByRef SMoreInfo As GSale.GSSaleMoreInfo) As Boolean
		
		CurrentMISection = CurrentMISection + 1
		
		' Uses the Culture set by the last FindFirstSOperation.
		FindNextMoreInfo = GSaleGSLGlobal_definst.GSL.ReadMoreInfoFromFile(File, "MoreInfo_Operation" & CStr(CurrentMISection), SMoreInfo, Culture)
		
	End Function
	
	''' <summary>
	''' Does not reset CurrentSection, so the walk continues from the current sale section. For
	''' example, after FindFirstSOperation has read Sale_Operation1, the first link candidate is
	''' Sale_Operation2.
	''' </summary>
	Public Function FindFirstLinkSOperation(ByRef File As GBasic.GConfig, ByRef SCashState_InternalRef As String, ByRef MainInternalRef As String, ByRef LinkSOperation As GSale.GSOperation) As Boolean
		
		FindFirstLinkSOperation = FindNextLinkSOperation(File, SCashState_InternalRef, MainInternalRef, LinkSOperation)
	End Function
	
	Public Function FindNextLinkSOperation(ByRef File As GBasic.GConfig, ByRef SCashState_InternalRef As String, ByRef MainInternalRef As String, ByRef LinkSOperation As GSale.GSOperation) As Boolean
		
		CurrentSection = CurrentSection + 1
		
		FindNextLinkSOperation = ReadSaleOperationFromFile(File, "Sale_Operation" & CStr(CurrentSection), LinkSOperation)
		
		' A section counts as a link only if it reads, has a link operation type, and matches both
		' references; any mismatch returns False and ends the caller's loop.
		If FindNextLinkSOperation Then FindNextLinkSOperation = GSaleGSLGlobal_definst.GSL.IsLinkOperation(LinkSOperation.OperationType)
		
		' MainInternalRef is converted with CDbl, so it must hold a number; for example "12"
		' matches a MainInternalRef of 12. And evaluates both comparisons.
		If FindNextLinkSOperation Then FindNextLinkSOperation = LinkSOperation.MainInternalRef = CDbl(MainInternalRef) And LinkSOperation.SCashState_InternalRef.Value = SCashState_InternalRef
		
	End Function

    Public Function FindFirstPaymentSOperation(ByRef File As GBasic.GConfig, ByRef PaymentOperation As GSale.GSOperation) As Boolean

        CurrentPaymentSection = 0

        FindFirstPaymentSOperation = FindNextPaymentSOperation(File, PaymentOperation)

    End Function

    Public Function FindNextPaymentSOperation(ByRef File As GBasic.GConfig, ByRef PaymentOperation As GSale.GSOperation) As Boolean

        CurrentPaymentSection = CurrentPaymentSection + 1

        FindNextPaymentSOperation = ReadPaymentOperationFromFile(File, "Payment_Operation" & CStr(CurrentPaymentSection), PaymentOperation)

    End Function

	''' <summary>
	''' Seeds company codes, main currency and a link quantity of 1 before the file read, which may
	''' then overwrite them.
	''' </summary>
	Private Sub InitDefaultSaleOperation(ByRef TmpSOperation As GSale.GSOperation)

        TmpSOperation.CompanyCode.Value = GGlobal.UI.CompanyCode.Value
        TmpSOperation.TicketCompanyCode.Value = GGlobal.UI.CompanyCode.Value
        TmpSOperation.MainCurrencyCode.Value = GDataGDGlobal_definst.GD.MainCurrency.Code.Value
		TmpSOperation.CurrencyCode.Value = GDataGDGlobal_definst.GD.MainCurrency.Code.Value
		
		TmpSOperation.LinkQuantity = 1
		
	End Sub
    ''' <summary>
    ''' Same seeds as for a sale, plus the Payment operation type.
    ''' </summary>
    Private Sub InitDefaultPaymentOperation(ByRef TmpSOperation As GSale.GSOperation)

        TmpSOperation.CompanyCode.Value = GGlobal.UI.CompanyCode.Value
        TmpSOperation.TicketCompanyCode.Value = GGlobal.UI.CompanyCode.Value
        TmpSOperation.MainCurrencyCode.Value = GDataGDGlobal_definst.GD.MainCurrency.Code.Value
        TmpSOperation.CurrencyCode.Value = GDataGDGlobal_definst.GD.MainCurrency.Code.Value

        TmpSOperation.LinkQuantity = 1
        TmpSOperation.OperationType = GSale.GDeclaration.EOperation.Payment

    End Sub
	
	Private Function ReadSaleOperationFromFile(ByVal File As GBasic.GConfig, ByVal Section As String, ByRef TmpSOperation As GSale.GSOperation) As Boolean

		InitDefaultSaleOperation(TmpSOperation)
		
        ReadSaleOperationFromFile = GSaleGSLGlobal_definst.GSL.ReadSOperationFromFile(File, Section, TmpSOperation, Culture)
		
	End Function
	
	Private Function ReadPaymentOperationFromFile(ByRef File As GBasic.GConfig, ByRef Section As String, ByRef TmpSOperation As GSale.GSOperation) As Boolean

        InitDefaultPaymentOperation(TmpSOperation)

        ReadPaymentOperationFromFile = GSaleGSLGlobal_definst.GSL.ReadSOperationFromFile(File, Section, TmpSOperation, Culture)

    End Function
    ''' <summary>
    ''' The Culture parameter hides the field, so FindFirstSOperation sets the field by passing it
    ''' ByRef. It is changed only when the read succeeds; otherwise the caller's value stays.
    ''' </summary>
    Public Function ReadCulture(ByVal File As GBasic.GConfig, ByRef Culture As String) As Boolean
        Dim TmpStr As String
        TmpStr = ""

        ReadCulture = File.ReadString("Head", "Culture", "fr-FR", TmpStr, False)

        If ReadCulture Then
            Culture = TmpStr
        End If

    End Function
    Public Function WriteCulture(ByVal File As GBasic.GConfig, ByVal Culture As String) As Boolean
        WriteCulture = File.WriteString("Head", "Culture", Culture)
    End Function
    ''' <summary>
    ''' Appends a bare Culture= line in UTF-16 to the end of the file, bypassing GConfig. It lands
    ''' under whatever header comes last, for example [Head] right after WriteAutoPrintType. Any
    ''' exception yields False.
    ''' </summary>
    Public Function WriteCulture(ByVal FilePath As String, ByVal Culture As String) As Boolean

        Try
            Dim SWriter As System.IO.StreamWriter
            SWriter = New System.IO.StreamWriter(FilePath, True, System.Text.Encoding.Unicode)
            SWriter.WriteLine("Culture=" & Culture)
            SWriter.Flush()
            SWriter.Close()
            SWriter.Dispose()
            WriteCulture = True
        Catch ex As Exception
            WriteCulture = False
        End Try

    End Function
	''' <summary>
	''' Stores the Head AutoPrintType integer (default 0) into the enum; on a failed read
	''' AutoPrintType is left unchanged.
	''' </summary>
	Public Function ReadAutoPrintType(ByRef File As GBasic.GConfig, ByRef AutoPrintType As GDeclaration.EAutoPrintType) As Boolean
		Dim Rslt As Boolean
		Dim TmpInt As Short
		
		Rslt = File.ReadInteger("Head", "AutoPrintType", 0, TmpInt)
		
		If Rslt Then
			AutoPrintType = TmpInt
		End If
		
		ReadAutoPrintType = Rslt
	End Function
	
	''' <summary>
	''' Appends a blank line, a [Head] header and the enum's numeric value as given by CStr. A file
	''' that already has a Head section therefore gets a second one. Any exception yields False.
	''' </summary>
	Public Function WriteAutoPrintType(ByRef FilePath As String, ByRef AutoPrintType As GDeclaration.EAutoPrintType) As Boolean
		
		Try
			Dim SWriter As System.IO.StreamWriter
			
			SWriter = New System.IO.StreamWriter(FilePath, True, System.Text.Encoding.Unicode)
			SWriter.WriteLine()
			SWriter.WriteLine("[Head]")
			SWriter.WriteLine("AutoPrintType=" & CStr(AutoPrintType))
			SWriter.Flush()
			SWriter.Close()
			SWriter.Dispose()
			WriteAutoPrintType = True
		Catch ex As Exception
			WriteAutoPrintType = False
		End Try
		
	End Function
End Class
