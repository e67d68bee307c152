Imports Jalnoto.Rennovex.Framework.Core.Interfaces

Namespace DefaultUI
''' <summary>
''' Exposes a Windows Forms FolderBrowserDialog through IFolderBrowserDialog.
''' </summary>
Public Class FolderBrowserWrapper
    Implements IFolderBrowserDialog
    ''' <summary>
    ''' Created on first use by PathChooser and released by Dispose, so a wrapper whose dialog was
    ''' never touched holds no dialog at all.
    ''' </summary>
    Private m_PathChooser As System.Windows.Forms.FolderBrowserDialog


#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Only the first Dispose call does anything; later calls find disposedValue set.
        If Not Me.disposedValue Then
            ' With disposing False nothing is released here, and a dialog that was never created
            ' needs no disposal.
            If disposing AndAlso m_PathChooser IsNot Nothing Then
                m_PathChooser.Dispose()
                ' With the field cleared, a member called after Dispose does not reach the
                ' disposed dialog; PathChooser builds a fresh one instead.
                m_PathChooser = Nothing
            End If

        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Dieser Code wird von Visual Basic hinzugefügt, um das Dispose-Muster richtig zu implementieren.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Ändern Sie diesen Code nicht. Fügen Sie oben in Dispose(ByVal disposing As Boolean) Bereinigungscode ein.
        Dispose(True)
        ' Tells the runtime not to finalize this object, as Dispose(True) has already run.
        GC.SuppressFinalize(Me)
    End Sub

#End Region
#End Region

#Region "IFolderBrowserDialog Members"
    ''' <summary>
    ''' Every interface member goes through this getter, so Description, RootFolder, SelectedPath
    ''' and ShowNewFolderButton set before ShowDialog configure the same instance that is then
    ''' shown.
    ''' </summary>
    Private ReadOnly Property PathChooser() As System.Windows.Forms.FolderBrowserDialog
        Get
            If m_PathChooser Is Nothing Then
                m_PathChooser = New System.Windows.Forms.FolderBrowserDialog
            End If
            Return m_PathChooser
        End Get
    End Property
    Public Property Description() As String Implements Jalnoto.Rennovex.Framework.Core.Interfaces.IFolderBrowserDialog.Description
        Get
            Return PathChooser.Description
        End Get
        Set(ByVal value As String)
            PathChooser.Description = value

        End Set
    End Property

    ''' <summary>
    ''' The owner is passed straight to the dialog and its result is returned unchanged, so callers
    ''' compare it with DialogResult.OK themselves.
    ''' </summary>
    Public Overloads Function ShowDialog(ByVal owner As System.Windows.Forms.IWin32Window) As System.Windows.Forms.DialogResult Implements Jalnoto.Rennovex.Framework.Core.Interfaces.IFolderBrowserDialog.ShowDialog
        Return PathChooser.ShowDialog(owner)
    End Function

    Public Property RootFolder() As System.Environment.SpecialFolder Implements Jalnoto.Rennovex.Framework.Core.Interfaces.IFolderBrowserDialog.RootFolder
        Get
            Return PathChooser.RootFolder
        End Get
        Set(ByVal value As System.Environment.SpecialFolder)
            PathChooser.RootFolder = value

        End Set
    End Property

    ''' <summary>
    ''' Reads and writes the dialog's own value, so a path set before ShowDialog is its starting
    ''' selection and a read afterwards gives the folder the dialog holds.
    ''' </summary>
    Public Property SelectedPath() As String Implements Jalnoto.Rennovex.Framework.Core.Interfaces.IFolderBrowserDialog.SelectedPath
        Get
            Return PathChooser.SelectedPath
        End Get
        Set(ByVal value As String)
            PathChooser.SelectedPath = value
        End Set
    End Property

    Public Property ShowNewFolderButton() As Boolean Implements Jalnoto.Rennovex.Framework.Core.Interfaces.IFolderBrowserDialog.ShowNewFolderButton
        Get
            Return PathChooser.ShowNewFolderButton
        End Get
        Set(ByVal value As Boolean)
            PathChooser.ShowNewFolderButton = value

        End Set
    End Property

#End Region


 
End Class
End Namespace
