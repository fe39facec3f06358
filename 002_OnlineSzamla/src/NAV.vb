''' <summary>
''' Describes the XML messages of an invoice-reporting web API as plain classes that
''' System.Xml.Serialization.XmlSerializer converts to and from XML in the namespace named in each
''' XmlType attribute. A request is built by filling one subclass of BasicRequestType with header,
''' user and software blocks plus its own payload, which nests the query and operation types
''' declared below. GeneralErrorResponse is the root element for reading an error reply back.
''' Optional value-type elements are governed by paired Specified flags, repeated elements by
''' arrays, and one choice element by the runtime type of an Object. No member validates or
''' transforms data, and all state sits in private backing fields.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")>
<System.SerializableAttribute()>
<System.Diagnostics.DebuggerStepThroughAttribute()>
<System.ComponentModel.DesignerCategoryAttribute("code")>
<System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, Namespace:="http://schemas.nav.gov.hu/OSA/2.0/api")>
<System.Xml.Serialization.XmlRootAttribute(Namespace:="http://schemas.nav.gov.hu/OSA/2.0/api", IsNullable:=False)>
Public Class GeneralErrorResponse
    Inherits GeneralErrorResponseType
End Class

''' <summary>
''' Error payload behind the GeneralErrorResponse root. It adds a list of technical validation
''' results to whatever BasicResponseType carries, so one reply can report several findings at once.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")>
<System.SerializableAttribute()>
<System.Diagnostics.DebuggerStepThroughAttribute()>
<System.ComponentModel.DesignerCategoryAttribute("code")>
<System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.nav.gov.hu/OSA/2.0/api")>
Public Class GeneralErrorResponseType
    Inherits BasicResponseType

    ''' <summary>
    ''' This can be Nothing when a reply carries no validation messages, so callers should check it
    ''' before looping. A Nothing or empty array writes no technicalValidationMessages elements at
    ''' all.
    ''' </summary>
    Private technicalValidationMessagesField() As TechnicalValidationResultType

    ''' <summary>
    ''' An XmlElement with a name and no array wrapper makes each item its own
    ''' technicalValidationMessages element directly under the parent, instead of one container
    ''' element holding them.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("technicalValidationMessages")>
    Public Property technicalValidationMessages() As TechnicalValidationResultType()
        Get
            Return Me.technicalValidationMessagesField
        End Get
        Set(value As TechnicalValidationResultType())
            Me.technicalValidationMessagesField = value
        End Set
    End Property
End Class

''' <summary>
''' One validation finding: a result code plus an optional error code and message text. String
''' fields left Nothing are omitted when writing. A missing element leaves its string Nothing when
''' reading.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")>
<System.SerializableAttribute()>
<System.Diagnostics.DebuggerStepThroughAttribute()>
<System.ComponentModel.DesignerCategoryAttribute("code")>
<System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.nav.gov.hu/OSA/2.0/api")>
Public Class TechnicalValidationResultType

    Private validationResultCodeField As TechnicalResultCodeType

    Private validationErrorCodeField As String

    Private messageField As String

    ''' <summary>
    ''' This is an enum with no Specified companion, so it is always written. If it was never
    ''' assigned, it goes out as the enum's default value.
    ''' </summary>
    Public Property validationResultCode() As TechnicalResultCodeType
        Get
            Return Me.validationResultCodeField
        End Get
        Set(value As TechnicalResultCodeType)
            Me.validationResultCodeField = value
        End Set
    End Property

    Public Property validationErrorCode() As String
        Get
            Return Me.validationErrorCodeField
        End Get
        Set(value As String)
            Me.validationErrorCodeField = value
        End Set
    End Property

    Public Property message() As String
        Get
            Return Me.messageField
        End Get
        Set(value As String)
            Me.messageField = value
        End Set
    End Property
End Class

''' <summary>
''' Narrows an invoice query to one transaction. It can also narrow to a single index within that
''' transaction and a single operation kind, each only when its Specified flag is set.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")>
<System.SerializableAttribute()>
<System.Diagnostics.DebuggerStepThroughAttribute()>
<System.ComponentModel.DesignerCategoryAttribute("code")>
<System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.nav.gov.hu/OSA/2.0/api")>
Public Class TransactionQueryParamsType

    Private transactionIdField As String

    ''' <summary>
    ''' The serializer ignores this value unless indexFieldSpecified is True. For example, index = 3
    ''' with indexSpecified left False sends no index element at all.
    ''' </summary>
    Private indexField As Integer

    ''' <summary>
    ''' This pairs with indexField. It starts False, so a fresh object omits index until the caller
    ''' sets the flag.
    ''' </summary>
    Private indexFieldSpecified As Boolean

    Private invoiceOperationField As ManageInvoiceOperationType

    ''' <summary>
    ''' This works like indexFieldSpecified. invoiceOperation is written only while this flag is
    ''' True, and reading a reply with that element sets it to True.
    ''' </summary>
    Private invoiceOperationFieldSpecified As Boolean

    Public Property transactionId() As String
        Get
            Return Me.transactionIdField
        End Get
        Set(value As String)
            Me.transactionIdField = value
        End Set
    End Property

    Public Property index() As Integer
        Get
            Return Me.indexField
        End Get
        Set(value As Integer)
            Me.indexField = value
        End Set
    End Property

    ''' <summary>
    ''' XmlIgnore keeps the flag out of the XML itself. The serializer finds it by its name pattern,
    ''' uses it to decide whether index is emitted, and sets it to True when an index element is
    ''' read.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()>
    Public Property indexSpecified() As Boolean
        Get
            Return Me.indexFieldSpecified
        End Get
        Set(value As Boolean)
            Me.indexFieldSpecified = value
        End Set
    End Property

    Public Property invoiceOperation() As ManageInvoiceOperationType
        Get
            Return Me.invoiceOperationField
        End Get
        Set(value As ManageInvoiceOperationType)
            Me.invoiceOperationField = value
        End Set
    End Property

    ''' <summary>
    ''' This is ignored in the XML for the same reason as indexSpecified. It alone decides whether
    ''' invoiceOperation appears.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()>
    Public Property invoiceOperationSpecified() As Boolean
        Get
            Return Me.invoiceOperationFieldSpecified
        End Get
        Set(value As Boolean)
            Me.invoiceOperationFieldSpecified = value
        End Set
    End Property
End Class

''' <summary>
''' One comparison on an amount: an operator and a Decimal value. Neither member has a Specified
''' flag, so both are always written once an instance is present.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")>
<System.SerializableAttribute()>
<System.Diagnostics.DebuggerStepThroughAttribute()>
<System.ComponentModel.DesignerCategoryAttribute("code")>
<System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.nav.gov.hu/OSA/2.0/api")>
Public Class RelationQueryMonetaryType

    Private queryOperatorField As QueryOperatorType

    ''' <summary>
    ''' The serializer writes a Decimal in culture-independent XML number form. For example, 1500.5
    ''' is written as 1500.5 whatever the thread culture is, and a comma decimal separator never
    ''' appears.
    ''' </summary>
    Private queryValueField As Decimal

    Public Property queryOperator() As QueryOperatorType
        Get
            Return Me.queryOperatorField
        End Get
        Set(value As QueryOperatorType)
            Me.queryOperatorField = value
        End Set
    End Property

    Public Property queryValue() As Decimal
        Get
            Return Me.queryValueField
        End Get
        Set(value As Decimal)
            Me.queryValueField = value
        End Set
    End Property
End Class

''' <summary>
''' One comparison on a day: an operator and a Date. As with the monetary variant, both members are
''' always written.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")>
<System.SerializableAttribute()>
<System.Diagnostics.DebuggerStepThroughAttribute()>
<System.ComponentModel.DesignerCategoryAttribute("code")>
<System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.nav.gov.hu/OSA/2.0/api")>
Public Class RelationQueryDateType

    Private queryOperatorField As QueryOperatorType

    ''' <summary>
    ''' A Date is never Nothing. An unset value is Date.MinValue, and it is still written because no
    ''' Specified flag exists.
    ''' </summary>
    Private queryValueField As Date

    Public Property queryOperator() As QueryOperatorType
        Get
            Return Me.queryOperatorField
        End Get
        Set(value As QueryOperatorType)
            Me.queryOperatorField = value
        End Set
    End Property

    ''' <summary>
    ''' DataType date makes the serializer write only the calendar day in year-month-day form. Any
    ''' time of day held in the value is dropped on the way out and comes back as midnight when
    ''' read.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(DataType:="date")>
    Public Property queryValue() As Date
        Get
            Return Me.queryValueField
        End Get
        Set(value As Date)
            Me.queryValueField = value
        End Set
    End Property
End Class

''' <summary>
''' Every member here is an array, so several conditions can target the same field; for instance,
''' two invoiceNetAmount entries with different operators can bound a range. Each item is written as
''' its own element named after the field.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")>
<System.SerializableAttribute()>
<System.Diagnostics.DebuggerStepThroughAttribute()>
<System.ComponentModel.DesignerCategoryAttribute("code")>
<System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.nav.gov.hu/OSA/2.0/api")>
Public Class RelationalQueryParamsType

    ''' <summary>
    ''' A Nothing array emits nothing. This lets a caller send any subset of the six condition lists
    ''' in this class and leave the rest Nothing.
    ''' </summary>
    Private invoiceDeliveryField() As RelationQueryDateType

    Private paymentDateField() As RelationQueryDateType

    Private invoiceNetAmountField() As RelationQueryMonetaryType

    Private invoiceNetAmountHUFField() As RelationQueryMonetaryType

    Private invoiceVatAmountField() As RelationQueryMonetaryType

    Private invoiceVatAmountHUFField() As RelationQueryMonetaryType

    <System.Xml.Serialization.XmlElementAttribute("invoiceDelivery")>
    Public Property invoiceDelivery() As RelationQueryDateType()
        Get
            Return Me.invoiceDeliveryField
        End Get
        Set(value As RelationQueryDateType())
            Me.invoiceDeliveryField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("paymentDate")>
    Public Property paymentDate() As RelationQueryDateType()
        Get
            Return Me.paymentDateField
        End Get
        Set(value As RelationQueryDateType())
            Me.paymentDateField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("invoiceNetAmount")>
    Public Property invoiceNetAmount() As RelationQueryMonetaryType()
        Get
            Return Me.invoiceNetAmountField
        End Get
        Set(value As RelationQueryMonetaryType())
            Me.invoiceNetAmountField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("invoiceNetAmountHUF")>
    Public Property invoiceNetAmountHUF() As RelationQueryMonetaryType()
        Get
            Return Me.invoiceNetAmountHUFField
        End Get
        Set(value As RelationQueryMonetaryType())
            Me.invoiceNetAmountHUFField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("invoiceVatAmount")>
    Public Property invoiceVatAmount() As RelationQueryMonetaryType()
        Get
            Return Me.invoiceVatAmountField
        End Get
        Set(value As RelationQueryMonetaryType())
            Me.invoiceVatAmountField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("invoiceVatAmountHUF")>
    Public Property invoiceVatAmountHUF() As RelationQueryMonetaryType()
        Get
            Return Me.invoiceVatAmountHUFField
        End Get
        Set(value As RelationQueryMonetaryType())
            Me.invoiceVatAmountHUFField = value
        End Set
    End Property
End Class

''' <summary>
''' Optional filters for an invoice query. The string members are omitted while Nothing. Each of the
''' four enum members is written only while its own Specified flag is True, so a freshly created
''' instance adds no enum filters.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")>
<System.SerializableAttribute()>
<System.Diagnostics.DebuggerStepThroughAttribute()>
<System.ComponentModel.DesignerCategoryAttribute("code")>
<System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.nav.gov.hu/OSA/2.0/api")>
Public Class AdditionalQueryParamsType

    Private taxNumberField As String

    Private groupMemberTaxNumberField As String

    Private nameField As String

    Private invoiceCategoryField As InvoiceCategoryType

    ''' <summary>
    ''' This gates invoiceCategoryField. Without it, an enum would always be written, and a default
    ''' value could not be told apart from "no filter".
    ''' </summary>
    Private invoiceCategoryFieldSpecified As Boolean

    Private paymentMethodField As PaymentMethodType

    ''' <summary>
    ''' This gates paymentMethodField. Set it to True together with the value, or the filter is
    ''' silently left out.
    ''' </summary>
    Private paymentMethodFieldSpecified As Boolean

    Private invoiceAppearanceField As InvoiceAppearanceType

    ''' <summary>
    ''' This gates invoiceAppearanceField and follows the same rule as the other flags in this
    ''' class.
    ''' </summary>
    Private invoiceAppearanceFieldSpecified As Boolean

    Private sourceField As SourceType

    ''' <summary>
    ''' This gates sourceField. When a reply is read, it is True exactly when a source element was
    ''' present.
    ''' </summary>
    Private sourceFieldSpecified As Boolean

    Private currencyField As String

    Public Property taxNumber() As String
        Get
            Return Me.taxNumberField
        End Get
        Set(value As String)
            Me.taxNumberField = value
        End Set
    End Property

    Public Property groupMemberTaxNumber() As String
        Get
            Return Me.groupMemberTaxNumberField
        End Get
        Set(value As String)
            Me.groupMemberTaxNumberField = value
        End Set
    End Property

    Public Property name() As String
        Get
            Return Me.nameField
        End Get
        Set(value As String)
            Me.nameField = value
        End Set
    End Property

    Public Property invoiceCategory() As InvoiceCategoryType
        Get
            Return Me.invoiceCategoryField
        End Get
        Set(value As InvoiceCategoryType)
            Me.invoiceCategoryField = value
        End Set
    End Property

    ''' <summary>
    ''' XmlIgnore keeps this flag out of the XML. The serializer reads it by name to decide whether
    ''' invoiceCategory is emitted.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()>
    Public Property invoiceCategorySpecified() As Boolean
        Get
            Return Me.invoiceCategoryFieldSpecified
        End Get
        Set(value As Boolean)
            Me.invoiceCategoryFieldSpecified = value
        End Set
    End Property

    Public Property paymentMethod() As PaymentMethodType
        Get
            Return Me.paymentMethodField
        End Get
        Set(value As PaymentMethodType)
            Me.paymentMethodField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()>
    Public Property paymentMethodSpecified() As Boolean
        Get
            Return Me.paymentMethodFieldSpecified
        End Get
        Set(value As Boolean)
            Me.paymentMethodFieldSpecified = value
        End Set
    End Property

    Public Property invoiceAppearance() As InvoiceAppearanceType
        Get
            Return Me.invoiceAppearanceField
        End Get
        Set(value As InvoiceAppearanceType)
            Me.invoiceAppearanceField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()>
    Public Property invoiceAppearanceSpecified() As Boolean
        Get
            Return Me.invoiceAppearanceFieldSpecified
        End Get
        Set(value As Boolean)
            Me.invoiceAppearanceFieldSpecified = value
        End Set
    End Property

    Public Property source() As SourceType
        Get
            Return Me.sourceField
        End Get
        Set(value As SourceType)
            Me.sourceField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()>
    Public Property sourceSpecified() As Boolean
        Get
            Return Me.sourceFieldSpecified
        End Get
        Set(value As Boolean)
            Me.sourceFieldSpecified = value
        End Set
    End Property

    Public Property currency() As String
        Get
            Return Me.currencyField
        End Get
        Set(value As String)
            Me.currencyField = value
        End Set
    End Property
End Class

''' <summary>
''' Both bounds are plain strings, so the serializer writes exactly the text the caller supplies.
''' Formatting the timestamps correctly is left to the caller, unlike DateIntervalParamType, which
''' converts Date values itself.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")>
<System.SerializableAttribute()>
<System.Diagnostics.DebuggerStepThroughAttribute()>
<System.ComponentModel.DesignerCategoryAttribute("code")>
<System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.nav.gov.hu/OSA/2.0/api")>
Public Class DateTimeIntervalParamType

    Private dateTimeFromField As String

    Private dateTimeToField As String

    Public Property dateTimeFrom() As String
        Get
            Return Me.dateTimeFromField
        End Get
        Set(value As String)
            Me.dateTimeFromField = value
        End Set
    End Property

    Public Property dateTimeTo() As String
        Get
            Return Me.dateTimeToField
        End Get
        Set(value As String)
            Me.dateTimeToField = value
        End Set
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")>
<System.SerializableAttribute()>
<System.Diagnostics.DebuggerStepThroughAttribute()>
<System.ComponentModel.DesignerCategoryAttribute("code")>
<System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.nav.gov.hu/OSA/2.0/api")>
Public Class DateIntervalParamType

    ''' <summary>
    ''' Both bounds are always written. An unset bound is Date.MinValue and is sent as that value's
    ''' day, not omitted.
    ''' </summary>
    Private dateFromField As Date

    Private dateToField As Date

    <System.Xml.Serialization.XmlElementAttribute(DataType:="date")>
    Public Property dateFrom() As Date
        Get
            Return Me.dateFromField
        End Get
        Set(value As Date)
            Me.dateFromField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(DataType:="date")>
    Public Property dateTo() As Date
        Get
            Return Me.dateToField
        End Get
        Set(value As Date)
            Me.dateToField = value
        End Set
    End Property
End Class

''' <summary>
''' Holds exactly one of three alternative criteria in a single Object slot. The element name in the
''' XML is chosen by which type that object is.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")>
<System.SerializableAttribute()>
<System.Diagnostics.DebuggerStepThroughAttribute()>
<System.ComponentModel.DesignerCategoryAttribute("code")>
<System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.nav.gov.hu/OSA/2.0/api")>
Public Class MandatoryQueryParamsType

    Private itemField As Object

    ''' <summary>
    ''' These three attributes map runtime type to element name. A DateTimeIntervalParamType is
    ''' written as insDate, a DateIntervalParamType as invoiceIssueDate, and a String as
    ''' originalInvoiceNumber. When reading, the element name picks the type instead. An object of
    ''' any other type cannot be serialized, and Nothing writes no element.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("insDate", GetType(DateTimeIntervalParamType))>
    <System.Xml.Serialization.XmlElementAttribute("invoiceIssueDate", GetType(DateIntervalParamType))>
    <System.Xml.Serialization.XmlElementAttribute("originalInvoiceNumber", GetType(String))>
    Public Property Item() As Object
        Get
            Return Me.itemField
        End Get
        Set(value As Object)
            Me.itemField = value
        End Set
    End Property
End Class

''' <summary>
''' Groups the four parameter blocks of an invoice query. A block left Nothing is omitted, so
''' usually only mandatoryQueryParams needs to be set and the rest narrow the result further.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")>
<System.SerializableAttribute()>
<System.Diagnostics.DebuggerStepThroughAttribute()>
<System.ComponentModel.DesignerCategoryAttribute("code")>
<System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.nav.gov.hu/OSA/2.0/api")>
Public Class InvoiceQueryParamsType

    Private mandatoryQueryParamsField As MandatoryQueryParamsType

    Private additionalQueryParamsField As AdditionalQueryParamsType

    Private relationalQueryParamsField As RelationalQueryParamsType

    Private transactionQueryParamsField As TransactionQueryParamsType

    Public Property mandatoryQueryParams() As MandatoryQueryParamsType
        Get
            Return Me.mandatoryQueryParamsField
        End Get
        Set(value As MandatoryQueryParamsType)
            Me.mandatoryQueryParamsField = value
        End Set
    End Property

    Public Property additionalQueryParams() As AdditionalQueryParamsType
        Get
            Return Me.additionalQueryParamsField
        End Get
        Set(value As AdditionalQueryParamsType)
            Me.additionalQueryParamsField = value
        End Set
    End Property

    Public Property relationalQueryParams() As RelationalQueryParamsType
        Get
            Return Me.relationalQueryParamsField
        End Get
        Set(value As RelationalQueryParamsType)
            Me.relationalQueryParamsField = value
        End Set
    End Property

    Public Property transactionQueryParams() As TransactionQueryParamsType
        Get
            Return Me.transactionQueryParamsField
        End Get
        Set(value As TransactionQueryParamsType)
            Me.transactionQueryParamsField = value
        End Set
    End Property
End Class

''' <summary>
''' Identifies one invoice by number and direction. A batch index and a supplier tax number can be
''' added optionally.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")>
<System.SerializableAttribute()>
<System.Diagnostics.DebuggerStepThroughAttribute()>
<System.ComponentModel.DesignerCategoryAttribute("code")>
<System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.nav.gov.hu/OSA/2.0/api")>
Public Class InvoiceNumberQueryType

    Private invoiceNumberField As String

    ''' <summary>
    ''' This has no Specified flag, so the direction is always written, even if the caller never set
    ''' it.
    ''' </summary>
    Private invoiceDirectionField As InvoiceDirectionType

    Private batchIndexField As Integer

    ''' <summary>
    ''' batchIndex is sent only while this flag is True. Setting batchIndex to a nonzero value alone
    ''' is not enough.
    ''' </summary>
    Private batchIndexFieldSpecified As Boolean

    Private supplierTaxNumberField As String

    Public Property invoiceNumber() As String
        Get
            Return Me.invoiceNumberField
        End Get
        Set(value As String)
            Me.invoiceNumberField = value
        End Set
    End Property

    Public Property invoiceDirection() As InvoiceDirectionType
        Get
            Return Me.invoiceDirectionField
        End Get
        Set(value As InvoiceDirectionType)
            Me.invoiceDirectionField = value
        End Set
    End Property

    Public Property batchIndex() As Integer
        Get
            Return Me.batchIndexField
        End Get
        Set(value As Integer)
            Me.batchIndexField = value
        End Set
    End Property

    ''' <summary>
    ''' XmlIgnore hides the flag from the XML. The serializer reads it to decide whether to emit
    ''' batchIndex and sets it to True when batchIndex is read.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()>
    Public Property batchIndexSpecified() As Boolean
        Get
            Return Me.batchIndexFieldSpecified
        End Get
        Set(value As Boolean)
            Me.batchIndexFieldSpecified = value
        End Set
    End Property

    Public Property supplierTaxNumber() As String
        Get
            Return Me.supplierTaxNumberField
        End Get
        Set(value As String)
            Me.supplierTaxNumberField = value
        End Set
    End Property
End Class

''' <summary>
''' Identifies an invoice chain by invoice number, direction and tax number. The direction is always
''' written, and the strings are omitted while Nothing.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")>
<System.SerializableAttribute()>
<System.Diagnostics.DebuggerStepThroughAttribute()>
<System.ComponentModel.DesignerCategoryAttribute("code")>
<System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.nav.gov.hu/OSA/2.0/api")>
Public Class InvoiceChainQueryType

    Private invoiceNumberField As String

    Private invoiceDirectionField As InvoiceDirectionType

    Private taxNumberField As String

    Public Property invoiceNumber() As String
        Get
            Return Me.invoiceNumberField
        End Get
        Set(value As String)
            Me.invoiceNumberField = value
        End Set
    End Property

    Public Property invoiceDirection() As InvoiceDirectionType
        Get
            Return Me.invoiceDirectionField
        End Get
        Set(value As InvoiceDirectionType)
            Me.invoiceDirectionField = value
        End Set
    End Property

    Public Property taxNumber() As String
        Get
            Return Me.taxNumberField
        End Get
        Set(value As String)
            Me.taxNumberField = value
        End Set
    End Property
End Class

''' <summary>
''' One entry of an invoice batch: its position, the operation kind and the invoice document as raw
''' bytes.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")>
<System.SerializableAttribute()>
<System.Diagnostics.DebuggerStepThroughAttribute()>
<System.ComponentModel.DesignerCategoryAttribute("code")>
<System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.nav.gov.hu/OSA/2.0/api")>
Public Class InvoiceOperationType

    ''' <summary>
    ''' There is no Specified flag, so index is always written. Leaving it unset sends 0.
    ''' </summary>
    Private indexField As Integer

    Private invoiceOperationField As ManageInvoiceOperationType

    ''' <summary>
    ''' The bytes travel as base64 text. Building, encoding or compressing the document itself is
    ''' the caller's job, since this class stores whatever array it is given.
    ''' </summary>
    Private invoiceDataField() As Byte

    Public Property index() As Integer
        Get
            Return Me.indexField
        End Get
        Set(value As Integer)
            Me.indexField = value
        End Set
    End Property

    Public Property invoiceOperation() As ManageInvoiceOperationType
        Get
            Return Me.invoiceOperationField
        End Get
        Set(value As ManageInvoiceOperationType)
            Me.invoiceOperationField = value
        End Set
    End Property

    ''' <summary>
    ''' DataType base64Binary makes the serializer encode the array as base64 text when writing and
    ''' decode it back into bytes when reading.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")>
    Public Property invoiceData() As Byte()
        Get
            Return Me.invoiceDataField
        End Get
        Set(value As Byte())
            Me.invoiceDataField = value
        End Set
    End Property
End Class

''' <summary>
''' Wraps a batch of invoice operations, together with a flag saying whether their contents are
''' compressed.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")>
<System.SerializableAttribute()>
<System.Diagnostics.DebuggerStepThroughAttribute()>
<System.ComponentModel.DesignerCategoryAttribute("code")>
<System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.nav.gov.hu/OSA/2.0/api")>
Public Class InvoiceOperationListType

    ''' <summary>
    ''' Nothing here checks that the invoiceData bytes really match this flag. Setting it True while
    ''' sending uncompressed bytes, or the reverse, is not caught by this class.
    ''' </summary>
    Private compressedContentField As Boolean

    Private invoiceOperationField() As InvoiceOperationType

    ''' <summary>
    ''' This sets compressedContent to False explicitly. Because the property has no DefaultValue
    ''' attribute, the element is always written, even when it is False.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.compressedContentField = False
    End Sub

    Public Property compressedContent() As Boolean
        Get
            Return Me.compressedContentField
        End Get
        Set(value As Boolean)
            Me.compressedContentField = value
        End Set
    End Property

    ''' <summary>
    ''' Each InvoiceOperationType is written as a separate invoiceOperation element with no wrapper.
    ''' Nothing or an empty array writes none.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("invoiceOperation")>
    Public Property invoiceOperation() As InvoiceOperationType()
        Get
            Return Me.invoiceOperationField
        End Get
        Set(value As InvoiceOperationType())
            Me.invoiceOperationField = value
        End Set
    End Property
End Class

''' <summary>
''' One entry of an annulment batch: its position, the annulment operation kind and the annulment
''' document as bytes.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")>
<System.SerializableAttribute()>
<System.Diagnostics.DebuggerStepThroughAttribute()>
<System.ComponentModel.DesignerCategoryAttribute("code")>
<System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.nav.gov.hu/OSA/2.0/api")>
Public Class AnnulmentOperationType

    ''' <summary>
    ''' index has no Specified flag and is always written, so an unset index goes out as 0.
    ''' </summary>
    Private indexField As Integer

    Private annulmentOperationField As ManageAnnulmentOperationType

    Private invoiceAnnulmentField() As Byte

    Public Property index() As Integer
        Get
            Return Me.indexField
        End Get
        Set(value As Integer)
            Me.indexField = value
        End Set
    End Property

    Public Property annulmentOperation() As ManageAnnulmentOperationType
        Get
            Return Me.annulmentOperationField
        End Get
        Set(value As ManageAnnulmentOperationType)
            Me.annulmentOperationField = value
        End Set
    End Property

    ''' <summary>
    ''' This is base64-encoded on write and decoded on read, like InvoiceOperationType.invoiceData.
    ''' The caller supplies the finished bytes.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")>
    Public Property invoiceAnnulment() As Byte()
        Get
            Return Me.invoiceAnnulmentField
        End Get
        Set(value As Byte())
            Me.invoiceAnnulmentField = value
        End Set
    End Property
End Class

''' <summary>
''' Credentials block carried by every request through BasicRequestType.user.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")>
<System.SerializableAttribute()>
<System.Diagnostics.DebuggerStepThroughAttribute()>
<System.ComponentModel.DesignerCategoryAttribute("code")>
<System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.nav.gov.hu/OSA/2.0/api")>
Public Class UserHeaderType

    Private loginField As String

    ''' <summary>
    ''' passwordHash and requestSignature are stored and written exactly as given. No hashing or
    ''' signing happens in this class, so the caller must compute both before serializing.
    ''' </summary>
    Private passwordHashField As String

    Private taxNumberField As String

    Private requestSignatureField As String

    Public Property login() As String
        Get
            Return Me.loginField
        End Get
        Set(value As String)
            Me.loginField = value
        End Set
    End Property

    Public Property passwordHash() As String
        Get
            Return Me.passwordHashField
        End Get
        Set(value As String)
            Me.passwordHashField = value
        End Set
    End Property

    Public Property taxNumber() As String
        Get
            Return Me.taxNumberField
        End Get
        Set(value As String)
            Me.taxNumberField = value
        End Set
    End Property

    Public Property requestSignature() As String
        Get
            Return Me.requestSignatureField
        End Get
        Set(value As String)
            Me.requestSignatureField = value
        End Set
    End Property
End Class

''' <summary>
''' Common base of all request types. It carries the header, user and software blocks that every
''' request shares. The XmlInclude list registers the eight subclasses, so a serializer built for
''' BasicRequestType can handle any of them and marks the element with xsi:type. A new request
''' subclass must be listed there, or serializing it through a base-typed reference fails.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")>
<System.SerializableAttribute()>
<System.Diagnostics.DebuggerStepThroughAttribute()>
<System.ComponentModel.DesignerCategoryAttribute("code")>
<System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.nav.gov.hu/OSA/2.0/api")>
<System.Xml.Serialization.XmlIncludeAttribute(GetType(QueryInvoiceChainDigestRequestType))>
<System.Xml.Serialization.XmlIncludeAttribute(GetType(ManageInvoiceRequestType))>
<System.Xml.Serialization.XmlIncludeAttribute(GetType(QueryInvoiceDataRequestType))>
<System.Xml.Serialization.XmlIncludeAttribute(GetType(QueryInvoiceDigestRequestType))>
<System.Xml.Serialization.XmlIncludeAttribute(GetType(QueryTaxpayerRequestType))>
<System.Xml.Serialization.XmlIncludeAttribute(GetType(QueryTransactionStatusRequestType))>
<System.Xml.Serialization.XmlIncludeAttribute(GetType(QueryTransactionListRequestType))>
<System.Xml.Serialization.XmlIncludeAttribute(GetType(ManageAnnulmentRequestType))>
Public Class BasicRequestType

    ''' <summary>
    ''' The serializer omits header, user and software when they are Nothing. Subclasses add their
    ''' own payload after these three.
    ''' </summary>
    Private headerField As BasicHeaderType

    Private userField As UserHeaderType

    Private softwareField As SoftwareType

    Public Property header() As BasicHeaderType
        Get
            Return Me.headerField
        End Get
        Set(value As BasicHeaderType)
            Me.headerField = value
        End Set
    End Property

    Public Property user() As UserHeaderType
        Get
            Return Me.userField
        End Get
        Set(value As UserHeaderType)
            Me.userField = value
        End Set
    End Property

    Public Property software() As SoftwareType
        Get
            Return Me.softwareField
        End Get
        Set(value As SoftwareType)
            Me.softwareField = value
        End Set
    End Property
End Class

''' <summary>
''' Per-request header holding the request id, the timestamp text, the request version and an
''' optional header version.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")>
<System.SerializableAttribute()>
<System.Diagnostics.DebuggerStepThroughAttribute()>
<System.ComponentModel.DesignerCategoryAttribute("code")>
<System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.nav.gov.hu/OSA/2.0/api")>
Public Class BasicHeaderType

    Private requestIdField As String

    ''' <summary>
    ''' timestamp is a String, so it is written unchanged. The caller decides its format.
    ''' </summary>
    Private timestampField As String

    ''' <summary>
    ''' This has no Specified flag, so requestVersion is always written, even if the caller never
    ''' set it.
    ''' </summary>
    Private requestVersionField As RequestVersionType

    Private headerVersionField As HeaderVersionType

    ''' <summary>
    ''' headerVersion is emitted only while this flag is True. A new header therefore leaves it out
    ''' by default.
    ''' </summary>
    Private headerVersionFieldSpecified As Boolean

    Public Property requestId() As String
        Get
            Return Me.requestIdField
        End Get
        Set(value As String)
            Me.requestIdField = value
        End Set
    End Property

    Public Property timestamp() As String
        Get
            Return Me.timestampField
        End Get
        Set(value As String)
            Me.timestampField = value
        End Set
    End Property

    Public Property requestVersion() As RequestVersionType
        Get
            Return Me.requestVersionField
        End Get
        Set(value As RequestVersionType)
            Me.requestVersionField = value
        End Set
    End Property

    Public Property headerVersion() As HeaderVersionType
        Get
            Return Me.headerVersionField
        End Get
        Set(value As HeaderVersionType)
            Me.headerVersionField = value
        End Set
    End Property

    ''' <summary>
    ''' XmlIgnore keeps the flag out of the XML. The serializer uses it to decide whether
    ''' headerVersion is written.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()>
    Public Property headerVersionSpecified() As Boolean
        Get
            Return Me.headerVersionFieldSpecified
        End Get
        Set(value As Boolean)
            Me.headerVersionFieldSpecified = value
        End Set
    End Property
End Class

''' <summary>
''' Describes the software sending the request. Each text field is written as given when it is not
''' Nothing, and softwareOperation is always written because it is an enum with no Specified flag.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")>
<System.SerializableAttribute()>
<System.Diagnostics.DebuggerStepThroughAttribute()>
<System.ComponentModel.DesignerCategoryAttribute("code")>
<System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.nav.gov.hu/OSA/2.0/api")>
Public Class SoftwareType

    Private softwareIdField As String

    Private softwareNameField As String

    Private softwareOperationField As SoftwareOperationType

    Private softwareMainVersionField As String

    Private softwareDevNameField As String

    Private softwareDevContactField As String

    Private softwareDevCountryCodeField As String

    Private softwareDevTaxNumberField As String

    Public Property softwareId() As String
        Get
            Return Me.softwareIdField
        End Get
        Set(value As String)
            Me.softwareIdField = value
        End Set
    End Property

    Public Property softwareName() As String
        Get
            Return Me.softwareNameField
        End Get
        Set(value As String)
            Me.softwareNameField = value
        End Set
    End Property

    Public Property softwareOperation() As SoftwareOperationType
        Get
            Return Me.softwareOperationField
        End Get
        Set(value As SoftwareOperationType)
            Me.softwareOperationField = value
        End Set
    End Property

    Public Property softwareMainVersion() As String
        Get
            Return Me.softwareMainVersionField
        End Get
        Set(value As String)
            Me.softwareMainVersionField = value
        End Set
    End Property

    Public Property softwareDevName() As String
        Get
            Return Me.softwareDevNameField
        End Get
        Set(value As String)
            Me.softwareDevNameField = value
        End Set
    End Property

    Public Property softwareDevContact() As String
        Get
            Return Me.softwareDevContactField
        End Get
        Set(value As String)
            Me.softwareDevContactField = value
        End Set
    End Property

    Public Property softwareDevCountryCode() As String
        Get
            Return Me.softwareDevCountryCodeField
        End Get
        Set(value As String)
            Me.softwareDevCountryCodeField = value
        End Set
    End Property

    Public Property softwareDevTaxNumber() As String
        Get
            Return Me.softwareDevTaxNumberField
        End Get
        Set(value As String)
            Me.softwareDevTaxNumberField = value
        End Set
    End Property
End Class

''' <summary>
''' Asks for the status of one transaction, with an option to get the original request back as well.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")>
<System.SerializableAttribute()>
<System.Diagnostics.DebuggerStepThroughAttribute()>
<System.ComponentModel.DesignerCategoryAttribute("code")>
<System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.nav.gov.hu/OSA/2.0/api")>
Public Class QueryTransactionStatusRequestType
    Inherits BasicRequestType

    Private transactionIdField As String

    Private returnOriginalRequestField As Boolean

    ''' <summary>
    ''' Setting the field to False here matches the DefaultValue attribute below. While the property
    ''' equals that default, the serializer omits it, so returnOriginalRequest is sent only when set
    ''' to True.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.returnOriginalRequestField = False
    End Sub

    Public Property transactionId() As String
        Get
            Return Me.transactionIdField
        End Get
        Set(value As String)
            Me.transactionIdField = value
        End Set
    End Property

    ''' <summary>
    ''' DefaultValue(False) tells the serializer to skip the element when the value is False. If you
    ''' change the constructor's initial value, update this attribute too.
    ''' </summary>
    <System.ComponentModel.DefaultValueAttribute(False)>
    Public Property returnOriginalRequest() As Boolean
        Get
            Return Me.returnOriginalRequestField
        End Get
        Set(value As Boolean)
            Me.returnOriginalRequestField = value
        End Set
    End Property
End Class

''' <summary>
''' Requests one page of transactions within a time range.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")>
<System.SerializableAttribute()>
<System.Diagnostics.DebuggerStepThroughAttribute()>
<System.ComponentModel.DesignerCategoryAttribute("code")>
<System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.nav.gov.hu/OSA/2.0/api")>
Public Class QueryTransactionListRequestType
    Inherits BasicRequestType

    ''' <summary>
    ''' page has no Specified flag and is always written. Leaving it unset sends 0.
    ''' </summary>
    Private pageField As Integer

    ''' <summary>
    ''' The interval bounds are strings that the caller formats. The element is omitted only if this
    ''' whole object is Nothing.
    ''' </summary>
    Private insDateField As DateTimeIntervalParamType

    Public Property page() As Integer
        Get
            Return Me.pageField
        End Get
        Set(value As Integer)
            Me.pageField = value
        End Set
    End Property

    Public Property insDate() As DateTimeIntervalParamType
        Get
            Return Me.insDateField
        End Get
        Set(value As DateTimeIntervalParamType)
            Me.insDateField = value
        End Set
    End Property
End Class

''' <summary>
''' Looks up a taxpayer by tax number. The taxNumber element is omitted if the string is Nothing.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")>
<System.SerializableAttribute()>
<System.Diagnostics.DebuggerStepThroughAttribute()>
<System.ComponentModel.DesignerCategoryAttribute("code")>
<System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.nav.gov.hu/OSA/2.0/api")>
Public Class QueryTaxpayerRequestType
    Inherits BasicRequestType

    Private taxNumberField As String

    Public Property taxNumber() As String
        Get
            Return Me.taxNumberField
        End Get
        Set(value As String)
            Me.taxNumberField = value
        End Set
    End Property
End Class

''' <summary>
''' Requests one page of invoice digests for one direction. page and invoiceDirection lack Specified
''' flags and are always written, while the actual filters sit in invoiceQueryParams.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")>
<System.SerializableAttribute()>
<System.Diagnostics.DebuggerStepThroughAttribute()>
<System.ComponentModel.DesignerCategoryAttribute("code")>
<System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.nav.gov.hu/OSA/2.0/api")>
Public Class QueryInvoiceDigestRequestType
    Inherits BasicRequestType

    Private pageField As Integer

    Private invoiceDirectionField As InvoiceDirectionType

    ''' <summary>
    ''' When this is Nothing, no invoiceQueryParams element is sent. When set, it usually carries at
    ''' least its mandatory block.
    ''' </summary>
    Private invoiceQueryParamsField As InvoiceQueryParamsType

    Public Property page() As Integer
        Get
            Return Me.pageField
        End Get
        Set(value As Integer)
            Me.pageField = value
        End Set
    End Property

    Public Property invoiceDirection() As InvoiceDirectionType
        Get
            Return Me.invoiceDirectionField
        End Get
        Set(value As InvoiceDirectionType)
            Me.invoiceDirectionField = value
        End Set
    End Property

    Public Property invoiceQueryParams() As InvoiceQueryParamsType
        Get
            Return Me.invoiceQueryParamsField
        End Get
        Set(value As InvoiceQueryParamsType)
            Me.invoiceQueryParamsField = value
        End Set
    End Property
End Class

''' <summary>
''' Requests the full data of a single invoice. The invoice is identified by the invoiceNumberQuery
''' block, which is omitted if left Nothing.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")>
<System.SerializableAttribute()>
<System.Diagnostics.DebuggerStepThroughAttribute()>
<System.ComponentModel.DesignerCategoryAttribute("code")>
<System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.nav.gov.hu/OSA/2.0/api")>
Public Class QueryInvoiceDataRequestType
    Inherits BasicRequestType

    Private invoiceNumberQueryField As InvoiceNumberQueryType

    Public Property invoiceNumberQuery() As InvoiceNumberQueryType
        Get
            Return Me.invoiceNumberQueryField
        End Get
        Set(value As InvoiceNumberQueryType)
            Me.invoiceNumberQueryField = value
        End Set
    End Property
End Class

''' <summary>
''' Requests one page of digests for an invoice chain. page is always written, and it is 0 if never
''' set.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")>
<System.SerializableAttribute()>
<System.Diagnostics.DebuggerStepThroughAttribute()>
<System.ComponentModel.DesignerCategoryAttribute("code")>
<System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.nav.gov.hu/OSA/2.0/api")>
Public Class QueryInvoiceChainDigestRequestType
    Inherits BasicRequestType

    Private pageField As Integer

    ''' <summary>
    ''' This holds the chain's invoice number, direction and tax number. If it is Nothing, the
    ''' element is left out entirely.
    ''' </summary>
    Private invoiceChainQueryField As InvoiceChainQueryType

    Public Property page() As Integer
        Get
            Return Me.pageField
        End Get
        Set(value As Integer)
            Me.pageField = value
        End Set
    End Property

    Public Property invoiceChainQuery() As InvoiceChainQueryType
        Get
            Return Me.invoiceChainQueryField
        End Get
        Set(value As InvoiceChainQueryType)
            Me.invoiceChainQueryField = value
        End Set
    End Property
End Class
