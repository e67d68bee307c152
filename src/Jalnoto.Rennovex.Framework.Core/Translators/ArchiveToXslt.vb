Imports System.IO
Imports System.Xml
Imports System.Xml.Xsl

Namespace Translators

  ''' <summary>
  ''' Turns the data of an archive entry into HTML through an XSLT style sheet.
  ''' </summary>
  Public Class ArchiveToXslt

    Private ReadOnly m_Data As DataSet
    Private ReadOnly m_Xslt As XmlDocument

    Public Sub New(ByVal data As DataSet, ByVal xslt As XmlDocument)
      m_Data = data
      m_Xslt = xslt
    End Sub

    ''' <summary>
    ''' Returns the HTML made by the style sheet from the data set's XML.
    ''' </summary>
    ''' <remarks>Without data or style sheet the result is an empty HTML page.</remarks>
    Public Function GetDataHtml() As String
      If m_Data Is Nothing OrElse m_Xslt Is Nothing OrElse m_Xslt.DocumentElement Is Nothing Then
        Return "<html><body></body></html>"
      End If
      Dim transform As New XslCompiledTransform()
      transform.Load(m_Xslt)
      Dim source As New XmlDocument()
      source.LoadXml(m_Data.GetXml())
      Using writer As New StringWriter(Globalization.CultureInfo.InvariantCulture)
        transform.Transform(source, Nothing, writer)
        Return writer.ToString()
      End Using
    End Function

  End Class

End Namespace
