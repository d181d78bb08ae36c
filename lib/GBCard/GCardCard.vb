Imports System.Globalization

''' <summary>
''' A card of a card application, as the card engine (GCard) takes it from a reader or from a
''' client's badge: its header (kind of card, owner company, number) and the data written on its
''' chip, one line each. The card made by the component of its application (CreateCard) gets its
''' header (SetHeaderInfos), then the lines read from the chip (ReadData), which it gives back to
''' be written (WriteData), with what the sales took from it (Update). The lines are kept as they
''' were read; the card itself keeps these ones, in the manner Key=value:
'''   Quantity=&lt;n&gt;        the units sold with the card so far;
'''   Amount=&lt;x&gt;          the total of the amounts the sales put on the card (a point for decimals);
'''   ValidityDate=yyyy-MM-dd and Duration=&lt;days&gt;   the validity of the last sale written.
''' An application's card (such as GAction.GType) inherits it and keeps its own lines beside.
''' </summary>
Public Class GCardCard
    Private Const QuantityKey As String = "Quantity"
    Private Const AmountKey As String = "Amount"
    Private Const ValidityDateKey As String = "ValidityDate"
    Private Const DurationKey As String = "Duration"

    Private ReadOnly m_Lines As New List(Of String)

    ''' <summary>The kind of the card.</summary>
    Public ReadOnly Property CardType As GData.GDeclaration.ECardType

    ''' <summary>The company whose card program the card belongs to.</summary>
    Public ReadOnly Property OwnerCompanyCode As String = ""

    ''' <summary>The number of the card (written on its first line).</summary>
    Public ReadOnly Property CardNumber As String = ""

    ''' <summary>Gives the card its header: its kind, the company that owns it and its number.</summary>
    Public Sub SetHeaderInfos(ByVal CardType As GData.GDeclaration.ECardType, ByVal OwnerCompanyCode As String, ByVal CardNumber As String)
        _CardType = CardType
        _OwnerCompanyCode = If(OwnerCompanyCode, "")
        _CardNumber = If(CardNumber, "")
    End Sub

    ''' <summary>Takes the lines read from the chip of the card (its header apart) as its data.</summary>
    Public Overridable Sub ReadData(ByVal Lines As IEnumerable(Of String))
        m_Lines.Clear()
        If Lines IsNot Nothing Then m_Lines.AddRange(Lines)
    End Sub

    ''' <summary>The lines to write on the chip of the card (its header apart): those read, with the sales recorded.</summary>
    Public Overridable Function WriteData() As List(Of String)
        Return New List(Of String)(m_Lines)
    End Function

    ''' <summary>
    ''' Records a sale on the card: Quantity units and Amount are added to its totals, and a
    ''' ValidityDate (the start of validity of the sale, Duration days long) becomes the validity of
    ''' its last sale. A value of 0, or a null date, leaves its line as it was: Update(0, 0, 25,
    ''' Nothing) only adds 25 to the amount.
    ''' </summary>
    Public Overridable Sub Update(ByVal Duration As Short, ByVal Quantity As Short, ByVal Amount As Double, ByVal ValidityDate As Date)
        If Quantity <> 0 Then SetValue(QuantityKey, CStr(CInt(NumberValue(QuantityKey)) + Quantity))
        If Amount <> 0 Then SetValue(AmountKey, (NumberValue(AmountKey) + Amount).ToString("R", CultureInfo.InvariantCulture))
        If ValidityDate <> Date.MinValue Then
            SetValue(ValidityDateKey, ValidityDate.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture))
            SetValue(DurationKey, CStr(Duration))
        End If
    End Sub

    ''' <summary>The position of the line of a key (Key=value, the key in any case); -1 when there is none.</summary>
    Private Function IndexOfKey(ByVal Key As String) As Integer
        Return m_Lines.FindIndex(Function(line) line IsNot Nothing AndAlso line.Contains("=") AndAlso String.Equals(line.Substring(0, line.IndexOf("=")).Trim(), Key, StringComparison.OrdinalIgnoreCase))
    End Function

    ''' <summary>The number on the line of a key; 0 when there is none or it is not a number.</summary>
    Protected Function NumberValue(ByVal Key As String) As Double
        Dim index As Integer = IndexOfKey(Key)
        Dim value As Double
        If index < 0 OrElse Not Double.TryParse(m_Lines(index).Substring(m_Lines(index).IndexOf("=") + 1).Trim(), NumberStyles.Float, CultureInfo.InvariantCulture, value) Then Return 0
        Return value
    End Function

    ''' <summary>Writes the value of a key on its line, or on a new last line when there is none.</summary>
    Protected Sub SetValue(ByVal Key As String, ByVal Value As String)
        Dim index As Integer = IndexOfKey(Key)
        If index < 0 Then
            m_Lines.Add(Key & "=" & Value)
        Else
            m_Lines(index) = Key & "=" & Value
        End If
    End Sub
End Class
