#Region "Imports Statements"


#End Region

'''<summary>
'''Table definition of an archive (or a database table read by Archive.FromDB).
'''</summary>
Public Class Table

    Private m_Name As String = String.Empty
    Private m_FriendlyName As String = String.Empty
    Private m_RennovexId As String = String.Empty
    Private m_Comment As String = String.Empty
    Private m_Id As String = String.Empty
    Private m_CatalogName As String = String.Empty
    Private m_Schema As String = String.Empty
    Private m_TableType As String = String.Empty
    Private m_Element As TableElement
    Private ReadOnly m_Columns As New ColumnCollection
    Friend Owner As Archive

    Public Sub New()
    End Sub

    Public Sub New(ByVal name As String)
        Me.m_Name = name
    End Sub

    '''<summary>Name of the table (element name of its rows in the data entries).</summary>
    Public Property Name() As String
        Get
            Return Me.m_Name
        End Get
        Set(ByVal value As String)
            Me.m_Name = value
        End Set
    End Property

    '''<summary>Friendly name of the table.</summary>
    Public Property FriendlyName() As String
        Get
            Return Me.m_FriendlyName
        End Get
        Set(ByVal value As String)
            Me.m_FriendlyName = value
        End Set
    End Property

    '''<summary>RennovexId (OID) of the table.</summary>
    Public Property RennovexId() As String
        Get
            Return Me.m_RennovexId
        End Get
        Set(ByVal value As String)
            Me.m_RennovexId = value
        End Set
    End Property

    '''<summary>Description of the table.</summary>
    Public Property Comment() As String
        Get
            Return Me.m_Comment
        End Get
        Set(ByVal value As String)
            Me.m_Comment = value
        End Set
    End Property

    '''<summary>Id of the table.</summary>
    Public Property Id() As String
        Get
            Return Me.m_Id
        End Get
        Set(ByVal value As String)
            Me.m_Id = value
        End Set
    End Property

    '''<summary>Database catalog of the table.</summary>
    Public Property CatalogName() As String
        Get
            Return Me.m_CatalogName
        End Get
        Set(ByVal value As String)
            Me.m_CatalogName = value
        End Set
    End Property

    '''<summary>Database schema of the table.</summary>
    Public Property Schema() As String
        Get
            Return Me.m_Schema
        End Get
        Set(ByVal value As String)
            Me.m_Schema = value
        End Set
    End Property

    '''<summary>Database table type (e.g. TABLE, VIEW).</summary>
    Public Property TableType() As String
        Get
            Return Me.m_TableType
        End Get
        Set(ByVal value As String)
            Me.m_TableType = value
        End Set
    End Property

    '''<summary>Filter element of the table; Nothing when the table is not part of a filter.</summary>
    Public Property Element() As TableElement
        Get
            Return Me.m_Element
        End Get
        Set(ByVal value As TableElement)
            Me.m_Element = value
        End Set
    End Property

    '''<summary>Columns in definition order.</summary>
    Public ReadOnly Property Columns() As ColumnCollection
        Get
            Return Me.m_Columns
        End Get
    End Property

    '''<summary>Column by name (Nothing when there is none).</summary>
    Public Function GetColumn(ByVal name As String) As Column
        Return Me.m_Columns.Find(name)
    End Function

    '''<summary>Tables this table refers to (parents of its relations).</summary>
    Public ReadOnly Property ReferenceTo() As IEnumerable(Of Table)
        Get
            If Me.Owner Is Nothing Then Return New List(Of Table)
            Return Me.Owner.Relations.Where(Function(r) r.ChildTable Is Me AndAlso r.ParentTable IsNot Nothing).Select(Function(r) r.ParentTable).Distinct().ToList()
        End Get
    End Property

    '''<summary>Tables that refer to this table (children of its relations).</summary>
    Public ReadOnly Property ReferenceFrom() As IEnumerable(Of Table)
        Get
            If Me.Owner Is Nothing Then Return New List(Of Table)
            Return Me.Owner.Relations.Where(Function(r) r.ParentTable Is Me AndAlso r.ChildTable IsNot Nothing).Select(Function(r) r.ChildTable).Distinct().ToList()
        End Get
    End Property

    '''<summary>Empty DataTable with the columns of this definition.</summary>
    Public Function CreateDataTable() As DataTable
        Dim dt As New DataTable(Me.m_Name)
        For Each col As Column In Me.m_Columns
            dt.Columns.Add(col.Name, col.DataType)
        Next
        Return dt
    End Function

    Public Overrides Function ToString() As String
        Return Me.m_Name
    End Function

End Class

'''<summary>
'''Filter element of a table.
'''</summary>
Public Class TableElement

    Private m_Checked As Boolean

    '''<summary>True when the table is chosen.</summary>
    Public Property Checked() As Boolean
        Get
            Return Me.m_Checked
        End Get
        Set(ByVal value As Boolean)
            Me.m_Checked = value
        End Set
    End Property

End Class

'''<summary>
'''Tables of an archive in definition order.
'''</summary>
Public Class TableCollection
    Inherits System.Collections.ObjectModel.Collection(Of Table)

    Private ReadOnly m_Owner As Archive

    Public Sub New()
    End Sub

    Friend Sub New(ByVal owner As Archive)
        Me.m_Owner = owner
    End Sub

    Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As Table)
        If item IsNot Nothing AndAlso Me.m_Owner IsNot Nothing Then item.Owner = Me.m_Owner
        MyBase.InsertItem(index, item)
    End Sub

    Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As Table)
        If item IsNot Nothing AndAlso Me.m_Owner IsNot Nothing Then item.Owner = Me.m_Owner
        MyBase.SetItem(index, item)
    End Sub

    '''<summary>Table by name (case-insensitive; Nothing when there is none).</summary>
    Public Function Find(ByVal name As String) As Table
        Return Me.FirstOrDefault(Function(t) String.Equals(t.Name, name, StringComparison.OrdinalIgnoreCase))
    End Function

    '''<summary>First table that matches (Nothing when there is none).</summary>
    Public Function Find(ByVal match As Predicate(Of Table)) As Table
        Return Me.FirstOrDefault(Function(t) match(t))
    End Function

End Class
