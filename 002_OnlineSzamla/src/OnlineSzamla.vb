' Builds, sends and parses two XML query requests in the OSA 1.0 API namespace: an invoice-status
' query and an invoice query. Each request class creates its header and user objects, lets Utils
' fill the header, software and user data, and refreshes the shared Utils.utcDate on every
' construction. The caller fills in the request, serializes it with GenXML and passes that text to
' Send, which hands it to Utils.Send under a fixed endpoint name. Assigning the reply to response
' or errorresponse deserializes it at once, so the parsed objects are only ready after Send
' returns.
Imports System.Xml.Serialization
Imports System.IO
Imports System.Text

''' <summary>
''' Invoice create/modify/storno/annul
''' </summary>
<Serializable()>
<XmlType(Namespace:="http://schemas.nav.gov.hu/OSA/1.0/api")>
<System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440")>
Public Enum OperationType

    ''' <remarks/>
    CREATE

    ''' <remarks/>
    MODIFY

    ''' <remarks/>
    STORNO

    ''' <remarks/>
    ANNUL
End Enum

''' <summary>
''' Query of processing status for earlier submissions, serialized under the
''' QueryInvoiceStatusRequest root; besides the request fields it keeps the raw reply and the
''' objects parsed from it.
''' </summary>
<Serializable()>
<XmlRoot(ElementName:="QueryInvoiceStatusRequest", Namespace:="http://schemas.nav.gov.hu/OSA/1.0/api", IsNullable:=False)>
<XmlType(AnonymousType:=True, Namespace:="http://schemas.nav.gov.hu/OSA/1.0/api"),
XmlInclude(GetType(QueryInvoiceStatusRequest))>
Public Class SzlaQueryInvoiceStatus
    Inherits QueryInvoiceStatusRequest
    Implements NavInterface

    Private rsbyte As Byte()
    Private xmldata As String
    ''' <summary>
    ''' Starts empty rather than Nothing, so the getter returns a string before any Send.
    ''' </summary>
    Private _response As String = String.Empty
    Private _errorresponse As String = String.Empty

    ''' <summary>
    ''' Setting this property parses the text straight away, so a reply that is not valid
    ''' QueryInvoiceStatusResponse XML makes the assignment itself throw.
    ''' </summary>
    <XmlIgnore>
    Public Property response As String
        Get
            Return _response
        End Get
        Set(value As String)
            _response = value
            SetResponseObject()
        End Set
    End Property

    ''' <summary>
    ''' Setting this property tries to parse the text as a GeneralErrorResponse; text without an XML
    ''' declaration is stored but not parsed.
    ''' </summary>
    <XmlIgnore>
    Public Property errorresponse As String
        Get
            Return _errorresponse
        End Get
        Set(value As String)
            _errorresponse = value
            SetErrorObject()
        End Set
    End Property

    ''' <summary>
    ''' Filled only by the response setter and left unchanged by error replies, so after a failed
    ''' Send it may still hold an earlier reply.
    ''' </summary>
    <XmlIgnore> Public InvoiceStatus As QueryInvoiceStatusResponse
    <XmlIgnore> Public GeneralError As GeneralErrorResponse

    ''' <summary>
    ''' CreateEmptyObject must run first, because the Utils helpers receive the header and user
    ''' objects it creates; SetUser also gets the header.
    ''' </summary>
    Public Sub New()
        CreateEmptyObject()
        Utils.SetHeader(MyBase.header)
        Utils.SetSoftware(MyBase.software)
        Utils.SetUser(MyBase.user, MyBase.header)
    End Sub

    ''' <summary>
    ''' Replaces header and user with new instances and resets the shared Utils.utcDate, which every
    ''' other request object built later also sees.
    ''' </summary>
    Private Sub CreateEmptyObject() Implements NavInterface.CreateEmptyObject
        Me.header = New BasicHeaderType()
        Me.user = New UserHeaderType()
        Utils.utcDate = DateTime.UtcNow
    End Sub

    Public Sub SetTransactionID(transactionid As String)
        Me.transactionId = transactionid
    End Sub

    ''' <summary>
    ''' Create xml content from object - debug helper 
    ''' </summary>
    ''' <returns>xml string</returns>
    Public Function GenXML() As String
        ' The writer is created with UTF8, so the XML declaration the serializer writes names that
        ' encoding instead of the default string encoding.
        Dim xmlString As String
        Dim ser As XmlSerializer = New XmlSerializer(GetType(SzlaQueryInvoiceStatus))
        Using textWriter As StringWriter = New StringWriterWithEncoding(Encoding.UTF8)
            ser.Serialize(textWriter, Me)
            xmlString = textWriter.ToString()
        End Using
        Return xmlString
    End Function

    ''' <summary>
    ''' A non-empty reply body takes priority; the error text is used only when the reply is empty
    ''' or Nothing, and it is assigned even if it too is empty.
    ''' </summary>
    Public Sub Send(xmldata As String)
        Dim arg As SendRequestEventArgs = New SendRequestEventArgs()
        arg.uri = "queryInvoiceStatus"
        arg.xmldata = xmldata
        Utils.Send(arg)

        If Not String.IsNullOrEmpty(arg.response) Then
            Me.response = arg.response
        Else
            Me.errorresponse = arg.errorresponse
        End If
    End Sub

    ''' <summary>
    ''' After deserializing, the processing results are rebuilt once; that list is not kept here, so
    ''' callers call getProcessingResult again to get it.
    ''' </summary>
    Private Sub SetResponseObject()
        Dim ser As XmlSerializer = New XmlSerializer(GetType(QueryInvoiceStatusResponse))
        Using reader As TextReader = New StringReader(Me.response)
            InvoiceStatus = CType(ser.Deserialize(reader), QueryInvoiceStatusResponse)
        End Using
        getProcessingResult()
    End Sub

    ''' <summary>
    ''' The check ignores case, so an "&lt;?XML" declaration also counts; plain-text errors leave
    ''' GeneralError as it was.
    ''' </summary>
    Private Sub SetErrorObject()
        If errorresponse.ToLower().Contains("<?xml") Then
            Dim ser As XmlSerializer = New XmlSerializer(GetType(GeneralErrorResponse))
            Using reader As TextReader = New StringReader(Me.errorresponse)
                GeneralError = CType(ser.Deserialize(reader), GeneralErrorResponse)
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Returns an empty array rather than Nothing when there is no parsed error or it has no
    ''' technical messages, so callers can loop without a null check.
    ''' </summary>
    Public Function getTechnicalValidationMessages() As TechnicalValidationResultType()
        If GeneralError Is Nothing OrElse GeneralError.technicalValidationMessages Is Nothing Then Return New TechnicalValidationResultType() {}
        Return GeneralError.technicalValidationMessages.ToArray()
    End Function

    'Xml feldolgozásának eredményét
    Public Function GetProcessingresultsXml() As String
        ' Cuts the raw reply text from the first processingResults opening tag through its closing
        ' tag; 20 is the length of "</processingResults>", so if the closing tag starts at index
        ' 500 of the cut text, Left keeps 520 characters. The tags must appear without a namespace
        ' prefix or attributes.
        Dim resultstring As String = Me.response.Substring(Me.response.IndexOf("<processingResults>"))
        resultstring = Left(resultstring, resultstring.IndexOf("</processingResults>") + 20)
        Return resultstring
    End Function

    ''' <summary>
    ''' Flattens the reply into one StatusResultType per validation message, tagged with the index,
    ''' status and invoice number of its processing result; returns Nothing when the reply has no
    ''' processing results.
    ''' </summary>
    Public Function getProcessingResult() As List(Of StatusResultType)
        If InvoiceStatus.processingResults Is Nothing Then
            Return Nothing
        End If
        Dim resultList As List(Of StatusResultType) = New List(Of StatusResultType)()
        Dim item As StatusResultType

        Dim invoicenumber As String
        Dim xmlRequest As String
        Dim xmlbyte As Byte()
#Region "BusinessCheck"

        ' The invoice number is read as text from the echoed original request: the content of its
        ' first invoiceNumber element, the whole request text when that tag is absent, or an empty
        ' string when no request was echoed.
        For Each prt As ProcessingResultType In InvoiceStatus.processingResults
            xmlbyte = prt.originalRequest
            If xmlbyte IsNot Nothing Then
                xmlRequest = System.Text.Encoding.UTF8.GetString(xmlbyte)
                If xmlRequest.Contains("<invoiceNumber>") Then
                    ' 15 is the length of "<invoiceNumber>", so the substring starts right after
                    ' the opening tag.
                    invoicenumber = xmlRequest.Substring(xmlRequest.IndexOf("<invoiceNumber>") + 15)
                    invoicenumber = Left(invoicenumber, invoicenumber.IndexOf("</invoiceNumber>"))
                Else
                    invoicenumber = xmlRequest
                End If
            Else
                invoicenumber = ""
            End If

            ' Business messages take precedence: technical messages of the same result are read
            ' only when there are no business messages.
            If prt.businessValidationMessages IsNot Nothing Then
                For Each bv As BusinessValidationResultType In prt.businessValidationMessages
                    item = New StatusResultType("BUSINESS")

                    item.index = prt.index
                    item.invoiceStatus = prt.invoiceStatus
                    item.validationResultCode = bv.validationResultCode
                    ' validationResult holds the enum member name for the code, or Nothing if the
                    ' value matches no member.
                    item.validationResult = [Enum].GetName(GetType(BusinessResultCodeType), bv.validationResultCode)

                    item.validationErrorCode = bv.validationErrorCode
                    item.message = bv.message
                    item.invoiceNumber = invoicenumber
                    resultList.Add(item)
                Next
            ElseIf prt.technicalValidationMessages IsNot Nothing Then
                For Each tv As TechnicalValidationResultType In prt.technicalValidationMessages
                    item = New StatusResultType("TECHNICAL")

                    item.index = prt.index
                    item.invoiceStatus = prt.invoiceStatus

                    ' The technical code's underlying integer is lowered by one before it is cast
                    ' to BusinessResultCodeType; a technical value of 2, for example, is stored as
                    ' business value 1, and its name is looked up the same way.
                    item.validationResultCode = CType(CInt(tv.validationResultCode) - 1, BusinessResultCodeType)
                    item.validationResult = [Enum].GetName(GetType(BusinessResultCodeType), CInt(tv.validationResultCode) - 1)

                    item.validationErrorCode = tv.validationErrorCode
                    item.message = tv.message
                    item.invoiceNumber = invoicenumber
                    resultList.Add(item)

                Next
            Else
                ' A result with no messages still gives one entry, with no message type, code
                ' ERROR and empty message fields, so every processing result appears in the list
                ' at least once.
                item = New StatusResultType(Nothing)
                item.index = prt.index
                item.invoiceStatus = prt.invoiceStatus
                item.validationResultCode = BusinessResultCodeType.ERROR
                item.validationResult = Nothing
                item.validationErrorCode = Nothing
                item.message = Nothing
                item.invoiceNumber = invoicenumber
                resultList.Add(item)
            End If
        Next
#End Region
        Return resultList
    End Function

    ''' <summary>
    ''' Empty when getProcessingResult returns Nothing, that is, when the reply has no
    ''' processing results.
    ''' </summary>
    Public Function getProcessingResultArray() As StatusResultType()
        ' Falls back to an empty list so the array is never Nothing.
        Return If(getProcessingResult(), New List(Of StatusResultType)).ToArray()
    End Function

    ''' <summary>
    ''' Flat record of one status message; messageType is fixed by the constructor as "BUSINESS",
    ''' "TECHNICAL" or Nothing, depending on the branch in getProcessingResult that created it.
    ''' </summary>
    Public Class StatusResultType
        Public Sub New(messageType As String)
            Me.messageTypeField = messageType
        End Sub
        ''' <summary>
        ''' Defaults to empty so an entry never reports Nothing as its invoice number.
        ''' </summary>
        Private invoiceNumberField As String = String.Empty
        Private indexField As Integer
        Private invoiceStatusField As InvoiceStatusType
        Private messageTypeField As String
        Private validationResultField As String
        Private validationResultCodeField As BusinessResultCodeType
        Private validationErrorCodeField As String
        Private messageField As String

        Public Property invoiceNumber As String
            Get
                Return Me.invoiceNumberField
            End Get
            Set(value As String)
                Me.invoiceNumberField = value
            End Set
        End Property

        Public Property index As Integer
            Get
                Return Me.indexField
            End Get
            Set(value As Integer)
                Me.indexField = value
            End Set
        End Property

        Public Property invoiceStatus As InvoiceStatusType
            Get
                Return Me.invoiceStatusField
            End Get
            Set(value As InvoiceStatusType)
                Me.invoiceStatusField = value
            End Set
        End Property

        Public Property messageType As String
            Get
                Return Me.messageTypeField
            End Get
            Set(value As String)
                Me.messageTypeField = value
            End Set
        End Property

        Public Property validationResult As String
            Get
                Return Me.validationResultField
            End Get
            Set(value As String)
                Me.validationResultField = value
            End Set
        End Property

        Public Property validationResultCode As BusinessResultCodeType
            Get
                Return Me.validationResultCodeField
            End Get
            Set(value As BusinessResultCodeType)
                Me.validationResultCodeField = value
            End Set
        End Property

        Public Property validationErrorCode As String
            Get
                Return Me.validationErrorCodeField
            End Get
            Set(value As String)
                Me.validationErrorCodeField = value
            End Set
        End Property

        Public Property message As String
            Get
                Return Me.messageField
            End Get
            Set(value As String)
                Me.messageField = value
            End Set
        End Property
    End Class
End Class

''' <summary>
''' The 1.0 invoice query: an invoice by number and page, with its modifications when
''' requestAllModification is set. Serialized under the QueryInvoiceRequest root element.
''' </summary>
<Serializable()>
<XmlRoot(ElementName:="QueryInvoiceRequest", Namespace:="http://schemas.nav.gov.hu/OSA/1.0/api", IsNullable:=False)>
<XmlType(AnonymousType:=True, Namespace:="http://schemas.nav.gov.hu/OSA/1.0/api")>
Public Class SzlaQueryInvoiceRequest
    Inherits BasicRequestType
    Implements NavInterface

    ''' <summary>
    ''' Both start empty so the getters return a string before any Send.
    ''' </summary>
    Private _response As String = String.Empty
    Private _errorresponse As String = String.Empty

    ''' <summary>
    ''' Page number sent with the query.
    ''' </summary>
    Public Property page As Integer
    ''' <summary>
    ''' Query criteria; Nothing until SetQuery or SetParams creates it.
    ''' </summary>
    Public Property invoiceQuery As InvoiceQueryType

    ''' <summary>
    ''' Setting this property deserializes the text as a QueryInvoiceResponse and refreshes
    ''' queryResults and auditData; invalid XML throws from the assignment.
    ''' </summary>
    <XmlIgnore>
    Public Property response As String
        Get
            Return _response
        End Get
        Set(value As String)
            _response = value
            SetResponseObject()
        End Set
    End Property

    ''' <summary>
    ''' Setting this property parses XML error text into GeneralExceptionError or GeneralError;
    ''' other text is only stored.
    ''' </summary>
    <XmlIgnore>
    Public Property errorresponse As String
        Get
            Return _errorresponse
        End Get
        Set(value As String)
            _errorresponse = value
            SetErrorObject()
        End Set
    End Property

    ''' <summary>
    ''' Filled only by the response setter, so after an error reply it may still hold an earlier
    ''' result.
    ''' </summary>
    <XmlIgnore> Public QueryResponse As QueryInvoiceResponse
    <XmlIgnore> Public queryResults As InvoiceQueryResultListType
    ''' <summary>
    ''' The audit data of the page's first invoice.
    ''' </summary>
    <XmlIgnore> Public auditData As AuditDataType
    ''' <summary>
    ''' At most one of these two is set by a given error parse, chosen by the root element name; the
    ''' other keeps its previous value.
    ''' </summary>
    <XmlIgnore> Public GeneralError As GeneralErrorResponse
    <XmlIgnore> Public GeneralExceptionError As GeneralExceptionResponse

    ''' <summary>
    ''' Valid only after a parsed reply that contains queryResults; both page properties read that
    ''' object directly.
    ''' </summary>
    Public ReadOnly Property currentPage As Integer
        Get
            Return queryResults.currentPage
        End Get
    End Property

    Public ReadOnly Property availablePage As Integer
        Get
            Return queryResults.availablePage
        End Get
    End Property

    ''' <summary>
    ''' Same order as the status query: the empty header and user must exist before the Utils
    ''' helpers fill them.
    ''' </summary>
    Public Sub New()
        CreateEmptyObject()
        Utils.SetHeader(MyBase.header)
        Utils.SetSoftware(MyBase.software)
        Utils.SetUser(MyBase.user, MyBase.header)
    End Sub

    Private Sub CreateEmptyObject() Implements NavInterface.CreateEmptyObject
        Me.header = New BasicHeaderType()
        Me.user = New UserHeaderType()
        Utils.utcDate = DateTime.UtcNow
    End Sub

    ''' <summary>
    ''' Creates the empty query object; the caller fills it in before GenXML.
    ''' </summary>
    Public Sub SetQuery()
        invoiceQuery = New InvoiceQueryType()
    End Sub

    ''' <summary>
    ''' The invoice query has no parameters beyond its query object.
    ''' </summary>
    Public Sub SetParams()
        SetQuery()
    End Sub

    ''' <summary>
    ''' The string is taken inside the Using block, before the writer is disposed; UTF8 sets the
    ''' encoding named in the XML declaration.
    ''' </summary>
    Public Function GenXML() As String
        Dim ser As XmlSerializer = New XmlSerializer(GetType(SzlaQueryInvoiceRequest))
        Using textWriter As StringWriter = New StringWriterWithEncoding(Encoding.UTF8)
            ser.Serialize(textWriter, Me)
            Return textWriter.ToString()
        End Using
    End Function

    Public Sub Send(xmldata As String)
        Dim arg As SendRequestEventArgs = New SendRequestEventArgs()
        ' Endpoint name handed to Utils.Send; a non-empty reply goes to response, otherwise the
        ' error text goes to errorresponse.
        arg.uri = "queryInvoice"
        arg.xmldata = xmldata
        Utils.Send(arg)

        If Not String.IsNullOrEmpty(arg.response) Then
            Me.response = arg.response
        Else
            Me.errorresponse = arg.errorresponse
        End If
    End Sub

    ''' <summary>
    ''' auditData is taken from the first result only and is left unchanged when the reply has no
    ''' results.
    ''' </summary>
    Private Sub SetResponseObject()
        Dim ser As XmlSerializer = New XmlSerializer(GetType(QueryInvoiceResponse))
        Using reader As TextReader = New StringReader(Me.response)
            QueryResponse = CType(ser.Deserialize(reader), QueryInvoiceResponse)
        End Using
        queryResults = QueryResponse.queryResults
        If queryResults IsNot Nothing AndAlso queryResults.queryResult IsNot Nothing Then
            auditData = queryResults.queryResult(0).invoiceResult.auditData
        End If
    End Sub

    Private Sub SetErrorObject()
        ' Both checks lower-case the text first, so the XML declaration and the generalException
        ' root element are found regardless of case.
        If errorresponse.ToLower().Contains("<?xml") Then
            If errorresponse.ToLower().Contains("<generalexception") Then
                Dim ser As XmlSerializer = New XmlSerializer(GetType(GeneralExceptionResponse))
                Using reader As TextReader = New StringReader(Me.errorresponse)
                    GeneralExceptionError = CType(ser.Deserialize(reader), GeneralExceptionResponse)
                End Using
            Else
                Dim ser As XmlSerializer = New XmlSerializer(GetType(GeneralErrorResponse))
                Using reader As TextReader = New StringReader(Me.errorresponse)
                    GeneralError = CType(ser.Deserialize(reader), GeneralErrorResponse)
                End Using
            End If
        End If
    End Sub

    Public Function getTechnicalValidationMessages() As TechnicalValidationResultType()
        If GeneralError Is Nothing OrElse GeneralError.technicalValidationMessages Is Nothing Then Return New TechnicalValidationResultType() {}
        Return GeneralError.technicalValidationMessages.ToArray()
    End Function

    ''' <summary>
    ''' The digests of the page's invoices.
    ''' </summary>
    Public Function getDigestList() As InvoiceDigestType()
        ' Results with no digest list are skipped and the rest are joined into one array in result
        ' order; needs a parsed reply whose queryResult list is set.
        Return queryResults.queryResult.Where(Function(r) r.invoiceDigestList IsNot Nothing).SelectMany(Function(r) r.invoiceDigestList).ToArray()
    End Function
End Class

''' <summary>
''' Deserialization target for the invoice query reply: the common response fields plus the result
''' list.
''' </summary>
<Serializable()>
<XmlRoot(ElementName:="QueryInvoiceResponse", Namespace:="http://schemas.nav.gov.hu/OSA/1.0/api", IsNullable:=False)>
<XmlType(AnonymousType:=True, Namespace:="http://schemas.nav.gov.hu/OSA/1.0/api")>
Public Class QueryInvoiceResponse
    Inherits BasicResponseType

    Public Property queryResults As InvoiceQueryResultListType
End Class
