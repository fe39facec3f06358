' Turns rows of a DataSet into one invoice object graph and serializes it as UTF-8 XML; it also
' builds a separate annulment document. The constructor builds a skeleton holding one invoice
' whose summary holds one normal summary. LoadInvoiceDictionary must then fill the map from column
' names to dotted property paths, because CreateInvoiceXML copies only the columns found there.
' CreateInvoiceXML reads header and summary values from table 0, lines from table 1 and per-rate
' summaries from table 2, writing each value through SetObjProperty, and ends with GenXML.
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization

<System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440"), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/data"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://schemas.nav.gov.hu/OSA/2.0/data", IsNullable:=False)> _
Public Class InvoiceData
    Inherits InvoiceDataType
    ''' <summary>
    ''' Maps a source column name (FieldName) to a dotted property path (QualifyedPath). It stays
    ''' empty until LoadInvoiceDictionary runs, and while it is empty no column is copied.
    ''' </summary>
    Private ISzotar As New Dictionary(Of String, String)


    Public Sub New()
        CreateEmptyObject()
    End Sub

    Public Sub New(ByVal operation As ManageInvoiceOperationType)
        CreateEmptyObject(operation)
    End Sub
    ''' <summary>
    ''' CreateInvoiceXML casts invoiceMain.Items(0) to InvoiceType and invoiceSummary.Items(0) to
    ''' SummaryNormalType, and it rewrites mapped summary paths to Items(0). This skeleton must
    ''' therefore keep that shape: one invoice with one normal summary.
    ''' </summary>
    Private Sub CreateEmptyObject(Optional operation As ManageInvoiceOperationType = ManageInvoiceOperationType.CREATE)
        Dim iv As New InvoiceType
        iv.invoiceHead = New InvoiceHeadType
        iv.invoiceSummary = New SummaryType
        iv.productFeeSummary = New List(Of ProductFeeSummaryType)().ToArray

        ' The reference block is created only for operations other than CREATE; for STORNO,
        ' CreateInvoiceXML replaces it with a new one.
        If operation <> ManageInvoiceOperationType.CREATE Then
            iv.invoiceReference = New InvoiceReferenceType
        End If
        Dim sn As New SummaryNormalType
        Dim snlist As New List(Of SummaryNormalType)
        snlist.Add(sn)
        iv.invoiceSummary.Items = snlist.ToArray

        Dim ivlist As New List(Of InvoiceType)
        ivlist.Add(iv)
        invoiceMain = New InvoiceMainType
        invoiceMain.Items = ivlist.ToArray
    End Sub

    Public Function GenXML() As String
        Dim xmlS As XmlSerializer = New XmlSerializer(GetType(InvoiceData))
        Using sw As StringWriter = New StringWriterWithEncoding(System.Text.Encoding.UTF8) ' pars. for UTF8 instead of UTF16

            xmlS.Serialize(sw, Me)

            Return sw.ToString
        End Using
    End Function

    ''' <summary>
    ''' Writes one value to a dotted path below Parent through Utils.SetPropertyEx, after
    ''' normalizing strings.
    ''' </summary>
    Public Sub SetObjProperty(ByVal Parent As Object, ByVal QualifyedPath As String, ByVal Value As Object)
        ' A DBNull value is skipped, so the target keeps whatever it already held.
        If Value Is DBNull.Value Then Return
        If Value.GetType = GetType(String) Then
            ' Strings are trimmed, then line feeds become spaces and carriage returns are dropped:
            ' "a" CR LF "b " becomes "a b".
            Value = DirectCast(Value, String).Trim
            Value = DirectCast(Value, String).Replace(ControlChars.Lf, " ").Replace(ControlChars.Cr, "")
        End If
        Utils.SetPropertyEx(Parent, QualifyedPath, Value, True)

    End Sub

    ''' <summary>
    ''' Reads the XML file into a two-column table named InvoiceDictionary and keys the map by
    ''' FieldName. Rows with an empty FieldName are skipped.
    ''' </summary>
    Public Sub LoadInvoiceDictionary(ByVal file As String)
        Dim di As Dictionary(Of String, String) = New Dictionary(Of String, String)
        Dim dt As DataTable = New DataTable
        dt.Columns.Add("QualifyedPath", GetType(String))
        dt.Columns.Add("FieldName", GetType(String))

        dt.TableName = "InvoiceDictionary"

        dt.ReadXml(file)
        If dt.Rows.Count > 0 Then
            For Each dr As DataRow In dt.Rows
                If Not String.IsNullOrEmpty(dr("FieldName").ToString) Then
                    ' Dictionary.Add throws on a repeated FieldName, which stops the load.
                    di.Add(dr("FieldName"), dr("QualifyedPath"))
                End If
            Next
        End If
        ' The map is swapped in only after every row has been read, so a load that throws leaves
        ' the previous map in place.
        ISzotar = di
    End Sub

    ''' <summary>
    ''' Builds an annulment for the invoice named in column csorszam of the first row of table 0,
    ''' with a fixed code and reason text. It is serialized on its own rather than through GenXML.
    ''' </summary>
    Public Function CreateAnnulXML(ByVal ds As DataSet) As String
        Dim an As New InvoiceAnnulmentType
        an.annulmentCode = AnnulmentCodeType.ERRATIC_DATA
        an.annulmentReference = ds.Tables(0).Rows(0)("csorszam")
        ' Utils.utcDate is shared state that the request classes set when they are constructed.
        ' Format "s" gives seconds precision, and a fixed zero-millisecond part and a Z suffix are
        ' appended.
        an.annulmentTimestamp = Utils.utcDate.ToString("s") & ".000Z"
        an.annulmentReason = "Technikai hiba XML generálásnál"
        Using sw As StringWriter = New StringWriterWithEncoding(System.Text.Encoding.UTF8)
            Call New XmlSerializer(GetType(InvoiceAnnulmentType)).Serialize(sw, an)
            Return sw.ToString
        End Using
    End Function

    ''' <summary>
    ''' Requires LoadInvoiceDictionary to have run and ds to hold at least three tables: 0 for
    ''' header and summary values, 1 for lines, 2 for per-rate summaries. Only columns whose names
    ''' are keys in ISzotar are copied, and their dictionary path picks the target object. Here the
    ''' operation argument only drives the STORNO branches.
    ''' </summary>
    Public Function CreateInvoiceXML(ByVal ds As DataSet, Optional operation As ManageInvoiceOperationType = ManageInvoiceOperationType.CREATE) As String
        Dim iv As InvoiceType = DirectCast(invoiceMain.Items(0), InvoiceType)
        Dim lines As List(Of LineType)

        ' Every row of table 0 overwrites the same invoice fields, so with several rows the last
        ' row's values remain.
        For Each dr As DataRow In ds.Tables(0).Rows
            Me.invoiceNumber = dr("csorszam")
            Me.invoiceIssueDate = dr("dkelt")

            For Each dc As DataColumn In dr.Table.Columns
                Dim key As String = dc.ColumnName
                If ISzotar.ContainsKey(key) AndAlso ISzotar(key).Contains(".invoiceHead") Then
                    ' The path is cut after its first dot and applied to the invoice: an entry of
                    ' X.invoiceHead.A.B sets invoiceHead.A.B on iv.
                    SetObjProperty(iv, ISzotar(key).Substring(ISzotar(key).IndexOf(".") + 1), dr(key))
                End If
                If ISzotar.ContainsKey(key) AndAlso ISzotar(key).Contains(".invoiceSummary") Then
                    ' The path is cut to start at invoiceSummary, then cut after its next dot, and
                    ' summaryNormal. is rewritten to the array slot:
                    ' X.invoiceSummary.summaryNormal.A sets Items(0).A on the summary object.
                    Dim path As String = ISzotar(key).Substring(ISzotar(key).IndexOf(".invoiceSummary") + 1)
                    path = path.Substring(path.IndexOf(".") + 1)
                    SetObjProperty(iv.invoiceSummary, path.Replace("summaryNormal.", "Items(0)."), dr(key))
                End If

            Next
        Next

        Select Case operation
            ' A storno points back to the invoice in column cebizszam of the first row, with the
            ' fixed modification index 3 and modifyWithoutMaster set to False.
            Case ManageInvoiceOperationType.STORNO
                iv.invoiceReference = New InvoiceReferenceType
                iv.invoiceReference.originalInvoiceNumber = ds.Tables(0).Rows(0)("cebizszam")
                iv.invoiceReference.modificationIndex = 3
                iv.invoiceReference.modifyWithoutMaster = False


        End Select

        'tetelek importja
        lines = New List(Of LineType)
        For Each dr As DataRow In ds.Tables(1).Rows
            Dim inl As New LineType
            Dim ila As New LineAmountsNormalType
            inl.Item = ila

            ' The rate starts as a percentage of 0.27, so a line with no mapped rate column keeps
            ' that rate.
            ila.lineVatRate = New VatRateType With {.ItemElementName = ItemChoiceType1.vatPercentage, .Item = 0.27D} 'sima szamla , normal tipusü osszegek

            For Each dc As DataColumn In dr.Table.Columns
                Dim key As String = dc.ColumnName
                If ISzotar.ContainsKey(key) AndAlso ISzotar(key).Contains(".line") Then
                    Dim path As String = ISzotar(key).Substring(ISzotar(key).IndexOf(".line") + 1)
                    path = path.Substring(path.IndexOf(".") + 1)
                    ' The path is cut after .line and then after the next dot, and .vatPercentage
                    ' becomes .Item, the choice slot of VatRateType:
                    ' X.line.A.lineVatRate.vatPercentage sets A.lineVatRate.Item on the line.
                    SetObjProperty(inl, path.Replace(".vatPercentage", ".Item"), dr(key))
                End If
            Next

            DirectCast(inl.Item, LineAmountsNormalType).lineVatRate.ItemElementName = ItemChoiceType1.vatPercentage
            ' A rate of zero is written as the vatExemption choice with the fixed text Adómentes;
            ' any other value stays a vatPercentage.
            If DirectCast(inl.Item, LineAmountsNormalType).lineVatRate.Item = 0 Then
                DirectCast(inl.Item, LineAmountsNormalType).lineVatRate.ItemElementName = ItemChoiceType1.vatExemption
                DirectCast(inl.Item, LineAmountsNormalType).lineVatRate.Item = "Adómentes"
            Else
                DirectCast(inl.Item, LineAmountsNormalType).lineVatRate.ItemElementName = ItemChoiceType1.vatPercentage


            End If
            If operation = ManageInvoiceOperationType.STORNO Then
                inl.lineModificationReference = New LineModificationReferenceType
                inl.lineModificationReference.lineNumberReference = ds.Tables(1).Rows.Count + inl.lineNumber
                inl.lineModificationReference.lineOperation = LineOperationType.CREATE
            End If

            lines.Add(inl)
        Next


        ' With no line rows, invoiceLines is not assigned at all rather than being given an empty
        ' array.
        If lines.Count > 0 Then
            iv.invoiceLines = lines.ToArray
        End If

        Dim summaryByVatRateList As List(Of SummaryByVatRateType) = New List(Of SummaryByVatRateType)

        'sum tetelek importja
        For Each dr As DataRow In ds.Tables(2).Rows
            Dim summaryByVatRate As SummaryByVatRateType = New SummaryByVatRateType
            ' Summaries follow the same rules as lines: 0.27 unless a mapped column overrides it,
            ' the same path cutting, and zero becomes the exemption choice.
            summaryByVatRate.vatRate = New VatRateType With {.ItemElementName = ItemChoiceType1.vatPercentage, .Item = 0.27D}
            For Each dc As DataColumn In dr.Table.Columns
                Dim key As String = dc.ColumnName
                If ISzotar.ContainsKey(key) AndAlso ISzotar(key).Contains(".summaryByVatRate") Then
                    Dim path As String = ISzotar(key).Substring(ISzotar(key).IndexOf(".summaryByVatRate") + 1)
                    path = path.Substring(path.IndexOf(".") + 1)
                    SetObjProperty(summaryByVatRate, path.Replace(".vatPercentage", ".Item"), dr(key))
                End If
            Next
            If summaryByVatRate.vatRate.Item = 0 Then
                summaryByVatRate.vatRate.ItemElementName = ItemChoiceType1.vatExemption
                summaryByVatRate.vatRate.Item = "Adómentes"
            Else
                summaryByVatRate.vatRate.ItemElementName = ItemChoiceType1.vatPercentage
            End If

            summaryByVatRateList.Add(summaryByVatRate)
        Next
        ' Summary rows are attached only when Tables(2) has rows.
        If summaryByVatRateList.Count > 0 Then
            DirectCast(iv.invoiceSummary.Items(0), SummaryNormalType).summaryByVatRate = summaryByVatRateList.ToArray
        End If


        ' GenXML serializes the whole object, so the returned XML reflects all state held by this
        ' instance.
        Return GenXML()

    End Function

End Class
