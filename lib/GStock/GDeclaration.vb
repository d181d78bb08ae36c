Public Module GDeclaration
    ''' <summary>
    ''' The kind of a stock flow (column Type of Flow). An outgoing flow carries its quantity with
    ''' its sign: negative takes articles out of the stock, positive puts them back.
    ''' </summary>
    Public Enum EFlowType
        EFlowTypeSortie = 1
    End Enum
End Module
