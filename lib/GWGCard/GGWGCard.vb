''' <summary>Hands out the one GGWGCard engine of the process.</summary>
Public Class GWGCDGlobal
    Private Shared ReadOnly m_GWGCD As New GGWGCard()

    Public ReadOnly Property GWGCD() As GGWGCard
        Get
            Return m_GWGCD
        End Get
    End Property
End Class

''' <summary>The windows of the card engine (GCard); they serve the connected cashier.</summary>
Public Class GGWGCard
    ''' <summary>The cashier the windows serve; Nothing before InitAfterConnect.</summary>
    Public ReadOnly Property Cashier As GData.GCashier

    ''' <summary>The windows work on the card engine: True when its database is open.</summary>
    Public Function Init() As Boolean
        Return New GCard.GCGlobal().GC.IsConnected
    End Function

    Public Sub InitAfterConnect(ByVal Cashier As GData.GCashier)
        _Cashier = Cashier
    End Sub
End Class
