' Holds the sale screen settings as typed properties and moves them between INI files and memory.
' Init picks which file applies: a cashier's file, a cash desk model file or the shared
' GUISale.ini. It returns only the file name, through FileName, and LoadSConfig and SaveSConfig
' take that name, work out its folder again and read or write the file through GGlobal.Config.
' Both loop over a table, built once by InitProperty, that maps each "Section_Key" INI entry to a
' property, and they pick the read or write call from the property's type name. SaveSConfig reads
' that table without filling it, so LoadSConfig must run first for any property to be written.
Imports System.Reflection

Friend Class GSConfig
    ''' <summary>
    ''' Set by Init to tell which file was chosen: CashDesk for a cashier's own file, CashDeskModel
    ''' for a cash desk model file, and both False for GUISale.ini. Init never leaves both True.
    ''' </summary>
    Public CashDeskModel As Boolean
    Public CashDesk As Boolean

    Private mvarPrintEnabled As Boolean
    Private mvarAuFilDeLEau As Boolean
    Private mvarDuplicataAfterTickets As Boolean
    Private mvarGridScroll As GDeclaration.EGridScroll
    Private mvarNumberTransaction As Integer
    Private mvarTurnOver As Boolean
    Private mvarFolder As Boolean
    Private mvarDefaultUnit As String
    Private mvarDefaultPriceGroup As String
    Private mvarDefaultContractCustomer As String
    Private mvarLinkTicket As Boolean
    Private mvarTicketQuantity As Integer
    Private mvarAutomatic As Boolean
    Private mvarTomorrowHour As String
    Private mvarAutoReturn As Boolean
    Private mvarIPrintingQuality As GDeclaration.EInvoicingReportType
    Private mvarAutomaticInvoicing As Boolean
    Private mvarCancelTime As String
    Private mvarChange As Boolean
    Private mvarAllowUpdateClient As Boolean
    Private mvarAllowCreateClient As Boolean
    Private mvarNumOperationByClient As GDeclaration.ENumberOperationByClient
    Private mvarTransAutoAD As Boolean
    Private mvarInvoicingCopies As Integer
    Private mvarInvoicingPrintDirect As Boolean
    Private mvarCutKeyDisplay As GDeclaration.ECutKeyDisplay
    Private mvarDefaultDeposit As Boolean
    Private mvarChoiceSupport As Boolean
    Private mvarCancelLinkTicketWithMainTicket As Boolean
    Private mvarInvoicingWithKCNum As Boolean
    ''' <summary>
    ''' Maps an INI name of the form Section_Key, such as "View_GridTransaction", to the
    ''' PropertyInfo it is loaded into and saved from. Being a Hashtable, its keys are enumerated in
    ''' hash order, not in the order InitProperty adds them.
    ''' </summary>
    Private _listIniProperty As Hashtable = New Hashtable

    Public Property PrintEnabled() As Boolean
        Get
            PrintEnabled = mvarPrintEnabled
        End Get
        Set(ByVal value As Boolean)
            mvarPrintEnabled = value
        End Set
    End Property

    Public Property AuFilDeLEau() As Boolean
        Get
            AuFilDeLEau = mvarAuFilDeLEau
        End Get
        Set(ByVal value As Boolean)
            mvarAuFilDeLEau = value
        End Set
    End Property

    Public Property GridScroll() As GDeclaration.EGridScroll
        Get
            GridScroll = mvarGridScroll
        End Get
        Set(ByVal value As GDeclaration.EGridScroll)
            mvarGridScroll = value
        End Set
    End Property

    Public Property NumberTransaction() As Integer
        Get
            NumberTransaction = mvarNumberTransaction
        End Get
        Set(ByVal value As Integer)
            mvarNumberTransaction = value
        End Set
    End Property

    Public Property TurnOver() As Boolean
        Get
            TurnOver = mvarTurnOver
        End Get
        Set(ByVal value As Boolean)
            mvarTurnOver = value
        End Set
    End Property

    Public Property Folder() As Boolean
        Get
            Folder = mvarFolder
        End Get
        Set(ByVal value As Boolean)
            mvarFolder = value
        End Set
    End Property

    Public Property DefaultUnit() As String
        Get
            DefaultUnit = mvarDefaultUnit
        End Get
        Set(ByVal value As String)
            mvarDefaultUnit = value
        End Set
    End Property

    Public Property DefaultPriceGroup() As String
        Get
            DefaultPriceGroup = mvarDefaultPriceGroup
        End Get
        Set(ByVal value As String)
            mvarDefaultPriceGroup = value
        End Set
    End Property

    Public Property DefaultContractCustomer() As String
        Get
            DefaultContractCustomer = mvarDefaultContractCustomer
        End Get
        Set(ByVal value As String)
            mvarDefaultContractCustomer = value
        End Set
    End Property

    Public Property LinkTicket() As Boolean
        Get
            LinkTicket = mvarLinkTicket
        End Get
        Set(ByVal value As Boolean)
            mvarLinkTicket = value
        End Set
    End Property

    Public Property TicketQuantity() As Integer
        Get
            TicketQuantity = mvarTicketQuantity
        End Get
        Set(ByVal value As Integer)
            mvarTicketQuantity = value
        End Set
    End Property

    Public Property Automatic() As Boolean
        Get
            Automatic = mvarAutomatic
        End Get
        Set(ByVal value As Boolean)
            mvarAutomatic = value
        End Set
    End Property

    Public Property AutomaticInvoicing() As Boolean
        Get
            AutomaticInvoicing = mvarAutomaticInvoicing
        End Get
        Set(ByVal value As Boolean)
            mvarAutomaticInvoicing = value
        End Set
    End Property

    Public Property InvoicingPrintingQuality() As GDeclaration.EInvoicingReportType
        Get
            InvoicingPrintingQuality = mvarIPrintingQuality
        End Get
        Set(ByVal value As GDeclaration.EInvoicingReportType)
            mvarIPrintingQuality = value
        End Set
    End Property

    ''' <summary>
    ''' When no hour is stored, returns one second before midnight. New Date() is 00:00:00 on year
    ''' 1, and adding a day then removing a second gives 23:59:59. That is formatted with the
    ''' culture's long time pattern ("T"), so under a 12-hour culture the text reads like "11:59:59
    ''' PM" rather than "23:59:59".
    ''' </summary>
    Public Property TomorrowHour() As String
        Get
            If String.IsNullOrEmpty(mvarTomorrowHour) Then
                Dim dtTmp As Date = New Date()
                dtTmp = dtTmp.AddDays(1)
                dtTmp = dtTmp.AddSeconds(-1)
                TomorrowHour = dtTmp.ToString("T")
            Else
                TomorrowHour = mvarTomorrowHour
            End If
        End Get
        Set(ByVal value As String)
            mvarTomorrowHour = value
        End Set
    End Property

    Public Property AutoReturn() As Boolean
        Get
            AutoReturn = mvarAutoReturn
        End Get
        Set(ByVal value As Boolean)
            mvarAutoReturn = value
        End Set
    End Property

    Public Property CancelTime() As String
        Get
            CancelTime = mvarCancelTime
        End Get
        Set(ByVal value As String)
            mvarCancelTime = value
        End Set
    End Property

    Public Property CancelLinkTicketWithMainTicket() As Boolean
        Get
            CancelLinkTicketWithMainTicket = mvarCancelLinkTicketWithMainTicket
        End Get
        Set(ByVal value As Boolean)
            mvarCancelLinkTicketWithMainTicket = value
        End Set
    End Property

    Public Property InvoicingWithKCNum() As Boolean
        Get
            Return mvarInvoicingWithKCNum
        End Get
        Set(ByVal value As Boolean)
            mvarInvoicingWithKCNum = value
        End Set
    End Property

    Public Property Change() As Boolean
        Get
            Change = mvarChange
        End Get
        Set(ByVal value As Boolean)
            mvarChange = value
        End Set
    End Property

    Public Property AllowUpdateClient() As Boolean
        Get
            AllowUpdateClient = mvarAllowUpdateClient
        End Get
        Set(ByVal value As Boolean)
            mvarAllowUpdateClient = value
        End Set
    End Property

    Public Property AllowCreateClient() As Boolean
        Get
            AllowCreateClient = mvarAllowCreateClient
        End Get
        Set(ByVal value As Boolean)
            mvarAllowCreateClient = value
        End Set
    End Property

    Public Property NumOperationByClient() As GDeclaration.ENumberOperationByClient
        Get
            NumOperationByClient = mvarNumOperationByClient
        End Get
        Set(ByVal value As GDeclaration.ENumberOperationByClient)
            mvarNumOperationByClient = value
        End Set
    End Property

    Public Property InvoicingCopies() As Integer
        Get
            InvoicingCopies = mvarInvoicingCopies
        End Get
        Set(ByVal value As Integer)
            mvarInvoicingCopies = value
        End Set
    End Property

    Public Property InvoicingPrintDirect() As Boolean
        Get
            InvoicingPrintDirect = mvarInvoicingPrintDirect
        End Get
        Set(ByVal value As Boolean)
            mvarInvoicingPrintDirect = value
        End Set
    End Property

    Public Property CutKeyDisplay() As GDeclaration.ECutKeyDisplay
        Get
            CutKeyDisplay = mvarCutKeyDisplay
        End Get
        Set(ByVal value As GDeclaration.ECutKeyDisplay)
            mvarCutKeyDisplay = value
        End Set
    End Property

    Public Property DefaultDeposit() As Boolean
        Get
            DefaultDeposit = mvarDefaultDeposit
        End Get
        Set(ByVal value As Boolean)
            mvarDefaultDeposit = value
        End Set
    End Property

    Public Property ChoiceSupport() As Boolean
        Get
            ChoiceSupport = mvarChoiceSupport
        End Get
        Set(ByVal value As Boolean)
            mvarChoiceSupport = value
        End Set
    End Property

    Public Property DuplicataAfterTickets() As Boolean
        Get
            DuplicataAfterTickets = mvarDuplicataAfterTickets
        End Get
        Set(ByVal value As Boolean)
            mvarDuplicataAfterTickets = value
        End Set
    End Property

    ''' <summary>
    ''' Chooses the settings file and reports only its name through FileName; its folder is not
    ''' returned, so LoadSConfig and SaveSConfig derive it again from the name. When ConfigFromGD is
    ''' False, a cashier file under Company\User is tried first, then a cash desk model file under
    ''' Company\CashDeskModel, then GUISale.ini. When it is True and GDCDMCode is non-empty, only
    ''' the model file and GUISale.ini are tried; otherwise GUISale.ini is used. Returns True in
    ''' every case.
    ''' </summary>
    Public Function Init(ByRef FileName As String) As Boolean
        Dim sPath As String
        sPath = UpgradeSupport.GBasicGBGlobal_definst.GB.GLocalPath & "\LocalIni\" & UpgradeSupport.GBasicGBGlobal_definst.GB.ActiveSeasonCode & "\GUISale"
        ' Makes sure the season's GUISale folder exists before any lookup under it.
        If Not IO.Directory.Exists(sPath) Then
            MkDir(sPath)
        End If
        If Not GGlobal.ConfigFromGD Then
            ' on suit le config local
            sPath = UpgradeSupport.GBasicGBGlobal_definst.GB.GLocalPath & "\LocalIni\" & UpgradeSupport.GBasicGBGlobal_definst.GB.ActiveSeasonCode & "\GUISale\" & GGlobal.UI.CompanyCode.Value & "\User\" & GGlobal.UI.Cashier.Code.Value & ".ini"
            ' Dir returns an empty string when no file matches, so a non-empty result means the
            ' cashier's file exists.
            If Dir(sPath) <> vbNullString Then
                FileName = GGlobal.UI.Cashier.Code.Value & ".ini"
                CashDesk = True
                CashDeskModel = False
            Else
                sPath = UpgradeSupport.GBasicGBGlobal_definst.GB.GLocalPath & "\LocalIni\" & UpgradeSupport.GBasicGBGlobal_definst.GB.ActiveSeasonCode & "\GUISale\" & GGlobal.UI.CompanyCode.Value & "\CashDeskModel\" & GGlobal.UI.CashDeskModel.Code.Value & ".ini"
                If Dir(sPath) <> vbNullString Then
                    FileName = GGlobal.UI.CashDeskModel.Code.Value & ".ini"
                    CashDeskModel = True
                    CashDesk = False
                Else
                    sPath = UpgradeSupport.GBasicGBGlobal_definst.GB.GLocalPath & "\LocalIni\" & UpgradeSupport.GBasicGBGlobal_definst.GB.ActiveSeasonCode & "\GUISale\" & GGlobal.UI.CompanyCode.Value & "\"
                    ' Whichever folder sPath ends on, the name returned is GUISale.ini;
                    ' LoadSConfig later decides between the company copy and the season-level
                    ' copy.
                    If Dir(sPath) = vbNullString Then
                        sPath = UpgradeSupport.GBasicGBGlobal_definst.GB.GLocalPath & "\LocalIni\" & UpgradeSupport.GBasicGBGlobal_definst.GB.ActiveSeasonCode
                    End If
                    FileName = "GUISale.ini"
                    CashDesk = False
                    CashDeskModel = False
                End If

            End If
        ElseIf GGlobal.GDCDMCode.Value <> "" Then
            ' With settings taken from GD, a cashier file is never considered; the model file is
            ' tried only when a GD cash desk model code is set.
            sPath = UpgradeSupport.GBasicGBGlobal_definst.GB.GLocalPath & "\LocalIni\" & UpgradeSupport.GBasicGBGlobal_definst.GB.ActiveSeasonCode & "\GUISale\" & GGlobal.UI.CompanyCode.Value & "\CashDeskModel\" & GGlobal.UI.CashDeskModel.Code.Value & ".ini"
            If Dir(sPath) <> vbNullString Then
                FileName = GGlobal.UI.CashDeskModel.Code.Value & ".ini"
                CashDeskModel = True
                CashDesk = False
            Else
                sPath = UpgradeSupport.GBasicGBGlobal_definst.GB.GLocalPath & "\LocalIni\" & UpgradeSupport.GBasicGBGlobal_definst.GB.ActiveSeasonCode & "\GUISale\" & GGlobal.UI.CompanyCode.Value & "\"
                If Dir(sPath) = vbNullString Then
                    sPath = UpgradeSupport.GBasicGBGlobal_definst.GB.GLocalPath & "\LocalIni\" & UpgradeSupport.GBasicGBGlobal_definst.GB.ActiveSeasonCode
                End If
                FileName = "GUISale.ini"
                CashDesk = False
                CashDeskModel = False
            End If
        Else
            ' Neither local config nor a GD model code applies, so the shared GUISale.ini is used
            ' and both flags are cleared.
            sPath = UpgradeSupport.GBasicGBGlobal_definst.GB.GLocalPath & "\LocalIni\" & UpgradeSupport.GBasicGBGlobal_definst.GB.ActiveSeasonCode & "\GUISale\" & GGlobal.UI.CompanyCode.Value & "\"
            If Dir(sPath) = vbNullString Then
                sPath = UpgradeSupport.GBasicGBGlobal_definst.GB.GLocalPath & "\LocalIni\" & UpgradeSupport.GBasicGBGlobal_definst.GB.ActiveSeasonCode
            End If
            FileName = "GUISale.ini"
            CashDesk = False
            CashDeskModel = False
        End If

        Init = True
    End Function

    ''' <summary>
    ''' Reads every mapped property from the file named by Init. Missing keys fall back to per-type
    ''' defaults: empty string, False, 1/1/1970 and 0. The enums default to 1 for
    ''' EInvoicingReportType, ENumberOperationByClient and ECutKeyDisplay, and to 2 for EGridScroll.
    ''' </summary>
    Public Function LoadSConfig(ByRef FileName As String) As Boolean
        Dim bBak As Boolean
        ' bUseOpenFile on the shared Config is forced True for the whole load and put back at the
        ' end, so other users of GGlobal.Config see their own setting again.
        bBak = GGlobal.Config.bUseOpenFile
        GGlobal.Config.bUseOpenFile = True
        Dim sPath As String
        sPath = UpgradeSupport.GBasicGBGlobal_definst.GB.GLocalPath & "\LocalIni\" & UpgradeSupport.GBasicGBGlobal_definst.GB.ActiveSeasonCode & "\GUISale\" & GGlobal.UI.CompanyCode.Value
        ' Without a company folder, the file is read from the season folder itself, whatever its
        ' name.
        If Not IO.Directory.Exists(sPath) Then
            GGlobal.Config.Init(UpgradeSupport.GBasicGBGlobal_definst.GB.GLocalPath & "\LocalIni\" & UpgradeSupport.GBasicGBGlobal_definst.GB.ActiveSeasonCode & "\" & FileName)
        ElseIf FileName = "GUISale.ini" Then
            ' Dir yields the file name when the company copy exists; otherwise the season-level
            ' GUISale.ini is read instead.
            If Dir(sPath & "\" & FileName) <> "GUISale.ini" Then
                GGlobal.Config.Init(UpgradeSupport.GBasicGBGlobal_definst.GB.GLocalPath & "\LocalIni\" & UpgradeSupport.GBasicGBGlobal_definst.GB.ActiveSeasonCode & "\" & FileName)
            Else
                GGlobal.Config.Init(sPath & "\" & FileName)
            End If
        ElseIf FileName = GGlobal.UI.CashDeskModel.Code.Value & ".ini" Then
            ' The model test comes before the User test, so a cashier file whose name equals the
            ' model file name is read from CashDeskModel.
            GGlobal.Config.Init(sPath & "\CashDeskModel\" & FileName)
        ElseIf Not GGlobal.ConfigFromGD Then
            ' Reached for a cashier file. When ConfigFromGD is True and no branch matches,
            ' Config.Init is not called, and the reads below use whatever file Config was last
            ' initialized with.
            GGlobal.Config.Init(sPath & "\User\" & FileName)
        End If
        ' Fills the property table on the first load only; later loads reuse it.
        InitProperty()
        Dim currentSection As String = ""
        Dim currentKey As String = ""
        For Each propName As String In _listIniProperty.Keys
            Dim propInfo As PropertyInfo = DirectCast(_listIniProperty(propName), PropertyInfo)
            currentSection = GetSectionFromProperty(propName)
            currentKey = GetKeyFromProperty(propName)
            ' Dispatch is on the CLR type name, so an enum property is matched by its own type
            ' name. A property whose type has no Case here keeps its current value.
            Select Case propInfo.PropertyType.Name
                Case "String"
                    Dim _value As String = String.Empty
                    GGlobal.Config.ReadString(currentSection, currentKey, String.Empty, _value)
                    ' A stored midnight hour becomes 23:59:59, so "00:00:00" in the file yields
                    ' the same last second of the day that the TomorrowHour getter gives for an
                    ' empty value. An empty value is stored as is, and the getter supplies its
                    ' default.
                    If propInfo.Name = "TomorrowHour" Then
                        If _value = "00:00:00" Then
                            _value = "23:59:59"
                        End If
                    End If
                    propInfo.SetValue(Me, _value, Nothing)
                Case "Boolean"
                    Dim _value As Boolean
                    GGlobal.Config.ReadBoolean(currentSection, currentKey, False, _value)
                    propInfo.SetValue(Me, _value, Nothing)
                Case "DateTime"
                    Dim _value As DateTime
                    GGlobal.Config.ReadDate(currentSection, currentKey, #1/1/1970#, _value)
                    propInfo.SetValue(Me, _value, Nothing)
                Case "Int32"
                    Dim _value As Int32
                    GGlobal.Config.ReadInteger(currentSection, currentKey, 0, _value)
                    propInfo.SetValue(Me, _value, Nothing)
                Case "EInvoicingReportType"
                    Dim _value As GDeclaration.EInvoicingReportType
                    GGlobal.Config.ReadInteger(currentSection, currentKey, 1, _value)
                    propInfo.SetValue(Me, _value, Nothing)
                Case "ENumberOperationByClient"
                    Dim _value As GDeclaration.ENumberOperationByClient
                    GGlobal.Config.ReadInteger(currentSection, currentKey, 1, _value)
                    propInfo.SetValue(Me, _value, Nothing)
                Case "ECutKeyDisplay"
                    Dim _value As GDeclaration.ECutKeyDisplay
                    GGlobal.Config.ReadInteger(currentSection, currentKey, 1, _value)
                    propInfo.SetValue(Me, _value, Nothing)
                Case "EGridScroll"
                    Dim _value As GDeclaration.EGridScroll
                    ' EGridScroll is the one enum whose missing-key default is 2 rather than 1.
                    GGlobal.Config.ReadInteger(currentSection, currentKey, 2, _value)
                    propInfo.SetValue(Me, _value, Nothing)
            End Select
        Next
        GGlobal.Config.bUseOpenFile = bBak
        LoadSConfig = True
    End Function

    ''' <summary>
    ''' Writes every mapped property back into the file named by FileName, then rebuilds the company
    ''' ticket and price group sections and the Tape section from GGlobal.MTape.Tapes. On Error
    ''' Resume Next skips each failing statement and runs the next one. The result therefore comes
    ''' only from the company query: True when it succeeded, whether or not the file writes did.
    ''' </summary>
    Public Function SaveSConfig(ByRef FileName As String) As Boolean
        On Error Resume Next
        Dim oTape As GTape, rdoTmp As GBasic.GMDBResultSet
        Dim i As Integer, sSQL As String, Res As Boolean
        Dim spath As String = ""
        ' The target folder mirrors LoadSConfig's choice: the company folder for GUISale.ini,
        ' CashDeskModel for the model file, and User for a cashier file.
        If FileName = "GUISale.ini" Then
            spath = UpgradeSupport.GBasicGBGlobal_definst.GB.GLocalPath & "\LocalIni\" & UpgradeSupport.GBasicGBGlobal_definst.GB.ActiveSeasonCode & "\GUISale\" & GGlobal.UI.CompanyCode.Value
        ElseIf FileName = GGlobal.UI.CashDeskModel.Code.Value & ".ini" Then
            spath = UpgradeSupport.GBasicGBGlobal_definst.GB.GLocalPath & "\LocalIni\" & UpgradeSupport.GBasicGBGlobal_definst.GB.ActiveSeasonCode & "\GUISale\" & GGlobal.UI.CompanyCode.Value & "\CashDeskModel"
        ElseIf Not GGlobal.ConfigFromGD Then
            spath = UpgradeSupport.GBasicGBGlobal_definst.GB.GLocalPath & "\LocalIni\" & UpgradeSupport.GBasicGBGlobal_definst.GB.ActiveSeasonCode & "\GUISale\" & GGlobal.UI.CompanyCode.Value & "\User"
        End If
        If Not IO.Directory.Exists(spath) Then
            IO.Directory.CreateDirectory(spath)
        End If
        ' A file that does not yet exist is seeded from the season-level GUISale.ini. Entries this
        ' class does not manage are thus carried into the new copy before the mapped keys are
        ' overwritten.
        If Not IO.File.Exists(IO.Path.Combine(spath, FileName)) Then
            IO.File.Copy(UpgradeSupport.GBasicGBGlobal_definst.GB.GLocalPath & "\LocalIni\" & UpgradeSupport.GBasicGBGlobal_definst.GB.ActiveSeasonCode & "\GUISale.ini", IO.Path.Combine(spath, FileName))
        End If
        ' Attributes are reset to Normal so that a read-only flag, for example one kept from the
        ' copied source, does not block the writes.
        IO.File.SetAttributes(IO.Path.Combine(spath, FileName), IO.FileAttributes.Normal)
        Dim currentSection As String = ""
        Dim currentKey As String = ""
        Dim bTmp As Boolean = GGlobal.Config.bUseOpenFile
        ' As in LoadSConfig, bUseOpenFile is forced True while writing and restored before
        ' returning.
        GGlobal.Config.bUseOpenFile = True
        GGlobal.Config.Init(IO.Path.Combine(spath, FileName))
        ' The table is filled only by InitProperty through LoadSConfig. If no load happened on
        ' this instance, there are no keys and no property is written.
        For Each propName As String In _listIniProperty.Keys
            Dim propInfo As PropertyInfo = DirectCast(_listIniProperty(propName), PropertyInfo)
            currentSection = GetSectionFromProperty(propName)
            currentKey = GetKeyFromProperty(propName)
            Select Case propInfo.PropertyType.Name
                Case "String"
                    GGlobal.Config.WriteString(currentSection, currentKey, DirectCast(propInfo.GetValue(Me, Nothing), String))
                Case "Boolean"
                    ' Booleans are stored as the text "1" or "0" rather than through a boolean
                    ' writer.
                    If DirectCast(propInfo.GetValue(Me, Nothing), Boolean) Then
                        GGlobal.Config.WriteString(currentSection, currentKey, "1")
                    Else
                        GGlobal.Config.WriteString(currentSection, currentKey, "0")
                    End If
                Case "DateTime"
                    ' Only the time of day is kept: a value of 14:30:05 on any date is stored as
                    ' 14:30:05 on 1/1/0001, marked UTC.
                    Dim dtTmp As Date = New Date(1, 1, 1, CDate(propInfo.GetValue(Me, Nothing)).Hour, CDate(propInfo.GetValue(Me, Nothing)).Minute, CDate(propInfo.GetValue(Me, Nothing)).Second, DateTimeKind.Utc)
                    GGlobal.Config.WriteDate(currentSection, currentKey, dtTmp)
                Case "Int32"
                    GGlobal.Config.WriteInteger(currentSection, currentKey, DirectCast(propInfo.GetValue(Me, Nothing), Int32))
                Case "EInvoicingReportType"
                    GGlobal.Config.WriteInteger(currentSection, currentKey, DirectCast(propInfo.GetValue(Me, Nothing), GDeclaration.EInvoicingReportType))
                Case "ENumberOperationByClient"
                    GGlobal.Config.WriteInteger(currentSection, currentKey, DirectCast(propInfo.GetValue(Me, Nothing), GDeclaration.ENumberOperationByClient))
                Case "ECutKeyDisplay"
                    GGlobal.Config.WriteInteger(currentSection, currentKey, DirectCast(propInfo.GetValue(Me, Nothing), GDeclaration.ECutKeyDisplay))
                Case "EGridScroll"
                    GGlobal.Config.WriteInteger(currentSection, currentKey, DirectCast(propInfo.GetValue(Me, Nothing), GDeclaration.EGridScroll))
            End Select
        Next
        oTape = New GTape
        rdoTmp = Nothing
        i = 0
        ' Lists the companies whose codes pass the ConfigCodeToSQLEgal filter. Code is trimmed to
        ' tCode so it matches section names and tape Section values without padding.
        sSQL = " SELECT LTRIM(rtrim(Code)) AS tCode,Code+' '+Name AS CodeName"
        sSQL = sSQL & " FROM Company"
        sSQL = sSQL & " WHERE Code" & GGlobal.UI.Company.ConfigCodeToSQLEgal(True)
        sSQL = sSQL & " ORDER BY Code"
        Res = UpgradeSupport.GDataGDGlobal_definst.GD.ExecuteQueryWithResult(sSQL, rdoTmp, i)
        If Res Then
            If i <> 0 Then
                Do While Not rdoTmp.EOF
                    ' Each company's section is cleared first, so only tapes currently assigned to
                    ' it remain. A ticket tape with Allocation 3, Mask M and Code C becomes key "T
                    ' 3" with value "(M,C)"; a price group tape uses "PG" instead of "T".
                    GGlobal.Config.DeleteSection(rdoTmp.rdoColumns("tCode").Value)
                    For Each oTape In GGlobal.MTape.Tapes
                        If oTape.Typ = GTape.ETape.ETTicket Or oTape.Typ = GTape.ETape.ETPriceGroup Then
                            If oTape.Section = rdoTmp.rdoColumns("tCode").Value Then
                                GGlobal.Config.WriteString(rdoTmp.rdoColumns("tCode").Value, IIf(oTape.Typ = GTape.ETape.ETTicket, "T", "PG") & " " & oTape.Allocation, "(" & oTape.Mask & "," & oTape.Code & ")")
                            End If
                        End If
                    Next
                    rdoTmp.MoveNext()
                Loop
            End If
            ' The result set is closed whether or not it returned rows.
            rdoTmp.Close()
        End If


        ' Plain tapes go to a fixed Tape section, keyed by Allocation, with the same "(Mask,Code)"
        ' value. This section is not cleared first, so keys for allocations no longer present keep
        ' their previous values.
        For Each oTape In GGlobal.MTape.Tapes

            If oTape.Typ = GTape.ETape.ETTape Then
                GGlobal.Config.WriteString("Tape", oTape.Allocation, "(" & oTape.Mask & "," & oTape.Code & ")")
            End If
        Next
        GGlobal.Config.bUseOpenFile = bTmp
        ' Res is False if the company query failed; failures in the file and tape writes do not
        ' change it.
        SaveSConfig = Res
    End Function

    ''' <summary>
    ''' Builds the INI-name-to-property table once; the Count check stops a second call from adding
    ''' duplicate keys, which Hashtable.Add would reject. Each name is Section_Key split at the
    ''' first underscore, so View_GridTransaction loads NumberTransaction from key GridTransaction
    ''' in section View.
    ''' </summary>
    Private Sub InitProperty()
        If _listIniProperty.Count <= 0 Then
            _listIniProperty.Add("Sale_DefaultUnit", Me.GetType().GetProperty("DefaultUnit"))
            _listIniProperty.Add("Sale_DefaultPriceGroup", Me.GetType().GetProperty("DefaultPriceGroup"))
            _listIniProperty.Add("Sale_DefaultContractCustomer", Me.GetType().GetProperty("DefaultContractCustomer"))
            _listIniProperty.Add("Sale_DefaultDeposit", Me.GetType().GetProperty("DefaultDeposit"))
            _listIniProperty.Add("Sale_TicketQuantity", Me.GetType().GetProperty("TicketQuantity"))
            _listIniProperty.Add("Sale_Change", Me.GetType().GetProperty("Change"))
            _listIniProperty.Add("Sale_AllowUpdateClient", Me.GetType().GetProperty("AllowUpdateClient"))
            _listIniProperty.Add("Sale_AllowCreateClient", Me.GetType().GetProperty("AllowCreateClient"))
            _listIniProperty.Add("Sale_NumOperationByClient", Me.GetType().GetProperty("NumOperationByClient"))
            _listIniProperty.Add("View_GridTransaction", Me.GetType().GetProperty("NumberTransaction"))
            _listIniProperty.Add("View_GridScroll", Me.GetType().GetProperty("GridScroll"))
            _listIniProperty.Add("View_TurnOver", Me.GetType().GetProperty("TurnOver"))
            _listIniProperty.Add("View_LinkTicket", Me.GetType().GetProperty("LinkTicket"))
            _listIniProperty.Add("View_Folder", Me.GetType().GetProperty("Folder"))
            _listIniProperty.Add("View_CancelTime", Me.GetType().GetProperty("CancelTime"))
            _listIniProperty.Add("View_CancelLinkTicketWithMainTicket", Me.GetType().GetProperty("CancelLinkTicketWithMainTicket"))
            _listIniProperty.Add("View_CutKeyDisplay", Me.GetType().GetProperty("CutKeyDisplay"))
            _listIniProperty.Add("View_ChoiceSupport", Me.GetType().GetProperty("ChoiceSupport"))
            _listIniProperty.Add("Print_Enabled", Me.GetType().GetProperty("PrintEnabled"))
            _listIniProperty.Add("Print_AuFilDeLEau", Me.GetType().GetProperty("AuFilDeLEau"))
            _listIniProperty.Add("Print_DuplicataAfterTickets", Me.GetType().GetProperty("DuplicataAfterTickets"))
            _listIniProperty.Add("Repayment_Automatic", Me.GetType().GetProperty("Automatic"))
            ' TomorrowHour is stored under section ValidityStartDate, key Hour.
            _listIniProperty.Add("ValidityStartDate_Hour", Me.GetType().GetProperty("TomorrowHour"))
            _listIniProperty.Add("ValidityStartDate_AutoReturn", Me.GetType().GetProperty("AutoReturn"))
            _listIniProperty.Add("Invoicing_Automatic", Me.GetType().GetProperty("AutomaticInvoicing"))
            _listIniProperty.Add("Invoicing_PrintingQuality", Me.GetType().GetProperty("InvoicingPrintingQuality"))
            _listIniProperty.Add("Invoicing_PrintDirect", Me.GetType().GetProperty("InvoicingPrintDirect"))
            _listIniProperty.Add("Invoicing_NumberOfCopies", Me.GetType().GetProperty("InvoicingCopies"))
            _listIniProperty.Add("Invoicing_InvoicingWithKCNum", Me.GetType().GetProperty("InvoicingWithKCNum"))
        End If
    End Sub

    ''' <summary>
    ''' Returns the text before the first underscore. A name without one gives IndexOf -1, and
    ''' Substring then throws, so every table key must contain an underscore.
    ''' </summary>
    Private Function GetSectionFromProperty(ByVal propertyName As String) As String
        Return propertyName.Substring(0, propertyName.IndexOf("_"))
    End Function

    ''' <summary>
    ''' Returns everything after the first underscore. For "Invoicing_InvoicingWithKCNum" the
    ''' underscore is at index 9, which gives key "InvoicingWithKCNum".
    ''' </summary>
    Private Function GetKeyFromProperty(ByVal propertyName As String) As String
        Return propertyName.Substring(propertyName.IndexOf("_") + 1, propertyName.Length - (propertyName.IndexOf("_") + 1))
    End Function
End Class
