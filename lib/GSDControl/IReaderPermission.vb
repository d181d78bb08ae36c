''' <summary>
''' A reader driver that reads the data carriers of the access control: the card on one of its
''' sources, with its ids, its personalisation and the records written on its chip.
''' </summary>
Public Interface IReaderPermission
    ''' <summary>
    ''' Reads the card on a source of the reader. The answer always comes back; when no card could
    ''' be read its ErrorMessage says why.
    ''' </summary>
    Function ReadPermission(ByVal ReaderSource As GDevice.EPaperSource) As ReadPermissionData

    ''' <summary>Ends a read; Mode 0 gives the card back to the customer.</summary>
    Sub EndReadPermission(ByVal Mode As Integer)

    ''' <summary>A card as read: its ids, its personalisation and its permissions.</summary>
    Class ReadPermissionData
        ''' <summary>The serial number of the card, as the reader reads it.</summary>
        Public Property SerialNumber As String = ""
        ''' <summary>The chip of the card, as the access control knows it; Nothing for a card without one.</summary>
        Public Property DataCarrierId As DataCarrierIdView
        ''' <summary>The personalisation written on the card; Nothing when none.</summary>
        Public Property PersoClient As GDevice.GPersoClient
        ''' <summary>The records written on the chip, Key=Value, as read.</summary>
        Public ReadOnly Property ChipData As New List(Of String)
        ''' <summary>The permissions of the card: those of its chip and those of the server.</summary>
        Public Property Permissions As New GPermissionCollection()
        ''' <summary>Why no card could be read; "" when one was.</summary>
        Public Property ErrorMessage As String = ""

        ''' <summary>The id of the chip; "" for a card without one.</summary>
        Public ReadOnly Property ChipId As String
            Get
                Return If(DataCarrierId Is Nothing, "", DataCarrierId.Id)
            End Get
        End Property

        ''' <summary>
        ''' What names the card for the sale: its chip as "&lt;chip type&gt;-&lt;chip id&gt;", or its
        ''' serial number for a card without a chip.
        ''' </summary>
        Public ReadOnly Property SerialNumberAndChipId As String
            Get
                Return If(DataCarrierId Is Nothing, SerialNumber, DataCarrierId.ToString())
            End Get
        End Property
    End Class
End Interface
