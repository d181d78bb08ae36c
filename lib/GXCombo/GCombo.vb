Imports GBasic

''' <summary>
''' A code combo whose rows come from a database: SQL run on the database that DSN names. The
''' column BoundColumn gives each row's code, ListField its text. BoundText is the code of the row
''' in the field, "" when the code names no row; setting it puts the code in the field. The
''' connection stays open, for the next query, until GConnectClose.
''' </summary>
Public Class GCombo
    Inherits GCodeCombo

    Private m_DSN As String
    Private m_SQL As String
    Private m_BoundColumn As String
    Private m_ListField As String
    Private m_Table As DataTable
    Private m_DB As GMDB
    Private m_DBDsn As String

    ''' <summary>The database the list is read from; setting another one reads the list again.</summary>
    Public Property DSN() As String
        Get
            Return m_DSN
        End Get
        Set(ByVal value As String)
            If value = m_DSN Then Return
            m_DSN = value
            Query()
        End Set
    End Property

    ''' <summary>The query of the list; setting it reads the list again ("" empties it).</summary>
    Public Property SQL() As String
        Get
            Return m_SQL
        End Get
        Set(ByVal value As String)
            m_SQL = value
            Query()
        End Set
    End Property

    ''' <summary>The column that gives the code of each row.</summary>
    Public Property BoundColumn() As String
        Get
            Return m_BoundColumn
        End Get
        Set(ByVal value As String)
            m_BoundColumn = value
            FillRows()
        End Set
    End Property

    ''' <summary>The column that gives the text of each row.</summary>
    Public Property ListField() As String
        Get
            Return m_ListField
        End Get
        Set(ByVal value As String)
            m_ListField = value
            FillRows()
        End Set
    End Property

    ''' <summary>The code of the row in the field; "" when the field names no row.</summary>
    Public Property BoundText() As String
        Get
            Return If(SelectedRow Is Nothing, "", SelectedRow.Code)
        End Get
        Set(ByVal value As String)
            ' Giving the value again, unchanged, tells the form all the same.
            If Text = If(value, "") Then RaiseChange() Else Text = value
        End Set
    End Property

    ''' <summary>Closes the connection to the database.</summary>
    Public Sub GConnectClose()
        If m_DB IsNot Nothing Then m_DB.Dispose()
        m_DB = Nothing
        m_DBDsn = Nothing
    End Sub

    ''' <summary>Runs the query; the list is empty while there is no database or query, or when it fails.</summary>
    Private Sub Query()
        m_Table = Nothing
        If Not String.IsNullOrEmpty(m_DSN) AndAlso Not String.IsNullOrEmpty(m_SQL) Then
            If m_DB Is Nothing OrElse m_DBDsn <> m_DSN Then
                GConnectClose()
                Dim db As New GMDB()
                If db.Init(m_DSN) Then
                    m_DB = db
                    m_DBDsn = m_DSN
                End If
            End If
            Dim table As DataTable = Nothing
            If m_DB IsNot Nothing AndAlso m_DB.ExecuteQueryWithResultNoNbr(m_SQL, table) Then m_Table = table
        End If
        FillRows()
    End Sub

    Private Sub FillRows()
        Dim rows As New List(Of GRow)
        If m_Table IsNot Nothing Then
            For Each record As DataRow In m_Table.Rows
                rows.Add(New GRow(Field(record, m_BoundColumn), Field(record, m_ListField), record))
            Next
        End If
        SetRows(rows)
    End Sub

    Private Shared Function Field(ByVal Record As DataRow, ByVal Column As String) As String
        If String.IsNullOrEmpty(Column) OrElse Not Record.Table.Columns.Contains(Column) OrElse IsDBNull(Record(Column)) Then Return ""
        Return CStr(Record(Column))
    End Function
End Class
