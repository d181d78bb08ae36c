Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Drawing
Imports GGCLient
Friend Class frmSearchClient
    Inherits System.Windows.Forms.Form
    '****************************************************************
    ' Name      : sSearchClient
    ' Goal      : This form is used to recover the last operation of
    '             the client during the specified period.
    '****************************************************************

    Private OldClient As GGCLient.GClient = UpgradeSupport.GGCLientGGCGlobal_definst.GGC.Client
    ''' <summary>
    ''' Drives whether Next is enabled through UpdateContext; it is set only when a search returns
    ''' more than one record.
    ''' </summary>
    Dim Search As Boolean
    ''' <summary>
    ''' Number of records found by the last search; the last valid value for indice is SearchNbr -
    ''' 1.
    ''' </summary>
    Private SearchNbr As Integer
    ''' <summary>
    ''' The form owns this recordset; it is closed before each new search and when the form closes.
    ''' </summary>
    Private SearchResult As DAO.Recordset
    ''' <summary>
    ''' Zero-based position in SearchResult. For example, with SearchNbr = 3 it is 0 after Search,
    ''' and two clicks on Next bring it to 2, which disables Next.
    ''' </summary>
    Private indice As Short

    '---------------------------------------
    ' Names of labels and messages
    '---------------------------------------
    Private Enum ELabel
        ''' <summary>
        ''' Each value equals the message number in group 67 that LoadMessage and cmdClient_Click
        ''' read.
        ''' </summary>
        ETitle = 0
        EcmdClient
        EcmdSearch
        EcmdNext
        EcmdCancel
        EcmdHelp
        EErrClientTitle
        EErrClientNotFound
    End Enum
    '****************************************************************
    ' Name      : ShowMe
    ' Goal      : This function allows to show this screen
    ' Params    : none
    ' Return    : none
    '****************************************************************
    Public Shared Sub ShowMe()
        ' Kept across calls so that only one instance is open; a new one is created after the old
        ' one is disposed.
        Static DefInstance As frmSearchClient

        ' Load this form if not loaded
        If DefInstance Is Nothing OrElse DefInstance.IsDisposed Then
            DefInstance = New frmSearchClient()
            DefInstance.Show()
            Exit Sub
        End If

        ' If this form is charged, reload it
        With DefInstance
            .WindowState = System.Windows.Forms.FormWindowState.Normal
            .BringToFront()
        End With
    End Sub
    '****************************************************************
    ' Name      : cmdCancel_Click
    ' Goal      : this function allows to close this screen and to
    '             recover the old client from this form
    ' Params    : eventSender
    '             eventArgs
    ' Return    : none
    '****************************************************************
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdCancel.Click
        ' Reset the highlight of the sale grid
        frmSale.DefInstance.TDBGridSale.Styles.Item("HighlightRow").ForeColor = System.Drawing.Color.Black
        ' Both styles are reset before Refresh so the previous row does not keep its colour.
        frmSale.DefInstance.TDBGridSale.Styles.Item("Selected").ForeColor = System.Drawing.Color.Black
        frmSale.DefInstance.TDBGridSale.Refresh()

        ' Put the old client in the GGC
        UpgradeSupport.GGCLientGGCGlobal_definst.GGC.Client = OldClient
        ' unload this form
        Me.Close()
    End Sub
    '****************************************************************
    ' Name      : cmdClient_Click
    ' Goal      : this function allows to call the Search screen and
    '             recover the client
    ' Params    : eventSender
    '             eventArgs
    ' Return    : none
    '****************************************************************
    Private Sub cmdClient_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClient.Click

        Dim TmpClient As New GClient

        ' Recover the old client (in order to recover it if we cancel this screen)
        OldClient = UpgradeSupport.GGCLientGGCGlobal_definst.GGC.Client

        ' Call the Search Client Screen
        GGlobal.SMClient.ShowClient(frmSale.DefInstance, GGlobal.UI.CompanyCode, 1, True, 0)

        ' If client find we update all the screen with him
        If Not UpgradeSupport.GGCLientGGCGlobal_definst.GGC.Client Is Nothing Then
            ' FindClient fills TmpClient from the company and code of the client that was picked.
            ' The label then reads "Name SurName (Code)".
            UpgradeSupport.GGCLientGGCGlobal_definst.GGC.FindClient(UpgradeSupport.GGCLientGGCGlobal_definst.GGC.Client.CompanyCode, UpgradeSupport.GGCLientGGCGlobal_definst.GGC.Client.Code, TmpClient)
            lblClient.Text = TmpClient.Name.Value & " " & TmpClient.SurName.Value & " (" & TmpClient.Code.Value & ")"
        Else
            ' The text is message 7 and the title is message 6 of group 67, which match
            ' EErrClientNotFound and EErrClientTitle.
            MsgBox(GGlobal.MMessage.FindMessage(67, 7), , GGlobal.MMessage.FindMessage(67, 6))
        End If
    End Sub
    '****************************************************************
    ' Name      : CmdHelp_Click
    ' Goal      : this function allows to call the Help function
    ' Params    : eventSender
    '             eventArgs
    ' Return    : none
    '****************************************************************
    Private Sub CmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdHelp.Click
        ' The window handle is passed as a 32-bit integer.
        GGlobal.UI.Help.DisplayTopic(Me.Handle.ToInt32, "GUISale_Search.htm")
    End Sub
    '****************************************************************
    ' Name      : cmdNext_Click
    ' Goal      : this function allows search the last operation done 
    '             by the client with the Gridposition function
    ' Params    : eventSender
    '             eventArgs
    ' Return    : none
    '****************************************************************
    Private Sub cmdNext_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNext.Click
        Dim jour As Integer

        'Increment the index
        indice = indice + 1

        'Go to the next record and recover the day of the rental
        If indice < SearchNbr Then
            ' The guard stops MoveNext from going past the last record.
            SearchResult.MoveNext()
            ' InternalRef is the value that GridPosition uses to find the row in the sale grid.
            jour = SearchResult.Fields.Item("InternalRef").Value

            'Call the GridPosition
            frmSale.DefInstance.TDBGridSale.Styles.Item("HighlightRow").ForeColor = System.Drawing.Color.Black
            frmSale.DefInstance.TDBGridSale.Styles.Item("Selected").ForeColor = System.Drawing.Color.Black
            frmSale.DefInstance.TDBGridSale.Refresh()
            frmSale.DefInstance.GridPosition(jour)

        End If

        'Disable the next button on the last record
        If indice = (SearchNbr - 1) Then
            ' The last record has been reached, so Next is disabled.
            Search = False
            UpdateContext()
        End If
    End Sub
    '****************************************************************
    ' Name      : cmdSearch_Click
    ' Goal      : this function search the last operation done by the
    '             client in the specified period and open the good
    '             screen. Then, if another operation exist, allows to
    '             found it.
    ' Params    : eventSender
    '             eventArgs
    ' Return    : none
    '****************************************************************
    Private Sub cmdSearch_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdSearch.Click
        Dim Msg As New GBasic.GBString
        Dim E As New GBasic.GBString
        Dim jour As Integer
        Dim Ret As Boolean = False

        ' Reset before the lookup so that a failed search does not leave Next usable.
        Search = False
        'Close the record if necessary
        On Error Resume Next
        ' Errors are ignored because SearchResult is Nothing before the first search.
        SearchResult.Close()
        On Error GoTo 0

        'Search operation of the client
        If UpgradeSupport.GGCLientGGCGlobal_definst.GGC.Client Is Nothing = False Then
            ' The following code relies on this call filling SearchResult and SearchNbr.
            Ret = UpgradeSupport.GSaleGSLGlobal_definst.GSL.FindSOperationWithClient(UpgradeSupport.GGCLientGGCGlobal_definst.GGC.Client.CompanyCode, UpgradeSupport.GGCLientGGCGlobal_definst.GGC.Client.Code, SearchResult, SearchNbr)

            ' On failure, indice and SearchResult are not used, and Next stays disabled.
            If Ret Then
                'Manage the cmdNext 
                If SearchNbr > 1 Then Search = True

                'Initialization Necessary for the cmdNext use
                indice = 0


                'Recover the day of the rental and call the GridPosition Sale function
                jour = SearchResult.Fields.Item("InternalRef").Value
                ' The first record is positioned without resetting the highlight colours, unlike
                ' cmdNext.
                frmSale.DefInstance.GridPosition(jour)

            End If

        End If

        'Update the context
        UpdateContext()
    End Sub

    Private Sub frmSearchClient_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
        ' cmdClient is also the AcceptButton, so Enter opens the client search whenever the form
        ' is activated.
        cmdClient.Focus()
    End Sub
    '****************************************************************
    ' Name      : frmSearchClient_Load
    ' Goal      : This function manage the load of this form
    ' Params    : eventSender
    '             eventArgs
    ' Return    : none
    '****************************************************************
    Private Sub frmSearchClient_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        'Initialization of this screen
        Search = False

        'Update context
        UpdateContext()

        'Load Messages
        LoadMessage()


    End Sub
    '****************************************************************
    ' Name      : frmSearchClient_Closed
    ' Goal      : this function closes the record when the form
    '             is closed
    ' Params    : eventSender
    '             eventArgs
    ' Return    : none
    '****************************************************************
    Private Sub frmSearchClient_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed

        ' Close the record.
        On Error Resume Next
        ' Errors are ignored because the recordset may never have been opened. The close is done
        ' before Dispose.
        SearchResult.Close()
        MyBase.Dispose()
    End Sub
    '****************************************************************
    ' Name      : LoadMessage
    ' Goal      : this function loads the different messages
    ' Params    : none
    ' Return    : none
    '****************************************************************
    Private Sub LoadMessage()

        'Title of the screen
        Me.Text = GGlobal.MMessage.FindMessage(67, 0)

        'Labels
        lblClient.Text = ""

        'Command button
        cmdClient.Text = GGlobal.MMessage.FindMessage(67, 1)
        ' Message numbers 2 to 5 follow the ELabel order.
        CmdSearch.Text = GGlobal.MMessage.FindMessage(67, 2)
        cmdNext.Text = GGlobal.MMessage.FindMessage(67, 3)
        CmdCancel.Text = GGlobal.MMessage.FindMessage(67, 4)
        CmdHelp.Text = GGlobal.MMessage.FindMessage(67, 5)


    End Sub
    '****************************************************************
    ' Name      : UpdateContext
    ' Goal      : This function manage the context of this screen
    ' Params    : none
    ' Return    : none
    '****************************************************************
    Private Sub UpdateContext()

        'Enabled if some data exist
        CmdNext.Enabled = Search

        ' Enable the Client buton if criterias are ok
        cmdClient.Enabled = GGlobal.SMClient.EnabledClient(GGlobal.SOperation, Nothing, Nothing)
    End Sub

End Class
