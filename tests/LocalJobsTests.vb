Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text

''' <summary>
''' The Main window's start and its jobs that run without the service: the settings dialog, the schema
''' checks, the viewers, and Utils.Send against a local listener.
''' </summary>
Public Class LocalJobsTests
    Implements IDisposable

    ''' <summary>
    ''' Folder of the assembly that defines AppSettings; both paths below are resolved inside it,
    ''' next to the library rather than the test's working directory.
    ''' </summary>
    Private Shared ReadOnly libraryFolder As String = Path.GetDirectoryName(GetType(AppSettings).Assembly.Location)
    ''' <summary>
    ''' File the settings dialog's OK writes and Initparams reads back; Dispose deletes it after
    ''' every test so saved settings from one test never reach the next.
    ''' </summary>
    Private Shared ReadOnly settingsFile As String = Path.Combine(libraryFolder, "OnlineSzamla.config")
    Private Shared ReadOnly xsdFile As String = Path.Combine(libraryFolder, "InvoiceDefs", "invoiceData.xsd")

    ''' <summary>
    ''' Minimal invoice the schema check accepts; InvalidInvoice is made from it by text
    ''' replacement, so the "supplierName&gt;" and "&gt;1000&lt;" substrings must stay in it.
    ''' </summary>
    Public Const ValidInvoice As String = "<?xml version=""1.0"" encoding=""utf-8""?>" &
        "<InvoiceData xmlns=""http://schemas.nav.gov.hu/OSA/2.0/data""><invoiceNumber>SZ-1</invoiceNumber><invoiceIssueDate>2026-12-15</invoiceIssueDate>" &
        "<invoiceMain><invoice><invoiceHead><supplierInfo><supplierTaxNumber><taxpayerId>11111111</taxpayerId></supplierTaxNumber>" &
        "<supplierName>Szállító Kft.</supplierName><supplierAddress><simpleAddress><countryCode>HU</countryCode><postalCode>1111</postalCode>" &
        "<city>Budapest</city><additionalAddressDetail>Fő utca 1.</additionalAddressDetail></simpleAddress></supplierAddress></supplierInfo></invoiceHead>" &
        "<invoiceLines><line><lineNumber>1</lineNumber><lineAmountsNormal><lineVatRate><vatPercentage>0.27</vatPercentage></lineVatRate></lineAmountsNormal></line></invoiceLines>" &
        "<invoiceSummary><summaryNormal><summaryByVatRate><vatRate><vatPercentage>0.27</vatPercentage></vatRate></summaryByVatRate>" &
        "<invoiceNetAmount>1000</invoiceNetAmount><invoiceVatAmount>270</invoiceVatAmount><invoiceVatAmountHUF>270</invoiceVatAmountHUF></summaryNormal></invoiceSummary>" &
        "</invoice></invoiceMain></InvoiceData>"

    ''' <summary>
    ''' A wrong element name and a bad number.
    ''' </summary>
    Public Shared ReadOnly InvalidInvoice As String = ValidInvoice.Replace("supplierName>", "supplierNev>").Replace(">1000<", ">1000x<")

    ''' <summary>
    ''' Writes to a fixed name in the temp folder, overwriting any earlier file of that name, and
    ''' returns the full path, which the viewer test uses as the expected window title.
    ''' </summary>
    Private Shared Function WriteTemp(ByVal name As String, ByVal text As String) As String
        Dim file As String = Path.Combine(Path.GetTempPath(), name)
        IO.File.WriteAllText(file, text)
        Return file
    End Function

    ''' <summary>
    ''' Searches the whole control tree and casts the first match; an unknown name makes index 0 of
    ''' the empty array throw IndexOutOfRangeException, and a control of another type throws
    ''' InvalidCastException.
    ''' </summary>
    Private Shared Function FindControl(Of T As Control)(ByVal form As Form, ByVal name As String) As T
        Return CType(form.Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>
    ''' xUnit builds a new instance for each test and disposes it afterwards, so this runs after
    ''' each test: it drops the saved settings, clears the service address override and reloads
    ''' Utils' fields from a state with no settings file.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If IO.File.Exists(settingsFile) Then IO.File.Delete(settingsFile)
        Environment.SetEnvironmentVariable(Utils.ServiceUrlVariable, Nothing)
        Utils.Initparams()
    End Sub

    <Fact>
    Public Sub MainWindowStartsAndTheVersionTabShowsTheHistory()
        ' The form is really shown so its labels and tabs hold their runtime contents before the
        ' controls are read by their designer names.
        Using main As New teszt_vb.Main
            main.Show()
            Assert.Equal("Onlineszamla példaprogram VB .NET", main.Text)
            Assert.Equal("Verzió:1.32", FindControl(Of Label)(main, "Label3").Text)
            Assert.Equal("VALVATRA", FindControl(Of Label)(main, "Label5").Text)
            Assert.Equal("2018.05.28", FindControl(Of Label)(main, "Label6").Text)
            Assert.False(FindControl(Of Button)(main, "Check3rdButton").Visible)
            Dim tabs As TabControl = FindControl(Of TabControl)(main, "tabControl1")
            ' Selecting the version tab is expected to load Utils.History into RichTextBox1;
            ' switching back to the first tab must then empty both text boxes.
            tabs.SelectedTab = CType(main.Controls.Find("tabPage6", True)(0), TabPage)
            Assert.Equal(Utils.History, FindControl(Of RichTextBox)(main, "RichTextBox1").Text)
            ' Text is put here first so the tab change can be seen to clear this box as well.
            FindControl(Of RichTextBox)(main, "RichTextBox2").Text = "valasz"
            tabs.SelectedIndex = 0
            Assert.Equal("", FindControl(Of RichTextBox)(main, "RichTextBox1").Text)
            Assert.Equal("", FindControl(Of RichTextBox)(main, "RichTextBox2").Text)
        End Using
    End Sub

    <Fact>
    Public Sub SettingsDialogOkSavesTheSettingsAndInitparamsTakesTheNewLogin()
        ' login starts as "elso" while t_login holds "tesztelo"; once tesztUsed is set to True
        ' through the dialog, Initparams is expected to take "tesztelo" as Utils.login.
        Dim settings As New AppSettings With {.login = "elso", .t_login = "tesztelo", .t_password = "tesztjelszo", .tesztWarning = False}
        ' A Forms timer ticks on the UI message loop, so its handler runs while Utils.Settings
        ' shows its dialog; every 100 ms it checks whether the dialog is open yet.
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick,
            Sub()
                Dim dialog As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Text = "Beállítások")
                If dialog Is Nothing Then Return
                ' Stopped before acting so no later tick can edit or accept the dialog a second
                ' time.
                timer.Stop()
                Dim grid As PropertyGrid = dialog.Controls.OfType(Of PropertyGrid)().First()
                Assert.Same(settings, grid.SelectedObject)
                ' Sets tesztUsed through the PropertyGrid's type descriptor, as an edit in the
                ' grid would, before the accept button closes the dialog with OK.
                ComponentModel.TypeDescriptor.GetProperties(grid.SelectedObject)("tesztUsed").SetValue(grid.SelectedObject, True)
                CType(dialog.AcceptButton, Button).PerformClick()
            End Sub
        timer.Start()
        ' Returns after the dialog has closed, so the file read below already holds what OK saved.
        Utils.Settings(settings)
        timer.Dispose()
        Assert.Contains("<tesztUsed>true</tesztUsed>", IO.File.ReadAllText(settingsFile))
        ' Reloads from the saved file; the token request's generated XML must then carry the new
        ' login.
        Utils.Initparams()
        Assert.Equal("tesztelo", Utils.login)
        Assert.Contains("<login>tesztelo</login>", New SzlaTokenExchangeRequest().GenXML())
    End Sub

    <Fact>
    Public Sub SchemaCheckSaysValidOrListsEveryErrorWithItsPosition()
        Assert.StartsWith("Az XML fájl érvényes", Utils.XsdXmlSchemaValidate(WriteTemp("valid.xml", ValidInvoice), xsdFile))
        Dim errors As String() = Utils.XsdXmlSchemaValidate(WriteTemp("invalid.xml", InvalidInvoice), xsdFile).Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
        Assert.Equal(2, errors.Length)
        Assert.Contains("supplierNev", errors(0))
        Assert.Contains("1000x", errors(1))
        Assert.All(errors, Sub(line) Assert.Matches("sor 1, pozíció \d+", line))
    End Sub

    <Fact>
    Public Sub ThirdPartyCheckPrintsWhatTheConfiguredToolSays()
        ' {0} is filled with the XML path and {1} with the schema path, each quoted so the "valid
        ' invoice.xml" name with its space reaches xmllint as one argument.
        Dim settings As New AppSettings With {.testToolUsing = True, .testToolPath = "xmllint", .testToolCommand = "--noout --schema ""{1}"" ""{0}""", .testXSDpath = xsdFile}
        settings.Save()
        ' Initparams reads the settings just saved, so testToolUsing and XSDFilePath reflect them.
        Utils.Initparams()
        Assert.True(Utils.testToolUsing)
        Assert.Contains("validates", Utils.XsdXmlValidate(WriteTemp("valid invoice.xml", ValidInvoice), Utils.XSDFilePath))
        Assert.Contains("fails to validate", Utils.XsdXmlValidate(WriteTemp("invalid.xml", InvalidInvoice), Utils.XSDFilePath))
    End Sub

    <Fact>
    Public Sub FileViewerShowsTheFileAndShowViewerOpensTheViewer()
        Dim file As String = WriteTemp("viewed.xml", ValidInvoice)
        Utils.FileViewer(file)
        ' The viewer's title is the file's full path, which is how it is picked out among open
        ' forms; Single fails if zero or two windows match.
        Dim viewer As Form = Application.OpenForms.Cast(Of Form)().Single(Function(f) f.Text = file)
        Assert.Equal(ValidInvoice, viewer.Controls.OfType(Of TextBox)().Single().Text)
        viewer.Close()
        ' Even with an empty path, ShowViewer opens exactly one frmViewer window.
        Utils.ShowViewer("")
        Dim xsdViewer As Form = Application.OpenForms.OfType(Of frmViewer)().Single()
        Assert.Equal("XSD / XML megtekintő, szótárazó", xsdViewer.Text)
        xsdViewer.Close()
    End Sub

    <Fact>
    Public Sub SendPutsASuccessBodyIntoResponseAndAnErrorBodyIntoErrorresponse()
        ' Port 0 lets the system choose a free port; the probe is stopped at once so the
        ' HttpListener below can bind that same number.
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Using listener As New HttpListener
            listener.Prefixes.Add(String.Format("http://127.0.0.1:{0}/", port))
            listener.Start()
            ' Points Utils.Send at the local listener; the "/svc/" part lets the assertion check
            ' that the request's uri is appended to this base address.
            Environment.SetEnvironmentVariable(Utils.ServiceUrlVariable, String.Format("http://127.0.0.1:{0}/svc/", port))
            ' Two rounds: a 200 reply must land in args.response only, a 500 reply in
            ' args.errorresponse only.
            For Each reply As KeyValuePair(Of Integer, String) In {New KeyValuePair(Of Integer, String)(200, "<?xml version=""1.0""?><ok/>"),
                                                                  New KeyValuePair(Of Integer, String)(500, "<?xml version=""1.0""?><hiba/>")}
                Dim status As Integer = reply.Key
                Dim received As String = Nothing
                ' GetContext blocks until a request arrives while Utils.Send blocks this thread
                ' for the reply, so the server side runs on a pool thread and serves exactly one
                ' request per round.
                Dim server As Threading.Tasks.Task = Threading.Tasks.Task.Run(
                    Sub()
                        Dim context As HttpListenerContext = listener.GetContext()
                        Using reader As New StreamReader(context.Request.InputStream)
                            ' Records path and body together, so one assertion checks both where
                            ' Send posted and that the accented body arrived intact.
                            received = context.Request.Url.AbsolutePath & " " & reader.ReadToEnd()
                        End Using
                        context.Response.StatusCode = status
                        Dim body As Byte() = Encoding.UTF8.GetBytes(reply.Value)
                        context.Response.OutputStream.Write(body, 0, body.Length)
                        context.Response.Close()
                    End Sub)
                Dim args As New SendRequestEventArgs With {.uri = "tokenExchange", .xmldata = "<kérés/>"}
                Utils.Send(args)
                ' Waiting makes sure received is written before it is read, and rethrows any
                ' exception raised inside the server lambda.
                server.Wait()
                Assert.Equal("/svc/tokenExchange <kérés/>", received)
                Assert.Equal(If(status = 200, reply.Value, Nothing), args.response)
                Assert.Equal(If(status = 200, Nothing, reply.Value), args.errorresponse)
            Next
        End Using
    End Sub
End Class
