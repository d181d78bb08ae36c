''' <summary>
''' Makes the card readers of this computer and their drivers: the reader of each local printer
''' whose type reads permissions (a keycard printer), driven by the access control's permission
''' reader.
''' </summary>
Public Class GReaderFactory
    Private Shared ReadOnly Property Readers As List(Of GReader)
        Get
            Return New GDevGlobal().GDev.Readers
        End Get
    End Property

    ''' <summary>
    ''' Makes the readers again; False, with GDev.Error set, when a reader can't be started.
    ''' </summary>
    Public Shared Function InitReaders() As Boolean
        DisposeReaders()
        For Each printer As GPrinter In GPrinter.GetAllPrinters()
            If Not printer.IsLocal OrElse Not printer.PrinterType.CanReadPermission Then Continue For
            Dim reader As New GReader With {.ReaderCode = CStr(printer.LocalPrinterCode), .ReaderName = printer.PrinterName, .Printer = printer}
            reader.ReaderType.Code = EReaderType.ERTLocal
            Dim driver As New CardReaders.PermissionReader With {.Reader = reader}
            Dim errorMessage As String = ""
            If Not driver.Init(errorMessage) Then
                Call New GDevGlobal().GDev.Error.InitWithString(errorMessage, GBasic.EErrorLevel.EError, "GReaderFactory", "InitReaders", reader.ReaderName, "", 0, "")
                DisposeReaders()
                Return False
            End If
            reader.ReaderDriver = driver
            Readers.Add(reader)
        Next
        Return True
    End Function

    ''' <summary>Releases the readers' drivers.</summary>
    Public Shared Sub DisposeReaders()
        For Each reader As GReader In Readers
            If TypeOf reader.ReaderDriver Is IDisposable Then DirectCast(reader.ReaderDriver, IDisposable).Dispose()
            reader.ReaderDriver = Nothing
        Next
        Readers.Clear()
    End Sub
End Class
