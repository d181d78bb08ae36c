' Stand-in for DAO's Fields and Field: the columns of a recordset, whose Value is the current
' record's, and the columns of a table definition.

''' <summary>The fields of a recordset or a table definition, by name or by position.</summary>
Public Class Fields
    Private ReadOnly m_Fields As New List(Of Field)

    ''' <summary>One field per column; Owner is the recordset whose records they read, or Nothing for a table definition.</summary>
    Friend Sub New(ByVal Owner As Recordset, ByVal Columns As DataColumnCollection)
        For i As Integer = 0 To Columns.Count - 1
            m_Fields.Add(New Field(Owner, i, Columns(i).ColumnName, Field.TypeFor(Columns(i).DataType)))
        Next
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return m_Fields.Count
        End Get
    End Property

    ''' <summary>The field named Index (in any case), or the field at position Index (from 0).</summary>
    Default Public ReadOnly Property Item(ByVal Index As Object) As Field
        Get
            If TypeOf Index Is String Then
                For Each field As Field In m_Fields
                    If String.Equals(field.Name, CStr(Index), StringComparison.OrdinalIgnoreCase) Then Return field
                Next
                Throw New ArgumentException("Item not found in this collection: " & CStr(Index))
            End If
            Dim position As Integer = CInt(Index)
            If position < 0 OrElse position >= m_Fields.Count Then Throw New ArgumentOutOfRangeException("Index", "Item not found in this collection: " & position)
            Return m_Fields(position)
        End Get
    End Property
End Class

''' <summary>A column: its name, its type and, in a recordset, its value in the current record.</summary>
Public Class Field
    Private ReadOnly m_Owner As Recordset
    Private ReadOnly m_Index As Integer

    Friend Sub New(ByVal Owner As Recordset, ByVal Index As Integer, ByVal Name As String, ByVal Type As DataTypeEnum)
        m_Owner = Owner
        m_Index = Index
        Me.Name = Name
        Me.Type = Type
    End Sub

    Public ReadOnly Property Name As String

    Public ReadOnly Property Type As DataTypeEnum

    ''' <summary>The value in the current record (DBNull for NULL).</summary>
    Public ReadOnly Property Value As Object
        Get
            If m_Owner Is Nothing Then Throw New InvalidOperationException("A field of a table definition holds no value.")
            Return m_Owner.GetValue(m_Index)
        End Get
    End Property

    ''' <summary>The field type of a column whose values Mono.Data.Sqlite reads as DataType.</summary>
    Friend Shared Function TypeFor(ByVal DataType As System.Type) As DataTypeEnum
        Select Case System.Type.GetTypeCode(DataType)
            Case TypeCode.Boolean
                Return DataTypeEnum.dbBoolean
            Case TypeCode.Byte
                Return DataTypeEnum.dbByte
            Case TypeCode.Int16
                Return DataTypeEnum.dbInteger
            Case TypeCode.Int32, TypeCode.Int64
                Return DataTypeEnum.dbLong
            Case TypeCode.Single
                Return DataTypeEnum.dbSingle
            Case TypeCode.Double
                Return DataTypeEnum.dbDouble
            Case TypeCode.Decimal
                Return DataTypeEnum.dbDecimal
            Case TypeCode.DateTime
                Return DataTypeEnum.dbDate
        End Select
        If DataType Is GetType(Byte()) Then Return DataTypeEnum.dbLongBinary
        If DataType Is GetType(Guid) Then Return DataTypeEnum.dbGUID
        Return DataTypeEnum.dbText
    End Function
End Class
