' Wraps three query requests of the NAV invoice API (chain digest, invoice check and invoice data)
' in classes that serialize themselves as the request XML, send it and turn the reply back into
' typed objects. A new object builds its header and user parts and stamps utcDate. The caller then
' fills the query, calls GenXML and passes the text to Send. Send stores either the reply or the
' error text through a property whose setter parses it at once, so the parsed fields change only
' through those setters. Paging values, isFoundInvoice, invoiceXML and the delimited exports all
' read those parsed fields, so they are meaningful only after Send, or after a direct assignment
' of response or errorresponse.
Imports System.IO
Imports System.Xml.Serialization

''' <summary>
''' XmlRoot gives the serialized document the request's root element name and namespace, so GenXML
''' emits this derived type under the base request's element. XmlIgnore on the result members below
''' keeps reply data out of the outgoing XML.
''' </summary>
<Serializable(),
 System.Xml.Serialization.XmlInclude(GetType(QueryTransactionStatusResponseType)),
 System.Xml.Serialization.XmlRootAttribute("QueryInvoiceChainDigestRequest", [Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api", IsNullable:=False),
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api")>
Public Class SzlaQueryInvoiceChainDigestRequest
    Inherits QueryInvoiceChainDigestRequest
    Implements NavInterface

    Dim rsbyte() As Byte = Nothing
    Dim xmldata As String = Nothing

    ''' <summary>
    ''' Backing fields for the raw reply texts. They start empty and are changed only through the
    ''' properties below, whose setters parse them.
    ''' </summary>
    Private _response As String = String.Empty
    Private _errorresponse As String = String.Empty

    ''' <summary>
    ''' These are filled by SetResponseObject from a successful reply. invoiceChaindigestResult is
    ''' the invoiceChainDigestResult part of queryResults and feeds the paging properties.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()> Public queryResults As QueryInvoiceChainDigestResponse
    <System.Xml.Serialization.XmlIgnore()> Public invoiceChaindigestResult As InvoiceChainDigestResultType
    <System.Xml.Serialization.XmlIgnore()> Public auditData As AuditDataType
    <System.Xml.Serialization.XmlIgnore()> Public digestList() As InvoiceDigestType

    ''' <summary>
    ''' Filled only from an error text that contains an XML declaration. Otherwise it keeps its
    ''' earlier value, which is Nothing on a new object.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()> Public GeneralError As GeneralErrorResponse

    <System.Xml.Serialization.XmlIgnore()>
    Property response As String
        Get
            Return _response
        End Get
        Set(value As String)
            ' The field must be stored before parsing, because SetResponseObject reads
            ' Me.response. A reply that does not match QueryInvoiceChainDigestResponse makes
            ' Deserialize throw out of this setter.
            _response = value
            SetResponseObject()
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore()>
    Property errorresponse As String
        Get
            Return _errorresponse
        End Get
        Set(value As String)
            ' SetErrorObject reads Me.errorresponse and calls ToLower on it, so the value assigned
            ' must not be Nothing.
            _errorresponse = value
            SetErrorObject()
        End Set
    End Property

    ''' <summary>
    ''' Reads GeneralError directly, so an XML error reply must have been parsed first.
    ''' getTechnicalValidationMessages returns an empty array when there is none.
    ''' </summary>
    Public ReadOnly Property ValidationMessages As TechnicalValidationResultType()
        Get
            Return GeneralError.technicalValidationMessages
        End Get
    End Property

    ''' <summary>
    ''' currentPage, availablePage and invoiceChainElement all read invoiceChaindigestResult, so a
    ''' successful reply containing a result must have been parsed first.
    ''' </summary>
    Public ReadOnly Property currentPage As Integer
        Get
            Return invoiceChaindigestResult.currentPage
        End Get
    End Property

    Public ReadOnly Property availablePage As Integer
        Get
            Return invoiceChaindigestResult.availablePage
        End Get
    End Property

    Public ReadOnly Property invoiceChainElement As InvoiceChainElementType()
        Get
            Return invoiceChaindigestResult.invoiceChainElement
        End Get
    End Property

    ''' <summary>
    ''' CreateEmptyObject runs first so that SetHeader and SetUser receive the fresh header and user
    ''' instances. software is passed as the base object holds it.
    ''' </summary>
    Public Sub New()
        CreateEmptyObject()
        SetHeader(header)
        SetSoftware(software)
        SetUser(user, header)
    End Sub
    ''' <summary>
    ''' header and user are replaced with new instances, and utcDate records the moment the object
    ''' was built, not the moment it is sent.
    ''' </summary>
    Private Sub CreateEmptyObject() Implements NavInterface.CreateEmptyObject
        header = New BasicHeaderType()
        user = New UserHeaderType()
        utcDate = _
          Date.UtcNow
    End Sub
    Public Sub SetQuery()
        ' This creates an empty chain query. The caller fills it in before GenXML.
        invoiceChainQuery = New InvoiceChainQueryType()
    End Sub
    Public Sub SetParams()
    End Sub

    ''' <summary>
    ''' Serializes the whole object, including the inherited request fields set by the constructor
    ''' and the caller. Non-public fields and members marked XmlIgnore are left out.
    ''' </summary>
    Public Function GenXML() As String
        Dim serializer As New XmlSerializer(GetType(SzlaQueryInvoiceChainDigestRequest))

        ' XmlSerializer writes the writer's encoding into the XML declaration. A plain
        ' StringWriter reports UTF-16, so the writer is given UTF-8 here instead.
        Using writer As New StringWriterWithEncoding(System.Text.Encoding.UTF8)
            serializer.Serialize(writer, Me)
            Return writer.ToString()
        End Using

    End Function

    ''' <summary>
    ''' Utils.Send is expected to fill either arg.response or arg.errorresponse for the named
    ''' endpoint.
    ''' </summary>
    Public Sub Send(ByVal xmldata As String)
        Dim arg As New SendRequestEventArgs
        arg.uri = "queryInvoiceChainDigest"
        arg.xmldata = xmldata
        Utils.Send(arg)
        ' A non-empty response wins even when errorresponse is also filled, so only one setter
        ' runs per call. The parsed fields therefore change as a side effect of Send.
        If Not String.IsNullOrEmpty(arg.response) Then
            Me.response = arg.response
        Else
            Me.errorresponse = arg.errorresponse
        End If

    End Sub

    Private Sub SetResponseObject()

        ' Each reply replaces queryResults. invoiceChaindigestResult then points to the new
        ' result, or to Nothing if the reply carried none.
        Dim deserializer As New XmlSerializer(GetType(QueryInvoiceChainDigestResponse))
        Using textReader As TextReader = New StringReader(Me.response)
            queryResults = DirectCast(deserializer.Deserialize(textReader), QueryInvoiceChainDigestResponse)
            invoiceChaindigestResult = queryResults.invoiceChainDigestResult
            If (invoiceChaindigestResult.availablePage > 0) Then

            End If
        End Using
    End Sub
    Private Sub SetErrorObject()

        ' ToLower makes the test case-insensitive, so "<?XML version" also matches. A plain-text
        ' error skips parsing and leaves GeneralError unchanged.
        If Me.errorresponse.ToLower.Contains("<?xml") Then
            Dim deserializer As New XmlSerializer(GetType(GeneralErrorResponse))
            Using textReader As TextReader = New StringReader(Me.errorresponse)
                Me.GeneralError = DirectCast(deserializer.Deserialize(textReader), GeneralErrorResponse)
            End Using

        Else
        End If


    End Sub

    ''' <summary>
    ''' Returns an empty array rather than Nothing when no error was parsed or the error had no
    ''' messages, so callers can loop without checks.
    ''' </summary>
    Public Function getTechnicalValidationMessages() As TechnicalValidationResultType()
        If GeneralError Is Nothing OrElse GeneralError.technicalValidationMessages Is Nothing Then Return New TechnicalValidationResultType() {}
        Return GeneralError.technicalValidationMessages.ToArray
    End Function

    ''' <summary>
    ''' Returns the array reference itself, so changes the caller makes show up in later exports.
    ''' </summary>
    Public Function getDigestListArray() As InvoiceDigestType()
        Return digestList
    End Function

    ''' <summary>
    ''' The header row and the rows use the delimiter passed. Any exception, for example when
    ''' digestList is Nothing, yields "".
    ''' </summary>
    Public Function getDigestListDelimited(Optional header As Boolean = True, Optional delimiter As String = ";") As String
        Try
            Dim Sb As New System.Text.StringBuilder
            ' The header names 14 columns, matching the 14 values written for each item. Every
            ' value except the last is followed by the delimiter; with ";" a row ends in
            ' "transactionId;index" and a line break.
            If header Then
                Sb.Append("invoiceNumber" & delimiter & "invoiceOperation" & delimiter & "invoiceCategory" & delimiter & "invoiceIssueDate" & delimiter & "customerTaxNumber" & delimiter)
                Sb.Append("paymentMethod" & delimiter & "invoiceAppearance" & delimiter & "source" & delimiter & "invoiceDelivery" & delimiter & "currency" & delimiter)
                Sb.AppendLine("invoiceNetAmount" & delimiter & "invoiceVatAmountHUF" & delimiter & "transactionId" & delimiter & "index")
            End If
            For Each item As InvoiceDigestType In digestList
                Sb.Append(item.invoiceNumber & delimiter)
                ' Enum values are written by name through Enum.GetName. A value not defined in the
                ' enum gives Nothing, which the concatenation turns into an empty field.
                Sb.Append([Enum].GetName(GetType(ManageInvoiceOperationType), item.invoiceOperation) & delimiter)
                Sb.Append([Enum].GetName(GetType(InvoiceCategoryType), item.invoiceCategory) & delimiter)
                ' ToShortDateString formats by the thread's current culture, so any reader of this
                ' output must parse dates with the same culture.
                Sb.Append(item.invoiceIssueDate.ToShortDateString() & delimiter)
                Sb.Append(item.customerTaxNumber & delimiter)
                Sb.Append([Enum].GetName(GetType(PaymentMethodType), item.paymentMethod) & delimiter)
                Sb.Append([Enum].GetName(GetType(InvoiceAppearanceType), item.invoiceAppearance) & delimiter)
                Sb.Append([Enum].GetName(GetType(SourceType), item.source) & delimiter)
                ' The column headed invoiceDelivery carries invoiceDeliveryDate.
                Sb.Append(item.invoiceDeliveryDate.ToShortDateString() & delimiter)
                Sb.Append(item.currency & delimiter)
                ' Amounts are also formatted by culture. If the decimal separator is a comma and
                ' the delimiter is ",", an amount splits into two fields, so the delimiter must
                ' not occur in the numbers.
                Sb.Append(item.invoiceNetAmount.ToString & delimiter)
                Sb.Append(item.invoiceVatAmountHUF.ToString & delimiter)
                Sb.Append(item.transactionId & delimiter)

                Sb.AppendLine(item.index.ToString)
            Next
            Return Sb.ToString
        Catch ex As Exception
            Return ""
        End Try


    End Function
    Public Function getInvoiceResultDelimited(Optional header As Boolean = True, Optional delimiter As String = ";") As String
        Dim Sb As New System.Text.StringBuilder()
        Try
            With invoiceChaindigestResult

            End With

            Return Sb.ToString
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Extends AuditDataType with two Boolean flags, both False unless set.
    ''' </summary>
    Public Class result
        Inherits AuditDataType
        Public Sub New()

        End Sub
        Public Property modifyWithoutMaster As Boolean = False
        Public Property compressedContentIndicator As Boolean = False

    End Class

End Class

''' <summary>
''' Uses the same request pattern for an invoice check sent to queryInvoiceCheck. Its error parsing
''' tries two reply shapes, so it keeps both a GeneralError and a GeneralException field.
''' </summary>
<Serializable(),
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"),
 System.Diagnostics.DebuggerStepThroughAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api"),
 System.Xml.Serialization.XmlRootAttribute("QueryInvoiceCheckRequest", [Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api", IsNullable:=False)>
Public Class SzlaQueryInvoiceCheckRequest
    Inherits QueryInvoiceCheckRequest
    Implements NavInterface

    Private _response As String = String.Empty
    Private _errorresponse As String = String.Empty

    <System.Xml.Serialization.XmlIgnore()> Public CheckInvoice As QueryInvoiceCheckResponse
    <System.Xml.Serialization.XmlIgnore()> Public GeneralError As GeneralErrorResponse
    <System.Xml.Serialization.XmlIgnore()> Public GeneralException As GeneralExceptionResponse
    Public Sub CreateEmptyObject() Implements NavInterface.CreateEmptyObject
        header = New BasicHeaderType()
        user = New UserHeaderType()
        utcDate = _
          Date.UtcNow
    End Sub

    <System.Xml.Serialization.XmlIgnore()>
    Property errorresponse As String
        Get
            Return _errorresponse
        End Get
        Set(value As String)
            _errorresponse = value
            SetErrorObject()
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore()>
    Property response As String
        Get
            Return _response
        End Get
        Set(value As String)
            _response = value
            SetResponseObject()
        End Set
    End Property

    ''' <summary>
    ''' Reads CheckInvoice, which stays Nothing until a successful reply has been parsed.
    ''' </summary>
    Public ReadOnly Property isFoundInvoice As Boolean
        Get
            Return CheckInvoice.invoiceCheckResult
        End Get
    End Property
    ''' <summary>
    ''' The constructor follows the same order as in the chain digest class, so header and user
    ''' exist before the Set calls use them.
    ''' </summary>
    Public Sub New()
        CreateEmptyObject()
        SetHeader(header)
        SetSoftware(software)
        SetUser(user, header)
    End Sub
    Public Function GenXML() As String
        Dim serializer As New XmlSerializer(GetType(SzlaQueryInvoiceCheckRequest))

        Using writer As New StringWriterWithEncoding(System.Text.Encoding.UTF8)
            serializer.Serialize(writer, Me)
            Return writer.ToString()
        End Using

    End Function
    Public Sub Send(ByVal xmldata As String)
        Dim arg As New SendRequestEventArgs
        arg.uri = "queryInvoiceCheck"
        arg.xmldata = xmldata
        Utils.Send(arg)
        If Not String.IsNullOrEmpty(arg.response) Then
            Me.response = arg.response
        Else
            Me.errorresponse = arg.errorresponse
        End If
    End Sub
    ''' <summary>
    ''' Each successful reply replaces CheckInvoice. A body that does not match the response type
    ''' makes Deserialize throw out of the response setter.
    ''' </summary>
    Private Sub SetResponseObject()
        Dim deserializer As New XmlSerializer(GetType(QueryInvoiceCheckResponse))
        Using textReader As TextReader = New StringReader(Me.response)
            CheckInvoice = DirectCast(deserializer.Deserialize(textReader), QueryInvoiceCheckResponse)
        End Using
    End Sub
    Private Sub SetErrorObject()
        If Me.errorresponse.ToLower.Contains("<?xml") Then
            Dim deserializer As New XmlSerializer(GetType(GeneralErrorResponse))
            Dim textReader As TextReader = New StringReader(Me.errorresponse)
            Using xmlTextReader As New Xml.XmlTextReader(textReader)
                ' CanDeserialize checks the root element first. Only the type whose root matches
                ' is filled, and a mismatch is skipped instead of throwing.
                If deserializer.CanDeserialize(xmlTextReader) Then
                    GeneralError = DirectCast(deserializer.Deserialize(xmlTextReader), GeneralErrorResponse)
                End If
            End Using

            deserializer = New XmlSerializer(GetType(GeneralExceptionResponse))

            ' A second reader over the same text is needed, because the first one has already been
            ' consumed. If neither root matches, both fields keep their earlier values.
            Dim exceptionTextReader As TextReader = New StringReader(Me.errorresponse)
            Using xmlTextReader As New Xml.XmlTextReader(exceptionTextReader)
                If deserializer.CanDeserialize(xmlTextReader) Then
                    GeneralException = DirectCast(deserializer.Deserialize(xmlTextReader), GeneralExceptionResponse)
                End If
            End Using
        Else
        End If


    End Sub
    Public Function getTechnicalValidationMessages() As TechnicalValidationResultType()
        If GeneralError Is Nothing OrElse GeneralError.technicalValidationMessages Is Nothing Then Return New TechnicalValidationResultType() {}
        Return GeneralError.technicalValidationMessages.ToArray
    End Function

End Class

''' <summary>
''' Invoice data query sent to queryInvoiceData. Its reply may carry the invoice itself, exposed as
''' text by invoiceXML, and audit data exported by getInvoiceResultDelimited.
''' </summary>
<Serializable(),
 System.Xml.Serialization.XmlInclude(GetType(QueryTransactionStatusResponseType)),
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api"),
 System.Xml.Serialization.XmlRootAttribute("QueryInvoiceDataRequest", [Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api", IsNullable:=False)>
Public Class SzlaQueryInvoiceDataRequest
    Inherits QueryInvoiceDataRequest
    Implements NavInterface

    Dim rsbyte() As Byte = Nothing
    Dim xmldata As String = Nothing

    Private _response As String = String.Empty
    Private _errorresponse As String = String.Empty

    ''' <summary>
    ''' InvoiceData holds the last successful reply parsed and is the source for invoiceXML,
    ''' auditData and invoiceResult.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()> Public InvoiceData As QueryInvoiceDataResponse
    <System.Xml.Serialization.XmlIgnore()> Public queryResults As QueryInvoiceDataResponse
    <System.Xml.Serialization.XmlIgnore()> Public invoiceResult As InvoiceDataResultType
    <System.Xml.Serialization.XmlIgnore()> Public auditData As AuditDataType
    <System.Xml.Serialization.XmlIgnore()> Public digestList() As InvoiceDigestType

    <System.Xml.Serialization.XmlIgnore()> Public GeneralError As GeneralErrorResponse

    <System.Xml.Serialization.XmlIgnore()>
    Property response As String
        Get
            Return _response
        End Get
        Set(value As String)
            _response = value
            SetResponseObject()
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore()>
    Property errorresponse As String
        Get
            Return _errorresponse
        End Get
        Set(value As String)
            _errorresponse = value
            SetErrorObject()
        End Set
    End Property

    ''' <summary>
    ''' Like the chain digest version, this needs GeneralError to be set by an XML error reply.
    ''' </summary>
    Public ReadOnly Property ValidationMessages As TechnicalValidationResultType()
        Get
            Return GeneralError.technicalValidationMessages
        End Get
    End Property

    Public ReadOnly Property invoiceXML As String
        Get
            ' invoiceData holds the invoice as bytes, gzip-compressed when compressedContentIndicator
            ' says so. They are decoded as UTF-8 and reformatted, and the result is empty when the
            ' reply carried no invoiceDataResult.
            If Not InvoiceData.invoiceDataResult Is Nothing Then
                ' InvoiceData is read without a check, so a successful reply must have been parsed
                ' before this property is used.
                Return Utils.PrettyXML(System.Text.Encoding.UTF8.GetString(Utils.InvoiceBytes(InvoiceData.invoiceDataResult.invoiceData, InvoiceData.invoiceDataResult.compressedContentIndicator)))
            End If
            Return String.Empty
        End Get
    End Property
    Public Sub New()
        CreateEmptyObject()
        SetHeader(header)
        SetSoftware(software)
        SetUser(user, header)
    End Sub
    Private Sub CreateEmptyObject() Implements NavInterface.CreateEmptyObject
        header = New BasicHeaderType()
        user = New UserHeaderType()
        utcDate = _
          Date.UtcNow
    End Sub
    ''' <summary>
    ''' Creates an empty invoice number query that the caller fills before GenXML. Calling it again
    ''' discards any earlier settings.
    ''' </summary>
    Public Sub SetQuery()
        invoiceNumberQuery = New InvoiceNumberQueryType()
    End Sub
    Public Sub SetParams()
    End Sub
    Public Function GenXML() As String
        Dim serializer As New XmlSerializer(GetType(SzlaQueryInvoiceDataRequest))

        Using writer As New StringWriterWithEncoding(System.Text.Encoding.UTF8)
            serializer.Serialize(writer, Me)
            Return writer.ToString()
        End Using

    End Function

    ''' <summary>
    ''' Follows the same flow as the chain digest Send, against the queryInvoiceData endpoint.
    ''' </summary>
    Public Sub Send(ByVal xmldata As String)
        Dim arg As New SendRequestEventArgs
        arg.uri = "queryInvoiceData"
        arg.xmldata = xmldata
        Utils.Send(arg)
        If Not String.IsNullOrEmpty(arg.response) Then
            Me.response = arg.response
        Else
            Me.errorresponse = arg.errorresponse
        End If

    End Sub

    Private Sub SetResponseObject()
        Dim deserializer As New XmlSerializer(GetType(QueryInvoiceDataResponse))
        Using textReader As TextReader = New StringReader(Me.response)
            ' InvoiceData and its audit data are filled here. invoiceResult is taken from it
            ' later, in getInvoiceResultDelimited.
            InvoiceData = DirectCast(deserializer.Deserialize(textReader), QueryInvoiceDataResponse)
            ' When the reply has no invoiceDataResult, auditData keeps the value from any earlier
            ' reply.
            If InvoiceData.invoiceDataResult IsNot Nothing Then auditData = InvoiceData.invoiceDataResult.auditData
        End Using
    End Sub
    Private Sub SetErrorObject()

        If Me.errorresponse.ToLower.Contains("<?xml") Then
            Dim deserializer As New XmlSerializer(GetType(GeneralErrorResponse))
            Using textReader As TextReader = New StringReader(Me.errorresponse)
                Me.GeneralError = DirectCast(deserializer.Deserialize(textReader), GeneralErrorResponse)
            End Using

        Else
        End If


    End Sub
    Public Function getTechnicalValidationMessages() As TechnicalValidationResultType()
        If GeneralError Is Nothing OrElse GeneralError.technicalValidationMessages Is Nothing Then Return New TechnicalValidationResultType() {}
        Return GeneralError.technicalValidationMessages.ToArray
    End Function

    Public Function getDigestListArray() As InvoiceDigestType()
        Return digestList
    End Function

    Public Function getDigestListDelimited(Optional header As Boolean = True, Optional delimiter As String = ";") As String
        Try
            Dim Sb As New System.Text.StringBuilder
            If header Then
                Sb.Append("invoiceNumber" & delimiter & "invoiceOperation" & delimiter & "invoiceCategory" & delimiter & "invoiceIssueDate" & delimiter & "customerTaxNumber" & delimiter)
                Sb.Append("paymentMethod" & delimiter & "invoiceAppearance" & delimiter & "source" & delimiter & "invoiceDelivery" & delimiter & "currency" & delimiter)
                Sb.AppendLine("invoiceNetAmount" & delimiter & "invoiceVatAmountHUF" & delimiter & "transactionId" & delimiter & "index")
            End If
            For Each item As InvoiceDigestType In digestList
                Sb.Append(item.invoiceNumber & delimiter)
                Sb.Append([Enum].GetName(GetType(ManageInvoiceOperationType), item.invoiceOperation) & delimiter)
                Sb.Append([Enum].GetName(GetType(InvoiceCategoryType), item.invoiceCategory) & delimiter)
                Sb.Append(item.invoiceIssueDate.ToShortDateString() & delimiter)
                Sb.Append(item.customerTaxNumber & delimiter)
                Sb.Append([Enum].GetName(GetType(PaymentMethodType), item.paymentMethod) & delimiter)
                Sb.Append([Enum].GetName(GetType(InvoiceAppearanceType), item.invoiceAppearance) & delimiter)
                Sb.Append([Enum].GetName(GetType(SourceType), item.source) & delimiter)
                Sb.Append(item.invoiceDeliveryDate.ToShortDateString() & delimiter)
                Sb.Append(item.currency & delimiter)
                Sb.Append(item.invoiceNetAmount.ToString & delimiter)
                Sb.Append(item.invoiceVatAmountHUF.ToString & delimiter)
                Sb.Append(item.transactionId & delimiter)

                Sb.AppendLine(item.index.ToString)
            Next
            Return Sb.ToString
        Catch ex As Exception
            Return ""
        End Try


    End Function
    ''' <summary>
    ''' Writes an optional header line of eight names and one data line from the last reply's
    ''' invoiceDataResult, and assigns invoiceResult along the way.
    ''' </summary>
    Public Function getInvoiceResultDelimited(Optional header As Boolean = True, Optional delimiter As String = ";") As String
        Dim Sb As New System.Text.StringBuilder
        Try
            invoiceResult = Me.InvoiceData.invoiceDataResult

            With invoiceResult

                If header Then Sb.AppendLine("insdate" & delimiter & "insCusUser" & delimiter & "source" & delimiter & "transactionId" & delimiter & "index" & delimiter & "batcindex" & delimiter & "originalrequestversion" & delimiter & "compressedContentIndicator")

                ' insdate goes through Visual Basic's string conversion in the concatenation.
                ' source and originalRequestVersion are written as integer enum values, unlike the
                ' enum names in getDigestListDelimited.
                Sb.Append(.auditData.insdate & delimiter)
                Sb.Append(.auditData.insCusUser & delimiter)
                Sb.Append(CInt(.auditData.source) & delimiter)
                Sb.Append(.auditData.transactionId & delimiter)
                Sb.Append(.auditData.index & delimiter)
                Sb.Append(.auditData.batchIndex & delimiter)
                Sb.Append(CInt(.auditData.originalRequestVersion) & delimiter)
                ' The Boolean is written as True or False and ends the line with no delimiter
                ' after it.
                Sb.AppendLine(.compressedContentIndicator)

            End With

            Return Sb.ToString
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Has the same shape as the nested result type of the chain digest class, but relies on the
    ''' default constructor.
    ''' </summary>
    Public Class result
        Inherits AuditDataType

        Public Property modifyWithoutMaster As Boolean = False
        Public Property compressedContentIndicator As Boolean = False

    End Class

End Class
