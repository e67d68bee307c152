Imports Jalnoto.Rennovex.Framework.Core.Interfaces

''' <summary>
''' Implements IParameter, but the Parameters property carries no Implements clause. It is reachable
''' only through a SharedParameter reference, never through IParameter.
''' </summary>
Public Class SharedParameter
    Implements IParameter

    ''' <summary>
    ''' Declared as the private nested collection type rather than a plain List, so only this class
    ''' can create or hold one.
    ''' </summary>
    Private m_Parameters As ParameterCollection

    Public Sub New(ByVal parameter As IParameter)
    End Sub

    ''' <summary>
    ''' Private nested type: outside code can see it only through the IList(Of IParameter) interface
    ''' returned by Parameters.
    ''' </summary>
    Private Class ParameterCollection
        Implements IList(Of IParameter)

        ''' <summary>
        ''' Backing store behind the IList members below.
        ''' </summary>
        Private m_List As List(Of IParameter)

        Public Sub Add(ByVal item As IParameter) Implements System.Collections.Generic.ICollection(Of IParameter).Add
        End Sub

        Public Sub Clear() Implements System.Collections.Generic.ICollection(Of IParameter).Clear
        End Sub

        Public Function Contains(ByVal item As IParameter) As Boolean Implements System.Collections.Generic.ICollection(Of IParameter).Contains
            Return True
        End Function

        Public Sub CopyTo(ByVal array() As IParameter, ByVal arrayIndex As Integer) Implements System.Collections.Generic.ICollection(Of IParameter).CopyTo
        End Sub

        Public ReadOnly Property Count() As Integer Implements System.Collections.Generic.ICollection(Of IParameter).Count
            Get
            End Get
        End Property

        Public ReadOnly Property IsReadOnly() As Boolean Implements System.Collections.Generic.ICollection(Of IParameter).IsReadOnly
            Get
                Return True
            End Get
        End Property

        Public Function Remove(ByVal item As IParameter) As Boolean Implements System.Collections.Generic.ICollection(Of IParameter).Remove
            Return True
        End Function

        Public Function GetEnumerator() As IEnumerator(Of IParameter) Implements System.Collections.Generic.IEnumerable(Of IParameter).GetEnumerator
        End Function

        Public Function IndexOf(ByVal item As IParameter) As Integer Implements System.Collections.Generic.IList(Of IParameter).IndexOf
        End Function

        Public Sub Insert(ByVal index As Integer, ByVal item As IParameter) Implements System.Collections.Generic.IList(Of IParameter).Insert
        End Sub

        Public Default Property Item(ByVal index As Integer) As IParameter Implements System.Collections.Generic.IList(Of IParameter).Item
            Get
            End Get
            Set(ByVal value As IParameter)
            End Set
        End Property

        Public Sub RemoveAt(ByVal index As Integer) Implements System.Collections.Generic.IList(Of IParameter).RemoveAt
        End Sub

        Private Function System_Collections_IEnumerable_GetEnumerator() As IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        End Function

        ''' <summary>
        ''' Private helper for the members that accept an item. It is not part of IList.
        ''' </summary>
        Private Sub CheckItem(ByVal item As IParameter)
        End Sub
    End Class

#Region " IParameter Interface "
    Public Overridable ReadOnly Property DefaultValue() As String Implements IParameter.DefaultValue
        Get
        End Get
    End Property

    Public Overridable ReadOnly Property Description() As String Implements IParameter.Description
        Get
        End Get
    End Property

    Public Overridable ReadOnly Property Name() As String Implements IParameter.Name
        Get
        End Get
    End Property

    ''' <summary>
    ''' Not part of IParameter. Code holding only the interface cannot reach the nested parameter
    ''' list.
    ''' </summary>
    Public Overridable ReadOnly Property Parameters() As System.Collections.Generic.IList(Of IParameter)
        Get
        End Get
    End Property
#End Region ' IParameter Interface
End Class
