Option Strict On
Option Explicit On

''' <summary>
''' The three GUIDs are the class, interface and events IDs. Changing them breaks existing COM
''' clients that bind to them.
''' </summary>
<ComClass("7f751ab4-b2d1-4c29-8ef9-c2b56a6e6b8b", "f4823b49-4f8f-413c-9a22-d102fc34effc", "d92b2d10-2965-47c0-a2e2-8b2cf6e941af")> _
<System.Runtime.InteropServices.ComVisible(True)> _
<RennovexIdAttribute("2.16.756.5.30.1.106.1.10.10.1001.1003")> _
Public Class ResultText
    Inherits BaseClass


#Region "Public Modifiable Properties and their Backing Variables "

#Region "  DocumentRefID (BaseClass.ReferenceIdCollection) [0..N] "

    <ComClass("8c4c7b5a-86fa-42c6-adb9-14194f663c15", "19c39829-a1c1-4483-9b0e-0b6a8c997e12", "fcfa70de-68a6-4eae-b347-2d3f53db6944")> _
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Class DocumentRefIDCollection
        Inherits BaseClass.ReferenceIdCollection

        ''' <summary>
        '''   Returns the item in the collection at the specified index
        ''' </summary>
        ''' <value>Index</value>
        ''' <returns>Returns the item in the collection for the given index</returns>
        ''' <remarks>
        ''' </remarks>
        Public Overloads Property Item(ByVal index As Integer) As Document
            Get
                ' CType throws InvalidCastException if the stored element is not a Document. A
                ' Nothing element comes back as Nothing.
                Return CType(MyBase.myArray(index), Document)
            End Get
            Set(ByVal Value As Document)
                ' Value is already typed as Document, so this setter needs no runtime type
                ' check.
                MyBase.myArray(index) = Value
            End Set
        End Property

        ''' <summary>
        '''   Adds the object to the collection
        ''' </summary>
        ''' <param name="index">The index in the collection to insert to.</param>
        ''' <param name="value">The object to insert into the collection</param>
        ''' <remarks>
        ''' </remarks>
        Public Overrides Sub Insert(ByVal index As Integer, ByVal value As Object)
            ' TypeOf is False for Nothing, so a Nothing value is rejected here along with any
            ' non-Document. Instances of types derived from Document are accepted.
            If TypeOf value Is Document Then
                MyBase.Insert(index, value)
            Else
                Throw New ArgumentException("For a DocumentRefIDCollection value must be a Document object")
            End If
        End Sub

        ''' <summary>
        ''' This applies the same rule as Insert, so values stored through SetValue are always
        ''' Document objects.
        ''' </summary>
        Protected Overrides Sub SetValue(ByVal index As Integer, ByVal value As Object)
            If TypeOf value Is Document Then
                MyBase.SetValue(index, value)
            Else
                Throw New ArgumentException("For a DocumentRefIDCollection value must be a Document object")
            End If
        End Sub

        ''' <summary>
        '''   Gets the specified item in the collection
        ''' </summary>
        ''' <param name="index">index of item to return</param>
        ''' <returns>Item requested</returns>
        ''' <remarks>
        ''' </remarks>
        Protected Overrides Function GetValue(ByVal index As Integer) As Object
            Return CType(MyBase.myArray(index), Document)
        End Function
    End Class
#End Region
#End Region

End Class
