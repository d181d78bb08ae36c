Imports GBasic

''' <summary>
''' A request to the print task. Another program drops it as a file in GLocalPath\PRINT\WAIT; the
''' task moves it to PRINT\INPROCESS, where its state is kept until the requester takes it back.
''' The file holds one Key=Value line per field; Line, Data and Trace lines repeat, and
''' RTicket.n.Field lines describe the tickets.
''' </summary>
Public Class GRequest
    Public ReadOnly Code As New GBString()
    Public ReadOnly CompanyCode As New GBString()
    Public ReadOnly CashDeskCode As New GBString()
    Public ReadOnly MainTicketCode As New GBString()
    Public ReadOnly SerialNumber As New GBString()
    Public RequestType As ERequestType
    Public Status As ERequestStatus
    Public StatusText As String = ""
    Public Quantity As Integer
    Public NumberOfPrinted As Integer
    Public LocalPrinterCode As Short
    Public DistantPrinterCode As Short
    Public IsSpecimen As Boolean
    ''' <summary>Position of the request in its batch; 1 (or less) starts a new batch.</summary>
    Public BatchNumOrder As Integer
    ''' <summary>The ticket number that the ticket-number control checks.</summary>
    Public ControlNumber As Integer
    ''' <summary>The amount of a payment request.</summary>
    Public Amount As Double
    Public LogMessage As String = ""
    Public TraceRequest As Boolean
    ''' <summary>The lines to print.</summary>
    Public ReadOnly Lines As New List(Of String)
    ''' <summary>The data read from or written to a ticket.</summary>
    Public ReadOnly Data As New List(Of String)
    Public ReadOnly TraceData As New List(Of String)
    Public ReadOnly RTicketsCodes As New GCollectionGRTicketCode()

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

    Public Sub ClearSerialAndData()
        SerialNumber.Value = ""
        Data.Clear()
    End Sub

    Public Sub AddTraceData(ByVal Text As String)
        TraceData.Add(Text)
    End Sub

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

    ''' <summary>Writes the request to a file; the file is whole as soon as it is there.</summary>
    Public Function Save(ByVal FileName As String) As Boolean
        Dim text As New Text.StringBuilder()
        Dim add = Sub(key As String, value As Object) text.Append(key).Append("=").Append(Escape(CStr(value))).Append(vbCrLf)
        add("Code", Code.Value) : add("CompanyCode", CompanyCode.Value) : add("CashDeskCode", CashDeskCode.Value)
        add("MainTicketCode", MainTicketCode.Value) : add("SerialNumber", SerialNumber.Value)
        add("RequestType", CInt(RequestType)) : add("Status", CInt(Status)) : add("StatusText", StatusText)
        add("Quantity", Quantity) : add("NumberOfPrinted", NumberOfPrinted)
        add("LocalPrinterCode", LocalPrinterCode) : add("DistantPrinterCode", DistantPrinterCode)
        add("IsSpecimen", IsSpecimen) : add("BatchNumOrder", BatchNumOrder) : add("ControlNumber", ControlNumber)
        add("Amount", Amount.ToString(Globalization.CultureInfo.InvariantCulture)) : add("LogMessage", LogMessage) : add("TraceRequest", TraceRequest)
        For i As Integer = 1 To RTicketsCodes.Count
            add("RTicket." & i & ".TicketCode", RTicketsCodes(i).TicketCode)
            add("RTicket." & i & ".PermissionSerialNumber", RTicketsCodes(i).PermissionSerialNumber)
        Next
        For Each line As String In Lines : add("Line", line) : Next
        For Each line As String In Data : add("Data", line) : Next
        For Each line As String In TraceData : add("Trace", line) : Next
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
        Dim lines() As String
        Try
            lines = File.ReadAllLines(FileName)
        Catch ex As Exception
            Return False
        End Try
        Me.Lines.Clear() : Data.Clear() : TraceData.Clear() : RTicketsCodes.Clear()
        Try
            For Each line As String In lines
                If Not line.Contains("=") Then Continue For
                Dim key As String = line.Substring(0, line.IndexOf("="))
                Dim value As String = Unescape(line.Substring(line.IndexOf("=") + 1))
                Select Case key
                    Case "Code" : Code.Value = value
                    Case "CompanyCode" : CompanyCode.Value = value
                    Case "CashDeskCode" : CashDeskCode.Value = value
                    Case "MainTicketCode" : MainTicketCode.Value = value
                    Case "SerialNumber" : SerialNumber.Value = value
                    Case "RequestType" : RequestType = CType(CInt(value), ERequestType)
                    Case "Status" : Status = CType(CInt(value), ERequestStatus)
                    Case "StatusText" : StatusText = value
                    Case "Quantity" : Quantity = CInt(value)
                    Case "NumberOfPrinted" : NumberOfPrinted = CInt(value)
                    Case "LocalPrinterCode" : LocalPrinterCode = CShort(value)
                    Case "DistantPrinterCode" : DistantPrinterCode = CShort(value)
                    Case "IsSpecimen" : IsSpecimen = CBool(value)
                    Case "BatchNumOrder" : BatchNumOrder = CInt(value)
                    Case "ControlNumber" : ControlNumber = CInt(value)
                    Case "Amount" : Amount = Double.Parse(value, Globalization.CultureInfo.InvariantCulture)
                    Case "LogMessage" : LogMessage = value
                    Case "TraceRequest" : TraceRequest = CBool(value)
                    Case "Line" : Me.Lines.Add(value)
                    Case "Data" : Data.Add(value)
                    Case "Trace" : TraceData.Add(value)
                    Case Else
                        If key.StartsWith("RTicket.") Then
                            Dim parts() As String = key.Split("."c)
                            Do While RTicketsCodes.Count < CInt(parts(1))
                                RTicketsCodes.Add(New GRTicketCode())
                            Loop
                            If parts(2) = "TicketCode" Then RTicketsCodes(CInt(parts(1))).TicketCode = value
                            If parts(2) = "PermissionSerialNumber" Then RTicketsCodes(CInt(parts(1))).PermissionSerialNumber = value
                        End If
                End Select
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
    ''' <summary>Serial number of the ticket's permission (its UPID).</summary>
    Public PermissionSerialNumber As String = ""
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
