Imports System.ComponentModel

''' <summary>
''' 可缩放的<see cref="PictureBox"/>
''' </summary>
Public Class ZoomablePictureBox : Inherits PictureBox
    ''' <summary>
    ''' Backing fields for Zoom, the two offsets and their maxima.
    ''' </summary>
    Private m_Zoom As Integer
    Private m_OffsetX As Integer
    Private m_OffsetY As Integer
    Private m_MaxOffsetX As Integer
    Private m_MaxOffsetY As Integer

    ''' <summary>
    ''' Each of the five properties has a matching Changed event and an overridable On...Changed
    ''' method that subclasses can override.
    ''' </summary>
    Public Event ZoomChanged As EventHandler

    Public Event OffsetXChanged As EventHandler

    Public Event OffsetYChanged As EventHandler

    Public Event MaxOffsetXChanged As EventHandler

    Public Event MaxOffsetYChanged As EventHandler

    Protected Overridable Sub OnZoomChanged(ByVal args As EventArgs)
        RaiseEvent ZoomChanged(Me, args)
    End Sub

    Protected Overridable Sub OnOffsetXChanged(ByVal args As EventArgs)
        RaiseEvent OffsetXChanged(Me, args)
    End Sub

    Protected Overridable Sub OnOffsetYChanged(ByVal args As EventArgs)
        RaiseEvent OffsetYChanged(Me, args)
    End Sub

    Protected Overridable Sub OnMaxOffsetXChanged(ByVal args As EventArgs)
        RaiseEvent MaxOffsetXChanged(Me, args)
    End Sub

    Protected Overridable Sub OnMaxOffsetYChanged(ByVal args As EventArgs)
        RaiseEvent MaxOffsetYChanged(Me, args)
    End Sub

    ''' <summary>
    ''' The designer treats 100 as the default and does not write it to form code. Any other
    ''' value is saved.
    ''' </summary>
    <Category("Zoom"), _
     DefaultValue(100), _
     Bindable(True)> _
    Public Property Zoom() As Integer
        Get
            Return m_Zoom
        End Get
        Set(ByVal Value As Integer)
            If Value <= 0 OrElse Value = m_Zoom Then Exit Property
            m_Zoom = Value
            OnZoomChanged(EventArgs.Empty)
            CheckOffset()
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' The designer omits 0 from form code, and the same applies to OffsetY.
    ''' </summary>
    <Category("Zoom"), _
     DefaultValue(0), _
    Bindable(True)> _
    Public Property OffsetX() As Integer
        Get
            Return m_OffsetX
        End Get
        Set(ByVal Value As Integer)
            Value = Math.Max(0, Math.Min(Value, m_MaxOffsetX))
            If Value = m_OffsetX Then Exit Property
            m_OffsetX = Value
            OnOffsetXChanged(EventArgs.Empty)
            Invalidate()
        End Set
    End Property

    <Category("Zoom"), _
     DefaultValue(0), _
     Bindable(True)> _
     Public Property OffsetY() As Integer
        Get
            Return m_OffsetY
        End Get
        Set(ByVal Value As Integer)
            Value = Math.Max(0, Math.Min(Value, m_MaxOffsetY))
            If Value = m_OffsetY Then Exit Property
            m_OffsetY = Value
            OnOffsetYChanged(EventArgs.Empty)
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' MaxOffsetX and MaxOffsetY are hidden from designer serialization, so they are never
    ''' saved in form code. They remain bindable at run time.
    ''' </summary>
    <Category("Zoom"), _
     Bindable(True), _
     DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
     Public Property MaxOffsetX() As Integer
        Get
            Return m_MaxOffsetX
        End Get
        Set(ByVal Value As Integer)
            Value = Math.Max(0, Value)
            If Value = m_MaxOffsetX Then Exit Property
            m_MaxOffsetX = Value
            OnMaxOffsetXChanged(EventArgs.Empty)
            OffsetX = m_OffsetX
        End Set
    End Property

    <Category("Zoom"), _
     Bindable(True), _
     DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
     Public Property MaxOffsetY() As Integer
        Get
            Return m_MaxOffsetY
        End Get
        Set(ByVal Value As Integer)
            Value = Math.Max(0, Value)
            If Value = m_MaxOffsetY Then Exit Property
            m_MaxOffsetY = Value
            OnMaxOffsetYChanged(EventArgs.Empty)
            OffsetY = m_OffsetY
        End Set
    End Property

    ''' <summary>
    ''' Read-only and not serialized.
    ''' </summary>
    <Category("Zoom"), _
     DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
     Public ReadOnly Property VirtualImageSize() As Size
        Get
            If Me.Image Is Nothing Then Return Size.Empty
            Return New Size(CInt(Me.Image.Width * m_Zoom / 100), CInt(Me.Image.Height * m_Zoom / 100))
        End Get
    End Property

    Public Sub New()
        MyBase.New()
        m_Zoom = 100
        AddHandler Me.Resize, AddressOf ZoomablePictureBox_Resize
    End Sub

    Protected Overrides Sub OnPaint(ByVal pe As System.Windows.Forms.PaintEventArgs)
        If Me.Image Is Nothing Then
            MyBase.OnPaint(pe)
            Exit Sub
        End If
        Dim size As Size = VirtualImageSize
        pe.Graphics.DrawImage(Me.Image, New Rectangle(-m_OffsetX, -m_OffsetY, size.Width, size.Height))
    End Sub

    Private Sub CheckOffset()
        Dim size As Size = VirtualImageSize
        MaxOffsetX = size.Width - Me.ClientSize.Width
        MaxOffsetY = size.Height - Me.ClientSize.Height
    End Sub

    Private Sub ZoomablePictureBox_Resize(ByVal sender As Object, ByVal e As EventArgs)
        CheckOffset()
    End Sub

End Class
