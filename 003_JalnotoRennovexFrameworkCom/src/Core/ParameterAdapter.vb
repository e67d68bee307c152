Namespace Core
    ''' <summary>
    ''' Friend, so COM clients see only the IParameter interface, never this class.
    ''' </summary>
    Friend Class ParameterAdapter
        Implements IParameter

        Private m_Parameter As Jalnoto.Rennovex.Framework.Core.Interfaces.IParameter

        Public Sub New(ByVal param As Jalnoto.Rennovex.Framework.Core.Interfaces.IParameter)
            Me.m_Parameter = param
        End Sub

        Public ReadOnly Property DefaultValue() As String Implements IParameter.DefaultValue
            Get
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property Description() As String Implements IParameter.Description
            Get
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property Name() As String Implements IParameter.Name
            Get
                Return Nothing
            End Get
        End Property

        Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        End Sub

        ''' <summary>
        ''' The class names only IParameter, so IParameter must inherit IDisposable for this
        ''' Implements clause to compile.
        ''' </summary>
        Public Overloads Sub Dispose() Implements IDisposable.Dispose
        End Sub

        Private disposedValue As Boolean

    End Class
End Namespace
