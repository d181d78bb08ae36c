' Manages the serial-number and additional-information records attached to sale operations, plus
' the link tickets and more-info prompts that follow adding a ticket on the sale form. Values move
' between print requests and operations as keyed records stored per NumOrder on a GSOperation:
' CTNUM holds the request's SerialNumber, PSRNM the permission serial number, UPID the
' PermissionUPID and OITID the OrderItemId. UpdateDuplicateRequest copies stored records back into
' a request, and the AddSerialNumber routines write a request's values into the matching
' operations. AddNewLinkTicket rebuilds the link ticket list for the current ticket and price
' group. AddNewMoreInfo gathers the extra data for each unit sold between
' StartEditingSSaleMoreInfos and StopEditingSSaleMoreInfos, and EndPrint returns the form to a
' no-sale state once printing ends.
Option Strict Off
Option Explicit On

Imports GUI
Imports GData
Imports GBasic
Imports GDevice
Imports GGCLient
Imports GSale

Partial Friend Class frmSale
    Inherits System.Windows.Forms.Form

    'Control variable

    Private Function BuildMessagePrintSupport(ByVal ps As GPrintSupport) As String
        ' Builds the suffix added to a print message. With no print support it adds nothing;
        ' otherwise it gives a leading space, the support label and the printer name in
        ' parentheses, such as " Label (Printer1)".
        If ps Is Nothing Then
            Return String.Empty
        Else
            Return " " & ps.Support.Label.Value & " (" & ps.Printer.PrinterName & ")"
        End If
    End Function

    ''' <summary>
    ''' Fills an empty request serial number from the records stored on an operation. Two cases
    ''' qualify: a duplicate is awaited, or the request is a sticker printed on a local label
    ''' printer. In the sticker case the records are read from the main operation found through
    ''' MainInternalRef. SOperation is passed ByVal, so switching to that operation affects only
    ''' this call.
    ''' </summary>
    Private Sub UpdateDuplicateRequest(ByVal WaitDuplicate As Boolean, _
                          ByVal Request As GRequest, _
                          ByVal SOperation As GSOperation, _
                          ByVal NumOrder As Short)

        ' Code and NumOrderGB together form the lookup key, a record code plus an order number,
        ' for each FindSSaleMoreInfo call below.
        Dim SSaleMoreInfo As New GSSaleMoreInfo
        Dim Code As New GBString
        Dim NumOrderGB As New GBInteger

        Dim bLocalPrintAbsent As Boolean

        bLocalPrintAbsent = False
        With Request
            If WaitDuplicate = True And Request.SerialNumber.Value = "" Then
                bLocalPrintAbsent = True
            ElseIf Request.SerialNumber.Value = "" AndAlso Request.RequestType = GDevice.GDeclaration.ERequestType.eRequestSticker Then
                'Search for the printer used. If the printer is local, the initial operation is searched and
                'the request is updated.
                Dim Printer As GDevice.GPrinter = GDevice.GPrinter.GetPrinter(Request.LocalPrinterCode)

                ' The printer must exist, be local and be of label type. Any other printer leaves
                ' bLocalPrintAbsent False and the request unchanged.
                If Not Printer Is Nothing AndAlso Printer.IsLocal AndAlso Printer.PrinterType.Code = GDevice.GDeclaration.EPrinterType.ePrinterLabel Then
                    Dim InitialOperation As New GSOperation
                    ' If no operation matches MainInternalRef, the request is left as it is.
                    If GSaleGSLGlobal_definst.GSL.FindSOperation(SOperation.MainInternalRef, InitialOperation) Then
                        SOperation = InitialOperation
                        bLocalPrintAbsent = True
                    End If
                End If
            End If
            ' CTNUM and PSRNM are looked up independently, and finding either one is enough to
            ' save the request.
            If bLocalPrintAbsent = True Then
                Dim Update As Boolean
                Update = False
                Code.Value = "CTNUM"
                NumOrderGB.Value = NumOrder
                If SOperation.FindSSaleMoreInfo(Code, NumOrderGB, SSaleMoreInfo) = True Then
                    .SerialNumber.Value = SSaleMoreInfo.Info.Value
                    Update = True
                End If
                Code.Value = "PSRNM"
                NumOrderGB.Value = NumOrder
                ' The permission serial number goes only to the first ticket code, since the
                ' collection is indexed from 1. A request without ticket codes ignores a found
                ' PSRNM.
                If SOperation.FindSSaleMoreInfo(Code, NumOrderGB, SSaleMoreInfo) = True AndAlso Not Request.RTicketsCodes Is Nothing AndAlso Request.RTicketsCodes.Count > 0 Then
                    Request.RTicketsCodes(1).PermissionSerialNumber = SSaleMoreInfo.Info.Value
                    Update = True
                End If
                ' UpdateInProcess runs only when a value was copied. The log line shows printed
                ' count over quantity (for example 1/3) and then the status.
                If Update = True Then
                    .LogMessage = "GUISale.UpdateDuplicateRequest (1) : " & .NumberOfPrinted & "/" & .Quantity & " (" & .Status & " - " & .StatusText & ")"
                    .UpdateInProcess()
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Stores the request's serial number as the CTNUM record for NumOrder on SOperation. An
    ''' existing record is updated; otherwise a new one is created with quantity 1 and the
    ''' operation's ticket company code. Nothing happens while a duplicate is awaited or when the
    ''' request has no serial number. GCommit is passed on to the add or update call.
    ''' </summary>
    Private Sub AddSerialNumber(ByRef WaitDuplicate As Boolean, _
                                ByRef Request As GRequest, _
                                ByRef SOperation As GSOperation, _
                                ByRef NumOrder As Short, _
                                ByRef GCommit As Boolean)

        Dim SSaleMoreInfo As New GSSaleMoreInfo
        Dim NumOrderGB As New GBInteger
        Dim Code As New GBString

        With Request
            If WaitDuplicate = False And .SerialNumber.Value <> "" Then
                NumOrderGB.Value = NumOrder
                Code.Value = "CTNUM"
                If SOperation.FindSSaleMoreInfo(Code, NumOrderGB, SSaleMoreInfo) = True Then
                    SSaleMoreInfo.Info.Value = .SerialNumber.Value
                    SOperation.UpdateSSaleMoreInfo(SSaleMoreInfo, GCommit)
                Else
                    With SSaleMoreInfo
                        .CompanyCode.Value = SOperation.TicketCompanyCode.Value
                        .Code.Value = "CTNUM"
                        .Info.Value = Request.SerialNumber.Value
                        .NumOrder = NumOrder
                        .Quantity = 1
                        .Store.Value = True
                        SOperation.AddNewSSaleMoreInfo(SSaleMoreInfo, GCommit)
                    End With
                End If
            End If
        End With
    End Sub
    ''' <summary>
    ''' Attaches a UPID record and a CTNUM record, both with NumOrder 1 and quantity 1, to the
    ''' operation with the given internal reference. CTNUM is added only if the UPID add succeeds,
    ''' and both calls pass False as the commit flag. An unknown InternalRef does nothing.
    ''' </summary>
    Public Sub AddSerialNumberAndUPID(ByVal UPID As String, ByVal CTNUM As String, ByVal InternalRef As Double)
        Dim SOperation As New GSOperation

        If GSaleGSLGlobal_definst.GSL.FindSOperation(InternalRef, SOperation) Then
            Dim SSaleMoreInfo As New GSSaleMoreInfo
            With SSaleMoreInfo
                .Code.Value = "UPID"
                .Info.Value = UPID
                .NumOrder = 1
                .Quantity = 1
                .Store.Value = True
            End With
            If SOperation.AddNewSSaleMoreInfo(SSaleMoreInfo, False) Then
                ' A fresh object is created because the first one was handed to
                ' AddNewSSaleMoreInfo.
                SSaleMoreInfo = New GSSaleMoreInfo
                With SSaleMoreInfo
                    .Code.Value = "CTNUM"
                    .Info.Value = CTNUM
                    .NumOrder = 1
                    .Quantity = 1
                    .Store.Value = True
                End With
                SOperation.AddNewSSaleMoreInfo(SSaleMoreInfo, False)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Writes a request's serial number into each operation of the request's transaction that it
    ''' belongs to. For matching ticket codes it also writes the UPID, permission serial number and
    ''' order item id. Operations are walked in transaction order starting from the first. An
    ''' operation matches when its first control number, offset by NumOrder, equals the request's
    ''' control number and at least one ticket code matches its ticket and price.
    ''' </summary>
    Private Sub AddSerialNumberAndUPID(ByVal WaitDuplicate As Boolean, _
                                       ByVal Request As GRequest, _
                                       ByVal SOperation As GSOperation, _
                                       ByVal NumOrder As Short, _
                                       ByVal GCommit As Boolean)

        Dim SSaleMoreInfo As New GSSaleMoreInfo
        Dim NumOrderGB As New GBInteger
        Dim Code As New GBString

        Dim Add As Boolean

        Dim FirstSOperation As New GSOperation
        Dim DidWeFindReq As Boolean = False
        Dim WeFindOperationRequest As Boolean

        Dim SPeopleNumber As GCollectionString = Nothing
        Dim SOrderItemID As GCollectionString = Nothing
        Dim SPermissionSerialNumber As GCollectionString = Nothing

        With Request
            If WaitDuplicate = False And .SerialNumber.Value <> "" Then
                ' Runs only for a real print that carries a serial number. The walk ends when
                ' FindNextSOperationFromTransaction finds no further operation.
                WeFindOperationRequest = GSaleGSLGlobal_definst.GSL.SCashState.FindFirstSOperationFromTransaction(SOperation.TransactionCode, False, FirstSOperation)
                While WeFindOperationRequest = True
                    DidWeFindReq = False
                    ' The collections are rebuilt for each operation, so values gathered for one
                    ' operation never carry over to the next.
                    SPeopleNumber = New GCollectionString
                    SOrderItemID = New GCollectionString
                    SPermissionSerialNumber = New GCollectionString

                    ' Example: NumControlTicket 100 with NumOrder 3 gives 102, which must equal
                    ' the request's control number.
                    If FirstSOperation.NumControlTicket + NumOrder - 1 = Request.GetControlNumber() Then
                        For Each RTicketCode As GRTicketCode In Request.RTicketsCodes

                            ' Request ticket codes carry the usage appended to the ticket code.
                            ' Ticket code ABC with usage 2 is compared as ABC2, and the price must
                            ' match as well.
                            If RTicketCode.TicketCode = (FirstSOperation.TicketCode.Value & FirstSOperation.Usage.ToString()) AndAlso _
                                RTicketCode.Price = FirstSOperation.TicketPrice.Value Then
                                DidWeFindReq = True
                                ' Only codes with a UPID are collected. The three collections stay
                                ' aligned by index: the UPID is used when the permission serial
                                ' number is empty, and an empty string is used when the order item
                                ' id is missing.
                                If RTicketCode.PermissionUPID <> "" Then
                                    SPeopleNumber.Add(RTicketCode.PermissionUPID)
                                    If RTicketCode.PermissionSerialNumber = "" Then
                                        SPermissionSerialNumber.Add(RTicketCode.PermissionUPID)
                                    Else
                                        SPermissionSerialNumber.Add(RTicketCode.PermissionSerialNumber)
                                    End If
                                    If RTicketCode.OrderItemId <> "" Then
                                        SOrderItemID.Add(RTicketCode.OrderItemId)
                                    Else
                                        SOrderItemID.Add("")
                                    End If
                                End If
                            End If
                        Next
                    End If

                    ' Operations that do not match are skipped. After a matching one is processed
                    ' the walk still continues, so several operations of one transaction can be
                    ' updated.
                    If DidWeFindReq = False Then
                        WeFindOperationRequest = GSaleGSLGlobal_definst.GSL.SCashState.FindNextSOperationFromTransaction(FirstSOperation)
                    Else
                        DidWeFindReq = False
                        Dim i As Integer = 0
                        NumOrderGB.Value = NumOrder
                        ' When no UPID was collected, only CTNUM records are written.
                        If SPeopleNumber.Count = 0 Then
                            If FirstSOperation.MainInternalRef > 0 Then
                                ' NumberOfPrinted -2 is the value AddNewLinkTicket leaves on link
                                ' tickets it does not mark for printing. Their units are numbered
                                ' in blocks of LinkQuantity per main ticket, so NumOrder 3 with
                                ' LinkQuantity 2 starts at (3-1)*2+1 = 5.
                                If NumOrder > 1 And FirstSOperation.NumberOfPrinted = -2 Then
                                    NumOrderGB.Value = (NumOrder - 1) * FirstSOperation.LinkQuantity
                                    NumOrderGB.Value += 1
                                Else
                                    NumOrderGB.Value = NumOrder
                                End If

                                ' Keeps the start at 1 or above, for example when LinkQuantity is
                                ' 0 and the formula gives 1 or less.
                                If NumOrderGB.Value < 1 Then
                                    NumOrderGB.Value = 1
                                End If
                            Else
                                NumOrderGB.Value = NumOrder
                            End If
                            ' One record is written per linked unit, and at least one even when
                            ' LinkQuantity is 0.
                            If FirstSOperation.LinkQuantity > 0 Then
                                i = FirstSOperation.LinkQuantity
                            Else
                                i = 1
                            End If
                            For number As Short = 0 To i - 1
                                Code.Value = "CTNUM"

                                ' Updates the CTNUM record for this order number or creates one
                                ' with quantity 1. Add keeps only the result of the last call.
                                If FirstSOperation.FindSSaleMoreInfo(Code, NumOrderGB, SSaleMoreInfo) = True Then
                                    SSaleMoreInfo.Info.Value = Request.SerialNumber.Value
                                    Add = FirstSOperation.UpdateSSaleMoreInfo(SSaleMoreInfo, GCommit)
                                Else
                                    SSaleMoreInfo = New GSSaleMoreInfo
                                    With SSaleMoreInfo
                                        .Code.Value = "CTNUM"
                                        .Info.Value = Request.SerialNumber.Value
                                        .NumOrder = NumOrderGB.Value
                                        .Quantity = 1
                                        .Store.Value = True
                                        Add = FirstSOperation.AddNewSSaleMoreInfo(SSaleMoreInfo, GCommit)
                                    End With
                                End If
                                NumOrderGB.Value += 1
                                ' Writes one CTNUM per linked unit: every unit of this main ticket for links not
                                ' printed apart, otherwise up to LinkQuantity.
                                If NumOrderGB.Value > FirstSOperation.LinkQuantity And Not (FirstSOperation.MainInternalRef > 0 And FirstSOperation.NumberOfPrinted = -2) Then
                                    Exit For
                                End If
                            Next number
                        Else
                            ' FirstNumOrder is fixed for the first person. Each later person takes
                            ' the next order number through i, which starts at 0.
                            Dim FirstNumOrder As Short = -1
                            For PeopleIndex As Integer = 1 To SPeopleNumber.Count
                                Dim PeopleNumber As String = SPeopleNumber(PeopleIndex)

                                If FirstSOperation.MainInternalRef > 0 Then
                                    ' When NumOrder is 1 and NumberOfPrinted is -2 (or below),
                                    ' neither branch runs, so the value set from NumOrder before
                                    ' the loop is used.
                                    If NumOrder > 1 And FirstSOperation.NumberOfPrinted = -2 Then
                                        NumOrderGB.Value = (NumOrder - 1) * FirstSOperation.LinkQuantity
                                        NumOrderGB.Value += 1
                                    ElseIf FirstSOperation.NumberOfPrinted > -2 Then
                                        NumOrderGB.Value = NumOrder
                                    End If

                                    If FirstNumOrder = -1 Then
                                        FirstNumOrder = NumOrderGB.Value
                                    End If
                                    ' Example: FirstNumOrder 5 gives order numbers 5, 6 and 7 for
                                    ' three people.
                                    NumOrderGB.Value = FirstNumOrder + i

                                    If NumOrderGB.Value = 0 Then
                                        NumOrderGB.Value = 1
                                    End If
                                Else
                                    ' Operations that are not linked number their people upward
                                    ' from NumOrder.
                                    NumOrderGB.Value = NumOrder + i
                                End If

                                ' The four records are written as a chain: UPID, then CTNUM, PSRNM
                                ' and OITID. Each new record is added only while the previous step
                                ' reported success.
                                Code.Value = "UPID"
                                If FirstSOperation.FindSSaleMoreInfo(Code, NumOrderGB, SSaleMoreInfo) = True Then
                                    SSaleMoreInfo.Info.Value = PeopleNumber
                                    Add = FirstSOperation.UpdateSSaleMoreInfo(SSaleMoreInfo, GCommit)
                                Else
                                    SSaleMoreInfo = New GSSaleMoreInfo
                                    With SSaleMoreInfo
                                        .Code.Value = "UPID"
                                        .Info.Value = PeopleNumber
                                        .NumOrder = NumOrderGB.Value
                                        .Quantity = 1
                                        .Store.Value = True
                                        Add = FirstSOperation.AddNewSSaleMoreInfo(SSaleMoreInfo, GCommit)
                                    End With
                                End If
                                If Add = True Then
                                    Code.Value = "CTNUM"
                                    If FirstSOperation.FindSSaleMoreInfo(Code, NumOrderGB, SSaleMoreInfo) = True Then
                                        SSaleMoreInfo.Info.Value = Request.SerialNumber.Value
                                        FirstSOperation.UpdateSSaleMoreInfo(SSaleMoreInfo, GCommit)
                                    Else
                                        ' Only Code and Info are set on this object. Its NumOrder,
                                        ' Quantity and Store keep whatever it already holds.
                                        With SSaleMoreInfo
                                            .Code.Value = "CTNUM"
                                            .Info.Value = Request.SerialNumber.Value
                                            Add = FirstSOperation.AddNewSSaleMoreInfo(SSaleMoreInfo, GCommit)
                                        End With
                                    End If
                                End If
                                If Add = True Then
                                    Code.Value = "PSRNM"
                                    ' PeopleIndex addresses all three collections, which were
                                    ' filled together.
                                    Dim PermissionSerialNumber As String = SPermissionSerialNumber(PeopleIndex)

                                    If FirstSOperation.FindSSaleMoreInfo(Code, NumOrderGB, SSaleMoreInfo) = True Then
                                        SSaleMoreInfo.Info.Value = PermissionSerialNumber
                                        FirstSOperation.UpdateSSaleMoreInfo(SSaleMoreInfo, GCommit)
                                    Else
                                        With SSaleMoreInfo
                                            .Code.Value = "PSRNM"
                                            .Info.Value = PermissionSerialNumber
                                            Add = FirstSOperation.AddNewSSaleMoreInfo(SSaleMoreInfo, GCommit)
                                        End With
                                    End If
                                End If
                                If Add = True Then
                                    ' An empty order item id writes no OITID record.
                                    If SOrderItemID(PeopleIndex) <> "" Then
                                        Code.Value = "OITID"
                                        If FirstSOperation.FindSSaleMoreInfo(Code, NumOrderGB, SSaleMoreInfo) = True Then
                                            SSaleMoreInfo.Info.Value = SOrderItemID(PeopleIndex)
                                            FirstSOperation.UpdateSSaleMoreInfo(SSaleMoreInfo, GCommit)
                                        Else
                                            With SSaleMoreInfo
                                                .Code.Value = "OITID"
                                                .Info.Value = SOrderItemID(PeopleIndex)
                                                Add = FirstSOperation.AddNewSSaleMoreInfo(SSaleMoreInfo, GCommit)
                                            End With
                                        End If
                                    End If
                                End If
                                i += 1
                            Next
                        End If
                        ' Moves on to the next operation after a matching one too.
                        WeFindOperationRequest = GSaleGSLGlobal_definst.GSL.SCashState.FindNextSOperationFromTransaction(FirstSOperation)
                    End If
                End While
            End If
        End With
    End Sub

    ''' <summary>
    ''' Returns the form to idle after printing. The transaction code is captured into
    ''' EditTransactionCode before the operation is switched to eNoSale. The grid, photo and rental
    ''' display are then refreshed for that state.
    ''' </summary>
    Private Sub EndPrint()
        WaitEndPrint = False
        bCheckDonglePrint = UI.bWithDongle
        SetStatusBarText("")
        ControlDisabled(True)
        EditTransactionCode = SOperation.TransactionCode()
        SOperation.OperationType = GSale.GDeclaration.EOperation.eNoSale
        ' The extra parentheses pass the operation type by value, so UpdateOperationType cannot
        ' write back into SOperation.
        UpdateOperationType((SOperation.OperationType), True)
        UpdateGrid(False)
        SMPhoto.DeletePhoto()
        SMRental.ShowMainRental()
    End Sub

    'bDisplayOnly only shows the link tickets.
    'bAutomaticCancel skips the link tickets that are already in control.
    Private Sub AddNewLinkTicket(ByVal bDisplayOnly As Boolean, Optional ByVal bAutomaticCancel As Boolean = False)

        ' Rebuilds MGUISale's link ticket list from the link tickets defined for MyTicket in
        ' MyPriceGroup, then opens a dialog. Each link ticket gets a quantity, usage, price,
        ' amount, tax rate and print state derived from the current operation. NbOptional counts
        ' the optional links so the selection dialog can be skipped when there are none.
        Dim Ticket As New GTicket
        Dim LinkModality As GData.GDeclaration.ELinkTicketType
        Dim LOptional As New GBBoolean
        Dim LGreatGood As New GBBoolean
        Dim LMandatory As New GBBoolean
        Dim InternalRef As Double
        Dim LPrintedApart As New GBBoolean
        Dim MoreInfo As New GBBoolean
        Dim LinkQuantity As Short
        Dim UnitPrice As New GBDouble
        Dim CanSell As Boolean
        CanSell = True

        NbOptional = 0

        ' The list is cleared first, so repeated calls do not pile up entries.
        MGUISale.DeleteAllLinkTicket()

        LinkModality = GData.GDeclaration.ELinkTicketType.eLinkWithOptional
        CanSell = MyTicket.FindFirstLinkTicketInPG(MyPriceGroup, Ticket, LinkModality, LOptional, LGreatGood, LMandatory, LinkQuantity, LPrintedApart, MoreInfo)
        ' InternalRef numbers the added link tickets 1, 2, 3 in order. Skipped tickets take no
        ' number.
        InternalRef = 0
        While CanSell = True
            Dim LinkTicket As New GLinkTicket
            With LinkTicket
                .Quantity = SOperation.Quantity
                .LinkQuantity = LinkQuantity
                .Code.Value = Ticket.Code.Value
                .MinUnit = Ticket.MinUnit
                .MoreInfoLink.Value = MoreInfo.Value
                ' A mandatory link follows the operation's usage when the ticket allows it.
                ' Otherwise it uses the minimum unit and multiplies the link quantity instead.
                ' Example: usage 5, MaxUnit 3 and LinkQuantity 1 give usage MinUnit and
                ' LinkQuantity 5.
                If LMandatory.Value Then
                    If SOperation.Usage <= Ticket.MaxUnit Then
                        .Usage = SOperation.Usage
                    Else
                        .Usage = Ticket.MinUnit
                        .LinkQuantity = .LinkQuantity * SOperation.Usage
                    End If
                Else
                    .Usage = Ticket.MinUnit
                End If
                ' With bAutomaticCancel, link tickets already in control for this company, code
                ' and usage are left out entirely. They are neither counted nor numbered.
                If bAutomaticCancel = False OrElse MGUISale.IsLinkTicketInControl(UI.CompanyCode.Value, .Code.Value, .Usage) = False Then
                    .MaxUnit = Ticket.MaxUnit
                    .InternalRef = InternalRef + 1
                    InternalRef += 1
                    If LGreatGood.Value Then
                        .Label.Value = Ticket.Label.Value & " " & MMessage.FindMessage(1, 60)
                    Else
                        .Label.Value = Ticket.Label.Value
                    End If
                    .TicketLabel.Value = Ticket.Label.Value
                    .bPrintedApart = (LOptional.Value = False) And (Ticket.Printable.Value = True)
                    ' NumberOfPrinted starts at -2. A non-optional link becomes -1 in a sale when
                    ' the ticket is printable, or in a cancel operation when the ticket has
                    ' CRetraining.
                    .NumberOfPrinted = -2
                    If LOptional.Value = False Then
                        If GSaleGSLGlobal_definst.GSL.IsCancelOperation(SOperation.OperationType) = False Then
                            If Ticket.Printable.Value = True Then
                                .NumberOfPrinted = -1
                            End If
                        ElseIf Ticket.CRetraining.Value = True Then
                            .NumberOfPrinted = -1
                        End If
                    End If

                    ' Optional links, with or without a label, are counted for the selection
                    ' dialog shown at the end.
                    If LinkModality = GData.GDeclaration.ELinkTicketType.eLinkOptionalWithLabel OrElse _
                        LinkModality = GData.GDeclaration.ELinkTicketType.eLinkWithOptional Then
                        NbOptional += 1
                    End If
                    ' Great-good links are free. For the others, a missing price sets price and
                    ' amount to 0 without ending the loop. Amount is computed after
                    ' DiscountMagCardlinkTicket: unit price 10, quantity 2 and link quantity 3
                    ' give 60.
                    If LGreatGood.Value = False Then
                        CanSell = MyPriceGroup.FindPriceWithDate(Ticket, .Usage, GDataGDGlobal_definst.GD.MainCurrency.Code, SOperation.StartValidityDate, UnitPrice, False)
                        If CanSell = True Then
                            .UnitPrice.Value = UnitPrice.Value
                            SMMagCard.DiscountMagCardlinkTicket(LinkTicket)
                            .Amount.Value = .UnitPrice.Value * (.Quantity) * .LinkQuantity
                        Else
                            .UnitPrice.Value = 0
                            .Amount.Value = 0
                            CanSell = True
                        End If
                    Else
                        .UnitPrice.Value = 0
                        .Amount.Value = 0
                    End If
                    .PriceMode = Ticket.PriceMode
                    .LOptional.Value = (LinkModality = GData.GDeclaration.ELinkTicketType.eLinkOptionalWithLabel) OrElse (LinkModality = GData.GDeclaration.ELinkTicketType.eLinkWithOptional)
                    If CanSell = True Then
                        ' The tax rate is looked up for the current date. A missing rate is
                        ' recorded as 0 and does not end the loop.
                        CanSell = GDataGDGlobal_definst.GD.FindTaxRate(SOperation.TicketCompanyCode, Ticket.TaxCode, New GBDate(Now), .TaxRate)
                        If CanSell = False Then
                            .TaxRate.Value = 0
                            CanSell = True
                        End If
                    End If
                    If CanSell = True Then CanSell = .AddNew()
                End If
            End With

            ' CanSell is overwritten here, so the loop ends only when no further link ticket is
            ' found.
            CanSell = MyTicket.FindNextLinkTicketInPG(Ticket, LinkModality, LOptional, LGreatGood, LMandatory, LinkQuantity, LPrintedApart, MoreInfo)
        End While

        ' Display-only mode always shows the detail dialog. Otherwise the selection dialog appears
        ' only if at least one optional link was counted.
        If bDisplayOnly = True Then
            Dim fDetailLink As New frmDetailLinkTicket
            fDetailLink.ShowDialog()
            fDetailLink.Dispose()
            Refresh()
        Else
            If NbOptional <> 0 Then
                Dim fLinkTicket As New frmLinkTicket
                fLinkTicket.ShowDialog()
                fLinkTicket.Dispose()
                Refresh()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Collects the additional information required for each unit of the ticket just added and
    ''' stores it on SOperation. Candidates come from the ticket's links in MyPriceGroup. For each
    ''' NumOrder from 1 to the absolute MainQuantity, every remaining candidate is filled from the
    ''' previous unit's value, the client record, the photo workflow or the frmMoreInfo dialog.
    ''' SSaleMoreInfo, MoreInfo, Obligatory and TitleMoreInfo are not declared here, so they are
    ''' form members set before the dialogs open.
    ''' </summary>
    Private Sub AddNewMoreInfo(ByRef Ticket As GTicket, ByRef MainQuantity As Short, ByRef GCommit As Boolean)

        Dim Save As New GBBoolean
        Dim StartDate, EndDate As New GBDate
        Dim UsageMin, UsageMax As Short
        Dim NumOrder As Integer
        Dim CanSell As Boolean
        Dim SelectedMoreInfos As New Collection
        Dim MyCamera As New GCamera

        Dim SMoreInfo As GSLinkMoreInfo
        Dim SelectedQuantity As Short
        Dim i As Short

        Dim SSaleMoreInfo_Inserted As New GCollectionString
        Dim Always As New GBBoolean

        CanSell = True

        ' Both exits, the normal end and the early return when AddTicket is False, call
        ' StopEditingSSaleMoreInfos to close this editing session.
        GSaleGSLGlobal_definst.GSL.StartEditingSSaleMoreInfos()

        SelectedQuantity = GBasicGBGlobal_definst.GB.StringToInteger(Me.mskQuantity.Text)
        ' OKForAll is True for any quantity other than 1 or -1, such as 3 or -2.
        OKForAll = (Math.Abs(SelectedQuantity) <> 1)

        SMClient.AddMoreInfoLoyaltyCard(SOperation, GCommit)

        'Control the ticket additionnal requirement
        MGUISale.AddNewMoreInfoSystem(SOperation, GCommit)

        ' Candidates are skipped only when automatic cancellation is on and this is a cancel
        ' operation with a nonzero number. That number is the control number or the first ticket
        ' number, depending on UseControlTicketNumber.
        If UI.Company.AutomaticMoreInfoCancel.Value = False OrElse Not CBool(GSaleGSLGlobal_definst.GSL.IsCancelOperation(SOperation.OperationType) And IIf(GDataGDGlobal_definst.GD.GDConfig.UseControlTicketNumber.Value, SOperation.NumControlTicket, SOperation.NumFirstTicket) <> 0) Then
            CanSell = Ticket.FindFirstLinkMoreInfoInPG(MyPriceGroup, MoreInfo, Save, Obligatory, StartDate, EndDate, UsageMin, UsageMax, Always)

            While CanSell = True
                ' Candidates must be of an allowed type, lie between UsageMin and UsageMax and be valid today.
                If MoreInfoTypeIsAllowed(MoreInfo.MIType) = True AndAlso SOperation.Usage >= UsageMin AndAlso SOperation.Usage <= UsageMax AndAlso DateVerif(StartDate, EndDate) = True Then
                    SMoreInfo = New GSLinkMoreInfo
                    SMoreInfo.Code.Value = MoreInfo.Code.Value
                    SMoreInfo.Obligatory.Value = Obligatory.Value
                    SMoreInfo.Store.Value = Save.Value
                    ' The code is used as the collection key, so a duplicate code makes
                    ' Collection.Add throw an ArgumentException.
                    SelectedMoreInfos.Add(SMoreInfo, SMoreInfo.Code.Value)
                End If
                CanSell = Ticket.FindNextLinkMoreInfoInPG(MoreInfo, Save, Obligatory, StartDate, EndDate, UsageMin, UsageMax, Always)
            End While

            If SelectedMoreInfos.Count <> 0 Then

                Dim SerialNumber As New GBString
                ' Units are numbered from 1 even when the quantity is negative.
                For NumOrder = 1 To Math.Abs(MainQuantity)
                    'New moreinfo for the main ticket
                    SSaleMoreInfo_Inserted = New GCollectionString

                    TitleMoreInfo = "(" & CStr(NumOrder) & ") - " & Ticket.Label.Value

                    For Each SMoreInfo In SelectedMoreInfos
                        SSaleMoreInfo = New GSSaleMoreInfo
                        CanSell = GDataGDGlobal_definst.GD.FindMoreInfo(SOperation.TicketCompanyCode, SMoreInfo.Code, MoreInfo)

                        SSaleMoreInfo.Info.Value = ""
                        ' A value stored for the previous unit becomes this unit's default and is
                        ' removed from the cache, so each value is offered once to the next unit.
                        Dim Item As GBString = MGUISale.SSaleMoreInfos.FindItem(SMoreInfo.Code.Value)
                        If Not Item Is Nothing Then
                            SSaleMoreInfo.Info.Value = Item.Value
                            MGUISale.SSaleMoreInfos.Remove(SMoreInfo.Code.Value)
                        End If

                        Obligatory.Value = SMoreInfo.Obligatory.Value
                        SSaleMoreInfo.NumOrder = CShort(NumOrder)
                        SSaleMoreInfo.Store.Value = SMoreInfo.Store.Value
                        SSaleMoreInfo.Code.Value = SMoreInfo.Code.Value
                        SSaleMoreInfo.Quantity = 1

                        Dim ClientPhotoExists As Boolean = False
                        Dim ClientMoreInfo As Boolean = False

                        ' For a client sale, values the client record provides are taken over. A
                        ' picture value of Client or PhotoClient is cleared and replaced by a
                        ' lookup of the client's photo. ClientMoreInfo is True only for a nonempty
                        ' value other than "*", and it skips the dialog.
                        If SOperation.ClientCode.Value <> "" Then
                            If SMClient.MoreInfoNotAutorised(MoreInfo.Code) Then
                                SSaleMoreInfo.Info.Value = SMClient.GetInfoClient(MoreInfo.Code)
                                If (MoreInfo.MIType = GData.GDeclaration.EMoreInfoType.eMoreInfoPicture) And ((SSaleMoreInfo.Info.Value = "Client") Or (SSaleMoreInfo.Info.Value = "PhotoClient")) Then
                                    SSaleMoreInfo.Info.Value = ""
                                    ClientPhotoExists = SMPhoto.FindPhotoClient(SOperation.ClientCode)
                                End If
                                ClientMoreInfo = SSaleMoreInfo.Info.Value <> "" AndAlso SSaleMoreInfo.Info.Value <> "*"
                            End If
                        End If

                        If MoreInfo.MIType = GData.GDeclaration.EMoreInfoType.eMoreInfoPicture Then
                            ' While an order is being modified no photo is taken. An existing
                            ' client photo is only referenced through the PhotoClient value.
                            If SMOrder.ModifyingOrder() Then
                                If ClientPhotoExists Then
                                    SSaleMoreInfo.Info.Value = "PhotoClient"
                                End If
                            Else
                                If ClientPhotoExists Then
                                    SMPhoto.ShowPhoto(SOperation, SSaleMoreInfo, True)
                                Else
                                    ' The cashier chooses the medium; the automat takes its photo itself.
                                    Dim fPhSupport As New frmPhSupport
                                    fPhSupport.ShowDialog()
                                    Dim PhSupport As String = fPhSupport.PhSupport
                                    fPhSupport.Dispose()
                                    If PhSupport = "A" Then SSaleMoreInfo.Info.Value = ""
                                    If SMPhoto.ECamera And PhSupport = "C" Then
                                        SMPhoto.ShowPhoto(SOperation, SSaleMoreInfo, False)
                                        Refresh()
                                    End If
                                End If
                            End If
                        ElseIf ClientMoreInfo = False Then
                            ' The client's serial number prefills only the more info whose code
                            ' equals UI.dtlMoreInfo.
                            If SOperation.ClientCode.Value <> "" Then
                                CanSell = GGCLientGGCGlobal_definst.GGC.FindSerialNumberFromClient(SOperation.ClientCompanyCode, SOperation.ClientCode, True, SerialNumber)
                                If CanSell = True And (SSaleMoreInfo.Code.Value = UI.dtlMoreInfo) Then
                                    SSaleMoreInfo.Info.Value = SerialNumber.Value
                                End If
                            End If
                            Dim fMoreInfo As New frmMoreInfo
                            fMoreInfo.IsUpdate = False
                            fMoreInfo.ShowDialog()
                            fMoreInfo.Dispose()
                            Refresh()
                        End If
                        ' AddTicket False after the dialogs ends the whole process without storing
                        ' this unit's value.
                        If AddTicket = False Then
                            GSaleGSLGlobal_definst.GSL.StopEditingSSaleMoreInfos()
                            Return
                        ElseIf SSaleMoreInfo.Info.Value <> "" Then
                            If MoreInfo.Format.Value <> "" Then
                                ' The VB6-compatible Format applies the more info's format pattern
                                ' before the value is stored.
                                SSaleMoreInfo.Info.Value = Microsoft.VisualBasic.Compatibility.VB6.Support.Format(SSaleMoreInfo.Info.Value, MoreInfo.Format.Value)
                            End If

                            ' With AllMoreInfo the same value is written for this unit and every
                            ' later one. For example, NumOrder 2 of 4 writes units 2, 3 and 4 and
                            ' sets Quantity to 3. The code is then removed from the candidates so
                            ' later units are not asked again.
                            If AllMoreInfo Then
                                For i = NumOrder To System.Math.Abs(MainQuantity)
                                    SSaleMoreInfo.NumOrder = i
                                    CanSell = SOperation.AddNewSSaleMoreInfo(SSaleMoreInfo, GCommit)
                                Next
                                SSaleMoreInfo.NumOrder = NumOrder
                                SSaleMoreInfo.Quantity = CShort(System.Math.Abs(MainQuantity) - (NumOrder - 1))
                                MGUISale.SSaleMoreInfos.Add(SSaleMoreInfo.Info, SSaleMoreInfo.Code.Value)
                                SSaleMoreInfo_Inserted.Add(SMoreInfo.Code.Value)
                            Else
                                SSaleMoreInfo.NumOrder = CShort(NumOrder)
                                CanSell = SOperation.AddNewSSaleMoreInfo(SSaleMoreInfo, GCommit)
                                MGUISale.SSaleMoreInfos.Add(SSaleMoreInfo.Info, SSaleMoreInfo.Code.Value)
                            End If
                        ElseIf AllMoreInfo Then
                            ' Under AllMoreInfo even an empty answer removes the candidate for
                            ' later units.
                            SSaleMoreInfo_Inserted.Add(SMoreInfo.Code.Value)
                        End If

                        SSaleMoreInfo = Nothing
                    Next
                    ' Codes answered for all units are removed after the loop over
                    ' SelectedMoreInfos. Once no candidates remain, the rest of the units are
                    ' skipped.
                    For i = 1 To SSaleMoreInfo_Inserted.Count
                        SelectedMoreInfos.Remove(SSaleMoreInfo_Inserted.Item(CInt(i)))
                    Next
                    If SelectedMoreInfos.Count = 0 Then Exit For
                Next
            End If
        End If
        GSaleGSLGlobal_definst.GSL.StopEditingSSaleMoreInfos()
    End Sub

    ''' <summary>
    ''' Accepts the current date when it lies inside the validity window, with both bounds
    ''' inclusive. A null start or end leaves that side open. A null start with yesterday's end
    ''' returns False; both null returns True.
    ''' </summary>
    Private Function DateVerif(ByVal StartDate As GBDate, ByVal EndDate As GBDate) As Boolean

        If StartDate.DateIsNull() = False AndAlso Today < CDate(StartDate.Value) Then
            Return False
        ElseIf EndDate.DateIsNull() = False AndAlso Today > CDate(EndDate.Value) Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Builds the cash state report under a wait cursor and records in PEmpty whether it came out
    ''' empty. It opens the report for destination either way, titled with two joined messages.
    ''' </summary>
    Private Sub ReportCashState(ByRef destination As Short)
        Dim Report As New GReport.GReportCashState
        Cursor = Cursors.WaitCursor
        PEmpty = Report.Make()
        Dim Title As String = MMessage.FindMessage(24, 3) & MMessage.FindMessage(24, 2)
        Report.Edit(destination, UI.CurrentMode, Title)
        Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Follows the same pattern for the sale book, except that an empty report shows an exclamation
    ''' box instead of being opened.
    ''' </summary>
    Private Sub ReportSSaleBook(ByRef destination As Short)
        Dim Report As New GReport.GReportSSaleBook
        Cursor = Cursors.WaitCursor
        PEmpty = Report.Make()
        If Not PEmpty Then
            Dim Title As String = MMessage.FindMessage(24, 4) & MMessage.FindMessage(24, 2)
            Report.Edit(destination, Title)
        Else
            Dim ReportTitle As String = MMessage.FindMessage(12, 14)
            Dim EmptyMessage As String = MMessage.FindMessage(12, 15)
            GUI.GMessageBox.Exclamation(ReportTitle, EmptyMessage)
        End If
        Cursor = Cursors.Default
    End Sub
End Class
