''' <summary>
''' Friend limits these declarations to this assembly. Module members are shared and need no
''' qualification.
''' </summary>
Friend Module GlobalDeclarations

  ''' <summary>
  ''' The framework of the current process: the one created last. ProfileConfiguration.New()
  ''' uses it.
  ''' </summary>
  Friend CurrentFramework As RennovexFramework

End Module
