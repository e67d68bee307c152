''' <summary>
''' Hidden from COM. Derived classes expose GetLastExceptionInformation through IErrorProvider.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public MustInherit Class ComErrorProvider
    Implements IErrorProvider


    Private m_Exception As Exception

    '<summary>
    'The .NET to COM implementation of last exception info getter
    '</summary>
    Protected Overridable Property LastException() As Exception
        Get
            Return Me.m_Exception
        End Get
        Set(ByVal Value As Exception)
            Me.m_Exception = Value
        End Set
    End Property

    '<summary>
    'Provides the framework instrument to retrieve the last exception information 
    'through the common interface
    '</summary>
    Public MustOverride Function GetLastExceptionInformation() As String Implements IErrorProvider.GetLastExceptionInformation

    Protected Overridable Function BuildLastExceptionInformation() As String

        ' ToString includes the type, message, inner exceptions and stack trace. This throws
        ' NullReferenceException when no exception has been recorded.
        Return Me.LastException.ToString

    End Function

End Class
