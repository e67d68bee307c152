Imports Jalnoto.Rennovex.Framework.Common.Classes.fullRENNOVEX

Namespace Global.Jalnoto.Rennovex.Framework.Common.Classes.vbclasses

    ''' <summary>
    '''   A Allergy entry of the demo database, referenced by TextEntry.AllergyRefIDCollection.
    ''' </summary>
    Public Class Allergy
        Inherits BaseClass

        ''' <summary>
        '''   Loads the Allergy entry with the given key.
        ''' </summary>
        Public Sub New(ByVal id As Guid)
            MyBase.New(id)
        End Sub
    End Class

    ''' <summary>
    '''   A ClinicalResult entry of the demo database, referenced by TextEntry.ClinicalResultRefIDCollection.
    ''' </summary>
    Public Class ClinicalResult
        Inherits BaseClass

        ''' <summary>
        '''   Loads the ClinicalResult entry with the given key.
        ''' </summary>
        Public Sub New(ByVal id As Guid)
            MyBase.New(id)
        End Sub
    End Class

    ''' <summary>
    '''   A Credit entry of the demo database, referenced by TextEntry.CreditRefIDCollection.
    ''' </summary>
    Public Class Credit
        Inherits BaseClass

        ''' <summary>
        '''   Loads the Credit entry with the given key.
        ''' </summary>
        Public Sub New(ByVal id As Guid)
            MyBase.New(id)
        End Sub
    End Class

    ''' <summary>
    '''   A Invoice entry of the demo database, referenced by TextEntry.InvoiceRefIDCollection.
    ''' </summary>
    Public Class Invoice
        Inherits BaseClass

        ''' <summary>
        '''   Loads the Invoice entry with the given key.
        ''' </summary>
        Public Sub New(ByVal id As Guid)
            MyBase.New(id)
        End Sub
    End Class

    ''' <summary>
    '''   A LabResult entry of the demo database, referenced by TextEntry.LabResultRefIDCollection.
    ''' </summary>
    Public Class LabResult
        Inherits BaseClass

        ''' <summary>
        '''   Loads the LabResult entry with the given key.
        ''' </summary>
        Public Sub New(ByVal id As Guid)
            MyBase.New(id)
        End Sub
    End Class

    ''' <summary>
    '''   A Mcd entry of the demo database, referenced by TextEntry.McdRefIDCollection.
    ''' </summary>
    Public Class Mcd
        Inherits BaseClass

        ''' <summary>
        '''   Loads the Mcd entry with the given key.
        ''' </summary>
        Public Sub New(ByVal id As Guid)
            MyBase.New(id)
        End Sub
    End Class

    ''' <summary>
    '''   A Medication entry of the demo database, referenced by TextEntry.MedicationRefIDCollection.
    ''' </summary>
    Public Class Medication
        Inherits BaseClass

        ''' <summary>
        '''   Loads the Medication entry with the given key.
        ''' </summary>
        Public Sub New(ByVal id As Guid)
            MyBase.New(id)
        End Sub
    End Class

    ''' <summary>
    '''   A Unemployability entry of the demo database, referenced by TextEntry.UnemployabilityRefIDCollection.
    ''' </summary>
    Public Class Unemployability
        Inherits BaseClass

        ''' <summary>
        '''   Loads the Unemployability entry with the given key.
        ''' </summary>
        Public Sub New(ByVal id As Guid)
            MyBase.New(id)
        End Sub
    End Class

    ''' <summary>
    '''   A Vaccination entry of the demo database, referenced by TextEntry.VaccinationRefIDCollection.
    ''' </summary>
    Public Class Vaccination
        Inherits BaseClass

        ''' <summary>
        '''   Loads the Vaccination entry with the given key.
        ''' </summary>
        Public Sub New(ByVal id As Guid)
            MyBase.New(id)
        End Sub
    End Class

End Namespace
