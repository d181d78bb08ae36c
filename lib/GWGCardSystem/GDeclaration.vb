Public Module GDeclaration
    ''' <summary>What a card window is opened for.</summary>
    Public Enum EWindowMode
        ''' <summary>To pick an existing card by its serial number.</summary>
        EWMSelect = 0
    End Enum
End Module
