Imports Jalnoto.Rennovex.Framework.Core.Interfaces

Namespace DefaultUI
''' <summary>
''' Implements IOpenFileDialog without using m_Dialog: every setter discards its value and every
''' getter returns a fixed result, so a value that is set is never read back.
''' </summary>
Public Class OpenFileDialogWrapper
    Implements IOpenFileDialog
    Private m_Dialog As OpenFileDialog


    ''' <summary>
    ''' AddExtension, CheckFileExists, CheckPathExists, DereferenceLinks, MultiSelect,
    ''' RestoreDirectory, SupportMultiDottedExtensions and ValidateNames always read True. The
    ''' String, array and Object properties read Nothing, and FilterIndex reads 0.
    ''' </summary>
    Public Property AddExtension() As Boolean Implements Interfaces.IOpenFileDialog.AddExtension
        Get
            Return True
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

    Public Property CheckFileExists() As Boolean Implements Interfaces.IOpenFileDialog.CheckFileExists
        Get
            Return True
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

    Public Property CheckPathExists() As Boolean Implements Interfaces.IOpenFileDialog.CheckPathExists
        Get
            Return True
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

    Public Property DefaultExt() As String Implements Interfaces.IOpenFileDialog.DefaultExt
        Get
            Return Nothing
        End Get
        Set(ByVal value As String)
        End Set
    End Property

    Public Property DereferenceLinks() As Boolean Implements Interfaces.IOpenFileDialog.DereferenceLinks
        Get
            Return True
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

    Public Property FileName() As String Implements Interfaces.IOpenFileDialog.FileName
        Get
            Return Nothing
        End Get
        Set(ByVal value As String)
        End Set
    End Property

    Public ReadOnly Property FileNames() As String() Implements Interfaces.IOpenFileDialog.FileNames
        Get
            Return Nothing
        End Get
    End Property

    Public Property Filter() As String Implements Interfaces.IOpenFileDialog.Filter
        Get
            Return Nothing
        End Get
        Set(ByVal value As String)
        End Set
    End Property

    Public Property FilterIndex() As Integer Implements Interfaces.IOpenFileDialog.FilterIndex
        Get
            Return 0
        End Get
        Set(ByVal value As Integer)
        End Set
    End Property

    Public Property InitialDirectory() As String Implements Interfaces.IOpenFileDialog.InitialDirectory
        Get
            Return Nothing
        End Get
        Set(ByVal value As String)
        End Set
    End Property

    Public Property MultiSelect() As Boolean Implements Interfaces.IOpenFileDialog.MultiSelect
        Get
            Return True
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

    Public Property RestoreDirectory() As Boolean Implements Interfaces.IOpenFileDialog.RestoreDirectory
        Get
            Return True
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

    Public Property SupportMultiDottedExtensions() As Boolean Implements Interfaces.IOpenFileDialog.SupportMultiDottedExtensions
        Get
            Return True
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

    Public Property Tag() As Object Implements Interfaces.IOpenFileDialog.Tag
        Get
            Return Nothing
        End Get
        Set(ByVal value As Object)
        End Set
    End Property

    Public Property Title() As String Implements Interfaces.IOpenFileDialog.Title
        Get
            Return Nothing
        End Get
        Set(ByVal value As String)
        End Set
    End Property

    Public Property ValidateNames() As Boolean Implements Interfaces.IOpenFileDialog.ValidateNames
        Get
            Return True
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

    ''' <summary>
    ''' With no Return statement this yields the default DialogResult, None, and shows no window, so
    ''' callers testing for OK always take the not-OK path.
    ''' </summary>
    Public Function ShowDialog(ByVal owner As System.Windows.Forms.IWin32Window) As System.Windows.Forms.DialogResult Implements Interfaces.IOpenFileDialog.ShowDialog

    End Function

    Public Sub Reset() Implements Interfaces.IOpenFileDialog.Reset

    End Sub

    ''' <summary>
    ''' disposedValue is set on every call, so only the first call can reach the disposing branch.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then

            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    Private disposedValue As Boolean

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        ' Keeps a finalizer from running the cleanup again after Dispose(True).
        GC.SuppressFinalize(Me)
    End Sub
#End Region


End Class
End Namespace
