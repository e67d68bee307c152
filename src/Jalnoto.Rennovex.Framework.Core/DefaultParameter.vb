' Stores a parameter's name, description and default value as given to the constructor and returns
' them unchanged through the IParameter properties, which derived classes may override to supply
' other values.
Imports Jalnoto.Rennovex.Framework.Core.Interfaces

''' <summary>
''' Represents default parameter information.
''' </summary>
''' <remarks>The default value property return the specified string.</remarks>
Public Class DefaultParameter
  Implements IParameter

#Region " Fields "

  Private m_DefaultValue As String
  Private m_Description As String
  Private m_Name As String

#End Region

#Region " Construction "

  ''' <summary>
  ''' No argument is checked, so Nothing is kept as given; when such a parameter is declared but
  ''' unassigned, the string-keyed Parameter getter of ProfileConfiguration returns an empty string
  ''' for a Nothing default.
  ''' </summary>
  Public Sub New(ByVal name As String, ByVal description As String, ByVal defaultValue As String)
    m_Name = name
    m_Description = description
    m_DefaultValue = defaultValue
  End Sub

#End Region

#Region " Standard Properties "

  Public Overridable ReadOnly Property DefaultValue As String Implements IParameter.DefaultValue
    Get
      Return m_DefaultValue
    End Get
  End Property

  Public Overridable ReadOnly Property Description As String Implements IParameter.Description
    Get
      Return m_Description
    End Get
  End Property

  Public Overridable ReadOnly Property Name As String Implements IParameter.Name
    Get
      Return m_Name
    End Get
  End Property

#End Region

End Class
