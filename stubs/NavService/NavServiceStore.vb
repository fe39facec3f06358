' A stand-in for the government's online invoice service, for tests and tries on this machine only:
' its users and taxpayers from the data file, and the transactions and documents it has taken in memory.

''' <summary>
''' What the stand-in knows: users and taxpayers of the data file, tokens, and every stored transaction with
''' its documents, each checked against the invoice schema and the business rules when stored.
''' </summary>
Public Class NavServiceStore

    Public Class User
        Public Login, Password, TaxNumber, SignKey, ExchangeKey As String
        Public ReadOnly Tokens As New Dictionary(Of String, Date)
    End Class

    Public Class Taxpayer
        Public Valid As Boolean
        Public Data As TaxpayerDataType
    End Class

    Public Class Transaction
        Public Id, Login, TaxNumber As String
        Public InsDate As Date
        Public ReadOnly Documents As New List(Of Document)
    End Class

    ''' <summary>
    ''' One document of a transaction. InvoiceNumber is the invoice's own number (an annulment has none),
    ''' OriginalNumber the invoice it modifies or annuls.
    ''' </summary>
    Public Class Document
        Public Transaction As Transaction
        Public Index As Integer
        Public Operation As ManageInvoiceOperationType
        Public Data As Byte()
        Public Status As InvoiceStatusType
        Public Technical As TechnicalValidationResultType()
        Public Business As BusinessValidationResultType()
        Public InvoiceNumber, OriginalNumber As String
        Public ModificationIndex, MaxLine As Integer
        Public Digest As InvoiceDigestType

        Public Function Audit() As AuditDataType
            Return New AuditDataType With {.insdate = Transaction.InsDate, .insCusUser = Transaction.Login, .source = SourceType.XML,
                .transactionId = Transaction.Id, .index = Index, .originalRequestVersion = OriginalRequestVersionType.Item20}
        End Function
    End Class

    Private Shared ReadOnly DataNs As XNamespace = "http://schemas.nav.gov.hu/OSA/2.0/data"
    Private ReadOnly users As New Dictionary(Of String, User)
    Private ReadOnly taxpayers As New Dictionary(Of String, Taxpayer)
    Private ReadOnly schemas As New XmlSchemaSet
    Public ReadOnly Transactions As New List(Of Transaction)

    Public Sub New(dataFile As String)
        Dim data As XDocument = XDocument.Load(dataFile)
        For Each u As XElement In data.Root.Elements("user")
            users(u.@login) = New User With {.Login = u.@login, .Password = u.@password, .TaxNumber = u.@taxNumber, .SignKey = u.@signKey, .ExchangeKey = u.@exchangeKey}
        Next
        For Each t As XElement In data.Root.Elements("taxpayer")
            Dim addresses As New List(Of TaxpayerAddressItemType)
            For Each a As XElement In t.Elements("address")
                Dim address As New DetailedAddressType
                For Each attribute As XAttribute In a.Attributes().Where(Function(x) x.Name <> "type")
                    Utils.SetPropertyEx(address, attribute.Name.LocalName, attribute.Value)
                Next
                addresses.Add(New TaxpayerAddressItemType With {.taxpayerAddressType = CType([Enum].Parse(GetType(TaxpayerAddressTypeType), a.@type), TaxpayerAddressTypeType), .taxpayerAddress = address})
            Next
            taxpayers(t.@taxNumber) = New Taxpayer With {.Valid = CBool(t.@valid), .Data = New TaxpayerDataType With {.taxpayerName = t.@name,
                .taxNumberDetail = New TaxNumberType With {.taxpayerId = t.@taxNumber, .vatCode = t.@vatCode, .countyCode = t.@countyCode}, .taxpayerAddressList = addresses.ToArray()}}
        Next
        ' The invoice schema ships with the library, beside OnlineSzamla.dll.
        schemas.Add(Nothing, IO.Path.Combine(IO.Path.GetDirectoryName(GetType(AppSettings).Assembly.Location), "InvoiceDefs", "invoiceData.xsd"))
        schemas.Compile()
    End Sub

    Public Function FindUser(login As String) As User
        Return If(login IsNot Nothing AndAlso users.ContainsKey(login), users(login), Nothing)
    End Function

    Public Function FindTaxpayer(taxNumber As String) As Taxpayer
        Return If(taxpayers.ContainsKey(taxNumber), taxpayers(taxNumber), Nothing)
    End Function

    Public Function FindTransaction(user As User, transactionId As String) As Transaction
        Return Transactions.FirstOrDefault(Function(t) t.Id = transactionId AndAlso t.Login = user.Login)
    End Function

    ''' <summary>
    ''' The stored invoices (DONE, no annulments) the taxpayer issued (OUTBOUND) or received (INBOUND).
    ''' </summary>
    Public Function Invoices(taxNumber As String, direction As InvoiceDirectionType) As IEnumerable(Of Document)
        Return Transactions.SelectMany(Function(t) t.Documents).Where(Function(d) d.Status = InvoiceStatusType.DONE AndAlso d.Operation <> ManageInvoiceOperationType.ANNUL AndAlso
            If(direction = InvoiceDirectionType.OUTBOUND, d.Transaction.TaxNumber, d.Digest.customerTaxNumber) = taxNumber)
    End Function

    ''' <summary>
    ''' The invoice of that number, then the stored modifications that refer to it, by modification index.
    ''' </summary>
    Public Function Chain(taxNumber As String, direction As InvoiceDirectionType, invoiceNumber As String) As List(Of Document)
        Dim found As IEnumerable(Of Document) = Invoices(taxNumber, direction)
        Return found.Where(Function(d) d.InvoiceNumber = invoiceNumber).Concat(found.Where(Function(d) d.OriginalNumber = invoiceNumber).OrderBy(Function(d) d.ModificationIndex)).ToList()
    End Function

    ''' <summary>
    ''' Stores the documents under a new transaction id; each is checked in order, so a later document of
    ''' the same request sees the earlier ones.
    ''' </summary>
    Public Function Store(user As User, documents As IEnumerable(Of Document)) As String
        Dim transaction As New Transaction With {.Id = Guid.NewGuid().ToString("N").Substring(0, 16).ToUpper(), .Login = user.Login, .TaxNumber = user.TaxNumber, .InsDate = Date.UtcNow}
        Transactions.Add(transaction)
        For Each document As Document In documents
            document.Transaction = transaction
            Check(document)
            transaction.Documents.Add(document)
        Next
        Return transaction.Id
    End Function

    Private Sub Check(d As Document)
        Dim technical As New List(Of TechnicalValidationResultType)
        Dim business As New List(Of BusinessValidationResultType)
        Dim xml As XDocument = Nothing
        Dim settings As New XmlReaderSettings With {.ValidationType = ValidationType.Schema, .Schemas = schemas}
        AddHandler settings.ValidationEventHandler, Sub(sender, e) technical.Add(TechnicalMessage("SCHEMA_VIOLATION", String.Format("sor {0}, pozíció {1}: {2}", e.Exception.LineNumber, e.Exception.LinePosition, e.Message)))
        Try
            Using reader As XmlReader = XmlReader.Create(New IO.MemoryStream(If(d.Data, {})), settings)
                xml = XDocument.Load(reader)
            End Using
        Catch ex As XmlException
            technical.Add(TechnicalMessage("INVALID_XML", ex.Message))
        End Try
        Dim expected As String = If(d.Operation = ManageInvoiceOperationType.ANNUL, "InvoiceAnnulment", "InvoiceData")
        If technical.Count = 0 AndAlso xml.Root.Name <> DataNs + expected Then technical.Add(TechnicalMessage("SCHEMA_VIOLATION", d.Operation.ToString() & " művelethez " & expected & " dokumentum kell"))
        If technical.Count = 0 Then
            Dim issued As IEnumerable(Of Document) = Invoices(d.Transaction.TaxNumber, InvoiceDirectionType.OUTBOUND)
            Dim value As Func(Of String, String) = Function(name) xml.Descendants(DataNs + name).FirstOrDefault()?.Value
            If d.Operation = ManageInvoiceOperationType.ANNUL Then
                d.OriginalNumber = value("annulmentReference")
                If Not issued.Any(Function(i) i.InvoiceNumber = d.OriginalNumber) Then business.Add(BusinessMessage("ANNULMENT_REFERENCE_NOT_FOUND", "Az érvénytelenítendő számla nincs a rendszerben: " & d.OriginalNumber))
            Else
                d.InvoiceNumber = value("invoiceNumber")
                d.OriginalNumber = value("originalInvoiceNumber")
                d.ModificationIndex = If(value("modificationIndex") Is Nothing, 0, XmlConvert.ToInt32(value("modificationIndex")))
                d.MaxLine = xml.Descendants(DataNs + "lineNumber").Select(Function(n) CInt(n.Value)).DefaultIfEmpty(0).Max()
                If issued.Any(Function(i) i.InvoiceNumber = d.InvoiceNumber) Then business.Add(BusinessMessage("INVOICE_NUMBER_NOT_UNIQUE", "A számlaszám már szerepel a rendszerben: " & d.InvoiceNumber))
                If d.Operation <> ManageInvoiceOperationType.CREATE AndAlso Not issued.Any(Function(i) i.InvoiceNumber = d.OriginalNumber) Then
                    business.Add(BusinessMessage("ORIGINAL_INVOICE_NOT_FOUND", "A módosított számla nincs a rendszerben: " & d.OriginalNumber))
                End If
                Dim amount As Func(Of String, Decimal) = Function(name) If(value(name) Is Nothing, 0D, XmlConvert.ToDecimal(value(name)))
                ' The schema names no currency, payment or delivery: the amounts count as HUF.
                d.Digest = New InvoiceDigestType With {.invoiceNumber = d.InvoiceNumber, .invoiceOperation = d.Operation, .invoiceCategory = InvoiceCategoryType.NORMAL,
                    .invoiceIssueDate = XmlConvert.ToDateTime(value("invoiceIssueDate"), XmlDateTimeSerializationMode.Unspecified),
                    .supplierTaxNumber = xml.Descendants(DataNs + "supplierTaxNumber").Elements(DataNs + "taxpayerId").FirstOrDefault()?.Value, .supplierName = value("supplierName"),
                    .customerTaxNumber = xml.Descendants(DataNs + "customerTaxNumber").Elements(DataNs + "taxpayerId").FirstOrDefault()?.Value, .customerName = value("customerName"),
                    .source = SourceType.XML, .currency = "HUF", .invoiceNetAmount = amount("invoiceNetAmount"), .invoiceNetAmountHUF = amount("invoiceNetAmount"),
                    .invoiceVatAmount = amount("invoiceVatAmount"), .invoiceVatAmountHUF = amount("invoiceVatAmountHUF"),
                    .transactionId = d.Transaction.Id, .index = d.Index, .insDate = d.Transaction.InsDate}
            End If
        End If
        d.Technical = If(technical.Count = 0, Nothing, technical.ToArray())
        d.Business = If(business.Count = 0, Nothing, business.ToArray())
        ' Each document gets its final status, DONE or ABORTED, synchronously while Store runs, so
        ' it is settled before Store returns the transaction id. The real service accepts the
        ' request first and validates it asynchronously; until processing finishes, a status query
        ' there reports a received or processing state.
        d.Status = If(technical.Count + business.Count = 0, InvoiceStatusType.DONE, InvoiceStatusType.ABORTED)
    End Sub

    Public Shared Function TechnicalMessage(code As String, message As String) As TechnicalValidationResultType
        Return New TechnicalValidationResultType With {.validationResultCode = TechnicalResultCodeType.ERROR, .validationErrorCode = code, .message = message}
    End Function

    Private Shared Function BusinessMessage(code As String, message As String) As BusinessValidationResultType
        Return New BusinessValidationResultType With {.validationResultCode = BusinessResultCodeType.ERROR, .validationErrorCode = code, .message = message}
    End Function

End Class
