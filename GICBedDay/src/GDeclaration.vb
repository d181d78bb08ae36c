' Declares the domain enumeration, whose only member is the contract follow-up domain.
Option Strict Off
Option Explicit On

Public Class GDeclaration
    Public Enum EGICBDDomain
        EGICBDContractFollowup
    End Enum
End Class
