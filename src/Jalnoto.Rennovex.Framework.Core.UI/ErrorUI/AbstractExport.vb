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

        ''' <summary>
        ''' The name is the type name; the display text is the resource TypeName_DisplayText, or the name.
        ''' </summary>
        Protected Sub New()
            Me.New(Nothing, Nothing)
        End Sub

        ''' <summary>
        ''' The name is also shown as display text.
        ''' </summary>
        Protected Sub New(ByVal name As String)
            Me.New(name, name)
        End Sub

        Protected Sub New(ByVal name As String, ByVal displayText As String)
            If String.IsNullOrEmpty(name) Then
                name = Me.GetType.Name
            End If
            If String.IsNullOrEmpty(displayText) Then
                displayText = My.Resources.ResourceManager.GetString(Me.GetType.Name & "_DisplayText")
            End If
            m_Name = name
            m_DisplayText = If(String.IsNullOrEmpty(displayText), name, displayText)
        End Sub

        Public Overridable ReadOnly Property Name() As String Implements IErrorExport.Name
            Get
                Return m_Name
            End Get
        End Property

        Public Overridable ReadOnly Property DisplayText() As String Implements IErrorExport.DisplayText
            Get
                Return m_DisplayText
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
        ''' Overridable. Runs ExportSTA (on the UI thread or a new STA thread), then ExportMTA; True
        ''' when both succeed.
        ''' </summary>
        Public Overridable Function [Export](ByVal owner As System.Windows.Forms.IWin32Window, ByVal ds As System.Data.DataSet, ByVal ex As System.Exception) As Boolean Implements IErrorExport.Export
            m_Owner = owner
            m_Data = ds
            m_Exception = ex
            m_RetVal = False
            m_AsyncException = Nothing

            ' ExportSTA runs on an STA thread: the calling UI thread when it is one (or runs the
            ' message loop of the owner), otherwise a new STA thread that is waited for
            Dim ownerControl As Control = TryCast(owner, Control)
            If Threading.Thread.CurrentThread.GetApartmentState = Threading.ApartmentState.STA _
               OrElse Application.MessageLoop _
               OrElse (ownerControl IsNot Nothing AndAlso Not ownerControl.InvokeRequired) Then
                STARun()
            Else
                Dim t As New Threading.Thread(AddressOf STARun)
                t.SetApartmentState(Threading.ApartmentState.STA)
                t.Start()
                t.Join()
            End If

            If m_AsyncException IsNot Nothing Then
                Throw New InvalidOperationException(m_AsyncException.Message, m_AsyncException)
            End If

            m_RetVal = m_RetVal AndAlso ExportMTA(owner, ds, ex)
            Return m_RetVal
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
            Try
                m_RetVal = ExportSTA(m_Owner, m_Data, m_Exception)
            Catch ex As Exception
                m_AsyncException = ex
            End Try
        End Sub
    End Class
End Namespace
