#Region "Imports Statements"


#End Region

'''<summary>
'''Kind of a relation.
'''</summary>
Public Enum RelationType
    '''<summary>Ordinary reference from the child to its parent.</summary>
    Reference
    '''<summary>The child is a building block of the parent.</summary>
    BuildingBlock
    '''<summary>The table refers to itself (recursion).</summary>
    Recersion
End Enum

'''<summary>
'''Relation between a parent and a child table over key columns.
'''</summary>
Public Class Relation

    Private m_Name As String = String.Empty
    Private m_ParentTable As Table
    Private m_ChildTable As Table
    Private ReadOnly m_ParentColumns As New List(Of Column)
    Private ReadOnly m_ChildColumns As New List(Of Column)
    Private m_Type As RelationType
    Private m_DependencyParent As Boolean

    Public Sub New()
    End Sub

    '''<summary>Name of the relation.</summary>
    Public Property Name() As String
        Get
            Return Me.m_Name
        End Get
        Set(ByVal value As String)
            Me.m_Name = value
        End Set
    End Property

    '''<summary>Parent (referenced) table.</summary>
    Public Property ParentTable() As Table
        Get
            Return Me.m_ParentTable
        End Get
        Set(ByVal value As Table)
            Me.m_ParentTable = value
        End Set
    End Property

    '''<summary>Child (referring) table.</summary>
    Public Property ChildTable() As Table
        Get
            Return Me.m_ChildTable
        End Get
        Set(ByVal value As Table)
            Me.m_ChildTable = value
        End Set
    End Property

    '''<summary>Key columns of the parent table.</summary>
    Public ReadOnly Property ParentColumns() As List(Of Column)
        Get
            Return Me.m_ParentColumns
        End Get
    End Property

    '''<summary>Key columns of the child table, in the order of ParentColumns.</summary>
    Public ReadOnly Property ChildColumns() As List(Of Column)
        Get
            Return Me.m_ChildColumns
        End Get
    End Property

    '''<summary>Kind of the relation.</summary>
    Public Property Type() As RelationType
        Get
            Return Me.m_Type
        End Get
        Set(ByVal value As RelationType)
            Me.m_Type = value
        End Set
    End Property

    '''<summary>True when the child rows are delivered one parent row at a time, False when in bulk.</summary>
    Public Property DependencyParent() As Boolean
        Get
            Return Me.m_DependencyParent
        End Get
        Set(ByVal value As Boolean)
            Me.m_DependencyParent = value
        End Set
    End Property

    Public Overrides Function ToString() As String
        Return Me.m_Name
    End Function

End Class

'''<summary>
'''Relations of an archive.
'''</summary>
Public Class RelationCollection
    Inherits System.Collections.ObjectModel.Collection(Of Relation)

    '''<summary>Relations whose child is the table.</summary>
    Public Function GetParentRelations(ByVal child As Table) As List(Of Relation)
        Return Me.Where(Function(r) r.ChildTable Is child).ToList()
    End Function

    '''<summary>Relations whose parent is the table.</summary>
    Public Function GetChildRelations(ByVal parent As Table) As List(Of Relation)
        Return Me.Where(Function(r) r.ParentTable Is parent).ToList()
    End Function

End Class
