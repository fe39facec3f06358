' Builds a fixed sample invoice object graph (customer, supplier, invoice data, two lines and a
' single-rate summary) and serializes it to an XML string, while GenXML serializes any InvoiceType
' it is given. The two WithEvents fields are created in the constructor so that PropertyChanged is
' wired before CreateInvoiceXML sets their properties. That handler mirrors each change into a
' matching "...Specified" flag, which XmlSerializer reads to decide whether an optional element is
' written.
Imports System.ComponentModel
Imports System.IO
Imports System.Text
Imports System.Xml.Serialization

Public Class Szla
    Inherits InvoiceAnnulmentType

    ''' <summary>
    ''' Reused by CreateInvoiceXML as the invoice data, so its property changes go through
    ''' PropertyChanged below.
    ''' </summary>
    Friend WithEvents invoicedata As InvoiceDataType
    ''' <summary>
    ''' CreateInvoiceXML declares a local of the same name, so summary values set there are not
    ''' routed through PropertyChanged.
    ''' </summary>
    Friend WithEvents invoiceSummary As SummaryType

    ''' <summary>
    ''' Assigning the WithEvents fields here attaches their PropertyChanged handlers, so each
    ''' instance starts wired.
    ''' </summary>
    Public Sub New()
        invoicedata = New InvoiceDataType()
        invoiceSummary = New SummaryType()
    End Sub

    ''' <summary>
    ''' Xml file előállítása
    ''' </summary> 
    ''' <remarks></remarks>
    Public Function CreateInvoiceXML() As String
        ' Root object; its Item receives the exchange built below, and it is the type passed to
        ' the serializer.
        Dim InvoiceApp = New Invoice()
        Dim InvoiceExch = New InvoiceExchangeType()

        ' InvoiceHeadType
        Dim InvoiceHead = New InvoiceHeadType()
        ' CustomerInfoType
        Dim CustomerInfo = New CustomerInfoType()
        Dim AddressType = New AddressType()
        Dim Address = New SimpleAddressType()
        Address.countryCode = "HU"
        Address.postalCode = "1111"
        Address.city = "Budapest"
        Address.additionalAddressDetail = "Minta utca 12."
        ' Item holds the simple address form of the address choice.
        AddressType.Item = Address
        Dim TaxNumberT = New TaxNumberType()
        TaxNumberT.taxpayerId = "12345678"
        TaxNumberT.vatCode = "2"
        TaxNumberT.countyCode = "41"
        CustomerInfo.customerAddress = AddressType
        CustomerInfo.customerName = "Valami kft."
        CustomerInfo.customerTaxNumber = TaxNumberT
        ' SupplierInfoType
        Dim SupplierInfo = New SupplierInfoType()
        Dim SAddressType = New AddressType()
        Dim SAddress = New SimpleAddressType()
        SAddress.countryCode = "HU"
        SAddress.postalCode = "1111"
        SAddress.city = "Budapest"
        SAddress.additionalAddressDetail = "Minta utca 12."
        SAddressType.Item = SAddress
        Dim STaxNumberT = New TaxNumberType()
        STaxNumberT.taxpayerId = "87654321"
        STaxNumberT.vatCode = "2"
        STaxNumberT.countyCode = "42"
        SupplierInfo.supplierAddress = SAddressType
        SupplierInfo.supplierName = "Mintaceg Bt."
        SupplierInfo.supplierTaxNumber = STaxNumberT

        ' InvoiceDataType            
        invoicedata.invoiceNumber = "00001/2018"
        ' Setting these enum properties on the handled field is what lets the matching Specified
        ' flags become True, so that the values are serialized.
        invoicedata.invoiceAppearance = InvoiceAppearanceType.PAPER
        invoicedata.paymentMethod = PaymentMethodType.CASH
        invoicedata.invoiceCategory = InvoiceCategoryType.NORMAL

        InvoiceHead.customerInfo = CustomerInfo
        InvoiceHead.supplierInfo = SupplierInfo
        InvoiceHead.invoiceData = invoicedata

        InvoiceExch.invoiceHead = InvoiceHead

        ' LineType 
        Dim invoiceLines As New List(Of LineType)
        Dim LineType As New LineType
        LineType.lineNumber = 1
        invoiceLines.Add(LineType)

        Dim LineType2 As New LineType
        LineType2.lineNumber = 2
        invoiceLines.Add(LineType2)

        InvoiceExch.invoiceLines = invoiceLines.ToArray()
        'SummaryType, SummaryNormalType   
        Dim invoiceSummary1 = New SummaryNormalType()

        Dim vatRate = New VatRateType()
        ' 0.27 is stored as the Item choice, and ItemElementName makes it serialize as a
        ' vatPercentage element.
        vatRate.Item = 0.27D
        vatRate.ItemElementName = ItemChoiceType1.vatPercentage

        Dim vatItem = New List(Of SummaryByVatRateType)
        Dim summaryByVatRate1 = New SummaryByVatRateType()
        summaryByVatRate1.vatRate = vatRate

        vatItem.Add(summaryByVatRate1)
        invoiceSummary1.summaryByVatRate = vatItem.ToArray()
        ' Amounts are fixed rather than computed, but they are consistent: 1000000 × 0.27 = 270000
        ' VAT.
        invoiceSummary1.invoiceNetAmount = 1000000D
        invoiceSummary1.invoiceVatAmount = 270000D
        invoiceSummary1.invoiceVatAmountHUF = 270000D

        Dim IsummaryNormal = New List(Of SummaryNormalType)
        IsummaryNormal.Add(invoiceSummary1)

        Dim invoiceSummary = New SummaryType()
        InvoiceExch.invoiceSummary = invoiceSummary
        InvoiceExch.invoiceSummary.Items = IsummaryNormal.ToArray()
        ' Gross equals net plus VAT: 1000000 + 270000 = 1270000.
        InvoiceExch.invoiceSummary.invoiceGrossAmount = 1270000D

        InvoiceApp.Item = InvoiceExch

        ' XML file create
        Dim s As New XmlSerializer(GetType(Invoice))

        ' The encoding given here is meant for the XML declaration, unlike GenXML's plain
        ' StringWriter.
        Using writer = New StringWriterWithEncoding(System.Text.Encoding.UTF8)
            s.Serialize(writer, InvoiceApp)
            ' Assigning to the function name sets the return value before the writer is disposed.
            CreateInvoiceXML = writer.ToString()
        End Using

    End Function


    ''' <summary>
    ''' Létrehozásra kerülnek egy számla objektumok, ezekeket fel tudják tölteni a programozók.
    ''' </summary> 
    ''' <remarks></remarks>
    Private Sub CreateEmptyObject()
        ' Létrehoz egy request objektumot
        Dim InvoiceExch As New InvoiceExchangeType

        ' Létrehoz egy referencia objektumot
        Dim InvoiceReEmpty As New InvoiceReferenceType

        ' Létrehoz egy fejléc objektumot
        Dim InvoiceHead As New InvoiceHeadType

        ' Létrehoz egy tételsor típusú objektumot
        Dim InvoiceLines As New List(Of LineType)

        'Summary
        Dim ProductFeeSummary As New ProductFeeSummaryType
        Dim SummaryN As New SummaryType

        'Supplier
        Dim SupplierInfo As New SupplierInfoType
        Dim CustomerIfo As New CustomerInfoType
        Dim Fiscal As New FiscalRepresentativeType
        Dim DataInvoice As New InvoiceDataType
        Dim TaxNumber As New TaxNumberType
        Dim Address As New AddressType
        Dim CompanyTaxNumber As New TaxNumberType

    End Sub

    ''' <summary>
    ''' Request objektumból létrejön az XML állomány
    ''' </summary>
    ''' <param name="request"></param>
    ''' <returns></returns>
    Public Function GenXML(ByVal request As InvoiceType) As String
        Dim s As New XmlSerializer(GetType(InvoiceType))
        ' A plain StringWriter reports UTF-16, so the XML declaration written here names utf-16.
        Using writer = New StringWriter

            s.Serialize(writer, request)
            Return writer.ToString
        End Using

    End Function

    Public Sub PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles invoicedata.PropertyChanged, invoiceSummary.PropertyChanged
        ' Any name containing "Specified" is skipped, so the flags themselves are never treated as
        ' data and setting a flag does not cycle back through this handler.
        If e.PropertyName.Contains("Specified") Then
            Return
        End If
        Dim type As Type = sender.GetType
        ' GetProperty matches the reported name case-sensitively; an unknown name yields Nothing
        ' and the event is ignored.
        Dim prop As System.Reflection.PropertyInfo = type.GetProperty(e.PropertyName)

        If prop Is Nothing Then
            Return
        End If

        Dim value = prop.GetValue(sender, Nothing)
        ' A non-null value sets the flag True and Nothing sets it False; boxed enums and numbers
        ' are never Nothing, so paymentMethod = CASH gives paymentMethodSpecified = True.
        SetClearSpecified(sender, type, value IsNot Nothing, e.PropertyName)

    End Sub

    Private Sub SetClearSpecified(sender As Object, t As Type, needProperty As Boolean, propertyName As String)
        ' Example: "invoiceCategory" looks up "invoiceCategorySpecified"; properties without such
        ' a companion are left untouched.
        Dim info As System.Reflection.PropertyInfo = t.GetProperty(propertyName & "Specified")

        If (info IsNot Nothing) Then
            info.SetValue(sender, needProperty, Nothing)
        End If
    End Sub
End Class
