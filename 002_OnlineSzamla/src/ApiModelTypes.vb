Imports System.Xml.Serialization

' Request, result and enum types of the 2.0 api namespace, in the shape xsd.exe gives. Only the members
' that the library's code reads or writes are declared.

<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 XmlType([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api")>
Public Class ManageInvoiceRequestType
    Inherits BasicRequestType
    ''' <summary>
    ''' XmlSerializer writes the base type's members first and then these, in declaration order. A
    ''' String left Nothing writes no element at all.
    ''' </summary>
    Public Property exchangeToken As String
    ''' <summary>
    ''' The operation list is written as one nested element, whose content comes from
    ''' InvoiceOperationListType.
    ''' </summary>
    Public Property invoiceOperations As InvoiceOperationListType
End Class

<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 XmlType([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api")>
Public Class ManageAnnulmentRequestType
    Inherits BasicRequestType
    ''' <summary>
    ''' As in ManageInvoiceRequestType, a token left Nothing is left out of the written request.
    ''' </summary>
    Public Property exchangeToken As String
    ''' <summary>
    ''' XmlArrayItem wraps the array in one annulmentOperations element with an annulmentOperation
    ''' child per entry. For example, two entries give two children inside the single wrapper.
    ''' </summary>
    <XmlArrayItem("annulmentOperation", IsNullable:=False)> Public Property annulmentOperations() As AnnulmentOperationType()
End Class

<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 XmlType([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api")>
Public Class AuditDataType
    ''' <summary>
    ''' These value-type members have no Specified companion, so XmlSerializer always writes them,
    ''' even when unset. An unset insdate goes out as 0001-01-01T00:00:00, and index and batchIndex
    ''' go out as 0.
    ''' </summary>
    Public Property insdate As Date
    Public Property insCusUser As String
    ''' <summary>
    ''' An enum is written as its member name, so WEB becomes the text WEB. Text that names no
    ''' member makes deserialization throw.
    ''' </summary>
    Public Property source As SourceType
    Public Property transactionId As String
    Public Property index As Integer
    Public Property batchIndex As Integer
    ''' <summary>
    ''' Written through the XmlEnum texts of OriginalRequestVersionType, so Item20 goes out as 2.0.
    ''' </summary>
    Public Property originalRequestVersion As OriginalRequestVersionType
End Class

<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 XmlType([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api")>
Public Class BusinessValidationResultType
    ''' <summary>
    ''' Read from the code's name in the response. Only ERROR, WARNING and INFO can be read into
    ''' this member.
    ''' </summary>
    Public Property validationResultCode As BusinessResultCodeType
    Public Property validationErrorCode As String
    Public Property message As String
End Class

<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 XmlType([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api")>
Public Class InvoiceDataResultType
    ''' <summary>
    ''' With DataType base64Binary, the element text is the base64 form of the bytes. Deserializing
    ''' decodes it, so this property holds raw bytes.
    ''' </summary>
    <XmlElement(DataType:="base64Binary")> Public Property invoiceData() As Byte()
    Public Property auditData As AuditDataType
    ''' <summary>
    ''' Nothing in this type acts on the indicator: invoiceData holds the bytes exactly as decoded
    ''' from base64.
    ''' </summary>
    Public Property compressedContentIndicator As Boolean
End Class

<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 XmlType([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api")>
Public Class InvoiceDigestResultType
    ''' <summary>
    ''' The paging counters are plain integers, and a missing element leaves 0.
    ''' </summary>
    Public Property currentPage As Integer
    Public Property availablePage As Integer
    ''' <summary>
    ''' XmlElement on an array gives flat repetition: each invoiceDigest element becomes one array
    ''' entry, with no wrapper element around them.
    ''' </summary>
    <XmlElement("invoiceDigest")> Public Property invoiceDigest() As InvoiceDigestType()
End Class

<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 XmlType([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api")>
Public Class InvoiceDigestType
    Public Property invoiceNumber As String
    Public Property invoiceOperation As ManageInvoiceOperationType
    Public Property invoiceCategory As InvoiceCategoryType
    ''' <summary>
    ''' DataType date keeps only the calendar day. The time part is neither written nor read, so an
    ''' afternoon time reads back as midnight of that day.
    ''' </summary>
    <XmlElement(DataType:="date")> Public Property invoiceIssueDate As Date
    Public Property supplierTaxNumber As String
    Public Property supplierName As String
    Public Property customerTaxNumber As String
    Public Property customerName As String
    Public Property paymentMethod As PaymentMethodType
    ''' <summary>
    ''' Like invoiceIssueDate, this is written even when unset, and then it goes out as 0001-01-01.
    ''' </summary>
    <XmlElement(DataType:="date")> Public Property paymentDate As Date
    Public Property invoiceAppearance As InvoiceAppearanceType
    Public Property source As SourceType
    <XmlElement(DataType:="date")> Public Property invoiceDeliveryDate As Date
    Public Property currency As String
    ''' <summary>
    ''' Decimals go through XmlConvert, so they use a dot as the separator whatever the machine's
    ''' culture.
    ''' </summary>
    Public Property invoiceNetAmount As Decimal
    Public Property invoiceNetAmountHUF As Decimal
    Public Property invoiceVatAmount As Decimal
    Public Property invoiceVatAmountHUF As Decimal
    Public Property transactionId As String
    Public Property index As Integer
    ''' <summary>
    ''' Unlike the three dates above, insDate has no DataType, so the full date and time are kept.
    ''' </summary>
    Public Property insDate As Date
End Class

''' <summary>
''' The type has no members, so XmlSerializer writes an empty element. On reading, it skips any
''' child element it has no member for.
''' </summary>
<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 XmlType([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api")>
Public Class InvoiceReferenceDataType
End Class

''' <summary>
''' This type is also memberless, so any content read for it is passed over and dropped.
''' </summary>
<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 XmlType([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api")>
Public Class NewCreatedLinesType
End Class

<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 XmlType([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api")>
Public Class ProcessingResultListType
    ''' <summary>
    ''' Each processingResult element becomes one array entry, flat, with no wrapper.
    ''' </summary>
    <XmlElement("processingResult")> Public Property processingResult() As ProcessingResultType()
End Class

<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 XmlType([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api")>
Public Class ProcessingResultType
    Public Property index As Integer
    Public Property invoiceStatus As InvoiceStatusType
    ''' <summary>
    ''' Both message arrays repeat flat inside their result, one element per message.
    ''' </summary>
    <XmlElement("technicalValidationMessages")> Public Property technicalValidationMessages() As TechnicalValidationResultType()
    <XmlElement("businessValidationMessages")> Public Property businessValidationMessages() As BusinessValidationResultType()
    ''' <summary>
    ''' Like invoiceData, originalRequest is base64 text in the XML and raw bytes here.
    ''' </summary>
    <XmlElement(DataType:="base64Binary")> Public Property originalRequest() As Byte()
End Class

<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 XmlType([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api")>
Public Class TaxpayerDataType
    Public Property taxpayerName As String
    ''' <summary>
    ''' taxNumberDetail uses TaxNumberType from the data namespace. Its child elements are therefore
    ''' qualified with that namespace, not the api one.
    ''' </summary>
    Public Property taxNumberDetail As TaxNumberType
    ''' <summary>
    ''' The addresses sit in one taxpayerAddressList wrapper, with a taxpayerAddressItem child per
    ''' entry.
    ''' </summary>
    <XmlArrayItem("taxpayerAddressItem", IsNullable:=False)> Public Property taxpayerAddressList() As TaxpayerAddressItemType()
End Class

<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 XmlType([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api")>
Public Class TaxpayerAddressItemType
    Public Property taxpayerAddressType As TaxpayerAddressTypeType
    ''' <summary>
    ''' This reuses DetailedAddressType, so the address fields also belong to the data namespace.
    ''' </summary>
    Public Property taxpayerAddress As DetailedAddressType
End Class

<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 XmlType([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api")>
Public Class TransactionListResultType
    Public Property currentPage As Integer
    Public Property availablePage As Integer
    ''' <summary>
    ''' Each transaction element becomes one array entry, flat, with no wrapper.
    ''' </summary>
    <XmlElement("transaction")> Public Property transaction() As TransactionType()
End Class

<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 XmlType([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api")>
Public Class TransactionType
    Public Property insDate As Date
    Public Property insCusUser As String
    Public Property source As SourceType
    Public Property transactionId As String
    Public Property originalRequestVersion As OriginalRequestVersionType
    ''' <summary>
    ''' When the element is absent, itemCount stays 0.
    ''' </summary>
    Public Property itemCount As Integer
End Class

<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 XmlType([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api")>
Public Enum FunctionCodeType
    ''' <summary>
    ''' Members are numbered from 0 in declaration order, so OK is 0 and ERROR is 1. XmlSerializer
    ''' writes the names, not these numbers.
    ''' </summary>
    OK
    ''' <summary>
    ''' The brackets let ERROR be used although it is a Visual Basic keyword. It is still written
    ''' and read as ERROR.
    ''' </summary>
    [ERROR]
End Enum

<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 XmlType([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api")>
Public Enum BusinessResultCodeType
    [ERROR]
    WARNING
    INFO
End Enum

<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 XmlType([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api")>
Public Enum TechnicalResultCodeType
    ''' <summary>
    ''' Only CRITICAL and ERROR exist, so a technical message with any other code cannot be
    ''' deserialized.
    ''' </summary>
    CRITICAL
    [ERROR]
End Enum

' The order is that of OperationType: Main casts its list index to the operation the request writes.

<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 XmlType([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api")>
Public Enum ManageInvoiceOperationType
    ''' <summary>
    ''' With that cast, list index 0 gives CREATE, index 2 gives STORNO and index 3 gives ANNUL.
    ''' </summary>
    CREATE
    MODIFY
    STORNO
    ANNUL
End Enum

<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 XmlType([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api")>
Public Enum ManageAnnulmentOperationType
    ''' <summary>
    ''' This is the only member, so every annulment operation is written as ANNUL.
    ''' </summary>
    ANNUL
End Enum

' AppSettings stores 0 for LOCAL_SOFTWARE and 1 for ONLINE_SERVICE.

<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 XmlType([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api")>
Public Enum SoftwareOperationType
    ''' <summary>
    ''' A stored 0 casts to LOCAL_SOFTWARE and a stored 1 to ONLINE_SERVICE. Any other number casts
    ''' to an unnamed value, which XmlSerializer refuses to write.
    ''' </summary>
    LOCAL_SOFTWARE
    ONLINE_SERVICE
End Enum

<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 XmlType([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api")>
Public Enum InvoiceCategoryType
    ''' <summary>
    ''' NORMAL is member 0, so an invoiceCategory that is never set reads as NORMAL.
    ''' </summary>
    NORMAL
    SIMPLIFIED
    AGGREGATE
End Enum

<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 XmlType([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api")>
Public Enum InvoiceAppearanceType
    PAPER
    ELECTRONIC
    EDI
    UNKNOWN
End Enum

<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 XmlType([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api")>
Public Enum PaymentMethodType
    ''' <summary>
    ''' TRANSFER is member 0, which is the value an unset paymentMethod takes.
    ''' </summary>
    TRANSFER
    CASH
    CARD
    VOUCHER
    OTHER
End Enum

<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 XmlType([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api")>
Public Enum InvoiceDirectionType
    INBOUND
    OUTBOUND
End Enum

<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 XmlType([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api")>
Public Enum InvoiceStatusType
    ''' <summary>
    ''' The members run from RECEIVED as 0 to ABORTED as 4. The text in the response, not the
    ''' number, decides the member.
    ''' </summary>
    RECEIVED
    PROCESSING
    SAVED
    DONE
    ABORTED
End Enum

<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 XmlType([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api")>
Public Enum QueryOperatorType
    ''' <summary>
    ''' These are written by name, so GTE goes out as the text GTE.
    ''' </summary>
    EQ
    GT
    GTE
    LT
    LTE
End Enum

<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 XmlType([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api")>
Public Enum SourceType
    WEB
    XML
    MGM
    OPG
End Enum

<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 XmlType([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api")>
Public Enum TaxpayerAddressTypeType
    ''' <summary>
    ''' HQ is member 0, which is the value an unset taxpayerAddressType takes.
    ''' </summary>
    HQ
    SITE
    BRANCH
End Enum

<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 XmlType([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api")>
Public Enum RequestVersionType
    ''' <summary>
    ''' XmlEnum replaces the member name with the version text: Item11 is written as 1.1, and 1.1 is
    ''' read back as Item11.
    ''' </summary>
    <XmlEnum("1.0")> Item10
    <XmlEnum("1.1")> Item11
    <XmlEnum("2.0")> Item20
End Enum

<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 XmlType([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api")>
Public Enum HeaderVersionType
    ''' <summary>
    ''' This is the only member, so a header version is always written as 1.0. Any other text in a
    ''' response fails to deserialize.
    ''' </summary>
    <XmlEnum("1.0")> Item10
End Enum

<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 XmlType([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api")>
Public Enum OriginalRequestVersionType
    ''' <summary>
    ''' The texts match RequestVersionType, but this is a separate type, so values must be cast
    ''' between the two. The numbers line up: Item20 is 2 in both.
    ''' </summary>
    <XmlEnum("1.0")> Item10
    <XmlEnum("1.1")> Item11
    <XmlEnum("2.0")> Item20
End Enum
