' Holds one cash state record for a company, user and cash desk, with its position number,
' accounting and creation dates, first and last ticket numbers, status and turnover. The
' constructor creates every wrapper field before any property can be read. AddNew and Update hand
' the whole object to the shared GGlobal.MSCashStateControl store. The two file name methods build
' the name of a .mdb database from the same key fields. Status decides the name: a committed state
' maps to one file per company, user, model and desk, and any other status adds the accounting
' date folder and the position number.
Option Strict Off
Option Explicit On 

Class GSCashStateControl
	
	Private mvarCompanyCode As GBasic.GBString
	Private mvarInternalRef As GBasic.GBString
	Private mvarUserCode As GBasic.GBString
	Private mvarCashDeskCode As GBasic.GBString
	Private mvarCashDeskModelCode As GBasic.GBString
	Private mvarPositionNumber As Integer
	Private mvarAccountingDate As GBasic.GBDate
	Private mvarCreationDate As GBasic.GBDate
	Private mvarNumFirstTicket As Integer
	Private mvarNumLastTicket As Integer
	''' <summary>
	''' Stored as Short but exposed through Status as ECashStateStatus; the conversion in both
	''' directions depends on Option Strict Off.
	''' </summary>
	Private mvarStatus As Short
	Private mvarTurnOver As GBasic.GBDouble
	
	Public Property CompanyCode() As GBasic.GBString
		Get
			CompanyCode = mvarCompanyCode
		End Get
		Set(ByVal Value As GBasic.GBString)
			mvarCompanyCode = Value
		End Set
	End Property
	
	Public Property InternalRef() As GBasic.GBString
		Get
			InternalRef = mvarInternalRef
		End Get
		Set(ByVal Value As GBasic.GBString)
			mvarInternalRef = Value
		End Set
	End Property
	
	Public Property UserCode() As GBasic.GBString
		Get
			UserCode = mvarUserCode
		End Get
		Set(ByVal Value As GBasic.GBString)
			mvarUserCode = Value
		End Set
	End Property
	
	Public Property CashDeskCode() As GBasic.GBString
		Get
			CashDeskCode = mvarCashDeskCode
		End Get
		Set(ByVal Value As GBasic.GBString)
			mvarCashDeskCode = Value
		End Set
	End Property
	
	Public Property CashDeskModelCode() As GBasic.GBString
		Get
			CashDeskModelCode = mvarCashDeskModelCode
		End Get
		Set(ByVal Value As GBasic.GBString)
			mvarCashDeskModelCode = Value
		End Set
	End Property
	
	Public Property PositionNumber() As Integer
		Get
			PositionNumber = mvarPositionNumber
		End Get
		Set(ByVal Value As Integer)
			mvarPositionNumber = Value
		End Set
	End Property
	
	Public Property AccountingDate() As GBasic.GBDate
		Get
			AccountingDate = mvarAccountingDate
		End Get
		Set(ByVal Value As GBasic.GBDate)
			mvarAccountingDate = Value
		End Set
	End Property
	
	Public Property CreationDate() As GBasic.GBDate
		Get
			CreationDate = mvarCreationDate
		End Get
		Set(ByVal Value As GBasic.GBDate)
			mvarCreationDate = Value
		End Set
	End Property
	
	Public Property NumFirstTicket() As Integer
		Get
			NumFirstTicket = mvarNumFirstTicket
		End Get
		Set(ByVal Value As Integer)
			mvarNumFirstTicket = Value
		End Set
	End Property
	
	Public Property NumLastTicket() As Integer
		Get
			NumLastTicket = mvarNumLastTicket
		End Get
		Set(ByVal Value As Integer)
			mvarNumLastTicket = Value
		End Set
	End Property
	
	Public Property Status() As GSale.GDeclaration.ECashStateStatus
		Get
			Status = mvarStatus
		End Get
		Set(ByVal Value As GSale.GDeclaration.ECashStateStatus)
			mvarStatus = Value
		End Set
	End Property
	
	Public Property TurnOver() As GBasic.GBDouble
		Get
			TurnOver = mvarTurnOver
		End Get
		Set(ByVal Value As GBasic.GBDouble)
			mvarTurnOver = Value
		End Set
	End Property
	
	''' <summary>
	''' Passes the record to the shared store for insertion and returns the store's Boolean result
	''' unchanged; GCommit is ByRef, so the store may change the caller's flag.
	''' </summary>
	Public Function AddNew(ByRef GCommit As Boolean) As Boolean
		
		AddNew = GGlobal.MSCashStateControl.AddNewSCashStateControl((Me), GCommit)
		
	End Function
	
	Public Function Update(ByRef GCommit As Boolean) As Boolean
		
		Update = GGlobal.MSCashStateControl.UpdateSCashStateControl((Me), GCommit)
		
	End Function
	
	Public Function GetFileName() As String
		Dim FileName As String
		
		' The base name joins the company, user, cash desk model and desk codes with hyphens; for
		' example, C1, U2, M and D3 give C1-U2-M-D3.
		FileName = mvarCompanyCode.Value & "-" & mvarUserCode.Value & "-" & mvarCashDeskModelCode.Value & "-" & CashDeskCode.Value
		
		If mvarStatus = GSale.GDeclaration.ECashStateStatus.eCSSCommited Then
			FileName = GBasicGBGlobal_definst.GB.GPath & "\DB\" & mvarCompanyCode.Value & "\" & FileName
		Else
			' A state that is not committed sits in its own accounting date folder with a position
			' suffix, so with position 4 the file becomes GPath\DB\C1\(date
			' folder)\C1-U2-M-D3-4.mdb.
			FileName = GBasicGBGlobal_definst.GB.GPath & "\DB\" & mvarCompanyCode.Value & "\" & mvarAccountingDate.DateFormatStringRevDB & "\" & FileName & "-" & mvarPositionNumber
		End If
		
		FileName = FileName & ".mdb"
		
		GetFileName = FileName
		
	End Function
	
	Public Function GetFileNameWithOutPath() As String
		Dim FileName As String
		
		FileName = mvarCompanyCode.Value & "-" & mvarUserCode.Value & "-" & mvarCashDeskModelCode.Value & "-" & CashDeskCode.Value
		
		' Must stay in step with GetFileName: only states that are not committed carry the
		' position suffix, so both methods give the same file name.
		If mvarStatus <> GSale.GDeclaration.ECashStateStatus.eCSSCommited Then
			FileName = FileName & "-" & mvarPositionNumber
		End If
		
		FileName = FileName & ".mdb"
		
		GetFileNameWithOutPath = FileName
		
	End Function
	
	''' <summary>
	''' Each wrapper object is created before its Value is assigned, because setting Value on an
	''' unallocated field would fail.
	''' </summary>
	Private Sub Class_Initialize_Renamed()
		mvarCompanyCode = New GBasic.GBString
		mvarInternalRef = New GBasic.GBString
		mvarUserCode = New GBasic.GBString
		mvarCashDeskCode = New GBasic.GBString
		mvarCashDeskModelCode = New GBasic.GBString
		mvarAccountingDate = New GBasic.GBDate
		mvarCreationDate = New GBasic.GBDate
		mvarTurnOver = New GBasic.GBDouble
		
		mvarCompanyCode.Value = ""
		mvarInternalRef.Value = ""
		mvarUserCode.Value = ""
		mvarCashDeskCode.Value = ""
		mvarCashDeskModelCode.Value = ""
		mvarPositionNumber = 0
		' The accounting date starts null, and the creation date is stamped with the current time
		' when the object is constructed, not when it is saved.
		mvarAccountingDate.SetDateNull()
		mvarCreationDate.Value = Now
		mvarNumFirstTicket = 0
		mvarNumLastTicket = 0
		mvarStatus = 0
		mvarTurnOver.Value = 0
		
	End Sub
	
	Public Sub New()
		MyBase.New()
		Class_Initialize_Renamed()
	End Sub
End Class
