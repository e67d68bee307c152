Namespace Interfaces

    ''' <summary>
    ''' Has the same members as the Windows Forms OpenFileDialog.
    ''' </summary>
    Public Interface IOpenFileDialog
        Inherits Interfaces.IUI, IDisposable

        Property AddExtension As Boolean
        Property CheckFileExists As Boolean
        Property CheckPathExists As Boolean
        Property DefaultExt As String
        Property DereferenceLinks As Boolean
        Property FileName As String
        ''' <summary>
        ''' As in the Windows Forms dialog, FileNames holds every selected path after the dialog
        ''' closes, and holds more than one only when MultiSelect is True; FileName is the first of
        ''' them.
        ''' </summary>
        ReadOnly Property FileNames As String()
        Property Filter As String
        ''' <summary>
        ''' FilterIndex is one-based, as in Windows Forms: with Filter "Text|*.txt|All|*.*", 2
        ''' selects the "All" pair.
        ''' </summary>
        Property FilterIndex As Integer
        Property InitialDirectory As String
        Property MultiSelect As Boolean
        Property RestoreDirectory As Boolean
        Property SupportMultiDottedExtensions As Boolean
        Property Tag As Object
        Property Title As String
        Property ValidateNames As Boolean

        Function ShowDialog(ByVal owner As System.Windows.Forms.IWin32Window) As System.Windows.Forms.DialogResult
        Sub Reset()

    End Interface

End Namespace
