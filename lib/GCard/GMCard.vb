Imports GBasic

''' <summary>
''' A card the card engine works with: the private card in the reader of the private-card system,
''' or the client's loyalty card (no reader: it is known from the client's badge). The reader is
''' the folder of its card system (GGCardSystem.GCardSystem.ReaderFolder); the card in it is the file
''' IN\CARD.TXT, dropped there by the user: its number on the first line, then CardType=&lt;n&gt;
''' (a GData.GDeclaration.ECardType value), OwnerCompanyCode=, ContractCode= (its management
''' model), then the lines of its application, which its card object reads (ReadData) and gives
''' back to be written (WriteData). An ejected card goes to OUT\&lt;number&gt;.TXT.
''' The card object is made by the component of the card's kind (CreateCard, SetHeaderInfos), which
''' also does what the card's application lets the sale do.
''' </summary>
Public Class GMCard
    Private ReadOnly m_Engine As GGCard
    Private ReadOnly m_CardSystemCode As GGCardSystem.GDeclaration.ECardSystem
    Private m_CardNumber As String = ""

    ''' <summary>The card read (a card object of its application); Nothing when none.</summary>
    Public Property Card As Object
    ''' <summary>The management model of the card read; Nothing when none.</summary>
    Public ReadOnly Property ManagementModel As Object

    Friend Sub New(ByVal Engine As GGCard, ByVal CardSystemCode As GGCardSystem.GDeclaration.ECardSystem)
        m_Engine = Engine
        m_CardSystemCode = CardSystemCode
    End Sub

    ''' <summary>The reader's folder; "" for a card without a reader or a card system without one here.</summary>
    Private ReadOnly Property ReaderFolder As String
        Get
            Dim cardSystem As GGCardSystem.GCardSystem = Nothing
            If m_CardSystemCode = 0 OrElse Not New GGCardSystem.GCSGlobal().GGCS.GetCardSystemComponent(m_CardSystemCode, cardSystem) OrElse Not cardSystem.IsReaderAvailable Then Return ""
            Return cardSystem.ReaderFolder
        End Get
    End Property

    Private ReadOnly Property CardFile As String
        Get
            Return Path.Combine(ReaderFolder, "IN", "CARD.TXT")
        End Get
    End Property

    ''' <summary>True when the card is usable: a card with a reader needs its reader on this computer (Error set otherwise).</summary>
    Public Function Init() As Boolean
        If m_CardSystemCode = 0 OrElse ReaderFolder <> "" Then Return True
        m_Engine.Fail("Init", "The card reader is not available", CStr(CInt(m_CardSystemCode)))
        Return False
    End Function

    ''' <summary>
    ''' Reads the card in the reader, waiting up to 30 seconds for one when asked: Card and
    ''' ManagementModel get it. False, with the engine's Error set, when the service is locked or no
    ''' card could be read.
    ''' </summary>
    Private Function ReadCard(ByVal WaitCard As Boolean) As Boolean
        Card = Nothing
        _ManagementModel = Nothing
        If Not m_Engine.IsAllowed Then
            m_Engine.Fail("ReadCard", "The card service is locked", m_Engine.CompanyCode)
            Return False
        End If
        If ReaderFolder = "" Then
            m_Engine.Fail("ReadCard", "The card reader is not available", CStr(CInt(m_CardSystemCode)))
            Return False
        End If
        Dim until As Date = Now.AddSeconds(If(WaitCard, 30, 0))
        Do While Not File.Exists(CardFile)
            If Now >= until Then
                m_Engine.Fail("ReadCard", "No card in the reader", ReaderFolder)
                Return False
            End If
            Threading.Thread.Sleep(250)
            Application.DoEvents()
        Loop
        Dim lines As New List(Of String)(File.ReadAllLines(CardFile))
        Dim header As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        m_CardNumber = If(lines.Count > 0, lines(0).Trim(), "")
        Dim data As New List(Of String)
        For Each line As String In lines.Skip(1)
            Dim key As String = If(line.Contains("="), line.Substring(0, line.IndexOf("=")).Trim(), "")
            If key = "CardType" OrElse key = "OwnerCompanyCode" OrElse key = "ContractCode" Then
                header(key) = line.Substring(line.IndexOf("=") + 1).Trim()
            Else
                data.Add(line)
            End If
        Next
        Dim cardType As GData.GDeclaration.ECardType = CType(CInt(Val(If(header.ContainsKey("CardType"), header("CardType"), "-1"))), GData.GDeclaration.ECardType)
        Dim ownerCompanyCode As String = If(header.ContainsKey("OwnerCompanyCode"), header("OwnerCompanyCode"), m_Engine.CompanyCode)
        Dim component As Object = m_Engine.GetCardComponent(cardType)
        If component Is Nothing Then Return False
        Dim newCard As Object = component.CreateCard()
        newCard.SetHeaderInfos(cardType, ownerCompanyCode, m_CardNumber)
        newCard.ReadData(data)
        Dim model As Object = Nothing
        If Not m_Engine.FindManagementModel(ownerCompanyCode, cardType, If(header.ContainsKey("ContractCode"), header("ContractCode"), ""), model) Then Return False
        Card = newCard
        _ManagementModel = model
        Return True
    End Function

    ''' <summary>The component of the card read.</summary>
    Private Function CardComponent() As Object
        Return m_Engine.GetCardComponent(CType(Card.CardType, GData.GDeclaration.ECardType))
    End Function

    ''' <summary>Gives the card in the reader back (to OUT\): False when there is none.</summary>
    Public Function EjectCard(Optional ByVal Source As GDevice.EPaperSource = GDevice.EPaperSource.EPaperSourceDefault) As Boolean
        Card = Nothing
        _ManagementModel = Nothing
        If ReaderFolder = "" OrElse Not File.Exists(CardFile) Then Return False
        Directory.CreateDirectory(Path.Combine(ReaderFolder, "OUT"))
        Dim ejected As String = Path.Combine(ReaderFolder, "OUT", If(m_CardNumber = "", "CARD", m_CardNumber) & ".TXT")
        If File.Exists(ejected) Then File.Delete(ejected)
        File.Move(CardFile, ejected)
        Return True
    End Function

    ''' <summary>Follows the eject of the card: a card still in the reader is given back (to OUT\); True once the reader is empty, so that the next card can be read.</summary>
    Public Function FollowEjectCard() As Boolean
        If ReaderFolder <> "" AndAlso File.Exists(CardFile) Then EjectCard()
        Return ReaderFolder = "" OrElse Not File.Exists(CardFile)
    End Function

    ''' <summary>
    ''' Writes the card object back onto the card in the reader, which must be the card of that
    ''' number; False, with the engine's Error set, when it isn't there.
    ''' </summary>
    Public Function WriteCard(ByVal CardNumber As String, Optional ByVal Source As GDevice.EPaperSource = GDevice.EPaperSource.EPaperSourceDefault) As Boolean
        If Card Is Nothing OrElse ReaderFolder = "" OrElse Not File.Exists(CardFile) Then
            m_Engine.Fail("WriteCard", "No card in the reader", CardNumber)
            Return False
        End If
        If File.ReadLines(CardFile).FirstOrDefault()?.Trim() <> CardNumber Then
            m_Engine.Fail("WriteCard", "Another card is in the reader", CardNumber)
            Return False
        End If
        Dim lines As New List(Of String) From {CardNumber, "CardType=" & CInt(Card.CardType), "OwnerCompanyCode=" & CStr(Card.OwnerCompanyCode)}
        lines.AddRange(File.ReadLines(CardFile).Where(Function(line) line.Split("="c)(0).Trim() = "ContractCode"))
        For Each line As Object In Card.WriteData()
            lines.Add(CStr(line))
        Next
        Try
            File.WriteAllLines(CardFile, lines)
            Return True
        Catch ex As IOException
            m_Engine.Fail("WriteCard", ex.Message, CardNumber)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Reads the private card (waiting for it when WaitCard) and shows it through its component, to
    ''' read it, reload it (CreditTicketCode and CreditAmount come back when a reload is entered) or
    ''' use it for the sale. False, with the engine's Error set, when no card could be read or the
    ''' cashier left.
    ''' </summary>
    Public Function ShowMonetiqueCard(ByVal CardSystem As GGCardSystem.GCardSystem, ByVal ValiditySchedule As Date, ByVal CashDeskCode As GBString, ByVal CashDeskModelCode As GBString, ByVal Owner As Form,
                                      ByRef CreditTicketCode As String, ByRef CreditAmount As Double, ByVal Reload As Boolean, ByVal ClientRequired As Boolean, ByVal Change As Boolean,
                                      ByVal ContractCustomerCode As String, ByVal Voucher As String, ByVal WaitCard As Boolean, ByVal Source As GDevice.EPaperSource) As Boolean
        If Not ReadCard(WaitCard) Then Return False
        Return CardComponent().ShowMonetiqueCard(Card, ManagementModel, CardSystem, ValiditySchedule, CashDeskCode, CashDeskModelCode, Owner, CreditTicketCode, CreditAmount, Reload, ClientRequired, Change, ContractCustomerCode, Voucher)
    End Function

    ''' <summary>Reads the ski-time card and credits it at once with a payment, through its component.</summary>
    Public Function CreditInstantTemposkiCard(ByVal OperationDate As Date, ByVal CompanyCode As GBString, ByVal CashDeskCode As GBString, ByVal CashDeskModelCode As GBString, ByVal Owner As Form,
                                              ByRef Avoir As Double, ByRef DetailCredit As Object, ByVal PaymentAmount As Double, ByVal Debit As Double, ByVal NumberOfUnit As Short) As Boolean
        If Not ReadCard(True) Then Return False
        Return CardComponent().CreditInstantTemposkiCard(Card, ManagementModel, OperationDate, CompanyCode, CashDeskCode, CashDeskModelCode, Owner, Avoir, DetailCredit, PaymentAmount, Debit, NumberOfUnit)
    End Function

    ''' <summary>Reads the ski-time card and credits it with its unused time, through its component.</summary>
    Public Function CreditTemposkiCard(ByVal OperationDate As Date, ByVal CashDeskCode As GBString, ByVal CashDeskModelCode As GBString, ByVal Owner As Form,
                                       ByRef WantRetry As Boolean, ByRef NewAvoir As Double, ByRef DetailCredits As Object) As Boolean
        If Not ReadCard(True) Then
            WantRetry = False
            Return False
        End If
        Return CardComponent().CreditTemposkiCard(Card, ManagementModel, OperationDate, CashDeskCode, CashDeskModelCode, Owner, WantRetry, NewAvoir, DetailCredits)
    End Function

    ''' <summary>Reads the ski-time card and pays with its credit, through its component.</summary>
    Public Function DebitTemposkiCard(ByVal OperationDate As Date, ByVal CashDeskCode As GBString, ByVal CashDeskModelCode As GBString, ByVal Owner As Form,
                                      ByRef WantRetry As Boolean, ByRef AvoirUsed As Double, ByVal PaymentAmount As Double, ByVal Debit As Double) As Boolean
        If Not ReadCard(True) Then
            WantRetry = False
            Return False
        End If
        Return CardComponent().DebitTemposkiCard(Card, ManagementModel, OperationDate, CashDeskCode, CashDeskModelCode, Owner, WantRetry, AvoirUsed, PaymentAmount, Debit)
    End Function

    ''' <summary>
    ''' Takes the client's badge (a GGCLient.GBadgeHisto) as the loyalty card: its card object and
    ''' the management model of its contract; PrivilegedPriceGroup gets the model's privileged price
    ''' group. False, with the engine's Error set, when its kind of card or its contract is unknown.
    ''' </summary>
    Public Function ShowLoyaltyCard(ByVal BadgeHisto As Object, ByVal PrivilegedPriceGroup As GBString) As Boolean
        Card = Nothing
        _ManagementModel = Nothing
        Dim cardType As GData.GDeclaration.ECardType = CType(CInt(BadgeHisto.CardType), GData.GDeclaration.ECardType)
        Dim component As Object = m_Engine.GetCardComponent(cardType)
        If component Is Nothing Then Return False
        Dim model As Object = Nothing
        If Not m_Engine.FindManagementModel(CStr(BadgeHisto.CompanyCode.Value), cardType, CStr(BadgeHisto.ContractCode.Value), model) Then Return False
        Dim newCard As Object = component.CreateCard()
        newCard.SetHeaderInfos(cardType, CStr(BadgeHisto.CompanyCode.Value), CStr(BadgeHisto.NumBadge.Value))
        Card = newCard
        _ManagementModel = model
        PrivilegedPriceGroup.Value = CStr(model.GetPrivilegedPriceGroup())
        Return True
    End Function
End Class
