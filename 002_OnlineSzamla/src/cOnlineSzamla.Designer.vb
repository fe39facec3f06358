Option Strict Off
Option Explicit On

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
  System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.nav.gov.hu/OSA/1.0/api")>  _
Public Class TaxpayerAddressType
    Inherits Object
    Implements System.ComponentModel.INotifyPropertyChanged
    
    Private countryCodeField As String
    
    Private postalCodeField As String
    
    Private cityField As String
    
    Private streetNameField As String
    
    Private publicPlaceCategoryField As String
    
    Private numberField As String
    
    Private buildingField As String
    
    Private staircaseField As String
    
    Private floorField As String
    
    Private doorField As String
    
    Public Property countryCode() As String
        Get
            Return Me.countryCodeField
        End Get
        Set
            Me.countryCodeField = value
            Me.RaisePropertyChanged("countryCode")
        End Set
    End Property
    
    Public Property postalCode() As String
        Get
            Return Me.postalCodeField
        End Get
        Set
            Me.postalCodeField = value
            Me.RaisePropertyChanged("postalCode")
        End Set
    End Property
    
    Public Property city() As String
        Get
            Return Me.cityField
        End Get
        Set
            Me.cityField = value
            Me.RaisePropertyChanged("city")
        End Set
    End Property
    
    Public Property streetName() As String
        Get
            Return Me.streetNameField
        End Get
        Set
            Me.streetNameField = value
            Me.RaisePropertyChanged("streetName")
        End Set
    End Property
    
    Public Property publicPlaceCategory() As String
        Get
            Return Me.publicPlaceCategoryField
        End Get
        Set
            Me.publicPlaceCategoryField = value
            Me.RaisePropertyChanged("publicPlaceCategory")
        End Set
    End Property
    
    Public Property number() As String
        Get
            Return Me.numberField
        End Get
        Set
            Me.numberField = value
            Me.RaisePropertyChanged("number")
        End Set
    End Property
    
    Public Property building() As String
        Get
            Return Me.buildingField
        End Get
        Set
            Me.buildingField = value
            Me.RaisePropertyChanged("building")
        End Set
    End Property
    
    Public Property staircase() As String
        Get
            Return Me.staircaseField
        End Get
        Set
            Me.staircaseField = value
            Me.RaisePropertyChanged("staircase")
        End Set
    End Property
    
    Public Property floor() As String
        Get
            Return Me.floorField
        End Get
        Set
            Me.floorField = value
            Me.RaisePropertyChanged("floor")
        End Set
    End Property
    
    Public Property door() As String
        Get
            Return Me.doorField
        End Get
        Set
            Me.doorField = value
            Me.RaisePropertyChanged("door")
        End Set
    End Property
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Sub RaisePropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
  System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.nav.gov.hu/OSA/1.0/api")>  _
Public Class InvoiceResultType
    Inherits Object
    Implements System.ComponentModel.INotifyPropertyChanged
    
    Private invoiceField() As Byte
    
    Private auditDataField As OnlineSzamla.AuditDataType
    
    Private invoiceReferenceField As OnlineSzamla.InvoiceReferenceType
    
    Private compressedContentIndicatorField As Boolean = False
    
    <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")>  _
    Public Property invoice() As Byte()
        Get
            Return Me.invoiceField
        End Get
        Set
            Me.invoiceField = value
            Me.RaisePropertyChanged("invoice")
        End Set
    End Property
    
    Public Property auditData() As OnlineSzamla.AuditDataType
        Get
            Return Me.auditDataField
        End Get
        Set
            Me.auditDataField = value
            Me.RaisePropertyChanged("auditData")
        End Set
    End Property
    
    Public Property invoiceReference() As OnlineSzamla.InvoiceReferenceType
        Get
            Return Me.invoiceReferenceField
        End Get
        Set
            Me.invoiceReferenceField = value
            Me.RaisePropertyChanged("invoiceReference")
        End Set
    End Property
    
    Public Property compressedContentIndicator() As Boolean
        Get
            Return Me.compressedContentIndicatorField
        End Get
        Set
            Me.compressedContentIndicatorField = value
            Me.RaisePropertyChanged("compressedContentIndicator")
        End Set
    End Property
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Sub RaisePropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
  System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.nav.gov.hu/OSA/1.0/api")>  _
Public Class InvoiceQueryResultType
    Inherits Object
    Implements System.ComponentModel.INotifyPropertyChanged
    
    Private invoiceResultField As OnlineSzamla.InvoiceResultType
    
    Private invoiceDigestListField() As OnlineSzamla.InvoiceDigestType
    
    Public Property invoiceResult() As OnlineSzamla.InvoiceResultType
        Get
            Return Me.invoiceResultField
        End Get
        Set
            Me.invoiceResultField = value
            Me.RaisePropertyChanged("invoiceResult")
        End Set
    End Property
    
    <System.Xml.Serialization.XmlArrayItemAttribute("invoiceDigest", IsNullable:=false)>  _
    Public Property invoiceDigestList() As OnlineSzamla.InvoiceDigestType()
        Get
            Return Me.invoiceDigestListField
        End Get
        Set
            Me.invoiceDigestListField = value
            Me.RaisePropertyChanged("invoiceDigestList")
        End Set
    End Property
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Sub RaisePropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
  System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.nav.gov.hu/OSA/1.0/api")>  _
Public Class InvoiceQueryResultListType
    Inherits Object
    Implements System.ComponentModel.INotifyPropertyChanged
    
    Private currentPageField As Integer
    
    Private availablePageField As Integer
    
    Private queryResultField() As OnlineSzamla.InvoiceQueryResultType
    
    Public Property currentPage() As Integer
        Get
            Return Me.currentPageField
        End Get
        Set
            Me.currentPageField = value
            Me.RaisePropertyChanged("currentPage")
        End Set
    End Property
    
    Public Property availablePage() As Integer
        Get
            Return Me.availablePageField
        End Get
        Set
            Me.availablePageField = value
            Me.RaisePropertyChanged("availablePage")
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute("queryResult")>  _
    Public Property queryResult() As OnlineSzamla.InvoiceQueryResultType()
        Get
            Return Me.queryResultField
        End Get
        Set
            Me.queryResultField = value
            Me.RaisePropertyChanged("queryResult")
        End Set
    End Property
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Sub RaisePropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
  System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.nav.gov.hu/OSA/1.0/api")>  _
Public Class InvoiceQueryTransactionType
    Inherits Object
    Implements System.ComponentModel.INotifyPropertyChanged
    
    Private transactionIdField As String
    
    Private indexField As Integer
    
    Private indexFieldSpecified As Boolean
    
    Private operationField As OperationType
    
    Private operationFieldSpecified As Boolean
    
    Public Property transactionId() As String
        Get
            Return Me.transactionIdField
        End Get
        Set
            Me.transactionIdField = value
            Me.RaisePropertyChanged("transactionId")
        End Set
    End Property
    
    Public Property index() As Integer
        Get
            Return Me.indexField
        End Get
        Set
            Me.indexField = value
            Me.RaisePropertyChanged("index")
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property indexSpecified() As Boolean
        Get
            Return Me.indexFieldSpecified
        End Get
        Set
            Me.indexFieldSpecified = value
            Me.RaisePropertyChanged("indexSpecified")
        End Set
    End Property
    
    Public Property operation() As OperationType
        Get
            Return Me.operationField
        End Get
        Set
            Me.operationField = value
            Me.RaisePropertyChanged("operation")
        End Set
    End Property
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property operationSpecified() As Boolean
        Get
            Return Me.operationFieldSpecified
        End Get
        Set
            Me.operationFieldSpecified = value
            Me.RaisePropertyChanged("operationSpecified")
        End Set
    End Property
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Sub RaisePropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
  System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.nav.gov.hu/OSA/1.0/api")>  _
Public Class InvoiceQueryType
    Inherits Object
    Implements System.ComponentModel.INotifyPropertyChanged
    
    Private invoiceNumberField As String
    
    Private requestAllModificationField As Boolean = False
    
    Public Property invoiceNumber() As String
        Get
            Return Me.invoiceNumberField
        End Get
        Set
            Me.invoiceNumberField = value
            Me.RaisePropertyChanged("invoiceNumber")
        End Set
    End Property
    
    <System.ComponentModel.DefaultValueAttribute(false)>  _
    Public Property requestAllModification() As Boolean
        Get
            Return Me.requestAllModificationField
        End Get
        Set
            Me.requestAllModificationField = value
            Me.RaisePropertyChanged("requestAllModification")
        End Set
    End Property
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Sub RaisePropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
  System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, Namespace:="http://schemas.nav.gov.hu/OSA/1.0/api"),  _
  System.Xml.Serialization.XmlRootAttribute(Namespace:="http://schemas.nav.gov.hu/OSA/1.0/api", IsNullable:=false)>  _
Public Class QueryInvoiceStatusRequest
    Inherits BasicRequestType
    Implements System.ComponentModel.INotifyPropertyChanged
    
    Private transactionIdField As String
    
    Private returnOriginalRequestField As Boolean = False
    
    Public Property transactionId() As String
        Get
            Return Me.transactionIdField
        End Get
        Set
            Me.transactionIdField = value
            Me.RaisePropertyChanged("transactionId")
        End Set
    End Property
    
    <System.ComponentModel.DefaultValueAttribute(false)>  _
    Public Property returnOriginalRequest() As Boolean
        Get
            Return Me.returnOriginalRequestField
        End Get
        Set
            Me.returnOriginalRequestField = value
            Me.RaisePropertyChanged("returnOriginalRequest")
        End Set
    End Property
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Sub RaisePropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
  System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, Namespace:="http://schemas.nav.gov.hu/OSA/1.0/api"),  _
  System.Xml.Serialization.XmlRootAttribute(Namespace:="http://schemas.nav.gov.hu/OSA/1.0/api", IsNullable:=false)>  _
Public Class QueryInvoiceStatusResponse
    Inherits BasicResponseType
    Implements System.ComponentModel.INotifyPropertyChanged
    
    Private processingResultsField() As OnlineSzamla.ProcessingResultType
    
    <System.Xml.Serialization.XmlArrayItemAttribute("processingResult", IsNullable:=false)>  _
    Public Property processingResults() As OnlineSzamla.ProcessingResultType()
        Get
            Return Me.processingResultsField
        End Get
        Set
            Me.processingResultsField = value
            Me.RaisePropertyChanged("processingResults")
        End Set
    End Property
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Sub RaisePropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
  System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://schemas.nav.gov.hu/OSA/1.0/data")>  _
Public Class InvoiceExchangeType
    Inherits Object
    Implements System.ComponentModel.INotifyPropertyChanged
    
    Private invoiceReferenceField As OnlineSzamla.InvoiceReferenceType
    
    Private invoiceHeadField As OnlineSzamla.InvoiceHeadType
    
    Private invoiceLinesField() As OnlineSzamla.LineType
    
    Private productFeeSummaryField() As OnlineSzamla.ProductFeeSummaryType
    
    Private invoiceSummaryField As OnlineSzamla.SummaryType
    
    Public Property invoiceReference() As OnlineSzamla.InvoiceReferenceType
        Get
            Return Me.invoiceReferenceField
        End Get
        Set
            Me.invoiceReferenceField = value
            Me.RaisePropertyChanged("invoiceReference")
        End Set
    End Property
    
    Public Property invoiceHead() As OnlineSzamla.InvoiceHeadType
        Get
            Return Me.invoiceHeadField
        End Get
        Set
            Me.invoiceHeadField = value
            Me.RaisePropertyChanged("invoiceHead")
        End Set
    End Property
    
    <System.Xml.Serialization.XmlArrayItemAttribute("line", IsNullable:=false)>  _
    Public Property invoiceLines() As OnlineSzamla.LineType()
        Get
            Return Me.invoiceLinesField
        End Get
        Set
            Me.invoiceLinesField = value
            Me.RaisePropertyChanged("invoiceLines")
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute("productFeeSummary")>  _
    Public Property productFeeSummary() As OnlineSzamla.ProductFeeSummaryType()
        Get
            Return Me.productFeeSummaryField
        End Get
        Set
            Me.productFeeSummaryField = value
            Me.RaisePropertyChanged("productFeeSummary")
        End Set
    End Property
    
    Public Property invoiceSummary() As OnlineSzamla.SummaryType
        Get
            Return Me.invoiceSummaryField
        End Get
        Set
            Me.invoiceSummaryField = value
            Me.RaisePropertyChanged("invoiceSummary")
        End Set
    End Property
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Sub RaisePropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
  System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, Namespace:="http://schemas.nav.gov.hu/OSA/1.0/data"),  _
  System.Xml.Serialization.XmlRootAttribute(Namespace:="http://schemas.nav.gov.hu/OSA/1.0/data", IsNullable:=false)>  _
Public Class Invoice
    Inherits OnlineSzamla.InvoiceType
    
    Private ISzotar As System.Collections.Generic.Dictionary(Of String, String) = New System.Collections.Generic.Dictionary(Of String, String)
    
    Public Sub New()
        MyBase.New
        CreateEmptyObject(OperationType.CREATE)
    End Sub
    
    Public Sub New(ByVal operation As OperationType)
        MyBase.New
        CreateEmptyObject(operation)
    End Sub
    
    Private Sub CreateEmptyObject(Optional ByVal operation As OperationType = OperationType.CREATE)
        If (operation = OperationType.ANNUL) Then
            ' Technikai okok miatt létre kell hogy jöjjön egy üres objektum..
            Dim item As New InvoiceAnnulmentType
            Me.Item = item
            ' Az utcDate-et itt kell beállítani
            Utils.utcDate = Date.UtcNow
        Else
            ' Technikai okok miatt létre kell hogy jöjjön egy üres objektum..
            Dim item As New InvoiceExchangeType ' itt már a típust meg lehet adni..
            item.invoiceHead = New InvoiceHeadType
            item.invoiceSummary = New SummaryType
            item.productFeeSummary = New List(Of ProductFeeSummaryType)().ToArray  ' itt üres tömb-re, hogy ne jöjjön generálási hiba
            If operation <> OperationType.CREATE Then
                item.invoiceReference = New InvoiceReferenceType
            End If
            ' SummaryNormalType (el kell tárolni egy változóba)
            Dim sumNormal = New SummaryNormalType
            Dim sumListNorm As New List(Of SummaryNormalType)
            sumListNorm.Add(sumNormal)
            item.invoiceSummary.Items = sumListNorm.ToArray
            Me.Item = item
        End If
    End Sub
    
    Public Function GenXML() As String
        Dim ser As New System.Xml.Serialization.XmlSerializer(GetType(Invoice))
        Using myStringWriter = New StringWriterWithEncoding(System.Text.Encoding.UTF8)
            ser.Serialize(myStringWriter, Me)
            Return myStringWriter.ToString
        End Using
    End Function
    
    Public Sub SetObjProperty(ByVal Parent As Object, ByVal QualifyedPath As String, ByVal Value As Object)
        If Value Is DBNull.Value Then Exit Sub
        If Value.GetType Is GetType(String) Then
            Value = DirectCast(Value, String).Trim
        End If
        Utils.SetPropertyEx(Parent, QualifyedPath, Value, True)
    End Sub
    
    Public Sub LoadInvoiceDictionary(ByVal file As String)
        Dim ISzotar As New Dictionary(Of String, String)
        Dim ISzotarXML As New DataTable
        
        With ISzotarXML
            .Columns.Add("QualifyedPath", GetType(String))
            .Columns.Add("FieldName", GetType(String))
            .TableName = "InvoiceDictionary"
        End With
        
        ISzotarXML.ReadXml(file)
        
        If ISzotarXML.Rows.Count > 0 Then
            Dim dr As DataRow
            For Each dr In ISzotarXML.Rows
                If Not String.IsNullOrEmpty(dr("FieldName").ToString) Then
                    ISzotar.Add(dr("FieldName"), dr("QualifyedPath"))
                End If
            Next
        End If
        Me.ISzotar = ISzotar
    End Sub
    
    Public Function CreateAnnulXML(ByVal ds As DataSet) As String
        Dim item As InvoiceAnnulmentType = Me.Item
        
        item.annulmentReference = ds.Tables(0).Rows(0).Item("csorszam")
        item.annulmentTimestamp = Utils.utcDate.ToString("s") & ".000Z" ' hogy jó formátuma legyen..
        item.annulmentReason = "Technikai hiba XML generálásnál"
        
        Return Me.GenXML
    End Function
    
    Public Function CreateInvoiceXML(ByVal ds As DataSet) As String
        Dim item As InvoiceExchangeType = Me.Item
        Dim key As String
        For Each dr As DataRow In ds.Tables(0).Rows
            For Each dc As DataColumn In dr.Table.Columns
                key = dc.ColumnName
                ' invoiceHead -----------------------------------------------------------
                If ISzotar.ContainsKey(key) AndAlso ISzotar(key).Contains(".invoiceHead") Then
                    SetObjProperty(item, ISzotar(key).Substring(ISzotar(key).IndexOf(".") + 1), dr(key))
                End If
                ' invoiceSummary -------------------------------------------------------
                If ISzotar.ContainsKey(key) AndAlso ISzotar(key).Contains(".invoiceSummary") Then
                    Dim tagName As String = ISzotar(key).Substring(ISzotar(key).IndexOf(".invoiceSummary") + 1)
                    tagName = tagName.Substring(tagName.IndexOf(".") + 1)
                    SetObjProperty(item.invoiceSummary, tagName.Replace("summaryNormal.", "Items(0)."), dr(key))
                End If
            Next
        Next
        'InvoiceLines
        Dim invoiceLines As New List(Of LineType)
        For Each dr As DataRow In ds.Tables(1).Rows
            Dim invoiceLine As New LineType
            Dim lineAmountsNormal As New LineAmountsNormalType
            invoiceLine.Item = lineAmountsNormal
            'kötelező vatPercentage beállítása invalid hiba miatt
            Dim vatrateType As New VatRateType With {.ItemElementName = ItemChoiceType1.vatPercentage, .Item = 0.27D}
            lineAmountsNormal.lineVatRate = vatrateType
            For Each dc As DataColumn In dr.Table.Columns
                key = dc.ColumnName
                If ISzotar.ContainsKey(key) AndAlso ISzotar(key).Contains(".line") Then
                    Dim tagName As String = ISzotar(key).Substring(ISzotar(key).IndexOf(".line") + 1)
                    tagName = tagName.Substring(tagName.IndexOf(".") + 1)
                    SetObjProperty(invoiceLine, tagName.Replace(".vatPercentage", ".Item"), dr(key))
                End If
            Next
            invoiceLines.Add(invoiceLine)
        Next
        ' rekord hozzáadása a sorhoz
        If invoiceLines.Count > 0 Then
            item.invoiceLines = invoiceLines.ToArray
        End If
        'InvoiceSummary
        Dim summaryByVatrateList As New List(Of SummaryByVatRateType)
        For Each dr As DataRow In ds.Tables(2).Rows
            Dim summaryByVatrate As New SummaryByVatRateType
            Dim vatrateType As New VatRateType With {.ItemElementName = ItemChoiceType1.vatPercentage, .Item = 0.27D}
            summaryByVatrate.vatRate = vatrateType
            For Each dc As DataColumn In dr.Table.Columns
                key = dc.ColumnName
                If ISzotar.ContainsKey(key) AndAlso ISzotar(key).Contains(".summaryByVatRate") Then
                    Dim tagName As String = ISzotar(key).Substring(ISzotar(key).IndexOf(".summaryByVatRate") + 1)
                    tagName = tagName.Substring(tagName.IndexOf(".") + 1)
                    
                    SetObjProperty(summaryByVatrate, tagName, dr(key))
                End If
            Next
            summaryByVatrateList.Add(summaryByVatrate)
        Next
        ' rekord hozzáadása a summaryByVatRate-hez
        If summaryByVatrateList.Count > 0 Then
            CType(item.invoiceSummary.Items(0), SummaryNormalType).summaryByVatRate = summaryByVatrateList.ToArray
        End If
        
        Return Me.GenXML
    End Function
    
End Class
