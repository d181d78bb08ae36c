''' <summary>
''' Holds one cash-desk session record and hands itself to its GMCCashState member to insert or
''' update it. It also builds the path of the .mdb file that belongs to the session.
''' </summary>
Public Class GCCashState
    Public CompanyCode As New GBasic.GBString
    Public InternalRef As New GBasic.GBString
    Public UserCode As New GBasic.GBString
    Public CashDeskCode As New GBasic.GBString
    Public CashDeskModelCode As New GBasic.GBString
    Public PositionNumber As Integer
    Public AccountingDate As Date
    Public CreationDate As Date
    Public NumFirstTicket As Integer
    Public NumLastTicket As Integer
    Public Status As GSale.GDeclaration.ECashStateStatus
    Public TurnOver As Double
    Public IsAjusted As Boolean
    Public ControlState As GDeclaration.EControlCashStateStatus
    Public Comment As String
    Public MCCashState As New GMCCashState

    ''' <summary>
    ''' Both AddNew and Update return whatever GMCCashState reports for this instance.
    ''' </summary>
    Public Function AddNew(Optional ByRef GCommit As Boolean = True) As Boolean
        AddNew = MCCashState.AddNewCCashState(Me, GCommit)
    End Function
    Public Function Update(Optional ByRef GCommit As Boolean = True) As Boolean
        Update = MCCashState.UpdateCCashState(Me, GCommit)
    End Function
    Public Function GetFileName() As String
        ' The base name joins four codes with hyphens; codes C1, U2, M3 and D4 give "C1-U2-M3-D4".
        GetFileName = CompanyCode.Value & "-" & UserCode.Value & "-" & CashDeskModelCode.Value & "-" & CashDeskCode.Value
        If Status = GSale.GDeclaration.ECashStateStatus.ECashStateStatusClosed Then
            ' A closed session's file sits directly in the company folder, with no date or
            ' position.
            GetFileName = GBasicGBGlobal_definst.GB.GPath & "\DB\" & CompanyCode.Value & "\" & GetFileName
        Else
            ' Any other status goes in a folder named by the formatted accounting date, with the
            ' position appended, e.g. "C1-U2-M3-D4-2".
            GetFileName = GBasicGBGlobal_definst.GB.GPath & "\DB\" & CompanyCode.Value & "\" & GBasic.GBDate.FormatDateRevDB(AccountingDate) & "\" & GetFileName & "-" & PositionNumber
        End If
        GetFileName = GetFileName & ".mdb"
    End Function

End Class
