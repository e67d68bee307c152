' Looks up plug-ins in three ways: all of them as a list, those for a given System.Type, or a
' single one by its type-name string.
Namespace Interfaces

    Public Interface IPlugInFactory

        Function GetPlugIns() As System.Collections.Generic.IList(Of Interfaces.IPlugIn)
        Function GetPlugIns(ByVal plugInType As System.Type) As System.Collections.Generic.IList(Of Interfaces.IPlugIn)
        Function GetPlugIn(ByVal typeName As String) As Interfaces.IPlugIn

    End Interface

End Namespace
