Public Module GDeclaration
    ''' <summary>How the photo window was left.</summary>
    Public Enum EGPShowResult
        ''' <summary>A photo was taken and saved.</summary>
        EGPRFinish = 0
        ''' <summary>The sale of the ticket is given up.</summary>
        EGPRCancel = 1
        ''' <summary>No photo, for this ticket and the tickets that follow.</summary>
        EGPRAllMoreInfo = 2
    End Enum
End Module
