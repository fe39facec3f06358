' Builds an invoice digest query, sends it and turns the answer into objects. Parameters are first
' gathered as rows of path, value and operator in a table. SetParams then maps each row into the
' inherited invoiceQueryParams tree, either through Utils.SetPropertyEx or by direct assignment.
' GenXML serializes the object as a QueryInvoiceDigestRequest element, and Send passes that text
' to Utils.Send. The answer goes into response or errorresponse, whose setters deserialize it into
' queryResults and DigestResult or into GeneralError. The calls run in this order: construction,
' adding parameters, SetParams, GenXML, Send, then reading pages, digests or validation messages.
Imports System.Text
Imports System.IO
Imports System.Xml
Imports System.Reflection
Imports System.ComponentModel


''' <summary>
''' Serialized under the base request's root element name and namespace, so GenXML names the root
''' after QueryInvoiceDigestRequest rather than this class; members marked XmlIgnore stay out of the
''' request.
''' </summary>
<Serializable(),
 Xml.Serialization.XmlType(Namespace:="http://schemas.nav.gov.hu/OSA/2.0/api"),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"),
 Xml.Serialization.XmlRoot(ElementName:="QueryInvoiceDigestRequest", Namespace:="http://schemas.nav.gov.hu/OSA/2.0/api", IsNullable:=False),
 DesignerCategory("code"),
 DebuggerStepThrough()>
Public Class SzlaQueryInvoiceDigestrequest
    Inherits QueryInvoiceDigestRequest
    Implements NavInterface

    ''' <summary>
    ''' Extends AuditDataType with two flags, each set to False by the constructor.
    ''' </summary>
    Public Class result
        Inherits AuditDataType
        Public Property modifyWithoutMaster() As Boolean
        Public Property compressedContentIndicator() As Boolean
        Sub New()

            modifyWithoutMaster = False
            compressedContentIndicator = False
        End Sub
    End Class
    Private rsbyte As Byte() = Nothing
    Private xmldata As String = Nothing

    ''' <summary>
    ''' Both start empty rather than Nothing and are replaced only through their properties, whose
    ''' setters parse the text at once.
    ''' </summary>
    Private _response As String = String.Empty
    Private _errorresponse As String = String.Empty

    ''' <summary>
    ''' Setting this deserializes the text straight away through SetResponseObject, so text that is
    ''' not a QueryInvoiceDigestResponse document makes the assignment itself raise an exception
    ''' from XmlSerializer.
    ''' </summary>
    <Xml.Serialization.XmlIgnore()> Public Property response As String
        Get
            Return _response
        End Get
        Set(value As String)
            _response = value
            SetResponseObject()
        End Set
    End Property


    ''' <summary>
    ''' Setting this calls SetErrorObject, which parses the text only when it holds an XML
    ''' declaration; plain text is kept here but leaves GeneralError unchanged.
    ''' </summary>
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
    ''' Reads straight through GeneralError, so it needs a parsed error response;
    ''' getTechnicalValidationMessages gives an empty array instead when there is none.
    ''' </summary>
    Public ReadOnly Property ValidationMessages As TechnicalValidationResultType()
        Get
            Return GeneralError.technicalValidationMessages
        End Get
    End Property

    ''' <summary>
    ''' This and the next two properties read the parsed response's invoiceDigestResult, so they
    ''' work only after Send has stored a response that contained one.
    ''' </summary>
    Public ReadOnly Property currentPage As Integer
        Get
            Return queryResults.invoiceDigestResult.currentPage
        End Get
    End Property

    Public ReadOnly Property availablePage As Integer
        Get
            Return queryResults.invoiceDigestResult.availablePage
        End Get
    End Property

    Public ReadOnly Property invoceDigest As InvoiceDigestType()
        Get
            Return queryResults.invoiceDigestResult.invoiceDigest
        End Get
    End Property

    ''' <summary>
    ''' The empty header and user objects must exist before the Utils calls fill them, and SetUser
    ''' receives the header that was filled just before it.
    ''' </summary>
    Public Sub New()
        CreateEmptyObject()
        Utils.SetHeader(header)
        Utils.SetSoftware(software)
        Utils.SetUser(user, header)
    End Sub

    <Xml.Serialization.XmlIgnore()> Public InvoiceDigest As InvoiceDigestResultType
    <Xml.Serialization.XmlIgnore()> Public queryResults As QueryInvoiceDigestResponse
    <Xml.Serialization.XmlIgnore()> Public DigestResult As InvoiceDigestResultType
    <Xml.Serialization.XmlIgnore()> Public digestList As InvoiceDigestType()
    <Xml.Serialization.XmlIgnore()> Public GeneralError As GeneralErrorResponse
    ''' <summary>
    ''' Pending parameter rows with the columns param, value and operator, filled by AddParam or
    ''' AddParamFromFile and turned into the query only by SetParams. The rows stay after SetParams,
    ''' so a second call applies them again.
    ''' </summary>
    Private Paramstable As DataTable

    Private Property invoiceNumberQuery As InvoiceNumberQueryType

    Public ReadOnly Property invoiceXML As String
        Get

            Dim queryres As String = Nothing
            If DigestResult IsNot Nothing Then

            Else
                queryres = String.Empty
            End If
            Return queryres

        End Get

    End Property

    ''' <summary>
    ''' Also stamps Utils.utcDate with the current UTC time and resets the parameter table and query
    ''' tree through SetQuery.
    ''' </summary>
    Private Sub CreateEmptyObject() Implements NavInterface.CreateEmptyObject
        header = New BasicHeaderType
        user = New UserHeaderType
        Utils.utcDate = DateTime.UtcNow
        SetQuery()
    End Sub

    ''' <summary>
    ''' Discards every earlier parameter row and query setting. Only mandatoryQueryParams is created
    ''' up front; the additional, transaction and relational groups appear when SetParams first
    ''' meets a row for them.
    ''' </summary>
    Public Sub SetQuery()
        Paramstable = New DataTable
        Paramstable.Columns.Add("param", GetType(String))
        Paramstable.Columns.Add("value", GetType(String))
        Paramstable.Columns.Add("operator", GetType(String))

        Me.invoiceQueryParams = New InvoiceQueryParamsType
        Me.invoiceQueryParams.mandatoryQueryParams = New MandatoryQueryParamsType

    End Sub
    ''' <summary>
    ''' The param text is a slash-separated path below invoiceQueryParams, such as
    ''' mandatoryQueryParams/invoiceIssueDate/dateFrom; the operator is read only for relational
    ''' rows.
    ''' </summary>
    Public Sub AddParam(param As String, value As String, Optional [operator] As String = Nothing)
        Paramstable.Rows.Add(param, value, [operator])
    End Sub

    ''' <summary>
    ''' Replaces the table with the one Utils.Csv2Table builds from the file split on semicolons.
    ''' SetParams looks up the columns by the names param, value and operator, so that table must
    ''' carry them.
    ''' </summary>
    Public Sub AddParamFromFile(paramfile As String)
        ClearParams()
        Paramstable = Utils.Csv2Table(paramfile, ";")

    End Sub

    Public Sub ClearParams()
        Paramstable.Rows.Clear()
    End Sub

    ''' <summary>
    ''' Walks the rows four times, once per group, so the order of groups in the table doesn't
    ''' matter, though the order of relational rows does. Group matching is a case-insensitive
    ''' substring test on the whole path. Paths get the invoiceQueryParams prefix and slashes become
    ''' dots, e.g. additionalQueryParams/invoiceCategory becomes
    ''' invoiceQueryParams.additionalQueryParams.invoiceCategory, which Utils.SetPropertyEx resolves
    ''' on this object.
    ''' </summary>
    Public Sub SetParams()
        For Each row As DataRow In Paramstable.Rows
            If row.Item("param").ToString.ToLower.Contains("additional") Then
                If Me.invoiceQueryParams.additionalQueryParams Is Nothing Then Me.invoiceQueryParams.additionalQueryParams = New AdditionalQueryParamsType
                Dim paramstring As String = "invoiceQueryParams." & row.Item("param").ToString.Trim.Replace("/", ".")
                ' A value of the form "EnumType.Member" is converted, other text with a dot is
                ' kept. The converted text is written back into the row, so a second SetParams
                ' call sees it without the dot.
                If row.Item("value").ToString.Contains(".") Then
                    row.Item("value") = ParseEnumValue(row.Item("value").ToString)
                End If
                Utils.SetPropertyEx(Me, paramstring, row.Item("value"), True)
            End If
        Next

        For Each row As DataRow In Paramstable.Rows
            If row.Item("param").ToString.ToLower.Contains("transaction") Then
                If Me.invoiceQueryParams.transactionQueryParams Is Nothing Then Me.invoiceQueryParams.transactionQueryParams = New TransactionQueryParamsType
                Dim paramstring As String = "invoiceQueryParams." & row.Item("param").ToString.Trim.Replace("/", ".")
                If row.Item("value").ToString.Contains(".") Then
                    row.Item("value") = ParseEnumValue(row.Item("value").ToString)
                End If
                Utils.SetPropertyEx(Me, paramstring, row.Item("value"), True)
            End If
        Next

        For Each row As DataRow In Paramstable.Rows
            ' The mandatory group holds one choice in its single Item: a date interval, a
            ' date-time interval or an original invoice number. The first row that creates Item
            ' fixes its type. A later row of another kind either meets a DirectCast to the wrong
            ' type, which throws InvalidCastException, or, for originalinvoicenumber, overwrites
            ' Item.
            If row.Item("param").ToString.ToLower.Contains("mandatory") Then
                If row.Item("param").ToString.ToLower.Contains("invoiceissuedate") Then
                    If Me.invoiceQueryParams.mandatoryQueryParams.Item Is Nothing Then Me.invoiceQueryParams.mandatoryQueryParams.Item = New DateIntervalParamType
                    Dim paramname As String = row.Item("param").ToString.Trim.Replace("/", ".")
                    ' Only the last path segment picks the field:
                    ' mandatoryQueryParams/invoiceIssueDate/dateFrom gives datefrom, and any other
                    ' segment sets dateTo.
                    paramname = paramname.Substring(paramname.LastIndexOf(".") + 1).ToLower
                    If paramname = "datefrom" Then
                        ' CDate parses the cell text using the current culture.
                        DirectCast(Me.invoiceQueryParams.mandatoryQueryParams.Item, DateIntervalParamType).dateFrom = CDate(row.Item("value"))
                    Else
                        DirectCast(Me.invoiceQueryParams.mandatoryQueryParams.Item, DateIntervalParamType).dateTo = CDate(row.Item("value"))
                    End If


                End If

                If row.Item("param").ToString.ToLower.Contains("insdate") Then
                    If Me.invoiceQueryParams.mandatoryQueryParams.Item Is Nothing Then Me.invoiceQueryParams.mandatoryQueryParams.Item = New DateTimeIntervalParamType
                    Dim paramname As String = row.Item("param").ToString.Trim.Replace("/", ".")
                    paramname = paramname.Substring(paramname.LastIndexOf(".") + 1).ToLower
                    If paramname = "datetimefrom" Then
                        ' Date-time bounds are stored as the text given, without parsing.
                        DirectCast(Me.invoiceQueryParams.mandatoryQueryParams.Item, DateTimeIntervalParamType).dateTimeFrom = CStr(row.Item("value"))
                    Else
                        DirectCast(Me.invoiceQueryParams.mandatoryQueryParams.Item, DateTimeIntervalParamType).dateTimeTo = CStr(row.Item("value"))
                    End If

                End If


                If row.Item("param").ToString.ToLower.Contains("originalinvoicenumber") Then
                    ' The raw cell object is stored, not a converted string.
                    Me.invoiceQueryParams.mandatoryQueryParams.Item = row.Item("value")
                End If

            End If
        Next

        ' These lists collect consecutive rows aimed at the same relational property, because each
        ' property takes an array of conditions; prevpath holds the property named by the previous
        ' relational row.
        Dim reldate As New List(Of RelationQueryDateType)
        Dim relqty As New List(Of RelationQueryMonetaryType)
        Dim prevpath As String = String.Empty

        For Each row As DataRow In Paramstable.Rows
            If row.Item("param").ToString.ToLower.Contains("relational") Then
                If Me.invoiceQueryParams.relationalQueryParams Is Nothing Then Me.invoiceQueryParams.relationalQueryParams = New RelationalQueryParamsType
                Dim paramname As String = "invoiceQueryParams." & row.Item("param").ToString.Trim.Replace("/", ".")
                Dim ObjectPath As String = "invoiceQueryParams.relationalQueryParams"
                ' Cuts off the prefix and its dot: for relationalQueryParams/invoiceDelivery that
                ' is 40 prefix characters plus the dot, leaving invoiceDelivery as the property
                ' name looked up next. GetProperty matches case-sensitively and returns Nothing
                ' for an unknown name.
                Dim ParamCategory As String = paramname.Substring(Len(ObjectPath) + 1)

                Dim parampropertyinfo As System.Reflection.PropertyInfo = invoiceQueryParams.relationalQueryParams.GetType().GetProperty(ParamCategory)
                ' Date-array properties get date conditions; any other property is filled with
                ' monetary conditions whose values are parsed by CDec.
                If parampropertyinfo.PropertyType.Name = "RelationQueryDateType[]" Then

                    ' A change of property empties the list before adding. Two rows for
                    ' invoiceDelivery therefore give an array of two, but rows for one property
                    ' split by a row for another leave only the entries after the split. The whole
                    ' array is assigned again after each row.
                    If Not (String.IsNullOrEmpty(prevpath) OrElse ParamCategory = prevpath) Then reldate.Clear()
                    ' The operator cell must hold a QueryOperatorType member name; Enum.Parse
                    ' matches it case-sensitively and throws on an unknown name.
                    reldate.Add(New RelationQueryDateType With {
                                .queryOperator = CType(System.Enum.Parse(GetType(OnlineSzamla.QueryOperatorType), CStr(row.Item("operator"))), OnlineSzamla.QueryOperatorType),
                                .queryValue = CDate(row.Item("value"))
                    })
                    Utils.SetPropertyEx(Me, paramname, reldate.ToArray, True)
                Else
                    If Not (String.IsNullOrEmpty(prevpath) OrElse ParamCategory = prevpath) Then relqty.Clear()
                    relqty.Add(New RelationQueryMonetaryType With {
                        .queryOperator = CType(System.Enum.Parse(GetType(OnlineSzamla.QueryOperatorType), CStr(row.Item("operator"))), OnlineSzamla.QueryOperatorType),
                        .queryValue = CDec(row.Item("value"))
                    })
                    Utils.SetPropertyEx(Me, paramname, relqty.ToArray, True)
                End If
                prevpath = ParamCategory
            End If
        Next

    End Sub

    ''' <summary>
    ''' The text is split at the first dot. When the part before it names no enum in the
    ''' OnlineSzamla namespace of this assembly, the text is returned unchanged.
    ''' </summary>
    Private Function ParseEnumValue(enumText As String) As String
        ' For the value 1234.56 the part before the dot is 1234; no enum has that name, so the
        ' value stays as typed.
        Dim EnumCategory As String = Left(enumText, enumText.IndexOf("."))
        Dim EnumValue As String = enumText.Substring(enumText.IndexOf(".") + 1)
        Dim enumType As Type = Assembly.GetExecutingAssembly().GetType("OnlineSzamla." & EnumCategory)
        If enumType Is Nothing OrElse Not enumType.IsEnum Then Return enumText
        ' An enum that exists with a member name it lacks makes Enum.Parse throw
        ' ArgumentException.
        Return CStr(System.Enum.Parse(enumType, EnumValue))
    End Function


    ''' <summary>
    ''' Replaces whatever mandatory choice was set with an empty date interval, whose bounds
    ''' SetParams or the caller then fills in.
    ''' </summary>
    Public Sub SetIssueDate()
        Me.invoiceQueryParams.mandatoryQueryParams.Item = New DateIntervalParamType
    End Sub

    Public Function GenXML() As String

        ' XmlIgnore members and private fields such as the parameter table are left out, so
        ' SetParams must have run for the rows to reach the XML.
        Dim ser As New Xml.Serialization.XmlSerializer(GetType(SzlaQueryInvoiceDigestrequest))
        ' The serializer writes the writer's encoding into the XML declaration, which is why the
        ' writer is built with UTF8.
        Using sw As StringWriter = New StringWriterWithEncoding(Encoding.UTF8)
            ser.Serialize(sw, Me)

            Return sw.ToString()
        End Using
    End Function

    ''' <summary>
    ''' The parameter, not the field of the same name, is sent. Utils.Send fills the response or
    ''' error text on the request object; a non-empty response is used, otherwise the error text
    ''' goes through errorresponse.
    ''' </summary>
    Public Sub Send(xmldata As String)

        Dim req As New SendRequestEventArgs()
        req.uri = "queryInvoiceDigest"
        req.xmldata = xmldata
        Utils.Send(req)
        If Not String.IsNullOrEmpty(req.response) Then
            response = req.response
        Else
            errorresponse = req.errorresponse
        End If
    End Sub

    Private Sub SetResponseObject()
        Dim ser As New Xml.Serialization.XmlSerializer(GetType(QueryInvoiceDigestResponse))

        Using sr As IO.TextReader = New StringReader(response)
            queryResults = DirectCast(ser.Deserialize(sr), QueryInvoiceDigestResponse)
            ' queryResults is always replaced, but DigestResult and digestList change only when
            ' the answer carries a digest result; otherwise they keep those of an earlier
            ' response.
            If queryResults.invoiceDigestResult IsNot Nothing Then
                DigestResult = queryResults.invoiceDigestResult
                digestList = DigestResult.invoiceDigest
            End If
        End Using
    End Sub

    Private Sub SetErrorObject()
        ' Only text containing an XML declaration, in any letter case, is parsed; otherwise
        ' GeneralError keeps its earlier value.
        If errorresponse.ToLower.Contains("<?xml") Then
            Dim ser As New Xml.Serialization.XmlSerializer(GetType(GeneralErrorResponse))

            Using sr As IO.TextReader = New StringReader(errorresponse)
                GeneralError = DirectCast(ser.Deserialize(sr), GeneralErrorResponse)
            End Using
        End If

    End Sub

    Public Function getTechnicalValidationMessages() As TechnicalValidationResultType()
        ' ToArray returns a new array, so changes to the result don't reach GeneralError.
        If GeneralError Is Nothing OrElse GeneralError.technicalValidationMessages Is Nothing Then Return New TechnicalValidationResultType() {}
        Return GeneralError.technicalValidationMessages.ToArray
    End Function

    Public Function getDigestListArray() As InvoiceDigestType()
        ' Returns the same array as digestList after a response with results; DigestResult is
        ' Nothing before one.
        Return DigestResult.invoiceDigest
    End Function

    ''' <summary>
    ''' Writes one header line of 21 column names, then one line per digest with the same 21 fields
    ''' in the same order, so a new column means changing both. Enum fields are written by name,
    ''' dates by ToShortDateString in the current culture and numbers by ToString. Any exception,
    ''' such as a missing digest list, yields the text Hiba instead of partial output.
    ''' </summary>
    Public Function getDigestListDelimited(Optional header As Boolean = True, Optional delimiter As String = ";") As String
        Try
            Dim strBuilder As New StringBuilder
            If header Then
                strBuilder.Append("invoiceNumber" & delimiter & "invoiceOperation" & delimiter & "invoiceCategory" & delimiter & "invoiceIssueDate" & delimiter & "supplierTaxNumber" & delimiter)
                strBuilder.Append("supplierName" & delimiter & "customerTaxNumber" & delimiter & "customerName" & delimiter)
                strBuilder.Append("paymentMethod" & delimiter & "paymentDate" & delimiter & "invoiceAppearance" & delimiter & "source" & delimiter & "invoiceDeliveryDate" & delimiter & "currency" & delimiter)
                strBuilder.AppendLine("invoiceNetAmount" & delimiter & "invoiceNetAmountHUF" & delimiter & "invoiceVatAmount" & delimiter & "invoiceVatAmountHUF" & delimiter & "transactionId" & delimiter & "index" & delimiter & "insDate")
            End If
            For Each invitem As InvoiceDigestType In DigestResult.invoiceDigest
                strBuilder.Append(invitem.invoiceNumber & delimiter)
                strBuilder.Append([Enum].GetName(GetType(ManageInvoiceOperationType), invitem.invoiceOperation) & delimiter)
                strBuilder.Append([Enum].GetName(GetType(InvoiceCategoryType), invitem.invoiceCategory) & delimiter)
                strBuilder.Append(invitem.invoiceIssueDate.ToShortDateString & delimiter)
                strBuilder.Append(invitem.supplierTaxNumber & delimiter)
                strBuilder.Append(invitem.supplierName & delimiter)
                strBuilder.Append(invitem.customerTaxNumber & delimiter)
                strBuilder.Append(invitem.customerName & delimiter)
                strBuilder.Append([Enum].GetName(GetType(PaymentMethodType), invitem.paymentMethod) & delimiter)
                strBuilder.Append(invitem.paymentDate.ToShortDateString & delimiter)
                strBuilder.Append([Enum].GetName(GetType(InvoiceAppearanceType), invitem.invoiceAppearance) & delimiter)
                strBuilder.Append([Enum].GetName(GetType(SourceType), invitem.source) & delimiter)
                strBuilder.Append(invitem.invoiceDeliveryDate.ToShortDateString & delimiter)
                strBuilder.Append(invitem.currency & delimiter)
                strBuilder.Append(invitem.invoiceNetAmount.ToString & delimiter)
                strBuilder.Append(invitem.invoiceNetAmountHUF.ToString & delimiter)
                strBuilder.Append(invitem.invoiceVatAmount.ToString & delimiter)
                strBuilder.Append(invitem.invoiceVatAmountHUF.ToString & delimiter)
                strBuilder.Append(invitem.transactionId & delimiter)
                strBuilder.Append(invitem.index.ToString & delimiter)
                ' The "s" format of the time turned to UTC has no fractional part, so
                ' milliseconds are always written as ".000" and a "Z" suffix is added.
                strBuilder.AppendLine(invitem.insDate.ToUniversalTime.ToString("s") & ".000Z")
            Next
            Return strBuilder.ToString
        Catch ex As Exception
            Return "Hiba"
        End Try
    End Function

    ''' <summary>
    ''' Returns a single line of ten semicolon-separated column names; the header and delimiter
    ''' arguments are not read.
    ''' </summary>
    Public Function getInvoiceResultDelimited(Optional header As Boolean = True, Optional delimiter As String = ";") As String

        Dim strBuilder As New StringBuilder()
        Try
            strBuilder.AppendLine("insdate;insCusUser;source;transactionId;originalInvoiceNumber;modificationIssueDate;modificationTimestamp;modifyWithoutMaster;lastModificationReference;compressedContentIndicator")
            Return strBuilder.ToString
        Catch ex As Exception
            Return ""
        End Try
    End Function


End Class
