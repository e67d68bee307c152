Imports System
Imports System.IO
Imports System.Windows.Forms
Imports System.Data

Namespace ErrorUI
   ''' <summary>
   ''' Export handler for writing error information to a file
   ''' </summary>
   ''' <remarks></remarks>
   Public Class FileExport

      Inherits AbstractExport

      Implements IDisposable

#Region "Constructors"

      ''' <summary>
      ''' Standard constructor
      ''' </summary>
      ''' <remarks></remarks>
      Public Sub New()
         MyBase.New()
      End Sub

      ''' <summary>
      ''' Fully featured constructor
      ''' </summary>
      ''' <param name="displayText">The text that is shown in the user interface</param>
      ''' <remarks></remarks>
      Public Sub New(ByVal displayText As String)
         ' A null, empty or whitespace-only display text is replaced by "To File..." before it
         ' reaches the base constructor.
         MyBase.New(CheckDisplayText(displayText))
      End Sub

#End Region

#Region "Public Methods"

      ''' <summary>
      ''' Returns True only when the user confirmed the save dialog and the data set was written;
      ''' cancelling returns False and writes nothing.
      ''' </summary>
      Protected Overrides Function ExportSTA(ByVal owner As IWin32Window, ByVal ds As DataSet, ByVal ex As Exception) As Boolean

         ' Retrieve a reference to the file name
         Dim path As String = SaveToFile(owner, ds, Nothing)

         ' Check if the file has been saved
         Dim retVal As Boolean = Not String.IsNullOrEmpty(path)
         ' The dialog instance is reused across exports, so the chosen path stays preselected the
         ' next time it opens.
         If (retVal) Then
            m_SaveDialog.FileName = path
         End If

         ' Return true if a path has been selected
         Return retVal
      End Function

#End Region

#Region "Private Methods"

      ''' <summary>Returns displayText, or the default display text when it is blank</summary>
      ''' <param name="displayText">Text to be shown in the user interface</param>
      ''' <returns>String</returns>
      ''' <remarks></remarks>
      Private Shared Function CheckDisplayText(ByVal displayText As String) As String
         ' Check if the displayText is not defined
         If (Not String.IsNullOrEmpty(displayText) AndAlso (Not displayText.Trim = "")) Then
            Return displayText
         End If

         ' Return default value
         Return "To File..."
      End Function

      ''' <summary>Saves the data set to the specified file</summary>
      ''' <param name="owner">Owner window of Save file dialog</param>
      ''' <param name="ds">A DataSet containing the error information</param>
      ''' <param name="file">A FileInfo whose directory is used as initial directory</param>
      ''' <returns>String containing the path of the saved file</returns>
      Private Function SaveToFile(ByVal owner As IWin32Window, ByVal ds As DataSet, ByVal file As FileInfo) As String

         ' Setup name of the file
         If (m_SaveDialog Is Nothing) Then

            ' Create new dialog
            m_SaveDialog = New SaveFileDialog()
            ' The dialog is created once, on first export, and lives until Dispose; every file
            ' type is offered.
            With m_SaveDialog
               .Filter = "All files|*.*"
            End With
         End If

         ' Check if the file name can be defined
         If (file Is Nothing = False AndAlso file.DirectoryName Is Nothing = False) Then
            ' Only applied when a FileInfo with a directory is passed; ExportSTA passes Nothing,
            ' so the dialog keeps its own starting folder.
            m_SaveDialog.InitialDirectory = file.DirectoryName
         End If

         ' Show dialog
         If (m_SaveDialog.ShowDialog(owner) <> DialogResult.OK) Then
            ' Nothing tells ExportSTA that the user cancelled.
            Return Nothing
         End If

         ' Write the file
         ds.WriteXml(m_SaveDialog.FileName)
         ' IO errors from WriteXml are not caught here and reach the caller.
         Return m_SaveDialog.FileName
      End Function

#End Region


#Region "IDisposable implementation"

      Private m_SaveDialog As SaveFileDialog

      Private disposedValue As Boolean

      ''' <summary>Dispose active screens</summary>
      ''' <param name="disposing"></param>
      ''' <remarks></remarks>
      Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
         ' A second Dispose call finds disposedValue set and releases nothing.
         If Not Me.disposedValue Then
            If disposing Then

               ' Dispose of the save dialog
               If (Not m_SaveDialog Is Nothing) Then
                  m_SaveDialog.Dispose()
                  m_SaveDialog = Nothing
               End If
            End If


         End If
         Me.disposedValue = True
      End Sub

      ' If necessary, fully implement IDisposable.
      Public Overloads Sub Dispose() Implements IDisposable.Dispose
         ' Do not change this method. Put cleanup code in Dispose(ByVal disposing As Boolean) above.
         Me.Dispose(True)
         GC.SuppressFinalize(Me)
      End Sub

#End Region

   End Class
End Namespace
