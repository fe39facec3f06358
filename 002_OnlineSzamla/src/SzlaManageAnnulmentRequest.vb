' Builds, signs, sends and interprets an annulment request that carries one or more annulment XML
' documents. Each added document becomes a numbered ANNUL operation in aops, and the Add methods
' copy that list into the serialized annulmentOperations. GenXML signs before it serializes;
' Signature uses the requestId, the Utils.utcDate captured at construction and Utils.signKey. Send
' posts the XML to manageAnnulment and assigns the reply to response or errorresponse, whose
' setters parse it into Transaction, GeneralError or GeneralExceptionError. The expected order is:
' construct, add documents, call GenXML, then pass its result to Send.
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
	System.Xml.Serialization.XmlRootAttribute(ElementName:="ManageAnnulmentRequest", [Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/api", IsNullable:=false), 
	XmlInclude(GetType(TokenExchangeRequest))> _
Public Class SzlaManageAnnulmentRequest
	Inherits ManageAnnulmentRequest
	Implements NavInterface
	Private rsbyte() As Byte = Nothing
	Private xmldata As String = Nothing
       Private _response As String = String.Empty
       Private _errorresponse As String = String.Empty
       <XmlIgnore> Public Transaction As ManageAnnulmentResponse
       <XmlIgnore> Public GeneralError As GeneralErrorResponse
       <XmlIgnore> Public GeneralExceptionError As GeneralExceptionResponse


	<XmlIgnore> _
	Public Property response() As String
		Get
			Return Me._response
		End Get
		Set(ByVal value As String)
			Me._response = value
			' The text is parsed as soon as it is set; text that is not a ManageAnnulmentResponse
			' document makes the XmlSerializer throw from this assignment.
			SetResponseObject()
		End Set
	End Property

	<XmlIgnore> _
	Public Property errorresponse() As String
		Get
			Return Me._errorresponse
		End Get
		Set(ByVal value As String)
			Me._errorresponse = value
			SetErrorObject()
		End Set
	End Property

	Private aops As List(Of AnnulmentOperationType)

       ''' <summary>
       ''' CreateEmptyObject must run first because it creates the header, user and software objects
       ''' that the Utils calls fill; SetUser also receives the already filled header.
       ''' </summary>
       Public Sub New()
           CreateEmptyObject()
           Utils.SetHeader(MyBase.header)
           Utils.SetSoftware(MyBase.software)
           Utils.SetUser(MyBase.user, MyBase.header)
       End Sub


	Private Sub CreateEmptyObject() Implements NavInterface.CreateEmptyObject
		MyBase.header = New BasicHeaderType
		MyBase.user = New UserHeaderType
		MyBase.software = New SoftwareType
           ' Sets the shared timestamp that Signature formats; constructing any later request
           ' object overwrites it for every reader of Utils.utcDate.
           Utils.utcDate = Date.UtcNow
           
		aops = New List(Of AnnulmentOperationType)
	End Sub

       Private Sub SetResponseObject()
           Dim ser As XmlSerializer = New XmlSerializer(GetType(ManageAnnulmentResponse))
           Using sr As TextReader = New StringReader(response)
               Transaction = CType(ser.Deserialize(sr), ManageAnnulmentResponse)
           End Using
       End Sub

       Private Sub SetErrorObject()
           ' Only bodies that contain an XML declaration are parsed, checked case-insensitively;
           ' otherwise GeneralError and GeneralExceptionError are left as they were.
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


       Public Sub AddSzamlaXmlfromFile(ByVal xmlFile As String)
           InsertSzamlaXml(ReadSzamlaXML(xmlFile))
		' The base array is rebuilt from aops after each addition, so it holds every operation
		' added so far.
		MyBase.annulmentOperations = aops.ToArray
	End Sub
	Public Sub AddSzamlaXmlfromDirectory(ByVal xmldir As String) 
		
		' Only .xml files directly in the folder are read, in the order Directory.GetFiles returns
		' them, and that order sets their indexes.
		Dim lst As String() = Directory.GetFiles(xmldir,"*.xml")
		For Each xsa As String In lst
			InsertSzamlaXml(ReadSzamlaXML(xsa))
		Next
		
		MyBase.annulmentOperations = aops.ToArray
	End Sub

       Private Function ReadSzamlaXML(ByVal xmlFile As String) As String
           Using sr As StreamReader = New StreamReader(xmlFile)
               Return sr.ReadToEnd
           End Using
       End Function

       Private Sub InsertSzamlaXml(ByVal xmlstring As String)

           Dim ao As AnnulmentOperationType = New AnnulmentOperationType
           ' Indexes start at 1 and follow insertion order: the third document added gets index 3.
           ao.index = aops.Count + 1
           ' The document is kept as its UTF-8 bytes; Signature hashes their Base64 form.
           ao.invoiceAnnulment = Encoding.UTF8.GetBytes(xmlstring)
		ao.annulmentOperation = ManageAnnulmentOperationType.ANNUL
           aops.Add(ao)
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
           ' For each operation, the SHA3-512 hash of "ANNUL" plus the Base64 payload is appended,
           ' and the hash of the whole string becomes requestSignature. Operations are walked from
           ' aops in the same order as the serialized array.
           Dim basesignature As String = MyBase.header.requestId & Utils.utcDate.ToString("yyyyMMddHHmmss") & Utils.signKey
           For Each ao As AnnulmentOperationType In Me.aops
               Dim Xmlstr As String = "ANNUL" & Convert.ToBase64String(ao.invoiceAnnulment)
               basesignature &= CalculateSHA3(Xmlstr, SHA3Bitsize.SHA512)
           Next
           rsbyte = Encoding.ASCII.GetBytes(basesignature)
           MyBase.user.requestSignature = CalculateSHA3(basesignature, SHA3Bitsize.SHA512)
       End Sub
       Public Sub Send(ByVal xmldata As String)
           Dim ea As SendRequestEventArgs = New SendRequestEventArgs
           ea.uri = "manageAnnulment"
           ea.xmldata = xmldata
           Utils.Send(ea)
           ' A non-empty success body wins; otherwise the error body is stored and parsed by its
           ' setter.
           If Not String.IsNullOrEmpty(ea.response) Then
               response = ea.response
           Else
               errorresponse = ea.errorresponse
           End If

       End Sub
       Public Function getTechnicalValidationMessages() As TechnicalValidationResultType()
           ' Empty unless an XML error body with messages has been parsed into GeneralError.
           If GeneralError Is Nothing OrElse GeneralError.technicalValidationMessages Is Nothing Then Return New TechnicalValidationResultType() {}
           Return GeneralError.technicalValidationMessages.ToArray
       End Function
   End Class
