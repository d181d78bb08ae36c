Public Module GDeclaration
    ''' <summary>Where the cash-state report is made: at the till, while the cash desk is open, or in the adjustment of a stopped one.</summary>
    Public Enum EReportMode
        ERMSale = 0
        ERMAdjustment = 1
    End Enum

    ''' <summary>The engine of the client reports, for the code that imports this module.</summary>
    Public ReadOnly Property GRC() As GReportClient.GGReportClient
        Get
            Return New GReportClient.GRCGlobal().GRC
        End Get
    End Property
End Module
