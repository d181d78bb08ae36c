''' <summary>
''' Holds the settings of one entry: code, company code, label, reader type, name and number, and
''' paper source. Each setting sits behind a plain get/set property with no checks. Converting an
''' instance to text yields only its label.
''' </summary>
Friend Class GSSupportView

#Region "Declaration variables"
   ''' <summary>
   ''' These start as new GBString objects, so they are not Nothing unless a setter assigns Nothing.
   ''' </summary>
   Private mvarCode As New GBasic.GBString
   Private mvarCompanyCode As New GBasic.GBString
   Private mvarLabel As New GBasic.GBString

   ''' <summary>
   ''' The enum and Short fields keep their zero value until set.
   ''' </summary>
   Private mvarReaderTypeCode As GDevice.GDeclaration.EReaderType
   Private mvarPaperSource As GDevice.GDeclaration.EPaperSource

   Private mvarReaderName As New GBasic.GBString
   Private mvarReaderCode As Short

#End Region

#Region "Property of variables"

#Region "Property Code"
   Public Property Code() As GBasic.GBString
      Get
         Code = mvarCode
      End Get
      Set(ByVal Value As GBasic.GBString)
         mvarCode = Value
      End Set
   End Property
#End Region

#Region "Property CompanyCode"
   Public Property CompanyCode() As GBasic.GBString
      Get
         CompanyCode = mvarCompanyCode
      End Get
      Set(ByVal Value As GBasic.GBString)
         mvarCompanyCode = Value
      End Set
   End Property
#End Region

#Region "property Label"
   Public Property Label() As GBasic.GBString
      Get
         Label = mvarLabel
      End Get
      Set(ByVal Value As GBasic.GBString)
         mvarLabel = Value
      End Set
   End Property
#End Region

#Region "Property ReaderTypeCode"
   Public Property ReaderTypeCode() As GDevice.GDeclaration.EReaderType
      Get
         ReaderTypeCode = mvarReaderTypeCode
      End Get
      Set(ByVal Value As GDevice.GDeclaration.EReaderType)
         mvarReaderTypeCode = Value
      End Set
   End Property
#End Region

#Region "Property PaperSource"
   Public Property PaperSource() As GDevice.GDeclaration.EPaperSource
      Get
         PaperSource = mvarPaperSource
      End Get
      Set(ByVal Value As GDevice.GDeclaration.EPaperSource)
         mvarPaperSource = Value
      End Set
   End Property
#End Region

#Region "Property ReaderName"
   Public Property ReaderName() As GBasic.GBString
      Get
         ReaderName = mvarReaderName
      End Get
      Set(ByVal Value As GBasic.GBString)
         mvarReaderName = Value
      End Set
   End Property
#End Region

#Region "Property ReaderCode"
   Public Property ReaderCode() As Short
      Get
         ReaderCode = mvarReaderCode
      End Get
      Set(ByVal Value As Short)
         mvarReaderCode = Value
      End Set
   End Property
#End Region

#End Region

#Region "Declarations of methods"
   ''' <summary>
   ''' Only the label is used, so two views with the same label give the same text even if their
   ''' codes differ.
   ''' </summary>
   Public Overloads Overrides Function ToString() As String

      'Le nom à afficher
      ToString = mvarLabel.Value

   End Function


#End Region

End Class
