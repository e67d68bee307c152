Imports System.Runtime.InteropServices

Namespace Common
    ''' <summary>
    ''' The three ComClass GUIDs are the class, interface and event identifiers registered for COM
    ''' clients. Changing any of them breaks clients bound to the old values.
    ''' </summary>
    <ComClass("1215d537-079e-4f3c-ae01-ceaf55cc563c", _
              "3aecd343-5876-4f93-8312-759fe0ac5c95", _
              "cff478c9-c1d4-4fd7-927c-3e5eb7f846b9")> _
    Public NotInheritable Class ArchiveEntryCollection
        Implements IDisposable

        Private m_List As List(Of ArchiveEntry)
        Private m_Archive As Jalnoto.Rennovex.Framework.Common.Archive

        ''' <summary>
        ''' Private so COM clients cannot create an instance; they only receive one built by this
        ''' assembly.
        ''' </summary>
        Private Sub New()
            ' class cannot be constructed without a pre-existing object
        End Sub

        ''' <summary>
        ''' Wraps the entries of an archive. The archive, not its collection, is kept, so the
        ''' entries are read from it on every call. Entries are added through the Archive wrapper's
        ''' Add methods.
        ''' </summary>
        Friend Sub New(ByVal arch As Jalnoto.Rennovex.Framework.Common.Archive)
            m_Archive = arch
            m_List = New List(Of ArchiveEntry)
        End Sub

        Public ReadOnly Property Count() As Integer
            <DebuggerStepThrough()> Get
                Return m_Archive.Entries.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As ArchiveEntry
            <DebuggerStepThrough()> Get
                Return LookupEntry(m_Archive.Entries(index))
            End Get
        End Property

        ''' <summary>
        ''' The entry of that name and type, or Nothing when there is none.
        ''' </summary>
        Public Function ItemByName(ByVal name As String, ByVal type As GlobalDeclarations.EntryType) As ArchiveEntry
            Dim entry As Jalnoto.Rennovex.Framework.Common.ArchiveEntry = m_Archive.Entries.Find(name, type)
            If entry Is Nothing Then
                Return Nothing
            End If
            Return LookupEntry(entry)
        End Function

        Public Function Contains(ByVal name As String, ByVal type As GlobalDeclarations.EntryType) As Boolean
            Return m_Archive.Entries.Contains(name, type)
        End Function

        Public Function GetEnumerator() As ArchiveEntry()
            Dim result As New List(Of ArchiveEntry)
            For Each entry As Jalnoto.Rennovex.Framework.Common.ArchiveEntry In m_Archive.Entries
                result.Add(LookupEntry(entry))
            Next
            Return result.ToArray()
        End Function

        Private Function LookupEntry(ByVal entry As Jalnoto.Rennovex.Framework.Common.ArchiveEntry) As ArchiveEntry
            ' One wrapper per framework entry, made on first use.
            For Each item As ArchiveEntry In m_List
                If item.Object Is entry Then
                    Return item
                End If
            Next
            Dim wrapper As New ArchiveEntry(entry)
            m_List.Add(wrapper)
            Return wrapper
        End Function

        Protected Sub Dispose(ByVal disposing As Boolean)
            ' Forgets the wrappers; the entries belong to the archive and are disposed with it.
            If Not disposedValue AndAlso disposing Then
                m_List.Clear()
            End If
            disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

        Private disposedValue As Boolean

    End Class

End Namespace
