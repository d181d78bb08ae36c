''' <summary>
''' Holds free-text customer details. Every field starts as an empty GBString.
''' </summary>
Friend Class GSCustomerCapture

    ''' <summary>
    ''' Seven fields, each paired with one property below, and Class_Initialize_Renamed and
    ''' Class_Terminate_Renamed each touch all seven.
    ''' </summary>
    Private mvarName As New GBasic.GBString
    Private mvarAddress1 As New GBasic.GBString
    Private mvarAddress2 As New GBasic.GBString
    Private mvarAddress3 As New GBasic.GBString
    Private mvarPostCode As New GBasic.GBString
    Private mvarTown As New GBasic.GBString
    Private mvarComment As New GBasic.GBString
    Public Property Name() As GBasic.GBString
        Get
            Name = mvarName
        End Get
        Set(ByVal Value As GBasic.GBString)
            ' Stores the given object as it is. Setting Nothing leaves the field Nothing, so the
            ' empty start value holds only until a setter runs.
            mvarName = Value
        End Set
    End Property
    ''' <summary>
    ''' The address lines, post code, town and comment follow the same pattern as Name: the getter
    ''' hands back the stored field, and the setter replaces it without checking content or format.
    ''' </summary>
    Public Property Address1() As GBasic.GBString
        Get
            Address1 = mvarAddress1
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarAddress1 = Value
        End Set
    End Property
    Public Property Address2() As GBasic.GBString
        Get
            Address2 = mvarAddress2
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarAddress2 = Value
        End Set
    End Property
    Public Property Address3() As GBasic.GBString
        Get
            Address3 = mvarAddress3
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarAddress3 = Value

        End Set
    End Property
    Public Property PostCode() As GBasic.GBString
        Get
            PostCode = mvarPostCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarPostCode = Value

        End Set
    End Property
    Public Property Town() As GBasic.GBString
        Get
            Town = mvarTown
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarTown = Value

        End Set
    End Property
    Public Property Comment() As GBasic.GBString
        Get
            Comment = mvarComment
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarComment = Value

        End Set
    End Property

    ''' <summary>
    ''' Called from New so each field's Value starts as "" rather than unset.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        ' This covers all seven fields. A field added above needs its own line here to start with
        ' an empty Value, and its own line in Class_Terminate_Renamed.
        mvarName.Value = ""
        mvarAddress1.Value = ""
        mvarAddress2.Value = ""
        mvarAddress3.Value = ""
        mvarPostCode.Value = ""
        mvarTown.Value = ""
        mvarComment.Value = ""

    End Sub
    Public Sub New()
        ' Field initialisers run right after MyBase.New, so the GBString objects already exist
        ' when Class_Initialize_Renamed sets their Value.
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub
    Private Sub Class_Terminate_Renamed()
        ' Clears the same seven fields that Class_Initialize_Renamed fills, in the same order.
        mvarName = Nothing
        mvarAddress1 = Nothing
        mvarAddress2 = Nothing
        mvarAddress3 = Nothing
        mvarPostCode = Nothing
        mvarTown = Nothing
        mvarComment = Nothing
    End Sub
End Class
