Imports System.Drawing
Imports System.Collections.Generic

Namespace DefaultUI
''' <summary>
''' Proxy to allow a control like basic contextmenu's 
''' menu item's "enabled" functionality to be bound to
''' the property of some model object
''' </summary>
Public Class ToolStripItemBindingProxy
    Inherits Control


  ''' <summary>
  ''' This guard is needed because setting an item's Enabled raises EnabledChanged, which calls
  ''' SyncModels again. Without the flag that would recurse.
  ''' </summary>
  Private m_Changing As Boolean
  Private m_Controls As List(Of ToolStripItem)
  Private m_ProxyEnabled As Boolean
  Public Event ProxyEnabledChanged As EventHandler

  Protected Overridable Sub OnProxyEnabledChanged(ByVal e As EventArgs)
    RaiseEvent ProxyEnabledChanged(Me, e)
  End Sub

#Region ".ctors"

  Public Sub New(ByVal ctrl As ToolStripItem)
    MyBase.New()
    Me.AddControl(ctrl)
  End Sub

  Public Sub New(ByVal ctrl1 As ToolStripItem, ByVal ctrl2 As ToolStripItem)
    MyBase.New()
    Me.AddControl(ctrl1)
    Me.AddControl(ctrl2)
  End Sub

  Public Sub New(ByVal ctrl1 As ToolStripItem, ByVal ctrl2 As ToolStripItem, ByVal ctrl3 As ToolStripItem)
    MyBase.New()
    Me.AddControl(ctrl1)
    Me.AddControl(ctrl2)
    Me.AddControl(ctrl3)
  End Sub

  Public Sub New(ByVal controls As IList(Of ToolStripItem))
    MyBase.New()
    For Each ctrl As ToolStripItem In controls
      Me.AddControl(ctrl)
    Next
  End Sub

#End Region


  Public Property ProxyEnabled() As Boolean
    Get
      Return Me.m_ProxyEnabled
    End Get
    Set(ByVal value As Boolean)
      ' The change is measured before assignment, so the event fires only on a real change.
      ' SyncModels still runs every time and pushes the value to all items.
      Dim change As Boolean = Me.ProxyEnabled <> value

      Me.m_ProxyEnabled = value
      Me.SyncModels()

      If change Then
        Me.OnProxyEnabledChanged(EventArgs.Empty)
      End If
    End Set
  End Property

  Protected Overridable Sub AddControl(ByVal ctrl As ToolStripItem)

    If Me.m_Controls Is Nothing Then Me.m_Controls = New List(Of ToolStripItem)()

    ' Duplicates are ignored, so each item gets the handler only once. A Nothing item throws at
    ' AddHandler.
    If Not Me.m_Controls.Contains(ctrl) Then

      AddHandler ctrl.EnabledChanged, AddressOf Me.ModelEnabledChanged

      Me.m_Controls.Add(ctrl)

    End If

  End Sub

  Protected Overridable Sub SyncModels()

    If Me.m_Changing Then Exit Sub

    Me.m_Changing = True

    If Me.m_Controls IsNot Nothing Then

      For Each ctrl As ToolStripItem In Me.m_Controls
        ctrl.Enabled = Me.ProxyEnabled
      Next
    End If
    Me.m_Changing = False

  End Sub

#Region "System.Windows.Forms.Control event handling"

  ''' <summary>
  ''' An outside change to an item's Enabled is overwritten at once with ProxyEnabled, so the proxy
  ''' value always wins.
  ''' </summary>
  Private Sub ModelEnabledChanged(ByVal sender As Object, ByVal e As EventArgs)
    Me.SyncModels()
  End Sub

#End Region

End Class
End Namespace
