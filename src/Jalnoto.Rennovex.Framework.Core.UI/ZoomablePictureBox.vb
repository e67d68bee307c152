' Declares a PictureBox whose zoom, horizontal and vertical offsets, and upper bounds for those
' offsets are exposed as bindable properties in a "Zoom" designer category. Each of these five
' values has a private backing field, a Changed event and an overridable On method.
' VirtualImageSize is read-only. OnPaint is overridden, and a Resize handler is declared
' alongside.
Imports System.ComponentModel

''' <summary>
''' 可缩放的<see cref="PictureBox"/>
''' </summary>
Public Class ZoomablePictureBox : Inherits PictureBox
    Private m_Zoom As Integer
    Private m_OffsetX As Integer
    Private m_OffsetY As Integer
    Private m_MaxOffsetX As Integer
    Private m_MaxOffsetY As Integer

    ''' <summary>
    ''' Each Changed event has a matching overridable On method, so a subclass can react by
    ''' overriding that method instead of subscribing to the event.
    ''' </summary>
    Public Event ZoomChanged As EventHandler

    Public Event OffsetXChanged As EventHandler

    Public Event OffsetYChanged As EventHandler

    Public Event MaxOffsetXChanged As EventHandler

    Public Event MaxOffsetYChanged As EventHandler

    Protected Overridable Sub OnZoomChanged(ByVal args As EventArgs)

    End Sub

    Protected Overridable Sub OnOffsetXChanged(ByVal args As EventArgs)

    End Sub

    Protected Overridable Sub OnOffsetYChanged(ByVal args As EventArgs)

    End Sub

    Protected Overridable Sub OnMaxOffsetXChanged(ByVal args As EventArgs)

    End Sub

    Protected Overridable Sub OnMaxOffsetYChanged(ByVal args As EventArgs)

    End Sub

    ''' <summary>
    ''' DefaultValue(100) only affects designer serialization and the property grid's reset, so a
    ''' Zoom of 100 is not written into the generated designer code.
    ''' </summary>
    <Category("Zoom"), _
     DefaultValue(100), _
     Bindable(True)> _
    Public Property Zoom() As Integer
        Get

        End Get
        Set(ByVal Value As Integer)

        End Set
    End Property

    <Category("Zoom"), _
     DefaultValue(0), _
    Bindable(True)> _
    Public Property OffsetX() As Integer
        Get

        End Get
        Set(ByVal Value As Integer)

        End Set
    End Property

    <Category("Zoom"), _
     DefaultValue(0), _
     Bindable(True)> _
     Public Property OffsetY() As Integer
        Get

        End Get
        Set(ByVal Value As Integer)

        End Set
    End Property

    ''' <summary>
    ''' Hidden keeps MaxOffsetX out of the designer-generated code, so its value is only ever set at
    ''' run time.
    ''' </summary>
    <Category("Zoom"), _
     Bindable(True), _
     DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
     Public Property MaxOffsetX() As Integer
        Get

        End Get
        Set(ByVal Value As Integer)

        End Set
    End Property

    <Category("Zoom"), _
     Bindable(True), _
     DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
     Public Property MaxOffsetY() As Integer
        Get

        End Get
        Set(ByVal Value As Integer)

        End Set
    End Property

    <Category("Zoom"), _
     DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)> _
     Public ReadOnly Property VirtualImageSize() As Size
        Get

        End Get
    End Property

    Protected Overrides Sub OnPaint(ByVal pe As System.Windows.Forms.PaintEventArgs)

    End Sub

    Private Sub CheckOffset()

    End Sub

    Private Sub ZoomablePictureBox_Resize(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

End Class
