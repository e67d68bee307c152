' Adapts an integer window handle from a host to the Windows Forms owner-window interface, and
' declares logging levels and event handler signatures for profile, file, plug-in and progress
' notifications.
Imports System.Runtime.InteropServices,
        System.Diagnostics.CodeAnalysis

Friend Class Win32Handle
    Implements System.Windows.Forms.IWin32Window
    Private m_Handle As IntPtr
    ''' <summary>
    ''' Wraps the window handle a COM host passes as a 32-bit integer.
    ''' </summary>
    Public Sub New(ByVal handle As Integer)
        m_Handle = New IntPtr(handle)
    End Sub
    Public ReadOnly Property Handle() As IntPtr Implements System.Windows.Forms.IWin32Window.Handle
        <DebuggerStepThrough()>
        Get
            Return m_Handle
        End Get
    End Property
End Class
Public Delegate Sub FileNameEventHandler(ByVal profileName As String, ByVal file As String)
<SuppressMessage("Microsoft.Design", "CA1008:EnumsShouldHaveZeroValue")>
<ComVisible(True)>
<Flags()>
<SuppressMessage("Microsoft.Usage", "CA2217:DoNotMarkEnumsWithFlags")>
Public Enum LogLevels
    All = -1
    ''' <summary>
    ''' Occupies bits 8 through 15, apart from the severity bits.
    ''' </summary>
    ActivityTracing = 65280
    ''' <summary>
    ''' Severity values nest, each adding one bit to the one below, e.g. Warning 7 = Error 3 | 4, so
    ''' every level includes all more severe ones.
    ''' </summary>
    Critical = 1
    [Error] = 3
    Information = 15
    Off = 0
    Verbose = 31
    Warning = 7
End Enum
Public Delegate Sub PercentEventHandler(ByVal percent As Integer)
Public Delegate Sub PlugInNameEventHandler(ByVal plugInName As String, ByVal profileName As String, ByVal file As String)
Public Delegate Sub ProfileNameEventHandler(ByVal profileName As String)
