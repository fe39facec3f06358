' Builds a token-exchange request and sends it to the "tokenExchange" endpoint through Utils.Send,
' then turns the reply into objects. The constructor creates the header and user objects before
' the Utils helpers fill them. Callers serialize the request with GenXML and pass the text to
' Send. Setting response parses a TokenExchangeResponse and decrypts its token. Setting
' errorresponse tries to parse the general error and exception types.
Option Explicit On
Option Infer Off
Imports System.Xml.XPath
Imports System.Xml.Serialization
Imports System.Security.Cryptography
Imports System.IO
Imports System.Xml

''' <remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlRootAttribute(ElementName:="TokenExchangeRequest", Namespace:="http://schemas.nav.gov.hu/OSA/2.0/api", IsNullable:=False)> _
Public Class SzlaTokenExchangeRequest
    Inherits OnlineSzamla.TokenExchangeRequest
    Implements NavInterface
    Private xmldata As String = Nothing

    Private _response As String = String.Empty
    Private _errorresponse As String = String.Empty
    Private _decodedExchangeToken As String = String.Empty
    ''' <summary>
    ''' XmlIgnore keeps these reply objects and the properties below out of the XML that GenXML
    ''' produces, so only the inherited request fields are serialized.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()> Public Token As TokenExchangeResponse
    <System.Xml.Serialization.XmlIgnoreAttribute()> Public GeneralException As GeneralExceptionResponse
    <System.Xml.Serialization.XmlIgnoreAttribute()> Public GeneralError As GeneralErrorResponse

    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property response() As String
        Get
            Return _response
        End Get
        Set(ByVal value As String)
            _response = value
            ' The setter does the parsing, so assigning a value with no valid token-exchange XML
            ' throws here.
            SetResponseObject()
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property errorresponse() As String
        Get
            Return _errorresponse
        End Get
        Set(ByVal value As String)
            _errorresponse = value
            SetErrorObject()
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public ReadOnly Property decodedExchangeToken As String
        Get
            Return _decodedExchangeToken
        End Get
    End Property

    ''' <summary>
    ''' CreateEmptyObject must run first because the Utils calls receive the header and user
    ''' instances it creates.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        CreateEmptyObject()
        Utils.SetHeader(Me.header)
        Utils.SetSoftware(Me.software)
        Utils.SetUser(Me.user, Me.header)
    End Sub

    Private Sub CreateEmptyObject() Implements NavInterface.CreateEmptyObject
        header = New BasicHeaderType()
        user = New UserHeaderType()
        ' The UTC time is stored before the header is filled, presumably so the header can use it.
        Utils.utcDate = Date.UtcNow
    End Sub


    Public Function GenXML() As String
        Dim serializer As New XmlSerializer(Me.GetType)
        ' The writer is UTF-8 so that the XML declaration states UTF-8 rather than the UTF-16 of a
        ' plain StringWriter.
        Using writer As New StringWriterWithEncoding(System.Text.Encoding.UTF8)
            serializer.Serialize(writer, Me)
            Return writer.ToString()
        End Using
    End Function

    Public Sub Send(xmldata As String)
        Dim req As New OnlineSzamla.SendRequestEventArgs
        req.uri = "tokenExchange"
        req.xmldata = xmldata
        Utils.Send(req)

        ' A non-empty success reply takes priority. Otherwise the error text is assigned even if
        ' it is empty.
        If Not String.IsNullOrEmpty(req.response) Then
            response = req.response
        Else
            errorresponse = req.errorresponse
        End If
    End Sub

    Private Sub SetResponseObject()
        Dim serializer As New XmlSerializer(GetType(TokenExchangeResponse))
        Using reader As TextReader = New StringReader(response)
            Token = CType(serializer.Deserialize(reader), TokenExchangeResponse)
        End Using
        ' The token bytes are turned back into Base64 because AES_Decrypt takes a string. It uses
        ' the shared Utils.decKey.
        _decodedExchangeToken = Utils.AES_Decrypt(Convert.ToBase64String(Token.encodedExchangeToken), Utils.decKey)

    End Sub

    Private Sub SetErrorObject()

        ' Error text without an XML declaration is not parsed, so GeneralError and
        ' GeneralException keep whatever values they had before.
        If errorresponse.ToLower.Contains("<?xml") Then
            Dim serializer As New XmlSerializer(GetType(GeneralErrorResponse))
            Dim reader As TextReader = New StringReader(errorresponse)
            Using xrd As New XmlTextReader(reader)
                ' Clearing the resolver stops the reader from fetching external DTDs or entities.
                xrd.XmlResolver = Nothing
                If serializer.CanDeserialize(xrd) Then
                    GeneralError = CType(serializer.Deserialize(xrd), GeneralErrorResponse)
                End If
            End Using

            ' A fresh reader is needed because the first one has already been consumed.
            ' CanDeserialize checks the root element, so at most the matching type is filled.
            serializer = New XmlSerializer(GetType(GeneralExceptionResponse))
            Dim exceptionReader As TextReader = New StringReader(errorresponse)
            Using xrd As New XmlTextReader(exceptionReader)
                xrd.XmlResolver = Nothing
                If serializer.CanDeserialize(xrd) Then
                    GeneralException = CType(serializer.Deserialize(xrd), GeneralExceptionResponse)
                End If
            End Using
        Else

        End If

    End Sub

    Public Function getTechnicalValidationMessages() As TechnicalValidationResultType()
        ' The method returns an empty array instead of Nothing, so callers can loop over the
        ' result without a null check.
        If GeneralError Is Nothing OrElse GeneralError.technicalValidationMessages Is Nothing Then Return New TechnicalValidationResultType() {}
        Return GeneralError.technicalValidationMessages.ToArray
    End Function
End Class
