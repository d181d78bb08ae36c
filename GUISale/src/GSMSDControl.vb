''' <summary>
''' Reads the permissions on a card through a permission-capable reader and lets the cashier act on
''' them: recycle the whole card, or recycle, cancel, refund or reload chosen permissions.
''' ViewSupport is the entry point. It rereads the card for as long as the display asks to retry,
''' then routes to one action. Cancel, refund and reload show a dialog for each permission, load the
''' shared SOperation and sale form context from its output, add a sale line, and restore the ticket
''' and price group context at the end. Recycling builds a device request, polls it until it leaves
''' its active states, and reports the outcome.
''' </summary>
Friend Class GSMSDControl

    ''' <summary>
    ''' Message identifiers passed with 45 to MMessage.FindMessage. Values start at 4 and rise by
    ''' one, so ERecycleQuantity is 5, EWaitRecycle is 15, MediumForRecycling is 16 and
    ''' ERecycleSuccessful is 17. Inserting or reordering members shifts every later value and so
    ''' the message it selects.
    ''' </summary>
    Private Enum EGSMSDControl
        ERecycleStopped = 4
        ERecycleQuantity
        EDataNotFound
        ETicketCode
        ETicketParameters
        EPriceGroupCode
        EStartValidity
        ETicketNumber
        ENotValidReader
        EWaitView
        EWaitErase
        EWaitRecycle
        MediumForRecycling
        ERecycleSuccessful
    End Enum

    ''' <summary>
    ''' True only for an operation whose NumberOfPrinted is negative. The refund, reload and cancel
    ''' builders in this class set NumberOfPrinted to -1, so their lines qualify, while a line with
    ''' 0 or more printed does not.
    ''' </summary>
    Public Function OKDeleteSale(ByRef LastOperation As GSale.GSOperation) As Boolean
        OKDeleteSale = (LastOperation.NumberOfPrinted < 0)
    End Function

    Public Sub ViewSupport(ByVal SSupportView As GData.GViewSupport, ByVal frmList As System.Windows.Forms.Form)
        Dim MyReader As GDevice.GReader
        Dim Answer As GSDControl.IReaderPermission.ReadPermissionData
        Dim MyReaderPermission As GSDControl.IReaderPermission
        Dim SelectedPermissions As GSDControl.GPermissionCollection
        Dim action As GWGSDControl.GDeclaration.DisplayActionEnum

        MyReader = SSupportView.Reader

        ' In NoCare mode a sheet-feeder reader gets only the NoCare display, and no read, dialog
        ' or action follows. Other reader types still go through the read below, even in NoCare
        ' mode.
        If UI.NoCare And MyReader.ReaderType.Code = GDevice.GDeclaration.EReaderType.ESheetFeeder Then
            frmGetSupport.DisplaySaleNoCare()

        Else
            ' The driver must implement IReaderPermission because the read and EndReadPermission
            ' below go through that interface. Otherwise the cashier gets a warning titled with
            ' the reader name and code, and nothing is read.
            If MyReader.ReaderDriver Is Nothing OrElse Not TypeOf MyReader.ReaderDriver Is GSDControl.IReaderPermission Then
                MsgBox(MMessage.FindMessage(45, EGSMSDControl.ENotValidReader), MsgBoxStyle.Exclamation, MyReader.ReaderName & " (" & MyReader.ReaderCode & ")")
                Exit Sub
            Else
                MyReaderPermission = MyReader.ReaderDriver
                frmSale.DefInstance.SetStatusBarText(MMessage.FindMessage(45, EGSMSDControl.EWaitView))
                ' Each pass rereads the card, ends the read, clears the wait cursor and status
                ' text, and shows the result. The loop repeats only while the display returns
                ' EDARetry.
                Do
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                    Answer = GACPermission.GGACPermission.ReadPermissions(MyReaderPermission, UI.CompanyCode.Value, SSupportView.ReaderSource.Value, True)
                    ' Called after every read and before the display, so the read is ended before
                    ' the cashier is asked anything.
                    MyReaderPermission.EndReadPermission(0)
                    frmSale.DefInstance.SetStatusBarText("")
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                    ' SelectedPermissions is passed by reference and filled by the display. The
                    ' cancel and refund flags come from the cashier rights checked further down.
                    action = Display(Answer, IsPermCancelAllowed(), IsPermRefundAllowed(), SelectedPermissions)
                    If Not frmList Is Nothing Then
                        frmList.Refresh()
                    End If
                    frmSale.DefInstance.Refresh()
                Loop While action = GWGSDControl.GDeclaration.DisplayActionEnum.EDARetry
                ' Whole-card recycling runs without any selection. Every other action needs at
                ' least one selected permission, so a missing or empty selection does nothing.
                If action = GWGSDControl.GDeclaration.DisplayActionEnum.EDARecycle Then
                    RecycleOne(Answer, frmList)
                ElseIf Not SelectedPermissions Is Nothing AndAlso SelectedPermissions.Count <> 0 Then
                    Select Case action
                        Case GWGSDControl.GDeclaration.DisplayActionEnum.EDARecyclePerm
                            RecyclePermission(Answer, SelectedPermissions, SSupportView)
                        Case GWGSDControl.GDeclaration.DisplayActionEnum.EDACancelPerm
                            CancelPermissions(Answer, SelectedPermissions, frmList)
                        Case GWGSDControl.GDeclaration.DisplayActionEnum.EDARefundPerm
                            RefundPermissions(SSupportView, Answer, SelectedPermissions, frmList)
                        Case GWGSDControl.GDeclaration.DisplayActionEnum.EDAReloadPerm
                            ReloadPermissions(Answer, SelectedPermissions, frmList)
                    End Select
                    ' The status text is cleared after any of the four permission actions,
                    ' whatever their outcome.
                    frmSale.DefInstance.SetStatusBarText("")
                End If
            End If
        End If
    End Sub

    Private Sub RecycleOne(ByVal Answer As GSDControl.IReaderPermission.ReadPermissionData, ByVal frmList As System.Windows.Forms.Form)
        Dim SourceCard As GData.GPrintSupport = MGUISale.GetFrontKeycardSupport
        Dim SupportMedia As GData.GPrintSupport
        Dim SupportMedias As GData.GPrintSupports

        SupportMedias = GData.GPrintSupport.GetSupports(GDevice.GDeclaration.SupportTypeEnum.EKeycard)
        ' Lists every keycard support and preselects the front keycard support. Nothing means the
        ' picker was cancelled, and nothing is recycled.
        SupportMedia = frmSupport.SelectSupport(MMessage.FindMessage(45, EGSMSDControl.MediumForRecycling), _
                                           SupportMedias, SourceCard)

        If Not SupportMedia Is Nothing Then
            If Not frmList Is Nothing Then
                frmList.Refresh()
            End If
            frmSale.DefInstance.Refresh()

            ' Passes the serial number and chip id for checking but no permissions, so
            ' RecycleSupport also writes the recycled keycard records.
            RecycleSupport(SupportMedia, Answer.SerialNumberAndChipId)
        End If
    End Sub

    Private Sub RecyclePermission(ByVal ReadData As GSDControl.IReaderPermission.ReadPermissionData, ByVal SelectedPermissions As GSDControl.GPermissionCollection, ByVal viewSupport As GData.GViewSupport)
        Dim SourceCard As GData.GPrintSupport
        Dim SupportMedias As GData.GPrintSupports

        ' For a sheet feeder the support is built directly from the viewed support, the reader's
        ' printer and the read source, without asking. Other readers prompt for a keycard support,
        ' with the default external contactless one preselected.
        If viewSupport.Reader.ReaderType.Code = GDevice.GDeclaration.EReaderType.ESheetFeeder Then
            SourceCard = New GData.GPrintSupport(viewSupport.Support, viewSupport.Reader.Printer, viewSupport.ReaderSource)
        Else
            SupportMedias = GData.GPrintSupport.GetSupports(GDevice.GDeclaration.SupportTypeEnum.EKeycard)
            SourceCard = frmSupport.SelectSupport(MMessage.FindMessage(45, EGSMSDControl.MediumForRecycling), _
                                               SupportMedias, MGUISale.DefaultExternalContactlessSupport)
            ' Cancelling the picker abandons the recycle.
            If SourceCard Is Nothing Then
                Exit Sub
            End If
        End If

        ' Because permissions are passed, RecycleSupport serializes them into the request and does
        ' not write recycled keycard records.
        RecycleSupport(SourceCard, ReadData.SerialNumberAndChipId, SelectedPermissions.ToArray())
    End Sub

    ''' <summary>
    ''' Returns True when any row returned by query reqPG has a tCode that, once trimmed, equals
    ''' PGCode ignoring case. For example, "ADULT " matches "adult". A failed query or no match
    ''' returns False. The result set is closed on both the match path and the end-of-data path.
    ''' </summary>
    Private Function CheckPriceGroup(ByVal PGCode As String, ByVal reqPG As String) As Boolean
        Dim RS As GBasic.GMDBResultSet

        RS = Nothing
        If GDataGDGlobal_definst.GD.ExecuteQueryWithResultNoNbr(reqPG, RS) Then
            Do Until RS.EOF
                If String.Compare(CStr(RS.rdoColumns("tCode").Value).Trim(), PGCode, True) = 0 Then
                    RS.Close()
                    Return True
                End If
                RS.MoveNext()
            Loop
            RS.Close()
        End If
        Return False
    End Function

    Private Sub RefundPermissions(ByVal viewSupport As GData.GViewSupport, ByVal ReadData As GSDControl.IReaderPermission.ReadPermissionData, ByVal SelectedPermissions As GSDControl.GPermissionCollection, ByVal frmList As System.Windows.Forms.Form)
        Dim P As GSDControl.PermissionView
        Dim Ret As Boolean
        Dim rowNumber As Double

        ' Taken once before the loop, so every wait inside it uses the same row number, the one
        ' after the last operation before the first refund.
        rowNumber = SOperation.InternalRef + 1

        ' Each selected permission is handled on its own: a cancelled dialog skips that permission
        ' and the loop goes on.
        For Each P In SelectedPermissions
            Ret = FindDataRefundFromPermission(P, ReadData.PersoClient)
            frmSale.DefInstance.Refresh()

            If Ret Then
                ' Adds the refund line with the viewed support code and the card serial and chip
                ' id, immediate ticket edit and no ticket link. SOperation must already hold the
                ' values set by FindDataRefundFromPermission.
                frmSale.DefInstance.BasicAddSale(False, False, GDeclaration.EEditTicketMode.ForceImmediate, GDeclaration.ELinkTicketMode.ELTMNoLinkTicket, False, viewSupport.Support.Code.Value, ReadData.SerialNumberAndChipId, P)
                If Not frmList Is Nothing Then
                    frmList.Refresh()
                End If
                frmSale.DefInstance.Refresh()
                MGUISale.WaitUntilRequestsInProcess(True, rowNumber)

                ' Sets the operation type back to sale and updates the transaction before the next
                ' permission reuses SOperation.
                frmSale.DefInstance.UpdateOperationType(GSale.GDeclaration.EOperation.EOSale, True)
                frmSale.DefInstance.UpdateSOperationTransaction(True)
            End If
        Next P

        ' Clears the ticket code and reapplies the price group once after all permissions, even if
        ' every dialog was cancelled.
        ResetSaleContext()
    End Sub

    Private Sub ReloadPermissions(ByVal ReadData As GSDControl.IReaderPermission.ReadPermissionData, ByVal SelectedPermissions As GSDControl.GPermissionCollection, ByVal frmList As System.Windows.Forms.Form)
        Dim P As GSDControl.PermissionView
        Dim Ret As Boolean
        Dim rowNumber As Double

        ' The same single snapshot of the next internal reference as in the refund flow.
        rowNumber = SOperation.InternalRef + 1

        For Each P In SelectedPermissions
            Ret = FindDataReloadFromPermission(P, ReadData.PersoClient)
            frmSale.DefInstance.Refresh()

            If Ret Then
                Dim linkTicketMode As GDeclaration.ELinkTicketMode
                ' Reload lines get the default ticket link only when the current access control
                ' supports ELinkContractWithPerso; otherwise they get no link.
                If GSDControl.GAccessControl.CurrentAccessControl.IsAccessControlFeatureSupported(GSDControl.GAccessControl.AccessControlFeaturesEnum.ELinkContractWithPerso) Then
                    linkTicketMode = GDeclaration.ELinkTicketMode.ELTMDefault
                Else
                    linkTicketMode = GDeclaration.ELinkTicketMode.ELTMNoLinkTicket
                End If
                ' Unlike refund, the reload line is added with True as the first argument and an
                ' empty support code.
                frmSale.DefInstance.BasicAddSale(True, False, GDeclaration.EEditTicketMode.ForceImmediate, linkTicketMode, False, "", ReadData.SerialNumberAndChipId, P)
                If Not frmList Is Nothing Then
                    frmList.Refresh()
                End If
                frmSale.DefInstance.Refresh()
                MGUISale.WaitUntilRequestsInProcess(True, rowNumber)

                frmSale.DefInstance.UpdateOperationType(GSale.GDeclaration.EOperation.EOSale, True)
                frmSale.DefInstance.UpdateSOperationTransaction(True)

            End If
        Next P

        ResetSaleContext()
    End Sub

    ''' <summary>
    ''' Shows the refund dialog for one permission. On confirmation it switches the client, contract
    ''' customer, price group and ticket to the dialog output and fills SOperation as a negative
    ''' sale. A cancelled dialog returns False and leaves SOperation untouched.
    ''' </summary>
    Private Function FindDataRefundFromPermission(ByVal P As GSDControl.PermissionView, ByRef PersoClient As GDevice.GPersoClient) As Boolean
        Dim fSDRefund As New frmSDRefund
        Dim OutData As New GDeclaration.OutDataPermission

        If fSDRefund.ShowMe(P, OutData) = False Then
            Return False
        End If

        ' The context is changed before SOperation is filled, so the sale form's ticket and price
        ' group match the values written below.
        ChangeSaleContext(OutData)

        With SOperation
            .OperationType = GSale.GDeclaration.EOperation.EOSale
            .TicketCompanyCode.Value = OutData.Ticket.CompanyCode.Value
            .TicketCode.Value = OutData.Ticket.Code.Value
            .Usage = OutData.TicketUsage
            .TicketMinUnit = OutData.Ticket.MinUnit
            .TicketLabel.Value = OutData.Ticket.Label.Value
            .NumFirstTicket = 0
            .PriceGroupCode.Value = OutData.PriceGroup.Code.Value
            .Quantity = 1
            .NumberOfPrinted = -1
            ' A refund negates units and price. A dialog result of 3 units at 25 gives
            ' NumberOfUnit -3, TicketPrice -25, and Amount and CurrencyAmount -25.
            .NumberOfUnit = -OutData.NumberOfUnit

            .StartValidityDate.Value = OutData.StartValidityDate
            ' The end date comes from the price group, start date and usage. If that calculation
            ' fails, the end date is set to null rather than left at an earlier value.
            If Not OutData.Ticket.CalculateStopValidityDateInPG(OutData.PriceGroup, .StartValidityDate, .Usage, .EndValidityDate) Then
                .EndValidityDate.SetDateNull()
            End If
            ' The line label is the formatted start date, a line break, then the ticket label.
            .Label.Value = .StartValidityDate.DateFormatString() & vbCrLf & OutData.Ticket.Label.Value
            .CurrencyCode.Value = SOperation.CurrencyCode.Value
            .TicketPrice.Value = -OutData.Price
            .Amount.Value = .TicketPrice.Value
            .CurrencyAmount.Value = .Amount.Value
            .Amountlabel.Value = GDataGDGlobal_definst.GD.MainCurrency.FormatCurr(.Amount.Value)
            ' Client fields are copied only when a current client exists; otherwise they keep what
            ' SOperation already held.
            If Not GGCLientGGCGlobal_definst.GGC.Client Is Nothing Then
                .ClientCode.Value = GGCLientGGCGlobal_definst.GGC.Client.Code.Value
                .ClientCompanyCode.Value = GGCLientGGCGlobal_definst.GGC.Client.CompanyCode.Value
            End If
            ' Reset to 0 first, so a lookup that leaves the value unchanged gives a zero rate
            ' rather than the previous line's rate. The lookup uses the ticket company, the ticket
            ' tax code and the current date.
            .TaxRate.Value = 0
            GDataGDGlobal_definst.GD.FindTaxRate(.TicketCompanyCode, OutData.Ticket.TaxCode, New GBasic.GBDate(Now), .TaxRate)

        End With

        Return True
    End Function

    ''' <summary>
    ''' Same flow as the refund builder but with the reload dialog, and units and price stay
    ''' positive: 3 units at 25 give NumberOfUnit 3 and Amount 25. A cancelled dialog returns False
    ''' with no context change.
    ''' </summary>
    Private Function FindDataReloadFromPermission(ByVal P As GSDControl.PermissionView, ByVal PersoClient As GDevice.GPersoClient) As Boolean
        Dim fSDRefund As New frmSDReload
        Dim OutData As New GDeclaration.OutDataPermission

        Dim Ret As Boolean

        Ret = fSDRefund.ShowMe(P, OutData)
        If Ret = True Then
            ChangeSaleContext(OutData)

            With SOperation
                .NumberOfUnit = OutData.NumberOfUnit
                .OperationType = GSale.GDeclaration.EOperation.EOSale
                .TicketCompanyCode.Value = OutData.Ticket.CompanyCode.Value
                .TicketCode.Value = OutData.Ticket.Code.Value
                .Usage = OutData.TicketUsage
                .TicketMinUnit = OutData.Ticket.MinUnit
                .TicketLabel.Value = OutData.Ticket.Label.Value
                .NumFirstTicket = 0
                .PriceGroupCode.Value = OutData.PriceGroup.Code.Value
                .Quantity = 1
                .NumberOfPrinted = -1

                .StartValidityDate.Value = OutData.StartValidityDate
                If Not OutData.Ticket.CalculateStopValidityDateInPG(OutData.PriceGroup, .StartValidityDate, .Usage, .EndValidityDate) Then
                    .EndValidityDate.SetDateNull()
                End If
                .Label.Value = .StartValidityDate.DateFormatString() & vbCrLf & OutData.Ticket.Label.Value
                .CurrencyCode.Value = SOperation.CurrencyCode.Value
                .TicketPrice.Value = OutData.Price
                .Amount.Value = .TicketPrice.Value
                .CurrencyAmount.Value = .Amount.Value
                .Amountlabel.Value = GDataGDGlobal_definst.GD.MainCurrency.FormatCurr(.Amount.Value)
                If Not GGCLientGGCGlobal_definst.GGC.Client Is Nothing Then
                    .ClientCode.Value = GGCLientGGCGlobal_definst.GGC.Client.Code.Value
                    .ClientCompanyCode.Value = GGCLientGGCGlobal_definst.GGC.Client.CompanyCode.Value
                End If
                .TaxRate.Value = 0
                GDataGDGlobal_definst.GD.FindTaxRate(.TicketCompanyCode, OutData.Ticket.TaxCode, New GBasic.GBDate(Now), .TaxRate)

            End With
        End If

        Return Ret

    End Function

    ''' <summary>
    ''' For each selected permission, shows the cancel dialog, adds a cancel line with the default
    ''' ticket link, attaches the permission id and card serial to it, then returns the operation
    ''' type to sale. The ticket context is reset once at the end.
    ''' </summary>
    Private Sub CancelPermissions(ByVal ReadData As GSDControl.IReaderPermission.ReadPermissionData, ByVal SelectedPermissions As GSDControl.GPermissionCollection, ByVal frmList As System.Windows.Forms.Form)
        Dim P As GSDControl.PermissionView
        Dim Ret As Boolean
        Dim uselessEditionMessage As GSale.GSOperation
        Dim rowNumber As Double
        Dim idOperationAddedBeforeSerialNumber As Double

        uselessEditionMessage = New GSale.GSOperation
        rowNumber = SOperation.InternalRef + 1
        For Each P In SelectedPermissions
            Ret = FindDataCancelFromPermission(P, ReadData.PersoClient)
            frmSale.DefInstance.Refresh()

            If Ret Then
                ' Captured as the next internal reference just before the line is added, so
                ' AddSerialNumberAndUPID below targets the operation that BasicAddSale creates for
                ' this permission.
                idOperationAddedBeforeSerialNumber = SOperation.InternalRef + 1
                frmSale.DefInstance.BasicAddSale(True, False, GDeclaration.EEditTicketMode.ForceImmediate, GDeclaration.ELinkTicketMode.ELTMDefault, True, "", ReadData.SerialNumberAndChipId, P)
                If Not frmList Is Nothing Then
                    frmList.Refresh()
                End If
                frmSale.DefInstance.Refresh()
                ' Must follow BasicAddSale, because it refers to the operation that call added.
                frmSale.DefInstance.AddSerialNumberAndUPID(P.Id, ReadData.SerialNumberAndChipId, idOperationAddedBeforeSerialNumber)
                MGUISale.WaitUntilRequestsInProcess(True, rowNumber)

                frmSale.DefInstance.UpdateOperationType(GSale.GDeclaration.EOperation.EOSale, True)
                frmSale.DefInstance.UpdateSOperationTransaction(True)
            End If
        Next P

        ResetSaleContext()
    End Sub

    ''' <summary>
    ''' Applies the dialog's client and contract customer choices, then puts its price group and
    ''' ticket on the sale form. Each builder calls this before filling SOperation.
    ''' </summary>
    Private Sub ChangeSaleContext(ByVal OutData As GDeclaration.OutDataPermission)
        'Changement du client et/ou du contrat associé
        SMSDControl.ChangeClient(OutData.B2C)
        ' A null contract customer, or one without order entry or a voucher count, clears the
        ' voucher (see ChangeContractCustomer).
        SMSDControl.ChangeContractCustomer(OutData.B2B, OutData.Voucher)

        frmSale.DefInstance.MyPriceGroup = OutData.PriceGroup
        frmSale.DefInstance.MyTicket = OutData.Ticket
    End Sub

    ''' <summary>
    ''' Empties the ticket code and reapplies the price group code already in SOperation, which
    ''' after a permission action is the last confirmed permission's price group.
    ''' </summary>
    Private Sub ResetSaleContext()
        SOperation.TicketCode.Value = ""
        frmSale.DefInstance.UpdatePriceGroupCode(SOperation.PriceGroupCode.Value, True)
    End Sub

    ''' <summary>
    ''' Builds a cancel line with type EOCancel and NumberOfUnit 0. Cash desk, usage and control
    ''' ticket number come from the permission itself rather than the dialog, and the price from the
    ''' dialog is kept positive. A cancelled dialog returns False with no change.
    ''' </summary>
    Private Function FindDataCancelFromPermission(ByVal P As GSDControl.PermissionView, ByVal PersoClient As GDevice.GPersoClient) As Boolean
        Dim fSDCancel As New frmSDCancel
        Dim OutData As New GDeclaration.OutDataPermission

        If fSDCancel.ShowMe(P, OutData) = False Then
            Return False
        End If

        ChangeSaleContext(OutData)

        With SOperation
            .OperationType = GSale.GDeclaration.EOperation.EOCancel
            .CashDeskCode.Value = P.CashDeskCode
            .TicketCompanyCode.Value = OutData.Ticket.CompanyCode.Value
            .TicketCode.Value = OutData.Ticket.Code.Value
            .Usage = P.TicketUsage
            .TicketMinUnit = OutData.Ticket.MinUnit
            .TicketLabel.Value = OutData.Ticket.Label.Value
            .NumFirstTicket = 0
            .NumControlTicket = P.TicketNumber
            .PriceGroupCode.Value = OutData.PriceGroup.Code.Value
            .Quantity = 1
            .NumberOfPrinted = -1
            .NumberOfUnit = 0

            .StartValidityDate.Value = OutData.StartValidityDate
            If Not OutData.Ticket.CalculateStopValidityDateInPG(OutData.PriceGroup, .StartValidityDate, .Usage, .EndValidityDate) Then
                .EndValidityDate.SetDateNull()
            End If
            .Label.Value = .StartValidityDate.DateFormatString() & vbCrLf & OutData.Ticket.Label.Value
            .CurrencyCode.Value = SOperation.CurrencyCode.Value
            .TicketPrice.Value = OutData.Price
            .Amount.Value = .TicketPrice.Value
            .CurrencyAmount.Value = .Amount.Value
            .Amountlabel.Value = GDataGDGlobal_definst.GD.MainCurrency.FormatCurr(.Amount.Value)
            If Not GGCLientGGCGlobal_definst.GGC.Client Is Nothing Then
                .ClientCode.Value = GGCLientGGCGlobal_definst.GGC.Client.Code.Value
                .ClientCompanyCode.Value = GGCLientGGCGlobal_definst.GGC.Client.CompanyCode.Value
            End If
            .TaxRate.Value = 0
            GDataGDGlobal_definst.GD.FindTaxRate(.TicketCompanyCode, OutData.Ticket.TaxCode, New GBasic.GBDate(Now), .TaxRate)

        End With

        Return True
    End Function

    ''' <summary>
    ''' Cancel is offered only when control ticket numbers are in use and the cashier has
    ''' SSCancelByCard. And evaluates both sides, so the right is checked even when the setting is
    ''' off.
    ''' </summary>
    Private Function IsPermCancelAllowed() As Boolean
        Return GDataGDGlobal_definst.GD.GDConfig.UseControlTicketNumber.Value And UI.Cashier.Allow("SSCancelByCard")
    End Function

    ''' <summary>
    ''' Refund is offered on the SSRefund right alone.
    ''' </summary>
    Private Function IsPermRefundAllowed() As Boolean
        Return UI.Cashier.Allow("SSRefund")
    End Function

    ''' <summary>
    ''' Shows either the free-time card view, for the first ski free-time permission whose issuer
    ''' control id the free-time module accepts, or the general permission display. Only the general
    ''' display receives SelectedPermissions, so on the free-time path it stays as the caller passed
    ''' it.
    ''' </summary>
    Private Function Display(ByVal ReadData As GSDControl.IReaderPermission.ReadPermissionData, ByVal AllowPermCancel As Boolean, ByVal AllowPermRefund As Boolean, ByRef SelectedPermissions As GSDControl.GPermissionCollection) As GWGSDControl.GDeclaration.DisplayActionEnum
        Dim freetimeSkiPermission As GACSki370.GPermissionSkiFreetime = Nothing

        ' The scan is skipped when free time is not allowed or the read returned no permission
        ' list.
        If GGlobal.SMFreeTime.IsFreeTimeAllowed And Not ReadData.Permissions Is Nothing Then
            For Each p As GSDControl.PermissionView In ReadData.Permissions
                If TypeOf p Is GACSki370.GPermissionSkiFreetime Then
                    freetimeSkiPermission = p
                    ' A free-time permission from a rejected issuer is discarded and the scan
                    ' continues, so a later accepted one can still be chosen.
                    If GGlobal.SMFreeTime.IsCompanyIDOK(freetimeSkiPermission.IssuerControlId) Then
                        Exit For
                    End If
                    freetimeSkiPermission = Nothing
                End If
            Next
        End If

        If freetimeSkiPermission IsNot Nothing Then
            Return GGlobal.SMFreeTime.ShowCard(ReadData, freetimeSkiPermission)
        Else
            Return GWGSDControlGWGSDCGlobal_definst.GWGSDC.Display(ReadData, GGlobal.UI.Company.Code.Value, GGlobal.UI.Cashier, frmSale.DefInstance.MyPriceGroup, AllowPermCancel, AllowPermRefund, SelectedPermissions)
        End If
    End Function

    ''' <summary>
    ''' Recycles a card through a printer request. SerialNumberToCheck asks for a serial check, and
    ''' permissions limits the recycle to those permissions. The request is added, awaited, polled
    ''' until done and reported, then forced to success and removed from the in-process list.
    ''' </summary>
    Public Sub RecycleSupport(ByVal support As GData.GPrintSupport, ByVal Optional SerialNumberToCheck As String = Nothing, ByVal Optional permissions() As GSDControl.PermissionView = Nothing)
        Dim R As GDevice.GRequest
        Dim comparedSerialNumber As Boolean

        ' In NoCare mode no request is sent; only the NoCare display is shown.
        If GGlobal.UI.NoCare Then
            frmGetSupport.DisplaySaleNoCare()
            Exit Sub
        End If

        frmSale.DefInstance.SetStatusBarText(MMessage.FindMessage(45, EGSMSDControl.EWaitRecycle))

        R = New GDevice.GRequest
        R.RequestType = GDevice.GDeclaration.ERequestType.ERERecycle
        R.PaperSource = support.PrinterSource.Value
        R.Support = New GBasic.GCodeAndCompany(support.Support.Code.Value, support.Support.CompanyCode.Value)
        ' The code is made unique with the global internal reference. The polling loop below finds
        ' the request again by cash desk and this code.
        R.Code.Value = "Recycle" & CStr(GBasicGBGlobal_definst.GB.InternalRef)
        R.DistantPrinterCode = support.Printer.DistantPrinterCode
        R.LocalPrinterCode = support.Printer.LocalPrinterCode
        R.CompanyCode.Value = support.Support.CompanyCode.Value
        R.CashDeskCode.Value = GSaleGSLGlobal_definst.GSL.SCashState.CashDeskCode.Value
        R.CashDeskModelCode.Value = GSaleGSLGlobal_definst.GSL.SCashState.CashDeskModelCode.Value
        R.UserCode.Value = GSaleGSLGlobal_definst.GSL.SCashState.UserCode.Value
        ' Created paused. The sale fields are blank, quantity is 0, and both validity dates get
        ' the same fixed value.
        R.Status = GDevice.GDeclaration.ERequestStatus.ERSPaused
        R.StartValidityDate.Value = #1/1/2000#
        R.StopValidityDate.Value = #1/1/2000#
        R.IsSpecimen = False
        R.SerialNumber.Value = ""
        R.ContractCustomerCode.Value = ""
        R.PriceGroupCode.Value = ""
        R.ClientCode.Value = ""
        R.Quantity = 0
        comparedSerialNumber = False
        ' comparedSerialNumber records whether a serial check was asked for, and it decides which
        ' message appears at the end.
        If Not String.IsNullOrEmpty(SerialNumberToCheck) Then
            R.SerialNumberToCheck.Value = SerialNumberToCheck
            comparedSerialNumber = True
        End If

        ' The selected permissions are copied into a fresh response view and serialized into the
        ' request's raw permission data.
        If Not permissions Is Nothing Then
            Dim pRes As New GSDControl.PermissionResponseView
            pRes.Permissions = New GSDControl.GPermissionCollection
            For Each p As GSDControl.PermissionView In permissions
                pRes.Permissions.Add(p)
            Next
            R.PermissionsRawData = pRes.Serialize()
        End If

        ' If AddNew fails nothing further happens, and the wait text set above stays in the status
        ' bar.
        If R.AddNew() Then
            ' If treatment does not begin within the wait of 10, the local printer code is saved
            ' before DeleteWait and then used to stop the paused print. No message is shown in
            ' that case.
            If R.WaitUntilBeginningTreatingRequest(10) = False Then
                Dim LocalPrinterCode As Short = R.LocalPrinterCode
                R.DeleteWait()
                GDeviceGDevGlobal_definst.GDev.StopPausePrint(LocalPrinterCode)
            Else
                ' Polls every 250 ms while the request is paused, waiting, treating or preparing
                ' to cancel. Any other status, or the request no longer being found, ends the loop
                ' with R holding the last status read.
                Do
                    If GDeviceGDevGlobal_definst.GDev.FindRequestInProcess(GSaleGSLGlobal_definst.GSL.SCashState.CashDeskCode, R.Code, support.Printer.LocalPrinterCode, support.Printer.DistantPrinterCode, R) Then
                        Select Case R.Status
                            Case GDevice.GDeclaration.ERequestStatus.ERSPaused, GDevice.GDeclaration.ERequestStatus.ERSWaiting, GDevice.GDeclaration.ERequestStatus.ERSTreating, GDevice.GDeclaration.ERequestStatus.ERSPrepareToCancel
                                System.Threading.Thread.Sleep(250)
                            Case Else
                                Exit Do
                        End Select
                    Else
                        Exit Do
                    End If
                Loop

                ' Keycard records are written only for a whole-card recycle.
                If permissions Is Nothing Then AddNewUpdateRKeycard(R)

                Dim ReaderCardWasLost As Boolean = False
                Dim recycleStopped As Boolean = False

                ' Success flags nothing; a lost, retained or timed-out card sets
                ' ReaderCardWasLost; every other status sets recycleStopped.
                Select Case R.Status
                    Case GDevice.GDeclaration.ERequestStatus.ERSSuccess
                    Case GDevice.GDeclaration.ERequestStatus.ERSCardLost, GDevice.GDeclaration.ERequestStatus.ERSCardRetained, GDevice.GDeclaration.ERequestStatus.ERSTimoutExceed
                        ReaderCardWasLost = True
                    Case Else
                        recycleStopped = True
                End Select

                ' A stop shows the stopped message with status, status text and printed quantity.
                ' A lost card counts as a stop only when a serial was checked. Without a check it
                ' falls through to the plain quantity message, so a timeout with 2 printed shows
                ' only the quantity line with 2.
                If recycleStopped Or (comparedSerialNumber And ReaderCardWasLost) Then
                    MsgBox(MMessage.FindMessage(45, EGSMSDControl.ERecycleStopped) _
                        & vbNewLine & GDevice.GRequest.GetStatus(R.Status) & vbNewLine & R.StatusText _
                        & vbNewLine & vbNewLine & vbNewLine & MMessage.FindMessage(45, EGSMSDControl.ERecycleQuantity) & " " & CStr(R.NumberOfPrinted), MsgBoxStyle.OkOnly, Nothing)
                ElseIf comparedSerialNumber Then
                    MsgBox(MMessage.FindMessage(45, EGSMSDControl.ERecycleSuccessful), MsgBoxStyle.OkOnly, Nothing)
                Else
                    MsgBox(MMessage.FindMessage(45, EGSMSDControl.ERecycleQuantity) & " " & CStr(R.NumberOfPrinted), MsgBoxStyle.OkOnly, Nothing)
                End If
                ' Status is set to success before DeleteInProcess, whatever outcome was shown
                ' above.
                R.Status = GDevice.GDeclaration.ERequestStatus.ERSSuccess

                R.DeleteInProcess(False)

                frmSale.DefInstance.SetStatusBarText("")
            End If
        End If

    End Sub

    Private Function AddNewUpdateRKeycard(ByRef Request As GDevice.GRequest) As Boolean
        Dim I As Integer
        Dim ret As Boolean
        Dim RKeycard As GSale.GSRecycledKeycard

        RKeycard = New GSale.GSRecycledKeycard

        ret = True
        I = 1
        Do While I < Request.RRecycledKeycards.Count + 1 And ret
            RKeycard.CompanyCode.Value = GDataGDGlobal_definst.GD.CompanyCode.Value
            RKeycard.SCashState_InternalRef.Value = SOperation.SCashState_InternalRef.Value
            RKeycard.SerialNumber.Value = Request.RRecycledKeycards.Item(I)
            RKeycard.RecycledDate.Value = Now
            ret = RKeycard.AddNew(True)
            ' Raz clears the record so the single RKeycard object can be reused for the next
            ' serial.
            RKeycard.Raz()
            I += 1
        Loop

        AddNewUpdateRKeycard = ret

    End Function

    ''' <summary>
    ''' Sets the contract customer and voucher on SOperation. A null customer, or one with neither
    ''' order entry nor a voucher count, forces an empty voucher. The form update runs only when the
    ''' code or the voucher differs: the same customer with a new voucher still updates, while
    ''' identical values do nothing.
    ''' </summary>
    Public Sub ChangeContractCustomer(ByVal Customer As GData.GContractCustomer, ByVal voucher As String)
        Dim CustomerCode As String = String.Empty

        If Customer Is Nothing Then
            voucher = ""
        Else
            CustomerCode = Customer.Code.Value
            If Not (Customer.OrderEntry.Value Or Customer.NumberOfVoucher.Value) Then
                voucher = ""
            End If
        End If

        If SOperation.ContractCustomerCode.Value <> CustomerCode Or SOperation.Voucher.Value <> voucher Then
            ' The voucher is stored before the customer code update runs.
            SOperation.Voucher.Value = voucher
            frmSale.DefInstance.UpdateContractCustomerCode(CustomerCode, True)
        End If
    End Sub

    ''' <summary>
    ''' Replaces the global client only when the client code changes. A null client counts as an
    ''' empty code, so two null clients, or two clients with the same code, change nothing.
    ''' </summary>
    Public Sub ChangeClient(ByVal Client As GGCLient.GClient)
        'Sauvegarde avant le changement
        Dim ClientCode As String = String.Empty
        If Not Client Is Nothing Then
            ClientCode = Client.Code.Value
        End If

        Dim oldClientCode As String = String.Empty
        If (Not GGCLientGGCGlobal_definst.GGC.Client Is Nothing) Then
            oldClientCode = GGCLientGGCGlobal_definst.GGC.Client.Code.Value
        End If

        If ClientCode <> oldClientCode Then
            ' TapeEchap runs while the old client is still set, before the new one is assigned.
            SMClient.TapeEchap()
            GGCLientGGCGlobal_definst.GGC.Client = Client
        End If
    End Sub

End Class
