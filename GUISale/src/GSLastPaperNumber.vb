' Holds the last paper number recorded for a paper company code and paper code, and passes itself
' to the cash desk to insert or update that record. The constructor creates a new GBString for
' each code and sets the number to zero, so callers only assign the three properties before AddNew
' or Update.
Option Strict Off
Option Explicit On
Friend Class GSLastPaperNumber
	'local variable to hold the value of the associated property
	Private mvarPaperCompanyCode As GBasic.GBString
	Private mvarPaperCode As GBasic.GBString
    Private mvarNumber As Integer
	
	Public Property PaperCompanyCode() As GBasic.GBString
		Get
            Return mvarPaperCompanyCode
		End Get
		Set(ByVal Value As GBasic.GBString)
			mvarPaperCompanyCode = Value
		End Set
	End Property
	
	Public Property PaperCode() As GBasic.GBString
		Get
            Return mvarPaperCode
		End Get
		Set(ByVal Value As GBasic.GBString)
			mvarPaperCode = Value
		End Set
	End Property
	
	Public Property Number() As Integer
		Get
            Return mvarNumber
		End Get
		Set(ByVal Value As Integer)
			mvarNumber = Value
		End Set
	End Property
	
	''' <summary>
	''' Hands this instance and GCommit to the cash desk and returns that call's result; Update does
	''' the same through the update routine.
	''' </summary>
	Public Function AddNew(ByRef GCommit As Boolean) As Boolean
        AddNew = GGlobal.MSCashDesk.AddNewSLastPaperNumber(Me, GCommit)
	End Function
	
	Public Function Update(ByRef GCommit As Boolean) As Boolean
		Update = GGlobal.MSCashDesk.UpdateSLastPaperNumber(Me, GCommit)
	End Function
	
	Private Sub Class_Initialize_Renamed()
		PaperCompanyCode = New GBasic.GBString
		PaperCode = New GBasic.GBString
		Number = 0
	End Sub
	Public Sub New()
		Class_Initialize_Renamed()
	End Sub
	
	Private Sub Class_Terminate_Renamed()
		PaperCompanyCode = Nothing
		PaperCode = Nothing
	End Sub
End Class
