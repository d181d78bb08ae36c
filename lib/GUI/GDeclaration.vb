''' <summary>
''' The enumerations of the library. Where the code names one value in several ways, each name
''' stands for the same value.
''' </summary>
Public Class GDeclaration
    ''' <summary>
    ''' The texts shared by the windows (button captions, labels): message &lt;value&gt; of domain 0
    ''' of the GUI message file.
    ''' </summary>
    Public Enum EGGUIDglobalMessages
        EGGUIDGlobalOK = 1
        EOk = EGGUIDGlobalOK
        EGOk = EGGUIDGlobalOK
        EDgMOK = EGGUIDGlobalOK
        EGcmdOK = EGGUIDGlobalOK
        EGUIDOK = EGGUIDGlobalOK
        EAOK = EGGUIDGlobalOK
        EGGDgOk = EGGUIDGlobalOK
        GUI_OKButton = EGGUIDGlobalOK
        EGGUIDGlobalCancel = 2
        ECancel = EGGUIDGlobalCancel
        EGCancel = EGGUIDGlobalCancel
        EcmdCancel = EGGUIDGlobalCancel
        EGUIMessageCancel = EGGUIDGlobalCancel
        egguidgmCancel = EGGUIDGlobalCancel
        EDgMCancel = EGGUIDGlobalCancel
        EGcmdCancel = EGGUIDGlobalCancel
        EGUIDCancel = EGGUIDGlobalCancel
        EACancel = EGGUIDGlobalCancel
        EGGDgCancel = EGGUIDGlobalCancel
        GUI_CancelCancelButton = EGGUIDGlobalCancel
        EGGUIDGlobalClose = 3
        EGGUIDcmdClose = EGGUIDGlobalClose
        EcmdClose = EGGUIDGlobalClose
        EClose = EGGUIDGlobalClose
        Close = EGGUIDGlobalClose
        EGUIMessageDelete = 4
        EcmdDelete = EGUIMessageDelete
        EcmdOpen = 5
        EcmdCreate = 6
        ERetry = 7
        EGGUIDGlobalProgress = 8
        HLPLbl = 9
        egguidgmSaveAs = 10
        egguidgmLoadFile = 11
        egguidgmPath = 12
    End Enum

    ''' <summary>The days of the week, Sunday first, as the culture names them.</summary>
    Public Enum EGUIDaylabel
        EGUISunday = 1
        EGUIMonday = 2
        EGUITuesday = 3
        EGUIWednesday = 4
        EGUIThursday = 5
        EGUIFriday = 6
        EGUISaturday = 7
    End Enum

    ''' <summary>The months, January = 1, as the culture names them.</summary>
    Public Enum EGUIMonthLabel
        EGUIMonthJanuary = 1
        EGUIMonthFebruary = 2
        EGUIMonthMarch = 3
        EGUIMonthApril = 4
        EGUIMonthMay = 5
        EGUIMonthJune = 6
        EGUIMonthJuly = 7
        EGUIMonthAugust = 8
        EGUIMonthSeptember = 9
        EGUIMonthOctober = 10
        EGUIMonthNovember = 11
        EGUIMonthDecember = 12
    End Enum

    ''' <summary>Units of time, named in the GUI message file (domain 3 singular, domain 4 plural).</summary>
    Public Enum EGUIDateTimeLabel
        EGLDay = 0
    End Enum

    ''' <summary>
    ''' The standard questions of GMessageBox.Display: text in domain 1, title in domain 2 of the
    ''' GUI message file.
    ''' </summary>
    Public Enum ETypeMessageBox
        ''' <summary>Delete the chosen item?</summary>
        EDelete = 0
        ''' <summary>Delete a file that has been loaded?</summary>
        MESSAGE_FILELOADED = 1
        ''' <summary>Go on?</summary>
        EYesNo = 2
        ''' <summary>Leave the order entry?</summary>
        OrderEntry = 3
    End Enum

    ''' <summary>The answers of the questions, as MsgBoxResult gives them.</summary>
    Public Enum EAction
        eYes = MsgBoxResult.Yes
        eNo = MsgBoxResult.No
    End Enum
End Class
