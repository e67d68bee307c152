' Provides, inside the partial TextEntry class, nine typed collections built on
' ReferenceIdCollection, one each for Allergy, ClinicalResult, Credit, Invoice, LabResult, Mcd,
' Medication, Unemployability and Vaccination. Every slot in a collection holds either a full
' object of its element type or a bare Guid key. Insert and SetValue check each write so that only
' those two kinds enter the list, and anything else raises an exception carrying the base
' Invalid_Value message. GetValue turns a stored Guid into a new object built from that key and
' writes it back, so from then on the slot holds the object. The typed default Item property casts
' what the base returns to the element type.
Imports Jalnoto.Rennovex.Framework.Common.Classes.vbclasses
Imports Jalnoto.Rennovex.Framework.Common

<RennovexId("2.16.756.5.30.1.106.1.10.10.103.107.108.101.101")> _
<ComClass("83bf1215-f008-42a2-b1c9-13bfb76d0179", "8f03a16c-5043-4faf-bda7-4e4fc2f22ed8", "f02fcc8f-51e0-4f20-9c29-7f81586908ba")> _
Partial Public Class TextEntry
    Inherits BaseClass

#Region " Classes "
    ''' <summary>
    ''' The three Guids of ComClass are, in order, the class, interface and event identifiers COM
    ''' clients see for this type, and each nested collection carries its own set, so a new
    ''' collection needs fresh values rather than copied ones.
    ''' </summary>
    <ComClass("fe17aed0-50d5-4bea-93d1-916194b45683", "fba014d3-623b-4df1-9487-c65a5348cd26", "21b1b97e-d222-49fe-8bec-a1c102749f5a")> _
    Public Class AllergyRefIDCollection
        Inherits ReferenceIdCollection

        ''' <summary>
        ''' Shadows rather than Overrides, so this typed indexer is used only when the variable is
        ''' declared as AllergyRefIDCollection, and code holding a ReferenceIdCollection reference
        ''' reaches the untyped base Item instead.
        ''' </summary>
        Default Public Shadows Property Item(ByVal index As Integer) As Allergy
            Get
                ' DirectCast needs the base to hand back an Allergy or Nothing, and a slot value
                ' of any other runtime type raises InvalidCastException here.
                Return DirectCast(MyBase.Item(index), Allergy)
            End Get
            Set(ByVal value As Allergy)
                ' The setter takes only Allergy, so typed callers cannot store a raw Guid through
                ' this property, while Insert does accept one.
                MyBase.Item(index) = value
            End Set
        End Property

        Public Overrides Sub Insert(ByVal index As Integer, ByVal value As Object)
            ' Both kinds are admitted so a list can be filled with keys alone and resolved later,
            ' and a Nothing value fails both TypeOf tests and is rejected.
            If (Not (TypeOf (value) Is Allergy OrElse TypeOf (value) Is System.Guid)) Then
                ' Raises a plain System.Exception, not an ArgumentException, so callers catching
                ' only narrower exception types will not see it.
                Throw New System.Exception(MyBase.Invalid_Value)
            End If
            MyBase.Insert(index, value)
        End Sub

        ''' <summary>
        ''' Applies the same gate as Insert when an existing slot is overwritten, keeping the rule
        ''' that every slot holds an Allergy or a Guid.
        ''' </summary>
        Protected Overrides Sub SetValue(ByVal index As Integer, ByVal value As Object)
            If (Not (TypeOf (value) Is Allergy _
                     OrElse TypeOf (value) Is System.Guid)) Then
                Throw New System.Exception(MyBase.Invalid_Value)
            End If
            MyBase.SetValue(index, value)
        End Sub
        ''' <summary>
        ''' Resolves a slot lazily. For example, if slot 2 holds Guid g, the first call fails the
        ''' Allergy test, builds New Allergy(g), stores it at slot 2 and returns it, and a second
        ''' call on slot 2 passes the test and returns that same instance, so callers see one stable
        ''' object per slot.
        ''' </summary>
        Protected Overrides Function GetValue(ByVal index As Integer) As Object
            Dim key As Guid
            If (TypeOf (MyBase.GetValue(index)) Is Allergy) Then
                Return MyBase.GetValue(index)
            End If
            ' Reached only when the slot is not an Allergy, and since writes admit only Allergy or
            ' Guid, the cast expects a Guid here.
            key = CType(MyBase.GetValue(index), System.Guid)
            ' Writes through MyBase.SetValue, which skips this class's own type check, though the
            ' new Allergy would pass it anyway.
            MyBase.SetValue(index, New Allergy(key))
            ' Reads the slot again rather than returning the new object directly, so the caller
            ' gets whatever the base now holds there.
            Return MyBase.GetValue(index)
        End Function

    End Class

    ''' <summary>
    ''' Follows the same shape as AllergyRefIDCollection with ClinicalResult as the element type,
    ''' and only the type tests, casts and constructor differ, so a change to the pattern has to be
    ''' made in all nine collections alike.
    ''' </summary>
    <ComClass("79058c87-9c58-4da7-a5e3-8eddda2e742b", "1e3f1a64-7131-4340-8060-b4dca1de8ce8", "6807e5a3-635e-40b3-ade3-f060d846f7cb")> _
    Public Class ClinicalResultRefIDCollection
        Inherits ReferenceIdCollection

        Default Public Shadows Property Item(ByVal index As Integer) As ClinicalResult
            Get
                Return DirectCast(MyBase.Item(index), ClinicalResult)
            End Get
            Set(ByVal value As ClinicalResult)
                MyBase.Item(index) = value
            End Set
        End Property

        Public Overrides Sub Insert(ByVal index As Integer, ByVal value As Object)
            ' TypeOf checks the runtime type and does no conversion, so a String holding a Guid's
            ' text is rejected even though it could be parsed.
            If (Not (TypeOf (value) Is ClinicalResult OrElse TypeOf (value) Is System.Guid)) Then
                Throw New System.Exception(MyBase.Invalid_Value)
            End If
            MyBase.Insert(index, value)
        End Sub

        Protected Overrides Sub SetValue(ByVal index As Integer, ByVal value As Object)
            If (Not (TypeOf (value) Is ClinicalResult _
                     OrElse TypeOf (value) Is System.Guid)) Then
                Throw New System.Exception(MyBase.Invalid_Value)
            End If
            MyBase.SetValue(index, value)
        End Sub
        ''' <summary>
        ''' Calls MyBase.GetValue up to three times: the first call tells whether the slot is
        ''' already resolved, and the later two read the key and then the replacement.
        ''' </summary>
        Protected Overrides Function GetValue(ByVal index As Integer) As Object
            Dim key As Guid
            If (TypeOf (MyBase.GetValue(index)) Is ClinicalResult) Then
                Return MyBase.GetValue(index)
            End If
            key = CType(MyBase.GetValue(index), System.Guid)
            ' Only the Guid is passed to the new ClinicalResult, so whatever else the object holds
            ' comes from its own constructor.
            MyBase.SetValue(index, New ClinicalResult(key))
            Return MyBase.GetValue(index)
        End Function

    End Class

    <ComClass("6ebdd918-2b79-46b1-aa9c-1686bde76beb", "a16f670a-5fbf-428d-82f6-68f61fc60079", "7eb913c9-93d0-4454-9f93-0f3577d389e7")> _
    Public Class CreditRefIDCollection
        Inherits ReferenceIdCollection

        ''' <summary>
        ''' Without this property, typed callers would get Object back from the base indexer and
        ''' have to cast each Credit themselves.
        ''' </summary>
        Default Public Shadows Property Item(ByVal index As Integer) As Credit
            Get
                ' When the base yields Nothing, this returns Nothing without error, because
                ' DirectCast passes Nothing through.
                Return DirectCast(MyBase.Item(index), Credit)
            End Get
            Set(ByVal value As Credit)
                MyBase.Item(index) = value
            End Set
        End Property

        Public Overrides Sub Insert(ByVal index As Integer, ByVal value As Object)
            If (Not (TypeOf (value) Is Credit OrElse TypeOf (value) Is System.Guid)) Then
                Throw New System.Exception(MyBase.Invalid_Value)
            End If
            MyBase.Insert(index, value)
        End Sub

        Protected Overrides Sub SetValue(ByVal index As Integer, ByVal value As Object)
            If (Not (TypeOf (value) Is Credit _
                     OrElse TypeOf (value) Is System.Guid)) Then
                Throw New System.Exception(MyBase.Invalid_Value)
            End If
            MyBase.SetValue(index, value)
        End Sub
        ''' <summary>
        ''' A read can change what the list holds, since a Guid slot becomes a Credit on first
        ''' access, so code that compares raw stored values before and after reading will see them
        ''' differ.
        ''' </summary>
        Protected Overrides Function GetValue(ByVal index As Integer) As Object
            Dim key As Guid
            If (TypeOf (MyBase.GetValue(index)) Is Credit) Then
                Return MyBase.GetValue(index)
            End If
            key = CType(MyBase.GetValue(index), System.Guid)
            MyBase.SetValue(index, New Credit(key))
            Return MyBase.GetValue(index)
        End Function

    End Class

    <ComClass("59cc0a9e-2e0c-4b6e-abd6-32c9d84cf45c", "d23b00f7-0b16-466a-b6ea-260061fe733e", "ab3b2203-8213-422d-bc44-a29f57c4cf43")> _
    Public Class InvoiceRefIDCollection
        Inherits ReferenceIdCollection

        Default Public Shadows Property Item(ByVal index As Integer) As Invoice
            Get
                Return DirectCast(MyBase.Item(index), Invoice)
            End Get
            Set(ByVal value As Invoice)
                MyBase.Item(index) = value
            End Set
        End Property

        Public Overrides Sub Insert(ByVal index As Integer, ByVal value As Object)
            ' The check runs before the base call, so a rejected value leaves the list unchanged.
            If (Not (TypeOf (value) Is Invoice OrElse TypeOf (value) Is System.Guid)) Then
                Throw New System.Exception(MyBase.Invalid_Value)
            End If
            MyBase.Insert(index, value)
        End Sub

        Protected Overrides Sub SetValue(ByVal index As Integer, ByVal value As Object)
            If (Not (TypeOf (value) Is Invoice _
                     OrElse TypeOf (value) Is System.Guid)) Then
                Throw New System.Exception(MyBase.Invalid_Value)
            End If
            MyBase.SetValue(index, value)
        End Sub
        ''' <summary>
        ''' For example, if slot 0 holds Guid k, this call stores New Invoice(k) in slot 0 and
        ''' returns it, and every later read of slot 0 returns that Invoice without building
        ''' another.
        ''' </summary>
        Protected Overrides Function GetValue(ByVal index As Integer) As Object
            Dim key As Guid
            If (TypeOf (MyBase.GetValue(index)) Is Invoice) Then
                Return MyBase.GetValue(index)
            End If
            key = CType(MyBase.GetValue(index), System.Guid)
            MyBase.SetValue(index, New Invoice(key))
            Return MyBase.GetValue(index)
        End Function

    End Class

    <ComClass("6d27ff2f-f389-495f-b589-84d836b9b59e", "3a5e6573-d96e-4348-b4a0-1e538639f2c1", "9fd0821a-0608-401e-ae48-75b35b76e8cc")> _
    Public Class LabResultRefIDCollection
        Inherits ReferenceIdCollection

        Default Public Shadows Property Item(ByVal index As Integer) As LabResult
            Get
                Return DirectCast(MyBase.Item(index), LabResult)
            End Get
            Set(ByVal value As LabResult)
                MyBase.Item(index) = value
            End Set
        End Property

        Public Overrides Sub Insert(ByVal index As Integer, ByVal value As Object)
            ' The same admission rule applies to LabResult, so a LabResult collection can mix
            ' resolved results and unresolved keys in any order.
            If (Not (TypeOf (value) Is LabResult OrElse TypeOf (value) Is System.Guid)) Then
                Throw New System.Exception(MyBase.Invalid_Value)
            End If
            MyBase.Insert(index, value)
        End Sub

        Protected Overrides Sub SetValue(ByVal index As Integer, ByVal value As Object)
            If (Not (TypeOf (value) Is LabResult _
                     OrElse TypeOf (value) Is System.Guid)) Then
                Throw New System.Exception(MyBase.Invalid_Value)
            End If
            MyBase.SetValue(index, value)
        End Sub
        ''' <summary>
        ''' A slot already holding a LabResult is returned untouched, so the constructor runs at
        ''' most once per Guid slot.
        ''' </summary>
        Protected Overrides Function GetValue(ByVal index As Integer) As Object
            Dim key As Guid
            If (TypeOf (MyBase.GetValue(index)) Is LabResult) Then
                Return MyBase.GetValue(index)
            End If
            key = CType(MyBase.GetValue(index), System.Guid)
            MyBase.SetValue(index, New LabResult(key))
            Return MyBase.GetValue(index)
        End Function

    End Class

    <ComClass("2458495d-c40a-41fb-b159-57f4741a7a9e", "76814f54-131d-45c7-9c7b-e7f616026c4c", "8dd7ec72-737e-4cd7-b2b9-dd59993a60fb")> _
    Public Class McdRefIDCollection
        Inherits ReferenceIdCollection

        Default Public Shadows Property Item(ByVal index As Integer) As Mcd
            Get
                ' Mcd is used as the element type exactly as the other collections use theirs.
                Return DirectCast(MyBase.Item(index), Mcd)
            End Get
            Set(ByVal value As Mcd)
                MyBase.Item(index) = value
            End Set
        End Property

        Public Overrides Sub Insert(ByVal index As Integer, ByVal value As Object)
            If (Not (TypeOf (value) Is Mcd OrElse TypeOf (value) Is System.Guid)) Then
                Throw New System.Exception(MyBase.Invalid_Value)
            End If
            MyBase.Insert(index, value)
        End Sub

        Protected Overrides Sub SetValue(ByVal index As Integer, ByVal value As Object)
            If (Not (TypeOf (value) Is Mcd _
                     OrElse TypeOf (value) Is System.Guid)) Then
                Throw New System.Exception(MyBase.Invalid_Value)
            End If
            MyBase.SetValue(index, value)
        End Sub
        ''' <summary>
        ''' Replaces a Guid slot with New Mcd(key) on first read and returns the stored object after
        ''' that.
        ''' </summary>
        Protected Overrides Function GetValue(ByVal index As Integer) As Object
            Dim key As Guid
            If (TypeOf (MyBase.GetValue(index)) Is Mcd) Then
                Return MyBase.GetValue(index)
            End If
            key = CType(MyBase.GetValue(index), System.Guid)
            MyBase.SetValue(index, New Mcd(key))
            Return MyBase.GetValue(index)
        End Function

    End Class

    <ComClass("8222e917-4c2b-4949-886e-91fe86e256d5", "daaf8bd2-a484-4194-b49d-f60dd402d022", "80849649-48d8-4a18-9ac7-0cd81d3868d5")> _
    Public Class MedicationRefIDCollection
        Inherits ReferenceIdCollection

        Default Public Shadows Property Item(ByVal index As Integer) As Medication
            Get
                Return DirectCast(MyBase.Item(index), Medication)
            End Get
            Set(ByVal value As Medication)
                MyBase.Item(index) = value
            End Set
        End Property

        ''' <summary>
        ''' Medication objects and Guid keys are the only values admitted, and any other type stops
        ''' the insert with Invalid_Value.
        ''' </summary>
        Public Overrides Sub Insert(ByVal index As Integer, ByVal value As Object)
            If (Not (TypeOf (value) Is Medication OrElse TypeOf (value) Is System.Guid)) Then
                Throw New System.Exception(MyBase.Invalid_Value)
            End If
            MyBase.Insert(index, value)
        End Sub

        Protected Overrides Sub SetValue(ByVal index As Integer, ByVal value As Object)
            If (Not (TypeOf (value) Is Medication _
                     OrElse TypeOf (value) Is System.Guid)) Then
                Throw New System.Exception(MyBase.Invalid_Value)
            End If
            MyBase.SetValue(index, value)
        End Sub
        ''' <summary>
        ''' Lazily builds a Medication from a stored Guid, writes it back into the same index and
        ''' returns it.
        ''' </summary>
        Protected Overrides Function GetValue(ByVal index As Integer) As Object
            Dim key As Guid
            If (TypeOf (MyBase.GetValue(index)) Is Medication) Then
                Return MyBase.GetValue(index)
            End If
            key = CType(MyBase.GetValue(index), System.Guid)
            MyBase.SetValue(index, New Medication(key))
            Return MyBase.GetValue(index)
        End Function

    End Class

    <ComClass("7951689a-407d-4535-babe-9dfb4846a660", "67825283-fe60-4e4d-ac1d-f731902387b0", "a917c8d4-7357-49ca-a4da-9292beebefff")> _
    Public Class UnemployabilityRefIDCollection
        Inherits ReferenceIdCollection

        Default Public Shadows Property Item(ByVal index As Integer) As Unemployability
            Get
                Return DirectCast(MyBase.Item(index), Unemployability)
            End Get
            Set(ByVal value As Unemployability)
                MyBase.Item(index) = value
            End Set
        End Property

        Public Overrides Sub Insert(ByVal index As Integer, ByVal value As Object)
            If (Not (TypeOf (value) Is Unemployability OrElse TypeOf (value) Is System.Guid)) Then
                Throw New System.Exception(MyBase.Invalid_Value)
            End If
            MyBase.Insert(index, value)
        End Sub

        Protected Overrides Sub SetValue(ByVal index As Integer, ByVal value As Object)
            ' Overwriting a slot with another Unemployability or a Guid is allowed, and a Guid
            ' written over a resolved slot makes the next read build a fresh object.
            If (Not (TypeOf (value) Is Unemployability _
                     OrElse TypeOf (value) Is System.Guid)) Then
                Throw New System.Exception(MyBase.Invalid_Value)
            End If
            MyBase.SetValue(index, value)
        End Sub
        ''' <summary>
        ''' After the first read, the slot holds an Unemployability and no longer the key.
        ''' </summary>
        Protected Overrides Function GetValue(ByVal index As Integer) As Object
            Dim key As Guid
            If (TypeOf (MyBase.GetValue(index)) Is Unemployability) Then
                Return MyBase.GetValue(index)
            End If
            key = CType(MyBase.GetValue(index), System.Guid)
            MyBase.SetValue(index, New Unemployability(key))
            Return MyBase.GetValue(index)
        End Function

    End Class

    <ComClass("02da87d4-33ae-4459-ac7d-35beabda228e", "bf47817b-a20c-4b06-8510-0977711f5658", "c9bbee3d-8774-4df6-bc62-8bac700e1230")> _
    Public Class VaccinationRefIDCollection
        Inherits ReferenceIdCollection

        Default Public Shadows Property Item(ByVal index As Integer) As Vaccination
            Get
                Return DirectCast(MyBase.Item(index), Vaccination)
            End Get
            Set(ByVal value As Vaccination)
                MyBase.Item(index) = value
            End Set
        End Property

        ''' <summary>
        ''' Insert rejects any value that is neither a Vaccination nor a Guid before the base list
        ''' changes.
        ''' </summary>
        Public Overrides Sub Insert(ByVal index As Integer, ByVal value As Object)
            If (Not (TypeOf (value) Is Vaccination OrElse TypeOf (value) Is System.Guid)) Then
                Throw New System.Exception(MyBase.Invalid_Value)
            End If
            MyBase.Insert(index, value)
        End Sub

        Protected Overrides Sub SetValue(ByVal index As Integer, ByVal value As Object)
            If (Not (TypeOf (value) Is Vaccination _
                     OrElse TypeOf (value) Is System.Guid)) Then
                Throw New System.Exception(MyBase.Invalid_Value)
            End If
            MyBase.SetValue(index, value)
        End Sub
        ''' <summary>
        ''' Reads the slot as a Vaccination, and if it still holds a Guid, it swaps in a new
        ''' Vaccination built from that Guid before returning it.
        ''' </summary>
        Protected Overrides Function GetValue(ByVal index As Integer) As Object
            Dim key As Guid
            If (TypeOf (MyBase.GetValue(index)) Is Vaccination) Then
                Return MyBase.GetValue(index)
            End If
            key = CType(MyBase.GetValue(index), System.Guid)
            ' The new Vaccination is stored at the same index, so the list's order and count stay
            ' as they were.
            MyBase.SetValue(index, New Vaccination(key))
            Return MyBase.GetValue(index)
        End Function

    End Class

#End Region

End Class
