Imports System.Runtime.InteropServices

''' <summary>
''' The three ComClass GUIDs are the class, interface and event identifiers that COM clients bind
''' to, so keep them unchanged while any client still uses them.
''' </summary>
<ComVisible(True)> _
<ComClass("2d8d8422-97e3-4630-9810-aa4283002d4f", "6f442b13-1ac1-429a-8f3c-c8e4ae3d3336", "49c268a4-ae7c-4d90-82cb-9b0535778388")> _
<RennovexIdAttribute("2.16.756.5.30.1.106.1.10.10.102.101.101.101")> _
Public Class MandatorAddress
    Inherits BaseClass

#Region "Properties"
    ''' <summary>
    ''' This identifier is the class identifier with ".1" appended and matches the one on
    ''' AddressRefID; change both together.
    ''' </summary>
    <RennovexIdAttribute("2.16.756.5.30.1.106.1.10.10.102.101.101.101.1")> _
    Private m_AddressRefID As Jalnoto.Rennovex.Framework.Common.Classes.fullRENNOVEX.Address
#End Region

#Region "Constructor"
    ''' <summary>
    ''' Kept private so that outside code cannot create an instance without a data row.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' The row goes unchanged to BaseClass; this class fills nothing itself.
    ''' </summary>
    Protected Friend Sub New(ByVal data As System.Data.DataRow)
        '''-------------------------------------------------------------------------------------------- 
        ''' <summary>
        '''   Creates a new instance of the MandatorAddress class for a specified data row.
        ''' </summary>
        ''' <param name="data">
        '''   The data row with which the new instance should be filled.
        ''' </param>
        '''  --------------------------------------------------------------------------------------------
	    MyBase.new(data)
	    
    End Sub
#End Region

#Region "IMandansAddresse"
    <RennovexIdAttribute("2.16.756.5.30.1.106.1.10.10.102.101.101.101.1")> _
    Public Overridable Property AddressRefID() As Jalnoto.Rennovex.Framework.Common.Classes.fullRENNOVEX.Address
        '''-------------------------------------------------------------------------------------------- 
        ''' <summary>
        '''    Gets or sets the connection to an address.
        ''' </summary>
        ''' <value>
        '''   The address to which the mandant is connected.
        ''' </value>
        ''' <return>
        ''' The address of the mandatory entry.
        ''' </return>
        '''  --------------------------------------------------------------------------------------------
        Get
            Return m_AddressRefID
        End Get
        Set(ByVal value As Jalnoto.Rennovex.Framework.Common.Classes.fullRENNOVEX.Address)
            m_AddressRefID = value
        End Set
    End Property

#End Region

End Class
