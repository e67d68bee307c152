#Region "Imports Statements"


#End Region

'''<summary>
'''Members of a table definition that the COM wrapper (Com.Common.Table) reads: its row
'''count and the validation result of its data entry.
'''</summary>
Partial Public Class Table

    Private m_RowCount As Integer

    '''<summary>
    '''Number of rows: the rows of the table's data entry when its archive holds one (an entry named
    '''like the table, with or without ".xml"), otherwise the value last set.
    '''</summary>
    Public Property RowCount() As Integer
        Get
            Dim entry As ArchiveEntry = Me.GetDataEntry()
            If entry IsNot Nothing AndAlso entry.DataSet IsNot Nothing AndAlso entry.DataSet.Tables.Contains(Me.Name) Then
                Return entry.DataSet.Tables(Me.Name).Rows.Count
            End If
            Return Me.m_RowCount
        End Get
        Set(ByVal value As Integer)
            Me.m_RowCount = value
        End Set
    End Property

    '''<summary>False when the last validation of the table's data entry found errors.</summary>
    Public ReadOnly Property IsValid() As Boolean
        Get
            Return Me.ValidationErrors.Length = 0
        End Get
    End Property

    '''<summary>Errors of the last validation of the table's data entry (none without one).</summary>
    Public ReadOnly Property ValidationErrors() As String()
        Get
            Dim entry As ArchiveEntry = Me.GetDataEntry()
            If entry Is Nothing Then Return New String() {}
            Return entry.ValidationErrors
        End Get
    End Property

    '''<summary>The data entry of this table in its archive (Nothing without one).</summary>
    Private Function GetDataEntry() As ArchiveEntry
        If Me.Owner Is Nothing Then Return Nothing
        Dim entry As ArchiveEntry = Me.Owner.Entries.Find(Me.Name, EntryType.Data)
        If entry Is Nothing Then entry = Me.Owner.Entries.Find(Me.Name & ".xml", EntryType.Data)
        Return entry
    End Function

End Class
