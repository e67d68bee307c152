#Region "Imports Statements"


#End Region

'''<summary>
'''Column of a table definition. The columns of a table keep their definition order.
'''</summary>
Public Class Column

    Private m_Name As String = String.Empty
    Private m_FriendlyName As String = String.Empty
    Private m_RennovexId As String = String.Empty
    Private m_Type As ColumnType = ColumnType.String
    Private m_Length As Integer
    Private m_AllowNull As Boolean = True
    Private m_Id As String = String.Empty
    Private m_Comment As String = String.Empty

    Public Sub New()
    End Sub

    Public Sub New(ByVal name As String, ByVal type As ColumnType)
        Me.m_Name = name
        Me.m_Type = type
    End Sub

    '''<summary>Name of the column (element name in the data entries).</summary>
    Public Property Name() As String
        Get
            Return Me.m_Name
        End Get
        Set(ByVal value As String)
            Me.m_Name = value
        End Set
    End Property

    '''<summary>Friendly name of the column.</summary>
    Public Property FriendlyName() As String
        Get
            Return Me.m_FriendlyName
        End Get
        Set(ByVal value As String)
            Me.m_FriendlyName = value
        End Set
    End Property

    '''<summary>RennovexId (OID) of the column.</summary>
    Public Property RennovexId() As String
        Get
            Return Me.m_RennovexId
        End Get
        Set(ByVal value As String)
            Me.m_RennovexId = value
        End Set
    End Property

    '''<summary>Type of the column (XSD type name).</summary>
    Public Property Type() As ColumnType
        Get
            Return Me.m_Type
        End Get
        Set(ByVal value As ColumnType)
            Me.m_Type = value
        End Set
    End Property

    '''<summary>.NET type of the column values.</summary>
    Public ReadOnly Property DataType() As System.Type
        Get
            Return Column.ToSystemType(Me.m_Type)
        End Get
    End Property

    '''<summary>Maximum length of a String value; 0 means unlimited.</summary>
    Public Property Length() As Integer
        Get
            Return Me.m_Length
        End Get
        Set(ByVal value As Integer)
            Me.m_Length = value
        End Set
    End Property

    '''<summary>True when the column may be empty.</summary>
    Public Property AllowNull() As Boolean
        Get
            Return Me.m_AllowNull
        End Get
        Set(ByVal value As Boolean)
            Me.m_AllowNull = value
        End Set
    End Property

    '''<summary>Id of the column (appended to the table id).</summary>
    Public Property Id() As String
        Get
            Return Me.m_Id
        End Get
        Set(ByVal value As String)
            Me.m_Id = value
        End Set
    End Property

    '''<summary>Description of the column.</summary>
    Public Property Comment() As String
        Get
            Return Me.m_Comment
        End Get
        Set(ByVal value As String)
            Me.m_Comment = value
        End Set
    End Property

    '''<summary>Database type of the column.</summary>
    Public Function GetDbDataType() As DbType
        Select Case Me.m_Type
            Case ColumnType.Base64Binary : Return DbType.Binary
            Case ColumnType.Boolean : Return DbType.Boolean
            Case ColumnType.Byte : Return DbType.Byte
            Case ColumnType.DateTime : Return DbType.DateTime
            Case ColumnType.Decimal : Return DbType.Decimal
            Case ColumnType.Double : Return DbType.Double
            Case ColumnType.Duration : Return DbType.Time
            Case ColumnType.Float : Return DbType.Single
            Case ColumnType.Int : Return DbType.Int32
            Case ColumnType.Long : Return DbType.Int64
            Case ColumnType.Short : Return DbType.Int16
            Case Else : Return DbType.String
        End Select
    End Function

    Public Overrides Function ToString() As String
        Return Me.m_Name
    End Function

    '''<summary>.NET type of a column type.</summary>
    Friend Shared Function ToSystemType(ByVal type As ColumnType) As System.Type
        Select Case type
            Case ColumnType.Base64Binary : Return GetType(Byte())
            Case ColumnType.Boolean : Return GetType(Boolean)
            Case ColumnType.Byte : Return GetType(Byte)
            Case ColumnType.DateTime : Return GetType(DateTime)
            Case ColumnType.Decimal : Return GetType(Decimal)
            Case ColumnType.Double : Return GetType(Double)
            Case ColumnType.Duration : Return GetType(TimeSpan)
            Case ColumnType.Float : Return GetType(Single)
            Case ColumnType.Int : Return GetType(Integer)
            Case ColumnType.Long : Return GetType(Long)
            Case ColumnType.Short : Return GetType(Short)
            Case Else : Return GetType(String)
        End Select
    End Function

End Class

'''<summary>
'''Columns of a table in definition order; the default indexer takes the column RennovexId.
'''</summary>
Public Class ColumnCollection
    Inherits System.Collections.ObjectModel.Collection(Of Column)

    '''<summary>Column by position.</summary>
    Default Public Overloads Property Item(ByVal index As Integer) As Column
        Get
            Return MyBase.Item(index)
        End Get
        Set(ByVal value As Column)
            MyBase.Item(index) = value
        End Set
    End Property

    '''<summary>Column by RennovexId (Nothing when there is none).</summary>
    Default Public Overloads ReadOnly Property Item(ByVal rennovexId As String) As Column
        Get
            Return Me.FirstOrDefault(Function(c) String.Equals(c.RennovexId, rennovexId, StringComparison.Ordinal))
        End Get
    End Property

    '''<summary>Column by name (case-insensitive; Nothing when there is none).</summary>
    Public Function Find(ByVal name As String) As Column
        Return Me.FirstOrDefault(Function(c) String.Equals(c.Name, name, StringComparison.OrdinalIgnoreCase))
    End Function

End Class
