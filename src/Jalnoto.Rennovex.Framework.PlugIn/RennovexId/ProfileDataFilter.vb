' Plugs the profile table filter editor into the designer interface. EditFilter opens
' ProfileFilterEditor modally for the given profile configuration, and the dialog itself writes
' the selection into the profile. The caller learns only whether the user confirmed. Name and
' Description are read from resources.
Imports Jalnoto.Rennovex.Framework.Core
Imports Jalnoto.Rennovex.Framework.Core.Interfaces
Imports Jalnoto.Rennovex.Framework.Common
Imports System.Windows.Forms

Namespace RennovexId
Public Class ProfileDataFilter
    Implements IDataFilterDesigner
    Implements IDisposable

    Public Function EditFilter(owner As System.Windows.Forms.IWin32Window, profile As Framework.Core.ProfileConfiguration) As Boolean Implements Framework.Core.Interfaces.IDataFilterDesigner.EditFilter
        Dim ret As Boolean = False
        Using dlg As ProfileFilterEditor = New ProfileFilterEditor(profile)
            ' Only OK counts as an edit. Cancel or closing the window returns False, and the
            ' dialog is disposed in both cases.
            If dlg.ShowDialog(owner) = DialogResult.OK Then
                ret = True
            End If
        End Using
        Return ret
    End Function

    Public ReadOnly Property Description As String Implements Framework.Core.Interfaces.IDataFilterDesigner.Description
        Get
            Return My.Resources.RennovexId_ProfileDataFilter_Description
        End Get
    End Property

    Public ReadOnly Property Name As String Implements Framework.Core.Interfaces.IDataFilterDesigner.Name
        Get
            Return My.Resources.RennovexId_ProfileDataFilter_Name
        End Get
    End Property

    ''' <summary>
    ''' Set by the first Dispose call and kept afterwards.
    ''' </summary>
    Private disposedValue As Boolean ' To detect redundant Dispose calls

    ' IDisposable
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
End Namespace
