''' <summary>
'''   Tags an entity class, its fields and properties with their RENNOVEX object identifier (OID).
''' </summary>
<AttributeUsage(AttributeTargets.Class Or AttributeTargets.Field Or AttributeTargets.Property, AllowMultiple:=False, Inherited:=True)> _
Public NotInheritable Class RennovexIdAttribute
    Inherits Attribute

    Private ReadOnly m_Id As String

    ''' <summary>
    '''   Creates the attribute for the given object identifier.
    ''' </summary>
    ''' <param name="id">The RENNOVEX object identifier (dotted OID).</param>
    Public Sub New(ByVal id As String)
        m_Id = id
    End Sub

    ''' <summary>
    '''   Gets the RENNOVEX object identifier.
    ''' </summary>
    Public ReadOnly Property Id() As String
        Get
            Return m_Id
        End Get
    End Property
End Class
