' Prints several stock reports and decides which print supports, meaning the media and printer a
' ticket is printed on, get attached to a sale or cancel operation. ChooseSupport is the entry
' point. It looks up the ticket, builds a list of valid print supports, picks one per unit either
' automatically or through frmSupport, and records each pick through MakeSaleSupportSimple.
' MakeSaleSupportSimple can call AddCaution, which creates linked deposit operations numbered
' after GGlobal.SOperation.InternalRef. _ChooseSupportCountCaution and GD.TicketToEdit are shared
' between these calls and are reset or set at the start of ChooseSupport. Every failure path marks
' the operation with NumberOfPrinted = -2 through MakeOperationNotPrintable.
Partial Friend Class frmSale
    Inherits System.Windows.Forms.Form

    Private t As Boolean

    ''' <summary>
    ''' Make builds the report data and returns True when there is nothing to show, which PEmpty
    ''' records. Only a non-empty report is passed to Edit with a caption built from two message
    ''' entries; otherwise a warning box appears. The wait cursor is restored on both branches, but
    ''' an exception thrown by Make or Edit would leave it set. The report methods below follow the
    ''' same pattern with their own report class and message entries.
    ''' </summary>
    Private Sub ReportSListPayment(ByRef destination As Short)
        Dim MySListPayment As New GReport.GReportSListPayment
        Dim caption As String

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        PEmpty = MySListPayment.Make()
        If Not PEmpty Then
            caption = MMessage.FindMessage(24, 8) & MMessage.FindMessage(24, 2)
            MySListPayment.Edit(destination, caption)
        Else
            GUI.GMessageBox.Exclamation(MMessage.FindMessage(12, 16), MMessage.FindMessage(12, 17))
        End If

        Me.Cursor = System.Windows.Forms.Cursors.Default

    End Sub


    ''' <summary>
    ''' Same Make-then-Edit pattern as ReportSListPayment, using the term list report and its own
    ''' caption and empty-report messages.
    ''' </summary>
    Private Sub ReportSListTerm(ByRef destination As Short)

        Dim MySListTerm As New GReport.GReportSListTerm
        Dim caption As String

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        PEmpty = MySListTerm.Make()
        If Not PEmpty Then
            caption = MMessage.FindMessage(24, 5) & MMessage.FindMessage(24, 2)
            MySListTerm.Edit(destination, caption)
        Else
            GUI.GMessageBox.Exclamation(MMessage.FindMessage(12, 18), MMessage.FindMessage(12, 19))
        End If

        Me.Cursor = System.Windows.Forms.Cursors.Default

    End Sub

    ''' <summary>
    ''' Same pattern again for the term book report.
    ''' </summary>
    Private Sub ReportSTermBook(ByRef destination As Short)
        Dim MySTermBook As New GReport.GReportSTermBook
        Dim caption As String

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        'Make the report
        PEmpty = MySTermBook.Make()
        If Not PEmpty Then
            caption = MMessage.FindMessage(24, 9) & MMessage.FindMessage(24, 2)
            MySTermBook.Edit(destination, caption)
        Else
            GUI.GMessageBox.Exclamation(MMessage.FindMessage(12, 36), MMessage.FindMessage(12, 37))
        End If

        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub


    ''' <summary>
    ''' Same pattern for the cancel book report.
    ''' </summary>
    Private Sub ReportSCancelBook(ByRef destination As Short)
        Dim MySCancelBook As New GReport.GReportSCancelBook
        Dim caption As String

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        PEmpty = MySCancelBook.Make()
        If Not PEmpty Then
            caption = MMessage.FindMessage(24, 6) & MMessage.FindMessage(24, 2)
            MySCancelBook.Edit(destination, caption)
        Else
            GUI.GMessageBox.Exclamation(MMessage.FindMessage(12, 20), MMessage.FindMessage(12, 21))
        End If


        Me.Cursor = System.Windows.Forms.Cursors.Default

    End Sub


    ''' <summary>
    ''' The detailed flag reaches both Make and Edit and also picks the caption entry (24,10 when
    ''' detailed, 24,7 otherwise). Unlike the parameterless reports, this one takes the current
    ''' company from UI.
    ''' </summary>
    Private Sub ReportSFreeBook(ByVal destination As Short, ByVal detailed As Boolean)
        Dim reportSFree As GReport.GReportSFreeBook = New GReport.GReportSFreeBook()
        Dim caption As String = String.Empty

        Me.Cursor = Cursors.WaitCursor
        PEmpty = reportSFree.Make(UI.Company, detailed)

        If PEmpty = False Then
            If detailed = False Then
                caption = GGlobal.MMessage.FindMessage(24, 7) & GGlobal.MMessage.FindMessage(24, 2)
            Else
                caption = GGlobal.MMessage.FindMessage(24, 10) & GGlobal.MMessage.FindMessage(24, 2)
            End If

            reportSFree.Edit(UI.Company, destination, UI.CompanyCode, caption, detailed)
        Else
            GUI.GMessageBox.Exclamation(GGlobal.MMessage.FindMessage(12, 46), GGlobal.MMessage.FindMessage(12, 47))
        End If

        Me.Cursor = Cursors.Default
    End Sub


    ''' <summary>
    ''' Differs from the other reports: the caption is a single message entry with no second part
    ''' appended, and Edit also receives the company code.
    ''' </summary>
    Private Sub ReportSRecycledKeycard(ByRef destination As Short)

        Dim report As GReport.GReportSRecycledKeycard = New GReport.GReportSRecycledKeycard()

        Dim caption As String

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        PEmpty = report.Make()
        If Not PEmpty Then
            caption = MMessage.FindMessage(24, 11)
            report.Edit(destination, UI.CompanyCode, caption)
        Else
            GUI.GMessageBox.Exclamation(GGlobal.MMessage.FindMessage(12, 53), GGlobal.MMessage.FindMessage(12, 47))
        End If
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' The parameter works as an "enabled" value: True enables the transaction frame, grid, menus
    ''' and keyboard frame, and False disables them. The card, fidelity, family, TempoSki and order
    ''' buttons are only switched off here and never switched back on. The report menu is touched
    ''' only when the cashier has the "SSReport" right, so without that right it keeps its current
    ''' state. On Error Resume Next makes any failing assignment skip silently to the next line.
    ''' </summary>
    Private Sub ControlDisabled(ByRef Disabled As Boolean)
        On Error Resume Next
        Me.fraTransaction.Enabled = Disabled
        If Disabled = False Then
            Me.cmdMagneticCard.Enabled = False
            Me.cmdTempoSki.Enabled = False
            Me.cmdFidelity.Enabled = False
            Me.cmdFamily.Enabled = False
            Me.cmdOrder.Enabled = False
        End If
        Me.TDBGridSale.Enabled = Disabled
        Me.mnuCashDesk.Enabled = Disabled
        If UI.Cashier.Allow("SSReport") Then
            Me.mnuReport.Enabled = Disabled
        End If
        Me.mnuEvidence.Enabled = Disabled
        Me.mnuSearch.Enabled = Disabled
        Me.mnuSupport.Enabled = Disabled
        Me.mnuAutoControl.Enabled = Disabled
        Me.mnuHelp.Enabled = Disabled
        Me.fraKeyboard.Enabled = Disabled
    End Sub

    ''' <summary>
    ''' Builds the text shown when no valid print support exists. The opening label depends on
    ''' whether a print or a cancel support was wanted, and the ticket code and label follow on a
    ''' new indented line. A nonzero control number is appended in parentheses, so ticket "A1" "Day"
    ''' with control number 5 ends "A1 Day (5)".
    ''' </summary>
    Private Function BuildErrorMessageSupport(ByVal supporttype As GDevice.GDeclaration.SupportTypeEnum, ByVal sope As GSale.GSOperation) As String
        Dim result As String

        Dim key As ELabel
        If supporttype = GDevice.GDeclaration.SupportTypeEnum.Support Then
            key = ELabel.errNoValidPrintSupports
        Else
            key = ELabel.errNoValidCancelSupports
        End If
        result = MMessage.FindMessage(1, key) & " " & MMessage.FindMessage(1, 138) & vbCrLf & vbTab & sope.TicketCode.Value & " " & sope.TicketLabel.Value
        If sope.NumControlTicket <> 0 Then
            result = result & " (" & sope.NumControlTicket.ToString() & ")"
        End If
        Return result
    End Function

    ''' <summary>
    ''' Returns True when support records were created, or when the operation simply needs no
    ''' printing; in that second case it may also be marked not printable. Returns False after an
    ''' error, with the operation always marked not printable and an error usually shown. The
    ''' caution flag is forwarded to MakeSaleSupportSimple, and when set, cautions are created for
    ''' supports that carry a caution ticket.
    ''' </summary>
    Public Function ChooseSupport(ByVal SOpe As GSale.GSOperation, ByVal forcedSupportCode As String, ByVal showVariableSupport As Boolean, ByVal withDuplicate As Boolean, ByVal withCaution As Boolean, ByVal SourceSaleOpe As GSale.GSOperation, ByVal permission As GSDControl.PermissionView, ByVal GCommit As Boolean) As Boolean

        ' Resetting the counter makes cautions created in this call take InternalRef+1, +2 and so
        ' on, relative to the current global operation.
        _ChooseSupportCountCaution = 0

        ' Printing is off, the operation is already marked not printable (-2), or the quantity is
        ' negative: nothing is recorded and the call counts as success.
        If (UI.PrintEnabled() = False Or SOpe.NumberOfPrinted = -2 Or SOpe.Quantity < 0) Then
            Return True 'no Support Printing for this op. (For Reprint manualy!).
        End If

        '-- Find Ticket from pricGroupe
        Dim ticket As New GData.GTicket()

        ' A missing ticket in the price group is a hard failure: the operation is marked, the
        ' data-layer error is shown, and False is returned.
        If (GDataGDGlobal_definst.GD.FindTicketWithoutKeyInPG(SOpe.CompanyCode, SOpe.PriceGroupCode, SOpe.TicketCompanyCode, SOpe.TicketCode, SOpe.Usage, ticket) = False) Then
            MakeOperationNotPrintable(SOpe, GCommit)
            GUI.GErrorMessage.Display(GDataGDGlobal_definst.GD.Error, True)
            Return False
        End If
        ' Stored globally because MakeSaleSupportSimple reads this ticket's Duplicate/CDuplicate
        ' flags; it must be set before any support record is made.
        GDataGDGlobal_definst.GD.TicketToEdit = ticket
        Dim supporttype As GData.GDeclaration.ETicketSupportType
        Dim operationFigureSupport As GDevice.GDeclaration.SupportTypeEnum
        Dim ChooseSupportIntoPG As Boolean
        Dim supportCodeTicketToEdit As String
        Dim supportCompanyCodeTicketToEdit As String

        ' Sale-type operations use the ticket's print-support fields, and cancel operations use
        ' the matching C-prefixed cancel fields.
        If (GSaleGSLGlobal_definst.GSL.IsCancelOperation(SOpe.OperationType) = False) Then
            'Print 
            If (ticket.Printable.Value = False) Then
                'No print support defined in pricegroupe for this ticket (addscene)
                MakeOperationNotPrintable(SOpe, GCommit)
                ' A ticket with no print support is not an error: it is marked not printable and
                ' True is returned.
                Return True
            End If
            supporttype = GData.GDeclaration.ETicketSupportType.Support
            operationFigureSupport = GDevice.GDeclaration.SupportTypeEnum.Support
            ' A list of alternative supports is offered only when the ticket allows variable
            ' supports and the caller asked for them.
            ChooseSupportIntoPG = ticket.VariableSupport.Value And showVariableSupport
            supportCodeTicketToEdit = ticket.Support_Code.Value
            supportCompanyCodeTicketToEdit = ticket.Support_CompanyCode.Value
        Else
            'Cancel
            If (ticket.CRetraining.Value = False) Then
                'No print cancel support defined in pricegroupe for this ticket
                MakeOperationNotPrintable(SOpe, GCommit)
                Return True
            End If
            supporttype = GData.GDeclaration.ETicketSupportType.CSupport
            operationFigureSupport = GDevice.GDeclaration.SupportTypeEnum.CSupport
            ChooseSupportIntoPG = ticket.CVariableSupport.Value And showVariableSupport
            supportCodeTicketToEdit = ticket.CSupport_Code.Value
            supportCompanyCodeTicketToEdit = ticket.CSupport_CompanyCode.Value
        End If

        ' A forced support code skips the price-group list and user selection. One support record
        ' is made with order 1 covering the whole quantity, or an error and False are returned
        ' when that code has no valid print support.
        If Not String.IsNullOrEmpty(forcedSupportCode) Then 'in spectacle case
            Dim setSupport As GData.GPrintSupport = GData.GPrintSupport.FindValidPrintSupport(UI.CompanyCode.Value, forcedSupportCode, operationFigureSupport)
            If setSupport Is Nothing Then
                MakeOperationNotPrintable(SOpe, GCommit)
                MsgBox(BuildErrorMessageSupport(operationFigureSupport, SOpe))
                Return False
            End If
            ' Cautions created inside this call are added to InternalRef only when the record
            ' succeeded.
            Dim resultMakeSupport As Boolean = MakeSaleSupportSimple(SOpe, 1, SOpe.Quantity, setSupport, withCaution, withDuplicate, GCommit)
            If resultMakeSupport Then
                GGlobal.SOperation.InternalRef += _ChooseSupportCountCaution
            End If
            If Not resultMakeSupport Then
                MakeOperationNotPrintable(SOpe, GCommit)
                GUI.GErrorMessage.Display(GSaleGSLGlobal_definst.GSL.Error, True)
            End If
            Return resultMakeSupport
        End If

        '1. Make list of Ticket PG    
        Dim permittedSupports As New List(Of GData.GSupport)
        Dim figureSupports As New List(Of GData.GPrintSupport)
        ' The candidate list is either every support of this type in the price group, or just the
        ' ticket's default support.
        If ChooseSupportIntoPG Then
            ticket.FindAllSupportsInPG(SOpe.CompanyCode, SOpe.PriceGroupCode, supporttype, permittedSupports)
        Else
            permittedSupports.Add(GData.GDataProxy.GetSupport(New GBasic.GCodeAndCompany(supportCodeTicketToEdit, supportCompanyCodeTicketToEdit)))
        End If

        ' For a cancel, the support used by the original sale is preferred. When the price group
        ' does not contain it, candidates are narrowed to its media type instead.
        If supporttype = GData.GDeclaration.ETicketSupportType.CSupport Then
            Dim spMediaType As GDevice.GDeclaration.MediaTypeEnum = GDevice.GDeclaration.MediaTypeEnum.All
            Dim supportSourceSaleOpe As GData.GPrintSupport = GetSupportSourceSaleOpe(SourceSaleOpe)
            ' The permission is consulted only when the source sale operation gave no support.
            If (supportSourceSaleOpe Is Nothing) And (permission IsNot Nothing) Then
                supportSourceSaleOpe = GetSuppportFromPermission(permission)
            End If
            Dim supportNotPrintableInPG As GData.GSupport = Nothing
            If Not supportSourceSaleOpe Is Nothing Then

                ' The match is by company and code; the first match wins.
                For Each aSupport As GData.GSupport In permittedSupports
                    If aSupport.CompanyCode.Value = supportSourceSaleOpe.Support.CompanyCode.Value AndAlso aSupport.Code.Value = supportSourceSaleOpe.Support.Code.Value Then
                        'The support from the source ticket is also in the Ticket to Cancel Price Group
                        supportNotPrintableInPG = aSupport
                        Exit For
                    End If
                Next
                If Not supportNotPrintableInPG Is Nothing Then
                    'We use the same support for cancellation if we can print it, otherwise we give the same media type
                    Dim figureSupport As GData.GPrintSupport = GData.GPrintSupport.FindValidPrintSupport(supportNotPrintableInPG.CompanyCode.Value, supportNotPrintableInPG.Code.Value, operationFigureSupport)
                    ' The original support is in the price group but cannot be printed as a cancel
                    ' support, so this cancel fails with a message rather than falling back to
                    ' other candidates.
                    If figureSupport Is Nothing Then
                        MakeOperationNotPrintable(SOpe, GCommit)
                        MsgBox(BuildErrorMessageSupport(operationFigureSupport, SOpe))
                        Return False
                    End If
                    figureSupports.Add(figureSupport)
                Else
                    ' The source support is not in the price group, so only candidates on the same
                    ' media type are kept.
                    spMediaType = supportSourceSaleOpe.PrinterSource.MediaType
                End If
            Else
                ' With no known source support, the media type comes from the permission's chip
                ' type, or All when there is no such information.
                spMediaType = GetCancellationMediaType(permission)
            End If

            ' A media type of All keeps every valid candidate; otherwise a candidate's printer
            ' source must have that exact media type.
            If supportNotPrintableInPG Is Nothing Then
                For Each aSupport As GData.GSupport In permittedSupports
                    Dim pSupport As GData.GPrintSupport = GData.GPrintSupport.FindValidPrintSupport(aSupport.CompanyCode.Value, aSupport.Code.Value, operationFigureSupport)
                    If Not pSupport Is Nothing Then
                        If spMediaType = GDevice.GDeclaration.MediaTypeEnum.All Or spMediaType = pSupport.PrinterSource.MediaType Then
                            figureSupports.Add(pSupport)
                        End If
                    End If
                Next

                ' For cancels an empty result is silent: the operation is marked not printable but
                ' True is returned.
                If figureSupports.Count = 0 Then 'no print support in price group or 2 call DD
                    MakeOperationNotPrintable(SOpe, GCommit)
                    Return True
                End If
            End If
        Else
            ' An empty price-group list for a sale is silent and returns True.
            If permittedSupports.Count = 0 Then
                MakeOperationNotPrintable(SOpe, GCommit)
                Return True 'no print support in price group
            End If

            For Each aSupport As GData.GSupport In permittedSupports
                Dim pSupport As GData.GPrintSupport = GData.GPrintSupport.FindValidPrintSupport(aSupport.CompanyCode.Value, aSupport.Code.Value, operationFigureSupport)
                If Not pSupport Is Nothing Then
                    figureSupports.Add(pSupport)
                End If
            Next
            ' Candidates existed but none is a valid print support, so this is reported as an
            ' error and False is returned, unlike the empty-list case above.
            If figureSupports.Count = 0 Then
                MakeOperationNotPrintable(SOpe, GCommit)
                MsgBox(BuildErrorMessageSupport(operationFigureSupport, SOpe))
                Return False
            End If
        End If

        'Make Docs phase
        For i As Int32 = 1 To Math.Abs(SOpe.Quantity)

            Dim SelectedSupport As GData.GPrintSupport
            Dim MakeDocsWithSupport As Int32

            'Case of singleSupport
            Dim singleSupport As Boolean = False
            ' With exactly one candidate no dialog is shown; that support takes all remaining
            ' units and the loop exits after the first pass.
            If figureSupports.Count = 1 Then
                SelectedSupport = figureSupports.Item(0)
                singleSupport = True
            Else
                ' 1. get it from the Ticket first.
                Dim startFigureSupport As GData.GPrintSupport = Nothing
                ' The ticket's own default support, if it is among the candidates, is handed to
                ' the dialog as the preselected entry.
                For Each aPrintSupport As GData.GPrintSupport In figureSupports
                    If aPrintSupport.Support.CompanyCode.Value = supportCompanyCodeTicketToEdit AndAlso aPrintSupport.Support.Code.Value = supportCodeTicketToEdit Then
                        startFigureSupport = aPrintSupport
                        Exit For
                    End If
                Next

                ''''''
                'Warning: garder le fmSupport mais ne pas l'afficher pour eviter au posible
                ''''''
                Dim formsupport As frmSupport = New frmSupport() 'à garder car il faut que fmsuppport charge les images
                ' The dialog title carries the unit number, so for the second unit it reads " (2)
                ' - " followed by the ticket label.
                SelectedSupport = frmSupport.SelectSupport(SOpe, " (" & Trim(Str(i)) & ") - " & SOpe.TicketLabel.Value, figureSupports.ToArray, startFigureSupport, singleSupport)
            End If

            ' No selection marks the operation and returns False without showing an error.
            If SelectedSupport Is Nothing Then
                MakeOperationNotPrintable(SOpe, GCommit)
                Return False
            End If

            'Make figure support (comp 01, clothes, ...)
            If singleSupport = True Then
                ' Example with quantity 3: a single support gives i=1 and 3-1+1=3 units in one
                ' record. Several supports give three records with order 1, 2 and 3, each with
                ' quantity 1.
                MakeDocsWithSupport = Math.Abs(SOpe.Quantity) - i + 1
            Else
                MakeDocsWithSupport = 1
            End If
            ' CShort raises an overflow error for values above 32767. Any failed record marks the
            ' operation, shows the sale-layer error and stops; records already added for earlier
            ' units are not removed here.
            If Not MakeSaleSupportSimple(SOpe, CShort(i), CShort(MakeDocsWithSupport), SelectedSupport, withCaution, withDuplicate, GCommit) Then
                'Update Operation Printable state
                MakeOperationNotPrintable(SOpe, GCommit)

                GUI.GErrorMessage.Display(GSaleGSLGlobal_definst.GSL.Error, True)
                Return False
            End If

            If singleSupport = True Then
                Exit For ' single support is always ....
            End If

        Next

        ' The global InternalRef is advanced past the caution operations created, so the next
        ' reference follows them. Example: InternalRef 100 with two cautions becomes 102.
        GGlobal.SOperation.InternalRef += _ChooseSupportCountCaution
        Return True

    End Function

    ''' <summary>
    ''' The -2 value is what the early check in ChooseSupport tests, so a marked operation is
    ''' skipped by later calls. The change is saved in update mode, committed only when GCommit is
    ''' set.
    ''' </summary>
    Private Sub MakeOperationNotPrintable(ByVal sope As GSale.GSOperation, ByVal GCommit As Boolean)
        sope.NumberOfPrinted = -2
        MGUISale.AddNewUpdateSOperation(sope, GDeclaration.EAddNewUpdateSOperation.EUpdateMode, GCommit)
    End Sub

    ''' <summary>
    ''' Reads the source operation's support record with order 1 and resolves it as a print (not
    ''' cancel) support. Returns Nothing when there is no operation, no such record, or no valid
    ''' print support.
    ''' </summary>
    Private Shared Function GetSupportSourceSaleOpe(ByVal sope As GSale.GSOperation) As GData.GPrintSupport

        If sope Is Nothing Then Return Nothing
        Dim permission As New GSale.GSSaleSupport
        If Not sope.FindSSaleSupport(1, permission) Then
            Return Nothing
        End If
        Dim support As GData.GPrintSupport = GData.GPrintSupport.FindValidPrintSupport(New GBasic.GCodeAndCompany(permission.SupportCode.Value, permission.CompanyCode.Value), GDevice.GDeclaration.SupportTypeEnum.Support)
        Return support
    End Function

    ''' <summary>
    ''' Same lookup as GetSupportSourceSaleOpe, but the support record is found through the
    ''' permission's Id.
    ''' </summary>
    Private Shared Function GetSuppportFromPermission(ByVal permission As GSDControl.PermissionView) As GData.GPrintSupport
        Dim salePermission As New GSale.GSSaleSupport
        If Not GSaleGSLGlobal_definst.GSL.FindSSaleSupportFromUPID(permission.Id, salePermission) Then
            Return Nothing
        End If
        Dim support As GData.GPrintSupport = GData.GPrintSupport.FindValidPrintSupport(New GBasic.GCodeAndCompany(salePermission.SupportCode.Value, salePermission.CompanyCode.Value), GDevice.GDeclaration.SupportTypeEnum.Support)
        Return support
    End Function

    ''' <summary>
    ''' A binary chip maps to Paper, any other chip type to Card, and a missing or differently typed
    ''' data carrier to All, which disables media filtering.
    ''' </summary>
    Private Shared Function GetCancellationMediaType(ByVal permission As GSDControl.PermissionView) As GDevice.GDeclaration.MediaTypeEnum
        If permission IsNot Nothing AndAlso permission.DataCarrierId IsNot Nothing AndAlso TypeOf (permission.DataCarrierId) Is GSDControl.DataCarrierIdView Then
            If CType(permission.DataCarrierId, GSDControl.DataCarrierIdView).ChipType = GDevice.GDeclaration.EChipType.Binary Then
                Return GDevice.GDeclaration.MediaTypeEnum.Paper
            Else
                Return GDevice.GDeclaration.MediaTypeEnum.Card
            End If
        Else
            Return GDevice.GDeclaration.MediaTypeEnum.All
        End If
    End Function

    ''' <summary>
    ''' Copies the printer, paper source and paper from the chosen print support into a new support
    ''' record for the operation. The quantity is stored as an absolute value. The duplicate flag is
    ''' set when any of these is set: the support's flag, the ticket's flag (Duplicate for sales,
    ''' CDuplicate for cancels), or the caller's flag. Returns whatever AddNewSSaleSupport returns.
    ''' </summary>
    Private Function MakeSaleSupportSimple(ByVal sope As GSale.GSOperation, ByVal numorder As Short, ByVal qty As Short, ByVal ps As GData.GPrintSupport, ByVal withCaution As Boolean, ByVal withDuplicate As Boolean, ByVal gcommit As Boolean) As Boolean

        ' Make GSale.GSSaleSupport
        Dim newSSaleSupport As New GSale.GSSaleSupport
        newSSaleSupport.NumOrder = numorder
        newSSaleSupport.Quantity = CShort(Math.Abs(qty))
        newSSaleSupport.LocalPrinterCode = ps.Printer.LocalPrinterCode
        newSSaleSupport.DistantPrinterCode = ps.Printer.DistantPrinterCode
        newSSaleSupport.PrinterTypeCode = CByte(ps.Printer.PrinterTypeCode)
        newSSaleSupport.SupportCode.Value = ps.Support.Code.Value
        newSSaleSupport.PaperSource = CInt(ps.PrinterSource.Value)
        ' Without a device paper the paper code keeps its default value.
        If (ps.DevPaper IsNot Nothing) Then
            newSSaleSupport.PaperCode.Value = ps.DevPaper.PaperCode.Value
        End If

        If GSaleGSLGlobal_definst.GSL.IsCancelOperation(sope.OperationType) = False Then
            newSSaleSupport.Duplicate.Value = ps.Support.Duplicate.Value Or GDataGDGlobal_definst.GD.TicketToEdit.Duplicate.Value Or withDuplicate
        Else
            newSSaleSupport.Duplicate.Value = ps.Support.Duplicate.Value Or GDataGDGlobal_definst.GD.TicketToEdit.CDuplicate.Value Or withDuplicate
        End If

        ' The caution is created before the support record is added, and its result is ignored, so
        ' a failed caution does not stop support creation.
        If withCaution Then
            AddCaution(ps, newSSaleSupport.NumOrder, newSSaleSupport.Quantity)
        End If
        Return sope.AddNewSSaleSupport(newSSaleSupport, gcommit)

    End Function

    ''' <summary>
    ''' Works on GGlobal.SOperation, not on the operation passed to ChooseSupport, and returns False
    ''' without doing anything unless that global operation is a sale or voucher type. The support
    ''' must also name a caution ticket that can be found.
    ''' </summary>
    Private Function AddCaution(ByVal ps As GData.GPrintSupport, numOrder As Integer, qty As Short) As Boolean

        '--------------------------------------------------------------------------------
        ' But : Créer l'opération caution
        '--------------------------------------------------------------------------------

        Dim CautionSOpe As GSale.GSOperation
        Dim Ticket As GData.GTicket
        Dim Price As GBasic.GBDouble

        '1. Init
        '-------
        CautionSOpe = New GSale.GSOperation

        '2. Si c'est pas une operation de vente ou de retourtickets
        '----------------------------------------------------------
        If Not GSaleGSLGlobal_definst.GSL.IsSaleOperation(GGlobal.SOperation.OperationType) And Not GSaleGSLGlobal_definst.GSL.IsVoucherOperation(GGlobal.SOperation.OperationType) Then
            AddCaution = False
            Exit Function 'do nothing
        End If

        '3. if support don't have a caution => do nothing
        '------------------------------------------------
        If Trim(ps.Support.Ticket_Code.Value) = "" Then
            AddCaution = False 'do nothing
            Exit Function
        End If


        '4. find the ticket caution
        '--------------------------
        Ticket = New GData.GTicket
        If (GDataGDGlobal_definst.GD.FindTicket(ps.Support.Ticket_CompanyCode, ps.Support.Ticket_Code, ps.Support.Ticket_MinUnit.Value, Ticket) = False) Then
            'Possibilité de saisir un ticket sans caution associée
            AddCaution = False ' do nothing
            Exit Function
        End If

        '7. Make Caution (first part) in Object sCautionSOpe
        '--------------------------------------------
        If GSaleGSLGlobal_definst.GSL.IsLinkOperation(GGlobal.SOperation.OperationType) Then
            ' A linked operation passes on its own main reference, so the caution attaches to the
            ' same main operation; otherwise the current operation is the main one.
            CautionSOpe.MainInternalRef = GGlobal.SOperation.MainInternalRef
        Else
            CautionSOpe.MainInternalRef = GGlobal.SOperation.InternalRef
        End If
        CautionSOpe.CautionInternalRef = GGlobal.SOperation.InternalRef

        ' The counter is incremented first, so the first caution gets InternalRef+1 and the second
        ' InternalRef+2.
        _ChooseSupportCountCaution += 1

        CautionSOpe.InternalRef = GGlobal.SOperation.InternalRef + _ChooseSupportCountCaution
        CautionSOpe.TransactionCode = GGlobal.SOperation.TransactionCode
        CautionSOpe.OperationType = GSaleGSLGlobal_definst.GSL.LinkToMainOperation((GGlobal.SOperation.OperationType))
        CautionSOpe.TicketCompanyCode.Value = Ticket.CompanyCode.Value
        CautionSOpe.TicketCode.Value = Ticket.Code.Value
        CautionSOpe.TicketMinUnit = Ticket.MinUnit
        CautionSOpe.TicketLabel.Value = Ticket.Label.Value
        ' The support order is stored negated, so a caution made for order 2 gets -2.
        CautionSOpe.NumFirstTicket = -(numOrder)
        CautionSOpe.ContractCustomerCode.Value = GGlobal.SOperation.ContractCustomerCode.Value
        CautionSOpe.Voucher.Value = GGlobal.SOperation.Voucher.Value
        CautionSOpe.PriceGroupCode.Value = GGlobal.SOperation.PriceGroupCode.Value

        ' Both counters are set to -2, so the caution operation itself is treated as not
        ' printable.
        CautionSOpe.NumberOfPrinted = -2
        CautionSOpe.NumberOfDuplicate = -2
        CautionSOpe.Usage = Ticket.MinUnit
        CautionSOpe.Quantity = qty 'Qty sale or caution cancellation
        CautionSOpe.LinkQuantity = 1
        CautionSOpe.Label.Value = vbCrLf & Ticket.Label.Value
        CautionSOpe.StartValidityDate.Value = GGlobal.SOperation.StartValidityDate.Value
        CautionSOpe.EndValidityDate.Value = GGlobal.SOperation.EndValidityDate.Value
        CautionSOpe.CurrencyCode.Value = GGlobal.SOperation.CurrencyCode.Value
        Price = New GBasic.GBDouble

        ' The price is looked up at the operation's start validity date in the main currency.
        ' Example: price 5 with quantity 3 gives amount 15; with no price found, both price and
        ' amount are 0.
        If MyPriceGroup.FindPriceWithDate(Ticket, Ticket.MinUnit, GDataGDGlobal_definst.GD.MainCurrency.Code, CautionSOpe.StartValidityDate, Price) Then
            CautionSOpe.TicketPrice.Value = Price.Value
            CautionSOpe.Amount.Value = Price.Value * CautionSOpe.Quantity
        Else
            CautionSOpe.TicketPrice.Value = 0
            CautionSOpe.Amount.Value = 0
        End If
        CautionSOpe.CurrencyAmount.Value = CautionSOpe.Amount.Value

        ' Cancel-type cautions show the negated amount in their label, while the stored amount
        ' stays positive.
        If GSaleGSLGlobal_definst.GSL.IsCancelOperation(CautionSOpe.OperationType) Then
            CautionSOpe.Amountlabel.Value = GDataGDGlobal_definst.GD.MainCurrency.FormatCurr(-CautionSOpe.Amount.Value)
        Else
            CautionSOpe.Amountlabel.Value = GDataGDGlobal_definst.GD.MainCurrency.FormatCurr(CautionSOpe.Amount.Value)
        End If

        ' A tax rate that cannot be found for today's date becomes 0 instead of failing.
        If (Not GDataGDGlobal_definst.GD.FindTaxRate(Ticket.CompanyCode, Ticket.TaxCode, New GBasic.GBDate(Now), CautionSOpe.TaxRate)) Then
            CautionSOpe.TaxRate.Value = 0
        End If

        SetClient(CautionSOpe)
        SetOrder(CautionSOpe)

        ' The caution is added in add mode without committing. On failure, False is returned
        ' before loyalty-card information is added, but the counter has already been incremented.
        If MGUISale.AddNewUpdateSOperation(CautionSOpe, GDeclaration.EAddNewUpdateSOperation.EAddNewMode, False) = False Then
            AddCaution = False
            Exit Function
        End If
        If SMClient.AddMoreInfoLoyaltyCard(CautionSOpe, False) = False Then
            Return False
        End If
        Return True
    End Function
End Class
