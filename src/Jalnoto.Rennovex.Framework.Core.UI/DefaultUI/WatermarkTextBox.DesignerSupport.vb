Imports System.ComponentModel
Imports System.Windows.Forms

Namespace DefaultUI

    ''''' <summary>
    ''''' A TextBox that displays a watermark when it has no focus and its Text is empty.
    ''''' </summary>
    Partial Public Class WatermarkTextBox
        Inherits System.Windows.Forms.TextBox

        Private m_ButtonBounds As Rectangle

        ''' <summary>
        ''' The watermark fore color under the name the designers set (same as WatermarkForeColor).
        ''' </summary>
        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
        Public Property WatermarkColor() As Color
            Get
                Return Me.WatermarkForeColor
            End Get
            Set(ByVal value As Color)
                Me.WatermarkForeColor = value
            End Set
        End Property

        ''' <summary>
        ''' Area kept for a button inside the box; only stored.
        ''' </summary>
        Public Property ButtonBounds() As Rectangle
            Get
                Return m_ButtonBounds
            End Get
            Set(ByVal value As Rectangle)
                m_ButtonBounds = value
            End Set
        End Property

        ''' <summary>
        ''' The other half of the nested attribute: the category name is resolved by GetCategoryAttribute.
        ''' </summary>
        Partial Private NotInheritable Class RedirectCategoryAttribute
            Inherits CategoryAttribute

            Public Sub New(ByVal category As String)
                MyBase.New(GetCategoryAttribute(category))
            End Sub

        End Class

        ''''' <summary>
        ''''' A custom DefaultValueAttribute to take the place of a custom
        ''''' DefaultPropertyAttribute.
        ''''' </summary>
        ''''' <remarks>
        ''''' If a DefaultPropertyAttribute were used, a custom UITypeEditor 
        ''''' would have to be used in order to properly display the custom
        ''''' property in the Properties window.  By overriding the 
        ''''' DefaultValueAttribute and pointing it to the default property, we
        ''''' can display it in the Properties window without having to create
        ''''' a custom UITypeEditor.
        ''''' </remarks>
        Private NotInheritable Class DefaultPropertyAttribute
            Inherits DefaultValueAttribute

            ''' <summary>
            ''' Takes its default from another property's DefaultValueAttribute instead of a
            ''' literal, so the two defaults stay equal.
            ''' </summary>
            Public Sub New(ByVal propertyName As String)
                MyBase.New(GetPropertyValue(propertyName))
            End Sub

            Private Shared Function GetPropertyValue(ByVal propertyName As String) As Object
                Dim value As Object = Nothing
                Dim currentAttribute As Attribute
                ' Inside WatermarkTextBox, the name DefaultPropertyAttribute resolves to this
                ' nested class and not the System.ComponentModel one. The lookup runs each time an
                ' attribute instance is built.
                Dim properties As PropertyDescriptorCollection = System.ComponentModel.TypeDescriptor.GetProperties(GetType(WatermarkTextBox))

                'Get the default property
                Dim pd As PropertyDescriptor = properties(propertyName)
                If pd IsNot Nothing Then
                    'Get the DefaultValueAttribute
                    currentAttribute = pd.Attributes(GetType(DefaultValueAttribute))

                    'Return the default property's value
                    If currentAttribute IsNot Nothing Then
                        value = CType(currentAttribute, DefaultValueAttribute).Value
                    End If
                End If

                ' Gives Nothing when the named property does not exist or has no
                ' DefaultValueAttribute.
                Return value
            End Function

        End Class

    End Class

End Namespace
