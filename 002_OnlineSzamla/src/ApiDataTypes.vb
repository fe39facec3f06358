' Defines the XML shapes of the messages exchanged with the invoice reporting API, for use with
' XmlSerializer. Response types share a common base carrying header, result and software blocks.
' Each operation's response adds its own payload property on top of that base. The thin classes
' near the end add no members: they inherit those shapes only to give each message its own
' top-level element in the api namespace, so callers serialize or deserialize the root class
' rather than the base type. Optional value-type elements are paired with ignored Specified flags
' that decide whether the element is written and report whether it was read.
Imports System.Xml.Serialization

''' <summary>
''' Lists the lines attached to one invoice chain element; both members are reference types, so
''' either is left out of the XML when it is Nothing.
''' </summary>
<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 XmlType([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api")>
Public Class InvoiceLinesType
    ''' <summary>
    ''' Carried as a String because the schema type nonNegativeInteger is mapped to text here; no
    ''' number conversion happens on read or write, so code that needs the value parses it itself,
    ''' e.g. "12" becomes 12.
    ''' </summary>
    <XmlElement(DataType:="nonNegativeInteger")> Public Property maxLineNumber As String
    ''' <summary>
    ''' The named XmlElement makes the array appear as repeated newCreatedLines elements directly
    ''' inside the parent, with no wrapping element; a Nothing or empty array writes no elements at
    ''' all.
    ''' </summary>
    <XmlElement("newCreatedLines")> Public Property newCreatedLines() As NewCreatedLinesType()
End Class

''' <summary>
''' Summary of one invoice as it appears in a chain-digest result, reached through
''' InvoiceChainElementType.
''' </summary>
<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 XmlType([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api")>
Public Class InvoiceChainDigestType
    Public Property invoiceNumber As String
    Public Property batchIndex As Integer
    ''' <summary>
    ''' batchIndex is written only when this flag is True, and after reading the flag is True only
    ''' if the element was present, so a batchIndex of 0 with the flag False means absent, not zero.
    ''' </summary>
    <XmlIgnoreAttribute()> Public Property batchIndexSpecified As Boolean
    Public Property invoiceOperation As ManageInvoiceOperationType
    Public Property supplierTaxNumber As String
    Public Property customerTaxNumber As String
    ''' <summary>
    ''' Without a DataType the Date is written as a full dateTime, time of day included, unlike the
    ''' date-only invoiceIssueDate in InvoiceDataType.
    ''' </summary>
    Public Property insDate As Date
    Public Property originalRequestVersion As OriginalRequestVersionType
End Class

''' <summary>
''' Groups one chain digest with its line data and reference data; each child is optional and
''' omitted when Nothing.
''' </summary>
<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 XmlType([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api")>
Public Class InvoiceChainElementType
    Public Property invoiceChainDigest() As InvoiceChainDigestType
    Public Property invoiceLines() As InvoiceLinesType
    Public Property invoiceReferenceData() As InvoiceReferenceDataType
End Class

''' <summary>
''' One page of chain-digest results, as carried by QueryInvoiceChainDigestResponseType.
''' </summary>
<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 XmlType([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api")>
Public Class InvoiceChainDigestResultType
    ''' <summary>
    ''' currentPage and availablePage have no Specified flags, so both are always written, and each
    ''' reads back as 0 when its element is missing.
    ''' </summary>
    Public Property currentPage As Integer
    Public Property availablePage As Integer
    ''' <summary>
    ''' Each array item becomes its own invoiceChainElement element with no wrapper, so a page with
    ''' three items yields three sibling elements.
    ''' </summary>
    <XmlElementAttribute("invoiceChainElement")>
    Public Property invoiceChainElement() As InvoiceChainElementType()
End Class

''' <summary>
''' Outcome block reached through BasicResponseType.result in each derived response, and also made a
''' standalone root by GeneralExceptionResponse, which inherits it directly.
''' </summary>
<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 XmlType([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api")>
Public Class BasicResultType
    Public Property funcCode() As FunctionCodeType
    Public Property errorCode As String
    Public Property message As String
End Class

''' <summary>
''' The XmlInclude list names ten derived response types so that a member or root declared as
''' BasicResponseType can be written or read as any of them, marked with xsi:type. Using an unlisted
''' derived type in that position makes XmlSerializer throw because the type was not expected.
''' </summary>
<Serializable(),
 XmlInclude(GetType(GeneralErrorResponseType)),
 XmlInclude(GetType(QueryTaxpayerResponseType)),
 XmlInclude(GetType(QueryInvoiceDataResponseType)),
 XmlInclude(GetType(QueryInvoiceDigestResponseType)),
 XmlInclude(GetType(TransactionResponseType)),
 XmlInclude(GetType(QueryInvoiceChainDigestResponseType)),
 XmlInclude(GetType(QueryInvoiceCheckResponseType)),
 XmlInclude(GetType(QueryTransactionListResponseType)),
 XmlInclude(GetType(QueryTransactionStatusResponseType)),
 XmlInclude(GetType(TokenExchangeResponseType)),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 XmlType([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api")>
Public Class BasicResponseType
    ''' <summary>
    ''' The three blocks every derived response shares; none has a Specified flag, and each is
    ''' omitted when Nothing.
    ''' </summary>
    Public Property header() As BasicHeaderType
    Public Property result() As BasicResultType
    Public Property software() As SoftwareType
End Class

''' <summary>
''' Base for responses whose only addition is a transaction identifier; ManageInvoiceResponse and
''' ManageAnnulmentResponse inherit it unchanged.
''' </summary>
<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 XmlType([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api")>
Public Class TransactionResponseType
    Inherits BasicResponseType
    Public Property transactionId() As String
End Class

<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 XmlType([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api")>
Public Class TokenExchangeResponseType
    Inherits BasicResponseType
    ''' <summary>
    ''' Held as raw bytes in code and as base64 text in XML; the serializer encodes on write and
    ''' decodes on read, so callers never handle the base64 string.
    ''' </summary>
    <XmlElement(DataType:="base64Binary")> Public Property encodedExchangeToken() As Byte()
    ''' <summary>
    ''' tokenValidityFrom and tokenValidityTo have no Specified flags, so both are always written as
    ''' dateTime values and default to Date.MinValue when missing on read.
    ''' </summary>
    Public Property tokenValidityFrom() As Date
    Public Property tokenValidityTo() As Date
End Class

<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 XmlType([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api")>
Public Class QueryTransactionStatusResponseType
    Inherits BasicResponseType
    ''' <summary>
    ''' The only payload of a status response; it is Nothing after reading if the element was
    ''' absent.
    ''' </summary>
    Public Property processingResults() As ProcessingResultListType
End Class

<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 XmlType([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api")>
Public Class QueryTransactionListResponseType
    Inherits BasicResponseType
    ''' <summary>
    ''' The only payload of a transaction-list response, omitted when Nothing.
    ''' </summary>
    Public Property transactionListResult() As TransactionListResultType
End Class

<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 XmlType([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api")>
Public Class QueryTaxpayerResponseType
    Inherits BasicResponseType
    Public Property infoDate As Date
    ''' <summary>
    ''' infoDate and taxpayerValidity each pair with an ignored Specified flag. Read
    ''' taxpayerValidity only when taxpayerValiditySpecified is True, since False alone cannot tell
    ''' an absent element from a real False.
    ''' </summary>
    <XmlIgnoreAttribute()> Public Property infoDateSpecified() As Boolean
    Public Property taxpayerValidity As Boolean
    <XmlIgnoreAttribute()> Public Property taxpayerValiditySpecified() As Boolean
    Public Property taxpayerData() As TaxpayerDataType
End Class

<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 XmlType([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api")>
Public Class QueryInvoiceDigestResponseType
    Inherits BasicResponseType
    ''' <summary>
    ''' The only payload of a digest response; Nothing when the element is missing.
    ''' </summary>
    Public Property invoiceDigestResult() As InvoiceDigestResultType
End Class

<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 XmlType([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api")>
Public Class QueryInvoiceDataResponseType
    Inherits BasicResponseType
    ''' <summary>
    ''' The only payload of a data response; Nothing when the element is missing.
    ''' </summary>
    Public Property invoiceDataResult() As InvoiceDataResultType
End Class

<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 XmlType([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api")>
Public Class QueryInvoiceCheckResponseType
    Inherits BasicResponseType
    ''' <summary>
    ''' Starts as False, which is also what remains when a response lacks the element, so False may
    ''' mean either a negative check or no element.
    ''' </summary>
    Public Property invoiceCheckResult() As Boolean = False
End Class

<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 XmlType([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api")>
Public Class QueryInvoiceChainDigestResponseType
    Inherits BasicResponseType
    ''' <summary>
    ''' Wraps the paged chain-digest result defined above.
    ''' </summary>
    Public Property invoiceChainDigestResult() As InvoiceChainDigestResultType
End Class

''' <summary>
''' GeneralExceptionResponse and the classes after it add no members. XmlRoot makes each a top-level
''' element named after the class in the api namespace. AnonymousType keeps it from being a separate
''' named schema type, and IsNullable False means a Nothing root is not written as an xsi:nil
''' element.
''' </summary>
<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 XmlType(AnonymousType:=True, [Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api"),
 XmlRoot([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api", IsNullable:=False)>
Public Class GeneralExceptionResponse
    Inherits BasicResultType
End Class

<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 XmlType(AnonymousType:=True, [Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api"),
 XmlRoot([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api", IsNullable:=False)>
Public Class ManageAnnulmentRequest
    Inherits ManageAnnulmentRequestType
End Class

''' <summary>
''' Like ManageInvoiceResponse, this root gets its transactionId and shared blocks from
''' TransactionResponseType.
''' </summary>
<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 XmlType(AnonymousType:=True, [Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api"),
 XmlRoot([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api", IsNullable:=False)>
Public Class ManageAnnulmentResponse
    Inherits TransactionResponseType
End Class

<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 XmlType(AnonymousType:=True, [Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api"),
 XmlRoot([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api", IsNullable:=False)>
Public Class ManageInvoiceRequest
    Inherits ManageInvoiceRequestType
End Class

<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 XmlType(AnonymousType:=True, [Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api"),
 XmlRoot([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api", IsNullable:=False)>
Public Class ManageInvoiceResponse
    Inherits TransactionResponseType
End Class

<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 XmlType(AnonymousType:=True, [Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api"),
 XmlRoot([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api", IsNullable:=False)>
Public Class QueryInvoiceChainDigestRequest
    Inherits QueryInvoiceChainDigestRequestType
End Class

<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 XmlType(AnonymousType:=True, [Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api"),
 XmlRoot([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api", IsNullable:=False)>
Public Class QueryInvoiceChainDigestResponse
    Inherits QueryInvoiceChainDigestResponseType
End Class

''' <summary>
''' The check request reuses the invoice-data request shape, so both carry the same fields and
''' differ only in root element name.
''' </summary>
<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 XmlType(AnonymousType:=True, [Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api"),
 XmlRoot([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api", IsNullable:=False)>
Public Class QueryInvoiceCheckRequest
    Inherits QueryInvoiceDataRequestType
End Class

<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 XmlType(AnonymousType:=True, [Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api"),
 XmlRoot([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api", IsNullable:=False)>
Public Class QueryInvoiceCheckResponse
    Inherits QueryInvoiceCheckResponseType
End Class

<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 XmlType(AnonymousType:=True, [Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api"),
 XmlRoot([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api", IsNullable:=False)>
Public Class QueryInvoiceDataRequest
    Inherits QueryInvoiceDataRequestType
End Class

<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 XmlType(AnonymousType:=True, [Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api"),
 XmlRoot([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api", IsNullable:=False)>
Public Class QueryInvoiceDataResponse
    Inherits QueryInvoiceDataResponseType
End Class

<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 XmlType(AnonymousType:=True, [Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api"),
 XmlRoot([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api", IsNullable:=False)>
Public Class QueryInvoiceDigestRequest
    Inherits QueryInvoiceDigestRequestType
End Class

<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 XmlType(AnonymousType:=True, [Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api"),
 XmlRoot([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api", IsNullable:=False)>
Public Class QueryInvoiceDigestResponse
    Inherits QueryInvoiceDigestResponseType
End Class

<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 XmlType(AnonymousType:=True, [Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api"),
 XmlRoot([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api", IsNullable:=False)>
Public Class QueryTaxpayerRequest
    Inherits QueryTaxpayerRequestType
End Class

<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 XmlType(AnonymousType:=True, [Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api"),
 XmlRoot([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api", IsNullable:=False)>
Public Class QueryTaxpayerResponse
    Inherits QueryTaxpayerResponseType
End Class

<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 XmlType(AnonymousType:=True, [Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api"),
 XmlRoot([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api", IsNullable:=False)>
Public Class QueryTransactionListRequest
    Inherits QueryTransactionListRequestType
End Class

<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 XmlType(AnonymousType:=True, [Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api"),
 XmlRoot([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api", IsNullable:=False)>
Public Class QueryTransactionListResponse
    Inherits QueryTransactionListResponseType
End Class

<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 XmlType(AnonymousType:=True, [Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api"),
 XmlRoot([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api", IsNullable:=False)>
Public Class QueryTransactionStatusRequest
    Inherits QueryTransactionStatusRequestType
End Class

<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 XmlType(AnonymousType:=True, [Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api"),
 XmlRoot([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api", IsNullable:=False)>
Public Class QueryTransactionStatusResponse
    Inherits QueryTransactionStatusResponseType
End Class

''' <summary>
''' The token-exchange request adds nothing to BasicRequestType, so its root element holds only the
''' common request content.
''' </summary>
<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 XmlType(AnonymousType:=True, [Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api"),
 XmlRoot([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api", IsNullable:=False)>
Public Class TokenExchangeRequest
    Inherits BasicRequestType
End Class

<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 XmlType(AnonymousType:=True, [Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api"),
 XmlRoot([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api", IsNullable:=False)>
Public Class TokenExchangeResponse
    Inherits TokenExchangeResponseType
End Class
