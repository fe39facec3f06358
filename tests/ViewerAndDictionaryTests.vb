Imports System.IO
Imports System.Reflection
Imports System.Drawing

''' <summary>
''' frmViewer's jobs, the dictionary it makes from the shipped schema, and the invoices built through it.
''' </summary>
Public Class ViewerAndDictionaryTests

    ''' <summary>
    ''' Resolves the folder of the assembly that holds frmViewer by turning its CodeBase URI into a
    ''' local path; the shipped schema is read from there and every temporary file the tests write
    ''' is placed there too.
    ''' </summary>
    Private Shared ReadOnly Dir As String = Path.GetDirectoryName(New Uri(GetType(frmViewer).Assembly.CodeBase).LocalPath)
    Private Shared ReadOnly Xsd As String = Path.Combine(Dir, "InvoiceDefs", "invoiceData.xsd")
    ''' <summary>
    ''' XNamespace plus a local name makes the XName used for every element lookup in the generated
    ''' invoice and annulment documents, so lookups without this namespace would find nothing.
    ''' </summary>
    Private Shared ReadOnly DataNs As XNamespace = "http://schemas.nav.gov.hu/OSA/2.0/data"

    ''' <summary>The FieldNames a user types into the grid of the generated dictionary: column → path.</summary>
    Private Shared ReadOnly FieldNames As New Dictionary(Of String, String) From {
        {"eladoado", "invoice.invoiceHead.supplierInfo.supplierTaxNumber.taxpayerId"},
        {"eladonev", "invoice.invoiceHead.supplierInfo.supplierName"},
        {"orszag", "invoice.invoiceHead.supplierInfo.supplierAddress.simpleAddress.countryCode"},
        {"irsz", "invoice.invoiceHead.supplierInfo.supplierAddress.simpleAddress.postalCode"},
        {"varos", "invoice.invoiceHead.supplierInfo.supplierAddress.simpleAddress.city"},
        {"cim", "invoice.invoiceHead.supplierInfo.supplierAddress.simpleAddress.additionalAddressDetail"},
        {"netto", "invoice.invoiceSummary.summaryNormal.invoiceNetAmount"},
        {"afa", "invoice.invoiceSummary.summaryNormal.invoiceVatAmount"},
        {"afahuf", "invoice.invoiceSummary.summaryNormal.invoiceVatAmountHUF"},
        {"sorszam", "invoice.invoiceLines.line[].lineNumber"},
        {"tkulcs", "invoice.invoiceLines.line[].lineAmountsNormal.lineVatRate.vatPercentage"},
        {"skulcs", "invoice.invoiceSummary.summaryNormal.summaryByVatRate[].vatRate.vatPercentage"}}

    ''' <summary>
    ''' Reads a non-public instance property by reflection so the tests can click context menu
    ''' items; GetProperty returns Nothing for an unknown name, so a renamed item surfaces here as a
    ''' NullReferenceException.
    ''' </summary>
    Private Shared Function Member(ByVal form As frmViewer, ByVal name As String) As Object
        Return GetType(frmViewer).GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form)
    End Function

    ''' <summary>
    ''' Searches all nested child controls and takes the first match, so a missing control name
    ''' throws an index error instead of returning Nothing.
    ''' </summary>
    Private Shared Function Tree(ByVal form As frmViewer, Optional ByVal name As String = "TreeView1") As TreeView
        Return CType(form.Controls.Find(name, True)(0), TreeView)
    End Function

    ''' <summary>
    ''' Depth-first, parent-before-children search that returns the first node whose Text matches
    ''' exactly; repeatable elements must therefore be searched with their "[]" suffix, and with
    ''' duplicate texts the earliest in tree order wins.
    ''' </summary>
    Private Shared Function Find(ByVal nodes As TreeNodeCollection, ByVal text As String) As TreeNode
        For Each node As TreeNode In nodes
            If node.Text = text Then Return node
            Dim found As TreeNode = Find(node.Nodes, text)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    ''' <summary>The viewer with the shipped schema loaded and a dictionary generated under the invoice node.</summary>
    Private Shared Function ViewerWithDictionary() As frmViewer
        Dim form As New frmViewer
        ' Each test shows the form before loading anything into it, and this helper does the same.
        form.Show()
        form.XSDTreeDisplay(Xsd)
        ' The generated paths start at the selected node's text, as the InvoiceData test shows, so
        ' selecting "invoice" gives paths like "invoice.invoiceHead…" that match the FieldNames
        ' values.
        Tree(form).SelectedNode = Find(Tree(form).Nodes, "invoice")
        CType(Member(form, "SzótárGenerálásToolStripMenuItem"), ToolStripMenuItem).PerformClick()
        Return form
    End Function

    Private Shared Function Grid(ByVal form As frmViewer) As DataTable
        ' Generation binds a DataTable to the grid; the tests rely on its QualifyedPath and
        ' FieldName columns.
        Return CType(CType(form.Controls.Find("DataGridView1", True)(0), DataGridView).DataSource, DataTable)
    End Function

    ''' <summary>A dictionary file made by the viewer with the FieldNames filled in, as Mentés writes it.</summary>
    Private Shared Function SavedDictionary() As String
        ' The 32-digit GUID in "N" format keeps each call's file name unique, so tests never reuse
        ' each other's dictionary files.
        Dim file As String = Path.Combine(Dir, "ISzotar-" & Guid.NewGuid().ToString("N") & ".xml")
        Using form As frmViewer = ViewerWithDictionary()
            Dim dt As DataTable = Grid(form)
            For Each row As DataRow In dt.Rows
                ' When no FieldNames value matches, FirstOrDefault yields a default pair whose Key
                ' is Nothing, so that row keeps its FieldName untouched.
                Dim key As String = FieldNames.FirstOrDefault(Function(p) p.Value = row("QualifyedPath").ToString).Key
                If key IsNot Nothing Then row("FieldName") = key
            Next
            ' The schema is written beside the data file under the same name with .xsd; the
            ' dictname test checks that it exists, and the file is deleted together with the .xml.
            dt.WriteXmlSchema(file.Replace(".xml", ".xsd"), True)
            dt.WriteXml(file, True)
        End Using
        Return file
    End Function

    ''' <summary>
    ''' Builds a head table, a line table and a summary table whose column names are the
    ''' dictionary's FieldNames plus csorszam, dkelt and cebizszam; the tests expect csorszam to
    ''' become invoiceNumber and dkelt invoiceIssueDate; when cebizszam is given, the storno test
    ''' expects it as the original invoice number.
    ''' </summary>
    Private Shared Function Invoice(Optional ByVal cebizszam As String = Nothing) As DataSet
        Dim ds As New DataSet
        Dim head As DataTable = ds.Tables.Add("fej")
        For Each c As String In {"csorszam", "dkelt", "cebizszam", "eladoado", "eladonev", "orszag", "irsz", "varos", "cim"}
            head.Columns.Add(c, GetType(String))
        Next
        For Each c As String In {"netto", "afa", "afahuf"}
            head.Columns.Add(c, GetType(Decimal))
        Next
        ' Twelve values in column order: nine strings, then netto 300, afa 54 and afahuf 54 as
        ' decimals.
        head.Rows.Add("SZ-2020/0002", "2020-03-02", cebizszam, "12345678", "Eladó Kft.", "HU", "1111", "Budapest", "Fő utca 1.", 300D, 54D, 54D)
        Dim lines As DataTable = ds.Tables.Add("tetel")
        lines.Columns.Add("sorszam", GetType(Integer))
        lines.Columns.Add("tkulcs", GetType(Decimal))
        ' Three lines, two at rate 0.27 and one at 0; the zero-rate line is the one the
        ' InvoiceData test expects to carry a VAT exemption.
        lines.Rows.Add(1, 0.27D) : lines.Rows.Add(2, 0.27D) : lines.Rows.Add(3, 0D)
        Dim sums As DataTable = ds.Tables.Add("osszesito")
        sums.Columns.Add("skulcs", GetType(Decimal))
        ' One summary row per distinct line rate, so 0.27 and 0 each appear once.
        sums.Rows.Add(0.27D) : sums.Rows.Add(0D)
        Return ds
    End Function

    ''' <summary>
    ''' Writes the XML to a uniquely named file because XsdXmlSchemaValidate takes file paths,
    ''' deletes that file and returns the message; callers only check its prefix.
    ''' </summary>
    Private Shared Function Validate(ByVal xml As String) As String
        Dim file As String = Path.Combine(Dir, "szamla-" & Guid.NewGuid().ToString("N") & ".xml")
        IO.File.WriteAllText(file, xml)
        Dim result As String = Utils.XsdXmlSchemaValidate(file, Xsd)
        IO.File.Delete(file)
        Return result
    End Function

    <Fact>
    Public Sub SchemaTreeMarksOptionalChoiceAndRepeatableElementsAndXmlShowsTheDocument()
        Using form As New frmViewer
            form.Show()
            form.XSDTreeDisplay(Xsd)
            Dim nodes As TreeNodeCollection = Tree(form).Nodes
            Assert.Equal("invoiceData.xsd", nodes(0).Text)
            ' A node with no NodeFont draws in the tree's font, so the fallback makes the check
            ' work whether or not the bold was set on the node itself.
            Assert.Equal(FontStyle.Bold, If(Find(nodes, "invoiceHead").NodeFont, Tree(form).Font).Style)
            Assert.Equal(FontStyle.Regular, Find(nodes, "invoiceReference").NodeFont.Style)
            Assert.Equal(Color.Red, Find(nodes, "invoice").ForeColor)
            Assert.Equal(Color.Red, Find(nodes, "vatExemption").ForeColor)
            Assert.NotEqual(Color.Red, Find(nodes, "lineVatRate").ForeColor)
            ' Repeatable elements are listed with "[]" appended to their names.
            Assert.NotNull(Find(nodes, "line[]"))
            Assert.NotNull(Find(nodes, "summaryByVatRate[]"))
            Assert.NotNull(Find(nodes, "invoiceNumber"))
            ' The tooltip combines an example in "(pl. …)", the base type in brackets and each
            ' facet as Name:value.
            Dim vat As String = Find(nodes, "vatPercentage").ToolTipText
            Assert.Contains("(pl. 0.27)", vat)
            Assert.Contains("[decimal]", vat)
            Assert.Contains("MaxInclusive:1", vat)
            Assert.Contains("Pattern:[0-9]{8}", Find(nodes, "taxpayerId").ToolTipText)
            Assert.Contains("MaxLength:50", Find(nodes, "invoiceNumber").ToolTipText)
            Assert.StartsWith("[int]", Find(nodes, "modificationIndex").ToolTipText)
            Assert.StartsWith("[positiveInteger]", Find(nodes, "lineNumber").ToolTipText)

            Dim file As String = Path.Combine(Dir, "szamla-" & Guid.NewGuid().ToString("N") & ".xml")
            IO.File.WriteAllText(file, "<InvoiceData><invoiceNumber>A1</invoiceNumber><invoiceMain><invoice/></invoiceMain></InvoiceData>")
            ' XMLTreeDisplay is private, so it is invoked by reflection with the path in an object
            ' array; it replaces the same TreeView's nodes, so the nodes variable now shows the
            ' XML document.
            GetType(frmViewer).GetMethod("XMLTreeDisplay", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, {file})
            IO.File.Delete(file)
            Assert.Equal("InvoiceData", nodes(0).Text)
            ' A leaf element is shown as "name : value", while an element with children shows only
            ' its name.
            Assert.Equal({"invoiceNumber : A1", "invoiceMain"}, nodes(0).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
            Assert.Equal("invoice", nodes(0).Nodes(1).Nodes(0).Text)
            Tree(form).SelectedNode = nodes(0)
            CType(Member(form, "SzótárGenerálásToolStripMenuItem"), ToolStripMenuItem).PerformClick()
            ' Only leaves become dictionary rows: invoiceMain has a child, so it gets no row of
            ' its own, only its leaf invoice does.
            Assert.Equal({"InvoiceData.invoiceNumber", "InvoiceData.invoiceMain.invoice"}, Grid(form).Rows.Cast(Of DataRow).Select(Function(r) r("QualifyedPath").ToString))

            ' A list type and an appinfo item in an annotation.
            Dim schema As String = Path.Combine(Dir, "lista-" & Guid.NewGuid().ToString("N") & ".xsd")
            ' One element uses a list simple type, and the other carries both appinfo and
            ' documentation in its annotation.
            IO.File.WriteAllText(schema, "<xs:schema xmlns:xs='http://www.w3.org/2001/XMLSchema'><xs:element name='kodok'><xs:simpleType><xs:list itemType='xs:int'/></xs:simpleType></xs:element>" &
                                 "<xs:element name='megjegyzes' type='xs:string'><xs:annotation><xs:appinfo>belso</xs:appinfo><xs:documentation>Megjegyzés</xs:documentation></xs:annotation></xs:element></xs:schema>")
            form.XSDTreeDisplay(schema)
            IO.File.Delete(schema)
            Assert.NotNull(Find(Tree(form).Nodes, "kodok"))
            ' The tooltip begins with the documentation text and a line break, then the bracketed
            ' type, so the appinfo text is not placed ahead of the type.
            Assert.StartsWith("Megjegyzés" & vbCrLf & "[", Find(Tree(form).Nodes, "megjegyzes").ToolTipText)
        End Using
    End Sub

    <Fact>
    Public Sub ContextMenuCopiesDeletesCollapsesExpandsAndGeneratesTheDictionary()
        Using form As frmViewer = ViewerWithDictionary()
            Dim dt As DataTable = Grid(form)
            Dim paths As List(Of String) = dt.Rows.Cast(Of DataRow).Select(Function(r) r("QualifyedPath").ToString).ToList()
            ' Every path a user would name must exist as a generated row, or SavedDictionary would
            ' leave that field unnamed.
            For Each path As String In FieldNames.Values
                Assert.Contains(path, paths)
            Next
            ' Generating the dictionary also switches the tab control to the dictionary tab.
            Assert.Equal("Interfész szótár", CType(form.Controls.Find("TabControl1", True)(0), TabControl).SelectedTab.Text)

            Dim tv As TreeView = Tree(form)
            Dim head As TreeNode = Find(tv.Nodes, "invoiceHead")
            tv.SelectedNode = head
            ' Copying puts the selected node into TreeView2 as its first root, together with
            ' invoiceHead's two child nodes.
            CType(Member(form, "NodeMásolásToolStripMenuItem"), ToolStripMenuItem).PerformClick()
            Assert.Equal("invoiceHead", Tree(form, "TreeView2").Nodes(0).Text)
            Assert.Equal(2, Tree(form, "TreeView2").Nodes(0).Nodes.Count)
            CType(Member(form, "KiválaszottÖsszecsukToolStripMenuItem"), ToolStripMenuItem).PerformClick()
            Assert.False(head.IsExpanded)
            ' Expanding the selection also opens descendants, which is why the first child is
            ' checked and not only head.
            CType(Member(form, "KiválasztottKinyitToolStripMenuItem"), ToolStripMenuItem).PerformClick()
            Assert.True(head.Nodes(0).IsExpanded)
            CType(Member(form, "MindetÖsszecsukToolStripMenuItem"), ToolStripMenuItem).PerformClick()
            Assert.False(tv.Nodes(0).IsExpanded)
            CType(Member(form, "MindetKinyitToolStripMenuItem"), ToolStripMenuItem).PerformClick()
            Assert.True(head.IsExpanded)
            ' Delete acts on the selected node, so head is selected again just before it; removing
            ' it takes its whole subtree while invoiceSummary stays.
            tv.SelectedNode = head
            CType(Member(form, "NodeTörlésToolStripMenuItem"), ToolStripMenuItem).PerformClick()
            Assert.Null(Find(tv.Nodes, "invoiceHead"))
            Assert.NotNull(Find(tv.Nodes, "invoiceSummary"))
        End Using
    End Sub

    <Fact>
    Public Sub TreeSavedByTheSerializerLoadsBackTheSameNodesAlsoThroughTheXmlLoader()
        Dim file As String = Path.Combine(Dir, "ITreeView-" & Guid.NewGuid().ToString("N") & ".xml")
        Using form As New frmViewer
            form.Show()
            form.XSDTreeDisplay(Xsd)
            Dim before As List(Of String) = Describe(Tree(form))
            ' SerializeTreeView writes the tree to a file that DeserializeTreeView rebuilds into
            ' the second tree; the same file is then read through XMLTreeDisplay, which must yield
            ' identical node descriptions.
            Call New TreeViewSerializer().SerializeTreeView(Tree(form), file)
            Call New TreeViewSerializer().DeserializeTreeView(Tree(form, "TreeView2"), file)
            Assert.Equal(before, Describe(Tree(form, "TreeView2")))
            GetType(frmViewer).GetMethod("XMLTreeDisplay", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, {file})
            Assert.Equal(before, Describe(Tree(form)))
        End Using
        ' Deleted only after the Using block, since the file is read until the last assertion.
        IO.File.Delete(file)
    End Sub

    ''' <summary>Each node as its path, tag, tooltip, colour and font style.</summary>
    Private Shared Function Describe(ByVal tree As TreeView) As List(Of String)
        Dim list As New List(Of String)
        ' walk is declared before the lambda is assigned, so the lambda can call itself through
        ' the captured variable to recurse into child nodes.
        Dim walk As Action(Of TreeNodeCollection) = Sub(nodes)
                                                        For Each n As TreeNode In nodes
                                                            ' ToArgb compares colours by value, and the font
                                                            ' fallback matches a node without NodeFont to the
                                                            ' tree's font, so equal-looking trees describe
                                                            ' equally.
                                                            list.Add(String.Join("|", n.FullPath, n.Tag, n.ToolTipText, n.ForeColor.ToArgb(), If(n.NodeFont, tree.Font).Style))
                                                            walk(n.Nodes)
                                                        Next
                                                    End Sub
        walk(tree.Nodes)
        Return list
    End Function

    <Fact>
    Public Sub DictionaryWithFieldNamesSavedIsReadBackByDictname()
        Dim file As String = SavedDictionary()
        Assert.True(IO.File.Exists(file.Replace(".xml", ".xsd")))
        Using form As New frmViewer
            form.Show()
            ' Setting dictname loads the saved dictionary into the grid.
            form.dictname = file
            Dim dt As DataTable = Grid(form)
            For Each pair As KeyValuePair(Of String, String) In FieldNames
                ' Single demands exactly one row per path, so a duplicated or missing path fails
                ' here.
                Assert.Equal(pair.Key, dt.Rows.Cast(Of DataRow).Single(Function(r) r("QualifyedPath").ToString = pair.Value)("FieldName").ToString)
            Next
            ' Rows left without a FieldName are kept, so the table holds more rows than there are
            ' named fields.
            Assert.True(dt.Rows.Count > FieldNames.Count)
        End Using
        IO.File.Delete(file) : IO.File.Delete(file.Replace(".xml", ".xsd"))
    End Sub

    <Fact>
    Public Sub InvoiceFromADataSetIsValidWithAVatExemptionForTheZeroRateAndStornoReferences()
        Dim file As String = SavedDictionary()
        Dim create As New InvoiceData
        create.LoadInvoiceDictionary(file)
        Dim xml As String = create.CreateInvoiceXML(Invoice())
        ' The validator's message starts with "Az XML fájl érvényes" when the document passes the
        ' shipped schema.
        Assert.StartsWith("Az XML fájl érvényes", Validate(xml))
        Dim doc As XDocument = XDocument.Parse(xml)
        Assert.Equal("SZ-2020/0002", doc.Root.Element(DataNs + "invoiceNumber").Value)
        Assert.Equal("2020-03-02", doc.Root.Element(DataNs + "invoiceIssueDate").Value)
        Assert.Equal("Budapest", doc.Descendants(DataNs + "city").Single().Value)
        ' The first child of lineVatRate is the rate itself, except on the zero-rate line, where
        ' the test expects the text "Adómentes".
        Assert.Equal({"0.27", "0.27", "Adómentes"}, doc.Descendants(DataNs + "lineVatRate").Select(Function(e) CType(e.FirstNode, XElement).Value))
        Assert.Equal({"0.27", "Adómentes"}, doc.Descendants(DataNs + "vatRate").Select(Function(e) CType(e.FirstNode, XElement).Value))
        ' The decimal 54 is written as "54", with no trailing decimal places.
        Assert.Equal("54", doc.Descendants(DataNs + "invoiceVatAmountHUF").Single().Value)
        Assert.Empty(doc.Descendants(DataNs + "invoiceReference"))

        Dim storno As New InvoiceData
        storno.LoadInvoiceDictionary(file)
        ' With an original invoice number and STORNO, the output must reference SZ-2020/0001 in
        ' its modification data.
        xml = storno.CreateInvoiceXML(Invoice("SZ-2020/0001"), ManageInvoiceOperationType.STORNO)
        Assert.StartsWith("Az XML fájl érvényes", Validate(xml))
        doc = XDocument.Parse(xml)
        Assert.Equal("SZ-2020/0001", doc.Descendants(DataNs + "originalInvoiceNumber").Single().Value)
        ' The storno's three lines are expected to carry references 4, 5 and 6, numbers continuing
        ' after the three lines of SZ-2020/0001, each with operation CREATE.
        Assert.Equal({"4", "5", "6"}, doc.Descendants(DataNs + "lineNumberReference").Select(Function(e) e.Value))
        Assert.Equal(3, doc.Descendants(DataNs + "lineOperation").Count(Function(e) e.Value = "CREATE"))
        IO.File.Delete(file) : IO.File.Delete(file.Replace(".xml", ".xsd"))
    End Sub

    <Fact>
    Public Sub AnnulmentIsTheSchemasInvoiceAnnulmentDocument()
        ' No dictionary is loaded here; the annulment only needs the head row's invoice number.
        Dim xml As String = New InvoiceData().CreateAnnulXML(Invoice())
        Assert.StartsWith("Az XML fájl érvényes", Validate(xml))
        Dim doc As XDocument = XDocument.Parse(xml)
        Assert.Equal(DataNs + "InvoiceAnnulment", doc.Root.Name)
        Assert.Equal("SZ-2020/0002", doc.Root.Element(DataNs + "annulmentReference").Value)
        ' The timestamp is expected to end in ".000Z", with zero milliseconds and UTC.
        Assert.EndsWith(".000Z", doc.Root.Element(DataNs + "annulmentTimestamp").Value)
        Assert.Equal("ERRATIC_DATA", doc.Root.Element(DataNs + "annulmentCode").Value)
    End Sub

    <Fact>
    Public Sub OldInvoiceSerializesItsExchangeAndItsAnnulment()
        Dim file As String = SavedDictionary()
        Dim old As New Invoice
        old.LoadInvoiceDictionary(file)
        ' Invoice is compared by local names only, so the test does not check which namespace its
        ' output uses.
        Dim doc As XDocument = XDocument.Parse(old.CreateInvoiceXML(Invoice()))
        Assert.Equal("Invoice", doc.Root.Name.LocalName)
        Assert.Equal("invoiceExchange", CType(doc.Root.FirstNode, XElement).Name.LocalName)
        Assert.Equal(3, doc.Descendants().Count(Function(e) e.Name.LocalName = "line"))
        Assert.Equal("Eladó Kft.", doc.Descendants().Single(Function(e) e.Name.LocalName = "supplierName").Value)
        Assert.Equal(2, doc.Descendants().Count(Function(e) e.Name.LocalName = "summaryByVatRate"))
        ' Unlike InvoiceData, the zero-rate line here keeps its plain "0" percentage instead of an
        ' exemption.
        Assert.Equal({"0.27", "0.27", "0"}, doc.Descendants().Where(Function(e) e.Name.LocalName = "lineVatRate").Select(Function(e) CType(e.FirstNode, XElement).Value))
        doc = XDocument.Parse(New Invoice(OperationType.ANNUL).CreateAnnulXML(Invoice()))
        Assert.Equal("SZ-2020/0002", doc.Descendants().Single(Function(e) e.Name.LocalName = "annulmentReference").Value)
        IO.File.Delete(file) : IO.File.Delete(file.Replace(".xml", ".xsd"))
    End Sub
End Class
