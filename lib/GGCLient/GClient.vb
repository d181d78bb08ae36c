Imports GBasic

''' <summary>
''' A client of a company (table Client): a person known to the client server, who may belong to a
''' family and hold cards (table BadgeHisto). NPAI tells that mail sent to his address came back.
''' A client is valid until he is blocked.
''' </summary>
Public Class GClient
    Public ReadOnly CompanyCode As New GBString()
    Public ReadOnly Code As New GBString()
    Public ReadOnly Name As New GBString()
    Public ReadOnly SurName As New GBString()
    Public ReadOnly ClientType As New GBString()
    Public ReadOnly Address1 As New GBString()
    Public ReadOnly Address2 As New GBString()
    Public ReadOnly Address3 As New GBString()
    Public ReadOnly PostCode As New GBString()
    Public ReadOnly Town As New GBString()
    Public ReadOnly BirthDate As New GBDate()
    Public ReadOnly Comment As New GBString()
    ''' <summary>The reference of the client outside the server.</summary>
    Public ReadOnly CExternalRef As New GBString()
    ''' <summary>The contract customer the client buys under; "" when none.</summary>
    Public ReadOnly ContractCustomer_CompanyCode As New GBString()
    Public ReadOnly ContractCustomer_Code As New GBString()
    Public ReadOnly NPAI As New GBBoolean()
    Public ReadOnly Valid As New GBBoolean() With {.Value = True}
    ''' <summary>The family of the client; "" when none.</summary>
    Public ReadOnly Family_Code As New GBString()
    ''' <summary>The card through which the client was chosen for the sale; Nothing when none.</summary>
    Public Property CurrentBadgeHisto As GBadgeHisto

    Private m_Badges As Queue(Of DataRow)

    Private Const Columns As String = "CompanyCode, Code, Name, SurName, ClientType, Address1, Address2, Address3, PostCode, Town, BirthDate, Comment, CExternalRef, ContractCustomer_CompanyCode, ContractCustomer_Code, NPAI, Valid, Family_Code"

    Friend Sub Load(ByVal Row As DataRow)
        CompanyCode.SQLToVB(Row("CompanyCode"))
        Code.SQLToVB(Row("Code"))
        Name.SQLToVB(Row("Name"))
        SurName.SQLToVB(Row("SurName"))
        ClientType.SQLToVB(Row("ClientType"))
        Address1.SQLToVB(Row("Address1"))
        Address2.SQLToVB(Row("Address2"))
        Address3.SQLToVB(Row("Address3"))
        PostCode.SQLToVB(Row("PostCode"))
        Town.SQLToVB(Row("Town"))
        BirthDate.SQLToVB(Row("BirthDate"))
        Comment.SQLToVB(Row("Comment"))
        CExternalRef.SQLToVB(Row("CExternalRef"))
        ContractCustomer_CompanyCode.SQLToVB(Row("ContractCustomer_CompanyCode"))
        ContractCustomer_Code.SQLToVB(Row("ContractCustomer_Code"))
        NPAI.SQLToVB(Row("NPAI"))
        Valid.SQLToVB(Row("Valid"))
        Family_Code.SQLToVB(Row("Family_Code"))
    End Sub

    Private Function Values() As Object()
        Return {CompanyCode.Value, Code.Value, Name.Value, SurName.Value, ClientType.Value, Address1.Value, Address2.Value, Address3.Value, PostCode.Value, Town.Value,
            GGGCLient.DateParameter(BirthDate), Comment.Value, CExternalRef.Value, ContractCustomer_CompanyCode.Value, ContractCustomer_Code.Value, NPAI.Value, Valid.Value, Family_Code.Value}
    End Function

    ''' <summary>
    ''' Records a new client, inside a transaction of its own when GCommit is True. False, with the
    ''' error in GGC.Error and GB.Error, when he has no code or the code is taken.
    ''' </summary>
    Public Function AddNew(ByVal GCommit As Boolean) As Boolean
        Dim ggc As GGGCLient = GGGCLient.GGC
        If Code.Value = "" Then Return ggc.Fail("GClient", "AddNew", "A client needs a code")
        Return ggc.Write(GCommit, Function()
                                      Dim found As DataTable = ggc.Query("GClient", "AddNew", "SELECT Code FROM Client WHERE CompanyCode = @p0 AND Code = @p1", CompanyCode.Value, Code.Value)
                                      If found Is Nothing Then Return False
                                      If found.Rows.Count > 0 Then Return ggc.Fail("GClient", "AddNew", "Client " & Code.Value & " already exists", Code.Value)
                                      Return ggc.Execute("GClient", "AddNew", "INSERT INTO Client (" & Columns & ") VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10, @p11, @p12, @p13, @p14, @p15, @p16, @p17)", Values())
                                  End Function)
    End Function

    ''' <summary>Writes the client back, inside a transaction of its own when GCommit is True.</summary>
    Public Function Update(ByVal GCommit As Boolean) As Boolean
        Dim ggc As GGGCLient = GGGCLient.GGC
        Return ggc.Write(GCommit, Function() ggc.Execute("GClient", "Update", "UPDATE Client SET Name = @p2, SurName = @p3, ClientType = @p4, Address1 = @p5, Address2 = @p6, Address3 = @p7, PostCode = @p8, Town = @p9, BirthDate = @p10, Comment = @p11, CExternalRef = @p12, ContractCustomer_CompanyCode = @p13, ContractCustomer_Code = @p14, NPAI = @p15, Valid = @p16, Family_Code = @p17 WHERE CompanyCode = @p0 AND Code = @p1", Values()))
    End Function

    ''' <summary>The code of the family of a client, as the server keeps it; Nothing when he has none (or is not found).</summary>
    Public Function WhatIsFamily(ByVal CompanyCode As GBString, ByVal Code As GBString) As GBString
        Dim row As DataRow = GGGCLient.GGC.FindRow("GClient", "WhatIsFamily", "Client " & GGGCLient.Text(Code), "SELECT Family_Code FROM Client WHERE CompanyCode = @p0 AND Code = @p1", GGGCLient.Text(CompanyCode), GGGCLient.Text(Code))
        If row Is Nothing OrElse GBString.ConvertFromSQL(row("Family_Code")) = "" Then Return Nothing
        Return New GBString(GBString.ConvertFromSQL(row("Family_Code")))
    End Function

    ''' <summary>The first card of the client, the newest first; FindNextBadgeHisto gives the next ones.</summary>
    Public Function FindFirstBadgeHisto(ByRef BadgeHisto As GBadgeHisto) As Boolean
        Dim rows As DataTable = GGGCLient.GGC.Query("GClient", "FindFirstBadgeHisto", "SELECT * FROM BadgeHisto WHERE CompanyCode = @p0 AND Client_Code = @p1 ORDER BY CreationDate DESC", CompanyCode.Value, Code.Value)
        m_Badges = If(rows Is Nothing, Nothing, New Queue(Of DataRow)(rows.Rows.Cast(Of DataRow)()))
        Return FindNextBadgeHisto(BadgeHisto)
    End Function

    ''' <summary>The next card of FindFirstBadgeHisto (a new object each time); False after the last.</summary>
    Public Function FindNextBadgeHisto(ByRef BadgeHisto As GBadgeHisto) As Boolean
        If m_Badges Is Nothing OrElse m_Badges.Count = 0 Then Return False
        BadgeHisto = New GBadgeHisto()
        BadgeHisto.Load(m_Badges.Dequeue())
        Return True
    End Function
End Class

''' <summary>A family of clients (table Family): the clients whose Family_Code is its code.</summary>
Public Class GFamily
    Public ReadOnly CompanyCode As New GBString()
    Public ReadOnly Code As New GBString()
    Public ReadOnly Label As New GBString()
    ''' <summary>The reference of the family outside the server.</summary>
    Public ReadOnly FExternalRef As New GBString()

    Friend Sub Load(ByVal Row As DataRow)
        CompanyCode.SQLToVB(Row("CompanyCode"))
        Code.SQLToVB(Row("Code"))
        Label.SQLToVB(Row("Label"))
        FExternalRef.SQLToVB(Row("FExternalRef"))
    End Sub

    ''' <summary>Records a new family, inside a transaction of its own when GCommit is True.</summary>
    Public Function AddNew(ByVal GCommit As Boolean) As Boolean
        Dim ggc As GGGCLient = GGGCLient.GGC
        If Code.Value = "" Then Return ggc.Fail("GFamily", "AddNew", "A family needs a code")
        Return ggc.Write(GCommit, Function() ggc.Execute("GFamily", "AddNew", "INSERT INTO Family (CompanyCode, Code, Label, FExternalRef) VALUES (@p0, @p1, @p2, @p3)", CompanyCode.Value, Code.Value, Label.Value, FExternalRef.Value))
    End Function
End Class

''' <summary>
''' A card handed to a client (table BadgeHisto), known by its number (the serial number of the
''' medium, or its bar code). It is of a card system and a card type, under a loyalty contract,
''' valid until EndValidityDate unless blocked (Valid False). UnpaidCard tells that its deposit is
''' still to be paid. A number handed out again makes a new row: the newest row of a number is
''' its card.
''' </summary>
Public Class GBadgeHisto
    Public ReadOnly CompanyCode As New GBString()
    Public ReadOnly NumBadge As New GBString()
    Public ReadOnly Client_Code As New GBString()
    Public CardSystemCode As Integer
    Public CardType As GData.GDeclaration.ECardType
    Public ReadOnly ContractCode As New GBString()
    Public ReadOnly CreationDate As New GBDate()
    Public ReadOnly DeliveryDate As New GBDate()
    Public ReadOnly EndValidityDate As New GBDate()
    Public ReadOnly Valid As New GBBoolean() With {.Value = True}
    Public ReadOnly UnpaidCard As New GBBoolean()

    ''' <summary>The key of the row as it was read or written, so that a changed number or client is found again.</summary>
    Private m_KeyNumBadge As String
    Private m_KeyClientCode As String

    Friend Sub Load(ByVal Row As DataRow)
        CompanyCode.SQLToVB(Row("CompanyCode"))
        NumBadge.SQLToVB(Row("NumBadge"))
        Client_Code.SQLToVB(Row("Client_Code"))
        CardSystemCode = CInt(GBConvert.FieldNumber(Row("CardSystemCode")))
        CardType = CType(CInt(GBConvert.FieldNumber(Row("CardType"))), GData.GDeclaration.ECardType)
        ContractCode.SQLToVB(Row("ContractCode"))
        CreationDate.SQLToVB(Row("CreationDate"))
        DeliveryDate.SQLToVB(Row("DeliveryDate"))
        EndValidityDate.SQLToVB(Row("EndValidityDate"))
        Valid.SQLToVB(Row("Valid"))
        UnpaidCard.SQLToVB(Row("UnpaidCard"))
        m_KeyNumBadge = NumBadge.Value
        m_KeyClientCode = Client_Code.Value
    End Sub

    Private Function Values() As Object()
        Return {CompanyCode.Value, NumBadge.Value, Client_Code.Value, CardSystemCode, CInt(CardType), ContractCode.Value,
            GGGCLient.DateParameter(CreationDate), GGGCLient.DateParameter(DeliveryDate), GGGCLient.DateParameter(EndValidityDate), Valid.Value, UnpaidCard.Value}
    End Function

    ''' <summary>True when the card is not blocked and its end of validity (if any) is not past.</summary>
    Public Function IsValid() As Boolean
        Return Valid.Value AndAlso (EndValidityDate.DateIsNull OrElse EndValidityDate.Value >= Today)
    End Function

    ''' <summary>
    ''' Records the card handed to the client, inside a transaction of its own when GCommit is True.
    ''' False, with the error in GGC.Error and GB.Error, when it has no number or no client, or when
    ''' the client already holds this number.
    ''' </summary>
    Public Function AddNew(ByVal GCommit As Boolean) As Boolean
        Dim ggc As GGGCLient = GGGCLient.GGC
        If NumBadge.Value = "" Then Return ggc.Fail("GBadgeHisto", "AddNew", "A card needs a number", Client_Code.Value)
        If Client_Code.Value = "" Then Return ggc.Fail("GBadgeHisto", "AddNew", "A card needs a client", NumBadge.Value)
        If CreationDate.DateIsNull Then CreationDate.Value = Now
        Dim result As Boolean = ggc.Write(GCommit, Function()
                                                       Dim found As DataTable = ggc.Query("GBadgeHisto", "AddNew", "SELECT NumBadge FROM BadgeHisto WHERE CompanyCode = @p0 AND NumBadge = @p1 AND Client_Code = @p2", CompanyCode.Value, NumBadge.Value, Client_Code.Value)
                                                       If found Is Nothing Then Return False
                                                       If found.Rows.Count > 0 Then Return ggc.Fail("GBadgeHisto", "AddNew", "Card " & NumBadge.Value & " already handed to client " & Client_Code.Value, NumBadge.Value)
                                                       Return ggc.Execute("GBadgeHisto", "AddNew", "INSERT INTO BadgeHisto (CompanyCode, NumBadge, Client_Code, CardSystemCode, CardType, ContractCode, CreationDate, DeliveryDate, EndValidityDate, Valid, UnpaidCard) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10)", Values())
                                                   End Function)
        If result Then
            m_KeyNumBadge = NumBadge.Value
            m_KeyClientCode = Client_Code.Value
        End If
        Return result
    End Function

    ''' <summary>Writes the card back, inside a transaction of its own when GCommit is True.</summary>
    Public Function Update(ByVal GCommit As Boolean) As Boolean
        Dim ggc As GGGCLient = GGGCLient.GGC
        Dim values As New List(Of Object)(Me.Values())
        values.Add(If(m_KeyNumBadge, NumBadge.Value))
        values.Add(If(m_KeyClientCode, Client_Code.Value))
        Dim result As Boolean = ggc.Write(GCommit, Function() ggc.Execute("GBadgeHisto", "Update", "UPDATE BadgeHisto SET NumBadge = @p1, Client_Code = @p2, CardSystemCode = @p3, CardType = @p4, ContractCode = @p5, CreationDate = @p6, DeliveryDate = @p7, EndValidityDate = @p8, Valid = @p9, UnpaidCard = @p10 WHERE CompanyCode = @p0 AND NumBadge = @p11 AND Client_Code = @p12", values.ToArray()))
        If result Then
            m_KeyNumBadge = NumBadge.Value
            m_KeyClientCode = Client_Code.Value
        End If
        Return result
    End Function

    ''' <summary>Removes the card from the client's cards, inside a transaction of its own when GCommit is True.</summary>
    Public Function Delete(ByVal GCommit As Boolean) As Boolean
        Dim ggc As GGGCLient = GGGCLient.GGC
        Return ggc.Write(GCommit, Function() ggc.Execute("GBadgeHisto", "Delete", "DELETE FROM BadgeHisto WHERE CompanyCode = @p0 AND NumBadge = @p1 AND Client_Code = @p2", CompanyCode.Value, If(m_KeyNumBadge, NumBadge.Value), If(m_KeyClientCode, Client_Code.Value)))
    End Function
End Class

''' <summary>
''' An extra information of the sale that is filled from the client (table MoreInfoAutorised): the
''' more info Code of GData and the field of the client (InfoClient) it takes its value from.
''' </summary>
Public Class GMoreInfoAutorised
    Public ReadOnly CompanyCode As New GBString()
    Public ReadOnly Code As New GBString()
    Public InfoClient As EInfoClient

    Friend Sub Load(ByVal Row As DataRow)
        CompanyCode.SQLToVB(Row("CompanyCode"))
        Code.SQLToVB(Row("MoreInfo_Code"))
        InfoClient = CType(CInt(GBConvert.FieldNumber(Row("InfoClient"))), EInfoClient)
    End Sub
End Class
