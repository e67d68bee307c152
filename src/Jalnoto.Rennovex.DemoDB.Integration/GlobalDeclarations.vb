Friend Module GlobalDeclarations

#Region " Constants "

    ''' <summary>
    ''' The TraceSource name for the DemoDB.Integrator component.
    ''' </summary>
    Friend Const c_TraceSource As String = "Jalnoto.Rennovex.DemoDB.Integration"

#End Region

End Module
