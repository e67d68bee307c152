Imports Jalnoto.Rennovex.Framework.Common
Imports Jalnoto.Rennovex.Framework.Core.Interfaces

''' <summary>
''' This class represents the default data filter of a profile.
''' </summary>
Public Class DefaultDataFilter
  Implements IDataFilter, IDisposable

#Region " Fields "

  ''' <summary>
  ''' Both references are dropped by the first Dispose(True) call; after that they stay Nothing.
  ''' </summary>
  Private m_KeyCache As String
  Private m_KeyHash As String
#End Region

#Region " Standard Properties "

  Public ReadOnly Property Name As String Implements IDataFilter.Name
    Get
      Return "Default data filter"
    End Get
  End Property

  Public ReadOnly Property Description As String Implements IDataFilter.Description
    Get
      Return "Loads and stores the data of every table of the profile's data structure."
    End Get
  End Property

#End Region

#Region " Public Methods "

  ''' <summary>
  ''' Checks whether available data should be loaded as fill input data.
  ''' </summary>
  ''' <param name="currentData">Current available data</param>
  ''' <param name="sourceRelation">In some cases data are imported based on a relation.
  ''' This parameter represents the relation, which is used to load the data. Using
  ''' this parameter, input data may be filtered.</param>
  ''' <returns>(Normally) true</returns>
  Public Function ShouldLoadData(ByVal profile As ProfileConfiguration, _
                                 ByVal arch As Archive, _
                                 ByVal tableDefinition As Table, _
                                 ByVal currentData As DataTable, _
                                 ByVal relationData As DataTable, _
                                 ByVal sourceRelation As Relation) As Boolean Implements IDataFilter.ShouldLoadData
    ' Pass-through rule: every data set is accepted. No argument is read, so Nothing values for
    ' the table, relation or data cannot fail here.
    Return True
  End Function

  ''' <summary>
  ''' Checks whether available data should be stored in the archive.
  ''' </summary>
  ''' <param name="tableDefinition">Table definition currently processed</param>
  ''' <param name="currentData">Current available data</param>
  ''' <param name="sourceRelation">In some cases data are exported based on a relation.
  ''' This parameter represents the relation, which is used to load the data. Using
  ''' this parameter, input data may be filtered.</param>
  ''' <returns>(Normally) true</returns>
  Public Function ShouldStoreData(ByVal profile As ProfileConfiguration, _
                                  ByVal arch As Archive, _
                                  ByVal tableDefinition As Table, _
                                  ByVal currentData As DataTable, _
                                  ByVal relationData As DataTable, _
                                  ByVal sourceRelation As Relation) As Boolean Implements IDataFilter.ShouldStoreData
    ' Same pass-through rule for storing: every data set is accepted and no argument is read.
    Return True
  End Function

  Private Sub CheckFilterCache(ByVal profile As ProfileConfiguration)
  End Sub

  ''' <summary>
  ''' Derived filters override this to release their own state and should call the base so the
  ''' disposed flag is still set.
  ''' </summary>
  Protected Overridable Sub Dispose(ByVal disposing As Boolean)
    ' Repeat calls skip the clearing, so Dispose may be called any number of times.
    If Not Me.disposedValue Then
      If disposing Then
        m_KeyCache = Nothing
        m_KeyHash = Nothing
      End If
    End If
    ' Set outside the disposing check, so a call with disposing False also marks the instance as
    ' disposed.
    Me.disposedValue = True
  End Sub

  Public Sub Dispose() Implements IDisposable.Dispose
    Dispose(True)
    ' No finalizer is declared here. The call keeps the pattern intact for derived classes that
    ' add one.
    GC.SuppressFinalize(Me)
  End Sub

#End Region

#Region " IDisposable Support "

  Private disposedValue As Boolean

#End Region

End Class
