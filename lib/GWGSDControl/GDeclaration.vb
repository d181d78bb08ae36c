Public Module GDeclaration
    ''' <summary>The reports of the access control.</summary>
    Public Enum EReportControlName
        ''' <summary>The passages of one keycard.</summary>
        EFollowKeycard = 0
    End Enum

    ''' <summary>What the cashier chose to do in the view of a card.</summary>
    Public Enum DisplayActionEnum
        ''' <summary>Nothing more: back to the sale.</summary>
        RedirectToSales = 0
        ''' <summary>Read the card again.</summary>
        EDARetry = 1
        ''' <summary>Take the whole card back.</summary>
        EDARecycle = 2
        ''' <summary>Take the chosen permissions off the card.</summary>
        EDARecyclePerm = 3
        EDACancelPerm = 4
        EDARefundPerm = 5
        EDAReloadPerm = 6
        ''' <summary>The name the free-time card view gives EDARetry.</summary>
        NewRead = EDARetry
    End Enum
End Module
