Imports System.Runtime.CompilerServices

''' <summary>
''' String helpers of the plug-ins.
''' </summary>
''' <remarks></remarks>
Public Module StringExtensions

    ''' <summary>
    ''' Expands the parameters in a path or file name: environment variables written as
    ''' %NAME% (for example %TEMP%\export.smx). Nothing stays Nothing.
    ''' </summary>
    <Extension()> _
    Public Function ReplaceParameters(ByVal value As String) As String
        If value Is Nothing Then Return Nothing
        Return Environment.ExpandEnvironmentVariables(value)
    End Function

End Module
