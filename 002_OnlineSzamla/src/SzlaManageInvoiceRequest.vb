' Builds, signs, sends and interprets an invoice-management request that carries one or more
' invoice XML documents, each tagged with an operation code. Every Add method appends to ivops and
' then publishes the whole list through ivoplist into invoiceOperations. GenXML signs first, using
' the requestId, the Utils.utcDate captured at construction and Utils.signKey, then serializes.
' Send posts to manageInvoice and stores the reply in response or errorresponse, whose setters
' parse it into Transaction, GeneralError or GeneralExceptionError.
Imports System
Imports System.IO
Imports System.Text
Imports System.Windows.Forms
Imports Microsoft.VisualBasic
Imports System.Security.Cryptography
Imports System.Xml.Serialization
Imports OnlineSzamla.SHA3
Imports OnlineSzamla.SHA3.SHA3

<System.SerializableAttribute(), 
	System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api"), 
	System.Xml.Serialization.XmlRootAttribute(ElementName:="ManageInvoiceRequest", [Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api", IsNullable:=false), 
	XmlInclude(GetType(TokenExchangeRequest)) _
	> _
   Public Class SzlaManageInvoiceRequest
       Inherits ManageInvoiceRequest
       Implements NavInterface
       Private rsbyte() As Byte = Nothing
       Private xmldata As String = Nothing
       Private _response As String = String.Empty
       Private _errorresponse As String = String.Empty
       <XmlIgnore()> Public Transaction As ManageInvoiceResponse
       <XmlIgnore()> Public GeneralError As GeneralErrorResponse
       <XmlIgnore()> Public GeneralExceptionError As GeneralExceptionResponse


       <XmlIgnore()> _
       Public Property response() As String
           Get
               Return Me._response
           End Get
           Set(ByVal value As String)
               Me._response = value
               ' Parsing happens inside the setter, so a body that cannot be parsed throws from
               ' the assignment in Send.
               SetResponseObject()
           End Set
       End Property

       <XmlIgnore()> _
       Public Property errorresponse() As String
           Get
               Return Me._errorresponse
           End Get
           Set(ByVal value As String)
               Me._errorresponse = value
               SetErrorObject()
           End Set
       End Property

       Private ivoplist As InvoiceOperationListType
       Private ivops As List(Of InvoiceOperationType)

       ''' <summary>
       ''' CreateEmptyObject must come before the Utils calls because it creates the header and user
       ''' objects they fill.
       ''' </summary>
       Public Sub New()
           MyBase.New()
           CreateEmptyObject()
           Utils.SetHeader(MyBase.header)
           Utils.SetSoftware(MyBase.software)
           Utils.SetUser(MyBase.user, MyBase.header)
       End Sub


       Private Sub CreateEmptyObject() Implements NavInterface.CreateEmptyObject


           MyBase.header = New BasicHeaderType
           MyBase.user = New UserHeaderType
           MyBase.invoiceOperations = New InvoiceOperationListType
           ' Shared timestamp that Signature reads; constructing any other request object later
           ' replaces it.
           Utils.utcDate = Date.UtcNow
           ivops = New List(Of InvoiceOperationType)
           ' Only the Add methods fill ivoplist.invoiceOperation, so at least one must run before
           ' Signature walks it.
           ivoplist = New InvoiceOperationListType

       End Sub

       ''' <summary>
       ''' The operation argument becomes the operation code of the added document; each Add call
       ''' rebuilds the published array from ivops.
       ''' </summary>
       Public Sub AddSzamlaXmlfromFile(ByVal xmlFile As String, Optional operation As Integer = 0)
           InsertSzamlaXml(ReadSzamlaXML(xmlFile), operation)
           ivoplist.invoiceOperation = ivops.ToArray
           MyBase.invoiceOperations = ivoplist
       End Sub
       Public Sub AddSzamlaXmlfromDirectory(ByVal xmldir As String, Optional operation As Integer = 0)

           ' Only .xml files directly in the folder are read, in Directory.GetFiles order, which
           ' fixes their indexes.
           Dim lst As String() = Directory.GetFiles(xmldir, "*.xml")
           Dim tmpop As Integer
           For Each xsa As String In lst
               ' File names, not their folders, are checked without regard to case. "_MODIFY"
               ' gives MODIFY, "_STORNO" gives STORNO, and any other name uses the operation argument. A
               ' name containing both gives MODIFY because "_MODIFY" is tested first.
               If Path.GetFileName(xsa).ToUpper.Contains("_MODIFY") Then
                   tmpop = ManageInvoiceOperationType.MODIFY
               ElseIf Path.GetFileName(xsa).ToUpper.Contains("_STORNO") Then
                   tmpop = ManageInvoiceOperationType.STORNO
               Else
                   tmpop = operation
               End If

               InsertSzamlaXml(ReadSzamlaXML(xsa), tmpop)
           Next
           ivoplist.invoiceOperation = ivops.ToArray
           MyBase.invoiceOperations = ivoplist

       End Sub

       ''' <summary>
       ''' Takes the document text directly instead of reading it from a file.
       ''' </summary>
       Public Sub AddSzamlaXML(ByVal xmlstring As String, Optional operation As Integer = 0)
           InsertSzamlaXml(xmlstring, operation)
           ivoplist.invoiceOperation = ivops.ToArray
           MyBase.invoiceOperations = ivoplist
       End Sub

       Private Function ReadSzamlaXML(ByVal xmlFile As String) As String
           Using sr As StreamReader = New StreamReader(xmlFile)
               Return sr.ReadToEnd
           End Using
       End Function

       Private Sub InsertSzamlaXml(ByVal xmlstring As String, Optional operation As Integer = 0)
           Dim io As InvoiceOperationType = New InvoiceOperationType
           ' Indexes are 1-based and follow insertion order across all Add calls: after two
           ' documents, the next one gets 3.
           io.index = ivops.Count + 1
           io.invoiceOperation = operation
           ' Kept as UTF-8 bytes, which Signature hashes in Base64 form.
           io.invoiceData = Encoding.UTF8.GetBytes(xmlstring)
           ivops.Add(io)
       End Sub
       Public Function GenXML() As String
           Signature()
           Dim xmlS As XmlSerializer = New XmlSerializer(Me.GetType)
           Using sw As StringWriter = New StringWriterWithEncoding(System.Text.Encoding.UTF8)
               xmlS.Serialize(sw, Me)
               Return sw.ToString
           End Using
       End Function

       Public Sub Signature()
           ' The base string is the requestId, the timestamp as yyyyMMddHHmmss and the sign key.
           ' Each operation appends the SHA3-512 hash of its operation code name followed by the
           ' Base64 of its payload, so reordering or changing any operation changes the result.
           ' The hash of the full string becomes requestSignature.
           Dim basesignature As String = MyBase.header.requestId & Utils.utcDate.ToString("yyyyMMddHHmmss") & Utils.signKey
           For Each io As InvoiceOperationType In Me.ivoplist.invoiceOperation
               ' ToString on the enum gives the member name, such as STORNO, not its number.
               Dim Xmlstr As String = io.invoiceOperation.ToString
               Xmlstr &= Convert.ToBase64String(io.invoiceData)
               basesignature &= CalculateSHA3(Xmlstr, SHA3Bitsize.SHA512)
           Next

           rsbyte = Encoding.ASCII.GetBytes(basesignature)
           MyBase.user.requestSignature = CalculateSHA3(basesignature, SHA3Bitsize.SHA512)
       End Sub

       Public Sub Send(ByVal xmldata As String)
           Dim ea As SendRequestEventArgs = New SendRequestEventArgs
           ea.uri = "manageInvoice"
           ea.xmldata = xmldata
           Utils.Send(ea)
           ' A non-empty success body takes precedence; an empty one sends the error body to its
           ' parsing setter.
           If Not String.IsNullOrEmpty(ea.response) Then
               response = ea.response
           Else
               errorresponse = ea.errorresponse
           End If

       End Sub
       Private Sub SetResponseObject()
           Dim ser As XmlSerializer = New XmlSerializer(GetType(ManageInvoiceResponse))
           Using sr As TextReader = New StringReader(response)
               Transaction = ser.Deserialize(sr)
           End Using
       End Sub

       Private Sub SetErrorObject()

           ' Bodies without an XML declaration (checked case-insensitively) are not parsed. A
           ' generalexception root selects the exception type, and any other root is read as
           ' GeneralErrorResponse.
           If errorresponse.ToLower.Contains("<?xml") Then
               If errorresponse.ToLower.Contains("<generalexception") Then
                   Dim ser As XmlSerializer = New XmlSerializer(GetType(GeneralExceptionResponse))
                   Using sr As TextReader = New StringReader(errorresponse)
                       GeneralExceptionError = CType(ser.Deserialize(sr), GeneralExceptionResponse)
                   End Using
               Else
                   Dim ser As XmlSerializer = New XmlSerializer(GetType(GeneralErrorResponse))
                   Using sr As TextReader = New StringReader(errorresponse)
                       GeneralError = CType(ser.Deserialize(sr), GeneralErrorResponse)
                   End Using
               End If
           End If
       End Sub

       ''' <summary>
       ''' Returns an empty array, never Nothing, when there is no parsed error carrying validation
       ''' messages.
       ''' </summary>
       Public Function getTechnicalValidationMessages() As TechnicalValidationResultType()
           If GeneralError Is Nothing OrElse GeneralError.technicalValidationMessages Is Nothing Then Return New TechnicalValidationResultType() {}
           Return GeneralError.technicalValidationMessages.ToArray
       End Function
   End Class
