' Exposes one GGAdmin held in GGlobal.GADMI and creates it when the first GAdminGlobal is built.
Option Strict Off
Option Explicit On

Public Class GAdminGlobal

    ' ****************************************************************************** CLASS METHODS
    Private Sub Class_Initialize_Renamed()
        ' Runs only while no instance exists, so later GAdminGlobal objects share it; InitOK is
        ' reset to False only when a new one is created.
        If GGlobal.GADMI Is Nothing Then
            GADMI = New GGAdmin
            InitOK = False
        End If
    End Sub

    ' ************************************************************************** PROPERTIES METHODS
    Public ReadOnly Property GADM() As GGAdmin
        Get
            Return (GGlobal.GADMI)
        End Get
    End Property

    Public Sub New()
        Call Class_Initialize_Renamed()
    End Sub
End Class
