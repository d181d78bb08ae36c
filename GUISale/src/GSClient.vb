' Groups a customer's and a client's codes, card and order numbers with personal and contact
' details, all as public GBString fields. New allocates every field and only then calls
' Class_Initialize_Renamed to set each Value to an empty string. The reverse order would
' dereference fields that were never allocated. Class_Terminate_Renamed sets every reference back
' to Nothing.
Imports GBasic

Class GSClient
	
	Public CompanyCode As GBString
	Public CustomerCode As GBString
	Public CustomerType As GBString
	Public CustomerName As GBString
	Public ClientCode As GBString
	Public ClientType As GBString
	Public ClientName As GBString
	Public CardNumber As GBString
	Public OrderCode As GBString
	
	Public Name As GBString
	Public SurName As GBString
	Public Address1 As GBString
	Public Address2 As GBString
	Public Address3 As GBString
	Public PostCode As GBString
	Public Town As GBString
	Public Country As GBString
	Public TelephonNumber As GBString
	Public FaxNumber As GBString
	Public Mail As GBString
	Public Comment As GBString
	Public Nationality As GBString
	
	''' <summary>
	''' Assumes New has already allocated each field. A field added to the class needs both an
	''' allocation in New and a reset here, or reading its Value fails.
	''' </summary>
	Private Sub Class_Initialize_Renamed()
		CompanyCode.Value = ""
		CustomerCode.Value = ""
		CustomerType.Value = ""
		CustomerName.Value = ""
		ClientCode.Value = ""
		ClientType.Value = ""
		ClientName.Value = ""
		CardNumber.Value = ""
		OrderCode.Value = ""
		
		Name.Value = ""
		SurName.Value = ""
		Address1.Value = ""
		Address2.Value = ""
		Address3.Value = ""
		PostCode.Value = ""
		Town.Value = ""
		Country.Value = ""
		TelephonNumber.Value = ""
		FaxNumber.Value = ""
		Mail.Value = ""
		Comment.Value = ""
		Nationality.Value = ""
	End Sub
	
	Public Sub New()
        CompanyCode = New GBString
		CustomerCode = New GBString
		CustomerType = New GBString
		CustomerName = New GBString
		ClientCode = New GBString
		ClientType = New GBString
		ClientName = New GBString
		CardNumber = New GBString
		OrderCode = New GBString
		
        Name = New GBString
		SurName = New GBString
		Address1 = New GBString
		Address2 = New GBString
		Address3 = New GBString
		PostCode = New GBString
		Town = New GBString
		Country = New GBString
		TelephonNumber = New GBString
		FaxNumber = New GBString
		Mail = New GBString
		Comment = New GBString
		Nationality = New GBString
		
		Class_Initialize_Renamed()
	End Sub
	
	''' <summary>
	''' After this runs, every field is Nothing, so any later access to a field's Value on this
	''' object fails.
	''' </summary>
	Private Sub Class_Terminate_Renamed()
		CompanyCode = Nothing
		CustomerCode = Nothing
		CustomerType = Nothing
		CustomerName = Nothing
		ClientCode = Nothing
		ClientType = Nothing
		ClientName = Nothing
		CardNumber = Nothing
		OrderCode = Nothing
		Name = Nothing
		SurName = Nothing
		Nationality = Nothing
		Address1 = Nothing
		Address2 = Nothing
		Address3 = Nothing
		PostCode = Nothing
		Town = Nothing
		Country = Nothing
		TelephonNumber = Nothing
		FaxNumber = Nothing
		Mail = Nothing
		Comment = Nothing
	End Sub
End Class
