Imports System.Xml.Serialization

' Invoice data types of the 2.0 data namespace, in the shape xsd.exe gives. Only the members that the
' library's code and the shipped schema (InvoiceDefs) use are declared.

<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 XmlType([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/data")>
Public Class InvoiceMainType
    ''' <summary>
    ''' Each entry of Items must be an InvoiceType and is written as an invoice element, repeated
    ''' flat. An object of any other type makes serialization fail.
    ''' </summary>
    <XmlElement("invoice", GetType(InvoiceType))> Public Property Items() As Object()
End Class

<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 XmlType([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/data")>
Public Class InvoiceType
    ''' <summary>
    ''' Members are written in declaration order: reference, head, lines, product fee summaries,
    ''' summary, then the exchange or annulment body.
    ''' </summary>
    Public Property invoiceReference As InvoiceReferenceType
    Public Property invoiceHead As InvoiceHeadType
    ''' <summary>
    ''' One invoiceLines wrapper holds a line element per entry. When the array is Nothing, no
    ''' wrapper is written at all.
    ''' </summary>
    <XmlArrayItem("line", IsNullable:=False)> Public Property invoiceLines() As LineType()
    ''' <summary>
    ''' The repetition is flat: each entry becomes its own productFeeSummary element.
    ''' </summary>
    <XmlElement("productFeeSummary")> Public Property productFeeSummary() As ProductFeeSummaryType()
    Public Property invoiceSummary As SummaryType
    ''' <summary>
    ''' The 1.0 Invoice class keeps its exchange or annulment body here.
    ''' </summary>
    <XmlElement("invoiceExchange", GetType(InvoiceExchangeType)),
     XmlElement("invoiceAnnulment", GetType(InvoiceAnnulmentType))>
    Public Property Item() As Object
End Class

<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 XmlType([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/data")>
Public Class InvoiceReferenceType
    ''' <summary>
    ''' A String left Nothing is omitted. modifyWithoutMaster and modificationIndex are value types
    ''' and always written, as false and 0 when unset.
    ''' </summary>
    Public Property originalInvoiceNumber As String
    Public Property modifyWithoutMaster As Boolean
    Public Property modificationIndex As Integer
End Class

<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 XmlType([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/data")>
Public Class InvoiceHeadType
    ''' <summary>
    ''' Supplier and customer share one shape: a tax number, a name and an address.
    ''' </summary>
    Public Property supplierInfo As SupplierInfoType
    Public Property customerInfo As CustomerInfoType
End Class

<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 XmlType([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/data")>
Public Class SupplierInfoType
    Public Property supplierTaxNumber As TaxNumberType
    Public Property supplierName As String
    Public Property supplierAddress As AddressType
End Class

<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 XmlType([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/data")>
Public Class CustomerInfoType
    Public Property customerTaxNumber As TaxNumberType
    Public Property customerName As String
    ''' <summary>
    ''' customerAddress, like supplierAddress, carries one of the two address forms in its Item.
    ''' </summary>
    Public Property customerAddress As AddressType
End Class

<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 XmlType([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/data")>
Public Class TaxNumberType
    ''' <summary>
    ''' All three parts are Strings, so each is written only when set. Leading zeros survive because
    ''' no number conversion happens.
    ''' </summary>
    Public Property taxpayerId As String
    Public Property vatCode As String
    Public Property countyCode As String
End Class

<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 XmlType([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/data")>
Public Class AddressType
    ''' <summary>
    ''' The runtime type of Item picks the element name: SimpleAddressType is written as
    ''' simpleAddress and DetailedAddressType as detailedAddress. On reading, the element name picks
    ''' which type to create.
    ''' </summary>
    <XmlElement("simpleAddress", GetType(SimpleAddressType)),
     XmlElement("detailedAddress", GetType(DetailedAddressType))>
    Public Property Item() As Object
End Class

<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 XmlType([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/data")>
Public Class SimpleAddressType
    ''' <summary>
    ''' These fields are Strings, so each value is written exactly as given, and a field left
    ''' Nothing writes no element.
    ''' </summary>
    Public Property countryCode As String
    Public Property postalCode As String
    Public Property city As String
    Public Property additionalAddressDetail As String
End Class

<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 XmlType([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/data")>
Public Class DetailedAddressType
    ''' <summary>
    ''' Every field is an optional String, so a field left Nothing writes no element.
    ''' </summary>
    Public Property countryCode As String
    Public Property postalCode As String
    Public Property city As String
    Public Property streetName As String
    Public Property publicPlaceCategory As String
    Public Property number As String
    Public Property building As String
    Public Property staircase As String
    Public Property floor As String
    Public Property door As String
End Class

<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 XmlType([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/data")>
Public Class LineType
    ''' <summary>
    ''' XmlSerializer allows a String for the unbounded nonNegativeInteger type, so the line number
    ''' travels as text, such as "3".
    ''' </summary>
    <XmlElement(DataType:="nonNegativeInteger")> Public Property lineNumber As String
    ''' <summary>
    ''' When this is Nothing, the element is left out.
    ''' </summary>
    Public Property lineModificationReference As LineModificationReferenceType
    ''' <summary>
    ''' Only LineAmountsNormalType is mapped, so Item must hold one of those or Nothing.
    ''' </summary>
    <XmlElement("lineAmountsNormal", GetType(LineAmountsNormalType))> Public Property Item() As Object
End Class

<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 XmlType([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/data")>
Public Class LineModificationReferenceType
    ''' <summary>
    ''' This is also kept as text under the nonNegativeInteger type.
    ''' </summary>
    <XmlElement(DataType:="nonNegativeInteger")> Public Property lineNumberReference As String
    ''' <summary>
    ''' This is written as the member name, CREATE or MODIFY.
    ''' </summary>
    Public Property lineOperation As LineOperationType
End Class

<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 XmlType([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/data")>
Public Class LineAmountsNormalType
    Public Property lineVatRate As VatRateType
End Class

<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 XmlType([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/data")>
Public Class VatRateType
    ''' <summary>
    ''' A choice: ItemElementName tells whether Item is written as vatPercentage or vatExemption.
    ''' </summary>
    <XmlElement("vatPercentage", GetType(Decimal)),
     XmlElement("vatExemption", GetType(String)),
     XmlChoiceIdentifier("ItemElementName")>
    Public Property Item() As Object
    ''' <summary>
    ''' XmlSerializer never writes this member, but sets it from the element name when reading.
    ''' Unset, it is vatPercentage, its member 0, so a String in Item needs vatExemption set. A pair
    ''' whose type and name do not match is rejected.
    ''' </summary>
    <XmlIgnore()> Public Property ItemElementName() As ItemChoiceType1
End Class

<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 XmlType([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/data")>
Public Class SummaryType
    ''' <summary>
    ''' Only summaryNormal is mapped, and its entries repeat flat.
    ''' </summary>
    <XmlElement("summaryNormal", GetType(SummaryNormalType))> Public Property Items() As Object()
End Class

<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 XmlType([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/data")>
Public Class SummaryNormalType
    ''' <summary>
    ''' There is one summaryByVatRate element per entry, with no wrapper.
    ''' </summary>
    <XmlElement("summaryByVatRate")> Public Property summaryByVatRate() As SummaryByVatRateType()
    ''' <summary>
    ''' The three amounts are value types and always written, as 0 when unset. XmlConvert keeps a
    ''' dot as the separator.
    ''' </summary>
    Public Property invoiceNetAmount As Decimal
    Public Property invoiceVatAmount As Decimal
    Public Property invoiceVatAmountHUF As Decimal
End Class

<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 XmlType([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/data")>
Public Class SummaryByVatRateType
    ''' <summary>
    ''' Each rate summary carries its own VatRateType choice, with the same pairing rules as
    ''' lineVatRate.
    ''' </summary>
    Public Property vatRate As VatRateType
End Class

''' <summary>
''' The type has no members, so an empty element is written and any content read into it is dropped.
''' </summary>
<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 XmlType([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/data")>
Public Class ProductFeeSummaryType
End Class

''' <summary>
''' XmlRoot names the root element InvoiceAnnulment, in the data namespace, when this type is
''' serialized on its own.
''' </summary>
<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 XmlType([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/data"),
 XmlRoot("InvoiceAnnulment", [Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/data", IsNullable:=False)>
Public Class InvoiceAnnulmentType
    Public Property annulmentReference As String
    ''' <summary>
    ''' The timestamp is a String, so it is written exactly as the caller formats it, with no date
    ''' conversion.
    ''' </summary>
    Public Property annulmentTimestamp As String
    ''' <summary>
    ''' This is written as the member name. An unset code is ERRATIC_DATA, member 0.
    ''' </summary>
    Public Property annulmentCode As AnnulmentCodeType
    Public Property annulmentReason As String
End Class

<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 XmlType([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/data")>
Public Enum AnnulmentCodeType
    ERRATIC_DATA
    ERRATIC_INVOICE_NUMBER
    ERRATIC_INVOICE_ISSUE_DATE
    ERRATIC_ELECTRONIC_HASH_VALUE
End Enum

<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 XmlType([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/data")>
Public Enum LineOperationType
    CREATE
    MODIFY
End Enum

<Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 XmlType(IncludeInSchema:=False, [Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/data")>
Public Enum ItemChoiceType1
    ''' <summary>
    ''' IncludeInSchema False keeps this enum out of any generated schema. Its member names must
    ''' match the element names in VatRateType.Item's XmlElement attributes, because that is how
    ''' XmlSerializer pairs each name with a type.
    ''' </summary>
    vatPercentage
    vatExemption
End Enum
