' Stand-in for the styles, row divider and print settings of the data grid control C1TrueDBGrid,
' which does not exist on this machine. A style holds the colours, font and alignment of a part of
' the grid; a colour, font or alignment left unset takes the value of the style under it.

''' <summary>Colours, font and horizontal alignment of a part of the grid.</summary>
Public Class Style
    Private m_BackColor As Color = Color.Empty
    Private m_ForeColor As Color = Color.Empty
    Private m_Font As Font
    Private m_HorizontalAlignment As AlignHorzEnum = AlignHorzEnum.General

    ''' <summary>Raised when a property changes, so that the grid redraws what the style covers.</summary>
    Friend Event Changed As EventHandler

    Friend Sub New()
    End Sub

    ''' <summary>A style holding the given values, as handed to the FetchRowStyle and FetchCellStyle handlers.</summary>
    Friend Sub New(ByVal backColor As Color, ByVal foreColor As Color, ByVal font As Font, ByVal horizontalAlignment As AlignHorzEnum)
        m_BackColor = backColor
        m_ForeColor = foreColor
        m_Font = font
        m_HorizontalAlignment = horizontalAlignment
    End Sub

    ''' <summary>The background colour; Color.Empty takes the one of the style under it.</summary>
    Public Property BackColor() As Color
        Get
            Return m_BackColor
        End Get
        Set(ByVal value As Color)
            m_BackColor = value
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Set
    End Property

    ''' <summary>The text colour; Color.Empty takes the one of the style under it.</summary>
    Public Property ForeColor() As Color
        Get
            Return m_ForeColor
        End Get
        Set(ByVal value As Color)
            m_ForeColor = value
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Set
    End Property

    ''' <summary>The font; Nothing takes the one of the style under it.</summary>
    Public Property Font() As Font
        Get
            Return m_Font
        End Get
        Set(ByVal value As Font)
            m_Font = value
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Set
    End Property

    ''' <summary>Where the text stands across the cell; General takes the one of the style under it.</summary>
    Public Property HorizontalAlignment() As AlignHorzEnum
        Get
            Return m_HorizontalAlignment
        End Get
        Set(ByVal value As AlignHorzEnum)
            m_HorizontalAlignment = value
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Set
    End Property
End Class

''' <summary>The grid's named styles: Normal, Heading, RecordSelector, HighlightRow and Selected.</summary>
Public Class StyleCollection
    Private ReadOnly m_Styles As New Dictionary(Of String, Style)(StringComparer.OrdinalIgnoreCase)

    Friend Sub New()
    End Sub

    Friend Sub Add(ByVal name As String, ByVal style As Style)
        m_Styles.Add(name, style)
    End Sub

    ''' <summary>The style of that name, ignoring case.</summary>
    ''' <exception cref="ArgumentException">The grid has no style of that name.</exception>
    Default Public ReadOnly Property Item(ByVal name As String) As Style
        Get
            Dim found As Style = Nothing
            If Not m_Styles.TryGetValue(name, found) Then
                Throw New ArgumentException("The grid has no style named " & name & ".", "name")
            End If
            Return found
        End Get
    End Property
End Class

''' <summary>The line drawn between two rows.</summary>
Public Class GridLine
    Private m_Color As Color = SystemColors.ControlDark
    Private m_Style As LineStyleEnum = LineStyleEnum.Single

    Friend Event Changed As EventHandler

    Friend Sub New()
    End Sub

    Public Property Color() As Color
        Get
            Return m_Color
        End Get
        Set(ByVal value As Color)
            m_Color = value
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Set
    End Property

    Public Property Style() As LineStyleEnum
        Get
            Return m_Style
        End Get
        Set(ByVal value As LineStyleEnum)
            m_Style = value
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Set
    End Property
End Class

''' <summary>The page set up for printing the grid, as the designer stores it. Nothing prints the grid.</summary>
Public Class PrintInfo
    Private m_PageSettings As Printing.PageSettings

    Friend Sub New()
    End Sub

    ''' <summary>The page settings; Nothing when the form's resources hold none.</summary>
    Public Property PageSettings() As Printing.PageSettings
        Get
            Return m_PageSettings
        End Get
        Set(ByVal value As Printing.PageSettings)
            m_PageSettings = value
        End Set
    End Property
End Class

''' <summary>Where and how large a print preview window of the grid opens, as the designer stores it.</summary>
Public Class PreviewInfo
    Private m_Location As Point
    Private m_Size As Size
    Private m_ZoomFactor As Double = 75

    Friend Sub New()
    End Sub

    Public Property Location() As Point
        Get
            Return m_Location
        End Get
        Set(ByVal value As Point)
            m_Location = value
        End Set
    End Property

    Public Property Size() As Size
        Get
            Return m_Size
        End Get
        Set(ByVal value As Size)
            m_Size = value
        End Set
    End Property

    ''' <summary>The zoom in percent.</summary>
    Public Property ZoomFactor() As Double
        Get
            Return m_ZoomFactor
        End Get
        Set(ByVal value As Double)
            m_ZoomFactor = value
        End Set
    End Property
End Class
