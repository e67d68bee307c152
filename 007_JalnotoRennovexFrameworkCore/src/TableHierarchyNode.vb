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
    Public Sub New(ByVal dataTable As Table)
    End Sub

    Public Sub New(ByVal dataTable As Table, _
                   ByVal parentRelation As Relation)
    End Sub
#End Region ' TableHierarchyNode Constructor

#Region " TableHierarchyNode Public Properties "
    Public ReadOnly Property Table() As Table
        Get
        End Get
    End Property

    Public ReadOnly Property Relation() As Relation
        Get
        End Get
    End Property
#End Region ' TableHierarchyNode Public Properties
End Class
