Imports System.Reflection
Imports GBasic

''' <summary>
''' A request to the print task. The sale till drops it as a file in GLocalPath\PRINT\WAIT
''' (AddNew); the task moves it to PRINT\INPROCESS, where its state is kept until the requester
''' takes it back. The file holds one Field=Value line per field; Line, Data, Trace and Recycled
''' lines repeat, and RTicket.n.Field and RMoreInfo.n.Field lines describe the tickets and the
''' extra information.
''' </summary>
Public Class GRequest
    Public ReadOnly Code As New GBString()
    Public ReadOnly CompanyCode As New GBString()
    Public ReadOnly CashDeskCode As New GBString()
    Public ReadOnly CashDeskModelCode As New GBString()
    Public ReadOnly UserCode As New GBString()
    Public ReadOnly TicketCode As New GBString()
    Public ReadOnly MainTicketCode As New GBString()
    Public ReadOnly PriceGroupCode As New GBString()
    Public ReadOnly PrintingFormatCode As New GBString()
    Public ReadOnly ClientCode As New GBString()
    Public ReadOnly ContractCustomerCode As New GBString()
    Public ReadOnly SerialNumber As New GBString()
    ''' <summary>The serial number that the ticket in the reader must have, if any.</summary>
    Public ReadOnly SerialNumberToCheck As New GBString()
    Public ReadOnly StartValidityDate As New GBDate()
    Public ReadOnly StopValidityDate As New GBDate()
    Public RequestType As ERequestType
    Public Property Status As ERequestStatus
    Public StatusText As String = ""
    Public Quantity As Integer
    Public NumberOfPrinted As Integer
    Public LocalPrinterCode As Short
    Public DistantPrinterCode As Short
    Public PaperSource As EPaperSource
    Public IsSpecimen As Boolean
    Public IsDeposit As Boolean
    ''' <summary>Position of the request in its batch; 1 (or less) starts a new batch.</summary>
    Public BatchNumOrder As Integer
    Public BatchQuantity As Integer
    ''' <summary>The ticket number that the ticket-number control checks.</summary>
    Public ControlNumber As Integer
    ''' <summary>The amount of a payment request.</summary>
    Public Amount As Double
    Public LogMessage As String = ""
    Public TraceRequest As Boolean
    ''' <summary>The permissions to write on a card, serialized by the access control.</summary>
    Public PermissionsRawData As String = ""
    ''' <summary>The support (code and company) to print on.</summary>
    Public Support As GCodeAndCompany
    ''' <summary>The personalisation of the card to print, if any.</summary>
    Public PersoClient As GPersoClient
    ''' <summary>The lines to print.</summary>
    Public ReadOnly Lines As New List(Of String)
    ''' <summary>The data read from or written to a ticket.</summary>
    Public ReadOnly Data As New List(Of String)
    Public ReadOnly TraceData As New List(Of String)
    ''' <summary>The serial numbers of the cards taken back by a recycle request.</summary>
    Public ReadOnly RRecycledKeycards As New GCollectionString()
    Public ReadOnly RTicketsCodes As New GCollectionGRTicketCode()
    Public ReadOnly RMoreInfos As New List(Of GRMoreInfo)

    Public Shared Function BuildFileName(ByVal CashDeskCode As String, ByVal Code As String, ByVal LocalPrinterCode As Short, ByVal DistantPrinterCode As Short) As String
        Return CashDeskCode & "_" & Code & "_" & LocalPrinterCode & "_" & DistantPrinterCode & ".REQ"
    End Function

    Public Function BuildFileName() As String
        Return BuildFileName(CashDeskCode.Value, Code.Value, LocalPrinterCode, DistantPrinterCode)
    End Function

    ''' <summary>Path of the request's file in a folder of GLocalPath, such as PRINT\WAIT.</summary>
    Public Function GetFileName(ByVal Folder As String) As String
        Return GGDevice.GB.ConcatDirectoryFile(GGDevice.GB.GLocalPath, Folder & "\" & BuildFileName())
    End Function

    ''' <summary>A duplicate's code is its original's code followed by "-D".</summary>
    Public Function IsDuplicate() As Boolean
        Return Code.Value.EndsWith("-D")
    End Function

    Public Function GetControlNumber() As Integer
        Return ControlNumber
    End Function

    ''' <summary>Label of a request status.</summary>
    Public Shared Function GetStatus(ByVal Status As ERequestStatus) As String
        Return Status.ToString()
    End Function

    ''' <summary>Label of the request's own status.</summary>
    Public Function GetStatus() As String
        Return GetStatus(Status)
    End Function

    Public Sub ClearSerialAndData()
        SerialNumber.Value = ""
        Data.Clear()
    End Sub

    Public Sub AddTraceData(ByVal Text As String)
        TraceData.Add(Text)
        If TraceRequest Then GGDevice.TraceWithRequest(GBasicCS.TraceLevel.INFORMATION, Text, Me)
    End Sub

    Public Sub DeleteAllRTicketsCodes()
        RTicketsCodes.Clear()
    End Sub

    Public Sub AddMoreInfo(ByVal CompanyCode As String, ByVal Code As String, ByVal Info As String)
        RMoreInfos.Add(New GRMoreInfo With {.CompanyCode = CompanyCode, .Code = Code, .Info = Info})
    End Sub

    Public Sub DeleteAllRMoreInfos()
        RMoreInfos.Clear()
    End Sub

    ''' <summary>Queues the request for the print task: its file goes into PRINT\WAIT.</summary>
    Public Function AddNew() As Boolean
        Directory.CreateDirectory(GGDevice.PrintFolder("WAIT"))
        Return Save(GetFileName("PRINT\WAIT"))
    End Function

    ''' <summary>Takes back a request that the print task has not taken yet.</summary>
    Public Function DeleteWait() As Boolean
        Try
            File.Delete(GetFileName("PRINT\WAIT"))
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>Waits up to Seconds for the print task to take the request out of PRINT\WAIT.</summary>
    Public Function WaitUntilBeginningTreatingRequest(ByVal Seconds As Integer) As Boolean
        Dim until As DateTime = DateTime.Now.AddSeconds(Seconds)
        Do While File.Exists(GetFileName("PRINT\WAIT"))
            If DateTime.Now > until Then Return False
            Threading.Thread.Sleep(100)
            System.Windows.Forms.Application.DoEvents()
        Loop
        Return True
    End Function

    ''' <summary>
    ''' Waits for the print task to finish the request, showing which support it waits for on
    ''' which printer; the user can cancel. True when the request ended in success; the request
    ''' then holds its final state.
    ''' </summary>
    Public Function WaitingStatus(ByVal SupportLabel As String, ByVal PrinterName As String, ByVal LocalPrinterCode As Short) As Boolean
        Using window As New frmWaitingRequest(SupportLabel, PrinterName, LocalPrinterCode)
            window.Show()
            Do
                System.Windows.Forms.Application.DoEvents()
                If Load(GetFileName("PRINT\INPROCESS")) AndAlso IsFinished() Then Exit Do
                If window.Canceled Then
                    Status = ERequestStatus.ECanceled
                    UpdateInProcess()
                    Return False
                End If
                Threading.Thread.Sleep(100)
            Loop
        End Using
        Return Status = ERequestStatus.ESuccess
    End Function

    ''' <summary>True when the print task is done with the request.</summary>
    Private Function IsFinished() As Boolean
        Select Case Status
            Case ERequestStatus.ESuccess
                Return NumberOfPrinted >= Quantity
            Case ERequestStatus.EError, ERequestStatus.ECanceled, ERequestStatus.EPrinterOff, ERequestStatus.ETicketNumberControlError
                Return True
        End Select
        Return False
    End Function

    Public Function UpdateInProcess() As Boolean
        Return Save(GetFileName("PRINT\INPROCESS"))
    End Function

    ''' <summary>Deletes the request's PRINT\INPROCESS file; ShowError shows why it can't.</summary>
    Public Function DeleteInProcess(Optional ByVal ShowError As Boolean = False) As Boolean
        Try
            File.Delete(GetFileName("PRINT\INPROCESS"))
            Return True
        Catch ex As Exception
            If ShowError Then MsgBox(ex.Message, MsgBoxStyle.Exclamation)
            Return False
        End Try
    End Function

    Private Shared Function Escape(ByVal Text As String) As String
        Return Text.Replace("\", "\\").Replace(vbCr, "\r").Replace(vbLf, "\n")
    End Function

    Private Shared Function Unescape(ByVal Text As String) As String
        Dim result As New Text.StringBuilder()
        Dim i As Integer = 0
        Do While i < Text.Length
            If Text(i) = "\"c AndAlso i + 1 < Text.Length Then
                i += 1
                result.Append(If(Text(i) = "n"c, vbLf, If(Text(i) = "r"c, vbCr, Text(i).ToString())))
            Else
                result.Append(Text(i))
            End If
            i += 1
        Loop
        Return result.ToString()
    End Function

    ''' <summary>The fields written one a line: the values, the dates and the plain fields.</summary>
    Private Shared ReadOnly PlainFields As FieldInfo() = GetType(GRequest).GetFields(BindingFlags.Public Or BindingFlags.Instance).
        Where(Function(f) f.FieldType Is GetType(GBString) OrElse f.FieldType Is GetType(GBDate) OrElse f.FieldType.IsPrimitive OrElse f.FieldType.IsEnum OrElse f.FieldType Is GetType(String)).ToArray()

    Private Function FieldText(ByVal Field As FieldInfo) As String
        Dim value As Object = Field.GetValue(Me)
        If TypeOf value Is GBString Then Return DirectCast(value, GBString).Value
        If TypeOf value Is GBDate Then Return DirectCast(value, GBDate).Value.ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture)
        If Field.FieldType.IsEnum Then Return CInt(value).ToString()
        Return Convert.ToString(value, Globalization.CultureInfo.InvariantCulture)
    End Function

    Private Sub SetField(ByVal Field As FieldInfo, ByVal Text As String)
        Dim value As Object = Field.GetValue(Me)
        If TypeOf value Is GBString Then
            DirectCast(value, GBString).Value = Text
        ElseIf TypeOf value Is GBDate Then
            DirectCast(value, GBDate).Value = Date.Parse(Text, Globalization.CultureInfo.InvariantCulture)
        ElseIf Field.FieldType.IsEnum Then
            Field.SetValue(Me, [Enum].ToObject(Field.FieldType, CInt(Text)))
        Else
            Field.SetValue(Me, Convert.ChangeType(Text, Field.FieldType, Globalization.CultureInfo.InvariantCulture))
        End If
    End Sub

    ''' <summary>Writes the request to a file; the file is whole as soon as it is there.</summary>
    Public Function Save(ByVal FileName As String) As Boolean
        Dim text As New Text.StringBuilder()
        Dim add = Sub(key As String, value As String) text.Append(key).Append("=").Append(Escape(If(value, ""))).Append(vbCrLf)
        For Each field As FieldInfo In PlainFields
            add(field.Name, FieldText(field))
        Next
        add("Status", CStr(CInt(Status)))
        If Support IsNot Nothing Then add("Support.Code", Support.Code) : add("Support.CompanyCode", Support.CompanyCode)
        If PersoClient IsNot Nothing Then
            add("PersoClient.ClientCode", PersoClient.ClientCode) : add("PersoClient.ContractCode", PersoClient.ContractCode)
            add("PersoClient.EndValidityDate", PersoClient.EndValidityDate.ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture)) : add("PersoClient.CardType", CStr(PersoClient.CardType))
        End If
        For i As Integer = 1 To RTicketsCodes.Count
            RTicketsCodes(i).Save(Sub(key, value) add("RTicket." & i & "." & key, value))
        Next
        For i As Integer = 0 To RMoreInfos.Count - 1
            add("RMoreInfo." & (i + 1) & ".CompanyCode", RMoreInfos(i).CompanyCode) : add("RMoreInfo." & (i + 1) & ".Code", RMoreInfos(i).Code) : add("RMoreInfo." & (i + 1) & ".Info", RMoreInfos(i).Info)
        Next
        For Each line As String In Lines : add("Line", line) : Next
        For Each line As String In Data : add("Data", line) : Next
        For Each line As String In TraceData : add("Trace", line) : Next
        For Each serial As String In RRecycledKeycards : add("Recycled", serial) : Next
        Try
            Dim temporary As String = FileName & ".tmp"
            File.WriteAllText(temporary, text.ToString())
            If File.Exists(FileName) Then File.Delete(FileName)
            File.Move(temporary, FileName)
            Return True
        Catch ex As Exception
            GGDevice.TraceWithRequest(GBasicCS.TraceLevel.WARNING, "Save failed: " & ex.Message, Me)
            Return False
        End Try
    End Function

    ''' <summary>Reads the request from a file; False when it is missing or can't be read.</summary>
    Friend Function Load(ByVal FileName As String) As Boolean
        Dim fileLines() As String
        Try
            fileLines = File.ReadAllLines(FileName)
        Catch ex As Exception
            Return False
        End Try
        Lines.Clear() : Data.Clear() : TraceData.Clear() : RTicketsCodes.Clear() : RMoreInfos.Clear() : RRecycledKeycards.Clear()
        Dim supportParts As String() = {"", ""}
        Try
            For Each line As String In fileLines
                If Not line.Contains("=") Then Continue For
                Dim key As String = line.Substring(0, line.IndexOf("="))
                Dim value As String = Unescape(line.Substring(line.IndexOf("=") + 1))
                Dim parts() As String = key.Split("."c)
                Dim field As FieldInfo = PlainFields.FirstOrDefault(Function(f) f.Name = key)
                If field IsNot Nothing Then
                    SetField(field, value)
                ElseIf key = "Status" Then
                    Status = CType(CInt(value), ERequestStatus)
                ElseIf key = "Line" Then
                    Lines.Add(value)
                ElseIf key = "Data" Then
                    Data.Add(value)
                ElseIf key = "Trace" Then
                    TraceData.Add(value)
                ElseIf key = "Recycled" Then
                    RRecycledKeycards.Add(value)
                ElseIf key = "Support.Code" Then
                    supportParts(0) = value
                ElseIf key = "Support.CompanyCode" Then
                    supportParts(1) = value
                    Support = New GCodeAndCompany(supportParts(0), supportParts(1))
                ElseIf parts(0) = "PersoClient" Then
                    If PersoClient Is Nothing Then PersoClient = New GPersoClient()
                    Select Case parts(1)
                        Case "ClientCode" : PersoClient.ClientCode = value
                        Case "ContractCode" : PersoClient.ContractCode = value
                        Case "EndValidityDate" : PersoClient.EndValidityDate = Date.Parse(value, Globalization.CultureInfo.InvariantCulture)
                        Case "CardType" : PersoClient.CardType = CInt(value)
                    End Select
                ElseIf parts(0) = "RTicket" Then
                    Do While RTicketsCodes.Count < CInt(parts(1))
                        RTicketsCodes.Add(New GRTicketCode())
                    Loop
                    RTicketsCodes(CInt(parts(1))).Load(parts(2), value)
                ElseIf parts(0) = "RMoreInfo" Then
                    Do While RMoreInfos.Count < CInt(parts(1))
                        RMoreInfos.Add(New GRMoreInfo())
                    Loop
                    Dim info As GRMoreInfo = RMoreInfos(CInt(parts(1)) - 1)
                    If parts(2) = "CompanyCode" Then info.CompanyCode = value
                    If parts(2) = "Code" Then info.Code = value
                    If parts(2) = "Info" Then info.Info = value
                End If
            Next
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function
End Class

''' <summary>One ticket of a request.</summary>
Public Class GRTicketCode
    Public TicketCode As String = ""
    Public StartValidity As Date
    Public EndValidity As Date
    Public Price As Double
    Public NumberOfUnit As Integer
    ''' <summary>Serial number of the ticket's permission.</summary>
    Public PermissionSerialNumber As String = ""
    ''' <summary>The permission's unique id, for a cancellation by barcode.</summary>
    Public PermissionUPID As String = ""
    ''' <summary>The order line the ticket comes from, if any.</summary>
    Public OrderItemId As String = ""

    Private Shared ReadOnly Fields As FieldInfo() = GetType(GRTicketCode).GetFields(BindingFlags.Public Or BindingFlags.Instance)

    Friend Sub Save(ByVal Add As Action(Of String, String))
        For Each field As FieldInfo In Fields
            Dim value As Object = field.GetValue(Me)
            Add(field.Name, If(TypeOf value Is Date, CDate(value).ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture), Convert.ToString(value, Globalization.CultureInfo.InvariantCulture)))
        Next
    End Sub

    Friend Sub Load(ByVal Name As String, ByVal Value As String)
        Dim field As FieldInfo = Fields.FirstOrDefault(Function(f) f.Name = Name)
        If field Is Nothing Then Return
        If field.FieldType Is GetType(Date) Then
            field.SetValue(Me, Date.Parse(Value, Globalization.CultureInfo.InvariantCulture))
        Else
            field.SetValue(Me, Convert.ChangeType(Value, field.FieldType, Globalization.CultureInfo.InvariantCulture))
        End If
    End Sub
End Class

''' <summary>The tickets of a request, numbered from 1.</summary>
Public Class GCollectionGRTicketCode
    Inherits System.Collections.ObjectModel.Collection(Of GRTicketCode)

    Default Public Shadows Property Item(ByVal Index As Integer) As GRTicketCode
        Get
            Return MyBase.Item(Index - 1)
        End Get
        Set(ByVal value As GRTicketCode)
            MyBase.Item(Index - 1) = value
        End Set
    End Property
End Class

''' <summary>One extra information printed with a request.</summary>
Public Class GRMoreInfo
    Public CompanyCode As String = ""
    Public Code As String = ""
    Public Info As String = ""
End Class
