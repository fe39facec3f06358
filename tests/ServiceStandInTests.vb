' The library's service requests against the invoice service stand-in (stubs/NavService), run in this process;
' TestSetup.vb keeps the tests that share Utils' fields and the service address apart.

Public Class ServiceStandInTests
    Implements IDisposable

    ''' <summary>
    ''' A new host is started for each test; several tests store SZ-1 and expect it to be accepted,
    ''' so they rely on the host starting without invoices stored by earlier tests.
    ''' </summary>
    Private ReadOnly host As NavService.NavServiceHost

    Public Sub New()
        ' Picks a free port by binding port 0 and releasing it at once, then starts the host on
        ' that port with the data file copied next to its assembly.
        Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, Net.IPEndPoint).Port
        probe.Stop()
        host = New NavService.NavServiceHost(port, IO.Path.Combine(IO.Path.GetDirectoryName(GetType(NavService.NavServiceHost).Assembly.Location), "NavServiceData.xml"))
        host.Start()
        ' Makes every request built through Utils go to this host instead of the configured
        ' address.
        Environment.SetEnvironmentVariable(Utils.ServiceUrlVariable, host.Url)
        ' Every test starts signed in as this user; tests expecting refusals overwrite the
        ' credentials through SignIn, and the next test's constructor restores them.
        SignIn("teszt1", "Teszt1-jelszo", "12345678", "ab-1234-5678-cdef-90ab-cdef12345678")
    End Sub

    ''' <summary>
    ''' Stopping the host releases the port, and clearing the variable returns later tests to the
    ''' configured address.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        host.Stop()
        Environment.SetEnvironmentVariable(Utils.ServiceUrlVariable, Nothing)
    End Sub

    ''' <summary>
    ''' Writes straight into Utils' shared fields, which each request reads when it builds and signs
    ''' its XML; exchangeKey goes into decKey, the key decodedExchangeToken is decrypted with.
    ''' </summary>
    Private Shared Sub SignIn(login As String, password As String, taxNumber As String, signKey As String, Optional exchangeKey As String = "1A8G6R5K0A4A3D9J")
        Utils.login = login
        Utils.password = password
        Utils.taxNumber = taxNumber
        Utils.signKey = signKey
        Utils.decKey = exchangeKey
    End Sub

    ''' <summary>
    ''' Builds the invoice as an XML literal; a Nothing original embeds nothing, otherwise an
    ''' invoiceReference marks it as modification 1 of that number. The namespace is repeated on the
    ''' embedded literal so it stays in the invoice namespace. VAT is net × 0.27, so 800 gives
    ''' 216.00. A seven-digit supplier breaks the schema.
    ''' </summary>
    Private Shared Function Invoice(number As String, Optional original As String = Nothing, Optional net As Decimal = 1000D, Optional supplier As String = "12345678") As String
        Return <InvoiceData xmlns="http://schemas.nav.gov.hu/OSA/2.0/data">
                   <invoiceNumber><%= number %></invoiceNumber>
                   <invoiceIssueDate>2024-03-15</invoiceIssueDate>
                   <invoiceMain>
                       <invoice>
                           <%= If(original Is Nothing, Nothing, <invoiceReference xmlns="http://schemas.nav.gov.hu/OSA/2.0/data"><originalInvoiceNumber><%= original %></originalInvoiceNumber>
                                                                    <modifyWithoutMaster>false</modifyWithoutMaster><modificationIndex>1</modificationIndex></invoiceReference>) %>
                           <invoiceHead>
                               <supplierInfo>
                                   <supplierTaxNumber><taxpayerId><%= supplier %></taxpayerId><vatCode>2</vatCode><countyCode>41</countyCode></supplierTaxNumber>
                                   <supplierName>Minta Kereskedelmi Kft.</supplierName>
                                   <supplierAddress><simpleAddress><countryCode>HU</countryCode><postalCode>1011</postalCode><city>Budapest</city><additionalAddressDetail>Fő utca 1.</additionalAddressDetail></simpleAddress></supplierAddress>
                               </supplierInfo>
                               <customerInfo>
                                   <customerTaxNumber><taxpayerId>87654321</taxpayerId></customerTaxNumber>
                                   <customerName>Vevő Szolgáltató Bt.</customerName>
                                   <customerAddress><simpleAddress><countryCode>HU</countryCode><postalCode>2000</postalCode><city>Szentendre</city><additionalAddressDetail>Duna korzó 12.</additionalAddressDetail></simpleAddress></customerAddress>
                               </customerInfo>
                           </invoiceHead>
                           <invoiceLines><line><lineNumber>1</lineNumber><lineAmountsNormal><lineVatRate><vatPercentage>0.27</vatPercentage></lineVatRate></lineAmountsNormal></line></invoiceLines>
                           <invoiceSummary>
                               <summaryNormal>
                                   <summaryByVatRate><vatRate><vatPercentage>0.27</vatPercentage></vatRate></summaryByVatRate>
                                   <invoiceNetAmount><%= net %></invoiceNetAmount>
                                   <invoiceVatAmount><%= net * 0.27D %></invoiceVatAmount>
                                   <invoiceVatAmountHUF><%= net * 0.27D %></invoiceVatAmountHUF>
                               </summaryNormal>
                           </invoiceSummary>
                       </invoice>
                   </invoiceMain>
               </InvoiceData>.ToString()
    End Function

    ''' <summary>
    ''' Annulment of the invoice number given as reference; the annulment test writes two of these
    ''' into one folder.
    ''' </summary>
    Private Shared Function Annulment(reference As String) As String
        Return <InvoiceAnnulment xmlns="http://schemas.nav.gov.hu/OSA/2.0/data">
                   <annulmentReference><%= reference %></annulmentReference>
                   <annulmentTimestamp>2024-03-20T10:00:00Z</annulmentTimestamp>
                   <annulmentCode>ERRATIC_DATA</annulmentCode>
                   <annulmentReason>Hibás adattartalom</annulmentReason>
               </InvoiceAnnulment>.ToString()
    End Function

    ''' <summary>
    ''' A token exchange with the credentials currently in Utils, returning the decrypted token that
    ''' manageInvoice and manageAnnulment requests carry.
    ''' </summary>
    Private Shared Function Token() As String
        Dim request As New SzlaTokenExchangeRequest
        request.Send(request.GenXML())
        Return request.decodedExchangeToken
    End Function

    ''' <summary>
    ''' One manageInvoice call with a fresh token (fetched first: a request signs with the time of the last
    ''' request made); the request, which holds the transaction id or the error.
    ''' </summary>
    Private Shared Function Manage(operation As ManageInvoiceOperationType, ParamArray invoices As String()) As SzlaManageInvoiceRequest
        Dim exchangeToken As String = Token()
        Dim request As New SzlaManageInvoiceRequest
        For Each xml As String In invoices
            ' Every document gets the same operation, added in argument order; the status tests
            ' rely on rows coming back in that order.
            request.AddSzamlaXML(xml, operation)
        Next
        request.exchangeToken = exchangeToken
        ' GenXML builds the body from the fields set above, so exchangeToken has to be set before
        ' it is called; the reply is then read into the same object.
        request.Send(request.GenXML())
        Return request
    End Function

    Private Shared Function Store(operation As ManageInvoiceOperationType, ParamArray invoices As String()) As String
        ' Shorthand for tests that need only the transaction id, for a later status query.
        Return Manage(operation, invoices).Transaction.transactionId
    End Function

    Private Shared Function Status(transactionId As String) As SzlaQueryTransactionStatus
        Dim query As New SzlaQueryTransactionStatus
        query.SetTransactionID(transactionId)
        ' Asks for each invoice's original XML in the reply, which the first status test looks
        ' for.
        query.returnOriginalRequest = True
        query.Send(query.GenXML())
        Return query
    End Function

    <Fact>
    Public Sub TokenExchangeGivesAFreshTokenThatTheExchangeKeyDecrypts()
        Dim request As New SzlaTokenExchangeRequest
        request.Send(request.GenXML())
        Assert.Equal(FunctionCodeType.OK, request.Token.result.funcCode)
        ' The decrypted token must be 32 upper-case hex characters, and its validity must end
        ' after it starts.
        Assert.Matches("^[0-9A-F]{32}$", request.decodedExchangeToken)
        Assert.True(request.Token.tokenValidityTo > request.Token.tokenValidityFrom)
        ' Token() runs a second exchange, which has to give a different token.
        Assert.NotEqual(request.decodedExchangeToken, Token())
    End Sub

    <Fact>
    Public Sub ManagedInvoicesShowDoneThroughBothStatusQueriesWithTheirOriginals()
        Dim transactionId As String = Store(ManageInvoiceOperationType.CREATE, Invoice("SZ-1"), Invoice("SZ-2"))
        ' Rows follow the order in which the invoices were sent.
        Dim rows As SzlaQueryTransactionStatus.StatusResultType() = Status(transactionId).getProcessingResultArray()
        Assert.Equal({"SZ-1", "SZ-2"}, rows.Select(Function(r) r.invoiceNumber))
        Assert.All(rows, Sub(r) Assert.Equal(InvoiceStatusType.DONE, r.invoiceStatus))
        ' A second query of the same transaction; GetProcessingresultsXml returns the
        ' processingResult elements as XML text.
        Assert.Contains("<processingResult>", Status(transactionId).GetProcessingresultsXml())

        ' SzlaQueryInvoiceStatus reads replies in the 1.0 api namespace, unlike the transaction
        ' status query's 2.0, as the two replies built by hand below show.
        Dim statusQuery As New SzlaQueryInvoiceStatus
        statusQuery.SetTransactionID(transactionId)
        statusQuery.returnOriginalRequest = True
        statusQuery.Send(statusQuery.GenXML())
        Assert.Equal({"SZ-1", "SZ-2"}, statusQuery.getProcessingResultArray().Select(Function(r) r.invoiceNumber))
        ' The result message sums the outcomes of the whole transaction.
        Assert.Contains("2 DONE, 0 ABORTED", statusQuery.InvoiceStatus.result.message)
        ' A reply with no processing results gives no rows.
        Dim pending As New SzlaQueryTransactionStatus With {.response = "<QueryTransactionStatusResponse xmlns=""http://schemas.nav.gov.hu/OSA/2.0/api""><result><funcCode>OK</funcCode></result></QueryTransactionStatusResponse>"}
        ' response is set without sending, so parsing sees only this text; a reply without
        ' processingResult gives an empty array, not Nothing.
        Assert.Empty(pending.getProcessingResultArray())
        Dim pendingStatusQuery As New SzlaQueryInvoiceStatus With {.response = "<QueryInvoiceStatusResponse xmlns=""http://schemas.nav.gov.hu/OSA/1.0/api""><result><funcCode>OK</funcCode></result></QueryInvoiceStatusResponse>"}
        Assert.Empty(pendingStatusQuery.getProcessingResultArray())

        ' A marker in the folder's name does not choose the operation of the files in it.
        Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & "_STORNO")
        IO.Directory.CreateDirectory(folder)
        IO.File.WriteAllText(IO.Path.Combine(folder, "SZ-3.xml"), Invoice("SZ-3"))
        Dim fromFolder As New SzlaManageInvoiceRequest
        ' Adds every file in the folder as an operation; nothing is sent, only invoiceOperations
        ' is checked.
        fromFolder.AddSzamlaXmlfromDirectory(folder)
        IO.Directory.Delete(folder, True)
        Assert.Equal(ManageInvoiceOperationType.CREATE, fromFolder.invoiceOperations.invoiceOperation.Single().invoiceOperation)
    End Sub

    <Fact>
    Public Sub QueryTaxpayerAnswersValidityNameTaxNumberAndAddressesFromTheDataFile()
        Dim taxpayer As New SzlaQueryTaxpayer
        taxpayer.SetTaxNumber("12345678")
        taxpayer.Send(taxpayer.GenXML())
        Assert.True(taxpayer.isValidTaxpayer)
        Assert.Equal("Minta Kereskedelmi Kft.", taxpayer.taxPayerData.taxpayerName)
        ' Built from taxpayerId, county code and VAT code joined by hyphens, the same 41 and 2 the
        ' Invoice helper writes for this supplier.
        Assert.Equal("12345678-41-2", taxpayer.taxPayerData.taxPayerTaxNumber)
        Assert.Equal({"Budapest", "Szeged"}, taxpayer.getTaxPayerAddressArray().Select(Function(a) a.city))

        Dim closed As New SzlaQueryTaxpayer
        closed.SetTaxNumber("11111111")
        closed.Send(closed.GenXML())
        ' For a taxpayer reported as invalid the address array is empty rather than Nothing.
        Assert.False(closed.isValidTaxpayer)
        Assert.Empty(closed.getTaxPayerAddressArray())
    End Sub

    <Fact>
    Public Sub QueryInvoiceGivesTheInvoiceThenItsModificationsOneAPage()
        Store(ManageInvoiceOperationType.CREATE, Invoice("SZ-1"))
        ' Modifies SZ-1 with net 800, so the digest below can tell the modification from the
        ' original by its amount.
        Dim modification As String = Store(ManageInvoiceOperationType.MODIFY, Invoice("SZ-1/M1", "SZ-1", 800D))
        Dim query As New SzlaQueryInvoiceRequest
        query.SetQuery()
        query.invoiceQuery.invoiceNumber = "SZ-1"
        query.invoiceQuery.requestAllModification = True
        ' With requestAllModification on, page 1 holds the original and page 2 its one
        ' modification, hence two available pages.
        query.page = 2
        query.Send(query.GenXML())
        Assert.Equal(2, query.currentPage)
        Assert.Equal(2, query.availablePage)
        ' The invoice comes back as UTF-8 bytes and is decoded here to look for the modification's
        ' number.
        Assert.Contains("<invoiceNumber>SZ-1/M1</invoiceNumber>", Text.Encoding.UTF8.GetString(query.queryResults.queryResult(0).invoiceResult.invoice))
        ' Audit data names the modification's transaction and the user who sent it.
        Assert.Equal(modification, query.auditData.transactionId)
        Assert.Equal("teszt1", query.auditData.insCusUser)
        Assert.Equal(ManageInvoiceOperationType.MODIFY, query.getDigestList().Single().invoiceOperation)
        Assert.Equal(800D, query.getDigestList().Single().invoiceNetAmount)

        Dim original As New SzlaQueryInvoiceRequest
        original.SetQuery()
        original.invoiceQuery.invoiceNumber = "SZ-1"
        original.page = 1
        original.Send(original.GenXML())
        ' Without requestAllModification only the original is returned, on a single page.
        Assert.Equal(1, original.availablePage)
        Assert.Equal("SZ-1", original.getDigestList().Single().invoiceNumber)
    End Sub

    <Fact>
    Public Sub ManageAnnulmentStoresAnnulmentsOfStoredInvoicesAndRefusesOthers()
        Store(ManageInvoiceOperationType.CREATE, Invoice("SZ-1"))
        Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "annulments-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(folder)
        ' One annulment refers to a stored invoice, the other to a number never stored; both go
        ' into one request.
        IO.File.WriteAllText(IO.Path.Combine(folder, "a.xml"), Annulment("SZ-1"))
        IO.File.WriteAllText(IO.Path.Combine(folder, "b.xml"), Annulment("SZ-404"))
        Dim exchangeToken As String = Token()
        Dim request As New SzlaManageAnnulmentRequest
        request.AddSzamlaXmlfromDirectory(folder)
        request.exchangeToken = exchangeToken
        request.Send(request.GenXML())
        IO.Directory.Delete(folder, True)
        Dim rows As SzlaQueryTransactionStatus.StatusResultType() = Status(request.Transaction.transactionId).getProcessingResultArray()
        ' For annulment rows invoiceNumber holds text where the reference is followed by a tag, so
        ' "SZ-1<" matches SZ-1 and not, for example, SZ-10.
        Assert.Contains("SZ-1<", rows.Single(Function(r) r.invoiceStatus = InvoiceStatusType.DONE).invoiceNumber)
        Dim refused As SzlaQueryTransactionStatus.StatusResultType = rows.Single(Function(r) r.invoiceStatus = InvoiceStatusType.ABORTED)
        Assert.Equal({"BUSINESS", "ANNULMENT_REFERENCE_NOT_FOUND"}, {refused.messageType, refused.validationErrorCode})
        Assert.Contains("SZ-404", refused.message)
        ' An accepted request carries no technical validation messages.
        Assert.Empty(request.getTechnicalValidationMessages())
    End Sub

    <Fact>
    Public Sub QueryTransactionListGivesTheUsersTransactionsOfTheInterval()
        Dim transactionId As String = Store(ManageInvoiceOperationType.CREATE, Invoice("SZ-1"), Invoice("SZ-2"))
        Dim list As Func(Of Date, SzlaQueryTransactionList) =
            Function(from)
                ' Queries a two-hour insertion window starting at from, written as UTC with a Z
                ' suffix; from one hour ago, the window runs from then to one hour ahead and so
                ' covers the transaction just stored.
                Dim query As New SzlaQueryTransactionList With {.page = 1, .insDate = New DateTimeIntervalParamType With {
                    .dateTimeFrom = from.ToString("yyyy-MM-dd'T'HH:mm:ss'Z'"), .dateTimeTo = from.AddHours(2).ToString("yyyy-MM-dd'T'HH:mm:ss'Z'")}}
                query.Send(query.GenXML())
                Return query
            End Function
        Dim found As SzlaQueryTransactionList = list(Date.UtcNow.AddHours(-1))
        Assert.Equal({1, 1}, {found.currentPage, found.availablePage})
        ' itemCount is 2 because both invoices went in one request.
        Assert.Equal(2, found.transaction.Single(Function(t) t.transactionId = transactionId).itemCount)
        Assert.Contains(transactionId & ";", found.getTransactionDelimited())
        ' Line breaks are removed so "." in the pattern can span the whole XML, which must begin
        ' and end with transactionListResult.
        Assert.Matches("^<transactionListResult>.*" & transactionId & ".*</transactionListResult>$", found.GetTransactionXml().Replace(vbLf, "").Replace(vbCr, ""))
        ' A window three days back holds nothing, so no page is available.
        Assert.Equal(0, list(Date.UtcNow.AddDays(-3)).availablePage)
        SignIn("teszt2", "Teszt2-jelszo", "87654321", "cd-8765-4321-abcd-ef01-abcdef987654")
        ' Another user sees none of teszt1's transactions; transaction is then Nothing, not an
        ' empty array.
        Assert.Null(list(Date.UtcNow.AddHours(-1)).transaction)
    End Sub

    <Fact>
    Public Sub QueryInvoiceDigestGivesTheStoredInvoicesMeetingMandatoryAdditionalRelationalAndTransactionParams()
        ' SZ-1 and SZ-2 share one transaction and SZ-3 has its own; the net filter (≥ 2000) drops
        ' SZ-1 at 1000, and the transaction filter drops SZ-3, leaving only SZ-2.
        Dim transactionId As String = Store(ManageInvoiceOperationType.CREATE, Invoice("SZ-1", net:=1000D), Invoice("SZ-2", net:=5000D))
        Store(ManageInvoiceOperationType.CREATE, Invoice("SZ-3", net:=9000D))
        Dim query As New SzlaQueryInvoiceDigestrequest With {.page = 1, .invoiceDirection = InvoiceDirectionType.OUTBOUND}
        query.AddParam("mandatoryQueryParams/invoiceIssueDate/dateFrom", "2024-03-01")
        query.AddParam("mandatoryQueryParams/invoiceIssueDate/dateTo", "2024-03-31")
        query.AddParam("additionalQueryParams/name", "Vevő Szolgáltató Bt.")
        query.AddParam("additionalQueryParams/invoiceCategory", "InvoiceCategoryType.NORMAL")
        query.AddParam("relationalQueryParams/invoiceNetAmount", "2000", "GTE")
        query.AddParam("transactionQueryParams/transactionId", transactionId)
        ' Called after all AddParam calls and before GenXML, as both digest tests do, to turn the
        ' collected parameters into the query.
        query.SetParams()
        query.Send(query.GenXML())
        Assert.Equal({1, 1}, {query.currentPage, query.availablePage})
        Assert.Equal("SZ-2", query.getDigestListArray().Single().invoiceNumber)
        ' getDigestListArray returns the very array held in digestList, not a copy.
        Assert.Same(query.getDigestListArray(), query.digestList)
        Dim lines As String() = query.getDigestListDelimited(True, "|").Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
        ' A header line and one data line, each with 21 fields.
        Assert.Equal({21, 21}, lines.Select(Function(line) line.Split("|"c).Length))
        Assert.StartsWith("SZ-2|CREATE|NORMAL|", lines(1))
        ' digestList is assigned directly without sending; the chain digest and invoice data
        ' requests format the same entries with 14 fields per line.
        For Each other As String In {New SzlaQueryInvoiceChainDigestRequest With {.digestList = query.digestList}.getDigestListDelimited(True, "|"),
                                     New SzlaQueryInvoiceDataRequest With {.digestList = query.digestList}.getDigestListDelimited(True, "|")}
            Assert.Equal({14, 14}, other.Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries).Select(Function(line) line.Split("|"c).Length))
        Next
    End Sub

    <Fact>
    Public Sub DigestQueryNeedsAMandatoryFilterAndAFilterMatchingNothingGivesNoPage()
        Store(ManageInvoiceOperationType.CREATE, Invoice("SZ-1"))
        Dim unfiltered As New SzlaQueryInvoiceDigestrequest With {.page = 1}
        ' No parameters and no direction: the service refuses the request and its technical
        ' message names mandatoryQueryParams.
        unfiltered.Send(unfiltered.GenXML())
        Assert.Equal({"ERROR", "INVALID_REQUEST"}, {unfiltered.GeneralError.result.funcCode.ToString(), unfiltered.GeneralError.result.errorCode})
        Assert.Contains("mandatoryQueryParams", unfiltered.getTechnicalValidationMessages().Single().message)

        Dim file As String = IO.Path.GetTempFileName()
        ' A header line, then param;value;operator rows, with an empty operator for a plain match;
        ' SZ-1 has no original invoice number and its net of 1000 is not greater than 1000, so
        ' nothing matches.
        IO.File.WriteAllLines(file, {"param;value;operator", "mandatoryQueryParams/originalInvoiceNumber;SZ-1;", "relationalQueryParams/invoiceNetAmount;1000;GT"})
        Dim unmatched As New SzlaQueryInvoiceDigestrequest With {.page = 1, .invoiceDirection = InvoiceDirectionType.OUTBOUND}
        unmatched.AddParamFromFile(file)
        unmatched.SetParams()
        unmatched.Send(unmatched.GenXML())
        IO.File.Delete(file)
        Assert.Equal(0, unmatched.availablePage)
        ' With no match, availablePage is 0 and the digest array is Nothing rather than empty.
        Assert.Null(unmatched.getDigestListArray())
    End Sub

    <Fact>
    Public Sub QueryInvoiceChainDigestGivesTheInvoiceAndItsModifications()
        Store(ManageInvoiceOperationType.CREATE, Invoice("SZ-1"))
        ' A storno referring to SZ-1 with net -1000, giving a chain of two elements.
        Store(ManageInvoiceOperationType.STORNO, Invoice("SZ-1/S1", "SZ-1", -1000D))
        Dim query As New SzlaQueryInvoiceChainDigestRequest With {.page = 1}
        query.SetQuery()
        query.invoiceChainQuery.invoiceNumber = "SZ-1"
        query.invoiceChainQuery.invoiceDirection = InvoiceDirectionType.OUTBOUND
        ' 87654321 is the customer tax number the Invoice helper writes.
        query.invoiceChainQuery.taxNumber = "87654321"
        query.Send(query.GenXML())
        Assert.Equal({1, 1}, {query.currentPage, query.availablePage})
        Assert.Equal({"SZ-1 CREATE", "SZ-1/S1 STORNO"}, query.invoiceChainElement.Select(Function(e) e.invoiceChainDigest.invoiceNumber & " " & e.invoiceChainDigest.invoiceOperation.ToString()))
        ' The next page's request carries none of the reply.
        query.page = 2
        ' GenXML builds only from the request's own fields, so the reply read in before leaves no
        ' trace in the next page's body.
        Assert.DoesNotContain("invoiceChainDigestResult", query.GenXML())
    End Sub

    <Fact>
    Public Sub QueryInvoiceCheckFindsStoredInvoicesOnly()
        Store(ManageInvoiceOperationType.CREATE, Invoice("SZ-1"))
        Dim check As Func(Of String, Boolean) =
            Function(number)
                ' The check request is filled in through its object initializer, without SetQuery.
                Dim query As New SzlaQueryInvoiceCheckRequest With {.invoiceNumberQuery = New InvoiceNumberQueryType With {.invoiceNumber = number, .invoiceDirection = InvoiceDirectionType.OUTBOUND}}
                query.Send(query.GenXML())
                Return query.isFoundInvoice
            End Function
        Assert.True(check("SZ-1"))
        Assert.False(check("SZ-404"))
    End Sub

    <Fact>
    Public Sub QueryInvoiceDataGivesTheInvoiceAndItsAuditData()
        Dim transactionId As String = Store(ManageInvoiceOperationType.CREATE, Invoice("SZ-1"))
        Dim query As New SzlaQueryInvoiceDataRequest
        query.SetQuery()
        query.invoiceNumberQuery.invoiceNumber = "SZ-1"
        query.invoiceNumberQuery.invoiceDirection = InvoiceDirectionType.OUTBOUND
        query.Send(query.GenXML())
        ' invoiceXML decodes the returned invoice data into text.
        Assert.Contains("<invoiceNumber>SZ-1</invoiceNumber>", query.invoiceXML)
        Assert.Equal(transactionId, query.auditData.transactionId)
        Dim lines As String() = query.getInvoiceResultDelimited(True, "|").Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
        ' With the header flag on, the first line starts with insdate and ends with
        ' compressedContentIndicator.
        Assert.Equal({"insdate", "compressedContentIndicator"}, {lines(0).Split("|"c).First(), lines(0).Split("|"c).Last()})
        ' With the flag off, only the data line is produced, identical to the second line above.
        Assert.Equal({lines(1)}, query.getInvoiceResultDelimited(False, "|").Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries))
        Dim row As String() = lines(1).Split("|"c)
        Assert.Equal({"teszt1", transactionId, "1", "2", "False"}, {row(1), row(3), row(4), row(6), row(7)})

        Dim zipped As New IO.MemoryStream
        ' The GZipStream must be closed before ToArray so the compressed data is complete; ToArray
        ' still works on the closed MemoryStream.
        Using zip As New IO.Compression.GZipStream(zipped, IO.Compression.CompressionMode.Compress)
            Dim bytes As Byte() = Text.Encoding.UTF8.GetBytes(Invoice("SZ-Z"))
            zip.Write(bytes, 0, bytes.Length)
        End Using
        ' compressedContentIndicator true makes invoiceXML decompress the Base64 data before
        ' returning the text, without any call to the service.
        Dim compressed As New SzlaQueryInvoiceDataRequest With {.response = <QueryInvoiceDataResponse xmlns="http://schemas.nav.gov.hu/OSA/2.0/api"><invoiceDataResult>
                                                                                <invoiceData><%= Convert.ToBase64String(zipped.ToArray()) %></invoiceData><compressedContentIndicator>true</compressedContentIndicator>
                                                                            </invoiceDataResult></QueryInvoiceDataResponse>.ToString()}
        Assert.Contains("<invoiceNumber>SZ-Z</invoiceNumber>", compressed.invoiceXML)
    End Sub

    <Fact>
    Public Sub WrongPasswordUnknownUserAndWrongSignKeyAreRefused()
        ' Each case is login, password, sign key, expected error: a wrong password and an unknown
        ' user give INVALID_SECURITY_USER, a wrong sign key gives INVALID_REQUEST_SIGNATURE.
        For Each refused As String() In {New String() {"teszt1", "rossz", "ab-1234-5678-cdef-90ab-cdef12345678", "INVALID_SECURITY_USER"},
                                         New String() {"nincs", "Teszt1-jelszo", "ab-1234-5678-cdef-90ab-cdef12345678", "INVALID_SECURITY_USER"},
                                         New String() {"teszt1", "Teszt1-jelszo", "rossz-kulcs", "INVALID_REQUEST_SIGNATURE"}}
            SignIn(refused(0), refused(1), "12345678", refused(2))
            Dim request As New SzlaTokenExchangeRequest
            request.Send(request.GenXML())
            ' A refused exchange leaves Token Nothing, and the error sits in GeneralError instead.
            Assert.Null(request.Token)
            Assert.Equal({"ERROR", refused(3)}, {request.GeneralError.result.funcCode.ToString(), request.GeneralError.result.errorCode})
            Assert.Empty(request.getTechnicalValidationMessages())
        Next
        ' An error text that is not XML, such as a connection failure, yields no technical
        ' messages.
        Dim unreachable As New SzlaTokenExchangeRequest With {.errorresponse = "Unable to connect to the remote server"}
        Assert.Empty(unreachable.getTechnicalValidationMessages())
    End Sub

    <Fact>
    Public Sub UnknownTransactionIdIsAnErrorOfBothStatusQueries()
        ' Both status queries report an unknown id as INVALID_TRANSACTION_ID, and the message
        ' repeats the id.
        Dim query As SzlaQueryTransactionStatus = Status("NINCSILYEN")
        Assert.Equal("INVALID_TRANSACTION_ID", query.GeneralError.result.errorCode)
        Dim statusQuery As New SzlaQueryInvoiceStatus
        statusQuery.SetTransactionID("NINCSILYEN")
        statusQuery.Send(statusQuery.GenXML())
        Assert.Equal("INVALID_TRANSACTION_ID", statusQuery.GeneralError.result.errorCode)
        Assert.Contains("NINCSILYEN", statusQuery.GeneralError.result.message)
    End Sub

    <Fact>
    Public Sub SevenDigitTaxNumberAndUnreadableXmlAreRequestErrorsWithTechnicalMessages()
        Dim taxpayer As New SzlaQueryTaxpayer
        ' A seven-digit tax number fails the request schema, and the one technical message quotes
        ' the value.
        taxpayer.SetTaxNumber("1234567")
        taxpayer.Send(taxpayer.GenXML())
        Assert.Equal("INVALID_REQUEST", taxpayer.GeneralError.result.errorCode)
        Assert.Contains("1234567", taxpayer.getTechnicalValidationMessages().Single().message)

        ' Sent raw with a root element in a foreign namespace; the service answers with an error
        ' status, so Utils.Send puts the body into errorresponse.
        Dim args As New SendRequestEventArgs With {.uri = "queryTaxpayer", .xmldata = "<?xml version=""1.0""?><QueryTaxpayerRequest xmlns=""urn:mas""/>"}
        Utils.Send(args)
        ' Built only from that error body, without sending; the technical message names the root
        ' element it could not read.
        Dim unreadable As New SzlaQueryTaxpayer With {.errorresponse = args.errorresponse}
        Assert.Equal("INVALID_REQUEST", unreadable.GeneralError.result.errorCode)
        Assert.Contains("QueryTaxpayerRequest", unreadable.getTechnicalValidationMessages().Single().message)
    End Sub

    <Fact>
    Public Sub SchemaInvalidDocumentIsAbortedWithTechnicalMessagesBesideAValidOne()
        ' The seven-digit supplier breaks SZ-1's schema while SZ-2 in the same request is still
        ' processed; each invoice gets its own result.
        Dim rows As SzlaQueryTransactionStatus.StatusResultType() = Status(Store(ManageInvoiceOperationType.CREATE, Invoice("SZ-1", supplier:="1234567"), Invoice("SZ-2"))).getProcessingResultArray()
        Dim broken As SzlaQueryTransactionStatus.StatusResultType = rows.Single(Function(r) r.invoiceNumber = "SZ-1")
        Assert.Equal({"ABORTED", "TECHNICAL", "SCHEMA_VIOLATION", "ERROR"}, {broken.invoiceStatus.ToString(), broken.messageType, broken.validationErrorCode, broken.validationResult})
        Assert.Contains("taxpayerId", broken.message)
        Assert.Equal(InvoiceStatusType.DONE, rows.Single(Function(r) r.invoiceNumber = "SZ-2").invoiceStatus)
    End Sub

    <Fact>
    Public Sub DuplicateCreateAndModificationOfAnUnknownInvoiceGetBusinessMessages()
        ' The same number twice in one request: the first is stored, the second is aborted as not
        ' unique.
        Dim rows As SzlaQueryTransactionStatus.StatusResultType() = Status(Store(ManageInvoiceOperationType.CREATE, Invoice("SZ-1"), Invoice("SZ-1"))).getProcessingResultArray()
        Assert.Equal({"DONE", "ABORTED"}, rows.Select(Function(r) r.invoiceStatus.ToString()))
        Assert.Equal({"BUSINESS", "INVOICE_NUMBER_NOT_UNIQUE"}, {rows(1).messageType, rows(1).validationErrorCode})
        ' Modifies SZ-9, which was never stored, so the original cannot be found.
        Dim modification As SzlaQueryTransactionStatus.StatusResultType = Status(Store(ManageInvoiceOperationType.MODIFY, Invoice("SZ-9/M1", "SZ-9"))).getProcessingResultArray().Single()
        Assert.Equal({"ABORTED", "ORIGINAL_INVOICE_NOT_FOUND"}, {modification.invoiceStatus.ToString(), modification.validationErrorCode})
    End Sub

    ''' <summary>
    ''' The Main window's service tabs, each button clicked as a user would, against the stand-in.
    ''' </summary>
    <Fact>
    Public Sub MainWindowTabsCallTheServiceAndShowItsErrorsInTheGrid()
        Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(folder)
        IO.File.WriteAllText(IO.Path.Combine(folder, "MAIN-1.xml"), Invoice("MAIN-1"))
        Using main As New teszt_vb.Main
            main.Show()
            ' What OK in Beállítások loads through Initparams in place of Main_Load's placeholders.
            SignIn("teszt1", "Teszt1-jelszo", "12345678", "ab-1234-5678-cdef-90ab-cdef12345678")
            ' Searches the whole control tree and takes the first match by designer name.
            Dim find As Func(Of String, Control) = Function(name) main.Controls.Find(name, True)(0)
            ' PerformClick does nothing for a button that cannot be selected, and one on a hidden
            ' tab page cannot, so the walk up the parents finds its TabPage and selects it first.
            Dim click As Action(Of String) =
                Sub(name)
                    Dim page As Control = find(name).Parent
                    While Not TypeOf page Is TabPage
                        page = page.Parent
                    End While
                    CType(find("tabControl1"), TabControl).SelectedTab = CType(page, TabPage)
                    CType(find(name), Button).PerformClick()
                End Sub
            Dim grid As DataGridView = CType(find("DataGridView1"), DataGridView)
            ' Reads a cell by column name; Convert.ToString turns Nothing into an empty string.
            Dim cell As Func(Of Integer, String, String) = Function(row, column) Convert.ToString(grid.Rows(row).Cells(column).Value)
            ' Answers the taxpayer query's message box.
            Dim closer As New Timer With {.Interval = 100}
            ' Closes every form other than Main on each tick for the rest of the test, so no
            ' dialog a button opens can block the clicks that follow.
            AddHandler closer.Tick, Sub() Application.OpenForms.Cast(Of Form)().Where(Function(f) f IsNot main).ToList().ForEach(Sub(f) f.Close())
            closer.Start()

            ' Token exchange: the request goes to RichTextBox1, the reply to RichTextBox2, and the
            ' grid gets a row.
            click("button3")
            Assert.Contains("<TokenExchangeRequest", find("RichTextBox1").Text)
            Assert.Contains("<encodedExchangeToken>", find("RichTextBox2").Text)
            Assert.NotEmpty(cell(0, "Name"))

            find("textBox1").Text = IO.Path.Combine(folder, "MAIN-1.xml")
            click("button1")
            ' The single file is removed so the folder send below carries only the modification of
            ' MAIN-1.
            IO.File.Delete(IO.Path.Combine(folder, "MAIN-1.xml"))
            IO.File.WriteAllText(IO.Path.Combine(folder, "MAIN-2_MODIFY.xml"), Invoice("MAIN-2", "MAIN-1"))
            CType(find("RadioButton2"), RadioButton).Checked = True
            find("textBox1").Text = folder
            click("button1")
            Assert.Contains("<invoiceOperation>MODIFY</invoiceOperation>", find("RichTextBox1").Text)
            ' After a send, the grid's first Name cell holds the transaction id, which the reply
            ' in RichTextBox2 must contain.
            Dim transactionId As String = cell(0, "Name")
            Assert.Contains("<transactionId>" & transactionId & "</transactionId>", find("RichTextBox2").Text)

            find("textBox2").Text = transactionId
            CType(find("OriginalRequestcheckBox"), CheckBox).Checked = True
            ' Status of that transaction with the original request included, shown both in the
            ' grid and in the reply text.
            click("button2")
            Assert.Equal({"MAIN-2", "DONE"}, {cell(0, "invoiceNumber"), cell(0, "invoiceStatus")})
            Assert.Contains("<originalRequest", find("RichTextBox2").Text)

            find("textBox4").Text = "12345678"
            click("button4")
            Assert.Equal({"Budapest", "Szeged"}, grid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells("city").Value)))
            find("textBox4").Text = "11111111"
            click("button4")
            ' For the invalid taxpayer the grid is left without a data source.
            Assert.Null(grid.DataSource)

            find("TextBox3").Text = "MAIN-1"
            CType(find("CheckBox1"), CheckBox).Checked = True
            click("button5")
            Assert.Equal({"1", "2"}, {find("TextBox5").Text, find("TextBox6").Text})
            Assert.Equal("MAIN-1", cell(0, "invoiceNumber"))
            ' The window writes the returned invoice to szamla.xml in the temp folder, read back
            ' here.
            Assert.Contains("<invoiceNumber>MAIN-1</invoiceNumber>", IO.File.ReadAllText(IO.Path.Combine(IO.Path.GetTempPath(), "szamla.xml")))
            CType(find("auditDataRadioButton"), RadioButton).Checked = True
            ' Page 2 of MAIN-1 is its modification, so its audit data shows the user and the
            ' transaction id from the folder send.
            CType(find("NumericUpDown1"), NumericUpDown).Value = 2
            click("button5")
            Assert.Equal({"teszt1", transactionId}, {cell(0, "Name"), cell(2, "Name")})

            ' The error cases below each show their error code in the grid's first row.
            find("textBox2").Text = "NINCS"
            click("button2")
            Assert.Equal("INVALID_TRANSACTION_ID", cell(0, "errorCode"))
            find("textBox4").Text = "1234567"
            click("button4")
            Assert.Equal({"INVALID_REQUEST", "ERROR"}, {cell(0, "errorCode"), cell(0, "validationResult")})
            ' Set directly in Utils after the earlier SignIn, so the next token exchange is
            ' refused; the next test's constructor signs in again.
            Utils.password = "rossz"
            click("button3")
            Assert.Equal("INVALID_SECURITY_USER", cell(0, "errorCode"))
            closer.Dispose()
        End Using
    End Sub
End Class
