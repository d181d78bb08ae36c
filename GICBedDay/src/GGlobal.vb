' Holds process-wide state shared by every GGICBedDay instance: the setup flag, configuration,
' messages and the latest instance.
Option Strict Off
Option Explicit On

Imports GBasic

Module GGlobal
    Public InitOK As Boolean

    Public MMessage As GBasic.GMMessage
    Public Config As GBasic.GConfig
    Public Const CONTROL As Short = 1
    Public GICBDI As GGICBedDay

End Module
