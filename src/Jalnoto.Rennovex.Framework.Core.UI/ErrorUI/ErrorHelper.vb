Imports System
Imports System.Reflection

Namespace ErrorUI
   ''' <summary>
   ''' Class holding the side information regarding an exception
   ''' </summary>
   ''' <remarks></remarks>
   Public NotInheritable Class ErrorHelper

#Region "Constants"

      ''' <summary>Default properties that are excluded</summary>
      ''' <remarks></remarks>
      Private Const DEFAULT_EXCLUDED_EXCEPTION_PROPERTIES As String = "ClientException;Source;StackTrace;Data;TargetSite;InnerException"

#Region "Column Names"

      ''' <summary>Used to display the property name</summary>
      Private Const CONST_PROPERTY_NAME As String = "PropertyName"

      ''' <summary>Used to display the property value</summary>
      Private Const CONST_PROPERTY_VALUE As String = "PropertyValue"

#End Region

#End Region

#Region "Constructors"

      ''' <summary>
      ''' Only shared members exist, so no instance is ever created.
      ''' </summary>
      Private Sub New()
      End Sub

#End Region

#Region "Public Methods"

      ''' <summary>Returns a data table containing the exception information</summary>
      ''' <param name="ex">Exception to be transofrmed</param>
      ''' <returns>DataTable</returns>
      ''' <remarks></remarks>
      Public Shared Function CreateDataTable(ByVal ex As Exception) As DataTable
         ' Nothing to show without an exception
         If (ex Is Nothing) Then
            ' Callers must check for Nothing; CreateString does so before reading rows.
            Return Nothing
         End If

         ' Create the table holding the properties
         Dim dt As New DataTable(ex.GetType.Name)
         dt.Columns.Add(CONST_PROPERTY_NAME, GetType(String))
         dt.Columns.Add(CONST_PROPERTY_VALUE, GetType(String))

         ' Append the public properties of the exception
         Dim exclude() As String = DEFAULT_EXCLUDED_EXCEPTION_PROPERTIES.Split(";"c)
         For Each pi As PropertyInfo In ex.GetType.GetProperties(BindingFlags.Public Or BindingFlags.Instance)
            ' Indexers are skipped because reading them needs index arguments.
            If (Array.IndexOf(exclude, pi.Name) < 0 AndAlso pi.GetIndexParameters.Length = 0) Then
               ' Row order follows GetProperties, which does not guarantee any particular order.
               AppendProperty(dt, pi.Name, ex)
            End If
         Next

         Return dt
      End Function

#End Region

#Region "PacketError specific"

      ''' <summary>Creates the text describing an exception</summary>
      ''' <param name="ex"></param>
      ''' <param name="recursive">True to create the text for all inner exceptions</param>
      ''' <returns>String</returns>
      ''' <remarks></remarks>
      Public Shared Function CreateString(ByVal ex As Exception, ByVal recursive As Boolean) As String

         Dim sb As New Text.StringBuilder

         ' Check if the errors have to be exported
         While (Not ex Is Nothing)

            Dim dt As DataTable = CreateDataTable(ex)
            ' An exception whose every property is Nothing or excluded gets neither a header nor
            ' rows.
            If (Not dt Is Nothing AndAlso dt.Rows.Count > 0) Then
               ' Output example: "#=== ArgumentException ===#" followed by lines such as "Message:
               ' Value cannot be null.". A Nothing exception returns "".
               sb.AppendLine(String.Format("#=== {0} ===#", ex.GetType.Name))
               For Each row As DataRow In dt.Rows
                  sb.AppendLine(String.Format("{0}: {1}", row(CONST_PROPERTY_NAME), row(CONST_PROPERTY_VALUE)))
               Next
            End If
            dt = Nothing

            ' Release the exception
            If (recursive) Then
               ' Use the inner exception
               ex = ex.InnerException
            Else
               ' Escape
               ex = Nothing
            End If
         End While

         ' Return the string to be exported
         Return sb.ToString
      End Function

      ''' <summary>Appends the special poperty, that should be retreived with the "GetXX" methods</summary>
      ''' <param name="dt">DataTable where the data should be appened</param>
      ''' <param name="o">Object whose data should be retreived</param>
      ''' <param name="exclude">Defines the proeprty that have to be excluded when reuturning the properties</param>
      ''' <remarks></remarks>
      Private Shared Sub AppendSpecialProperties(ByVal dt As DataTable, ByVal o As Object, ByVal exclude() As String)

         ' Check if the property is in the excluded list
         If (Array.IndexOf(exclude, o) >= 0) Then
            Exit Sub
         End If

         ' Append the data only if the value is not empty
         Dim data As Object = Jalnoto.Rennovex.Framework.Core.ObjectHelper.GetSpecialValue(o)
         If (Not data Is Nothing) Then
            Dim dr As DataRow = dt.NewRow

            dr(CONST_PROPERTY_NAME) = DirectCast(o, String)
            If (Not TypeOf (data) Is String) Then
               dr(CONST_PROPERTY_VALUE) = Jalnoto.Rennovex.Framework.Core.CommonUIOperation.IsNull(data.ToString(), "")
               dt.Rows.Add(dr)
            ElseIf (Not String.IsNullOrEmpty(DirectCast(data, String))) Then
               dr(CONST_PROPERTY_VALUE) = data
               dt.Rows.Add(dr)
            End If
         End If
      End Sub

      ''' <summary>Append a propert</summary>
      ''' <param name="dt">DataTable where the data should be appened</param>
      ''' <param name="propName">Name of the property to be appended</param>
      ''' <param name="o">Object whose data should be retreived</param>
      ''' <remarks></remarks>
      Private Shared Sub AppendProperty(ByVal dt As DataTable, ByVal propName As String, ByVal o As Object)

         ' Retreive the value
         Dim value As Object = Jalnoto.Rennovex.Framework.Core.ObjectHelper.GetProperty(propName, o)
         ' A Nothing value adds no row, so the table can end up with fewer rows than properties,
         ' or none.
         If (value Is Nothing) Then
            Exit Sub
         End If

         Dim dr As DataRow = dt.NewRow
         dr(CONST_PROPERTY_NAME) = propName
         ' The value is stored via ToString, so most collections show only their type name.
         dr(CONST_PROPERTY_VALUE) = value.ToString
         dt.Rows.Add(dr)

      End Sub

      ''' <summary>Appends a dictionary object to the data table</summary>
      ''' <param name="dt">DataTable where the data should be appened</param>
      ''' <param name="propName">Name of the property to be appended</param>
      ''' <param name="dic">Object whose data should be retreived</param>
      ''' <remarks></remarks>
      Private Shared Sub AppendDictionary(ByVal dt As DataTable, ByVal propName As String, ByVal dic As System.Collections.IDictionary)
         Dim dr As DataRow

         ' Write the dictionary
         Dim de As IDictionaryEnumerator = dic.GetEnumerator
         Dim msg As String = "Dictionary: " + dic.GetType.ToString + ": "
         While (de.MoveNext)
            dr = dt.NewRow

            ' Example: propName "Data", key "id", a Hashtable value 42 gives name "Data: id: " and
            ' value "Dictionary: System.Collections.Hashtable: 42".
            dr(CONST_PROPERTY_NAME) = propName + ": " + de.Key.ToString + ": "
            ' A row is still added for a Nothing value; its value cell stays DBNull.
            If (Not de.Value Is Nothing) Then
               dr(CONST_PROPERTY_VALUE) = msg + de.Value.ToString ' Append the property
            End If

            dt.Rows.Add(dr)
         End While
      End Sub

      ''' <summary>Appends a collectionn of values to the data table</summary>
      ''' <param name="dt">DataTable where the data should be appened</param>
      ''' <param name="propName">Name of the property to be appended</param>
      ''' <param name="en">Value to be retreived</param>
      ''' <remarks></remarks>
      Private Shared Sub AppendEnumerable(ByVal dt As DataTable, ByVal propName As String, ByVal en As System.Collections.IEnumerable)
         ' Check if the enumerable object has been defined
         AppendEnumerator(dt, propName, en.GetEnumerator)
      End Sub

      ''' <summary>Appens an entire collection</summary>
      ''' <param name="dt">DataTable where the data should be appened</param>
      ''' <param name="propName">Name of the property to be appended</param>
      ''' <param name="en">Value to be retreived</param>
      ''' <remarks></remarks>
      Private Shared Sub AppendEnumerator(ByVal dt As DataTable, ByVal propName As String, ByVal en As System.Collections.IEnumerator)
         Dim dr As DataRow

         ' Write the dictionary
         Dim msg As String = "Enumerable: " + en.GetType.ToString
         ' The enumerator is consumed and not reset. Every element gets its own row under the same
         ' name, and Nothing elements leave the value cell DBNull.
         While (en.MoveNext)
            dr = dt.NewRow

            dr(CONST_PROPERTY_NAME) = propName
            If (Not en.Current Is Nothing) Then
               dr(CONST_PROPERTY_VALUE) = msg + ": " + en.Current.ToString ' Append the property
            End If

            dt.Rows.Add(dr)
         End While
      End Sub

#End Region

   End Class
End Namespace
