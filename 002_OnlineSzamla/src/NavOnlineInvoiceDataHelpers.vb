''' <summary>
''' Builds, sends and reads back three kinds of requests in the schemas.nav.gov.hu OSA 2.0 api
''' namespace: a taxpayer query, a transaction list query and a transaction status query. Each class
''' inherits its request type, so XmlSerializer can turn the object into request XML through GenXML.
''' The caller then passes that text to Send, which hands it to Utils.Send together with an
''' operation name. The raw reply is stored through the response or errorresponse property, and each
''' setter deserializes the reply into public result fields. The get… helpers then flatten those
''' fields into records, arrays or delimited text, so they depend on a reply having been parsed
''' first.
''' </summary>
<Serializable()>
<Xml.Serialization.XmlType(AnonymousType:=True, Namespace:="http://schemas.nav.gov.hu/OSA/2.0/api")>
<CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440")>
<ComponentModel.DesignerCategory("code")>
<DebuggerStepThrough()>
<Xml.Serialization.XmlRoot(ElementName:="QueryTaxpayerRequest", Namespace:="http://schemas.nav.gov.hu/OSA/2.0/api", IsNullable:=False)>
Public Class SzlaQueryTaxpayer
    Inherits QueryTaxpayerRequest
    Implements NavInterface
    Dim rsbyte() As Byte = Nothing
    Dim xmldata As String = Nothing
    ''' <summary>
    ''' Raw success and error bodies. They are written only through the response and errorresponse
    ''' properties, whose setters parse them; writing the backing fields directly would skip that
    ''' parsing.
    ''' </summary>
    Private _response As String
    Private _errorresponse As String
    Private _decodedExchangeToken As String

    ''' <summary>
    ''' XmlIgnore keeps these parsed results out of the request XML that GenXML produces. TaxPayer
    ''' stays Nothing until a success body is parsed. The error objects keep their last values until
    ''' a later XML error body replaces them.
    ''' </summary>
    <Xml.Serialization.XmlIgnore()> Public TaxPayer As QueryTaxpayerResponse
    <Xml.Serialization.XmlIgnore()> Public GeneralError As GeneralErrorResponse
    <Xml.Serialization.XmlIgnore()> Public GeneralException As GeneralExceptionResponse

    <Xml.Serialization.XmlIgnore()>
    Public Property response As String
        Get
            Return _response
        End Get
        Set(value As String)
            ' The value is stored before SetResponseObject runs because that method reads the
            ' response property; reversing the two lines would parse the previous body. An empty
            ' or non-XML body makes deserialization throw out of this setter.
            _response = value
            SetResponseObject()
        End Set
    End Property

    <Xml.Serialization.XmlIgnore()>
    Public Property errorresponse As String
        Get
            Return _errorresponse
        End Get
        Set(value As String)
            ' Same order as in response: store first, because SetErrorObject reads errorresponse.
            _errorresponse = value
            SetErrorObject()
        End Set
    End Property

    Public ReadOnly Property isValidTaxpayer As Boolean
        Get
            ' Returns False, not an exception, when no success response has been parsed yet.
            Return If(Not TaxPayer Is Nothing, TaxPayer.taxpayerValidity, False)
        End Get
    End Property
    Public ReadOnly Property infoDate As Date
        Get
            ' With no parsed response this yields Nothing, which becomes the default Date value.
            Return If(Not TaxPayer Is Nothing, TaxPayer.infoDate, Nothing)
        End Get
    End Property

    Public ReadOnly Property taxPayerData As taxPayerDatas
        Get
            ' Goes through getTaxPayerDatas, so reading this property throws until TaxPayer has
            ' been set.
            Return getTaxPayerDatas()
        End Get
    End Property

    Public ReadOnly Property taxPayerAddress As SimpleAddressType
        Get
            Return New SimpleAddressType
        End Get
    End Property


    Sub New()
        ' Starting as empty strings means reading response or errorresponse before Send gives ""
        ' rather than Nothing.
        _response = String.Empty
        _errorresponse = String.Empty
        _decodedExchangeToken = String.Empty
        ' CreateEmptyObject must run first: it creates the header and user instances that the
        ' Utils calls below then fill, and it sets Utils.utcDate before SetHeader runs.
        CreateEmptyObject()
        Utils.SetHeader(header)
        Utils.SetSoftware(software)
        Utils.SetUser(user, header)
    End Sub


    Private Sub CreateEmptyObject() Implements NavInterface.CreateEmptyObject
        ' Replaces any existing header and user with fresh instances. Utils.utcDate belongs to
        ' Utils, not to this object, so each new request object overwrites it with the current UTC
        ' time.
        header = New BasicHeaderType
        user = New UserHeaderType
        Utils.utcDate = DateTime.UtcNow
    End Sub

    Function GenXML() As String
        ' The serializer is built for the runtime type, so the XmlRoot name and namespace declared
        ' on this class apply, the inherited request fields are written, and XmlIgnore members are
        ' left out.
        Dim x As New Xml.Serialization.XmlSerializer(Me.GetType)

        ' The serializer takes the encoding it names in the XML declaration from the writer, so
        ' giving the writer UTF-8 makes the produced text declare utf-8.
        Using stwriter As New StringWriterWithEncoding(System.Text.Encoding.UTF8)
            x.Serialize(stwriter, Me)
            Return stwriter.ToString
        End Using

    End Function

    Sub SetTaxNumber(taxNumber As String)
        ' Sets the inherited request field that GenXML serializes. The same value is written to
        ' the taxNumber column of getTaxPayerDatasDelimited.
        Me.taxNumber = taxNumber
    End Sub

    Sub Send(xmldata As String)

        Dim sndReq As New SendRequestEventArgs
        ' Operation name handed to Utils.Send; the other two classes pass their own names here.
        sndReq.uri = "queryTaxpayer"

        sndReq.xmldata = xmldata

        ' Utils.Send fills sndReq.response or sndReq.errorresponse on the same object, and these
        ' are read back below.
        Utils.Send(sndReq)

        ' A non-empty success body wins. The error body is assigned only when the success body is
        ' empty or Nothing, and either assignment triggers parsing through the property setters.
        If Not String.IsNullOrEmpty(sndReq.response) Then
            response = sndReq.response
        Else
            errorresponse = sndReq.errorresponse
        End If

    End Sub

    Private Sub SetResponseObject()

        Dim x As New Xml.Serialization.XmlSerializer(GetType(QueryTaxpayerResponse))
        Using treader As New IO.StringReader(response)
            ' Deserialize returns Object, and the result is converted implicitly to the field
            ' type.
            TaxPayer = x.Deserialize(treader)
        End Using
    End Sub

    Private Sub SetErrorObject()
        ' Only bodies containing "<?xml", in any letter case, are parsed. Any other text leaves
        ' GeneralError and GeneralException as they were.
        If errorresponse.ToLower.Contains("<?xml") Then
            ' Each attempt uses its own reader, because a reader is consumed by the first attempt.
            ' CanDeserialize checks whether the root element matches the type, so a body with a
            ' different root is skipped rather than throwing.
            Dim x As New Xml.Serialization.XmlSerializer(GetType(GeneralErrorResponse))
            Using treader As New IO.StringReader(errorresponse)
                Using xmlreader As New Xml.XmlTextReader(treader)
                    If x.CanDeserialize(xmlreader) Then
                        GeneralError = x.Deserialize(xmlreader)
                    End If
                End Using
            End Using

            ' Second attempt, for the exception shape; a body matching the first root will not
            ' match this one.
            x = New Xml.Serialization.XmlSerializer(GetType(GeneralExceptionResponse))
            Using treader As New IO.StringReader(errorresponse)
                Using xmlreader As New Xml.XmlTextReader(treader)
                    If x.CanDeserialize(xmlreader) Then
                        GeneralException = x.Deserialize(xmlreader)
                    End If
                End Using
            End Using

        Else

        End If


    End Sub


    Public Function getTechnicalValidationMessages() As TechnicalValidationResultType()
        ' Returns an empty array instead of Nothing, so callers can loop over the result without a
        ' null check.
        If GeneralError Is Nothing OrElse GeneralError.technicalValidationMessages Is Nothing Then Return New TechnicalValidationResultType() {}
        Return GeneralError.technicalValidationMessages.ToArray
    End Function


    ''' <summary>
    ''' Flattens TaxPayer into one record. It requires TaxPayer to be set and throws otherwise; a
    ''' missing address list inside present taxpayerData also makes the For Each throw.
    ''' </summary>
    Public Function getTaxPayerDatas() As taxPayerDatas
        Dim results As New taxPayerDatas
        With results
            ' Validity is copied even when taxpayerData is absent, so an invalid taxpayer yields a
            ' record with only this flag filled.
            .taxPayerValidity = TaxPayer.taxpayerValidity

            If TaxPayer.taxpayerData IsNot Nothing Then
                Dim foundAddress As TaxpayerAddressItemType
                ' Each pass writes into the same record, so after the loop only the last address
                ' in the list remains. Name and tax number are set only inside the loop, so an
                ' empty address list leaves them unset.
                For Each foundAddress In TaxPayer.taxpayerData.taxpayerAddressList
                    Dim address As DetailedAddressType
                    With results

                        If TaxPayer.taxpayerData.taxpayerName IsNot Nothing Then
                            .taxpayerName = TaxPayer.taxpayerData.taxpayerName
                            ' Joins three parts with hyphens in this order: taxpayerId "12345678",
                            ' countyCode "02" and vatCode "2" give "12345678-02-2".
                            .taxPayerTaxNumber = TaxPayer.taxpayerData.taxNumberDetail.taxpayerId & "-" & TaxPayer.taxpayerData.taxNumberDetail.countyCode & "-" & TaxPayer.taxpayerData.taxNumberDetail.vatCode
                        End If

                        ' A Nothing entry is skipped, leaving the address values from an earlier
                        ' entry in place.
                        If Not foundAddress Is Nothing Then
                            address = foundAddress.taxpayerAddress
                            .taxpayerAddressType = foundAddress.taxpayerAddressType
                            .countryCode = address.countryCode
                            .postalCode = address.postalCode
                            .city = address.city
                            .streetName = address.streetName
                            .publicPlaceCategory = address.publicPlaceCategory
                            .number = address.number
                            .building = address.building
                            .staircase = address.staircase
                            .floor = address.floor
                            .door = address.door
                        End If
                    End With
                Next

            End If
        End With

        Return results
    End Function

    Public Function getTaxPayerDatasArray() As taxPayerDatas()
        Dim results As New List(Of taxPayerDatas)

        ' Wraps the single flattened record in a one-element array for callers that expect an
        ' array.
        results.Add(getTaxPayerDatas)

        Return results.ToArray
    End Function

    Public Function getTaxPayerDatasDelimited(Optional header As Boolean = True, Optional delimiter As String = ";") As String
        Dim myBuilder As New System.Text.StringBuilder
        Dim theData As taxPayerDatas

        ' This call sits outside the Try, so its exceptions reach the caller; only failures while
        ' building the text return "".
        theData = getTaxPayerDatas()

        Try

            If header = True Then
                ' Thirteen column names with no trailing delimiter, ended by a line break.
                myBuilder.AppendLine("taxpayerValidity" & delimiter & "taxNumber" & delimiter & "taxpayerName" & delimiter & "countryCode" & delimiter & "postalCode" & delimiter & "city" & delimiter & "streetName" & delimiter & "publicPlaceCategory" & delimiter & "number" & delimiter & "building" & delimiter & "staircase" & delimiter & "floor" & delimiter & "door")
            End If

            With theData

                ' Every value is followed by the delimiter, including the last one, and no line
                ' break follows the row. With defaults the row looks like "Valid;12345678;…;" with
                ' 13 separators.
                myBuilder.Append(IIf(.taxPayerValidity, "Valid", "Invalid") + delimiter)
                ' Uses the request's taxNumber, not the combined taxPayerTaxNumber, so the column
                ' shows the value that was queried.
                myBuilder.Append(taxNumber & delimiter)
                myBuilder.Append(.taxpayerName & delimiter)
                myBuilder.Append(.countryCode & delimiter)
                myBuilder.Append(.postalCode & delimiter)
                myBuilder.Append(.city & delimiter)
                myBuilder.Append(.streetName & delimiter)
                myBuilder.Append(.publicPlaceCategory & delimiter)
                myBuilder.Append(.number & delimiter)
                myBuilder.Append(.building & delimiter)
                myBuilder.Append(.staircase & delimiter)
                myBuilder.Append(.floor & delimiter)
                myBuilder.Append(.door & delimiter)
            End With
            Return myBuilder.ToString
        Catch ex As Exception
            ' Any exception yields an empty string rather than partial text.
            Return ""
        End Try


    End Function

    ''' <summary>
    ''' Returns every address, unlike getTaxPayerDatas, which keeps only the last one. The array is
    ''' empty when taxpayerData or its list is absent, but TaxPayer itself must be set.
    ''' </summary>
    Public Function getTaxPayerAddressArray() As DetailedAddressType()
        Dim results As New List(Of DetailedAddressType)

        If TaxPayer.taxpayerData IsNot Nothing AndAlso TaxPayer.taxpayerData.taxpayerAddressList IsNot Nothing Then
            results.AddRange(TaxPayer.taxpayerData.taxpayerAddressList.Select(Function(item) item.taxpayerAddress))
        End If

        Return results.ToArray
    End Function

    ''' <summary>
    ''' Flat record: address fields inherited from DetailedAddressType plus the taxpayer fields
    ''' copied by getTaxPayerDatas.
    ''' </summary>
    Public Class taxPayerDatas
        Inherits DetailedAddressType
        Public Property taxPayerValidity As Boolean
        Public Property taxpayerName As String
        Public Property taxpayerAddressType As TaxpayerAddressTypeType
        Public Property taxPayerTaxNumber As String

    End Class
End Class


''' <summary>
''' Transaction list query with the same build, GenXML, Send and parse cycle as the taxpayer query.
''' Its parsed reply exposes paging counters and the transaction array.
''' </summary>
<Serializable()>
<Xml.Serialization.XmlType(Namespace:="http://schemas.nav.gov.hu/OSA/2.0/api")>
<ComponentModel.DesignerCategory("code")>
<CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440")>
<Xml.Serialization.XmlRoot(ElementName:="QueryTransactionListRequest", Namespace:="http://schemas.nav.gov.hu/OSA/2.0/api", IsNullable:=False)>
<DebuggerStepThrough()>
Public Class SzlaQueryTransactionList
    Inherits QueryTransactionListRequestType
    Implements NavInterface
    Dim rsbyte() As Byte = Nothing
    Dim xmldata As String = Nothing
    Private _response As String
    Private _errorresponse As String

    ''' <summary>
    ''' Set when a success body is parsed; the paging and transaction properties below all read
    ''' through it.
    ''' </summary>
    <Xml.Serialization.XmlIgnore()> Public queryResults As QueryTransactionListResponse
    <Xml.Serialization.XmlIgnore()> Public TransactionListResult As TransactionListResultType
    <Xml.Serialization.XmlIgnore()> Public GeneralError As GeneralErrorResponse
    <Xml.Serialization.XmlIgnore()> Public GeneralException As GeneralExceptionResponse

    <Xml.Serialization.XmlIgnore()>
    Public Property response As String
        Get
            Return _response
        End Get
        Set(value As String)
            _response = value
            SetResponseObject()
        End Set
    End Property

    <Xml.Serialization.XmlIgnore()>
    Public Property errorresponse As String
        Get
            Return _errorresponse
        End Get
        Set(value As String)
            _errorresponse = value
            SetErrorObject()
        End Set
    End Property

    ''' <summary>
    ''' These properties throw until a success body has been parsed, because queryResults is Nothing
    ''' before that.
    ''' </summary>
    Public ReadOnly Property currentPage As Integer
        Get
            Return queryResults.transactionListResult.currentPage
        End Get
    End Property
    Public ReadOnly Property availablePage As Integer
        Get
            Return queryResults.transactionListResult.availablePage
        End Get
    End Property
    Public ReadOnly Property transaction As TransactionType()
        Get
            Return queryResults.transactionListResult.transaction
        End Get
    End Property

    Sub New()
        _response = String.Empty
        _errorresponse = String.Empty
        CreateEmptyObject()
        Utils.SetHeader(header)
        Utils.SetSoftware(software)
        Utils.SetUser(user, header)
    End Sub

    Private Sub CreateEmptyObject() Implements NavInterface.CreateEmptyObject
        header = New BasicHeaderType
        user = New UserHeaderType
        Utils.utcDate = DateTime.UtcNow
    End Sub

    Public Sub SetTransactionID(transactionid As String)

    End Sub
    Function GenXML() As String
        ' The serializer uses the fixed class type; this behaves the same as Me.GetType unless the
        ' class is subclassed.
        Dim x As New Xml.Serialization.XmlSerializer(GetType(SzlaQueryTransactionList))

        Using stwriter As New StringWriterWithEncoding(System.Text.Encoding.UTF8)
            x.Serialize(stwriter, Me)
            Return stwriter.ToString
        End Using

    End Function

    Sub Send(xmldata As String)

        Dim sndReq As New SendRequestEventArgs
        ' Operation name handed to Utils.Send for this query.
        sndReq.uri = "queryTransactionList"

        sndReq.xmldata = xmldata

        Utils.Send(sndReq)

        ' Same choice as in the taxpayer query: a non-empty success body is parsed, otherwise the
        ' error body is.
        If Not String.IsNullOrEmpty(sndReq.response) Then
            response = sndReq.response
        Else
            errorresponse = sndReq.errorresponse
        End If

    End Sub

    Private Sub SetResponseObject()

        Dim x As New Xml.Serialization.XmlSerializer(GetType(QueryTransactionListResponse))
        Using treader As New IO.StringReader(response)
            queryResults = x.Deserialize(treader)
        End Using
    End Sub

    Private Sub SetErrorObject()
        ' Same two-attempt parse as in the taxpayer query; a non-XML error body changes nothing.
        If errorresponse.ToLower.Contains("<?xml") Then
            Dim x As New Xml.Serialization.XmlSerializer(GetType(GeneralErrorResponse))
            Using treader As New IO.StringReader(errorresponse)
                Using xmlreader As New Xml.XmlTextReader(treader)
                    If x.CanDeserialize(xmlreader) Then
                        GeneralError = x.Deserialize(xmlreader)
                    End If
                End Using
            End Using

            x = New Xml.Serialization.XmlSerializer(GetType(GeneralExceptionResponse))
            Using treader As New IO.StringReader(errorresponse)
                Using xmlreader As New Xml.XmlTextReader(treader)
                    If x.CanDeserialize(xmlreader) Then
                        GeneralException = x.Deserialize(xmlreader)
                    End If
                End Using
            End Using

        Else

        End If


    End Sub


    Public Function getTechnicalValidationMessages() As TechnicalValidationResultType()
        ' Returns an empty array when no XML error body matched GeneralErrorResponse.
        If GeneralError Is Nothing OrElse GeneralError.technicalValidationMessages Is Nothing Then Return New TechnicalValidationResultType() {}
        Return GeneralError.technicalValidationMessages.ToArray
    End Function

    Public Function GetTransactionXml() As String
        ' Cuts the raw body from the first opening tag to the first closing tag, both tags
        ' included, for callers that want the XML fragment rather than objects.
        Dim tmp = response.Substring(response.IndexOf("<transactionListResult>"))
        ' 24 is the length of "</transactionListResult>", so the closing tag is kept. If the
        ' opening tag is missing, the Substring call above gets -1 and throws.
        tmp = Left(tmp, tmp.IndexOf("</transactionListResult>") + 24)
        Return tmp
    End Function

    Public Function getTransactionArray() As TransactionType()
        ' ToArray returns a new array, so changes to it do not touch queryResults. It throws when
        ' no transactions were parsed.
        Return transaction.ToArray
    End Function

    Public Function getTransactionDelimited(Optional header As Boolean = True, Optional delimiter As String = ";") As String
        Dim myBuilder As New System.Text.StringBuilder
        Dim curData As TransactionType = Nothing

        Try

            If header = True Then
                ' Seven column names; originalRequestVersion appears twice because each row writes
                ' the version's numeric value and then its enum name.
                myBuilder.Append("insDate" & delimiter & "insCusUser" & delimiter & "source" & delimiter & "transactionId" & delimiter & "originalRequestVersion" & delimiter)
                myBuilder.AppendLine("originalRequestVersion" & delimiter & "itemCount")
            End If

            ' Writes one line per transaction, each ended by AppendLine. A Nothing transaction
            ' array throws and lands in the Catch, which returns "".
            For Each curData In transaction
                With curData
                    ' The "s" format gives yyyy-MM-ddTHH:mm:ss of the time turned to UTC, so
                    ' ".000Z" holds; milliseconds are always zero.
                    myBuilder.Append(.insDate.ToUniversalTime.ToString("s") & ".000Z" & delimiter)
                    myBuilder.Append(.insCusUser & delimiter)
                    ' Enum.GetName gives the member name of the source value. A value with no
                    ' matching member gives Nothing, which & turns into empty text.
                    myBuilder.Append([Enum].GetName(GetType(SourceType), .source) & delimiter)
                    myBuilder.Append(.transactionId & delimiter)
                    ' Concatenation writes the enum's underlying number here; the next line writes
                    ' its name.
                    myBuilder.Append(.originalRequestVersion & delimiter)
                    myBuilder.Append([Enum].GetName(GetType(OriginalRequestVersionType), .originalRequestVersion) & delimiter)
                    myBuilder.AppendLine(CStr(.itemCount))
                End With
            Next
            Return myBuilder.ToString
        Catch ex As Exception
            Return ""
        End Try


    End Function

    ''' <summary>
    ''' Holds one flattened status message. messageType is given through the constructor, and
    ''' invoiceNumber defaults to "".
    ''' </summary>
    Public Class StatusResultType
        Private messageTypeField As String
        Public Property invoiceNumber As String = String.Empty
        Public Property index As Integer
        Public Property invoiceStatus As InvoiceStatusType
        Public Property messageType As String
            Get
                Return Me.messageTypeField
            End Get
            Set(ByVal value As String)
                Me.messageTypeField = value
            End Set
        End Property
        Public Property validationResult As String
        Public Property validationResultCode As BusinessResultCodeType
        Public Property validationErrorCode As String
        Public Property message As String

        Public Sub New(messageType As String)
            messageTypeField = messageType
        End Sub
    End Class

End Class


''' <summary>
''' Transaction status query for one transaction ID. After parsing, the reply's per-invoice
''' processing results are expanded into StatusResultType rows, one row per validation message.
''' </summary>
<Serializable()>
<CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440")>
<Xml.Serialization.XmlRoot(ElementName:="QueryTransactionStatusRequest", Namespace:="http://schemas.nav.gov.hu/OSA/2.0/api", IsNullable:=False)>
<Xml.Serialization.XmlType(Namespace:="http://schemas.nav.gov.hu/OSA/2.0/api")>
<ComponentModel.DesignerCategory("code")>
<DebuggerStepThrough()>
Public Class SzlaQueryTransactionStatus
    Inherits QueryTransactionStatusRequestType
    Implements NavInterface
    Dim rsbyte() As Byte = Nothing
    Dim xmldata As String = Nothing
    Private _response As String
    Private _errorresponse As String

    ''' <summary>
    ''' Holds the parsed status reply; getProcessingResult reads processingResults from it.
    ''' </summary>
    <Xml.Serialization.XmlIgnore()> Public InvoiceStatus As QueryTransactionStatusResponseType
    <Xml.Serialization.XmlIgnore()> Public GeneralError As GeneralErrorResponse
    <Xml.Serialization.XmlIgnore()> Public GeneralException As GeneralExceptionResponse

    <Xml.Serialization.XmlIgnore()>
    Public Property response As String
        Get
            Return _response
        End Get
        Set(value As String)
            _response = value
            SetResponseObject()
        End Set
    End Property

    <Xml.Serialization.XmlIgnore()>
    Public Property errorresponse As String
        Get
            Return _errorresponse
        End Get
        Set(value As String)
            _errorresponse = value
            SetErrorObject()
        End Set
    End Property

    Sub New()
        _response = String.Empty
        _errorresponse = String.Empty
        CreateEmptyObject()
        Utils.SetHeader(header)
        Utils.SetSoftware(software)
        Utils.SetUser(user, header)
    End Sub


    Private Sub CreateEmptyObject() Implements NavInterface.CreateEmptyObject
        header = New BasicHeaderType
        user = New UserHeaderType
        Utils.utcDate = DateTime.UtcNow
    End Sub


    Public Sub SetTransactionID(transactionid As String)
        ' Sets the inherited request field that names the transaction whose status GenXML will ask
        ' for.
        Me.transactionId = transactionid
    End Sub

    Function GenXML() As String
        Dim x As New Xml.Serialization.XmlSerializer(GetType(SzlaQueryTransactionStatus))

        Using stwriter As New StringWriterWithEncoding(System.Text.Encoding.UTF8)
            x.Serialize(stwriter, Me)
            Return stwriter.ToString
        End Using

    End Function

    Sub Send(xmldata As String)

        Dim sndReq As New SendRequestEventArgs
        ' Operation name handed to Utils.Send for this query.
        sndReq.uri = "queryTransactionStatus"

        sndReq.xmldata = xmldata

        Utils.Send(sndReq)

        If Not String.IsNullOrEmpty(sndReq.response) Then
            response = sndReq.response
        Else
            errorresponse = sndReq.errorresponse
        End If

    End Sub

    Private Sub SetResponseObject()

        Dim x As New Xml.Serialization.XmlSerializer(GetType(QueryTransactionStatusResponse))
        Using treader As New IO.StringReader(response)
            ' The body is read as QueryTransactionStatusResponse and stored in a field declared as
            ' QueryTransactionStatusResponseType, relying on implicit conversion.
            InvoiceStatus = x.Deserialize(treader)
        End Using
        ' The returned list is discarded, so any exception raised while walking the processing
        ' results comes out of the response setter.
        getProcessingResult()

    End Sub

    Private Sub SetErrorObject()
        ' Same two-attempt parse as the other classes; bodies without "<?xml" leave the error
        ' objects unchanged.
        If errorresponse.ToLower.Contains("<?xml") Then
            Dim x As New Xml.Serialization.XmlSerializer(GetType(GeneralErrorResponse))
            Using treader As New IO.StringReader(errorresponse)
                Using xmlreader As New Xml.XmlTextReader(treader)
                    If x.CanDeserialize(xmlreader) Then
                        GeneralError = x.Deserialize(xmlreader)
                    End If
                End Using
            End Using

            x = New Xml.Serialization.XmlSerializer(GetType(GeneralExceptionResponse))
            Using treader As New IO.StringReader(errorresponse)
                Using xmlreader As New Xml.XmlTextReader(treader)
                    If x.CanDeserialize(xmlreader) Then
                        GeneralException = x.Deserialize(xmlreader)
                    End If
                End Using
            End Using

        Else

        End If


    End Sub


    Public Function getTechnicalValidationMessages() As TechnicalValidationResultType()
        ' Returns an empty array when no XML error body matched GeneralErrorResponse.
        If GeneralError Is Nothing OrElse GeneralError.technicalValidationMessages Is Nothing Then Return New TechnicalValidationResultType() {}
        Return GeneralError.technicalValidationMessages.ToArray
    End Function

    Public Function GetProcessingresultsXml() As String
        ' Same slicing as GetTransactionXml: 20 is the length of "</processingResults>", so the
        ' closing tag is kept. A missing opening tag makes Substring get -1 and throw.
        Dim tmp = response.Substring(response.IndexOf("<processingResults>"))
        tmp = Left(tmp, tmp.IndexOf("</processingResults>") + 20)
        Return tmp
    End Function

    Public Function getProcessingResult() As List(Of StatusResultType)
        ' With no processing results this returns Nothing, not an empty list;
        ' getProcessingResultArray gives an empty array then.
        If InvoiceStatus.processingResults Is Nothing Then Return Nothing
        Dim results As New List(Of StatusResultType)

        ' Each processing result yields one row per business message, else one row per technical
        ' message, else a single placeholder row.
        For Each item As ProcessingResultType In InvoiceStatus.processingResults.processingResult
            Dim tmpResult As StatusResultType
            Dim invoiceNumber As String
            Dim xmlbyte As Byte()
            Dim xmlRequest As String
            ' The original request is decoded as UTF-8 text only to pull out the invoice number;
            ' with no bytes the number stays "".
            xmlbyte = item.originalRequest
            If xmlbyte IsNot Nothing Then
                xmlRequest = Text.Encoding.UTF8.GetString(xmlbyte)

                If xmlRequest.Contains("<invoiceNumber>") Then
                    ' 15 is the length of "<invoiceNumber>", so
                    ' "<invoiceNumber>ABC-1</invoiceNumber>" gives "ABC-1". Only the first
                    ' occurrence is used.
                    invoiceNumber = xmlRequest.Substring(xmlRequest.IndexOf("<invoiceNumber>") + 15)
                    invoiceNumber = Left(invoiceNumber, invoiceNumber.IndexOf("</invoiceNumber>"))
                Else
                    ' With no invoiceNumber tag, the whole decoded request text is stored as the
                    ' invoice number.
                    invoiceNumber = xmlRequest
                End If
            Else
                invoiceNumber = ""
            End If

            ' Business messages take precedence: when they are present, any technical messages on
            ' the same item are not reported.
            If item.businessValidationMessages IsNot Nothing Then
                For Each curItem As BusinessValidationResultType In item.businessValidationMessages
                    tmpResult = New StatusResultType("BUSINESS")
                    tmpResult.index = item.index
                    tmpResult.invoiceStatus = item.invoiceStatus
                    tmpResult.validationResultCode = curItem.validationResultCode
                    tmpResult.validationResult = [Enum].GetName(GetType(BusinessResultCodeType), curItem.validationResultCode)
                    tmpResult.validationErrorCode = curItem.validationErrorCode
                    tmpResult.message = curItem.message
                    tmpResult.invoiceNumber = invoiceNumber
                    results.Add(tmpResult)
                Next

            ElseIf item.technicalValidationMessages IsNot Nothing Then
                For Each curItem As TechnicalValidationResultType In item.technicalValidationMessages
                    tmpResult = New StatusResultType("TECHNICAL")
                    tmpResult.index = item.index
                    tmpResult.invoiceStatus = item.invoiceStatus
                    ' The technical code is mapped onto BusinessResultCodeType by subtracting one,
                    ' so a technical value of 2 becomes business value 1, and the name comes from
                    ' that shifted value.
                    tmpResult.validationResultCode = curItem.validationResultCode - 1
                    tmpResult.validationResult = [Enum].GetName(GetType(BusinessResultCodeType), curItem.validationResultCode - 1)
                    tmpResult.validationErrorCode = curItem.validationErrorCode
                    tmpResult.message = curItem.message
                    tmpResult.invoiceNumber = invoiceNumber
                    results.Add(tmpResult)
                Next
            Else
                ' Placeholder row with code ERROR and Nothing for messageType and the texts, so an
                ' item without messages still appears once with its index and status.
                tmpResult = New StatusResultType(Nothing)
                tmpResult.index = item.index
                tmpResult.invoiceStatus = item.invoiceStatus
                tmpResult.validationResultCode = BusinessResultCodeType.ERROR
                tmpResult.validationResult = Nothing
                tmpResult.validationErrorCode = Nothing
                tmpResult.message = Nothing
                tmpResult.invoiceNumber = invoiceNumber
                results.Add(tmpResult)
            End If

        Next

        Return results
    End Function

    Public Function getProcessingResultArray() As StatusResultType()
        ' If() replaces a Nothing list with an empty one, so this method never returns Nothing.
        Return If(getProcessingResult(), New List(Of StatusResultType)).ToArray
    End Function

    ''' <summary>
    ''' Has the same name and shape as the nested class in SzlaQueryTransactionList, but the two are
    ''' distinct types, so a value of one cannot be assigned to the other.
    ''' </summary>
    Public Class StatusResultType
        Private messageTypeField As String
        Public Property invoiceNumber As String = String.Empty
        Public Property index As Integer
        Public Property invoiceStatus As InvoiceStatusType
        Public Property messageType As String
            Get
                Return Me.messageTypeField
            End Get
            Set(ByVal value As String)
                Me.messageTypeField = value
            End Set
        End Property
        Public Property validationResult As String
        Public Property validationResultCode As BusinessResultCodeType
        Public Property validationErrorCode As String
        Public Property message As String

        Public Sub New(messageType As String)
            messageTypeField = messageType
        End Sub
    End Class

End Class
