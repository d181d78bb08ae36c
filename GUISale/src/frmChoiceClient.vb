' Lets the user pick one client from a list of client codes supplied by the caller, and returns
' the choice through public fields. On load the form marks itself cancelled, fills its captions
' from the message table and lists each code that the client lookup resolves. OK, or a
' double-click on the list, reads the code back out of the selected line and looks the client up
' again. It then copies the client's details and any contract customer data into ChoicedClient and
' clears Cancel. The caller fills Clients before the form loads and reads ChoicedClient and Cancel
' after it closes.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class frmChoiceClient
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Message identifiers passed to FindMessage, together with the form's domain, to get the title
    ''' and button captions.
    ''' </summary>
    Private Enum ELabel
        ETitle
        ELcmdOK
        ELcmdCancel
    End Enum

    '---public variables ---
    Public Clients As New GBasic.GCollectionString
    ''' <summary>
    ''' Output: filled by OK only when the selected code is found; otherwise it keeps whatever it
    ''' held before.
    ''' </summary>
    Public ChoicedClient As New GSClient
    Public Cancel As Boolean

    '------------------------------------------------------------------------------------
    '---Private routine
    '------------------------------------------------------------------------------------

    '******************************************Procedure_Ent****************************
    '* Name: LoadList
    '* Parameters :
    '* Purpose : Load the list of clients into the listbox
    '*
    '* Remarks :
    '* Return :
    '*********************************************************************************
    Private Sub LoadList()

        Dim j As Short
        Dim ClientCode As New GBasic.GBString

        Dim Client As New GGCLient.GClient

        ' Codes that FindClient does not resolve are skipped, so the list may hold fewer lines
        ' than Clients.
        For j = 1 To Clients.Count
            ClientCode.Value = Clients(j)
            If (GGCLientGGCGlobal_definst.GGC.FindClient(GGlobal.UI.CompanyCode, ClientCode, Client)) Then
                ' Each line holds the name and surname in fixed-width columns, then the code in
                ' brackets; cmdOk_Click relies on that bracket to recover the code.
                ListClient.Items.Add(Formatlst(Client.Name.Value, Client.SurName.Value, "(" & Client.Code.Value & ")"))
            End If
        Next j

        ' With an empty list nothing is selected, so OK finds no client.
        If (ListClient.Items.Count > 0) Then
            ListClient.SelectedIndex = 0
            GUIGUIGlobal_definst.GU.SetFocus(ListClient)
        End If
    End Sub

    '------------------------------------------------------------------------------------
    '---Events
    '------------------------------------------------------------------------------------

    '******************************************Event***************************************
    '* Event: cmdCancel_Click
    '*
    '* Purpose: Event fired when the cmd exit is clicked
    '******************************************************************************************
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        ' Escape also runs this handler because cmdCancel is the form's CancelButton; closing by
        ' the title bar leaves Cancel True.
        Cancel = True
        Me.Close()
    End Sub

    '******************************************Event***************************************
    '* Event: cmdOk_Click
    '*
    '* Purpose: Event fired when the cmd OK is clicked
    '******************************************************************************************
    Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Dim Client As New GGCLient.GClient
        Dim CContractCustomer As New GData.GContractCustomer
        Dim ClientCode As New GBasic.GBString

        Dim Posdep As Short
        Dim chaine As String
        Dim Found As Boolean

        If (Me.ListClient.SelectedIndex >= 0) Then
            chaine = VB6.GetItemString(Me.ListClient, Me.ListClient.SelectedIndex)
            Posdep = InStr(chaine, "(")
            ' The code is taken as up to nine characters following the first opening bracket in
            ' the line.
            ClientCode.Value = Mid(chaine, Posdep + 1, 9)
            Found = GGCLientGGCGlobal_definst.GGC.FindClient(GGlobal.UI.CompanyCode, ClientCode, Client)
        End If

        ' When no line is selected or the lookup fails, the client fields of ChoicedClient are
        ' left untouched.
        If Found Then
            Me.ChoicedClient.ClientCode.Value = Client.Code.Value
            Me.ChoicedClient.ClientName.Value = Client.Name.Value & " " & Client.SurName.Value
            Me.ChoicedClient.ClientType.Value = Client.ClientType.Value
            Me.ChoicedClient.Name.Value = Client.Name.Value & " " & Client.SurName.Value
            Me.ChoicedClient.Address1.Value = Client.Address1.Value
            Me.ChoicedClient.Address2.Value = Client.Address2.Value
            Me.ChoicedClient.Address3.Value = Client.Address3.Value
            Me.ChoicedClient.PostCode.Value = Client.PostCode.Value
            Me.ChoicedClient.Town.Value = Client.Town.Value
            Me.ChoicedClient.Comment.Value = Client.Comment.Value
        End If

        'Get the customer contract informations
        If Client.ContractCustomer_Code.Value <> "" Then
            ' This lookup runs whether or not the first lookup succeeded, using whatever contract
            ' code Client holds; on success it adds the contract customer's code, name and type.
            Found = GDataGDGlobal_definst.GD.FindContractCustomer(Client.ContractCustomer_CompanyCode, Client.ContractCustomer_Code, CContractCustomer)
            If Found Then
                Me.ChoicedClient.CustomerCode.Value = CContractCustomer.Code.Value
                Me.ChoicedClient.CustomerName.Value = CContractCustomer.Name.Value
                Me.ChoicedClient.CustomerType.Value = CContractCustomer.CustomerType.Value
            End If
        End If

        ' Cancel is cleared whether or not a client was found.
        Cancel = False
        Me.Close()
    End Sub

    '******************************************Event***************************************
    '* Event: frmChoiceClient_Load
    '*
    '* Purpose: Event fired when the form is loaded
    '******************************************************************************************
    Private Sub frmChoiceClient_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Set before anything else, so closing the form any way other than OK reports a cancel.
        Cancel = True
        LoadMessage()
        LoadList()
    End Sub

    Private Function Formatlst(ByRef Code As String, ByRef Name_Renamed As String, ByRef SurName As String) As String
        ' LoadList passes name, surname and the bracketed code, in that order. The "!" mask fills
        ' its "@" placeholders from the left and pads short text with spaces, and Left then keeps
        ' at most 11 characters. So a short name such as "Li" becomes 8 characters wide and a
        ' short surname 11, with the third argument appended unchanged after two spaces.
        Formatlst = VB.Left(VB6.Format(Code, "!" & New String("@", 8)), 11) & VB.Left(VB6.Format(Name_Renamed, "!" & New String("@", 15)), 11) & "  " & SurName
    End Function

#Region "Load message"
    Private Sub LoadMessage()
        ' The title gets " ..." appended after the text found in the message table.
        Me.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDfrmChoiceClient, ELabel.ETitle) & " ..."
        Me.cmdOK.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDfrmChoiceClient, ELabel.ELcmdOK)
        Me.cmdCancel.Text = GGlobal.MMessage.FindMessage(EUISaleDomain.EUISDfrmChoiceClient, ELabel.ELcmdCancel)
    End Sub
#End Region

    Private Sub ListClient_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ListClient.DoubleClick
        ' A double-click reuses the whole OK path, including closing the form.
        Me.cmdOK.PerformClick()
    End Sub

End Class
