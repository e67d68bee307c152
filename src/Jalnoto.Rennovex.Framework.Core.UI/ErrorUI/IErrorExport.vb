Option Strict On

Imports System.ComponentModel
Imports System.Windows.Forms

Namespace ErrorUI

    ''''' <summary>
    ''''' Defines a method of exporting information from the error form.
    ''''' </summary>
    Public Interface IErrorExport

#Region "Properties"
        ReadOnly Property Name() As String
        ReadOnly Property DisplayText() As String
#End Region

#Region "Methods"
        ''' <summary>
        ''' Lets an exporter decline based on the data set and the exception.
        ''' </summary>
        Function AllowExport(ByVal ds As DataSet, ByVal ex As Exception) As Boolean
        ''' <summary>
        ''' The owner window can parent any dialog the exporter shows.
        ''' </summary>
        Function Export(ByVal owner As IWin32Window, ByVal ds As DataSet, ByVal ex As Exception) As Boolean
#End Region

    End Interface

End Namespace
