' Exposes a System.Data.DataColumn to COM through a thin wrapper that reads and writes the name
' and type straight through to the wrapped column, with the type passed as a string. ComDataTable
' builds these wrappers through the Friend constructor for its Columns cache and for NewColumn.
#Region "Public ComDataColumn"

<Microsoft.VisualBasic.ComClass(ComDataColumn.ClassId, ComDataColumn.InterfaceId, ComDataColumn.EventsId)> _
Public NotInheritable Class ComDataColumn
    Implements System.IDisposable

    ''' <summary>
    ''' Leaves the wrapped column Nothing, so ColumnName and DataType throw until the Friend
    ''' DataColumn property is set.
    ''' </summary>
    Public Sub New()
    End Sub

    Friend Sub New(ByVal col As System.Data.DataColumn)
        MyBase.New()
        Me.DataColumn = col
    End Sub

    Private m_DataColumn As System.Data.DataColumn

    Friend Property DataColumn() As System.Data.DataColumn
        Get
            Return Me.m_DataColumn
        End Get
        Set(ByVal Value As System.Data.DataColumn)
            Me.m_DataColumn = Value
        End Set
    End Property

    Public Property ColumnName() As String
        Get
            Return Me.DataColumn.ColumnName
        End Get
        Set(ByVal Value As String)
            Me.DataColumn.ColumnName = Value
        End Set
    End Property

    ''' <summary>
    ''' The getter gives the short name, e.g. Int32. The setter tries Value as given, then tries it
    ''' with System. in front, ignoring case, so int32 resolves to System.Int32 and an unknown name
    ''' throws instead of leaving the type unchanged.
    ''' </summary>
    Public Property DataType() As String
        Get
            Return Me.DataColumn.DataType.Name
        End Get
        Set(ByVal Value As String)
            ' Value is a type name as the getter returns it ("Int32") or a full name ("System.Int32").
            Me.DataColumn.DataType = If(System.Type.GetType(Value), System.Type.GetType("System." & Value, True, True))
        End Set
    End Property

    ''' <summary>
    ''' Returns the argument cast to DataColumn rather than a wrapper, and a value that is not a
    ''' column throws InvalidCastException.
    ''' </summary>
    Friend Shared Function FromNetToCom(ByVal obj As System.Object) As Object
        Return CType(obj, System.Data.DataColumn)
    End Function

    ''' <summary>
    ''' Both branches return the argument, so any type, Nothing included, comes back unchanged.
    ''' </summary>
    Friend Shared Function TranslateType(ByVal obj As System.Type) As System.Type
        If (obj Is Nothing) Then
            Return Nothing
        Else
            Return obj
        End If
    End Function

    ' To detect redundant calls
    Private disposedValue As Boolean

    '<summary>
    'Disposes the column. Use BEFORE object release.
    '</summary>
    Protected Sub Dispose(ByVal disposing As Boolean)
        ' Only sets the flag, and the wrapped column stays in its table.
        Me.disposedValue = True
    End Sub

    '<summary>
    'This code added by Visual Basic to correctly implement the disposable
    'pattern.
    '</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#Region "COM GUIDs"
    Public Const ClassId As String = "d405d40d-5635-4292-bca1-0b8666ab3975"
    Public Const InterfaceId As String = "90a302d4-c9f9-40cd-8b02-23b8fb94d9e4"
    Public Const EventsId As String = "95177d63-9eb1-4cd3-9b06-293d7a6f62a9"
#End Region

End Class

#End Region
