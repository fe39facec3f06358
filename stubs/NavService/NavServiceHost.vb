' A stand-in for the government's online invoice service, for tests and tries on this machine only:
' HttpListener on 127.0.0.1, http://127.0.0.1:PORT/invoiceService/ + operation, XML through the library's classes.

''' <summary>
''' Serves the service's operations one request at a time. Every request needs a user of the data file, the
''' SHA-512 of its password and the request signature the library computes; a failure is a
''' GeneralErrorResponse with a non-success HTTP status. Start and Stop let a test run it in-process.
''' </summary>
Public Class NavServiceHost

    Private Const PageSize As Integer = 10
    Private ReadOnly listener As New HttpListener
    Private ReadOnly store As NavServiceStore
    Private requestId As String
    Public ReadOnly Property Url As String

    Public Sub New(port As Integer, dataFile As String)
        ' Unlike the real service, whose two addresses in Utils are HTTPS, this host listens on
        ' plain HTTP at the loopback address only. Send uses the ONLINESZAMLA_SERVICE_URL variable
        ' in place of both of those addresses, so a client reaches this host only when that
        ' variable holds this Url. Send adds the request's uri to the variable's value. Dispatch
        ' reads only the last path segment, so a path with or without v2 before the operation name
        ' selects the same operation.
        Url = String.Format("http://127.0.0.1:{0}/invoiceService/", port)
        listener.Prefixes.Add(Url)
        store = New NavServiceStore(dataFile)
    End Sub

    Public Sub Start()
        listener.Start()
        Dim worker As New Threading.Thread(AddressOf Serve) With {.IsBackground = True}
        worker.Start()
    End Sub

    Public Sub [Stop]()
        listener.Close()
    End Sub

    Private Sub Serve()
        Do
            Dim context As HttpListenerContext
            Try
                context = listener.GetContext()
            Catch ex As Exception
                Return ' Stop closed the listener.
            End Try
            Dim status As Integer = 200
            Dim reply As BasicResponseType
            requestId = Nothing
            Try
                Using reader As New IO.StreamReader(context.Request.InputStream, Encoding.UTF8)
                    reply = Dispatch(context.Request.Url.Segments.Last(), reader.ReadToEnd())
                End Using
            Catch ex As ServiceError
                status = ex.Status
                reply = ex.Reply
            Catch ex As Exception
                status = 500
                reply = New ServiceError(500, "OPERATION_FAILED", ex.Message).Reply
            End Try
            If reply.header Is Nothing Then reply.header = New BasicHeaderType With {.requestId = requestId, .timestamp = Date.UtcNow.ToString("yyyy-MM-dd'T'HH:mm:ss.fff'Z'", CultureInfo.InvariantCulture),
                .requestVersion = RequestVersionType.Item20, .headerVersion = HeaderVersionType.Item10, .headerVersionSpecified = True}
            Dim body As Byte()
            Using writer As New StringWriterWithEncoding(Encoding.UTF8)
                Dim serializer As New XmlSerializer(reply.GetType())
                serializer.Serialize(writer, reply)
                body = Encoding.UTF8.GetBytes(writer.ToString())
            End Using
            context.Response.StatusCode = status
            context.Response.ContentType = "application/xml; charset=UTF-8"
            context.Response.ContentLength64 = body.Length
            context.Response.OutputStream.Write(body, 0, body.Length)
            context.Response.Close()
        Loop
    End Sub

    Private Function Dispatch(operation As String, body As String) As BasicResponseType
        Select Case operation
            Case "tokenExchange" : Return TokenExchange(Parse(Of TokenExchangeRequest)(body))
            Case "manageInvoice" : Return ManageInvoice(Parse(Of ManageInvoiceRequest)(body))
            Case "manageAnnulment" : Return ManageAnnulment(Parse(Of ManageAnnulmentRequest)(body))
            Case "queryInvoiceStatus" : Return QueryInvoiceStatus(Parse(Of QueryInvoiceStatusRequest)(body))
            Case "queryTransactionStatus" : Return QueryTransactionStatus(Parse(Of QueryTransactionStatusRequest)(body))
            Case "queryTransactionList" : Return QueryTransactionList(Parse(Of QueryTransactionListRequest)(body))
            Case "queryTaxpayer" : Return QueryTaxpayer(Parse(Of QueryTaxpayerRequest)(body))
            Case "queryInvoice" : Return QueryInvoice(Parse(Of SzlaQueryInvoiceRequest)(body))
            Case "queryInvoiceDigest" : Return QueryInvoiceDigest(Parse(Of QueryInvoiceDigestRequest)(body))
            Case "queryInvoiceChainDigest" : Return QueryInvoiceChainDigest(Parse(Of QueryInvoiceChainDigestRequest)(body))
            Case "queryInvoiceCheck" : Return QueryInvoiceCheck(Parse(Of QueryInvoiceCheckRequest)(body))
            Case "queryInvoiceData" : Return QueryInvoiceData(Parse(Of QueryInvoiceDataRequest)(body))
        End Select
        Throw New ServiceError(404, "INVALID_OPERATION", "Ismeretlen művelet: " & operation)
    End Function

    ''' <summary>
    ''' XML the serializer cannot read is a request error whose technical message says why.
    ''' </summary>
    Private Function Parse(Of T As BasicRequestType)(body As String) As T
        ' The 1.0 invoice query's only class sets Utils.utcDate when made; a client in this process signs with it.
        Dim keep As Date = Utils.utcDate
        Try
            Using reader As New IO.StringReader(body)
                Dim request As T = CType(New XmlSerializer(GetType(T)).Deserialize(reader), T)
                requestId = request.header?.requestId
                Return request
            End Using
        Catch ex As InvalidOperationException
            Throw RequestError(ex.Message & If(ex.InnerException Is Nothing, "", " " & ex.InnerException.Message))
        Finally
            Utils.utcDate = keep
        End Try
    End Function

    ''' <summary>
    ''' The user must exist with that tax number and password; the signature is SHA3-512 of requestId, the
    ''' header's timestamp as yyyyMMddHHmmss and the sign key, with each document's hash appended for the
    ''' manage operations (SHA3-512 of operation name + base64 of the document).
    ''' </summary>
    Private Function Authenticate(request As BasicRequestType, Optional documents As IEnumerable(Of String) = Nothing) As NavServiceStore.User
        If request.header Is Nothing OrElse request.user Is Nothing Then Throw RequestError("A header és a user blokk kötelező")
        Dim user As NavServiceStore.User = store.FindUser(request.user.login)
        Dim passwordHash As String
        Using sha As SHA512 = SHA512.Create()
            passwordHash = If(user Is Nothing, "", BitConverter.ToString(sha.ComputeHash(Encoding.UTF8.GetBytes(user.Password))).Replace("-", ""))
        End Using
        If user Is Nothing OrElse user.TaxNumber <> request.user.taxNumber OrElse Not passwordHash.Equals(request.user.passwordHash, StringComparison.OrdinalIgnoreCase) Then
            Throw New ServiceError(401, "INVALID_SECURITY_USER", "Helytelen authentikációs adatok")
        End If
        Dim timestamp As Date
        If Not Date.TryParse(request.header.timestamp, CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal, timestamp) Then Throw RequestError("Érvénytelen header/timestamp: " & request.header.timestamp)
        Dim signed As String = request.header.requestId & timestamp.ToString("yyyyMMddHHmmss", CultureInfo.InvariantCulture) & user.SignKey
        For Each document As String In If(documents, {})
            signed &= CalculateSHA3(document, SHA3Bitsize.SHA512)
        Next
        If Not CalculateSHA3(signed, SHA3Bitsize.SHA512).Equals(request.user.requestSignature, StringComparison.OrdinalIgnoreCase) Then
            Throw New ServiceError(401, "INVALID_REQUEST_SIGNATURE", "Helytelen kérés aláírás")
        End If
        Return user
    End Function

    Private Function TokenExchange(request As TokenExchangeRequest) As BasicResponseType
        Dim user As NavServiceStore.User = Authenticate(request)
        Dim token As String = Guid.NewGuid().ToString("N").ToUpper()
        Dim validFrom As Date = Date.UtcNow
        user.Tokens(token) = validFrom.AddMinutes(5)
        Using aes As Aes = Aes.Create()
            aes.Key = Encoding.UTF8.GetBytes(user.ExchangeKey)
            aes.Mode = CipherMode.ECB
            aes.Padding = PaddingMode.PKCS7
            Dim plain As Byte() = Encoding.UTF8.GetBytes(token)
            Using encryptor As ICryptoTransform = aes.CreateEncryptor()
                Return New TokenExchangeResponse With {.result = Ok(), .encodedExchangeToken = encryptor.TransformFinalBlock(plain, 0, plain.Length),
                    .tokenValidityFrom = validFrom, .tokenValidityTo = user.Tokens(token)}
            End Using
        End Using
    End Function

    ''' <summary>
    ''' A token serves one manage request of its user, within its validity window.
    ''' </summary>
    Private Sub UseToken(user As NavServiceStore.User, token As String)
        Dim validTo As Date
        If token Is Nothing OrElse Not user.Tokens.TryGetValue(token, validTo) OrElse validTo < Date.UtcNow Then
            Throw New ServiceError(400, "INVALID_EXCHANGE_TOKEN", "Érvénytelen vagy lejárt csere token")
        End If
        user.Tokens.Remove(token)
    End Sub

    Private Function ManageInvoice(request As ManageInvoiceRequest) As BasicResponseType
        Dim operations As InvoiceOperationType() = If(request.invoiceOperations?.invoiceOperation, {})
        Dim user As NavServiceStore.User = Authenticate(request, operations.Select(Function(o) o.invoiceOperation.ToString() & Convert.ToBase64String(If(o.invoiceData, {}))))
        UseToken(user, request.exchangeToken)
        If operations.Length = 0 Then Throw RequestError("Legalább egy invoiceOperation kell")
        Return New ManageInvoiceResponse With {.result = Ok(), .transactionId = store.Store(user, operations.Select(Function(o) New NavServiceStore.Document With {.Index = o.index, .Operation = o.invoiceOperation, .Data = o.invoiceData}))}
    End Function

    Private Function ManageAnnulment(request As ManageAnnulmentRequest) As BasicResponseType
        Dim operations As AnnulmentOperationType() = If(request.annulmentOperations, {})
        Dim user As NavServiceStore.User = Authenticate(request, operations.Select(Function(o) o.annulmentOperation.ToString() & Convert.ToBase64String(If(o.invoiceAnnulment, {}))))
        UseToken(user, request.exchangeToken)
        If operations.Length = 0 Then Throw RequestError("Legalább egy annulmentOperation kell")
        Return New ManageAnnulmentResponse With {.result = Ok(), .transactionId = store.Store(user, operations.Select(Function(o) New NavServiceStore.Document With {.Index = o.index, .Operation = ManageInvoiceOperationType.ANNUL, .Data = o.invoiceAnnulment}))}
    End Function

    ''' <summary>
    ''' The processing results of the user's transaction, with each document's original when asked for.
    ''' </summary>
    Private Function ProcessingResults(request As BasicRequestType, transactionId As String, returnOriginalRequest As Boolean, ByRef message As String) As ProcessingResultType()
        Dim transaction As NavServiceStore.Transaction = store.FindTransaction(Authenticate(request), transactionId)
        If transaction Is Nothing Then Throw New ServiceError(400, "INVALID_TRANSACTION_ID", "Ismeretlen tranzakció azonosító: " & transactionId)
        message = String.Format("{0} tranzakció: {1} dokumentum, {2} DONE, {3} ABORTED", transaction.Id, transaction.Documents.Count,
            transaction.Documents.Where(Function(d) d.Status = InvoiceStatusType.DONE).Count(), transaction.Documents.Where(Function(d) d.Status = InvoiceStatusType.ABORTED).Count())
        Return transaction.Documents.Select(Function(d) New ProcessingResultType With {.index = d.Index, .invoiceStatus = d.Status, .technicalValidationMessages = d.Technical,
            .businessValidationMessages = d.Business, .originalRequest = If(returnOriginalRequest, d.Data, Nothing)}).ToArray()
    End Function

    Private Function QueryInvoiceStatus(request As QueryInvoiceStatusRequest) As BasicResponseType
        Dim reply As New QueryInvoiceStatusResponse With {.result = Ok()}
        reply.processingResults = ProcessingResults(request, request.transactionId, request.returnOriginalRequest, reply.result.message)
        Return reply
    End Function

    Private Function QueryTransactionStatus(request As QueryTransactionStatusRequest) As BasicResponseType
        Dim reply As New QueryTransactionStatusResponse With {.result = Ok(), .processingResults = New ProcessingResultListType}
        reply.processingResults.processingResult = ProcessingResults(request, request.transactionId, request.returnOriginalRequest, reply.result.message)
        Return reply
    End Function

    Private Function QueryTransactionList(request As QueryTransactionListRequest) As BasicResponseType
        Dim user As NavServiceStore.User = Authenticate(request)
        Dim insDate As Date() = Interval(request.insDate, "insDate")
        Dim available As Integer
        Dim found As NavServiceStore.Transaction() = Page(store.Transactions.Where(Function(t) t.Login = user.Login AndAlso t.InsDate >= insDate(0) AndAlso t.InsDate <= insDate(1)).ToList(), request.page, available)
        Return New QueryTransactionListResponse With {.result = Ok(), .transactionListResult = New TransactionListResultType With {.currentPage = request.page, .availablePage = available,
            .transaction = found.Select(Function(t) New TransactionType With {.insDate = t.InsDate, .insCusUser = t.Login, .source = SourceType.XML, .transactionId = t.Id,
                .originalRequestVersion = OriginalRequestVersionType.Item20, .itemCount = t.Documents.Count}).ToArray()}}
    End Function

    Private Function QueryTaxpayer(request As QueryTaxpayerRequest) As BasicResponseType
        Authenticate(request)
        If request.taxNumber Is Nothing OrElse Not RegularExpressions.Regex.IsMatch(request.taxNumber, "^[0-9]{8}$") Then Throw RequestError("A taxNumber 8 számjegy: " & request.taxNumber)
        Dim taxpayer As NavServiceStore.Taxpayer = store.FindTaxpayer(request.taxNumber)
        Dim valid As Boolean = taxpayer IsNot Nothing AndAlso taxpayer.Valid
        Return New QueryTaxpayerResponse With {.result = Ok(), .infoDate = Date.UtcNow, .infoDateSpecified = True, .taxpayerValidity = valid, .taxpayerValiditySpecified = True,
            .taxpayerData = If(valid, taxpayer.Data, Nothing)}
    End Function

    ''' <summary>
    ''' The 1.0 invoice query: the invoice of that number, with requestAllModification its modifications
    ''' after it, one invoice a page.
    ''' </summary>
    Private Function QueryInvoice(request As SzlaQueryInvoiceRequest) As BasicResponseType
        Dim user As NavServiceStore.User = Authenticate(request)
        If String.IsNullOrEmpty(request.invoiceQuery?.invoiceNumber) Then Throw RequestError("Az invoiceQuery/invoiceNumber kötelező")
        Dim chain As List(Of NavServiceStore.Document) = store.Chain(user.TaxNumber, InvoiceDirectionType.OUTBOUND, request.invoiceQuery.invoiceNumber)
        If Not request.invoiceQuery.requestAllModification Then chain = chain.Take(1).ToList()
        Dim available As Integer
        Dim found As NavServiceStore.Document() = Page(chain, request.page, available, 1)
        Return New QueryInvoiceResponse With {.result = Ok(), .queryResults = New InvoiceQueryResultListType With {.currentPage = request.page, .availablePage = available,
            .queryResult = found.Select(Function(d) New InvoiceQueryResultType With {
                .invoiceResult = New InvoiceResultType With {.invoice = d.Data, .auditData = d.Audit()}, .invoiceDigestList = {d.Digest}}).ToArray()}}
    End Function

    Private Function QueryInvoiceDigest(request As QueryInvoiceDigestRequest) As BasicResponseType
        Dim user As NavServiceStore.User = Authenticate(request)
        Dim params As InvoiceQueryParamsType = request.invoiceQueryParams
        Dim mandatory As Object = params?.mandatoryQueryParams?.Item
        If mandatory Is Nothing Then Throw RequestError("A mandatoryQueryParams egyike (invoiceIssueDate, insDate, originalInvoiceNumber) kötelező")
        Dim insDate As Date() = If(TypeOf mandatory Is DateTimeIntervalParamType, Interval(CType(mandatory, DateTimeIntervalParamType), "insDate"), Nothing)
        Dim found As List(Of NavServiceStore.Document) = store.Invoices(user.TaxNumber, request.invoiceDirection).Where(Function(d) Meets(d.Digest, d.OriginalNumber, mandatory, insDate, params, request.invoiceDirection)).ToList()
        Dim available As Integer
        Dim digests As InvoiceDigestType() = Page(found, request.page, available).Select(Function(d) d.Digest).ToArray()
        Return New QueryInvoiceDigestResponse With {.result = Ok(), .invoiceDigestResult = New InvoiceDigestResultType With {.currentPage = request.page, .availablePage = available, .invoiceDigest = digests}}
    End Function

    ''' <summary>
    ''' The digest filters: the mandatory one, then the additional (partner tax number and name, category,
    ''' payment, appearance, source, currency), relational and transaction ones that are given.
    ''' </summary>
    Private Function Meets(digest As InvoiceDigestType, originalNumber As String, mandatory As Object, insDate As Date(), params As InvoiceQueryParamsType, direction As InvoiceDirectionType) As Boolean
        If TypeOf mandatory Is DateIntervalParamType Then
            Dim issue As DateIntervalParamType = CType(mandatory, DateIntervalParamType)
            If digest.invoiceIssueDate < issue.dateFrom OrElse digest.invoiceIssueDate > issue.dateTo Then Return False
        ElseIf insDate IsNot Nothing Then
            If digest.insDate < insDate(0) OrElse digest.insDate > insDate(1) Then Return False
        ElseIf digest.invoiceNumber <> CStr(mandatory) AndAlso originalNumber <> CStr(mandatory) Then
            Return False
        End If
        Dim additional As AdditionalQueryParamsType = params.additionalQueryParams
        If additional IsNot Nothing Then
            Dim outbound As Boolean = direction = InvoiceDirectionType.OUTBOUND
            If additional.taxNumber IsNot Nothing AndAlso additional.taxNumber <> If(outbound, digest.customerTaxNumber, digest.supplierTaxNumber) Then Return False
            If additional.name IsNot Nothing AndAlso Not If(If(outbound, digest.customerName, digest.supplierName), "").StartsWith(additional.name, StringComparison.OrdinalIgnoreCase) Then Return False
            If additional.invoiceCategorySpecified AndAlso additional.invoiceCategory <> digest.invoiceCategory Then Return False
            If additional.paymentMethodSpecified AndAlso additional.paymentMethod <> digest.paymentMethod Then Return False
            If additional.invoiceAppearanceSpecified AndAlso additional.invoiceAppearance <> digest.invoiceAppearance Then Return False
            If additional.sourceSpecified AndAlso additional.source <> digest.source Then Return False
            If additional.currency IsNot Nothing AndAlso additional.currency <> digest.currency Then Return False
        End If
        Dim relational As RelationalQueryParamsType = params.relationalQueryParams
        If relational IsNot Nothing AndAlso Not (Holds(relational.invoiceDelivery, digest.invoiceDeliveryDate) AndAlso Holds(relational.paymentDate, digest.paymentDate) AndAlso
            Holds(relational.invoiceNetAmount, digest.invoiceNetAmount) AndAlso Holds(relational.invoiceNetAmountHUF, digest.invoiceNetAmountHUF) AndAlso
            Holds(relational.invoiceVatAmount, digest.invoiceVatAmount) AndAlso Holds(relational.invoiceVatAmountHUF, digest.invoiceVatAmountHUF)) Then Return False
        Dim transaction As TransactionQueryParamsType = params.transactionQueryParams
        If transaction IsNot Nothing Then
            If transaction.transactionId IsNot Nothing AndAlso transaction.transactionId <> digest.transactionId Then Return False
            If transaction.indexSpecified AndAlso transaction.index <> digest.index Then Return False
            If transaction.invoiceOperationSpecified AndAlso transaction.invoiceOperation <> digest.invoiceOperation Then Return False
        End If
        Return True
    End Function

    Private Shared Function Holds(relations As RelationQueryDateType(), value As Date) As Boolean
        Return relations Is Nothing OrElse relations.All(Function(r) Compare(r.queryOperator, value.Date.CompareTo(r.queryValue.Date)))
    End Function

    Private Shared Function Holds(relations As RelationQueryMonetaryType(), value As Decimal) As Boolean
        Return relations Is Nothing OrElse relations.All(Function(r) Compare(r.queryOperator, value.CompareTo(r.queryValue)))
    End Function

    Private Shared Function Compare(queryOperator As QueryOperatorType, comparison As Integer) As Boolean
        Select Case queryOperator
            Case QueryOperatorType.EQ : Return comparison = 0
            Case QueryOperatorType.GT : Return comparison > 0
            Case QueryOperatorType.GTE : Return comparison >= 0
            Case QueryOperatorType.LT : Return comparison < 0
            Case Else : Return comparison <= 0
        End Select
    End Function

    ''' <summary>
    ''' The invoice of that number and its modifications; a tax number given must be the supplier's or the
    ''' customer's.
    ''' </summary>
    Private Function QueryInvoiceChainDigest(request As QueryInvoiceChainDigestRequest) As BasicResponseType
        Dim user As NavServiceStore.User = Authenticate(request)
        Dim query As InvoiceChainQueryType = request.invoiceChainQuery
        If String.IsNullOrEmpty(query?.invoiceNumber) Then Throw RequestError("Az invoiceChainQuery/invoiceNumber kötelező")
        Dim available As Integer
        Dim chain As NavServiceStore.Document() = Page(store.Chain(user.TaxNumber, query.invoiceDirection, query.invoiceNumber).Where(Function(d) String.IsNullOrEmpty(query.taxNumber) OrElse
            query.taxNumber = d.Digest.supplierTaxNumber OrElse query.taxNumber = d.Digest.customerTaxNumber).ToList(), request.page, available)
        Return New QueryInvoiceChainDigestResponse With {.result = Ok(), .invoiceChainDigestResult = New InvoiceChainDigestResultType With {.currentPage = request.page, .availablePage = available,
            .invoiceChainElement = chain.Select(Function(d) New InvoiceChainElementType With {.invoiceLines = New InvoiceLinesType With {.maxLineNumber = d.MaxLine.ToString()},
                .invoiceChainDigest = New InvoiceChainDigestType With {.invoiceNumber = d.InvoiceNumber, .invoiceOperation = d.Operation, .supplierTaxNumber = d.Digest.supplierTaxNumber,
                    .customerTaxNumber = d.Digest.customerTaxNumber, .insDate = d.Transaction.InsDate, .originalRequestVersion = OriginalRequestVersionType.Item20}}).ToArray()}}
    End Function

    Private Function QueryInvoiceCheck(request As QueryInvoiceCheckRequest) As BasicResponseType
        Return New QueryInvoiceCheckResponse With {.result = Ok(), .invoiceCheckResult = FindInvoice(request) IsNot Nothing}
    End Function

    Private Function QueryInvoiceData(request As QueryInvoiceDataRequest) As BasicResponseType
        Dim found As NavServiceStore.Document = FindInvoice(request)
        Return New QueryInvoiceDataResponse With {.result = Ok(), .invoiceDataResult = If(found Is Nothing, Nothing, New InvoiceDataResultType With {.invoiceData = found.Data, .auditData = found.Audit()})}
    End Function

    ''' <summary>
    ''' The stored invoice of that number in that direction (and of that supplier, when given).
    ''' </summary>
    Private Function FindInvoice(request As QueryInvoiceDataRequestType) As NavServiceStore.Document
        Dim user As NavServiceStore.User = Authenticate(request)
        Dim query As InvoiceNumberQueryType = request.invoiceNumberQuery
        If String.IsNullOrEmpty(query?.invoiceNumber) Then Throw RequestError("Az invoiceNumberQuery/invoiceNumber kötelező")
        Return store.Invoices(user.TaxNumber, query.invoiceDirection).FirstOrDefault(Function(d) d.InvoiceNumber = query.invoiceNumber AndAlso
            (String.IsNullOrEmpty(query.supplierTaxNumber) OrElse query.supplierTaxNumber = d.Digest.supplierTaxNumber))
    End Function

    Private Function Interval(range As DateTimeIntervalParamType, name As String) As Date()
        Dim bounds(1) As Date
        If range Is Nothing OrElse Not Date.TryParse(range.dateTimeFrom, CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal, bounds(0)) OrElse
            Not Date.TryParse(range.dateTimeTo, CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal, bounds(1)) Then Throw RequestError(name & ": dateTimeFrom és dateTimeTo kötelező, UTC időpont")
        Return bounds
    End Function

    Private Function Page(Of T)(items As List(Of T), number As Integer, ByRef available As Integer, Optional size As Integer = PageSize) As T()
        available = (items.Count + size - 1) \ size
        If available > 0 AndAlso (number < 1 OrElse number > available) Then Throw RequestError(String.Format("A page 1 és {0} között lehet", available))
        Return items.Skip((number - 1) * size).Take(size).ToArray()
    End Function

    Private Shared Function Ok() As BasicResultType
        Return New BasicResultType With {.funcCode = FunctionCodeType.OK}
    End Function

    Private Shared Function RequestError(message As String) As ServiceError
        Return New ServiceError(400, "INVALID_REQUEST", message, {NavServiceStore.TechnicalMessage("SCHEMA_VIOLATION", message)})
    End Function

    Private Class ServiceError
        Inherits Exception
        Public ReadOnly Status As Integer
        Public ReadOnly Reply As GeneralErrorResponse

        Public Sub New(status As Integer, code As String, message As String, Optional technical As TechnicalValidationResultType() = Nothing)
            MyBase.New(message)
            Me.Status = status
            Reply = New GeneralErrorResponse With {.result = New BasicResultType With {.funcCode = FunctionCodeType.ERROR, .errorCode = code, .message = message}, .technicalValidationMessages = technical}
        End Sub
    End Class

End Class
