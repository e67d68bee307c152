Imports System.Windows.Forms

Namespace DefaultUI
''' <summary>
''' Allows us to create a ISaveFileDialog implementation
''' by concretely implementing the ISaveFileDialog
''' described in the API assembly
''' </summary>
Public Class SaveFileDialogWrapper
  Implements Interfaces.ISaveFileDialog

  ''' <summary>
  ''' The wrapper owns this dialog. It is created in the constructor and disposed in Dispose(True),
  ''' and every member forwards straight to it, so all state lives there.
  ''' </summary>
  Private m_Dialog As SaveFileDialog

#Region "Forwarding Properties"
  ' Initializes a new instance of the System.Windows.Forms.SaveFileDialog class.
  Public Sub New()
    MyBase.New()
    ' Each wrapper creates its own dialog, so two wrappers never share settings or results.
    Me.m_Dialog = New SaveFileDialog()
  End Sub

  ' Gets or sets a value indicating whether the dialog box automatically adds an
  '  extension to a file name if the user omits the extension.
  Public Property AddExtension() As Boolean Implements Interfaces.ISaveFileDialog.AddExtension
    Get
      Return Me.m_Dialog.AddExtension
    End Get
    Set(ByVal value As Boolean)
      Me.m_Dialog.AddExtension = value
    End Set
  End Property

  ' Gets or sets a value indicating whether the dialog box displays a warning
  ' if the user specifies a file name that does not exist.
  Public Property CheckFileExists() As Boolean Implements Interfaces.ISaveFileDialog.CheckFileExists
    Get
      Return Me.m_Dialog.CheckFileExists
    End Get
    Set(ByVal value As Boolean)
      ' For a save dialog this defaults to False, since the file is usually meant to be new.
      Me.m_Dialog.CheckFileExists = value
    End Set
  End Property

  ' Gets or sets a value indicating whether the dialog box displays a warning
  ' if the user specifies a path that does not exist.
  Public Property CheckPathExists() As Boolean Implements Interfaces.ISaveFileDialog.CheckPathExists
    Get
      Return Me.m_Dialog.CheckPathExists
    End Get
    Set(ByVal value As Boolean)
      Me.m_Dialog.CheckPathExists = value
    End Set
  End Property

  'Gets or sets a value indicating whether the dialog box prompts the user
  ' for permission to create a file if the user specifies a file that does not
  ' exist.
  Public Property CreatePrompt() As Boolean Implements Interfaces.ISaveFileDialog.CreatePrompt
    Get
      Return Me.m_Dialog.CreatePrompt
    End Get
    Set(ByVal value As Boolean)
      Me.m_Dialog.CreatePrompt = value
    End Set
  End Property

  ' Gets or sets the default file name extension.
  Public Property DefaultExt() As String Implements Interfaces.ISaveFileDialog.DefaultExt
    Get
      Return Me.m_Dialog.DefaultExt
    End Get
    Set(ByVal value As String)
      ' The extension is appended only when AddExtension is True. A leading period in the value is
      ' dropped by the dialog.
      Me.m_Dialog.DefaultExt = value
    End Set
  End Property

  ' Gets or sets a value indicating whether this control will resolve links when
  ' used to select shortcut (.lnk) files.
  Public Property DereferenceLinks() As Boolean Implements Interfaces.ISaveFileDialog.DereferenceLinks
    Get
      Return Me.m_Dialog.DereferenceLinks
    End Get
    Set(ByVal value As Boolean)
      Me.m_Dialog.DereferenceLinks = value
    End Set
  End Property

  ' Gets or sets a string containing the file name selected in the file dialog
  ' box.
  Public Property FileName() As String Implements Interfaces.ISaveFileDialog.FileName
    Get
      ' This returns an empty string, not Nothing, when no file has been chosen.
      Return Me.m_Dialog.FileName
    End Get
    Set(ByVal value As String)
      Me.m_Dialog.FileName = value
    End Set
  End Property

  ' Gets the file names of all selected files in the dialog box.
  Public ReadOnly Property FileNames() As String() Implements Interfaces.ISaveFileDialog.FileNames
    Get
      ' A save dialog selects a single file, so this holds at most one name.
      Return Me.m_Dialog.FileNames
    End Get
  End Property

  ' Gets or sets the current file name filter string, which determines the choices
  ' that appear in the "Save as file type" or "Files of type" box in the dialog
  ' box.
  Public Property Filter() As String Implements Interfaces.ISaveFileDialog.Filter
    Get
      Return Me.m_Dialog.Filter
    End Get
    Set(ByVal value As String)
      ' The value must come in description|pattern pairs, such as "Text files|*.txt|All
      ' files|*.*". A malformed value throws ArgumentException.
      Me.m_Dialog.Filter = value
    End Set
  End Property

  ' Gets or sets the index of the filter currently selected in the file dialog
  ' box.
  Public Property FilterIndex() As Integer Implements Interfaces.ISaveFileDialog.FilterIndex
    Get
      Return Me.m_Dialog.FilterIndex
    End Get
    Set(ByVal value As Integer)
      ' This index is 1-based: 1 selects the first description|pattern pair of Filter.
      Me.m_Dialog.FilterIndex = value
    End Set
  End Property

  ' Gets or sets the initial directory displayed by the file dialog box.
  Public Property InitialDirectory() As String Implements Interfaces.ISaveFileDialog.InitialDirectory
    Get
      Return Me.m_Dialog.InitialDirectory
    End Get
    Set(ByVal value As String)
      Me.m_Dialog.InitialDirectory = value
    End Set
  End Property

  ' Gets or sets a value indicating whether the Save As dialog box displays a
  ' warning if the user specifies a file name that already exists.
  Public Property OverwritePrompt() As Boolean Implements Interfaces.ISaveFileDialog.OverwritePrompt
    Get
      Return Me.m_Dialog.OverwritePrompt
    End Get
    Set(ByVal value As Boolean)
      ' This defaults to True, so the user confirms before an existing file is replaced.
      Me.m_Dialog.OverwritePrompt = value
    End Set
  End Property

  ' Gets or sets a value indicating whether the dialog box restores the current
  ' directory to the original value if the user changed the directory while searching
  ' for files.
  Public Property RestoreDirectory() As Boolean Implements Interfaces.ISaveFileDialog.RestoreDirectory
    Get
      Return Me.m_Dialog.RestoreDirectory
    End Get
    Set(ByVal value As Boolean)
      Me.m_Dialog.RestoreDirectory = value
    End Set
  End Property

  ' Gets or sets a value that determines whether the <see "cref="m:System.IO.Path.GetExtension">
  ' </see>, <see "cref="m:System.IO.Path.GetFileNameWithoutExtension">
  ' </see>, and <see "cref="m:System.IO.Path.ChangeExtension">
  ' </see> methods, when used to affect file names in the Open and the Save As
  ' dialog boxes, retain all extensions (True) or only the extension following
  ' the final period in a file name (False).
  Public Property SupportMultiDottedExtensions() As Boolean Implements Interfaces.ISaveFileDialog.SupportMultiDottedExtensions
    Get
      Return Me.m_Dialog.SupportMultiDottedExtensions
    End Get
    Set(ByVal value As Boolean)
      Me.m_Dialog.SupportMultiDottedExtensions = value
    End Set
  End Property

  ' Gets or sets an object that contains data about the control.
  Public Property Tag() As Object Implements Interfaces.ISaveFileDialog.Tag
    Get
      Return Me.m_Dialog.Tag
    End Get
    Set(ByVal value As Object)
      ' The value is held by the wrapped dialog and lives as long as that dialog does.
      Me.m_Dialog.Tag = value
    End Set
  End Property

  ' Gets or sets the file dialog box title.
  Public Property Title() As String Implements Interfaces.ISaveFileDialog.Title
    Get
      Return Me.m_Dialog.Title
    End Get
    Set(ByVal value As String)
      Me.m_Dialog.Title = value
    End Set
  End Property

  ' Gets or sets a value indicating whether the dialog box accepts only valid
  ' Win32 file names.
  Public Property ValidateNames() As Boolean Implements Interfaces.ISaveFileDialog.ValidateNames
    Get
      Return Me.m_Dialog.ValidateNames
    End Get
    Set(ByVal value As Boolean)
      Me.m_Dialog.ValidateNames = value
    End Set
  End Property
#End Region

  ' Runs a common dialog box with the specified owner.
  Public Function ShowDialog(ByVal owner As System.Windows.Forms.IWin32Window) As System.Windows.Forms.DialogResult Implements Interfaces.ISaveFileDialog.ShowDialog
    ' This is modal and blocks until the dialog closes. Read FileName only when the result is OK.
    Return Me.m_Dialog.ShowDialog(owner)
  End Function

  ' Resets all options to their default values.
  Public Sub Reset() Implements Interfaces.ISaveFileDialog.Reset
    ' Every forwarded option returns to the dialog's defaults, including FileName and Filter.
    Me.m_Dialog.Reset()
  End Sub

#Region "IDisposable Support"
  Private disposedValue As Boolean ' To detect redundant calls
  ' Releases the unmanaged resources used by the dialog and optionally releases
  ' the managed resources.
  Protected Overridable Sub Dispose(ByVal disposing As Boolean)
    ' The dialog is disposed only when the first call passes True. Any later call does nothing.
    If Not Me.disposedValue Then
      If disposing Then
        Me.m_Dialog.Dispose()
      End If
    End If
    Me.disposedValue = True
  End Sub

  ' This code added by Visual Basic to correctly implement the disposable pattern.
  Public Sub Dispose() Implements IDisposable.Dispose
    ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
    Dispose(True)
    ' There is no finalizer here. This call stops a finalizer added by a subclass from running
    ' after an explicit Dispose.
    GC.SuppressFinalize(Me)
  End Sub
#End Region

End Class
End Namespace
