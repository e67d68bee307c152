Imports System.Reflection

''' <summary>
'''   Base of the demo database entity classes. An entity is filled from a data row: each field
'''   of the entity whose name (without the "m_" prefix) is a column of the row takes that
'''   column's value; a Guid column fills a field of a referenced entity type with that entity
'''   (New X(guid)).
''' </summary>
Public Class BaseClass

#Region "Properties"
    Private m_ID As Guid

    ''' <summary>
    '''   Gets the key of the entity (column "ID" of its data row, or the key it was loaded by).
    ''' </summary>
    Public ReadOnly Property ID() As Guid
        Get
            Return m_ID
        End Get
    End Property
#End Region

#Region "Constructor"
    ''' <summary>
    '''   Creates an empty entity.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    '''   Creates the entity that belongs to the given key.
    ''' </summary>
    ''' <param name="id">The key of the entity.</param>
    Protected Sub New(ByVal id As Guid)
        m_ID = id
    End Sub

    ''' <summary>
    '''   Creates an entity filled from the given data row.
    ''' </summary>
    ''' <param name="data">The data row with which the new instance is filled.</param>
    Protected Sub New(ByVal data As DataRow)
        Dim loType As Type = Me.GetType()
        Do While loType IsNot Nothing
            For Each loField As FieldInfo In loType.GetFields(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.DeclaredOnly)
                Dim lsName As String = loField.Name
                If lsName.StartsWith("m_") Then lsName = lsName.Substring(2)
                If data.Table.Columns.Contains(lsName) AndAlso Not data.IsNull(lsName) Then
                    Dim loValue As Object = data(lsName)
                    If loField.FieldType.IsInstanceOfType(loValue) Then
                        loField.SetValue(Me, loValue)
                    ElseIf TypeOf loValue Is Guid AndAlso loField.FieldType.GetConstructor(New Type() {GetType(Guid)}) IsNot Nothing Then
                        loField.SetValue(Me, Activator.CreateInstance(loField.FieldType, loValue))
                    Else
                        loField.SetValue(Me, Convert.ChangeType(loValue, loField.FieldType))
                    End If
                End If
            Next
            loType = loType.BaseType
        Loop
    End Sub
#End Region

#Region "Classes"
    ''' <summary>
    '''   A list of references to other entities. A slot holds the referenced entity or its key;
    '''   derived collections check the element type and load the entity from its key on first
    '''   read (through GetValue and SetValue, which the indexer calls).
    ''' </summary>
    Public Class ReferenceIdCollection

        ''' <summary>The elements (entities or their keys).</summary>
        Protected myArray As New ArrayList()

        ''' <summary>
        '''   Gets the message of the exception thrown for an element of the wrong type.
        ''' </summary>
        Protected ReadOnly Property Invalid_Value() As String
            Get
                Return "The value is not valid for this reference collection."
            End Get
        End Property

        ''' <summary>
        '''   Gets or sets the element at the given index.
        ''' </summary>
        Default Public Overridable Property Item(ByVal index As Integer) As Object
            Get
                Return GetValue(index)
            End Get
            Set(ByVal value As Object)
                SetValue(index, value)
            End Set
        End Property

        ''' <summary>
        '''   Inserts an element at the given index.
        ''' </summary>
        Public Overridable Sub Insert(ByVal index As Integer, ByVal value As Object)
            myArray.Insert(index, value)
        End Sub

        ''' <summary>
        '''   Replaces the element at the given index.
        ''' </summary>
        Protected Overridable Sub SetValue(ByVal index As Integer, ByVal value As Object)
            myArray(index) = value
        End Sub

        ''' <summary>
        '''   Returns the element at the given index.
        ''' </summary>
        Protected Overridable Function GetValue(ByVal index As Integer) As Object
            Return myArray(index)
        End Function
    End Class
#End Region

End Class
