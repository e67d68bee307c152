''' <summary>
''' Global declarations
''' </summary>
''' <remarks></remarks>
Friend Module GlobalDeclarations

End Module
