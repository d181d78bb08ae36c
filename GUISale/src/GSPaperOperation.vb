' Holds one paper operation: paper company and code, an internal reference, start and end numbers,
' a quantity and a cash-state reference. The constructor gives each field a fresh empty wrapper or
' zero, so callers can set .Value straight after New. AddNew and Update pass the whole object and
' the by-reference commit flag to MSCashDesk, which performs the store.
Option Strict Off
Option Explicit On
Imports GBasic

Friend Class GSPaperOperation
    Private mvarPaperCompanyCode As GBString
    Private mvarPaperCode As GBString


    Private mvarInternalRef As GBDouble

    Public Property PaperCompanyCode() As GBString
        Get
            Return mvarPaperCompanyCode
        End Get
        Set(ByVal Value As GBString)
            mvarPaperCompanyCode = Value
        End Set
    End Property

    Public Property PaperCode() As GBString
        Get
            Return mvarPaperCode
        End Get
        Set(ByVal Value As GBString)
            mvarPaperCode = Value
        End Set
    End Property

    Public Property InternalRef() As GBDouble
        Get
            Return mvarInternalRef
        End Get
        Set(ByVal Value As GBDouble)
            mvarInternalRef = Value
        End Set
    End Property

    Public Property StartNum() As Integer
    Public Property EndNum() As Integer
    Public Property Quantity() As Integer


    ''' <summary>
    ''' Holds the cash-state reference as a string, whereas InternalRef is a GBDouble.
    ''' </summary>
    Public Property SCashStateInternalRef() As GBString

    ' fonctions de manipulations de la base de données
    Public Function AddNew(ByRef GCommit As Boolean) As Boolean
        Return GGlobal.MSCashDesk.AddNewSPaperOperation(Me, GCommit)
    End Function

    Public Function Update(ByRef GCommit As Boolean) As Boolean
        Return GGlobal.MSCashDesk.UpdateSPaperOperation(Me, GCommit)
    End Function


    ''' <summary>
    ''' Runs from the constructor so that every wrapper property exists before first use.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        PaperCompanyCode = New GBString
        PaperCode = New GBString
        InternalRef = New GBDouble
        SCashStateInternalRef = New GBString
        StartNum = 0
        EndNum = 0
        Quantity = 0
    End Sub

    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    Private Sub Class_Terminate_Renamed()
        PaperCompanyCode = Nothing
        PaperCode = Nothing
        InternalRef = Nothing
        SCashStateInternalRef = Nothing
    End Sub

End Class
