Namespace DefaultUI

    ''' <summary>
    ''' Known entry types (keys as ViewerEntryList maps them without "type.") and their icons.
    ''' </summary>
    Public Class MimeTypeFactory
        Implements IEnumerable(Of String)

        Private Shared ReadOnly c_Keys As String() = {"system", "directory", "text/plain", "text/xml"}

        ''' <summary>
        ''' The description of a type; unknown keys get the default description.
        ''' </summary>
        Public Function Provide(ByVal key As String) As MimeType
            Return New MimeType()
        End Function

        Public Function GetEnumerator() As IEnumerator(Of String) Implements IEnumerable(Of String).GetEnumerator
            Return DirectCast(c_Keys, IEnumerable(Of String)).GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function

    End Class

    ''' <summary>
    ''' One entry type: the icon shown for it.
    ''' </summary>
    Public Class MimeType

        ''' <summary>
        ''' No art exists for the types, so every type shows the unknown-document icon.
        ''' </summary>
        Public ReadOnly Property Logo() As Icon
            Get
                Return My.Resources.DokumentUnbekannt_16
            End Get
        End Property

    End Class

End Namespace
