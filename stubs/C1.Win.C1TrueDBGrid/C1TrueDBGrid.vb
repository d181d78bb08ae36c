' Stand-in for the data grid control C1TrueDBGrid, which does not exist on this machine.
' It is a Windows Forms DataGridView that shows a bound list (DataSource or SetDataBinding) through
' the columns of its layout, with one split. It raises the grid's own events: FetchRowStyle and
' FetchCellStyle when it draws a cell, FormatText for the text of a cell, RowColChange when the
' current cell moves, and BeforeColEdit, Change and BeforeColUpdate while a cell is edited. Rows
' keep the order of the bound list, so the bookmark of a row is its index in the list.
' The layout comes from the PropBag string that the designer reads from the form's resources; its
' form is this stand-in's own (see PropBag).
Imports System.ComponentModel
Imports System.Globalization

Public Class C1TrueDBGrid
    Inherits DataGridView

    Private ReadOnly m_Columns As New List(Of C1DataColumn)
    Private ReadOnly m_DataColumns As C1DataColumnCollection
    Private ReadOnly m_Splits As SplitCollection
    Private ReadOnly m_Styles As New StyleCollection()
    Private ReadOnly m_NormalStyle As New Style()
    Private ReadOnly m_HeadingStyle As New Style()
    Private ReadOnly m_RecordSelectorStyle As New Style()
    Private ReadOnly m_HighlightRowStyle As New Style(SystemColors.Highlight, SystemColors.HighlightText, Nothing, AlignHorzEnum.General)
    Private ReadOnly m_SelectedStyle As New Style(SystemColors.Highlight, SystemColors.HighlightText, Nothing, AlignHorzEnum.General)
    Private ReadOnly m_RowDivider As New GridLine()
    Private ReadOnly m_Images As New List(Of Image)
    Private ReadOnly m_PrintInfo As New PrintInfo()
    Private ReadOnly m_PreviewInfo As New PreviewInfo()

    Private m_PropBag As String = ""
    Private m_AllowColSelect As Boolean = True
    Private m_AllowFilter As Boolean = True
    Private m_AllowRowSelect As Boolean = True
    Private m_AllowSort As Boolean = True
    Private m_AllowUpdate As Boolean = True
    Private m_CaptionHeight As Integer
    Private m_ExtendRightColumn As Boolean
    Private m_GroupByCaption As String = ""
    Private m_MarqueeStyle As MarqueeEnum = MarqueeEnum.FloatingEditor
    Private m_MultiSelect As MultiSelectEnum = MultiSelectEnum.Simple
    Private m_Rebinding As Boolean
    Private m_Refreshing As Boolean

    ' The text box that edits the current cell, and the text it held when the grid last raised Change.
    Private m_EditingControl As Control
    Private m_EditText As String
    ' While BeforeColUpdate runs: the column being written, and the value a handler set back into it.
    Private m_UpdatingColumn As Integer = -1
    Private m_HasReplacedValue As Boolean
    Private m_ReplacedValue As Object

    ''' <summary>Raised for each cell of a column whose FetchStyle is set, before the cell is drawn.</summary>
    Public Event FetchCellStyle(ByVal sender As Object, ByVal e As FetchCellStyleEventArgs)
    ''' <summary>Raised for each row before it is drawn, when FetchRowStyles is set.</summary>
    Public Event FetchRowStyle(ByVal sender As Object, ByVal e As FetchRowStyleEventArgs)
    ''' <summary>Raised for the text of each cell that is shown or read as text.</summary>
    Public Event FormatText(ByVal sender As Object, ByVal e As FormatTextEventArgs)
    ''' <summary>Raised when the current row or column has changed.</summary>
    Public Event RowColChange(ByVal sender As Object, ByVal e As RowColChangeEventArgs)
    ''' <summary>Raised before a cell opens for editing; the handler may cancel it.</summary>
    Public Event BeforeColEdit(ByVal sender As Object, ByVal e As BeforeColEditEventArgs)
    ''' <summary>Raised before the edited text of a cell is written to the row.</summary>
    Public Event BeforeColUpdate(ByVal sender As Object, ByVal e As BeforeColUpdateEventArgs)
    ''' <summary>Raised each time the text of the cell being edited changes.</summary>
    Public Event Change As EventHandler

    Public Sub New()
        m_DataColumns = New C1DataColumnCollection(m_Columns)
        m_Splits = New SplitCollection(New Split(Me, m_Columns))
        m_Styles.Add("Normal", m_NormalStyle)
        m_Styles.Add("Heading", m_HeadingStyle)
        m_Styles.Add("RecordSelector", m_RecordSelectorStyle)
        m_Styles.Add("HighlightRow", m_HighlightRowStyle)
        m_Styles.Add("Selected", m_SelectedStyle)
        AddHandler m_NormalStyle.Changed, AddressOf Style_Changed
        AddHandler m_HeadingStyle.Changed, AddressOf Style_Changed
        AddHandler m_RecordSelectorStyle.Changed, AddressOf Style_Changed
        AddHandler m_HighlightRowStyle.Changed, AddressOf Style_Changed
        AddHandler m_SelectedStyle.Changed, AddressOf Style_Changed
        AddHandler m_RowDivider.Changed, AddressOf Style_Changed

        AutoGenerateColumns = False
        AllowUserToAddRows = False
        AllowUserToDeleteRows = False
        AllowUserToResizeRows = True
        EditMode = DataGridViewEditMode.EditOnKeystrokeOrF2
        StandardTab = True
        RowHeadersWidth = 16
        MyBase.MultiSelect = True
        EnableHeadersVisualStyles = False
        BackgroundColor = BackColor
        ApplySelectionMode()
        ApplyStyles()
    End Sub

#Region "Layout"

    ''' <summary>
    ''' The column layout, as the designer reads it from the form's resources (key "name.PropBag").
    ''' The form is this stand-in's own: one Column element per column, in column order, e.g.
    ''' &lt;Layout&gt;&lt;Column Caption="Qty" DataField="" Width="40" Visible="True" Locked="False"
    ''' AllowFocus="True" AllowSizing="True" FetchStyle="True" Align="Far" HeadingAlign="Center"/&gt;&lt;/Layout&gt;.
    ''' Every attribute may be left out (Align and HeadingAlign take General, Near, Center or Far). A
    ''' column with an empty DataField shows the field at its own position in the bound list. Nothing
    ''' or "" leaves the grid without columns until it is bound; it then takes one per field.
    ''' </summary>
    Public Property PropBag() As String
        Get
            Return m_PropBag
        End Get
        Set(ByVal value As String)
            m_PropBag = If(value, "")
            LoadLayout(m_PropBag)
        End Set
    End Property

    Private Sub LoadLayout(ByVal layout As String)
        ClearColumns()
        If layout.Trim() = "" Then Return
        For Each element As XElement In XElement.Parse(layout).Elements("Column")
            Dim column As C1DataColumn = AddColumn(If(ReadAttribute(element, "Caption"), ""), If(ReadAttribute(element, "DataField"), ""))
            Dim display As C1DisplayColumn = column.Display
            Dim text As String

            text = ReadAttribute(element, "Width")
            If text IsNot Nothing Then display.Width = Integer.Parse(text, CultureInfo.InvariantCulture)
            text = ReadAttribute(element, "Visible")
            If text IsNot Nothing Then display.Visible = Boolean.Parse(text)
            text = ReadAttribute(element, "Locked")
            If text IsNot Nothing Then display.Locked = Boolean.Parse(text)
            text = ReadAttribute(element, "AllowFocus")
            If text IsNot Nothing Then display.AllowFocus = Boolean.Parse(text)
            text = ReadAttribute(element, "AllowSizing")
            If text IsNot Nothing Then display.AllowSizing = Boolean.Parse(text)
            text = ReadAttribute(element, "FetchStyle")
            If text IsNot Nothing Then display.FetchStyle = Boolean.Parse(text)
            text = ReadAttribute(element, "Align")
            If text IsNot Nothing Then display.Style.HorizontalAlignment = CType([Enum].Parse(GetType(AlignHorzEnum), text, True), AlignHorzEnum)
            text = ReadAttribute(element, "HeadingAlign")
            If text IsNot Nothing Then display.HeadingStyle.HorizontalAlignment = CType([Enum].Parse(GetType(AlignHorzEnum), text, True), AlignHorzEnum)
        Next
        ApplyColumnState()
        If BindColumns(DataSource, DataMember) Then Rebind()
    End Sub

    Private Shared Function ReadAttribute(ByVal element As XElement, ByVal name As String) As String
        Dim attribute As XAttribute = element.Attribute(name)
        If attribute Is Nothing Then Return Nothing
        Return attribute.Value
    End Function

    Private Function AddColumn(ByVal caption As String, ByVal dataField As String) As C1DataColumn
        Dim column As New C1DataColumn(Me, caption, dataField)
        m_Columns.Add(column)
        MyBase.Columns.Add(column.GridColumn)
        Return column
    End Function

    Private Sub ClearColumns()
        m_Columns.Clear()
        MyBase.Columns.Clear()
    End Sub

    ''' <summary>
    ''' Binds each column to its field of a list: the one its DataField names, or else the one at its
    ''' position. A grid without columns takes one per field. True when a column took another field.
    ''' </summary>
    Private Function BindColumns(ByVal source As Object, ByVal member As String) As Boolean
        If source Is Nothing Then Return False
        Dim fields As PropertyDescriptorCollection = ListBindingHelper.GetListItemProperties(ListBindingHelper.GetList(source, member))
        Dim changed As Boolean = False

        If m_Columns.Count = 0 Then
            For Each field As PropertyDescriptor In fields
                AddColumn(field.Name, field.Name)
            Next
            ApplyColumnState()
        End If
        For i As Integer = 0 To m_Columns.Count - 1
            Dim name As String = m_Columns(i).DataField
            If name = "" AndAlso i < fields.Count Then name = fields(i).Name
            If m_Columns(i).GridColumn.DataPropertyName <> name Then
                m_Columns(i).GridColumn.DataPropertyName = name
                changed = True
            End If
        Next
        Return changed
    End Function

    ''' <summary>Binds the grid again to its list, so that the columns show the fields they now name.</summary>
    Private Sub Rebind()
        Dim source As Object = DataSource
        m_Rebinding = True
        Try
            MyBase.DataSource = Nothing
            MyBase.DataSource = source
        Finally
            m_Rebinding = False
        End Try
    End Sub

    ''' <summary>Called when a column's DataField changes: a bound grid shows the new field.</summary>
    Friend Sub DataFieldChanged()
        If BindColumns(DataSource, DataMember) Then Rebind()
    End Sub

    ''' <summary>Applies AllowUpdate, Locked and ExtendRightColumn to the columns.</summary>
    Friend Sub ApplyColumnState()
        For Each column As C1DataColumn In m_Columns
            column.GridColumn.ReadOnly = Not m_AllowUpdate OrElse column.Display.Locked
            column.GridColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
        Next
        ExtendLastColumn()
    End Sub

    ' With ExtendRightColumn, the last visible column is widened to the right edge by hand (the
    ' Fill mode of the grid widens the wrong column under Mono); it keeps its own width to go back to.
    Private m_Extended As C1DataColumn
    Private m_ExtendedWidth As Integer

    Private Sub ExtendLastColumn()
        Dim last As C1DataColumn = If(m_ExtendRightColumn, m_Columns.LastOrDefault(Function(c) c.GridColumn.Visible), Nothing)
        If m_Extended IsNot Nothing AndAlso m_Extended IsNot last Then m_Extended.GridColumn.Width = m_ExtendedWidth
        If last Is Nothing Then m_Extended = Nothing : Return
        If m_Extended IsNot last Then m_Extended = last : m_ExtendedWidth = last.GridColumn.Width
        Dim others As Integer = RowHeadersWidth + 2
        For Each column As C1DataColumn In m_Columns
            If column IsNot last AndAlso column.GridColumn.Visible Then others += column.GridColumn.Width
        Next
        last.GridColumn.Width = Math.Max(m_ExtendedWidth, ClientSize.Width - others)
    End Sub

    Protected Overrides Sub OnColumnStateChanged(ByVal e As DataGridViewColumnStateChangedEventArgs)
        MyBase.OnColumnStateChanged(e)
        If e.StateChanged = DataGridViewElementStates.Visible Then ExtendLastColumn()
    End Sub

    Protected Overrides Sub OnSizeChanged(ByVal e As EventArgs)
        MyBase.OnSizeChanged(e)
        ExtendLastColumn()
    End Sub

    Private Sub ApplySelectionMode()
        If m_MarqueeStyle = MarqueeEnum.HighlightRow Then
            SelectionMode = DataGridViewSelectionMode.FullRowSelect
        ElseIf m_AllowRowSelect Then
            SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
        Else
            SelectionMode = DataGridViewSelectionMode.CellSelect
        End If
    End Sub

    Private Sub ApplyStyles()
        DefaultCellStyle.BackColor = ColorOr(m_NormalStyle.BackColor, SystemColors.Window)
        DefaultCellStyle.ForeColor = ColorOr(m_NormalStyle.ForeColor, SystemColors.WindowText)
        DefaultCellStyle.Font = If(m_NormalStyle.Font, Font)
        ColumnHeadersDefaultCellStyle.BackColor = ColorOr(m_HeadingStyle.BackColor, SystemColors.Control)
        ColumnHeadersDefaultCellStyle.ForeColor = ColorOr(m_HeadingStyle.ForeColor, SystemColors.ControlText)
        ColumnHeadersDefaultCellStyle.Font = If(m_HeadingStyle.Font, Font)
        ColumnHeadersDefaultCellStyle.Alignment = CellAlignment(m_HeadingStyle.HorizontalAlignment, False, False)
        RowHeadersDefaultCellStyle.BackColor = ColorOr(m_RecordSelectorStyle.BackColor, SystemColors.Control)
        RowHeadersDefaultCellStyle.ForeColor = ColorOr(m_RecordSelectorStyle.ForeColor, SystemColors.ControlText)
        GridColor = m_RowDivider.Color
        Select Case m_RowDivider.Style
            Case LineStyleEnum.None
                CellBorderStyle = DataGridViewCellBorderStyle.SingleVertical
            Case LineStyleEnum.Inset
                CellBorderStyle = DataGridViewCellBorderStyle.Sunken
            Case Else
                CellBorderStyle = DataGridViewCellBorderStyle.Single
        End Select
        Invalidate()
    End Sub

    Private Sub Style_Changed(ByVal sender As Object, ByVal e As EventArgs)
        ApplyStyles()
    End Sub

    Private Shared Function ColorOr(ByVal color As Color, ByVal inherited As Color) As Color
        If color.IsEmpty Then Return inherited
        Return color
    End Function

    ''' <summary>The placement of a cell's text: General puts numbers and dates to the right.</summary>
    Friend Shared Function CellAlignment(ByVal horizontal As AlignHorzEnum, ByVal top As Boolean, ByVal number As Boolean) As DataGridViewContentAlignment
        If horizontal = AlignHorzEnum.General Then horizontal = If(number, AlignHorzEnum.Far, AlignHorzEnum.Near)
        Select Case horizontal
            Case AlignHorzEnum.Center
                Return If(top, DataGridViewContentAlignment.TopCenter, DataGridViewContentAlignment.MiddleCenter)
            Case AlignHorzEnum.Far
                Return If(top, DataGridViewContentAlignment.TopRight, DataGridViewContentAlignment.MiddleRight)
            Case Else
                Return If(top, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.MiddleLeft)
        End Select
    End Function

#End Region

#Region "Properties"

    ''' <summary>The grid's columns.</summary>
    Public Shadows ReadOnly Property Columns() As C1DataColumnCollection
        Get
            Return m_DataColumns
        End Get
    End Property

    ''' <summary>The grid's splits; it has one.</summary>
    Public ReadOnly Property Splits() As SplitCollection
        Get
            Return m_Splits
        End Get
    End Property

    ''' <summary>The named styles: Normal, Heading, RecordSelector, HighlightRow and Selected.</summary>
    Public ReadOnly Property Styles() As StyleCollection
        Get
            Return m_Styles
        End Get
    End Property

    ''' <summary>The style of the cells (the Normal style).</summary>
    Public ReadOnly Property Style() As Style
        Get
            Return m_NormalStyle
        End Get
    End Property

    ''' <summary>The style of the column headings (the Heading style).</summary>
    Public ReadOnly Property HeadingStyle() As Style
        Get
            Return m_HeadingStyle
        End Get
    End Property

    ''' <summary>The style of the record selectors at the left of the rows.</summary>
    Public ReadOnly Property RecordSelectorStyle() As Style
        Get
            Return m_RecordSelectorStyle
        End Get
    End Property

    ''' <summary>The line between two rows.</summary>
    Public ReadOnly Property RowDivider() As GridLine
        Get
            Return m_RowDivider
        End Get
    End Property

    ''' <summary>The pictures the designer stores with the grid; the stand-in draws none of them.</summary>
    Public ReadOnly Property Images() As List(Of Image)
        Get
            Return m_Images
        End Get
    End Property

    Public ReadOnly Property PrintInfo() As PrintInfo
        Get
            Return m_PrintInfo
        End Get
    End Property

    Public ReadOnly Property PreviewInfo() As PreviewInfo
        Get
            Return m_PreviewInfo
        End Get
    End Property

    ''' <summary>Whether the user may drag columns to another place.</summary>
    Public Property AllowColMove() As Boolean
        Get
            Return AllowUserToOrderColumns
        End Get
        Set(ByVal value As Boolean)
            AllowUserToOrderColumns = value
        End Set
    End Property

    ''' <summary>Whether a click on a heading may select the column; kept, the stand-in never selects columns.</summary>
    Public Property AllowColSelect() As Boolean
        Get
            Return m_AllowColSelect
        End Get
        Set(ByVal value As Boolean)
            m_AllowColSelect = value
        End Set
    End Property

    ''' <summary>Whether a filter bar may filter the rows; kept, the stand-in shows no filter bar.</summary>
    Public Property AllowFilter() As Boolean
        Get
            Return m_AllowFilter
        End Get
        Set(ByVal value As Boolean)
            m_AllowFilter = value
        End Set
    End Property

    ''' <summary>Whether a click on a record selector selects the whole row.</summary>
    Public Property AllowRowSelect() As Boolean
        Get
            Return m_AllowRowSelect
        End Get
        Set(ByVal value As Boolean)
            m_AllowRowSelect = value
            ApplySelectionMode()
        End Set
    End Property

    Public Property AllowRowSizing() As RowSizingEnum
        Get
            Return If(AllowUserToResizeRows, RowSizingEnum.AllRows, RowSizingEnum.None)
        End Get
        Set(ByVal value As RowSizingEnum)
            AllowUserToResizeRows = (value <> RowSizingEnum.None)
        End Set
    End Property

    ''' <summary>
    ''' Whether the rows may be sorted; kept. The stand-in never reorders the rows, since the forms
    ''' read a row's bookmark as its index in their bound array.
    ''' </summary>
    Public Property AllowSort() As Boolean
        Get
            Return m_AllowSort
        End Get
        Set(ByVal value As Boolean)
            m_AllowSort = value
        End Set
    End Property

    ''' <summary>Whether the user may edit the cells of the columns that are not Locked.</summary>
    Public Property AllowUpdate() As Boolean
        Get
            Return m_AllowUpdate
        End Get
        Set(ByVal value As Boolean)
            m_AllowUpdate = value
            ApplyColumnState()
        End Set
    End Property

    ''' <summary>The height of the grid's caption bar; kept, the stand-in shows no caption bar.</summary>
    Public Property CaptionHeight() As Integer
        Get
            Return m_CaptionHeight
        End Get
        Set(ByVal value As Integer)
            m_CaptionHeight = value
        End Set
    End Property

    ''' <summary>Whether the column headings are shown.</summary>
    Public Property ColumnHeaders() As Boolean
        Get
            Return ColumnHeadersVisible
        End Get
        Set(ByVal value As Boolean)
            ColumnHeadersVisible = value
        End Set
    End Property

    ''' <summary>Whether the last visible column widens to the right edge of the grid.</summary>
    Public Property ExtendRightColumn() As Boolean
        Get
            Return m_ExtendRightColumn
        End Get
        Set(ByVal value As Boolean)
            m_ExtendRightColumn = value
            ApplyColumnState()
        End Set
    End Property

    ''' <summary>Whether FetchRowStyle is raised for each row drawn (the one split's FetchRowStyles).</summary>
    Public Property FetchRowStyles() As Boolean
        Get
            Return m_Splits(0).FetchRowStyles
        End Get
        Set(ByVal value As Boolean)
            m_Splits(0).FetchRowStyles = value
        End Set
    End Property

    ''' <summary>The text of the grouping area; kept, the stand-in does not group rows.</summary>
    Public Property GroupByCaption() As String
        Get
            Return m_GroupByCaption
        End Get
        Set(ByVal value As String)
            m_GroupByCaption = value
        End Set
    End Property

    ''' <summary>How the current row or cell is shown; HighlightRow selects whole rows.</summary>
    Public Property MarqueeStyle() As MarqueeEnum
        Get
            Return m_MarqueeStyle
        End Get
        Set(ByVal value As MarqueeEnum)
            m_MarqueeStyle = value
            ApplySelectionMode()
            Invalidate()
        End Set
    End Property

    ''' <summary>Whether several rows may be selected at once.</summary>
    Public Shadows Property MultiSelect() As MultiSelectEnum
        Get
            Return m_MultiSelect
        End Get
        Set(ByVal value As MultiSelectEnum)
            m_MultiSelect = value
            MyBase.MultiSelect = (value <> MultiSelectEnum.None)
        End Set
    End Property

    ''' <summary>Whether the record selectors are shown at the left of the rows.</summary>
    Public Property RecordSelectors() As Boolean
        Get
            Return RowHeadersVisible
        End Get
        Set(ByVal value As Boolean)
            RowHeadersVisible = value
        End Set
    End Property

    Public Property RecordSelectorWidth() As Integer
        Get
            Return RowHeadersWidth
        End Get
        Set(ByVal value As Integer)
            RowHeadersWidth = Math.Max(value, 4)
        End Set
    End Property

    ''' <summary>The height of every row in pixels.</summary>
    Public Property RowHeight() As Integer
        Get
            Return RowTemplate.Height
        End Get
        Set(ByVal value As Integer)
            RowTemplate.Height = value
            For Each row As DataGridViewRow In MyBase.Rows
                row.Height = value
            Next
        End Set
    End Property

    ''' <summary>Whether Tab moves between the cells or on to the next control.</summary>
    Public Property TabAction() As TabActionEnum
        Get
            Return If(StandardTab, TabActionEnum.ControlNavigation, TabActionEnum.ColumnNavigation)
        End Get
        Set(ByVal value As TabActionEnum)
            StandardTab = (value = TabActionEnum.ControlNavigation)
        End Set
    End Property

    ''' <summary>Styles without a font of their own take the grid's.</summary>
    Protected Overrides Sub OnFontChanged(ByVal e As EventArgs)
        MyBase.OnFontChanged(e)
        ApplyStyles()
    End Sub

    Protected Overrides Sub OnBackColorChanged(ByVal e As EventArgs)
        MyBase.OnBackColorChanged(e)
        BackgroundColor = BackColor
    End Sub

#End Region

#Region "Binding"

    ''' <summary>
    ''' Binds the grid to a list: a DataTable, a DataView, a DataSet with dataMember naming the table,
    ''' or any list. With holdFields the columns stay as they are and take their fields by DataField or
    ''' position; without it they are rebuilt, one per field of the list.
    ''' </summary>
    Public Sub SetDataBinding(ByVal dataSource As Object, ByVal dataMember As String, Optional ByVal holdFields As Boolean = False)
        MyBase.DataSource = Nothing
        If Not holdFields Then ClearColumns()
        MyBase.DataMember = If(dataMember, "")
        BindColumns(dataSource, MyBase.DataMember)
        MyBase.DataSource = dataSource
    End Sub

    ''' <summary>
    ''' A list bound through DataSource is shown through the columns of the layout; the grid binds
    ''' again when a column has to take another field.
    ''' </summary>
    Protected Overrides Sub OnDataSourceChanged(ByVal e As EventArgs)
        If Not m_Rebinding AndAlso BindColumns(DataSource, DataMember) Then
            Rebind()
        Else
            MyBase.OnDataSourceChanged(e)
        End If
        FollowPosition()
    End Sub

    ' The currency manager of the bound list, whose position the current row follows.
    Private m_Manager As CurrencyManager

    ''' <summary>
    ''' The current row follows the position of the bound list: a grid without one takes the row of
    ''' that position once the list has rows. Mono's grid does so only when it is bound to a list that
    ''' already has rows; here the row is made current once the list has told the grid of its rows.
    ''' </summary>
    Private Sub FollowPosition()
        Dim manager As CurrencyManager = BoundManager()
        If manager Is m_Manager Then Return
        If m_Manager IsNot Nothing Then RemoveHandler m_Manager.PositionChanged, AddressOf Manager_PositionChanged
        m_Manager = manager
        If m_Manager IsNot Nothing Then AddHandler m_Manager.PositionChanged, AddressOf Manager_PositionChanged
    End Sub

    Private Sub Manager_PositionChanged(ByVal sender As Object, ByVal e As EventArgs)
        If CurrentCell Is Nothing AndAlso IsHandleCreated AndAlso Not m_Rebinding Then
            BeginInvoke(New MethodInvoker(Sub()
                                              If CurrentCell Is Nothing AndAlso m_Manager IsNot Nothing Then MoveTo(m_Manager.Position, -1)
                                          End Sub))
        End If
    End Sub

    Protected Overrides Sub OnDataMemberChanged(ByVal e As EventArgs)
        If Not m_Rebinding AndAlso BindColumns(DataSource, DataMember) Then Rebind()
        MyBase.OnDataMemberChanged(e)
    End Sub

    ''' <summary>The currency manager of the bound list; Nothing when the grid is not bound.</summary>
    Private Function BoundManager() As CurrencyManager
        If DataSource Is Nothing OrElse BindingContext Is Nothing Then Return Nothing
        Return TryCast(BindingContext(DataSource, DataMember), CurrencyManager)
    End Function

    ''' <summary>Writes the text being edited, and the rest of the current row, to the bound list.</summary>
    Public Sub UpdateData()
        If IsCurrentCellInEditMode Then EndEdit()
        Dim manager As CurrencyManager = BoundManager()
        If manager IsNot Nothing AndAlso manager.Position >= 0 Then manager.EndCurrentEdit()
    End Sub

    ''' <summary>Writes the current row, with the text being edited, to the bound list.</summary>
    Public Shadows Sub Update()
        UpdateData()
    End Sub

    ''' <summary>
    ''' Reads the bound list again and redraws the grid, keeping the current row and column. A list
    ''' that tells of its changes (a DataTable) is shown as it is; another one is read again in full.
    ''' </summary>
    Public Overrides Sub Refresh()
        If m_Refreshing Then Return
        m_Refreshing = True
        Try
            Dim manager As CurrencyManager = BoundManager()
            If manager IsNot Nothing AndAlso Not IsCurrentCellInEditMode Then
                Dim list As IBindingList = TryCast(manager.List, IBindingList)
                If list Is Nothing OrElse Not list.SupportsChangeNotification Then
                    Dim row As Integer = Bookmark
                    Dim column As Integer = Col
                    manager.Refresh()
                    MoveTo(row, column)
                End If
            End If
            Invalidate()
            MyBase.Refresh()
        Finally
            m_Refreshing = False
        End Try
    End Sub

#End Region

#Region "Position"

    ''' <summary>
    ''' The bookmark of the current row: its index in the bound list, -1 when there is none. Setting a
    ''' bookmark that no row has leaves the current row as it is.
    ''' </summary>
    Public Property Bookmark() As Integer
        Get
            If CurrentCell Is Nothing Then Return -1
            Return CurrentCell.RowIndex
        End Get
        Set(ByVal value As Integer)
            MoveTo(value, Col)
        End Set
    End Property

    ''' <summary>The index of the current row, -1 when there is none; setting one that does not exist changes nothing.</summary>
    Public Property Row() As Integer
        Get
            Return Bookmark
        End Get
        Set(ByVal value As Integer)
            MoveTo(value, Col)
        End Set
    End Property

    ''' <summary>The index of the current column, -1 when there is none.</summary>
    Public ReadOnly Property Col() As Integer
        Get
            If CurrentCell Is Nothing Then Return -1
            Return CurrentCell.ColumnIndex
        End Get
    End Property

    ''' <summary>The number of rows that the grid shows, the last one possibly in part.</summary>
    Public ReadOnly Property VisibleRows() As Integer
        Get
            Dim count As Integer = MyBase.Rows.Count
            If count = 0 Then Return 0
            Dim height As Integer = ClientSize.Height
            If ColumnHeadersVisible Then height -= ColumnHeadersHeight
            If HorizontalScrollBar.Visible Then height -= HorizontalScrollBar.Height
            If height <= 0 Then Return 0
            Dim fit As Integer = CInt(Math.Ceiling(height / CDbl(RowTemplate.Height)))
            Return Math.Min(fit, count - Math.Max(FirstDisplayedScrollingRowIndex, 0))
        End Get
    End Property

    ''' <summary>The bookmark of the row at that index; -1 when there is no such row.</summary>
    Public Function RowBookmark(ByVal row As Integer) As Integer
        If row < 0 OrElse row >= MyBase.Rows.Count Then Return -1
        Return row
    End Function

    Public Sub MoveFirst()
        MoveTo(0, Col)
    End Sub

    Public Sub MoveLast()
        MoveTo(MyBase.Rows.Count - 1, Col)
    End Sub

    ''' <summary>Moves the current row by offset rows; nothing happens when no row is there.</summary>
    Public Sub MoveRelative(ByVal offset As Integer)
        If Bookmark >= 0 Then MoveTo(Bookmark + offset, Col)
    End Sub

    ''' <summary>Scrolls the shown rows and columns by that many, without moving the current cell.</summary>
    Public Sub ScrollGrid(ByVal columns As Integer, ByVal rows As Integer)
        If rows <> 0 AndAlso MyBase.Rows.Count > 0 AndAlso FirstDisplayedScrollingRowIndex >= 0 Then
            FirstDisplayedScrollingRowIndex = Math.Max(0, Math.Min(MyBase.Rows.Count - 1, FirstDisplayedScrollingRowIndex + rows))
        End If
        If columns <> 0 AndAlso FirstDisplayedScrollingColumnIndex >= 0 Then
            Dim shown As New List(Of Integer)
            For Each column As C1DataColumn In m_Columns
                If column.GridColumn.Visible AndAlso Not column.GridColumn.Frozen Then shown.Add(column.Index)
            Next
            Dim at As Integer = shown.IndexOf(FirstDisplayedScrollingColumnIndex)
            If at >= 0 Then FirstDisplayedScrollingColumnIndex = shown(Math.Max(0, Math.Min(shown.Count - 1, at + columns)))
        End If
    End Sub

    ''' <summary>Makes the cell of that row current, in that column or else in the first one that may take focus.</summary>
    Private Sub MoveTo(ByVal row As Integer, ByVal column As Integer)
        If row < 0 OrElse row >= MyBase.Rows.Count Then Return
        If column < 0 OrElse column >= m_Columns.Count OrElse Not ColumnTakesFocus(column) Then column = FocusableColumn(0, 1)
        If column < 0 Then Return
        CurrentCell = MyBase.Rows(row).Cells(column)
    End Sub

    Private Function ColumnTakesFocus(ByVal column As Integer) As Boolean
        Return m_Columns(column).GridColumn.Visible AndAlso m_Columns(column).Display.AllowFocus
    End Function

    ''' <summary>The first column from start on, in that direction and then back, that may take focus; -1 when none.</summary>
    Private Function FocusableColumn(ByVal start As Integer, ByVal direction As Integer) As Integer
        Dim i As Integer = start
        While i >= 0 AndAlso i < m_Columns.Count
            If ColumnTakesFocus(i) Then Return i
            i += direction
        End While
        i = start - direction
        While i >= 0 AndAlso i < m_Columns.Count
            If ColumnTakesFocus(i) Then Return i
            i -= direction
        End While
        Return -1
    End Function

    ''' <summary>Passes by the columns whose AllowFocus is off when a click or a key moves the current cell.</summary>
    Protected Overrides Function SetCurrentCellAddressCore(ByVal columnIndex As Integer, ByVal rowIndex As Integer, ByVal setAnchorCellAddress As Boolean, ByVal validateCurrentCell As Boolean, ByVal throughMouseClick As Boolean) As Boolean
        If columnIndex >= 0 AndAlso columnIndex < m_Columns.Count AndAlso Not ColumnTakesFocus(columnIndex) Then
            Dim target As Integer = FocusableColumn(columnIndex, If(Col > columnIndex, -1, 1))
            If target >= 0 Then columnIndex = target
        End If
        Return MyBase.SetCurrentCellAddressCore(columnIndex, rowIndex, setAnchorCellAddress, validateCurrentCell, throughMouseClick)
    End Function

    Protected Overrides Sub OnCurrentCellChanged(ByVal e As EventArgs)
        MyBase.OnCurrentCellChanged(e)
        RaiseEvent RowColChange(Me, New RowColChangeEventArgs())
    End Sub

#End Region

#Region "Cells"

    ''' <summary>The value of a cell; the row is its bookmark.</summary>
    Friend Function GetCellValue(ByVal bookmark As Integer, ByVal column As Integer) As Object
        If bookmark < 0 OrElse bookmark >= MyBase.Rows.Count Then Throw New ArgumentOutOfRangeException("bookmark", bookmark, "No row has this bookmark.")
        Return MyBase.Rows(bookmark).Cells(column).Value
    End Function

    ''' <summary>The value (or the shown text) of a column in the current row, or the text being edited in it.</summary>
    Friend Function GetCurrentValue(ByVal column As C1DataColumn, ByVal asText As Boolean) As Object
        Dim row As Integer = Bookmark
        If row < 0 Then Return ""
        If IsEditing(column) Then Return m_EditingControl.Text
        If asText Then Return FormatCell(column.Index, GetCellValue(row, column.Index))
        Return GetCellValue(row, column.Index)
    End Function

    ''' <summary>Writes a value to a column of the current row, or puts its text in the cell being edited.</summary>
    Friend Sub SetCurrentValue(ByVal column As C1DataColumn, ByVal value As Object)
        Dim row As Integer = Bookmark
        If row < 0 Then Return
        If IsEditing(column) Then
            m_EditingControl.Text = ValueText(value)
            If m_UpdatingColumn = column.Index Then
                m_ReplacedValue = value
                m_HasReplacedValue = True
            End If
        Else
            Dim cell As DataGridViewCell = MyBase.Rows(row).Cells(column.Index)
            cell.Value = StoredValue(value, cell.ValueType)
        End If
    End Sub

    Private Function IsEditing(ByVal column As C1DataColumn) As Boolean
        Return IsCurrentCellInEditMode AndAlso m_EditingControl IsNot Nothing AndAlso CurrentCell IsNot Nothing AndAlso CurrentCell.ColumnIndex = column.Index
    End Function

    ''' <summary>The text a column shows for a value: the value as text, as the FormatText handlers leave it.</summary>
    Friend Function FormatCell(ByVal column As Integer, ByVal value As Object) As String
        Dim args As New FormatTextEventArgs(column, ValueText(value))
        RaiseEvent FormatText(Me, args)
        Return If(args.Value, "")
    End Function

    Private Shared Function ValueText(ByVal value As Object) As String
        If value Is Nothing OrElse TypeOf value Is DBNull Then Return ""
        Return Convert.ToString(value, CultureInfo.CurrentCulture)
    End Function

    ''' <summary>The value to store in a cell: an empty text in a cell that holds no text stores a null.</summary>
    Private Shared Function StoredValue(ByVal value As Object, ByVal valueType As Type) As Object
        If value Is Nothing Then Return DBNull.Value
        If TypeOf value Is String AndAlso CStr(value) = "" AndAlso valueType IsNot Nothing AndAlso valueType IsNot GetType(String) AndAlso valueType IsNot GetType(Object) Then Return DBNull.Value
        Return value
    End Function

    Private Shared Function IsNumber(ByVal value As Object) As Boolean
        If value Is Nothing Then Return False
        Select Case Type.GetTypeCode(value.GetType())
            Case TypeCode.Byte, TypeCode.SByte, TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32, TypeCode.UInt32, TypeCode.Int64, TypeCode.UInt64, TypeCode.Single, TypeCode.Double, TypeCode.Decimal, TypeCode.DateTime
                Return True
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Gives each cell its text (FormatText) and its style: the grid's Normal style under the column's
    ''' style, then FetchRowStyle and FetchCellStyle, and the HighlightRow or Selected style when the
    ''' row is current or selected.
    ''' </summary>
    Protected Overrides Sub OnCellFormatting(ByVal e As DataGridViewCellFormattingEventArgs)
        MyBase.OnCellFormatting(e)
        If e.RowIndex < 0 OrElse e.ColumnIndex < 0 OrElse e.ColumnIndex >= m_Columns.Count Then Return
        Dim column As C1DataColumn = m_Columns(e.ColumnIndex)
        Dim number As Boolean = IsNumber(e.Value)
        Dim text As String = FormatCell(e.ColumnIndex, e.Value)
        e.Value = text
        e.FormattingApplied = True

        Dim columnStyle As Style = column.Display.Style
        Dim cellStyle As New Style(ColorOr(columnStyle.BackColor, e.CellStyle.BackColor), ColorOr(columnStyle.ForeColor, e.CellStyle.ForeColor), If(columnStyle.Font, If(e.CellStyle.Font, Font)), If(columnStyle.HorizontalAlignment <> AlignHorzEnum.General, columnStyle.HorizontalAlignment, m_NormalStyle.HorizontalAlignment))
        If m_Splits(0).FetchRowStyles Then RaiseEvent FetchRowStyle(Me, New FetchRowStyleEventArgs(e.RowIndex, cellStyle))
        If column.Display.FetchStyle Then RaiseEvent FetchCellStyle(Me, New FetchCellStyleEventArgs(e.RowIndex, e.ColumnIndex, cellStyle))

        Dim cellFont As Font = If(cellStyle.Font, Font)
        e.CellStyle.BackColor = cellStyle.BackColor
        e.CellStyle.ForeColor = cellStyle.ForeColor
        e.CellStyle.Font = cellFont
        ' Rows high enough for two lines show their text from the top, so that a text starting with a
        ' line break stands on the second line.
        Dim top As Boolean = RowTemplate.Height >= 2 * cellFont.Height
        e.CellStyle.Alignment = CellAlignment(cellStyle.HorizontalAlignment, top, number)
        e.CellStyle.WrapMode = If(text.Contains(vbLf), DataGridViewTriState.True, DataGridViewTriState.False)

        If Bookmark <> e.RowIndex Then
            e.CellStyle.SelectionBackColor = ColorOr(m_SelectedStyle.BackColor, SystemColors.Highlight)
            e.CellStyle.SelectionForeColor = ColorOr(m_SelectedStyle.ForeColor, SystemColors.HighlightText)
        ElseIf m_MarqueeStyle = MarqueeEnum.HighlightRow Then
            e.CellStyle.SelectionBackColor = ColorOr(m_HighlightRowStyle.BackColor, SystemColors.Highlight)
            e.CellStyle.SelectionForeColor = ColorOr(m_HighlightRowStyle.ForeColor, SystemColors.HighlightText)
        Else
            e.CellStyle.SelectionBackColor = cellStyle.BackColor
            e.CellStyle.SelectionForeColor = cellStyle.ForeColor
        End If
    End Sub

    ''' <summary>
    ''' Draws the text of a cell itself, clipped to the cell: a line taller than the cell (a 15 pixel
    ''' row in a 10 point font) is shown from its top rather than left out.
    ''' </summary>
    Protected Overrides Sub OnCellPainting(ByVal e As DataGridViewCellPaintingEventArgs)
        MyBase.OnCellPainting(e)
        If e.Handled OrElse e.RowIndex < 0 OrElse e.ColumnIndex < 0 OrElse e.ColumnIndex >= m_Columns.Count Then Return
        e.Paint(e.ClipBounds, DataGridViewPaintParts.All And Not DataGridViewPaintParts.ContentForeground)

        Dim text As String = TryCast(e.FormattedValue, String)
        If Not String.IsNullOrEmpty(text) Then
            Dim area As Rectangle = e.CellBounds
            area.Inflate(-2, -1)
            area.Width -= 1
            Dim selected As Boolean = (e.State And DataGridViewElementStates.Selected) <> 0
            Dim color As Color = If(selected, e.CellStyle.SelectionForeColor, e.CellStyle.ForeColor)
            Dim font As Font = If(e.CellStyle.Font, Me.Font)
            Dim alignment As DataGridViewContentAlignment = e.CellStyle.Alignment
            Dim lines As Integer = text.Split(ControlChars.Lf).Length

            Using format As New StringFormat()
                Select Case alignment
                    Case DataGridViewContentAlignment.TopCenter, DataGridViewContentAlignment.MiddleCenter, DataGridViewContentAlignment.BottomCenter
                        format.Alignment = StringAlignment.Center
                    Case DataGridViewContentAlignment.TopRight, DataGridViewContentAlignment.MiddleRight, DataGridViewContentAlignment.BottomRight
                        format.Alignment = StringAlignment.Far
                    Case Else
                        format.Alignment = StringAlignment.Near
                End Select
                Select Case alignment
                    Case DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopCenter, DataGridViewContentAlignment.TopRight
                        format.LineAlignment = StringAlignment.Near
                    Case Else
                        format.LineAlignment = If(lines * font.Height > area.Height, StringAlignment.Near, StringAlignment.Center)
                End Select
                If e.CellStyle.WrapMode <> DataGridViewTriState.True Then format.FormatFlags = StringFormatFlags.NoWrap
                format.Trimming = StringTrimming.Character

                Dim state As Drawing2D.GraphicsState = e.Graphics.Save()
                e.Graphics.SetClip(Rectangle.Intersect(area, e.ClipBounds))
                Using brush As New SolidBrush(color)
                    e.Graphics.DrawString(text, font, brush, New RectangleF(area.X, area.Y, area.Width, Math.Max(area.Height, lines * font.Height)), format)
                End Using
                e.Graphics.Restore(state)
            End Using
        End If
        e.Handled = True
    End Sub

#End Region

#Region "Editing"

    Protected Overrides Sub OnCellBeginEdit(ByVal e As DataGridViewCellCancelEventArgs)
        If e.ColumnIndex >= 0 AndAlso e.ColumnIndex < m_Columns.Count Then
            Dim args As New BeforeColEditEventArgs(e.ColumnIndex)
            RaiseEvent BeforeColEdit(Me, args)
            If args.Cancel Then e.Cancel = True
        End If
        MyBase.OnCellBeginEdit(e)
    End Sub

    ''' <summary>The cell opens on its value as text, not on its FormatText text; Change and KeyPress follow the editor.</summary>
    Protected Overrides Sub OnEditingControlShowing(ByVal e As DataGridViewEditingControlShowingEventArgs)
        MyBase.OnEditingControlShowing(e)
        If m_EditingControl IsNot e.Control Then
            If m_EditingControl IsNot Nothing Then
                RemoveHandler m_EditingControl.TextChanged, AddressOf EditingControl_TextChanged
                RemoveHandler m_EditingControl.KeyPress, AddressOf EditingControl_KeyPress
            End If
            m_EditingControl = e.Control
            AddHandler m_EditingControl.TextChanged, AddressOf EditingControl_TextChanged
            AddHandler m_EditingControl.KeyPress, AddressOf EditingControl_KeyPress
        End If
        m_EditText = Nothing
        If CurrentCell IsNot Nothing Then m_EditingControl.Text = ValueText(CurrentCell.Value)
        m_EditText = m_EditingControl.Text
    End Sub

    Private Sub EditingControl_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        If m_EditText Is Nothing OrElse Not IsCurrentCellInEditMode OrElse m_EditingControl.Text = m_EditText Then Return
        m_EditText = m_EditingControl.Text
        RaiseEvent Change(Me, EventArgs.Empty)
    End Sub

    ''' <summary>Keys typed in a cell reach the grid's KeyPress handlers, which may refuse them.</summary>
    Private Sub EditingControl_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        OnKeyPress(e)
    End Sub

    Protected Overrides Sub OnCellValidating(ByVal e As DataGridViewCellValidatingEventArgs)
        If IsCurrentCellInEditMode AndAlso e.RowIndex >= 0 AndAlso e.ColumnIndex >= 0 AndAlso e.ColumnIndex < m_Columns.Count _
            AndAlso m_EditingControl IsNot Nothing AndAlso m_EditingControl.Text <> ValueText(MyBase.Rows(e.RowIndex).Cells(e.ColumnIndex).Value) Then
            m_UpdatingColumn = e.ColumnIndex
            Try
                RaiseEvent BeforeColUpdate(Me, New BeforeColUpdateEventArgs(e.ColumnIndex, MyBase.Rows(e.RowIndex).Cells(e.ColumnIndex).Value))
            Finally
                m_UpdatingColumn = -1
            End Try
        End If
        MyBase.OnCellValidating(e)
    End Sub

    ''' <summary>A text that the field's type can't hold is refused: the cell gets its value back.</summary>
    Protected Overrides Sub OnDataError(ByVal displayErrorDialogIfNoHandler As Boolean, ByVal e As DataGridViewDataErrorEventArgs)
        MyBase.OnDataError(False, e)
        e.ThrowException = False
        If IsCurrentCellInEditMode Then
            Dim hadFocus As Boolean = ContainsFocus
            CancelEdit()
            If hadFocus Then Focus()
        End If
    End Sub

    ''' <summary>A value that a BeforeColUpdate handler set back into the edited cell is the one the row keeps.</summary>
    Protected Overrides Sub OnCellEndEdit(ByVal e As DataGridViewCellEventArgs)
        m_EditText = Nothing
        MyBase.OnCellEndEdit(e)
        If m_HasReplacedValue Then
            m_HasReplacedValue = False
            Dim cell As DataGridViewCell = MyBase.Rows(e.RowIndex).Cells(e.ColumnIndex)
            cell.Value = StoredValue(m_ReplacedValue, cell.ValueType)
            m_ReplacedValue = Nothing
        End If
    End Sub

#End Region

End Class
