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
  ''' SyncControls again. Without the flag that would recurse.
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
      ' SyncControls still runs every time and pushes the value to all items.
      Dim change As Boolean = Me.ProxyEnabled <> value

      Me.m_ProxyEnabled = value
      Me.SyncControls()

      If change Then
        Me.OnProxyEnabledChanged(EventArgs.Empty)
      End If
    End Set
  End Property

  Private m_Source As Object
  Private m_Member As String

  ''' <summary>
  ''' Binds ProxyEnabled to the Boolean member of dataSource; it follows the source's
  ''' PropertyChanged events. A missing source disables the items.
  ''' </summary>
  Public Sub Bind(ByVal dataSource As Object, ByVal dataMember As String)
    If TypeOf Me.m_Source Is System.ComponentModel.INotifyPropertyChanged Then
      RemoveHandler DirectCast(Me.m_Source, System.ComponentModel.INotifyPropertyChanged).PropertyChanged, AddressOf Me.Source_PropertyChanged
    End If

    Me.m_Source = dataSource
    Me.m_Member = dataMember

    If TypeOf dataSource Is System.ComponentModel.INotifyPropertyChanged Then
      AddHandler DirectCast(dataSource, System.ComponentModel.INotifyPropertyChanged).PropertyChanged, AddressOf Me.Source_PropertyChanged
    End If

    Me.ReadSource()
  End Sub

  Private Sub ReadSource()
    Dim value As Boolean = False
    If Me.m_Source IsNot Nothing Then
      Dim p As System.ComponentModel.PropertyDescriptor = System.ComponentModel.TypeDescriptor.GetProperties(Me.m_Source).Find(Me.m_Member, True)
      If p IsNot Nothing Then value = CBool(p.GetValue(Me.m_Source))
    End If
    Me.ProxyEnabled = value
  End Sub

  Private Sub Source_PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs)
    If String.IsNullOrEmpty(e.PropertyName) OrElse String.Equals(e.PropertyName, Me.m_Member, StringComparison.OrdinalIgnoreCase) Then
      Me.ReadSource()
    End If
  End Sub

  Protected Overridable Sub AddControl(ByVal ctrl As ToolStripItem)

    If Me.m_Controls Is Nothing Then Me.m_Controls = New List(Of ToolStripItem)()

    ' Duplicates are ignored, so each item gets the handler only once. A Nothing item throws at
    ' AddHandler.
    If Not Me.m_Controls.Contains(ctrl) Then

      AddHandler ctrl.EnabledChanged, AddressOf Me.Control_EnabledChanged

      Me.m_Controls.Add(ctrl)

    End If

  End Sub

  Protected Overridable Sub SyncControls()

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
  Private Sub Control_EnabledChanged(ByVal sender As Object, ByVal e As EventArgs)
    Me.SyncControls()
  End Sub

#End Region

End Class
End Namespace
