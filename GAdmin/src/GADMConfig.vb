' Holds an administrator name and a password as GBString values and persists them by passing the
' whole object to GGlobal.MADMConfig.Update.
Option Strict Off
Option Explicit On

Imports GBasic

Public Class GADMConfig
    Private mvarAdministrator As New GBString
    Private mvarPassword As New GBString

    ' ****************************************************************************** CLASS METHODS
    Public Function Update() As Boolean
        ' Passes this object with the flag True and returns that call's result unchanged, so any
        ' failure is reported only through the Boolean.
        Return (GGlobal.MADMConfig.Update(Me, True))
    End Function
    ' ************************************************************************** PROPERTIES METHODS
    Public Property Password() As GBString
        Get
            Return (mvarPassword)
        End Get
        Set(ByVal Value As GBString)
            mvarPassword = Value
        End Set
    End Property

    Public Property Administrator() As GBString
        Get
            Return (mvarAdministrator)
        End Get
        Set(ByVal Value As GBString)
            mvarAdministrator = Value
        End Set
    End Property
End Class
