' Holds an invoice's number, issue date and main content as an element type in the data namespace,
' which is separate from the api namespace used by the request and response types. Each property
' simply reads and writes its private backing field.
Imports System.Xml.Serialization

<System.Serializable(), _
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"), _
 System.Diagnostics.DebuggerStepThrough(), _
 System.ComponentModel.DesignerCategory("code"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/data")> _
Public Class InvoiceDataType
    Inherits Object

    Private invoiceNumberField As String

    Private invoiceIssueDateField As Date

    Private invoiceMainField As InvoiceMainType

    Public Property invoiceNumber() As String
        Get
            Return Me.invoiceNumberField
        End Get
        Set(ByVal value As String)
            Me.invoiceNumberField = value
        End Set
    End Property

    ''' <summary>
    ''' DataType date makes the serializer write only the calendar day, dropping any time part; a
    ''' value read back has a time of midnight.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(DataType:="date")> _
    Public Property invoiceIssueDate() As Date
        Get
            Return Me.invoiceIssueDateField
        End Get
        Set(ByVal value As Date)
            Me.invoiceIssueDateField = value
        End Set
    End Property

    Public Property invoiceMain() As InvoiceMainType
        Get
            Return Me.invoiceMainField
        End Get
        Set(ByVal value As InvoiceMainType)
            Me.invoiceMainField = value
        End Set
    End Property

End Class
