Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports TdsServer

''' <summary>
''' AppSettings.Save/Load(connectionString, commandString) through SqlClient against the TDS stand-in
''' (stubs/TdsServer), and the status query's tracking mail (SMTPEmail(True)) against Python's smtpd.
''' </summary>
Public Class SettingsStoreAndMailTests
    Implements IDisposable

    Public Const SaveCommand As String = "UPDATE settings SET navonlineparam = @navonlineparam"
    ''' <summary>
    ''' Load reads the single navonlineparam column back from the first row.
    ''' </summary>
    Public Const LoadCommand As String = "SELECT navonlineparam FROM settings"
    ''' <summary>
    ''' Dispose deletes the settings file of this default name, so settings saved by
    ''' SaveMailSettings do not carry over into other tests.
    ''' </summary>
    Private Shared ReadOnly settingsFile As String = Path.Combine(Path.GetDirectoryName(GetType(AppSettings).Assembly.Location), "OnlineSzamla.config")
    Private ReadOnly sqlHost As New TdsServerHost(0)

    Public Sub New()
        sqlHost.Start()
    End Sub

    ''' <summary>
    ''' Initparams runs after the settings file is deleted, so Utils is loaded again without the
    ''' mail settings a test saved.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        sqlHost.Stop()
        If File.Exists(settingsFile) Then File.Delete(settingsFile)
        Utils.Initparams()
    End Sub

    Private ReadOnly Property ConnectionString As String
        Get
            Return "Data Source=127.0.0.1," & sqlHost.Port & ";User ID=sa;Password=x;Connect Timeout=5"
        End Get
    End Property

    <Fact>
    Public Sub SaveThroughTheSqlStandInAndLoadBackGiveTheSameSettings()
        Dim saved As New AppSettings With {.login = "tesztelek", .password = "Jelszó-123", .proxyUsed = 2, .proxy = "127.0.0.1:3128"}
        saved.Save(ConnectionString, SaveCommand)
        ' StoredValue is what the UPDATE sent, so this checks that the stored settings do not hold
        ' the plain password encoded.
        Assert.DoesNotContain(Convert.ToBase64String(Text.Encoding.UTF8.GetBytes("Jelszó-123")), sqlHost.StoredValue)

        Dim loaded As AppSettings = New AppSettings().Load(ConnectionString, LoadCommand)
        Assert.Equal("tesztelek", loaded.login)
        Assert.Equal("Jelszó-123", loaded.password)
        ' Equal encrypted bytes show that the encrypted form passes through the store unchanged.
        Assert.Equal(saved.encryptPassword, loaded.encryptPassword)
        Assert.Equal(2, loaded.proxyUsed)
        Assert.Equal("127.0.0.1:3128", loaded.proxy)
    End Sub

    <Fact>
    Public Sub LoadBeforeAnySaveGivesDefaultSettings()
        ' With nothing stored, the SELECT gives no value, and Load must fall back to defaults:
        ' empty strings, proxyUsed 0 and tesztWarning True.
        Dim loaded As AppSettings = New AppSettings().Load(ConnectionString, LoadCommand)
        Assert.Null(sqlHost.StoredValue)
        Assert.Equal("", loaded.login)
        Assert.Equal("", loaded.password)
        Assert.Equal(0, loaded.proxyUsed)
        Assert.True(loaded.tesztWarning)
    End Sub

    ''' <summary>
    ''' What Main.SendMail does after a status query with tracking on: SMTPEmail(True) from the settings
    ''' Initparams loaded, with request.xml and response.xml from the temp folder attached.
    ''' </summary>
    <Fact>
    Public Sub TrackingMailWithBothAttachmentsReachesARealSmtpServer()
        ' The server starts first, because its port has to be written into the settings before
        ' Initparams reads them.
        Using smtpd As New Smtpd()
            SaveMailSettings(smtpd.Port)
            ' Initparams copies the saved settings into Utils, and SMTPEmail(True) is then built
            ' from those values.
            Utils.Initparams()
            Dim attachments As New List(Of String)
            For Each name As String In {"request.xml", "response.xml"}
                ' Each file holds an empty element named after it, so "request.xml" holds
                ' "<request/>", which Attachment later decodes and compares.
                IO.File.WriteAllText(Path.Combine(Path.GetTempPath(), name), "<" & name.Replace(".xml", "") & "/>")
                ' The attachment path points to the same temp folder the file was written to,
                ' built with a backslash separator.
                attachments.Add(My.Computer.FileSystem.SpecialDirectories.Temp + "\" + name)
            Next
            Dim email As New SMTPEmail(True)
            email.AddAttachments(attachments)
            email.Send()

            Dim text As String = smtpd.WaitForMessage()
            ' A count of one shows that the server printed one message for all recipients, not one
            ' per recipient.
            Assert.Equal(1, CountOf(text, "MESSAGE FOLLOWS"))
            Assert.Contains("From: billing@sender.example", text)
            Assert.Contains("To: boss@company.example", text)
            ' The settings separate CC addresses with "; ", but the Cc header must list them with
            ' ", ".
            Assert.Contains("Cc: cc1@company.example, cc2@company.example", text)
            ' The BCC address must be among the envelope recipients in the dialogue. The next
            ' assertion checks that no Bcc header line appears in the printed message.
            Assert.Contains("recips: ['boss@company.example', 'cc1@company.example', 'cc2@company.example', 'bcc@company.example']", smtpd.Dialogue)
            Assert.DoesNotContain("b'Bcc:", text)
            Assert.Equal("<request/>", Attachment(text, "request.xml"))
            Assert.Equal("<response/>", Attachment(text, "response.xml"))
        End Using
    End Sub

    ''' <summary>
    ''' The whole job: the Main window's status query with "E-mail követés" on, against the invoice service
    ''' stand-in (an unknown transaction, so the response is the service's error), mails request.xml and
    ''' response.xml. A timer closes the message boxes the window shows ("2 csatolmány küldése").
    ''' </summary>
    <Fact>
    Public Sub StatusQueryWithTrackingOnMailsRequestAndResponse()
        Dim service As New NavService.NavServiceHost(FreePort(), Path.Combine(Path.GetDirectoryName(New Uri(GetType(NavService.NavServiceHost).Assembly.CodeBase).LocalPath), "NavServiceData.xml"))
        service.Start()
        Environment.SetEnvironmentVariable(Utils.ServiceUrlVariable, service.Url)
        Dim boxes As Integer = 0
        ' On each tick, every open form other than main is closed and counted in boxes.
        Dim timer As New Timer With {.Interval = 100}
        Try
            Using smtpd As New Smtpd(), main As New teszt_vb.Main
                SaveMailSettings(smtpd.Port)
                main.Show()
                Utils.login = "teszt1" : Utils.password = "Teszt1-jelszo" : Utils.taxNumber = "12345678"
                Utils.signKey = "ab-1234-5678-cdef-90ab-cdef12345678" : Utils.decKey = "1A8G6R5K0A4A3D9J"
                ' Controls.Find with True searches nested containers, and indexing the result with
                ' 0 throws if no control has that name.
                CType(main.Controls.Find("tabControl1", True)(0), TabControl).SelectedTab = CType(main.Controls.Find("tabPage2", True)(0), TabPage)
                CType(main.Controls.Find("TrackingCheckBox", True)(0), CheckBox).Checked = True
                main.Controls.Find("textBox2", True)(0).Text = "NINCS-ILYEN-1"
                AddHandler timer.Tick, Sub()
                                           ' ToList takes a copy first, because closing a form
                                           ' changes OpenForms while the loop runs.
                                           For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f IsNot main).ToList()
                                               boxes += 1
                                               box.Close()
                                           Next
                                       End Sub
                timer.Start()
                ' The click runs the status query on the UI thread. Any message boxes it shows are
                ' closed by the timer.
                CType(main.Controls.Find("button2", True)(0), Button).PerformClick()

                Dim text As String = smtpd.WaitForMessage()
                Assert.Equal(1, CountOf(text, "MESSAGE FOLLOWS"))
                Assert.Contains("<transactionId>NINCS-ILYEN-1</transactionId>", Attachment(text, "request.xml"))
                Assert.Contains("INVALID_TRANSACTION_ID", Attachment(text, "response.xml"))
                ' Exactly one box must have been closed, and it is the one that announces the
                ' attachments being sent.
                Assert.Equal(1, boxes)
                ' The mail let go of the attached files: the next query can rewrite them.
                IO.File.WriteAllText(Path.Combine(Path.GetTempPath(), "request.xml"), "")
            End Using
        Finally
            timer.Dispose()
            service.Stop()
            Environment.SetEnvironmentVariable(Utils.ServiceUrlVariable, Nothing)
        End Try
    End Sub

    Private Shared Sub SaveMailSettings(ByVal port As Integer)
        Dim settings As New AppSettings With {.mailFrom = "billing@sender.example", .mailTo = "boss@company.example",
            .mailCC = "cc1@company.example; cc2@company.example", .mailBCC = "bcc@company.example", .mailSubject = "Státusz lekérdezés",
            .mailBody = "Csatolva a kérés és a válasz", .smtpHost = "127.0.0.1", .smtpPort = port.ToString}
        ' Save with no arguments writes the default settings file. The port is stored as a string.
        settings.Save()
    End Sub

    ''' <summary>
    ''' The decoded text of an attachment in the message smtpd printed (one b'...' line per line of mail).
    ''' </summary>
    Private Shared Function Attachment(ByVal text As String, ByVal name As String) As String
        ' The printed message is split on LF, and the trailing CR is trimmed from each line.
        Dim lines As List(Of String) = text.Split({vbLf}, StringSplitOptions.None).Select(Function(l) l.TrimEnd(vbCr(0))).ToList()
        ' Adding 2 skips the filename line and the empty line that follows it, landing on the
        ' first Base64 line.
        Dim i As Integer = lines.FindIndex(Function(l) l.Contains("filename=" & name)) + 2
        Dim base64 As New Text.StringBuilder
        ' Printed lines look like b'...', and an empty line printed as b'' ends the Base64 block.
        While lines(i) <> "b''"
            ' The two-character b' prefix and the closing quote are removed, so b'xyz' gives xyz.
            base64.Append(lines(i).Substring(2, lines(i).Length - 3))
            i += 1
        End While
        Return System.Text.Encoding.UTF8.GetString(Convert.FromBase64String(base64.ToString)).Trim()
    End Function

    ''' <summary>
    ''' Python's smtpd DebuggingServer on a free port: it prints each message to stdout and, with -d, the SMTP
    ''' dialogue (MAIL FROM, RCPT TO, "recips: [...]") to stderr.
    ''' </summary>
    Private Class Smtpd
        Implements IDisposable
        ''' <summary>
        ''' The port is chosen when the field is initialized, before the constructor starts python3
        ''' with it.
        ''' </summary>
        Public ReadOnly Port As Integer = FreePort()
        Private ReadOnly process As Process
        Private ReadOnly output As New Text.StringBuilder, errors As New Text.StringBuilder

        Public Sub New()
            ' The -u flag unbuffers output so lines arrive as they are printed. The -d flag sends
            ' the dialogue to stderr, -n skips setuid, and -c picks DebuggingServer.
            process = Process.Start(New ProcessStartInfo("python3", "-u -W ignore -m smtpd -d -n -c DebuggingServer 127.0.0.1:" & Port) With {
                .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
            AddHandler process.OutputDataReceived, Sub(sender, e) Append(output, e.Data)
            AddHandler process.ErrorDataReceived, Sub(sender, e) Append(errors, e.Data)
            process.BeginOutputReadLine()
            process.BeginErrorReadLine()
            ' The constructor blocks until the server accepts connections, so a mail sent right
            ' after is not refused.
            WaitForPort(Port)
        End Sub

        ''' <summary>
        ''' The data handlers run on other threads while the test reads the builders, so appends and
        ''' reads lock the same builder.
        ''' </summary>
        Private Shared Sub Append(ByVal builder As Text.StringBuilder, ByVal line As String)
            SyncLock builder
                builder.AppendLine(line)
            End SyncLock
        End Sub

        Public ReadOnly Property Dialogue As String
            Get
                SyncLock errors
                    Return errors.ToString
                End SyncLock
            End Get
        End Property

        Public Function WaitForMessage() As String
            Dim deadline As Date = Now.AddSeconds(10)
            Do
                SyncLock output
                    ' This returns as soon as "END MESSAGE" appears. After 10 seconds it returns
                    ' whatever has arrived, and the assertions then fail on the content.
                    If output.ToString.Contains("END MESSAGE") OrElse Now > deadline Then Return output.ToString
                End SyncLock
                ' DoEvents keeps the UI thread's messages flowing while the test waits.
                Application.DoEvents()
                Threading.Thread.Sleep(100)
            Loop
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            ' The server runs until it is stopped, so it is killed.
            process.Kill()
            process.Dispose()
        End Sub
    End Class

    Private Shared Function CountOf(ByVal text As String, ByVal part As String) As Integer
        ' The removed length divided by the part's length counts non-overlapping occurrences, so
        ' "ab xx ab" with "ab" gives (8 - 4) \ 2 = 2.
        Return (text.Length - text.Replace(part, "").Length) \ part.Length
    End Function

    Private Shared Function FreePort() As Integer
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        ' Port 0 makes the system assign a free port, and the listener is stopped so the caller
        ' can bind to it.
        FreePort = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
    End Function

    Private Shared Sub WaitForPort(ByVal port As Integer)
        Dim deadline As Date = Now.AddSeconds(10)
        Do
            Try
                ' A successful connection shows that the port is listening, and the client is
                ' closed at once.
                Using client As New TcpClient("127.0.0.1", port)
                    Return
                End Using
            Catch ex As SocketException
                ' Refused connections are retried every 100 ms, and the last error is rethrown
                ' once 10 seconds have passed.
                If Now > deadline Then Throw
                Threading.Thread.Sleep(100)
            End Try
        Loop
    End Sub
End Class
