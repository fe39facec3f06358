' Windows Forms test window for the OnlineSzamla invoice-reporting library. Each operation builds
' a request object, turns it into XML with GenXML, shows it in RichTextBox1 and sends it with
' Send. A non-empty response is shown in RichTextBox2 and summarised in DataGridView1, while an
' empty one goes to WriteErrorResponse. manageInvoice must run tokenExchange first and stops if no
' token comes back. The handlers share the two text panes, the grid and the files request.xml,
' response.xml and szamla.xml in the temp folder, which later buttons read back.
Imports System.Xml.Schema
Imports OnlineSzamla
Imports System.Xml.Linq

Public Class Main

    Private version As String = "Verzió:1.32"
    Private creator As String = "VALVATRA"
    Private created As String = "2018.05.28"
    Private params As New List(Of Param)
    ''' <summary>
    ''' Chooses SetQuery or SetParams in QueryInvoiceadata; it starts True and nothing in this class
    ''' changes it, so SetQuery is the branch taken.
    ''' </summary>
    Dim simpleQuery As Boolean = True
    Dim nErrors As Integer = 0
    Dim strErrorMsg As String = String.Empty
    Public ReadOnly Property Errors As String
        Get
            Return strErrorMsg
        End Get
    End Property


    Private Sub Main_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Label3.Text = version
        Label5.Text = creator
        Label6.Text = created

        ' Selecting index 0 at load means manageInvoice never receives -1 as its operation before
        ' the user picks one.
        comboBox1.SelectedIndex = 0

        '======= fejlesztés===================
        My.Settings.OnlineSzamlaSettings = New AppSettings
        ' Load is called on the new instance, and its return value is stored back as the settings
        ' in use.
        My.Settings.OnlineSzamlaSettings = My.Settings.OnlineSzamlaSettings.Load()

        ' Login, tax number, password and the two keys are assigned after Initparams has run;
        ' Button9 reruns Initparams but does not assign them again.
        OnlineSzamla.Utils.Initparams()
        OnlineSzamla.Utils.login = "YOUR_LOGIN"
        OnlineSzamla.Utils.taxNumber = "YOUR_TAX_NUMBER"
        OnlineSzamla.Utils.password = "YOUR_PASSWORD"
        OnlineSzamla.Utils.signKey = "YOUR_SIGN_KEY"
        OnlineSzamla.Utils.decKey = "YOUR_DECRYPTION_KEY"
        ' Check3rdButton stays hidden unless Utils.testToolUsing is True.
        If OnlineSzamla.Utils.testToolUsing = False Then
            Check3rdButton.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' One handler serves five buttons and dispatches on the caption in upper case, so each caption
    ''' must match one of the Case strings; any other caption only clears the panes and grid. The
    ''' late-bound sender.text call needs Option Strict Off.
    ''' </summary>
    Private Sub button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles button2.Click, button1.Click, button5.Click, button4.Click, button3.Click

        Me.RichTextBox1.Text = ""
        Me.RichTextBox2.Text = ""
        DataGridView1.DataSource = Nothing
        DataGridView1.Columns.Clear()
        invoiceButton.Enabled = False
        auditDataRadioButton.Enabled = True
        digestListRadioButton.Enabled = True

        Select Case sender.text.toupper

            Case "MANAGEINVOICE"
                ' The combo index is converted straight to OperationType, so item order in
                ' comboBox1 must follow the enum's numeric values, with index 0 mapping to the
                ' member whose value is 0.
                manageInvoice(textBox1.Text, comboBox1.SelectedIndex)
            Case "QUERYINVOICESTATUS"
                queryInvoiceStatus(textBox2.Text)
            Case "TOKENEXCHANGE"
                tokenExchange()
            Case "QUERYTAXPAYER"
                queryTaxPayer(textBox4.Text)
            Case "QUERYINVOICEDATA"
                QueryInvoiceadata()
        End Select


   End Sub

    ''' <summary>
    ''' RadioButton1 switches between picking one XML file and picking a folder, and manageInvoice
    ''' reads the same switch. textBox1 is cleared first, so a cancelled dialog leaves it empty.
    ''' </summary>
    Private Sub button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles button6.Click

        Me.textBox1.Text = ""
        If RadioButton1.Checked = True Then
            Me.OpenFileDialog1.Filter = "XML fájlok|*.xml"
            Me.OpenFileDialog1.Title = "Válasszaki a küldenő XML fájlt"
            If (Me.OpenFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then

                Me.textBox1.Text = (Me.OpenFileDialog1.FileName)

            End If
        Else
            FolderBrowserDialog1.Description = "Válassza ki az XML fájlok könyvtárát"
            FolderBrowserDialog1.ShowNewFolderButton = False
            If (Me.FolderBrowserDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
                Me.textBox1.Text = (Me.FolderBrowserDialog1.SelectedPath)
            End If
        End If
    End Sub

    Private Sub manageInvoice(ByVal XMLfile As String, operation As OperationType)
        ' tokenExchange writes its own request, response and token into the panes and grid; they
        ' stay visible only if it fails, otherwise the lines below overwrite them.
        Dim exchangeToken As String = tokenExchange()
        If String.IsNullOrEmpty(exchangeToken) Then Exit Sub
        Dim manageInvoiceReq As New SzlaManageInvoiceRequest


        If Me.RadioButton1.Checked Then
#Disable Warning
            manageInvoiceReq.AddSzamlaXmlfromFile(XMLfile, operation)
#Enable Warning
        Else
#Disable Warning
            manageInvoiceReq.AddSzamlaXmlfromDirectory(XMLfile, operation)
#Enable Warning
        End If


        manageInvoiceReq.exchangeToken = exchangeToken
        Dim request As String = manageInvoiceReq.GenXML()
        RichTextBox1.Text = OnlineSzamla.Utils.PrettyXML(request)
        manageInvoiceReq.Send(request)
        If Not String.IsNullOrEmpty(manageInvoiceReq.response) Then
            Dim response As XDocument = XDocument.Parse(manageInvoiceReq.response)
            RichTextBox2.Text = response.ToString
            ' The ID is wrapped in CStringItem because DataGridView binds to properties; a bare
            ' String array would show its Length column instead of the text.
            Dim _dataArray() As CStringItem = {New CStringItem(manageInvoiceReq.Transaction.transactionId)}
            DataGridView1.DataSource = _dataArray
        Else
            WriteErrorResponse(manageInvoiceReq)
        End If

    End Sub

    Private Sub queryInvoiceStatus(ByVal tranzakcioID As String)

        Dim attachments As New List(Of String)
        Try

            Dim queryInvoiceStatusReq As New SzlaQueryInvoiceStatus

#Disable Warning
            queryInvoiceStatusReq.SetTransactionID(tranzakcioID)
            queryInvoiceStatusReq.returnOriginalRequest = OriginalRequestcheckBox.Checked

            Dim request As String = queryInvoiceStatusReq.GenXML()
            ' Parse only reformats the generated request for display; malformed output throws here
            ' and lands in the Catch.
            Dim response As XDocument = XDocument.Parse(request)
            RichTextBox1.Text = response.ToString
            ' With tracking on, each step adds its temp file to attachments. Passing False to
            ' OpenTextFileWriter overwrites the previous run's file instead of appending.
            If TrackingCheckBox.Checked Then
                '.... Csatolt fájl az e-mailhez
                Dim sw As System.IO.StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(My.Computer.FileSystem.SpecialDirectories.Temp + "\request.xml", False)
                sw.WriteLine(RichTextBox1.Text)
                sw.Close()
                attachments.Add(My.Computer.FileSystem.SpecialDirectories.Temp + "\request.xml")
            End If

            queryInvoiceStatusReq.Send(request)

            If Not String.IsNullOrEmpty(queryInvoiceStatusReq.response) Then
                response = XDocument.Parse(queryInvoiceStatusReq.response)
                RichTextBox2.Text = response.ToString
                ' The grid is filled only when funcCode equals 0 and processingResults is not
                ' Nothing; otherwise just the response text is shown.
                If queryInvoiceStatusReq.InvoiceStatus.result.funcCode = 0 Then
                    If Not queryInvoiceStatusReq.InvoiceStatus.result.message Is Nothing Then
                        textBox2.Text = queryInvoiceStatusReq.InvoiceStatus.result.message
                    End If
                    If Not queryInvoiceStatusReq.InvoiceStatus.processingResults Is Nothing Then
                        textBox2.Text = queryInvoiceStatusReq.InvoiceStatus.result.message
                        Me.DataGridView1.DataSource = queryInvoiceStatusReq.getProcessingResultArray
                    End If
                End If
            Else
                WriteErrorResponse(queryInvoiceStatusReq)
            End If

            If TrackingCheckBox.Checked Then
                Dim sw As System.IO.StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(My.Computer.FileSystem.SpecialDirectories.Temp + "\response.xml", False)
                sw.WriteLine(RichTextBox2.Text.ToString)
                sw.Close()
                attachments.Add(My.Computer.FileSystem.SpecialDirectories.Temp + "\response.xml")
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Helyi hibaüzenet InvoiceQueryRequest", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)

        Finally
            ' Runs after success and failure alike, so the mail carries whatever files were
            ' written. For example, if Send throws after request.xml exists, Count is 1 and only
            ' the request is mailed.
            If TrackingCheckBox.Checked Then
                If attachments.Count > 0 Then
                    MessageBox.Show(attachments.Count.ToString + " csatolmány küldése")
                    SendMail(attachments)
                End If
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Returns decodedExchangeToken after a non-empty response and Nothing after an empty one. A
    ''' response with an empty token still returns an empty string, which manageInvoice's
    ''' IsNullOrEmpty check also rejects.
    ''' </summary>
    Private Function tokenExchange() As String


        Dim tokenExchangeReq As New SzlaTokenExchangeRequest

        Dim request As String = tokenExchangeReq.GenXML
        Dim reqResponse As XDocument = XDocument.Parse(request)
        RichTextBox1.Text = reqResponse.ToString


        tokenExchangeReq.Send(request)

        If Not String.IsNullOrEmpty(tokenExchangeReq.response) Then
            Dim response As XDocument = XDocument.Parse(tokenExchangeReq.response)
            RichTextBox2.Text = response.ToString
            Dim _dataArray() As CStringItem = {New CStringItem(tokenExchangeReq.decodedExchangeToken)}
            DataGridView1.DataSource = _dataArray
            Return tokenExchangeReq.decodedExchangeToken
        Else
            WriteErrorResponse(tokenExchangeReq)
            Return Nothing
        End If

    End Function


    Private Sub queryTaxPayer(ByVal taxNumber As String)
        Dim SzlaTaxpayerQueryRequest As New SzlaQueryTaxpayer
        SzlaTaxpayerQueryRequest.SetTaxNumber(textBox4.Text)

        Dim request As String = SzlaTaxpayerQueryRequest.GenXML()
        Dim reqResponse As XDocument = XDocument.Parse(request)
        RichTextBox1.Text = reqResponse.ToString

        SzlaTaxpayerQueryRequest.Send(request)

        If Not String.IsNullOrEmpty(SzlaTaxpayerQueryRequest.response) Then
            Dim response As XDocument = XDocument.Parse(SzlaTaxpayerQueryRequest.response)
            RichTextBox2.Text = response.ToString
            ' textBox2 is also the transaction-ID input used by queryInvoiceStatus, so the result
            ' message replaces any ID typed there.
            Me.textBox2.Text = SzlaTaxpayerQueryRequest.TaxPayer.result.message
            If SzlaTaxpayerQueryRequest.isValidTaxpayer Then
                MessageBox.Show("Érvényes adószám")
                Me.DataGridView1.DataSource = SzlaTaxpayerQueryRequest.getTaxPayerAddressArray
            Else
                MessageBox.Show("Érvénytelen adószám")
            End If
        Else
            WriteErrorResponse(SzlaTaxpayerQueryRequest)
        End If
    End Sub

    Private Sub QueryInvoiceadata()
        Dim SzlaInvoiceDataQueryRequest As New SzlaQueryInvoiceRequest
        ' ----- INICIALIZÁLÁS
        If simpleQuery Then
            SzlaInvoiceDataQueryRequest.SetQuery()
        Else
            SzlaInvoiceDataQueryRequest.SetParams()
        End If


        ' ----- KÉRÉSE ÚJ PARAMÉTEREKKEL
        OnlineSzamla.Utils.SetPropertyEx(SzlaInvoiceDataQueryRequest, "page", Convert.ToInt32(NumericUpDown1.Value), True)
        ' SetPropertyEx addresses members by dotted name strings, so "invoiceQuery.invoiceNumber"
        ' must match the request's property path exactly.
        OnlineSzamla.Utils.SetPropertyEx(SzlaInvoiceDataQueryRequest, "invoiceQuery.invoiceNumber", TextBox3.Text.Trim, True)
        OnlineSzamla.Utils.SetPropertyEx(SzlaInvoiceDataQueryRequest, "invoiceQuery.requestAllModification", CheckBox1.Checked, True)

        ' ----- HÍVÁS
        Dim request As String = SzlaInvoiceDataQueryRequest.GenXML()
        Dim reqResponse As XDocument = XDocument.Parse(request)
        RichTextBox1.Text = reqResponse.ToString
        SzlaInvoiceDataQueryRequest.Send(request)

        ' ----- TÁBLAMEGJELENÍTÉS
        If Not String.IsNullOrEmpty(SzlaInvoiceDataQueryRequest.response) Then
            Dim response As XDocument = XDocument.Parse(SzlaInvoiceDataQueryRequest.response)
            RichTextBox2.Text = response.ToString
            Me.TextBox5.Text = SzlaInvoiceDataQueryRequest.currentPage.ToString
            Me.TextBox6.Text = SzlaInvoiceDataQueryRequest.availablePage.ToString

            ' queryResult(0) is read only when at least one page is available. Its invoice bytes,
            ' unzipped when compressed, are decoded as UTF-8 into szamla.xml, which invoiceButton
            ' opens later.
            If SzlaInvoiceDataQueryRequest.queryResults.availablePage > 0 Then
                Dim sw As System.IO.StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(My.Computer.FileSystem.SpecialDirectories.Temp + "\szamla.xml", False)
                sw.WriteLine(OnlineSzamla.Utils.PrettyXML(System.Text.Encoding.UTF8.GetString(OnlineSzamla.Utils.InvoiceBytes(SzlaInvoiceDataQueryRequest.queryResults.queryResult(0).invoiceResult.invoice, SzlaInvoiceDataQueryRequest.queryResults.queryResult(0).invoiceResult.compressedContentIndicator))))
                sw.Close()
                invoiceButton.Enabled = True

                ' The two radio buttons decide the grid content; if neither is checked the grid
                ' stays empty even though szamla.xml was written.
                If digestListRadioButton.Checked = True Then
                    Me.DataGridView1.DataSource = SzlaInvoiceDataQueryRequest.getDigestList
                End If

                If auditDataRadioButton.Checked = True Then
                    ' Gives four single-column rows: user, insert date as text, transaction ID and
                    ' the SourceType name of the numeric source.
                    Dim _dataArray() As CStringItem = {New CStringItem(SzlaInvoiceDataQueryRequest.auditData.insCusUser), New CStringItem(CStr(SzlaInvoiceDataQueryRequest.auditData.insdate)), New CStringItem(SzlaInvoiceDataQueryRequest.auditData.transactionId), New CStringItem([Enum].GetName(GetType(SourceType), SzlaInvoiceDataQueryRequest.auditData.source))}
                    Me.DataGridView1.DataSource = _dataArray
                End If
            End If
        Else
            WriteErrorResponse(SzlaInvoiceDataQueryRequest)
        End If

    End Sub

    ''' <summary>
    ''' Opens the szamla.xml written by QueryInvoiceadata; the button is enabled only after that
    ''' write and disabled again by every operation button and tab change.
    ''' </summary>
    Private Sub invoiceButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles invoiceButton.Click
        OnlineSzamla.Utils.FileViewer(My.Computer.FileSystem.SpecialDirectories.Temp + "\szamla.xml")
    End Sub
    ''' <summary>
    ''' Adds the per-message validation columns to the inherited result fields, so the grid can show
    ''' a general result and each technical message as one flat row type.
    ''' </summary>
    Public Class ErrorMessages
        Inherits BasicResultType
        Public Property validationResultCode As BusinessResultCodeType
        Public Property validationResult As String
        Public Property validationmessage As String
    End Class
    ''' <summary>
    ''' The request is late-bound, so any request class passed in must expose errorresponse,
    ''' GeneralError, getTechnicalValidationMessages and GeneralExceptionError or GeneralException. If errorresponse is not
    ''' parseable XML, Parse throws before the grid is touched.
    ''' </summary>
    Private Sub WriteErrorResponse(request As Object)
        Dim errorList As List(Of ErrorMessages) = New List(Of ErrorMessages)
        ' Three cases follow. With GeneralError and technical messages, each message becomes a row
        ' that repeats the shared result fields. With GeneralError and no messages, one row holds
        ' the result. Without GeneralError, an exception response fills one row, or a row reading
        ' "Hiba" appears when none exists.
        Dim response As XDocument = XDocument.Parse(request.errorresponse)
        RichTextBox2.Text = response.ToString
        Dim validationmsgs As TechnicalValidationResultType() = Nothing
        If Not request.GeneralError Is Nothing Then
            If Not request.GeneralError.technicalValidationMessages Is Nothing Then
                validationmsgs = request.getTechnicalValidationMessages()
                ' The technical code is shifted down by one onto BusinessResultCodeType, as in the status classes.
                For Each validationmsg As TechnicalValidationResultType In validationmsgs
                    ' Example: a validationResultCode of 2 is stored as 1, and validationResult
                    ' gets the BusinessResultCodeType name for 1.
                    errorList.Add(New ErrorMessages With {.funcCode = request.GeneralError.result.funcCode, .errorCode = request.GeneralError.result.errorCode, .message = request.GeneralError.result.message, .validationResultCode = validationmsg.validationResultCode - 1, .validationResult = [Enum].GetName(GetType(BusinessResultCodeType), validationmsg.validationResultCode - 1), .validationmessage = validationmsg.message})
                Next
            Else
                errorList.Add(New ErrorMessages With {.funcCode = request.GeneralError.result.funcCode, .errorCode = request.GeneralError.result.errorCode, .message = request.GeneralError.result.message})
            End If
        Else
            ' GetField finds only public fields, so a class exposing GeneralExceptionError as a
            ' property falls to GeneralException. If() evaluates only the chosen branch, so the
            ' missing member is never called.
            Dim exceptionError As GeneralExceptionResponse = If(request.GetType().GetField("GeneralExceptionError") Is Nothing, request.GeneralException, request.GeneralExceptionError)
            If Not exceptionError Is Nothing Then
                errorList.Add(New ErrorMessages With {.funcCode = exceptionError.funcCode, .errorCode = exceptionError.errorCode, .message = exceptionError.message})
            Else
                errorList.Add(New ErrorMessages With {.errorCode = "", .message = "Hiba"})
            End If
        End If
        DataGridView1.DataSource = errorList
    End Sub

    Private Sub SendMail(attachments As List(Of String))
        ' The True argument leaves sender, recipients and server to SMTPEmail itself; only the
        ' attachments are added here.
        Dim email As SMTPEmail = New SMTPEmail(True)
        email.AddAttachments(attachments)
        email.Send()
    End Sub

    Private Sub SendManualMail(attachments As List(Of String))
        ' Built with False, so every mail setting, including SMTP host, port and credentials, is
        ' assigned by hand below before Send.
        Dim email As SMTPEmail = New SMTPEmail(False)
        email.From = New System.Net.Mail.MailAddress("billing@sender.example")
        email.To.Add(New System.Net.Mail.MailAddress("boss@company.example"))
        email.Subject = "Fontos hibaüzenet"
        email.Body = "Baj van!" + vbCrLf + "A számlázó program"
        email.AddAttachments(attachments)
        '....Más apikatulcs az OnlineSzamla Configból
        email.smtp.Host = "smtp.company.example"
        email.smtp.Port = 100
        email.smtp.Credentials = New System.Net.NetworkCredential("Account", "Password")
        '....Más apikatulcs az OnlineSzamla Configból
        email.Send()
    End Sub

    ''' <summary>
    ''' Single-property holder so the grid shows a plain string as one "Name" column.
    ''' </summary>
    Class CStringItem
        Private _str As String
        Public Sub New(ByVal str As String)
            _str = str
        End Sub
        Public Property Name() As String
            Get
                Return _str
            End Get
            Set(ByVal value As String)
                _str = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Unlike the button handler, changing tabs leaves the grid's data in place; only tabPage6
    ''' fills RichTextBox1, with the Utils history.
    ''' </summary>
    Private Sub tabControl1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tabControl1.SelectedIndexChanged
        Me.RichTextBox1.Text = ""
        Me.RichTextBox2.Text = ""
        invoiceButton.Enabled = False

        auditDataRadioButton.Enabled = True
        digestListRadioButton.Enabled = True

        If CType(sender, TabControl).SelectedTab Is tabPage6 Then
            RichTextBox1.Text = OnlineSzamla.Utils.History
        Else

        End If
    End Sub

    Private Sub Button7_Click(sender As System.Object, e As System.EventArgs) Handles Button7.Click
        ' Nesze  XMLmodify nyito
        OnlineSzamla.Utils.ShowViewer("")
    End Sub

    Private Sub CheckButton_Click(sender As System.Object, e As System.EventArgs) Handles CheckButton.Click
        ' The two validators write to different panes: this one to RichTextBox2, Check3rdButton to
        ' RichTextBox1. Both read the path from textBox1, so in folder mode they receive a
        ' directory.
        Me.RichTextBox2.Text = OnlineSzamla.Utils.XsdXmlSchemaValidate(textBox1.Text, OnlineSzamla.Utils.XSDFilePath)
    End Sub

    Private Sub Check3rdButton_Click(sender As System.Object, e As System.EventArgs) Handles Check3rdButton.Click
        Me.RichTextBox1.Text = OnlineSzamla.Utils.XsdXmlValidate(textBox1.Text, OnlineSzamla.Utils.XSDFilePath)
    End Sub

    Private Sub Button9_Click(sender As System.Object, e As System.EventArgs) Handles Button9.Click
        ' Initparams is rerun after the settings dialog so Utils works from the edited settings,
        ' the same order as at load.
        OnlineSzamla.Utils.Settings(My.Settings.OnlineSzamlaSettings)
        OnlineSzamla.Utils.Initparams()
    End Sub

    Private Sub Button10_Click(sender As System.Object, e As System.EventArgs) Handles Button10.Click
        ' Shows whatever path is in textBox1, either the chosen file or, in folder mode, the
        ' folder.
        OnlineSzamla.Utils.FileViewer(textBox1.Text)
    End Sub


End Class
