Imports Jalnoto.Rennovex.Framework.Core.Interfaces

Namespace Parameters

  ''' <summary>
  ''' A parameter that a plug-in declares for the profile, with the type of its value.
  ''' </summary>
  Public Class ProfileParameter
    Implements IParameter

    Private ReadOnly m_Owner As Object
    Private ReadOnly m_Name As String
    Private ReadOnly m_ValueType As Type

    Public Sub New(ByVal owner As Object, ByVal name As String, ByVal valueType As Type)
      If name Is Nothing Then Throw New ArgumentNullException("name")
      m_Owner = owner
      m_Name = name
      m_ValueType = If(valueType, GetType(String))
    End Sub

    ''' <summary>
    ''' The plug-in that declares the parameter.
    ''' </summary>
    Public ReadOnly Property Owner As Object
      Get
        Return m_Owner
      End Get
    End Property

    Public ReadOnly Property ValueType As Type
      Get
        Return m_ValueType
      End Get
    End Property

    Public Overridable ReadOnly Property Name As String Implements IParameter.Name
      Get
        Return m_Name
      End Get
    End Property

    Public Overridable ReadOnly Property Description As String Implements IParameter.Description
      Get
        Dim plugIn As IPlugIn = TryCast(m_Owner, IPlugIn)
        If plugIn Is Nothing Then Return m_Name
        Return plugIn.Name & ": " & m_Name
      End Get
    End Property

    ''' <summary>
    ''' No default value: an unset parameter has the empty string.
    ''' </summary>
    Public Overridable ReadOnly Property DefaultValue As String Implements IParameter.DefaultValue
      Get
        Return Nothing
      End Get
    End Property

  End Class

End Namespace
