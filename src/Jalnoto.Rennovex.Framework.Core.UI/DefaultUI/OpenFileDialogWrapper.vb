Imports Jalnoto.Rennovex.Framework.Core.Interfaces

Namespace DefaultUI
''' <summary>
''' Exposes a Windows Forms OpenFileDialog through IOpenFileDialog; every member forwards to
''' m_Dialog, which the wrapper creates and disposes.
''' </summary>
Public Class OpenFileDialogWrapper
    Implements IOpenFileDialog
    ''' <summary>
    ''' Assigned only in New and never replaced, so every member reads and writes this one dialog
    ''' for the wrapper's whole life.
    ''' </summary>
    Private m_Dialog As OpenFileDialog

    ''' <summary>
    ''' No settings are taken here, so every property starts at the OpenFileDialog default until a
    ''' caller sets it.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ' Each wrapper owns its own dialog
        Me.m_Dialog = New OpenFileDialog()
    End Sub


    ''' <summary>
    ''' Each property reads and writes the dialog property of the same name (MultiSelect is the
    ''' dialog's Multiselect).
    ''' </summary>
    Public Property AddExtension() As Boolean Implements Interfaces.IOpenFileDialog.AddExtension
        Get
            Return Me.m_Dialog.AddExtension
        End Get
        Set(ByVal value As Boolean)
            Me.m_Dialog.AddExtension = value
        End Set
    End Property

    Public Property CheckFileExists() As Boolean Implements Interfaces.IOpenFileDialog.CheckFileExists
        Get
            Return Me.m_Dialog.CheckFileExists
        End Get
        Set(ByVal value As Boolean)
            Me.m_Dialog.CheckFileExists = value
        End Set
    End Property

    Public Property CheckPathExists() As Boolean Implements Interfaces.IOpenFileDialog.CheckPathExists
        Get
            Return Me.m_Dialog.CheckPathExists
        End Get
        Set(ByVal value As Boolean)
            Me.m_Dialog.CheckPathExists = value
        End Set
    End Property

    Public Property DefaultExt() As String Implements Interfaces.IOpenFileDialog.DefaultExt
        Get
            Return Me.m_Dialog.DefaultExt
        End Get
        Set(ByVal value As String)
            Me.m_Dialog.DefaultExt = value
        End Set
    End Property

    Public Property DereferenceLinks() As Boolean Implements Interfaces.IOpenFileDialog.DereferenceLinks
        Get
            Return Me.m_Dialog.DereferenceLinks
        End Get
        Set(ByVal value As Boolean)
            Me.m_Dialog.DereferenceLinks = value
        End Set
    End Property

    ''' <summary>
    ''' Holds the chosen path after OK; when several files are picked it is the first of FileNames.
    ''' </summary>
    Public Property FileName() As String Implements Interfaces.IOpenFileDialog.FileName
        Get
            Return Me.m_Dialog.FileName
        End Get
        Set(ByVal value As String)
            Me.m_Dialog.FileName = value
        End Set
    End Property

    ''' <summary>
    ''' Read-only because the dialog fills it when the user confirms; with MultiSelect False it
    ''' holds at most one path.
    ''' </summary>
    Public ReadOnly Property FileNames() As String() Implements Interfaces.IOpenFileDialog.FileNames
        Get
            Return Me.m_Dialog.FileNames
        End Get
    End Property

    ''' <summary>
    ''' The string alternates description and pattern separated by bars, for example
    ''' "Text|*.txt|All|*.*" gives two choices.
    ''' </summary>
    Public Property Filter() As String Implements Interfaces.IOpenFileDialog.Filter
        Get
            Return Me.m_Dialog.Filter
        End Get
        Set(ByVal value As String)
            Me.m_Dialog.Filter = value
        End Set
    End Property

    ''' <summary>
    ''' The index is 1-based, so with the filter "Text|*.txt|All|*.*" a value of 2 preselects the
    ''' All choice.
    ''' </summary>
    Public Property FilterIndex() As Integer Implements Interfaces.IOpenFileDialog.FilterIndex
        Get
            Return Me.m_Dialog.FilterIndex
        End Get
        Set(ByVal value As Integer)
            Me.m_Dialog.FilterIndex = value
        End Set
    End Property

    Public Property InitialDirectory() As String Implements Interfaces.IOpenFileDialog.InitialDirectory
        Get
            Return Me.m_Dialog.InitialDirectory
        End Get
        Set(ByVal value As String)
            Me.m_Dialog.InitialDirectory = value
        End Set
    End Property

    ''' <summary>
    ''' Only when this is True can FileNames hold more than one path after OK.
    ''' </summary>
    Public Property MultiSelect() As Boolean Implements Interfaces.IOpenFileDialog.MultiSelect
        Get
            Return Me.m_Dialog.Multiselect
        End Get
        Set(ByVal value As Boolean)
            Me.m_Dialog.Multiselect = value
        End Set
    End Property

    Public Property RestoreDirectory() As Boolean Implements Interfaces.IOpenFileDialog.RestoreDirectory
        Get
            Return Me.m_Dialog.RestoreDirectory
        End Get
        Set(ByVal value As Boolean)
            Me.m_Dialog.RestoreDirectory = value
        End Set
    End Property

    Public Property SupportMultiDottedExtensions() As Boolean Implements Interfaces.IOpenFileDialog.SupportMultiDottedExtensions
        Get
            Return Me.m_Dialog.SupportMultiDottedExtensions
        End Get
        Set(ByVal value As Boolean)
            Me.m_Dialog.SupportMultiDottedExtensions = value
        End Set
    End Property

    ''' <summary>
    ''' The dialog only stores this object and never reads it, so callers can attach their own data.
    ''' </summary>
    Public Property Tag() As Object Implements Interfaces.IOpenFileDialog.Tag
        Get
            Return Me.m_Dialog.Tag
        End Get
        Set(ByVal value As Object)
            Me.m_Dialog.Tag = value
        End Set
    End Property

    Public Property Title() As String Implements Interfaces.IOpenFileDialog.Title
        Get
            Return Me.m_Dialog.Title
        End Get
        Set(ByVal value As String)
            Me.m_Dialog.Title = value
        End Set
    End Property

    Public Property ValidateNames() As Boolean Implements Interfaces.IOpenFileDialog.ValidateNames
        Get
            Return Me.m_Dialog.ValidateNames
        End Get
        Set(ByVal value As Boolean)
            Me.m_Dialog.ValidateNames = value
        End Set
    End Property

    ''' <summary>
    ''' Shows the dialog modally over owner.
    ''' </summary>
    Public Function ShowDialog(ByVal owner As System.Windows.Forms.IWin32Window) As System.Windows.Forms.DialogResult Implements Interfaces.IOpenFileDialog.ShowDialog
        ' The result is passed through unchanged; callers should read FileName or FileNames only
        ' when it is OK, and settings changed between calls apply at the next show.
        Return Me.m_Dialog.ShowDialog(owner)
    End Function

    ''' <summary>
    ''' The wrapper keeps no copies of the settings, so after this every getter reports the dialog
    ''' defaults.
    ''' </summary>
    Public Sub Reset() Implements Interfaces.IOpenFileDialog.Reset
        Me.m_Dialog.Reset()
    End Sub

    ''' <summary>
    ''' disposedValue is set on every call, so only the first call can reach the disposing branch.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Guards against disposing the dialog twice when Dispose is called more than once.
        If Not Me.disposedValue Then
            ' Only the public Dispose passes True here; with False the dialog is left untouched.
            If disposing Then
                Me.m_Dialog.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ''' <summary>
    ''' False until the first call to Dispose(Boolean).
    ''' </summary>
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
