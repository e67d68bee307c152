Namespace DefaultUI

    ''' <summary>
    ''' How a table of the reference diagram is linked: the column that carries the relation and
    ''' whether the reference leaves the table. LinkColumn and TypeColumn also name the two grid
    ''' columns, so they are never empty.
    ''' </summary>
    Friend Class ReferenceType

        Private m_LinkColumn As String
        Private m_IsOutgoing As Boolean
        Private m_LeftOffset As Integer

        Public Sub New(ByVal linkColumn As String, ByVal isOutgoing As Boolean)
            m_LinkColumn = linkColumn
            m_IsOutgoing = isOutgoing
        End Sub

        Public ReadOnly Property LinkColumn() As String
            Get
                If String.IsNullOrEmpty(m_LinkColumn) Then Return "Column"
                Return m_LinkColumn
            End Get
        End Property

        Public ReadOnly Property TypeColumn() As String
            Get
                Return "Type"
            End Get
        End Property

        Public ReadOnly Property IsOutgoingReference() As Boolean
            Get
                Return m_IsOutgoing
            End Get
        End Property

        ''' <summary>
        ''' Horizontal offset of the relation line at the table's edge.
        ''' </summary>
        Public Property LeftOffset() As Integer
            Get
                Return m_LeftOffset
            End Get
            Set(ByVal value As Integer)
                m_LeftOffset = value
            End Set
        End Property

    End Class

End Namespace
