Namespace ErrorUI
    ''' <summary>
    ''' Base for IErrorExport implementations. Subclasses must supply ExportSTA and may override
    ''' ExportMTA, AllowExport and Export.
    ''' </summary>
    Public MustInherit Class AbstractExport : Implements IErrorExport

        Private m_Name As String
        Private m_DisplayText As String
        Private m_RetVal As Boolean
        Private m_Owner As IWin32Window
        Private m_Data As DataSet
        Private m_Exception As Exception
        Private m_AsyncException As Exception

        Protected Sub New()

        End Sub

        Protected Sub New(ByVal name As String)

        End Sub

        Protected Sub New(ByVal name As String, ByVal displayText As String)

        End Sub

        Public Overridable ReadOnly Property Name() As String Implements IErrorExport.Name
            Get

            End Get
        End Property

        Public Overridable ReadOnly Property DisplayText() As String Implements IErrorExport.DisplayText
            Get

            End Get
        End Property

        ''' <summary>
        ''' The default allows export for every dataset and exception, including Nothing. Override
        ''' this to restrict when the export is offered.
        ''' </summary>
        Public Overridable Function AllowExport(ByVal ds As System.Data.DataSet, ByVal ex As System.Exception) As Boolean Implements IErrorExport.AllowExport
            Return True
        End Function

        ''' <summary>
        ''' Overridable. The base version returns True.
        ''' </summary>
        Public Overridable Function [Export](ByVal owner As System.Windows.Forms.IWin32Window, ByVal ds As System.Data.DataSet, ByVal ex As System.Exception) As Boolean Implements IErrorExport.Export
            Return True
        End Function

        Protected MustOverride Function ExportSTA(ByVal owner As System.Windows.Forms.IWin32Window, ByVal ds As System.Data.DataSet, ByVal ex As System.Exception) As Boolean

        ''' <summary>
        ''' The default does no work and reports success. Override it when the export needs an MTA
        ''' step.
        ''' </summary>
        Protected Overridable Function ExportMTA(ByVal owner As System.Windows.Forms.IWin32Window, ByVal ds As System.Data.DataSet, ByVal ex As System.Exception) As Boolean
            Return True
        End Function

        Private Sub STARun()

        End Sub
    End Class
End Namespace
