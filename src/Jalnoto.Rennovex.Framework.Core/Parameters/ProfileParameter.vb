Imports Jalnoto.Rennovex.Framework.Core.Interfaces

Namespace Parameters

  ''' <summary>
  ''' A parameter that a plug-in (owner) declares for the profile, with the type of its value.
  ''' It has no default value; its description names the plug-in.
  ''' </summary>
  Public Class ProfileParameter
    Inherits DefaultParameter

    Public Sub New(ByVal owner As Object, ByVal name As String, ByVal valueType As Type)
      MyBase.New(name, If(TypeOf owner Is IPlugIn, DirectCast(owner, IPlugIn).Name & ": " & name, name), Nothing)
    End Sub

  End Class

End Namespace
