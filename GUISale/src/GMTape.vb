' Builds and serves a collection of keyboard shortcut tapes, each binding a key code and a
' modifier mask to a ticket, price group or other allocation. Load reads one configuration section
' per company for ticket and price-group tapes, then the general "Tape" section, keying each entry
' by its code followed by its mask. FindTape and FindTapeWithAllocation look entries up, and
' SetEnabled and SetAllEnabled toggle them. LoadKeyboard, SetTapeCaption and FormatKeyboard show
' the tapes on four rows of function-key buttons. A few helpers also insert and count rows in the
' TapeOther table.
Option Strict Off
Option Explicit On

Imports GDeclaration
Imports GDCReservation.GDSDeclaration
Imports GUI.GUCurrency

Friend Class GMTape
    ''' <summary>
    ''' Entries are keyed by the text of Code followed by Mask, which is the same key FindTape
    ''' builds from a key code and a shift state; duplicates from LoadTape are stored without a key.
    ''' </summary>
    Public Tapes As New Collection

    Public TmpTape As GTape

    ''' <summary>
    ''' Reads every entry of Section into tapes of type Typ and returns whether the section could be
    ''' read; an unreadable section adds nothing.
    ''' </summary>
    Private Function LoadTape(ByVal Section As String, ByVal Typ As Short) As Boolean
        Dim i As Short
        Dim Tape As GTape
        Dim Instruction As String
        Dim NbTape As Short
        Dim TStr() As String
        Dim TLong() As String
        Dim Index As Short

        LoadTape = GGlobal.Config.ReadSection(Section, NbTape, TStr, TLong)

        If LoadTape Then
            For i = 0 To NbTape - 1
                Tape = New GTape
                Tape.Typ = Typ
                Tape.Allocation = TStr(i)
                'UPGRADE_WARNING: Couldn't resolve default property of object TLong(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                Index = InStr(1, TLong(i), ",")
                'UPGRADE_WARNING: Couldn't resolve default property of object TLong(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                Tape.Mask = Val(Mid(TLong(i), 2, Index - 1))
                ' TLong holds text such as "(2,113)": the comma is at 3, Mid from 2 for 2
                ' characters gives "2,", which Val reads as mask 2, and Mid from 4 for 7-3-1
                ' characters gives "113" as code, dropping the first and last characters.
                Tape.Code = Val(Mid(TLong(i), Index + 1, Len(TLong(i)) - Index - 1))
                Tape.TEnabled = True
                Tape.Section = Section
                ' The key for code 113 and mask 2 is "1132", matching what FindTape(113, 2)
                ' builds.
                Instruction = Trim(Str(Tape.Code)) & Trim(Str(Tape.Mask))
                If Not GBasicGBGlobal_definst.GB.ExistColItem(Tapes, Instruction) Then
                    Tapes.Add(Tape, Instruction)
                Else
                    ' A key already taken, for example by a company tape loaded earlier, is kept
                    ' as an unkeyed entry with code and mask zero, so FindTape can never reach it
                    ' but the loops over Tapes still see it.
                    Tape.Mask = 0
                    Tape.Code = 0
                    Tapes.Add(Tape)
                End If
            Next i
        End If
    End Function

    ''' <summary>
    ''' Reads a company section whose entry names start with "T " for tickets or "PG " for price
    ''' groups; entries with any other prefix, or with no space, are skipped.
    ''' </summary>
    Private Function LoadTapeTicketPG(ByVal Section As String) As Boolean
        Dim NbTape As Short
        Dim Tape As GTape
        Dim i As Short
        Dim TStr() As String
        Dim TLong() As String
        Dim Instruction As String
        Dim Index As Short
        Dim TTyp As Short

        LoadTapeTicketPG = GGlobal.Config.ReadSection(Section, NbTape, TStr, TLong)

        If LoadTapeTicketPG Then
            For i = 0 To NbTape - 1
                ' For "PG STD" the space is at 3, so the prefix is "PG" and the allocation taken
                ' from 4 onward is "STD".
                Index = InStr(TStr(i), " ")
                If Index > 1 Then
                    Instruction = Left(TStr(i), Index - 1)
                Else
                    Instruction = ""
                End If
                Select Case Instruction
                    Case "T"
                        TTyp = 1
                    Case "PG"
                        TTyp = 3
                    Case Else
                        TTyp = -1
                End Select
                If TTyp <> -1 Then
                    Tape = New GTape
                    Tape.Typ = TTyp
                    Tape.Allocation = Mid(TStr(i), Index + 1)
                    'UPGRADE_WARNING: Couldn't resolve default property of object TLong(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    Index = InStr(1, TLong(i), ",")
                    'UPGRADE_WARNING: Couldn't resolve default property of object TLong(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    Tape.Mask = Val(Mid(TLong(i), 2, Index - 1))
                    Tape.Code = Val(Mid(TLong(i), Index + 1, Len(TLong(i)) - Index - 1))
                    Tape.TEnabled = True
                    Tape.Section = Section
                    ' Unlike LoadTape, an entry whose key is already used is dropped.
                    If Not GBasicGBGlobal_definst.GB.ExistColItem(Tapes, Trim(Str(Tape.Code)) & Trim(Str(Tape.Mask))) Then
                        Tapes.Add(Tape, Trim(Str(Tape.Code)) & Trim(Str(Tape.Mask)))
                    End If
                End If
            Next i
        End If
    End Function

    ''' <summary>
    ''' Loads company sections first, so their keys take priority over the general section, and
    ''' returns only the result of reading the general "Tape" section.
    ''' </summary>
    Public Function Load() As Boolean
        Dim rs As GBasic.GMDBResultSet = Nothing
        Dim Sql As String
        Dim NbRows As Integer

        Sql = " SELECT LTRIM(rtrim(Code)) AS tCode,Code+' '+Name AS CodeName"
        Sql = Sql & " FROM Company"
        ' The company code is filtered by a clause produced by the company configuration, and the
        ' trimmed code names the configuration section to read.
        Sql = Sql & " WHERE Code" & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
        Sql = Sql & " ORDER BY Code"
        If GDataGDGlobal_definst.GD.ExecuteQueryWithResult(Sql, rs, NbRows) Then
            Try
                ' The result set is closed in every case once the query succeeds, even if loading
                ' a section raises an error.
                If NbRows Then
                    Do While Not rs.EOF
                        LoadTapeTicketPG(rs.rdoColumns("tCode").Value)
                        rs.MoveNext()
                    Loop
                End If
            Finally
                rs.Close()
            End Try
        End If
        Load = LoadTape("Tape", 0)
    End Function

    ''' <summary>
    ''' Returns True only when a tape exists for the key and is enabled; a disabled tape is still
    ''' returned through Tape with a False result.
    ''' </summary>
    Public Function FindTape(ByVal KeyCode As Short, ByVal Shift As Short, ByRef Tape As GTape) As Boolean
        On Error GoTo PasTrouve

        ' Indexing a Collection with a missing key raises an error, which the handler turns into
        ' False with Tape set to Nothing.
        Tape = Tapes(Trim(Str(KeyCode)) & Trim(Str(Shift)))
        If Tape.TEnabled Then
            FindTape = True
        Else
            FindTape = False
        End If
        Exit Function

        PasTrouve:
        FindTape = False
        Tape = Nothing
    End Function

    ''' <summary>
    ''' Copies every field of the first tape matching allocation, type and section into the caller's
    ''' Tape object, so the caller must pass an existing instance.
    ''' </summary>
    Public Function FindTapeWithAllocation(ByVal Allocation As String, ByVal Typ As Short, ByVal Section As String, ByVal Tape As GTape) As Boolean
        Dim Mtape As GTape

        For Each Mtape In Tapes
            If Mtape.Allocation = Allocation And Mtape.Typ = Typ And Mtape.Section = Section Then
                Tape.Code = Mtape.Code
                Tape.Mask = Mtape.Mask
                Tape.Allocation = Mtape.Allocation
                Tape.TEnabled = Mtape.TEnabled
                Tape.Typ = Mtape.Typ
                Tape.Section = Mtape.Section
                FindTapeWithAllocation = True
                Exit Function
            End If
        Next Mtape
        FindTapeWithAllocation = False
    End Function

    Public Sub SetEnabled(ByVal Typ As Short, ByVal Allocation As String, ByVal TEnabled As Boolean)
        Dim Mtape As GTape

        For Each Mtape In Tapes
            ' An empty Allocation matches every tape of the given type.
            If Mtape.Typ = Typ And (Mtape.Allocation = Allocation Or Allocation = "") Then
                Mtape.TEnabled = TEnabled
            End If
        Next Mtape
    End Sub

    Public Sub SetAllEnabled(ByVal TEnabled As Boolean)
        Dim Mtape As GTape

        For Each Mtape In Tapes
            Mtape.TEnabled = TEnabled
        Next Mtape
    End Sub

    ''' <summary>
    ''' Button indexes are key codes and the masks 0, 1, 2 and 4 stand for no modifier, Shift, Ctrl
    ''' and Alt, the same shift values used for the keys in Tapes.
    ''' </summary>
    Public Sub LoadKeyboard(ByVal cmdF As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray, ByVal cmdShiftF As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray, ByVal cmdCtrlF As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray, ByVal cmdAltF As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray)
        Dim cmd As System.Windows.Forms.Button

        For Each cmd In cmdF
            LoadCmdKeyboard(cmd, 0, cmdF.GetIndex(cmd))
        Next

        For Each cmd In cmdShiftF
            LoadCmdKeyboard(cmd, 1, cmdShiftF.GetIndex(cmd))
        Next

        For Each cmd In cmdCtrlF
            LoadCmdKeyboard(cmd, 2, cmdCtrlF.GetIndex(cmd))
        Next

        For Each cmd In cmdAltF
            LoadCmdKeyboard(cmd, 4, cmdAltF.GetIndex(cmd))
        Next
    End Sub

    Private Sub LoadCmdKeyboard(ByVal cmd As System.Windows.Forms.Button, ByVal Mask As Short, ByVal KeyCode As Short)
        Dim Tape As GTape = Nothing

        ' The result is ignored: a disabled tape still gets its caption, and a missing one gets a
        ' blank button.
        FindTape(KeyCode, Mask, Tape)
        SetTapeCaption(cmd, Tape)
    End Sub

    ''' <summary>
    ''' Without a tape the button is blank in the system button-face colour; otherwise the caption
    ''' depends on how many companies exist.
    ''' </summary>
    Public Sub SetTapeCaption(ByVal cmd As System.Windows.Forms.Button, ByVal Tape As GTape)
        Dim Caption As String
        Dim Company As New GData.GCompany
        Dim PriceGroup As New GData.GPriceGroup
        Dim Ticket As New GData.GTicket
        Dim CodeTicket As New GBasic.GBString
        Dim NumberTicket As Short

        If Tape Is Nothing Then
            cmd.Text = ""
            cmd.BackColor = System.Drawing.ColorTranslator.FromOle(&H8000000F)
            Exit Sub
        End If

        Company.Code.Value = Tape.Section
        Caption = ""

        ' With several companies the caption is the allocation followed on a second line by the
        ' first six characters of the company name, and a company that cannot be found leaves it
        ' blank.
        If GDataGDGlobal_definst.GD.NumberOfCompany > 1 Then
            Company.Code.Value = Tape.Section
            If GDataGDGlobal_definst.GD.FindCompany(Company.Code, Company) Then
                Caption = " " & Tape.Allocation & vbCrLf & Mid(Company.Name.Value, 1, 6)
            End If
        Else
            ' With one company, only ticket and price-group tapes get captions, so type 0 tapes
            ' from the "Tape" section stay blank.
            If Tape.Typ = GTape.ETape.ETTicket Then
                CodeTicket.Value = Left(Tape.Allocation, 3)
                ' A ticket allocation "ABC12" splits into ticket code "ABC" and number 12.
                NumberTicket = Mid(Tape.Allocation, 4, Len(Tape.Allocation) - 3)
                If GDataGDGlobal_definst.GD.FindTicketWithoutKey(Company.Code, CodeTicket, NumberTicket, Ticket) Then
                    ' The configured display mode picks either the upper-case code, followed by
                    ' the number for tickets, or the lower-case label.
                    Caption = IIf(SConfig.CutKeyDisplay = ECutKeyDisplay.ECKDCode, UCase(Ticket.Code.Value) & NumberTicket, LCase(Ticket.Label.Value))
                End If
            ElseIf Tape.Typ = GTape.ETape.ETPriceGroup Then
                CodeTicket.Value = Tape.Allocation
                If GDataGDGlobal_definst.GD.FindPriceGroup(Company.Code, CodeTicket, PriceGroup) Then
                    Caption = IIf(SConfig.CutKeyDisplay = ECutKeyDisplay.ECKDCode, UCase(PriceGroup.Code.Value), LCase(PriceGroup.Label.Value))
                End If
            End If
        End If

        cmd.Text = Caption
        ' Tickets are shown in orange and every other captioned tape in blue; an empty caption
        ' reverts to the default colour.
        If Caption <> "" Then
            'UPGRADE_WARNING: IIf() new behavior may cause different results. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
            cmd.BackColor = System.Drawing.ColorTranslator.FromOle(IIf(Tape.Typ = GTape.ETape.ETTicket, RGB(254, 189, 80), RGB(141, 147, 250)))
        Else
            cmd.BackColor = System.Drawing.ColorTranslator.FromOle(&H8000000F)
        End If
    End Sub

    ''' <summary>
    ''' With GCommit the insert runs in its own transaction, whose end receives the success flag;
    ''' without it the statement runs inside whatever transaction the caller holds.
    ''' </summary>
    Public Function AddNewTapeOther(ByVal TapeOther As GTapeOther, ByVal GCommit As Boolean) As Boolean
        Dim Sql As String

        AddNewTapeOther = True

        Sql = "Insert Into TapeOther (KeyCode, Shift, Letter)"
        Sql = Sql & " values (" & TapeOther.KeyCode
        Sql = Sql & "," & TapeOther.Shift
        Sql = Sql & "," & TapeOther.Letter.VBtoSQL() & ")"

        If GCommit Then
            AddNewTapeOther = GGlobal.MDB.BeginTransaction()
        End If
        If AddNewTapeOther Then
            AddNewTapeOther = GGlobal.MDB.ExecuteQuery(Sql)
        End If
        If GCommit Then
            GGlobal.MDB.EndTransaction(AddNewTapeOther)
        End If

    End Function

    ''' <summary>
    ''' Returns the number of rows in TapeOther, or 0 when the query fails.
    ''' </summary>
    Public Function CountTapeOther() As Short
        Dim rs As DAO.Recordset = Nothing
        Dim Sql As String
        Dim NbRows As Integer

        Sql = "Select KeyCode From TapeOther"
        If Not GGlobal.MDB.ExecuteQueryWithResult(Sql, rs, NbRows) Then
            CountTapeOther = 0
        Else
            CountTapeOther = NbRows
        End If

        ' The record set may be open even when the query reports failure, so it is closed whenever
        ' it exists.
        If rs IsNot Nothing Then rs.Close()

    End Function

    ''' <summary>
    ''' Lays out twelve labels and four rows of twelve buttons side by side, each a thirteenth of
    ''' the group box width wide.
    ''' </summary>
    Public Sub FormatKeyboard(ByVal f As System.Windows.Forms.GroupBox, ByVal lblTapesF As Microsoft.VisualBasic.Compatibility.VB6.LabelArray, ByVal cmdF As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray, ByVal cmdShiftF As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray, ByVal cmdCtrlF As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray, ByVal cmdAltF As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray)
        Dim TapeWidth As Short
        Dim i As Short

        ' Integer division: a 650-wide group box gives columns 50 wide.
        TapeWidth = CShort(f.Width \ 13)
        lblTapesF(0).Width = TapeWidth
        lblTapesF(0).BackColor = System.Drawing.Color.Transparent
        For i = 1 To 11
            lblTapesF(i).Width = TapeWidth
            lblTapesF(i).Left = lblTapesF(i - 1).Left + TapeWidth
            lblTapesF(i).BackColor = System.Drawing.Color.Transparent
        Next i

        FormatTapeKeyboard(cmdF, TapeWidth)
        FormatTapeKeyboard(cmdShiftF, TapeWidth)
        FormatTapeKeyboard(cmdCtrlF, TapeWidth)
        FormatTapeKeyboard(cmdAltF, TapeWidth)
    End Sub

    ''' <summary>
    ''' The buttons are indexed 112 to 123, the key codes of F1 to F12, and each one is placed right
    ''' after the previous, starting from the position of the first.
    ''' </summary>
    Private Sub FormatTapeKeyboard(ByVal cmd As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray, ByVal CmdWidth As Short)
        Dim i As Short

        cmd(112).Width = CmdWidth
        For i = 1 To 11
            cmd(112 + i).Width = CmdWidth
            cmd(112 + i).Left = cmd(112 + i - 1).Left + CmdWidth
        Next i
    End Sub

End Class
