Option Strict On

Imports System.Drawing
Imports System.Windows.Forms

Namespace DefaultUI

    ''''' <summary>
    ''''' Inverts the current value of a Boolean binding.
    ''''' </summary>
    Friend Class InvertedBinding
        Inherits Binding

        ''' <summary>
        ''' Both directions flip the value, so the control shows the opposite of the data source,
        ''' and edits are written back flipped again.
        ''' </summary>
        Public Sub New(ByVal propertyName As String, ByVal dataSource As Object, ByVal dataMember As String)
            MyBase.New(propertyName, dataSource, dataMember)
        End Sub

#Region "BaseClass Overrides"
        ''' <summary>
        ''' The base method is not called, so the Format event is never raised for this binding.
        ''' </summary>
        Protected Overrides Sub OnFormat(ByVal cevent As ConvertEventArgs)
            ' A Nothing value becomes False and then True. A DBNull value makes CBool throw
            ' InvalidCastException.
            cevent.Value = Not CBool(cevent.Value)
        End Sub

        Protected Overrides Sub OnParse(ByVal cevent As ConvertEventArgs)
            cevent.Value = Not CBool(cevent.Value)
        End Sub
#End Region

    End Class

    ''''' <summary>
    ''''' Sets a Boolean binding to true if the current value is not null.
    ''''' </summary>
    Friend Class IsNotNullBinding
        Inherits Binding

        Public Sub New(ByVal propertyName As String, ByVal dataSource As Object, ByVal dataMember As String)
            MyBase.New(propertyName, dataSource, dataMember)
        End Sub

#Region "BaseClass Overrides"
        Protected Overrides Sub OnFormat(ByVal cevent As ConvertEventArgs)
            ' DBNull and Nothing both count as unset. Any other value, including False or empty,
            ' gives True.
            cevent.Value = Not (IsDBNull(cevent.Value) OrElse cevent.Value Is Nothing)
        End Sub

        Protected Overrides Sub OnParse(ByVal cevent As ConvertEventArgs)
            ' False clears the value (DBNull). True cannot give a value back, so the data source
            ' keeps the one it holds.
            If CBool(cevent.Value) Then
                cevent.Value = BindingManagerBase.GetItemProperties().Find(BindingMemberInfo.BindingField, True).GetValue(BindingManagerBase.Current)
            Else
                cevent.Value = DBNull.Value
            End If
        End Sub
#End Region

    End Class

End Namespace
