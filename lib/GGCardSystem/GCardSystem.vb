Imports GBasic

''' <summary>
''' A card system: a kind of card medium of a company, with the support its cards are read from,
''' the printing format of a new card and its reader.
''' </summary>
Public Class GCardSystem
    ''' <summary>The message domains of the sale till's windows about cards and their remarks.</summary>
    Public Enum ESCIMessage
        EHD_SEARCH = 40
        EHD_STARTCASHREMARK = 56
    End Enum

    Public Property Code As GDeclaration.ECardSystem
    Public ReadOnly Label As New GBString()
    ''' <summary>The support that the cards are read from.</summary>
    Public ReadOnly ViewSupportCode As New GBString()
    ''' <summary>The printing format of a new card.</summary>
    Public ReadOnly PrintingFormatCode As New GBString()
    ''' <summary>The client's personalisation is written on the card.</summary>
    Public ReadOnly WriteClientId As New GBBoolean()
    ''' <summary>The folder of the card system's reader under GLocalPath\DEVICE; "" for none.</summary>
    Public ReadOnly ReaderName As New GBString()

    Friend Sub Load(ByVal Row As DataRow)
        Code = CType(CInt(If(GBConvert.FieldValue(Row("Code")), 0)), GDeclaration.ECardSystem)
        Label.SQLToVB(Row("Label"))
        ViewSupportCode.SQLToVB(Row("ViewSupportCode"))
        PrintingFormatCode.SQLToVB(Row("PrintingFormatCode"))
        WriteClientId.SQLToVB(Row("WriteClientId"))
        ReaderName.SQLToVB(Row("ReaderName"))
    End Sub

    ''' <summary>The folder of the reader: GLocalPath\DEVICE\&lt;ReaderName&gt;.</summary>
    Public ReadOnly Property ReaderFolder As String
        Get
            Dim gb As GGBasic = New GBGlobal().GB
            Return gb.ConcatDirectoryFile(gb.ConcatDirectoryFile(gb.GLocalPath, "DEVICE"), ReaderName.Value)
        End Get
    End Property

    ''' <summary>True when the card system has a reader and it is on this computer (its folder is there).</summary>
    Public ReadOnly Property IsReaderAvailable As Boolean
        Get
            Return ReaderName.Value <> "" AndAlso Directory.Exists(ReaderFolder)
        End Get
    End Property

    ''' <summary>How a list shows it.</summary>
    Public Overrides Function ToString() As String
        Return Label.Value
    End Function
End Class
