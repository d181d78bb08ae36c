''' <summary>
''' Holds one linked ticket line: its reference, code, unit limits, quantities, labels, prices, tax
''' and discount rates, and price mode, through plain get/set properties. AddNew and Update check
''' that InternalRef is non-zero and Code is non-empty, then hand the object to GGlobal.MGUISale.
''' Delete skips that check and goes straight to MGUISale. The constructor creates every wrapper
''' object before Class_Initialize_Renamed sets their Value fields, so that order must be kept.
''' </summary>
Friend Class GLinkTicket

    Private mvarInternalRef As Double
    Private mvarCode As GBasic.GBString
    Private mvarUsage As Short
    Private mvarMinUnit As Short
    Private mvarMaxUnit As Short
    Private mvarQuantity As Short
    Private mvarNumberOfPrinted As Short
    Private mvarLOptional As GBasic.GBBoolean
    Private mvarTicketLabel As GBasic.GBString
    Private mvarLabel As GBasic.GBString
    Private mvarUnitPrice As GBasic.GBDouble
    Private mvarAmount As GBasic.GBDouble
    Private mvarLinkQuantity As Short
    Private mvarMoreInfoLink As GBasic.GBBoolean
    Private mvarSupportUsed As GBasic.GBBoolean
    Private mvarTaxRate As GBasic.GBDouble
    Private mvarPriceMode As GData.GDeclaration.ETicketPriceMode
    Private mvarDiscountRate As GBasic.GBDouble
    ''' <summary>
    ''' Public field with no property wrapper; Class_Initialize_Renamed does not reset it.
    ''' </summary>
    Public bPrintedApart As Boolean

    Public Property DiscountRate() As GBasic.GBDouble
        Set(ByVal Value As GBasic.GBDouble)
            mvarDiscountRate = Value
        End Set
        Get
            DiscountRate = mvarDiscountRate
        End Get
    End Property


    Public Property TaxRate() As GBasic.GBDouble
        Set(ByVal Value As GBasic.GBDouble)
            mvarTaxRate = Value
        End Set
        Get
            TaxRate = mvarTaxRate
        End Get
    End Property


    Public Property TicketLabel() As GBasic.GBString
        Set(ByVal Value As GBasic.GBString)
            mvarTicketLabel = Value
        End Set
        Get
            TicketLabel = mvarTicketLabel
        End Get
    End Property


    Public Property Label() As GBasic.GBString
        Set(ByVal Value As GBasic.GBString)
            mvarLabel = Value
        End Set
        Get
            Label = mvarLabel
        End Get
    End Property

    Public Property Amount() As GBasic.GBDouble
        Set(ByVal Value As GBasic.GBDouble)
            mvarAmount = Value
        End Set
        Get
            Amount = mvarAmount
        End Get
    End Property


    Public Property UnitPrice() As GBasic.GBDouble
        Set(ByVal Value As GBasic.GBDouble)
            mvarUnitPrice = Value
        End Set
        Get
            UnitPrice = mvarUnitPrice
        End Get
    End Property


    Public Property Quantity() As Short
        Set(ByVal Value As Short)
            mvarQuantity = Value
        End Set
        Get
            Quantity = mvarQuantity
        End Get
    End Property


    Public Property Usage() As Short
        Set(ByVal Value As Short)
            mvarUsage = Value
        End Set
        Get
            Usage = mvarUsage
        End Get
    End Property

    Public Property LinkQuantity() As Short
        Set(ByVal Value As Short)
            mvarLinkQuantity = Value
        End Set
        Get
            LinkQuantity = mvarLinkQuantity
        End Get
    End Property

    ''' <summary>
    ''' Starts at -2 rather than 0 after construction or a reset.
    ''' </summary>
    Public Property NumberOfPrinted() As Short
        Set(ByVal Value As Short)
            mvarNumberOfPrinted = Value
        End Set
        Get
            NumberOfPrinted = mvarNumberOfPrinted
        End Get
    End Property

    Public Property InternalRef() As Double
        Set(ByVal Value As Double)
            mvarInternalRef = Value
        End Set
        Get
            InternalRef = mvarInternalRef
        End Get
    End Property

    Public Property MinUnit() As Short
        Set(ByVal Value As Short)
            mvarMinUnit = Value
        End Set
        Get
            MinUnit = mvarMinUnit
        End Get
    End Property

    Public Property MaxUnit() As Short
        Set(ByVal Value As Short)
            mvarMaxUnit = Value
        End Set
        Get
            MaxUnit = mvarMaxUnit
        End Get
    End Property

    Public Property Code() As GBasic.GBString
        Set(ByVal Value As GBasic.GBString)
            mvarCode = Value
        End Set
        Get
            Code = mvarCode
        End Get
    End Property

    Public Property LOptional() As GBasic.GBBoolean
        Set(ByVal Value As GBasic.GBBoolean)
            mvarLOptional = Value
        End Set
        Get
            LOptional = mvarLOptional
        End Get
    End Property

    Public Property MoreInfoLink() As GBasic.GBBoolean
        Set(ByVal Value As GBasic.GBBoolean)
            mvarMoreInfoLink = Value
        End Set
        Get
            MoreInfoLink = mvarMoreInfoLink
        End Get
    End Property

    Public Property SupportUsed() As GBasic.GBBoolean
        Set(ByVal Value As GBasic.GBBoolean)
            mvarSupportUsed = Value
        End Set
        Get
            SupportUsed = mvarSupportUsed
        End Get
    End Property

    Public Property PriceMode() As GData.GDeclaration.ETicketPriceMode
        Set(ByVal Value As GData.GDeclaration.ETicketPriceMode)
            mvarPriceMode = Value
        End Set
        Get
            PriceMode = mvarPriceMode
        End Get
    End Property

    ''' <summary>
    ''' Returns False when the mandatory fields are missing, without calling MGUISale. Otherwise it
    ''' returns the result of MGUISale.AddNewLinkTicket.
    ''' </summary>
    Public Function AddNew() As Boolean
        Dim Added As Boolean

        Added = True

        Added = ValidateAddNew()

        If Added Then
            Added = GGlobal.MGUISale.AddNewLinkTicket(Me)
        End If

        AddNew = Added
    End Function

    ''' <summary>
    ''' Uses the same mandatory check as AddNew, then returns the result of
    ''' MGUISale.UpdateLinkTicket.
    ''' </summary>
    Public Function Update() As Boolean
        Dim Updated As Boolean

        Updated = True

        Updated = ValidateUpdate()

        If Updated Then
            Updated = GGlobal.MGUISale.UpdateLinkTicket(Me)
        End If

        Update = Updated
    End Function

    ''' <summary>
    ''' Validation always passes here, so the result comes only from MGUISale.DeleteLinkTicket.
    ''' </summary>
    Public Function Delete() As Boolean
        Dim Deleted As Boolean

        Deleted = True

        Deleted = ValidateDelete()

        If Deleted Then
            Deleted = GGlobal.MGUISale.DeleteLinkTicket(Me)
        End If

        Delete = Deleted
    End Function

    Private Function ValidateDelete() As Boolean

        ValidateDelete = True

    End Function

    Private Function ValidateUpdate() As Boolean
        ValidateUpdate = Mandatory()
    End Function

    Private Function ValidateAddNew() As Boolean
        ValidateAddNew = Mandatory()
    End Function

    ''' <summary>
    ''' Requires a non-zero InternalRef and a non-empty Code. For example, InternalRef 12 with Code
    ''' "" gives False, and InternalRef 0 gives False without Code being read.
    ''' </summary>
    Private Function Mandatory() As Boolean

        Dim C As Boolean

        C = True

        If mvarInternalRef = 0 Then
            C = False
        End If

        If C And mvarCode.Value = "" Then
            C = False
        End If

        Mandatory = C

    End Function

    ''' <summary>
    ''' Puts every field except bPrintedApart back to its default. It is public, so callers can
    ''' reset an instance for reuse; the wrapper objects must already exist, as New creates them.
    ''' </summary>
    Public Sub Class_Initialize_Renamed()
        mvarInternalRef = 0

        mvarCode.Value = ""
        mvarMinUnit = 0
        mvarMaxUnit = 0
        mvarQuantity = 0
        mvarNumberOfPrinted = -2
        mvarTicketLabel.Value = ""
        mvarLabel.Value = ""
        mvarUnitPrice.Value = 0
        mvarAmount.Value = 0
        mvarLOptional.Value = False
        mvarLinkQuantity = 0
        mvarMoreInfoLink.Value = False
        mvarSupportUsed.Value = False
        mvarUsage = 0
        mvarTaxRate.Value = 0
        ' A fresh ticket uses the manual price mode until a caller sets another.
        mvarPriceMode = GData.GDeclaration.ETicketPriceMode.EPMManual
        mvarDiscountRate.Value = 0
    End Sub
    ''' <summary>
    ''' Every reference-type field is created here before the reset writes into its Value, which
    ''' needs a live object.
    ''' </summary>
    Public Sub New()
        mvarCode = New GBasic.GBString
        mvarLOptional = New GBasic.GBBoolean
        mvarTicketLabel = New GBasic.GBString
        mvarLabel = New GBasic.GBString
        mvarUnitPrice = New GBasic.GBDouble
        mvarAmount = New GBasic.GBDouble
        mvarMoreInfoLink = New GBasic.GBBoolean
        mvarSupportUsed = New GBasic.GBBoolean
        mvarTaxRate = New GBasic.GBDouble
        mvarDiscountRate = New GBasic.GBDouble
        Class_Initialize_Renamed()

    End Sub

    ''' <summary>
    ''' Drops the references to the wrapper objects. Afterwards, Mandatory and
    ''' Class_Initialize_Renamed would read or write through Nothing.
    ''' </summary>
    Private Sub Class_Terminate_Renamed()
        mvarCode = Nothing
        mvarTicketLabel = Nothing
        mvarLabel = Nothing
        mvarUnitPrice = Nothing
        mvarAmount = Nothing
        mvarLOptional = Nothing
        mvarMoreInfoLink = Nothing
        mvarSupportUsed = Nothing
        mvarTaxRate = Nothing
        mvarDiscountRate = Nothing
    End Sub

End Class
