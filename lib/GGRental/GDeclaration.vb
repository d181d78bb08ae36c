Public Module GDeclaration
    ''' <summary>
    ''' The state of a rental (column State of Rental). In the rental window's lists it tells what
    ''' is done with the rental: a rental on the badge that the window gives back keeps ERSBadge.
    ''' </summary>
    Public Enum ERentState
        ''' <summary>The article is out, its rental written on the client's badge.</summary>
        ERSBadge = 0
        ''' <summary>The article was given back: its real price is calculated.</summary>
        ERSReturned = 1
        ''' <summary>The article was replaced by another, whose rental goes on.</summary>
        ERSExchanged = 2
        ''' <summary>Stays out: the rental window leaves it on the badge.</summary>
        ERSKept = 3
    End Enum

    ''' <summary>What the rental window is used for.</summary>
    Public Enum ERentalFunction
        ''' <summary>Renting articles, written on the client's badge.</summary>
        ESale = 0
        ''' <summary>Giving articles back with the badge, which is written again.</summary>
        EReturn = 1
        ''' <summary>Giving articles back without the badge: the client is found by his code.</summary>
        EReturnPI = 2
    End Enum
End Module
