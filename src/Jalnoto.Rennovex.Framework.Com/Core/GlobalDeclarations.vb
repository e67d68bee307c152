' Gives COM clients enums for column types, validation modes, row states, entry kinds and trace
' levels, and wraps an integer window handle so Windows Forms can use it as an owner window.
' RowState and SourceLevels copy their values from System.Data and System.Diagnostics, so a cast
' between matching enums keeps its meaning.
Imports System.Windows.Forms

Namespace Core
    Friend Class Win32Handle
        Implements IWin32Window

        Private m_Handle As IntPtr
        <System.Diagnostics.DebuggerStepThrough()> _
        Public Sub New(ByVal handle As Integer)
            ' The Integer is converted to IntPtr once here, and Handle returns that stored value
            ' for the object's lifetime.
            m_Handle = New System.IntPtr(handle)
        End Sub

        Public ReadOnly Property Handle() As System.IntPtr Implements System.Windows.Forms.IWin32Window.Handle
            <System.Diagnostics.DebuggerStepThrough()> _
            Get
                Return m_Handle
            End Get
        End Property
    End Class
End Namespace

Public Module GlobalDeclarations
    ''' <summary>
    ''' Types of columns
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible( True )> _
    Public Enum ColumnType
        ''' <summary>
        ''' Members get implicit values counting up from 0 in declaration order: Base64Binary is 0
        ''' and String is 11. Inserting or reordering members changes the numbers that COM callers
        ''' pass.
        ''' </summary>
        Base64Binary
        [Boolean]
        [Byte]
        DateTime
        [Decimal]
        [Double]
        Duration
        Float
        Int
        [Long]
        [Short]
        [String]
    End Enum

    ''' <summary>
    ''' Validation modes in managed code
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible( True )> _
    Public Enum ValidationMode
        ''' <summary>
        ''' None is 0, which is also the default value of an unset ValidationMode field.
        ''' </summary>
        None
        NewData
        All
    End Enum

    ''' <summary>
    ''' Applies to table
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible( True )> _
    Public Enum RowState
        ''' <summary>
        ''' Each value equals its DataRowState counterpart, so CType between the two enums needs no
        ''' lookup.
        ''' </summary>
        Detached = DataRowState.Detached
        Unchanged = DataRowState.Unchanged
        Added = DataRowState.Added
        Deleted = DataRowState.Deleted
        Modified = DataRowState.Modified
    End Enum

    ''' <summary>
    ''' Types of entries
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible( True )> _
    Public Enum EntryType
        Index
        Data
        Annex
    End Enum

    ''' <summary>
    ''' Source levels for tracing
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible( True ), Flags()> _
    Public Enum SourceLevels
        ''' <summary>
        ''' These are flag values from System.Diagnostics.SourceLevels, so combined levels such as
        ''' Warning Or Information convert directly by cast.
        ''' </summary>
        ActivityTracing = System.Diagnostics.SourceLevels.ActivityTracing
        All = System.Diagnostics.SourceLevels.All
        Critical = System.Diagnostics.SourceLevels.Critical
        [Error] = System.Diagnostics.SourceLevels.[Error]
        Information = System.Diagnostics.SourceLevels.Information
        Off = System.Diagnostics.SourceLevels.Off
        Verbose = System.Diagnostics.SourceLevels.Verbose
        Warning = System.Diagnostics.SourceLevels.Warning
    End Enum

End Module
