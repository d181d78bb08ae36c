' Holds a more-info code with Store and Obligatory flags; the constructor creates each wrapper, so
' none of the public fields is Nothing right after construction.
Option Strict Off
Option Explicit On
Friend Class GSLinkMoreInfo
	Public Code As GBasic.GBString
	Public Store As GBasic.GBBoolean
	Public Obligatory As GBasic.GBBoolean
	
	Private Sub Class_Initialize_Renamed()
		Code = New GBasic.GBString
		Store = New GBasic.GBBoolean
		Obligatory = New GBasic.GBBoolean
	End Sub
	Public Sub New()
		Class_Initialize_Renamed()
	End Sub
	
	Private Sub Class_Terminate_Renamed()
		Code = Nothing
		Store = Nothing
		Obligatory = Nothing
	End Sub
End Class
