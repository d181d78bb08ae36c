' Compares, for each paper type set up on a print support, the quantity held in stock with the
' quantities printed and left unprinted, and shows a report when they disagree. InitControlStock
' drives the work. LoadPaper fills TabCtrl with one row per distinct paper code. InitQtyStock and
' InitQtyPrinted then fill the quantities by looking up each database row with SearchPaper, so
' LoadPaper must run first. The difference is stored in QtyLost, and if any difference is nonzero
' the form is shown modally. Its Load handler builds a text report through FormatString.
' FirstDifference and bShowfrmStock are public and hold the outcome once the dialog closes.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Friend Class frmControlStock
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Message identifiers within the control-stock message domain; loadMessage and DisplayInfo
    ''' pass them to FindMessage for the title, button captions and column headers.
    ''' </summary>
    Private Enum ELabel
        ETitle = 0
        EPaperCode = 1
        EPaperLabel = 2
        EQtyStock = 3
        EQtyPrint = 4
        EQtyNPrint = 5
        EQtyLost = 6
        EcmdIgnore = 7
        EcmdModif = 8
    End Enum

    ''' <summary>
    ''' One report row per paper; QtyLost is derived as QtyStock minus QtyNPrint minus QtyPrint.
    ''' </summary>
    Private Structure TControlStock
        Dim PaperCode As String
        Dim PaperLabel As String
        Dim QtyStock As Integer
        Dim QtyPrint As Integer
        Dim QtyNPrint As Integer
        Dim QtyLost As Integer
    End Structure

    ''' <summary>
    ''' Rows grow one at a time in LoadPaper, and only the first NbPaper entries are valid, since
    ''' NbPaper is reset without clearing the array.
    ''' </summary>
    Dim TabCtrl() As TControlStock
    Dim NbPaper As Int32

    ''' <summary>
    ''' Column widths in characters, each column followed by NBSPC spaces except the last:
    ''' 8+2+25+2+15+2+15+2+15+2+15 = 103, the length of the dash rule under the header.
    ''' </summary>
    Const TAB_CODE As Short = 8
    Const TAB_LABEl As Short = 25
    Const TAB_QTY_STOCK As Short = 15
    Const TAB_QTY_PRINT As Short = 15
    Const TAB_QTY_NPRINT As Short = 15
    Const TAB_QTY_LOST As Short = 15
    Const NBSPC As Short = 2
    ''' <summary>
    ''' Index in TabCtrl of the first paper whose difference is nonzero, or -1 when every paper
    ''' matches.
    ''' </summary>
    Public FirstDifference As Integer
    ''' <summary>
    ''' Set only by the Modify button; Ignore closes the form and leaves it unchanged.
    ''' </summary>
    Public bShowfrmStock As Boolean

    Private Sub loadMessage()
        Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDControlStock, ELabel.ETitle)
        cmdIgnore.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDControlStock, ELabel.EcmdIgnore)
        cmdModify.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDControlStock, ELabel.EcmdModif)
    End Sub

    Private Sub cmdIgnore_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdIgnore.Click
        Close()
    End Sub

    Private Sub cmdModify_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdModify.Click
        bShowfrmStock = True
        Close()
    End Sub

    Private Sub frmControlStock_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        loadMessage()
        DisplayInfo()
    End Sub

    Private Sub DisplayInfo()
        Dim i As Short
        Dim str As String

        str = FormatString(GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDControlStock, ELabel.EPaperCode), TAB_CODE, True, NBSPC)
        str = str & FormatString(GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDControlStock, ELabel.EPaperLabel), TAB_LABEl, True, NBSPC)
        str = str & FormatString(GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDControlStock, ELabel.EQtyStock), TAB_QTY_STOCK, False, NBSPC)
        str = str & FormatString(GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDControlStock, ELabel.EQtyPrint), TAB_QTY_PRINT, False, NBSPC)
        str = str & FormatString(GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDControlStock, ELabel.EQtyNPrint), TAB_QTY_NPRINT, False, NBSPC)
        str = str & FormatString(GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDControlStock, ELabel.EQtyLost), TAB_QTY_LOST, False)
        str = str & vbCrLf & New String("-"c, 103) & vbCrLf

        For i = 0 To NbPaper - 1
            With TabCtrl(i)
                ' The Integer is tested as a Boolean, so any nonzero difference, negative ones
                ' included, gives a row. For example, stock 100, unprinted 20 and printed 70 gives
                ' 10 and is listed, while 100, 30 and 70 gives 0 and is hidden.
                If .QtyLost Then
                    str = str & _
                        FormatString(.PaperCode, TAB_CODE, True, NBSPC) & _
                        FormatString(.PaperLabel, TAB_LABEl, True, NBSPC) & _
                        FormatNumber_Renamed(.QtyStock, TAB_QTY_STOCK, NBSPC) & _
                        FormatNumber_Renamed(.QtyPrint, TAB_QTY_PRINT, NBSPC) & _
                        FormatNumber_Renamed(.QtyNPrint, TAB_QTY_NPRINT, NBSPC) & _
                        FormatNumber_Renamed(.QtyLost, TAB_QTY_LOST) & vbCrLf
                End If
            End With
        Next

        txtDisplay.Text = str
    End Sub

    Public Sub InitControlStock()
        Dim i As Int32
        Dim Done As Boolean

        ' In the EUISMadj mode no check is made and the dialog is never shown.
        If GGlobal.UI.CurrentMode = GDeclaration.EUISaleMode.EUISMadj Then Return

        LoadPaper()

        ' The printed query runs only if the stock query succeeded; either failure shows the GSL
        ' error and leaves FirstDifference as it was.
        Done = InitQtyStock()

        If Done Then
            Done = InitQtyPrinted()
        End If

        If Done = False Then
            GUI.GErrorMessage.Display(UpgradeSupport.GSaleGSLGlobal_definst.GSL.Error, True)
            Return
        End If

        FirstDifference = -1
        For i = 0 To NbPaper - 1
            With TabCtrl(i)
                ' Papers absent from a query keep the zero set by LoadPaper, so a paper with stock
                ' 50 and no sale rows gets a difference of 50.
                .QtyLost = .QtyStock - .QtyNPrint - .QtyPrint
                If .QtyLost And (FirstDifference < 0) Then
                    FirstDifference = i
                End If
            End With
        Next

        ' ShowDialog raises Load, which calls DisplayInfo, so the quantities must be complete
        ' before this point.
        If FirstDifference >= 0 Then
            ShowDialog()
        End If

    End Sub

    ''' <summary>
    ''' Sums stock and unprinted quantities per paper code for the current company and stores them
    ''' in the matching TabCtrl row, skipping codes that LoadPaper did not load. Returns False only
    ''' when the query fails.
    ''' </summary>
    Private Function InitQtyStock() As Boolean
        Dim rsStock As DAO.Recordset = Nothing
        Dim Res As Boolean
        Dim nb As Int32
        Dim PaperCode As String
        Dim PaperIndex As Int32

        Res = UpgradeSupport.GSaleGSLGlobal_definst.GSL.ExecuteQueryWithResult("SELECT PaperCode, Sum(Quantity) AS QtySum, Sum(NoPrintedPaperQty) AS NPQtySum" & _
            " FROM SStock" & _
            " WHERE PaperCompanyCode" & GGlobal.UI.CompanyCode.VBtoSQLEgal & _
            " GROUP BY PaperCode", rsStock, nb)
        If Res = False Then Return Res

        While rsStock.EOF = False
            ' Codes are trimmed before lookup because SearchPaper compares with exact equality.
            PaperCode = Trim(rsStock.Fields("PaperCode").Value)
            PaperIndex = SearchPaper(PaperCode)

            If PaperIndex >= 0 Then
                With TabCtrl(PaperIndex)
                    .QtyStock = rsStock.Fields("QtySum").Value
                    .QtyNPrint = rsStock.Fields("NPQtySum").Value
                End With
            End If

            rsStock.MoveNext()
        End While

        rsStock.Close()

        Return True
    End Function

    ''' <summary>
    ''' Sums the quantity actually used per paper over sale and not-counted sale operations of the
    ''' current company and cash state. Each sale support is joined to its operation on company,
    ''' cash state and operation reference.
    ''' </summary>
    Private Function InitQtyPrinted() As Boolean
        Dim rsOperation As DAO.Recordset = Nothing
        Dim Res As Boolean
        Dim nb As Int32
        Dim PaperCode As String
        Dim PaperIndex As Int32

        Res = UpgradeSupport.GSaleGSLGlobal_definst.GSL.ExecuteQueryWithResult("SELECT SS.PaperCode, Sum(SS.RealQuantityUsed) AS QtySum" & _
            " FROM SSaleSupport as SS, SOperation as SO" & _
            " WHERE SO.CompanyCode" & GGlobal.UI.CompanyCode.VBtoSQLEgal & _
            " AND SO.SCashState_InternalRef" & UpgradeSupport.GSaleGSLGlobal_definst.GSL.SCashState.InternalRef.VBtoSQLEgal & _
            " AND SO.OperationType" & " IN (" & GSale.GDeclaration.EOperation.EOPSale & "," & GSale.GDeclaration.EOperation.EOPSaleNotCounted & ")" & _
            " AND SS.CompanyCode=SO.CompanyCode" & _
            " AND SS.SCashState_InternalRef=SO.SCashState_InternalRef" & _
            " AND SS.SOperation_InternalRef=SO.InternalRef" & _
            " GROUP BY PaperCode", rsOperation, nb)
        If Res = False Then Return Res

        While rsOperation.EOF = False

            ' Rows with a null paper code are skipped.
            If IsDBNull(rsOperation.Fields("PaperCode").Value) = False Then
                PaperCode = Trim(rsOperation.Fields("PaperCode").Value)
                PaperIndex = SearchPaper(PaperCode)

                If PaperIndex >= 0 Then
                    TabCtrl(PaperIndex).QtyPrint = rsOperation.Fields("QtySum").Value
                End If

            End If

            rsOperation.MoveNext()
        End While

        rsOperation.Close()

        Return True
    End Function

    ''' <summary>
    ''' Builds TabCtrl from the paper print supports, keeping one row per distinct paper code and
    ''' only codes that FindPaper resolves; the resolved label becomes the row label. Supports
    ''' without a DevPaper are skipped.
    ''' </summary>
    Private Sub LoadPaper()
        ' One GPaper is reused as the output of each FindPaper call.
        Dim GPaper As New GData.GPaper()
        Dim PrintSupp As GData.GPrintSupport

        NbPaper = 0
        For Each PrintSupp In GData.GPrintSupport.GetSupports(GDevice.GDeclaration.SupportTypeEnum.EPaper)
            If PrintSupp.DevPaper Is Nothing Then Continue For

            'It should be same support for all type, thus no filter on DeviceType.
            If SearchPaper(PrintSupp.DevPaper.PaperCode.Value) < 0 Then
                If UpgradeSupport.GDataGDGlobal_definst.GD.FindPaper(PrintSupp.Support.CompanyCode, PrintSupp.DevPaper.PaperCode, GPaper) = True Then
                    NbPaper = NbPaper + 1
                    ' ReDim Preserve grows the array by one entry while keeping the earlier rows.
                    ReDim Preserve TabCtrl(NbPaper - 1)

                    With TabCtrl(NbPaper - 1)
                        .PaperCode = PrintSupp.DevPaper.PaperCode.Value
                        .PaperLabel = GPaper.Label.Value
                        .QtyNPrint = 0
                        .QtyPrint = 0
                        .QtyStock = 0
                    End With
                End If
            End If

        Next PrintSupp
    End Sub

    ''' <summary>
    ''' Linear search over the first NbPaper rows; returns the index of the first exact match, or
    ''' -1.
    ''' </summary>
    Private Function SearchPaper(ByVal PaperCode As String) As Int32
        Dim i As Integer
        For i = 0 To NbPaper - 1
            If TabCtrl(i).PaperCode = PaperCode Then Return i
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Converts the value with CStr and right-justifies it in the column.
    ''' </summary>
    Private Function FormatNumber_Renamed(ByVal vv As Double, ByVal NbPos As Short, Optional ByVal ExtraSpaces As Short = 0) As String
        Return FormatString(CStr(vv), NbPos, False, ExtraSpaces)
    End Function

    ''' <summary>
    ''' Pads a text to nb characters, then appends ExtraSpaces spaces. Each '@' in the format holds
    ''' one character, and VB6 Format right-justifies by default, while a leading '!' fills left to
    ''' right. For example, "ABC" with nb 8, left-justified and 2 extra spaces gives ABC followed by
    ''' 7 spaces; right-justified it gives 5 spaces, then ABC, then 2 spaces.
    ''' </summary>
    Private Function FormatString(ByVal str_Renamed As String, ByVal nb As Short, ByVal bLeftJustify As Boolean, Optional ByVal ExtraSpaces As Short = 0) As String

        Dim strFormat As String
        Dim strReformed As String

        strFormat = New String("@"c, nb)
        If bLeftJustify Then strFormat = "!" & strFormat

        ' Left cuts any result longer than nb, keeping the columns aligned.
        strReformed = Microsoft.VisualBasic.Left(VB6.Format(str_Renamed, strFormat), nb)
        strReformed = strReformed & New String(CChar(" "), ExtraSpaces)

        Return strReformed

    End Function
End Class
