Imports GBasic
Imports GGCardSystem

''' <summary>Hands out the one GGWGCardSystem engine of the process.</summary>
Public Class GWGCSGlobal
    Private Shared ReadOnly m_GWGCS As New GGWGCardSystem()

    Public ReadOnly Property GWGCS() As GGWGCardSystem
        Get
            Return m_GWGCS
        End Get
    End Property
End Class

''' <summary>
''' The windows of the card systems: choosing a card system and allocating a card. They serve the
''' connected cashier (InitAfterConnect) and show the card systems of the card-system engine.
''' </summary>
Public Class GGWGCardSystem
    ''' <summary>The cashier the windows serve; Nothing before InitAfterConnect.</summary>
    Public ReadOnly Property Cashier As GData.GCashier

    ''' <summary>The windows show the card systems of the card-system engine: True when its database is open.</summary>
    Public Function Init() As Boolean
        Return New GCSGlobal().GGCS.IsConnected
    End Function

    Public Sub InitAfterConnect(ByVal Cashier As GData.GCashier)
        _Cashier = Cashier
    End Sub

    ''' <summary>
    ''' Chooses a card system among those of a usage (see GGCardSystemEngine.FindCardSystems): the
    ''' default one (a card-system code; Nothing or a code of none for no default) when the
    ''' cashier may not select or it is the only one, else the cashier picks it in a list. False
    ''' when there is none, no cashier is connected or the list is cancelled.
    ''' </summary>
    Public Function ChooseCardSystem(ByVal Owner As Form, ByVal Usage As GBInteger, ByVal AllowSelect As GBBoolean, ByRef CardSystem As GCardSystem, ByVal DefaultCode As Object) As Boolean
        If Cashier Is Nothing Then Return False
        Dim cardSystems As List(Of GCardSystem) = New GCSGlobal().GGCS.FindCardSystems(Usage.Value)
        Dim defaultSystem As GCardSystem = Nothing
        If DefaultCode IsNot Nothing AndAlso IsNumeric(DefaultCode) Then defaultSystem = cardSystems.FirstOrDefault(Function(c) CInt(c.Code) = CInt(DefaultCode))
        If cardSystems.Count = 0 Then Return False
        If defaultSystem IsNot Nothing AndAlso Not AllowSelect.Value Then
            CardSystem = defaultSystem
            Return True
        End If
        If cardSystems.Count = 1 Then
            CardSystem = cardSystems(0)
            Return True
        End If
        Using window As New frmChooseCardSystem(cardSystems, defaultSystem)
            If window.ShowDialog(Owner) <> DialogResult.OK Then Return False
            CardSystem = window.Chosen
        End Using
        Return True
    End Function

    ''' <summary>
    ''' Allocates a card of a card system: the cashier types or scans its serial number, with the
    ''' lines of InfoList (if any) shown above. SerialNumber gets it; "" and False when cancelled.
    ''' </summary>
    Public Function ShowAllocateCard(ByVal Owner As Form, ByVal CardSystemCode As GGCardSystem.GDeclaration.ECardSystem, ByVal InfoList As Collection, ByVal WindowMode As GDeclaration.EWindowMode, ByVal SerialNumber As GBString) As Boolean
        Dim cardSystem As GCardSystem = Nothing
        Dim title As String = If(New GCSGlobal().GGCS.GetCardSystemComponent(CardSystemCode, cardSystem), cardSystem.Label.Value, CardSystemCode.ToString())
        Dim lines As New List(Of String)
        If InfoList IsNot Nothing Then
            For Each line As Object In InfoList
                lines.Add(CStr(line))
            Next
        End If
        SerialNumber.Value = ""
        Using window As New frmAllocateCard(title, lines)
            If window.ShowDialog(Owner) <> DialogResult.OK Then Return False
            SerialNumber.Value = window.SerialNumber
        End Using
        Return SerialNumber.Value <> ""
    End Function
End Class
