' Stand-in for the enumerations of the data grid control C1TrueDBGrid, which does not exist on this
' machine. Only the values that the forms' designers and code name are here, with the value a grid
' takes when its designer sets none.

''' <summary>Horizontal placement of a cell's text.</summary>
Public Enum AlignHorzEnum
    ''' <summary>Not set: text to the left, numbers and dates to the right.</summary>
    General = 0
    Near = 1
    Center = 2
    Far = 3
End Enum

''' <summary>Whether the user may change the height of the rows.</summary>
Public Enum RowSizingEnum
    None = 0
    ''' <summary>The user may drag a row border; the grid's default.</summary>
    AllRows = 1
End Enum

''' <summary>How the current row or cell is shown.</summary>
Public Enum MarqueeEnum
    ''' <summary>The current row is drawn in the HighlightRow style.</summary>
    HighlightRow = 0
    ''' <summary>The current cell is not marked.</summary>
    NoMarquee = 1
    ''' <summary>The current cell is where typing opens the editor; it keeps its colours.</summary>
    FloatingEditor = 2
End Enum

''' <summary>Whether several rows may be selected at once.</summary>
Public Enum MultiSelectEnum
    None = 0
    ''' <summary>A click with Ctrl or Shift adds rows to the selection; the grid's default.</summary>
    Simple = 1
End Enum

''' <summary>What the Tab key does in the grid.</summary>
Public Enum TabActionEnum
    ''' <summary>Tab leaves the grid for the next control; the grid's default.</summary>
    ControlNavigation = 0
    ''' <summary>Tab moves to the next cell of the row and on to the next row.</summary>
    ColumnNavigation = 1
End Enum

''' <summary>How the line between two rows is drawn.</summary>
Public Enum LineStyleEnum
    None = 0
    ''' <summary>A plain line; the grid's default.</summary>
    [Single] = 1
    ''' <summary>A sunken line.</summary>
    Inset = 2
End Enum
