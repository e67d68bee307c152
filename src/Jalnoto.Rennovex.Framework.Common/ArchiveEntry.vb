#Region "Imports Statements"


#End Region

'''<summary>
'''Entry (file) of an archive: its index, a data entry or an annex file.
'''</summary>
Public Class ArchiveEntry
    Implements IDisposable

    Private m_Name As String = String.Empty
    Private m_FriendlyName As String = String.Empty
    Private m_Size As Integer
    Private m_EntryType As EntryType = EntryType.Data
    Private m_ValidationErrors As New List(Of String)
    Private m_DataSet As DataSet
    Private m_Selected As Integer = -1
    Friend Owner As Archive
    Friend FilePath As String

    Public Sub New()
    End Sub

    '''<summary>Name of this file relative to the root of its kind (data or annex).</summary>
    Public Property Name() As String
        Get
            Return Me.m_Name
        End Get
        Set(ByVal value As String)
            Me.m_Name = value
        End Set
    End Property

    '''<summary>Friendly (unique) name.</summary>
    Public Property FriendlyName() As String
        Get
            Return Me.m_FriendlyName
        End Get
        Set(ByVal value As String)
            Me.m_FriendlyName = value
        End Set
    End Property

    '''<summary>Size (bytes) of the file.</summary>
    Public Property Size() As Integer
        Get
            Return Me.m_Size
        End Get
        Set(ByVal value As Integer)
            Me.m_Size = value
        End Set
    End Property

    '''<summary>Kind of the entry.</summary>
    Public Property EntryType() As EntryType
        Get
            Return Me.m_EntryType
        End Get
        Set(ByVal value As EntryType)
            Me.m_EntryType = value
        End Set
    End Property

    '''<summary>Kind of the entry (same as EntryType).</summary>
    Public ReadOnly Property Type() As EntryType
        Get
            Return Me.m_EntryType
        End Get
    End Property

    '''<summary>False when the last validation found errors.</summary>
    Public ReadOnly Property IsValid() As Boolean
        Get
            Return Me.m_ValidationErrors.Count = 0
        End Get
    End Property

    '''<summary>Errors of the last validation.</summary>
    Public ReadOnly Property ValidationErrors() As String()
        Get
            Return Me.m_ValidationErrors.ToArray()
        End Get
    End Property

    Friend Sub SetValidationErrors(ByVal errors As List(Of String))
        Me.m_ValidationErrors = errors
    End Sub

    '''<summary>Data of a data entry; typed by the table definition when the archive has one.</summary>
    Public Property DataSet() As DataSet
        Get
            If Me.m_DataSet Is Nothing AndAlso Me.Owner IsNot Nothing AndAlso Me.m_EntryType = EntryType.Data Then
                Me.m_DataSet = Me.Owner.ReadDataSet(Me)
            End If
            Return Me.m_DataSet
        End Get
        Set(ByVal value As DataSet)
            Me.m_DataSet = value
        End Set
    End Property

    '''<summary>Reference id selected in a viewer (-1 when none).</summary>
    Public Property Selected() As Integer
        Get
            Return Me.m_Selected
        End Get
        Set(ByVal value As Integer)
            Me.m_Selected = value
        End Set
    End Property

    '''<summary>Rows of this entry's first table whose column named after the table holds the key.</summary>
    Public Function GetForeignKeyReference(ByVal t As Global.Jalnoto.Rennovex.Tables.RennovexTable, ByVal key As Integer) As List(Of DataRow)
        Dim result As New List(Of DataRow)
        Dim ds As DataSet = Me.DataSet
        If ds Is Nothing OrElse ds.Tables.Count = 0 Then Return result
        Dim dt As DataTable = ds.Tables(0)
        Dim col As DataColumn = Nothing
        If dt.Columns.Contains(t.ToString) Then
            col = dt.Columns(t.ToString)
        ElseIf dt.Columns.Contains(t.ToString & "_ID") Then
            col = dt.Columns(t.ToString & "_ID")
        End If
        If col Is Nothing Then Return result
        For Each row As DataRow In dt.Rows
            If Not row.IsNull(col) AndAlso String.Equals(CStr(row(col)), CStr(key), StringComparison.Ordinal) Then result.Add(row)
        Next
        Return result
    End Function

    Friend Sub ResetData()
        Me.m_DataSet = Nothing
    End Sub

    Public Overrides Function ToString() As String
        Return Me.m_Name
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Me.m_DataSet IsNot Nothing Then
            Me.m_DataSet.Dispose()
            Me.m_DataSet = Nothing
        End If
        GC.SuppressFinalize(Me)
    End Sub

End Class

'''<summary>
'''Entries of an archive.
'''</summary>
Public Class ArchiveEntryCollection
    Inherits System.Collections.ObjectModel.Collection(Of ArchiveEntry)

    '''<summary>True when an entry of that name (case-insensitive) and kind exists.</summary>
    Public Overloads Function Contains(ByVal name As String, ByVal type As EntryType) As Boolean
        Return Me.Find(name, type) IsNot Nothing
    End Function

    '''<summary>Entry of that name (case-insensitive) and kind (Nothing when there is none).</summary>
    Public Function Find(ByVal name As String, ByVal type As EntryType) As ArchiveEntry
        Return Me.FirstOrDefault(Function(e) e.EntryType = type AndAlso String.Equals(e.Name, name, StringComparison.OrdinalIgnoreCase))
    End Function

    '''<summary>Entries of one kind.</summary>
    Public Function OfEntryType(ByVal type As EntryType) As List(Of ArchiveEntry)
        Return Me.Where(Function(e) e.EntryType = type).ToList()
    End Function

End Class

'''<summary>
'''Entry view of an archive as a viewer lists it.
'''</summary>
Public Class ArchiveView

    Private ReadOnly m_Archive As Archive

    Friend Sub New(ByVal arch As Archive)
        Me.m_Archive = arch
    End Sub

    '''<summary>True when the archive is loaded.</summary>
    Public ReadOnly Property IsReady() As Boolean
        Get
            Return Me.m_Archive IsNot Nothing AndAlso Not Me.m_Archive.IsDisposed
        End Get
    End Property

    '''<summary>Entries of the archive (a copy).</summary>
    Public ReadOnly Property Entries() As IList(Of ArchiveEntry)
        Get
            Return New List(Of ArchiveEntry)(Me.m_Archive.Entries)
        End Get
    End Property

End Class

'''<summary>
'''Columns a table browser shows for a database's tables (see Archive.FromDB).
'''</summary>
Public Class ArchiveArticles

    Private ReadOnly m_Archive As Archive

    Friend Sub New(ByVal arch As Archive)
        Me.m_Archive = arch
    End Sub

    '''<summary>Adds the column columns (COLUMN_NAME, DATA_TYPE, ORDINAL_POSITION) and one row per column of every table.</summary>
    Public Sub CreateColumns(ByVal dt As DataTable)
        For Each name As String In New String() {"COLUMN_NAME", "DATA_TYPE"}
            If Not dt.Columns.Contains(name) Then dt.Columns.Add(name, GetType(String))
        Next
        If Not dt.Columns.Contains("ORDINAL_POSITION") Then dt.Columns.Add("ORDINAL_POSITION", GetType(Integer))
        For Each tbl As Table In Me.m_Archive.Tables
            For i As Integer = 0 To tbl.Columns.Count - 1
                Dim row As DataRow = dt.NewRow()
                If dt.Columns.Contains("TABLE_NAME") Then row("TABLE_NAME") = tbl.Name
                If dt.Columns.Contains("TABLE_CAT") Then row("TABLE_CAT") = tbl.CatalogName
                If dt.Columns.Contains("TABLE_TYPE") Then row("TABLE_TYPE") = tbl.TableType
                If dt.Columns.Contains("TABLE_SCHEMA") Then row("TABLE_SCHEMA") = tbl.Schema
                row("COLUMN_NAME") = tbl.Columns(i).Name
                row("DATA_TYPE") = tbl.Columns(i).DataType.Name
                row("ORDINAL_POSITION") = i + 1
                dt.Rows.Add(row)
            Next
        Next
        dt.AcceptChanges()
    End Sub

End Class
