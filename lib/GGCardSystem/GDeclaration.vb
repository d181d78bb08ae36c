Public Module GDeclaration
    ''' <summary>The card systems.</summary>
    Public Enum ECardSystem
        ''' <summary>The private cards in the card engine's reader-writer.</summary>
        ECardSystemCard = 1
        ''' <summary>Keycards, known by the serial number typed or read.</summary>
        ECSKeycard = 2
        ''' <summary>Contactless cards, read by a keycard printer's contactless reader.</summary>
        ECSContactless = 3
    End Enum
End Module
