Public Module GDeclaration
    ''' <summary>What the cashier chose in the window of a free-time card.</summary>
    Public Enum EShowAction
        ''' <summary>The window was closed with nothing to do.</summary>
        EClose = 0
        EDayAddOn = 1
        EHalfDayAddOn = 2
        ENightAddOn = 3
        ''' <summary>Give back the card's credit and insurance.</summary>
        ERepayment = 4
        ''' <summary>Turn the card's insurance days into credit.</summary>
        ETransfert = 5
        ''' <summary>Give back the guarantee of a card with nothing left on it.</summary>
        EGuaranteeRepeament = 6
        ''' <summary>Show what the card was used for.</summary>
        EShowConso = 7
        ''' <summary>Read another card.</summary>
        ENewRead = 8
        ''' <summary>Open the card's client.</summary>
        EOpenClient = 9
    End Enum
End Module
