Imports System.Windows.Forms

Namespace ErrorUI

   ''' <summary>
   ''' Export handler for sending the exception details by smtp mail
   ''' </summary>
   ''' <remarks></remarks>
   Public Class SmtpExport

      Inherits AbstractExport

#Region "Variables"

      Private m_From As String
      Private m_To As String
      Private m_CC As String
      Private m_Bcc As String
      Private m_Subject As String
      Private m_Body As String
      Private m_SMTPServer As String
      Private m_User As String
      Private m_Password As String

#End Region

#Region "Constructors"

      ''' <summary>
      ''' Default constructure
      ''' </summary>
      ''' <remarks></remarks>
      Public Sub New()
         ' A dialog built this way starts with every mail field Nothing.
         MyBase.new()
      End Sub


      ''' <summary>
      ''' Constructor that define the ewport from
      ''' </summary>
      ''' <param name="displayText">Text to be shown in the user interface</param>
      ''' <remarks></remarks>
      Public Sub New(ByVal displayText As String)
         MyBase.New(CheckDisplayText(displayText))
      End Sub

      ''' <summary>
      ''' Constructor that defines from, to, sybject and smtp server
      ''' </summary>
      ''' <param name="from">Email address of the sender</param>
      ''' <param name="to">Email address of the receiver</param>
      ''' <param name="subject">Subject of the mail</param>
      ''' <param name="smtpServer">Address of the SMTP server</param>
      ''' <remarks></remarks>
      Public Sub New(ByVal from As String, ByVal [to] As String, ByVal subject As String, ByVal smtpServer As String)
         ' "..." is not blank, so CheckDisplayText keeps it and the default "By Mail..." is not
         ' used for this overload.
         Me.New(from, [to], subject, smtpServer, "...")
      End Sub


      ''' <summary>
      ''' Constructor that defines from, to, sybject smtp server and display text
      ''' </summary>
      ''' <param name="from">Email address of the sender</param>
      ''' <param name="to">Email address of the receiver</param>
      ''' <param name="subject">Subject of the mail</param>
      ''' <param name="smtpServer">Address of the SMTP server</param>
      ''' <param name="displayText">Text to be shown in the user interface</param>
      ''' <remarks></remarks>
      Public Sub New(ByVal from As String, ByVal [to] As String, ByVal subject As String, ByVal smtpServer As String, ByVal displayText As String)
         ' Chains to the full constructor with empty user name and password.
         Me.New(from, [to], subject, smtpServer, displayText, "", "")
      End Sub


      ''' <summary>
      ''' Constructor that defines from, to, sybject smtp server and display text
      ''' </summary>
      ''' <param name="from">Email address of the sender</param>
      ''' <param name="to">Email address of the receiver</param>
      ''' <param name="subject">Subject of the mail</param>
      ''' <param name="smtpServer">Address of the SMTP server</param>
      ''' <param name="displayText">Text to be shown in the user interface</param>
      ''' <param name="smtpUser">Name of the user used to connect the smtp server</param>
      ''' <param name="smtpPassword">Password used to connect the smtp server</param>
      ''' <remarks></remarks>
      Public Sub New(ByVal from As String, ByVal [to] As String, ByVal subject As String, ByVal smtpServer As String, ByVal displayText As String, ByVal smtpUser As String, ByVal smtpPassword As String)
         ' The display text is normalised before the base constructor runs. CC, Bcc and Body
         ' always start empty and can only be filled afterwards through their properties.
         MyBase.new(CheckDisplayText(displayText))
         Me.From = from
         Me.To = [to]
         Me.CC = ""
         Me.Bcc = ""
         Me.Subject = subject
         Me.Body = ""
         Me.SmtpServer = smtpServer
         Me.SmtpUser = smtpUser
         Me.SmtpPassword = smtpPassword
      End Sub

#End Region

#Region "Properties"

      ''' <summary>
      ''' None of these properties validates its value; Nothing or a malformed address is stored
      ''' exactly as given.
      ''' </summary>
      Public Property From() As String
         Get
            Return m_From
         End Get
         Set(ByVal value As String)
            m_From = value
         End Set
      End Property

      Public Property [To]() As String
         Get
            Return m_To
         End Get
         Set(ByVal value As String)
            m_To = value
         End Set
      End Property

      Public Property CC() As String
         Get
            Return m_CC
         End Get
         Set(ByVal value As String)
            m_CC = value
         End Set
      End Property

      Public Property Bcc() As String
         Get
            Return m_Bcc
         End Get
         Set(ByVal value As String)
            m_Bcc = value
         End Set
      End Property

      Public Property Subject() As String
         Get
            Return m_Subject
         End Get
         Set(ByVal value As String)
            m_Subject = value
         End Set
      End Property

      Public Property Body() As String
         Get
            Return m_Body
         End Get
         Set(ByVal value As String)
            m_Body = value
         End Set
      End Property

      Public Property SmtpServer() As String
         Get
            Return m_SMTPServer
         End Get
         Set(ByVal value As String)
            m_SMTPServer = value
         End Set
      End Property

      Public Property SmtpUser() As String
         Get
            Return m_User
         End Get
         Set(ByVal value As String)
            m_User = value
         End Set
      End Property

      Public Property SmtpPassword() As String
         Get
            Return m_Password
         End Get
         Set(ByVal value As String)
            m_Password = value
         End Set
      End Property

#End Region

#Region "Protected Methods"

      ''' <summary>
      ''' Mails the exception chain as text, with the error data as XML attachment. Fields left
      ''' empty take the SmtpExport_* settings; the server may be given as host:port.
      ''' </summary>
      Protected Overrides Function ExportSTA(ByVal owner As System.Windows.Forms.IWin32Window, ByVal ds As System.Data.DataSet, ByVal ex As System.Exception) As Boolean
         Dim server As String = IfEmpty(Me.SmtpServer, My.Settings.SmtpExport_Server)
         Dim host As String = server
         Dim port As Integer = 25
         Dim i As Integer = server.LastIndexOf(":"c)
         If (i > 0 AndAlso Integer.TryParse(server.Substring(i + 1), port)) Then
            host = server.Substring(0, i)
         Else
            port = 25
         End If

         Using msg As New System.Net.Mail.MailMessage(IfEmpty(Me.From, My.Settings.SmtpExport_From), IfEmpty(Me.To, My.Settings.SmtpExport_To))
            If (Not String.IsNullOrEmpty(Me.CC)) Then msg.CC.Add(Me.CC)
            If (Not String.IsNullOrEmpty(Me.Bcc)) Then msg.Bcc.Add(Me.Bcc)
            msg.Subject = IfEmpty(Me.Subject, My.Settings.SmtpExport_Subject)
            msg.Body = CheckMailSeparator(Me.Body) & ErrorHelper.CreateString(ex, True)
            If (ds IsNot Nothing) Then
               Dim data As Byte() = System.Text.Encoding.UTF8.GetBytes(ds.GetXml())
               msg.Attachments.Add(New System.Net.Mail.Attachment(New System.IO.MemoryStream(data), "error.xml", "text/xml"))
            End If

            Using client As New System.Net.Mail.SmtpClient(host, port)
               If (Not String.IsNullOrEmpty(Me.SmtpUser)) Then
                  client.Credentials = New System.Net.NetworkCredential(Me.SmtpUser, Me.SmtpPassword)
               End If
               Try
                  client.Send(msg)
               Catch smtpEx As System.Net.Mail.SmtpException
                  ' The mail could not be delivered; the dialog stays open
                  MessageBox.Show(owner, smtpEx.Message, Me.DisplayText, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                  Return False
               End Try
            End Using
         End Using
         Return True
      End Function

      Private Shared Function IfEmpty(ByVal value As String, ByVal defaultValue As String) As String
         Return If(String.IsNullOrEmpty(value), defaultValue, value)
      End Function

#End Region

#Region "Private Methods"

      ''' <summary>Returns displayText, or the default display text when it is blank</summary>
      ''' <param name="displayText">Text to be shown in the user interface</param>
      ''' <returns>String</returns>
      ''' <remarks></remarks>
      Private Shared Function CheckDisplayText(ByVal displayText As String) As String
         ' Check if the displayText is not defined
         If (Not String.IsNullOrEmpty(displayText) AndAlso (Not displayText.Trim = "")) Then
            Return displayText
         End If

         ' Return default value
         Return "By Mail..."
      End Function

      ''' <summary>Check if the mail separator should be added to the message</summary>
      ''' <param name="body">Message to be checked</param>
      ''' <returns>String</returns>
      ''' <remarks></remarks>
      Private Shared Function CheckMailSeparator(ByVal body As String) As String
         ' Return the message unchanged
         Return body
      End Function

#End Region

   End Class

End Namespace
