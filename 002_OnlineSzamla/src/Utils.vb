Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Reflection
Imports System.Security.Cryptography
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Xml
Imports System.Xml.Schema
Imports System.Xml.Serialization
Imports OnlineSzamla.SHA3.SHA3

''' <summary>
''' What the request classes share: the credentials and settings that Initparams loads, the request's
''' header, software and user blocks, the call of the service, and the XML, file and reflection helpers
''' of the library and its program.
''' </summary>
Public Module Utils

    Public Const History As String = "OnlineSzamla osztálykönyvtár - Online Számla API 2.0 (queryInvoiceStatus és queryInvoice: 1.0)"

    ''' <summary>
    ''' The service's addresses by the settings' tesztUsed; the environment variable replaces both.
    ''' </summary>
    Public Const ServiceUrl As String = "https://api.onlineszamla.nav.gov.hu/invoiceService/v2/"
    Public Const TestServiceUrl As String = "https://api-test.onlineszamla.nav.gov.hu/invoiceService/v2/"
    Public Const ServiceUrlVariable As String = "ONLINESZAMLA_SERVICE_URL"

    ''' <summary>
    ''' The time of the request being built: the header's timestamp and the signatures use it.
    ''' </summary>
    Public utcDate As Date

    Public login As String = String.Empty
    Public taxNumber As String = String.Empty
    Public password As String = String.Empty
    Public signKey As String = String.Empty
    Public decKey As String = String.Empty
    Public testToolUsing As Boolean = False
    Public XSDFilePath As String = String.Empty

    ''' <summary>
    ''' The settings Initparams loaded: Send, SMTPEmail and XsdXmlValidate read them.
    ''' </summary>
    Friend loadedSettings As New AppSettings

    Public Sub Initparams()
        loadedSettings = loadedSettings.Load()
        With loadedSettings
            If .tesztUsed Then
                login = .t_login
                taxNumber = .t_taxNumber
                password = .t_password
                signKey = .t_signKey
                decKey = .t_decKey
                If .tesztWarning Then
                    MessageBox.Show("Teszt üzemmód: a kérések a NAV teszt rendszerébe mennek.", "OnlineSzamla", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            Else
                login = .login
                taxNumber = .taxNumber
                password = .password
                signKey = .signKey
                decKey = .decKey
            End If
            testToolUsing = .testToolUsing
            XSDFilePath = .testXSDpath
        End With
    End Sub

    Public Sub SetHeader(ByVal header As BasicHeaderType)
        header.requestId = "RID" & Guid.NewGuid().ToString("N").Substring(0, 27).ToUpper
        header.timestamp = utcDate.ToString("yyyy-MM-dd'T'HH:mm:ss.fff'Z'", CultureInfo.InvariantCulture)
        header.requestVersion = RequestVersionType.Item20
        header.headerVersion = HeaderVersionType.Item10
        header.headerVersionSpecified = True
    End Sub

    ''' <summary>
    ''' The software block is sent only when the settings' software is on.
    ''' </summary>
    Public Sub SetSoftware(ByRef software As SoftwareType)
        If Not loadedSettings.software Then
            software = Nothing
            Return
        End If
        With loadedSettings
            software = New SoftwareType With {.softwareId = .softwareId, .softwareName = .softwareName,
                .softwareOperation = CType(.softwareOperation, SoftwareOperationType), .softwareMainVersion = .softwareMainVersion,
                .softwareDevName = .softwareDevName, .softwareDevContact = .softwareDevContact,
                .softwareDevCountryCode = .softwareDevCountryCode, .softwareDevTaxNumber = .softwareDevTaxNumber}
        End With
    End Sub

    ''' <summary>
    ''' passwordHash is SHA-512 of the password, requestSignature SHA3-512 of requestId, utcDate as
    ''' yyyyMMddHHmmss and signKey; both upper-case hex.
    ''' </summary>
    Public Sub SetUser(ByVal user As UserHeaderType, ByVal header As BasicHeaderType)
        user.login = login
        user.taxNumber = taxNumber
        Using sha As SHA512 = SHA512.Create()
            user.passwordHash = BitConverter.ToString(sha.ComputeHash(Encoding.UTF8.GetBytes(password))).Replace("-", "")
        End Using
        user.requestSignature = CalculateSHA3(header.requestId & utcDate.ToString("yyyyMMddHHmmss", CultureInfo.InvariantCulture) & signKey, SHA3Bitsize.SHA512)
    End Sub

    ''' <summary>
    ''' Posts the request XML to the service address + uri. A success status puts the body into
    ''' response, any other status into errorresponse (the exception's message where there is no body).
    ''' </summary>
    Public Sub Send(ByVal args As SendRequestEventArgs)
        Dim address As String = Environment.GetEnvironmentVariable(ServiceUrlVariable)
        If String.IsNullOrEmpty(address) Then address = If(loadedSettings.tesztUsed, TestServiceUrl, ServiceUrl)
        Try
            Dim request As HttpWebRequest = CType(WebRequest.Create(address & args.uri), HttpWebRequest)
            request.Method = "POST"
            request.ContentType = "application/xml; charset=UTF-8"
            request.Accept = "application/xml"
            With loadedSettings
                Select Case .proxyUsed
                    Case 0
                        request.Proxy = Nothing
                    Case 1
                        request.Proxy = WebRequest.GetSystemWebProxy()
                        request.Proxy.Credentials = CredentialCache.DefaultCredentials
                    Case 2
                        request.Proxy = New WebProxy(.proxy, .proxyLocalBypass)
                        request.Proxy.Credentials = New NetworkCredential(.proxyAccount, .proxyPassword)
                End Select
            End With
            Dim body As Byte() = Encoding.UTF8.GetBytes(args.xmldata)
            Using stream As Stream = request.GetRequestStream()
                stream.Write(body, 0, body.Length)
            End Using
            Using response As WebResponse = request.GetResponse(), reader As New StreamReader(response.GetResponseStream(), Encoding.UTF8)
                args.response = reader.ReadToEnd()
            End Using
        Catch ex As WebException When ex.Response IsNot Nothing
            Using reader As New StreamReader(ex.Response.GetResponseStream(), Encoding.UTF8)
                args.errorresponse = reader.ReadToEnd()
            End Using
            If String.IsNullOrEmpty(args.errorresponse) Then args.errorresponse = ex.Message
        Catch ex As Exception
            args.errorresponse = ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' AES-128 in ECB mode with PKCS7 padding; the key is the exchange key's bytes.
    ''' </summary>
    Public Function AES_Decrypt(ByVal encrypted As String, ByVal key As String) As String
        Using aes As Aes = Aes.Create()
            aes.Key = Encoding.UTF8.GetBytes(key)
            aes.Mode = CipherMode.ECB
            aes.Padding = PaddingMode.PKCS7
            Dim data As Byte() = Convert.FromBase64String(encrypted)
            Using decryptor As ICryptoTransform = aes.CreateDecryptor()
                Return Encoding.UTF8.GetString(decryptor.TransformFinalBlock(data, 0, data.Length))
            End Using
        End Using
    End Function

    ''' <summary>
    ''' The XML indented, with its declaration kept.
    ''' </summary>
    Public Function PrettyXML(ByVal xml As String) As String
        Dim document As XDocument = XDocument.Parse(xml)
        Return If(document.Declaration Is Nothing, "", document.Declaration.ToString() & vbCrLf) & document.ToString()
    End Function

    ''' <summary>
    ''' A reply's invoice bytes, unzipped when the reply marks them as gzip-compressed.
    ''' </summary>
    Public Function InvoiceBytes(ByVal data As Byte(), ByVal compressed As Boolean) As Byte()
        If Not compressed Then Return data
        Using zip As New Compression.GZipStream(New MemoryStream(data), Compression.CompressionMode.Decompress), unzipped As New MemoryStream
            zip.CopyTo(unzipped)
            Return unzipped.ToArray()
        End Using
    End Function

    ''' <summary>
    ''' Sets the member at a dotted path, e.g. "invoiceQuery.invoiceNumber" or "Items(0).invoiceNetAmount".
    ''' A part names a property, or the element name of a choice property (then its choice identifier is
    ''' set too); "[]" marks of the viewer's paths are dropped. With create, missing objects and array
    ''' items on the way are made. The value is converted to the member's type, and a Specified flag
    ''' beside the member is set.
    ''' </summary>
    Public Sub SetPropertyEx(ByVal target As Object, ByVal path As String, ByVal value As Object, Optional ByVal create As Boolean = False)
        Dim parts As String() = path.Split("."c)
        Dim current As Object = target
        For i As Integer = 0 To parts.Length - 1
            Dim part As String = parts(i).Replace("[]", "").Trim()
            Dim index As Integer = -1
            Dim indexMatch As Match = Regex.Match(part, "^(\w+)\((\d+)\)$")
            If indexMatch.Success Then
                part = indexMatch.Groups(1).Value
                index = CInt(indexMatch.Groups(2).Value)
            End If
            Dim memberType As Type = Nothing
            Dim prop As PropertyInfo = FindProperty(current.GetType(), part, memberType)
            If prop Is Nothing Then Throw New MissingMemberException(current.GetType().Name, part)
            Dim choice As XmlChoiceIdentifierAttribute = prop.GetCustomAttribute(Of XmlChoiceIdentifierAttribute)()
            If choice IsNot Nothing AndAlso Not prop.Name.Equals(part, StringComparison.OrdinalIgnoreCase) Then
                Dim identifier As PropertyInfo = current.GetType().GetProperty(choice.MemberName)
                identifier.SetValue(current, [Enum].Parse(identifier.PropertyType, part))
            End If
            Dim last As Boolean = (i = parts.Length - 1)
            If index >= 0 Then
                Dim items As Array = CType(prop.GetValue(current), Array)
                If items Is Nothing OrElse items.Length <= index Then
                    If Not create Then Throw New IndexOutOfRangeException(path)
                    Dim grown As Array = Array.CreateInstance(prop.PropertyType.GetElementType(), index + 1)
                    If items IsNot Nothing Then Array.Copy(items, grown, items.Length)
                    items = grown
                    prop.SetValue(current, items)
                End If
                If last Then
                    items.SetValue(ConvertValue(value, memberType), index)
                    Return
                End If
                If items.GetValue(index) Is Nothing Then
                    If Not create Then Throw New NullReferenceException(path)
                    items.SetValue(Activator.CreateInstance(memberType), index)
                End If
                current = items.GetValue(index)
            ElseIf last Then
                prop.SetValue(current, ConvertValue(value, If(prop.PropertyType.IsArray, prop.PropertyType, memberType)))
                Dim specified As PropertyInfo = current.GetType().GetProperty(prop.Name & "Specified")
                If specified IsNot Nothing AndAlso specified.PropertyType Is GetType(Boolean) Then specified.SetValue(current, True)
            Else
                Dim child As Object = prop.GetValue(current)
                If child Is Nothing OrElse Not memberType.IsInstanceOfType(child) Then
                    If Not create Then Throw New NullReferenceException(path)
                    child = Activator.CreateInstance(memberType)
                    prop.SetValue(current, child)
                End If
                current = child
            End If
        Next
    End Sub

    ''' <summary>
    ''' The property of that name, else the one whose XmlElement carries that element name. memberType is
    ''' the type a value or item of it takes: the XmlElement's type where one is given.
    ''' </summary>
    Private Function FindProperty(ByVal owner As Type, ByVal name As String, ByRef memberType As Type) As PropertyInfo
        Dim prop As PropertyInfo = owner.GetProperty(name, BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
        Dim element As XmlElementAttribute = Nothing
        If prop Is Nothing Then
            For Each candidate As PropertyInfo In owner.GetProperties()
                element = candidate.GetCustomAttributes(Of XmlElementAttribute)().FirstOrDefault(Function(a) a.ElementName = name)
                If element IsNot Nothing Then
                    prop = candidate
                    Exit For
                End If
            Next
            If prop Is Nothing Then Return Nothing
        Else
            element = prop.GetCustomAttributes(Of XmlElementAttribute)().FirstOrDefault(Function(a) a.Type IsNot Nothing)
        End If
        memberType = If(element?.Type, If(prop.PropertyType.IsArray, prop.PropertyType.GetElementType(), prop.PropertyType))
        Return prop
    End Function

    Private Function ConvertValue(ByVal value As Object, ByVal target As Type) As Object
        If value Is Nothing OrElse value Is DBNull.Value OrElse target.IsInstanceOfType(value) Then Return value
        target = If(Nullable.GetUnderlyingType(target), target)
        Dim text As String = TryCast(value, String)
        If target.IsEnum Then
            If text IsNot Nothing Then Return [Enum].Parse(target, text.Trim(), True)
            Return [Enum].ToObject(target, value)
        End If
        If target Is GetType(Boolean) AndAlso text IsNot Nothing Then
            Select Case text.Trim().ToLower()
                Case "true", "1", "igen"
                    Return True
                Case "false", "0", "nem", ""
                    Return False
            End Select
        End If
        If target Is GetType(Date) AndAlso text IsNot Nothing Then Return Date.Parse(text, CultureInfo.InvariantCulture)
        Return Convert.ChangeType(value, target, CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' A delimited text file as a table: the first line names the columns.
    ''' </summary>
    Public Function Csv2Table(ByVal file As String, ByVal delimiter As String) As DataTable
        Dim table As New DataTable
        Dim lines As String() = System.IO.File.ReadAllLines(file, Encoding.UTF8)
        For Each column As String In lines(0).Split({delimiter}, StringSplitOptions.None)
            table.Columns.Add(column.Trim(), GetType(String))
        Next
        For Each line As String In lines.Skip(1)
            If String.IsNullOrWhiteSpace(line) Then Continue For
            Dim fields As String() = line.Split({delimiter}, StringSplitOptions.None)
            Dim row As DataRow = table.NewRow()
            For c As Integer = 0 To Math.Min(fields.Length, table.Columns.Count) - 1
                row(c) = If(fields(c).Trim() = "", CObj(DBNull.Value), fields(c).Trim())
            Next
            table.Rows.Add(row)
        Next
        Return table
    End Function

    ''' <summary>
    ''' Validates the XML file against the XSD with the framework's schema validation: every error with
    ''' its line and position, or a line saying the file is valid.
    ''' </summary>
    Public Function XsdXmlSchemaValidate(ByVal xmlFile As String, ByVal xsdFile As String) As String
        Dim errors As New StringBuilder
        Try
            Dim readerSettings As New XmlReaderSettings With {.ValidationType = ValidationType.Schema}
            readerSettings.ValidationFlags = readerSettings.ValidationFlags Or XmlSchemaValidationFlags.ReportValidationWarnings
            readerSettings.Schemas.Add(Nothing, xsdFile)
            AddHandler readerSettings.ValidationEventHandler,
                Sub(sender, e) errors.AppendLine(String.Format("{0}: sor {1}, pozíció {2}: {3}", If(e.Severity = XmlSeverityType.Error, "Hiba", "Figyelmeztetés"), e.Exception.LineNumber, e.Exception.LinePosition, e.Message))
            Using reader As XmlReader = XmlReader.Create(xmlFile, readerSettings)
                While reader.Read()
                End While
            End Using
        Catch ex As XmlException
            errors.AppendLine(String.Format("Hiba: sor {0}, pozíció {1}: {2}", ex.LineNumber, ex.LinePosition, ex.Message))
        Catch ex As Exception
            errors.AppendLine("Hiba: " & ex.Message)
        End Try
        If errors.Length = 0 Then Return "Az XML fájl érvényes: " & xmlFile
        Return errors.ToString()
    End Function

    ''' <summary>
    ''' Runs the settings' third-party validator (testToolPath) with testToolCommand, where {0} is the
    ''' XML file and {1} the XSD file, and returns what it printed.
    ''' </summary>
    Public Function XsdXmlValidate(ByVal xmlFile As String, ByVal xsdFile As String) As String
        Try
            Dim start As New ProcessStartInfo(loadedSettings.testToolPath, String.Format(loadedSettings.testToolCommand, xmlFile, xsdFile)) With {
                .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True, .CreateNoWindow = True}
            Using tool As Process = Process.Start(start)
                Dim errorText As Threading.Tasks.Task(Of String) = tool.StandardError.ReadToEndAsync()
                Dim output As String = tool.StandardOutput.ReadToEnd()
                tool.WaitForExit()
                Return output & errorText.Result
            End Using
        Catch ex As Exception
            Return "Hiba: " & ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Shows the file's text in a window of its own.
    ''' </summary>
    Public Sub FileViewer(ByVal file As String)
        Try
            Dim viewer As New Form With {.Text = file, .Width = 800, .Height = 600}
            viewer.Controls.Add(New TextBox With {.Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both, .WordWrap = False,
                                                  .Dock = DockStyle.Fill, .Font = New Drawing.Font(Drawing.FontFamily.GenericMonospace, 9),
                                                  .Text = System.IO.File.ReadAllText(file)})
            viewer.Show()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the XSD / XML viewer; a non-empty name is loaded as its dictionary.
    ''' </summary>
    Public Sub ShowViewer(ByVal file As String)
        Dim viewer As New frmViewer
        viewer.Show()
        If Not String.IsNullOrEmpty(file) Then viewer.dictname = file
    End Sub

    ''' <summary>
    ''' The settings in a property grid; OK saves them to OnlineSzamla.config.
    ''' </summary>
    Public Sub Settings(ByVal appSettings As AppSettings)
        Using dialog As New Form With {.Text = "Beállítások", .Width = 600, .Height = 700, .StartPosition = FormStartPosition.CenterParent}
            Dim grid As New PropertyGrid With {.Dock = DockStyle.Fill, .SelectedObject = appSettings}
            Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 36, .FlowDirection = FlowDirection.RightToLeft}
            Dim cancel As New Button With {.Text = "Mégse", .DialogResult = DialogResult.Cancel}
            Dim ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
            buttons.Controls.AddRange({cancel, ok})
            dialog.Controls.AddRange({grid, buttons})
            dialog.AcceptButton = ok
            dialog.CancelButton = cancel
            If dialog.ShowDialog() = DialogResult.OK Then appSettings.Save()
        End Using
    End Sub

End Module
