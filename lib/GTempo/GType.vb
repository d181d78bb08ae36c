Imports System.Globalization

''' <summary>
''' A ski-time card: beside the lines the card keeps (GBCard.GCardCard), its credit (avoir), on
''' its line Avoir=&lt;x&gt; (a point for decimals).
''' </summary>
Public Class GType
    Inherits GBCard.GCardCard

    Private Const AvoirKey As String = "Avoir="

    ''' <summary>The credit on the card.</summary>
    Public ReadOnly Property Avoir As Double

    Public Overrides Sub ReadData(ByVal Lines As IEnumerable(Of String))
        Dim others As New List(Of String)
        _Avoir = 0
        If Lines IsNot Nothing Then
            For Each line As String In Lines
                If line IsNot Nothing AndAlso line.StartsWith(AvoirKey, StringComparison.OrdinalIgnoreCase) Then
                    Double.TryParse(line.Substring(AvoirKey.Length).Trim(), NumberStyles.Float, CultureInfo.InvariantCulture, _Avoir)
                Else
                    others.Add(line)
                End If
            Next
        End If
        MyBase.ReadData(others)
    End Sub

    Public Overrides Function WriteData() As List(Of String)
        Dim lines As List(Of String) = MyBase.WriteData()
        lines.Add(AvoirKey & Avoir.ToString("R", CultureInfo.InvariantCulture))
        Return lines
    End Function

    ''' <summary>Adds to the card's credit (a negative amount takes from it).</summary>
    Friend Sub AddAvoir(ByVal Amount As Double)
        _Avoir = Math.Round(Avoir + Amount, 2, MidpointRounding.AwayFromZero)
    End Sub
End Class
