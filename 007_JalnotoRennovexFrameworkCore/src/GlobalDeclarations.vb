''' <summary>
''' Friend limits these declarations to this assembly. Module members are shared and need no
''' qualification.
''' </summary>
Friend Module GlobalDeclarations

End Module
