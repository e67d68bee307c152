' Merges several IParameter objects that carry one name into a single IParameter. The constructor
' seeds a private list with one parameter, and further ones arrive through Parameters. Add, Insert
' and the indexer setter all pass CheckItem, so each entry keeps the first entry's name. The
' IParameter properties then read across the list: Name from the first entry, DefaultValue from
' the first non-empty one, and Description from the distinct non-empty texts.
Imports Jalnoto.Rennovex.Framework.Core.Interfaces

Public Class SharedParameter
    Implements IParameter

    ''' <summary>
    ''' Name and DefaultValue read index 0, so they rely on this list holding at least one entry,
    ''' which the constructor supplies; Parameters still hands out Remove, RemoveAt and Clear.
    ''' </summary>
    Private m_Parameters As ParameterCollection

    Public Sub New(ByVal parameter As IParameter)
        ' Rejecting Nothing here matters because CheckItem would accept any first item into an
        ' empty list.
        If parameter Is Nothing Then Throw New ArgumentNullException("parameter")
        m_Parameters = New ParameterCollection
        m_Parameters.Add(parameter)
    End Sub

    ''' <summary>
    ''' Wraps a List so that every way of putting an item in passes through CheckItem; removal and
    ''' lookup are passed straight through.
    ''' </summary>
    Private Class ParameterCollection
        Implements IList(Of IParameter)

        Private m_List As New List(Of IParameter)

        Public Sub Add(ByVal item As IParameter) Implements System.Collections.Generic.ICollection(Of IParameter).Add
            CheckItem(item)
            m_List.Add(item)
        End Sub

        Public Sub Clear() Implements System.Collections.Generic.ICollection(Of IParameter).Clear
            m_List.Clear()
        End Sub

        Public Function Contains(ByVal item As IParameter) As Boolean Implements System.Collections.Generic.ICollection(Of IParameter).Contains
            Return m_List.Contains(item)
        End Function

        Public Sub CopyTo(ByVal array() As IParameter, ByVal arrayIndex As Integer) Implements System.Collections.Generic.ICollection(Of IParameter).CopyTo
            m_List.CopyTo(array, arrayIndex)
        End Sub

        Public ReadOnly Property Count() As Integer Implements System.Collections.Generic.ICollection(Of IParameter).Count
            Get
                Return m_List.Count
            End Get
        End Property

        Public ReadOnly Property IsReadOnly() As Boolean Implements System.Collections.Generic.ICollection(Of IParameter).IsReadOnly
            Get
                Return False
            End Get
        End Property

        Public Function Remove(ByVal item As IParameter) As Boolean Implements System.Collections.Generic.ICollection(Of IParameter).Remove
            Return m_List.Remove(item)
        End Function

        Public Function GetEnumerator() As IEnumerator(Of IParameter) Implements System.Collections.Generic.IEnumerable(Of IParameter).GetEnumerator
            Return m_List.GetEnumerator()
        End Function

        Public Function IndexOf(ByVal item As IParameter) As Integer Implements System.Collections.Generic.IList(Of IParameter).IndexOf
            Return m_List.IndexOf(item)
        End Function

        Public Sub Insert(ByVal index As Integer, ByVal item As IParameter) Implements System.Collections.Generic.IList(Of IParameter).Insert
            CheckItem(item)
            m_List.Insert(index, item)
        End Sub

        Public Default Property Item(ByVal index As Integer) As IParameter Implements System.Collections.Generic.IList(Of IParameter).Item
            Get
                Return m_List(index)
            End Get
            Set(ByVal value As IParameter)
                ' On a single-entry list, replacing index 0 is still checked against the old
                ' entry's name, so the name cannot be changed this way.
                CheckItem(value)
                m_List(index) = value
            End Set
        End Property

        Public Sub RemoveAt(ByVal index As Integer) Implements System.Collections.Generic.IList(Of IParameter).RemoveAt
            m_List.RemoveAt(index)
        End Sub

        Private Function System_Collections_IEnumerable_GetEnumerator() As IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function

        Private Sub CheckItem(ByVal item As IParameter)
            If item Is Nothing Then Throw New ArgumentNullException("item")
            ' Every parameter of the collection has the same name.
            If m_List.Count > 0 AndAlso Not String.Equals(m_List(0).Name, item.Name, StringComparison.Ordinal) Then
                Throw New ArgumentException("The parameter name differs from the shared parameter's name.", "item")
            End If
        End Sub
    End Class

#Region " IParameter Interface "
    ''' <summary>
    ''' The first non-empty default value of the declaring plug-ins.
    ''' </summary>
    Public Overridable ReadOnly Property DefaultValue() As String Implements IParameter.DefaultValue
        Get
            ' Empty and Nothing count as unset, so later entries are tried in order.
            For Each p As IParameter In m_Parameters
                If Not String.IsNullOrEmpty(p.DefaultValue) Then Return p.DefaultValue
            Next
            ' Reached only when all defaults are unset, so this returns the first entry's Nothing
            ' or empty value unchanged.
            Return m_Parameters(0).DefaultValue
        End Get
    End Property

    ''' <summary>
    ''' The distinct descriptions of the declaring plug-ins, one a line.
    ''' </summary>
    Public Overridable ReadOnly Property Description() As String Implements IParameter.Description
        Get
            ' Empty descriptions are dropped and duplicates are compared as exact strings. For
            ' example, "A", "", "A", "B" give "A" and "B" joined by Environment.NewLine.
            Return String.Join(Environment.NewLine, m_Parameters.Select(Function(p) p.Description).Where(Function(d) Not String.IsNullOrEmpty(d)).Distinct().ToArray())
        End Get
    End Property

    Public Overridable ReadOnly Property Name() As String Implements IParameter.Name
        Get
            Return m_Parameters(0).Name
        End Get
    End Property

    Public Overridable ReadOnly Property Parameters() As System.Collections.Generic.IList(Of IParameter)
        Get
            ' Returns the internal collection itself rather than a copy, so changes made through
            ' it change what these properties report.
            Return m_Parameters
        End Get
    End Property
#End Region ' IParameter Interface
End Class
