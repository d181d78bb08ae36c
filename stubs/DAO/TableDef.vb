' Stand-in for DAO's TableDef: the definition of one table of an SQLite database file (SqlEngine).

''' <summary>A table of the database: its name, its columns and its number of rows.</summary>
Public Class TableDef
    Private ReadOnly m_Database As SqlEngine.SqlDatabase
    Private m_Fields As Fields

    Friend Sub New(ByVal Database As SqlEngine.SqlDatabase, ByVal Name As String)
        m_Database = Database
        Me.Name = Name
    End Sub

    Public ReadOnly Property Name As String

    ''' <summary>
    ''' The name of the table in its source database when the table is linked from another one, and
    ''' "" for a table of this file. An SQLite file holds no linked tables.
    ''' </summary>
    Public ReadOnly Property SourceTableName As String
        Get
            Return ""
        End Get
    End Property

    ''' <summary>The number of rows that the table holds now.</summary>
    Public ReadOnly Property RecordCount As Integer
        Get
            Return CInt(m_Database.Query("SELECT COUNT(*) FROM " & Database.QuoteName(Name)).Rows(0)(0))
        End Get
    End Property

    ''' <summary>The columns of the table, in their order, with their types; they hold no value.</summary>
    Public ReadOnly Property Fields As Fields
        Get
            If m_Fields Is Nothing Then
                m_Fields = New Fields(Nothing, m_Database.Query("SELECT * FROM " & Database.QuoteName(Name) & " LIMIT 0").Columns)
            End If
            Return m_Fields
        End Get
    End Property
End Class
