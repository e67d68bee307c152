''' <summary>
''' Declares a single function that returns the last exception's information as a string.
''' </summary>
Public Interface IErrorProvider
    Function GetLastExceptionInformation() As String
End Interface
