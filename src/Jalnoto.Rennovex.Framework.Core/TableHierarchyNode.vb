Imports Jalnoto.Rennovex.Framework.Common
Imports System.Windows.Forms

''' <summary>
''' Being a TreeNode, it can go straight into a TreeView's Nodes collection while carrying its table
''' and the relation that leads to it.
''' </summary>
Public Class TableHierarchyNode
    Inherits TreeNode

    ''' <summary>
    ''' Fully qualified because inside this class, Table and Relation also name the properties
    ''' below.
    ''' </summary>
    Private m_Table As Jalnoto.Rennovex.Framework.Common.Table
    Private m_Relation As Jalnoto.Rennovex.Framework.Common.Relation

#Region " TableHierarchyNode Constructor "
    Public Sub New(ByVal tableDefinition As Table)
        MyBase.New(If(String.IsNullOrEmpty(tableDefinition.FriendlyName), tableDefinition.Name, tableDefinition.FriendlyName))
        Me.Name = tableDefinition.Name
        Me.Tag = tableDefinition
        m_Table = tableDefinition
    End Sub

    Public Sub New(ByVal tableDefinition As Table, _
                   ByVal parentRelation As Relation)
        Me.New(tableDefinition)
        m_Relation = parentRelation
    End Sub
#End Region ' TableHierarchyNode Constructor

#Region " TableHierarchyNode Public Properties "
    Public ReadOnly Property Table() As Table
        Get
            Return m_Table
        End Get
    End Property

    ''' <summary>
    ''' The relation from the parent node's table to this table; Nothing for a root node.
    ''' </summary>
    Public ReadOnly Property Relation() As Relation
        Get
            Return m_Relation
        End Get
    End Property
#End Region ' TableHierarchyNode Public Properties

#Region " TableHierarchyNode Friend Methods "
    ''' <summary>
    ''' Builds the table hierarchy of the archive's structure: roots are the tables that are no
    ''' child of another table, children follow the relations from parent to child.
    ''' </summary>
    ''' <remarks>A table is not repeated below itself, so cyclic relations end. Tables that are
    ''' reachable only through a cycle become roots.</remarks>
    Friend Shared Function BuildHierarchy(ByVal arch As Archive) As List(Of TableHierarchyNode)
        Dim roots As New List(Of TableHierarchyNode)
        Dim placed As New HashSet(Of Jalnoto.Rennovex.Framework.Common.Table)
        For Each t As Jalnoto.Rennovex.Framework.Common.Table In arch.Tables
            If arch.Relations.Any(Function(r) r.ChildTable Is t AndAlso r.ParentTable IsNot Nothing AndAlso r.ParentTable IsNot t) Then Continue For
            roots.Add(BuildNode(arch, New TableHierarchyNode(t), placed))
        Next
        For Each t As Jalnoto.Rennovex.Framework.Common.Table In arch.Tables
            If Not placed.Contains(t) Then roots.Add(BuildNode(arch, New TableHierarchyNode(t), placed))
        Next
        Return roots
    End Function

    ''' <summary>
    ''' Number of nodes in the forest.
    ''' </summary>
    Friend Shared Function CountNodes(ByVal roots As IEnumerable(Of TableHierarchyNode)) As Integer
        Return roots.Sum(Function(n) 1 + n.GetNodeCount(True))
    End Function

    Private Shared Function BuildNode(ByVal arch As Archive, ByVal node As TableHierarchyNode, _
                                      ByVal placed As HashSet(Of Jalnoto.Rennovex.Framework.Common.Table)) As TableHierarchyNode
        placed.Add(node.Table)
        For Each r As Jalnoto.Rennovex.Framework.Common.Relation In arch.Relations.GetChildRelations(node.Table)
            If r.ChildTable Is Nothing OrElse node.IsOnPath(r.ChildTable) Then Continue For
            node.Nodes.Add(BuildNode(arch, New TableHierarchyNode(r.ChildTable, r), placed))
        Next
        Return node
    End Function

    ''' <summary>
    ''' True if the table is this node's table or one of its ancestors' tables.
    ''' </summary>
    Private Function IsOnPath(ByVal t As Jalnoto.Rennovex.Framework.Common.Table) As Boolean
        Dim current As TreeNode = Me
        While current IsNot Nothing
            If TypeOf current Is TableHierarchyNode AndAlso DirectCast(current, TableHierarchyNode).Table Is t Then Return True
            current = current.Parent
        End While
        Return False
    End Function
#End Region ' TableHierarchyNode Friend Methods
End Class
