Imports System.Net
Imports System.Net.Mail

''' <summary>
''' One e-mail. With New(True) the sender, recipients, subject, body and SMTP server come from the
''' settings Initparams loaded; with New(False) the caller sets From, To, Subject, Body and smtp.
''' </summary>
Public Class SMTPEmail

    Private ReadOnly message As New MailMessage
    Public smtp As New SmtpClient

    Public Sub New(ByVal fromSettings As Boolean)
        If Not fromSettings Then Return
        With Utils.loadedSettings
            message.From = New MailAddress(.mailFrom)
            AddAddresses(message.To, .mailTo)
            AddAddresses(message.CC, .mailCC)
            AddAddresses(message.Bcc, .mailBCC)
            message.Subject = .mailSubject
            message.Body = .mailBody
            smtp.Host = .smtpHost
            If Not String.IsNullOrEmpty(.smtpPort) Then smtp.Port = CInt(.smtpPort)
            If Not String.IsNullOrEmpty(.smtpAccount) Then smtp.Credentials = New NetworkCredential(.smtpAccount, .smtpPassword)
            smtp.EnableSsl = .smtpUseSSL
        End With
    End Sub

    ''' <summary>
    ''' The settings' address fields may hold several addresses, separated by ";" or ",".
    ''' </summary>
    Private Sub AddAddresses(ByVal addresses As MailAddressCollection, ByVal list As String)
        For Each address As String In list.Split({";"c, ","c}, StringSplitOptions.RemoveEmptyEntries)
            If address.Trim() <> "" Then addresses.Add(address.Trim())
        Next
    End Sub

    Public Property From As MailAddress
        Get
            Return message.From
        End Get
        Set(ByVal value As MailAddress)
            message.From = value
        End Set
    End Property

    Public ReadOnly Property [To] As MailAddressCollection
        Get
            Return message.To
        End Get
    End Property

    Public Property Subject As String
        Get
            Return message.Subject
        End Get
        Set(ByVal value As String)
            message.Subject = value
        End Set
    End Property

    Public Property Body As String
        Get
            Return message.Body
        End Get
        Set(ByVal value As String)
            message.Body = value
        End Set
    End Property

    Public Sub AddAttachments(ByVal files As List(Of String))
        For Each file As String In files
            message.Attachments.Add(New Attachment(file))
        Next
    End Sub

    ''' <summary>
    ''' Sends the message, then lets go of the attached files, also when sending fails. Mono's
    ''' MailMessage.Dispose leaves the attachments' files open, so each attachment is disposed itself:
    ''' otherwise the next status query could not rewrite request.xml.
    ''' </summary>
    Public Sub Send()
        Try
            smtp.Send(message)
        Finally
            For Each attachment As Attachment In message.Attachments
                attachment.Dispose()
            Next
            message.Dispose()
        End Try
    End Sub
End Class
