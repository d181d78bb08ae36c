Option Strict Off
Option Explicit On

''' <summary>
''' GDeclaration contains constants and variables specific to the application
''' </summary>
Module GDeclaration
    ''' <summary>
    ''' Domain numbers passed to MMessage.FindMessage to choose which group a label is looked up in.
    ''' </summary>
    Public Enum EUITSKPDomain As Integer
        EUITDfrmGTSKP = 0
        EUITDTskPrinting = 1
    End Enum
End Module
