' Windows form for viewing an XML invoice or an XSD schema as a tree and building a path
' dictionary from it. The first toolbar button sends a chosen file to XMLTreeDisplay or
' XSDTreeDisplay, which fill TreeView1. Right-clicking a node opens a menu that can copy, delete
' or expand nodes, or walk the selected subtree's leaves into dt. dt is a two-column table of
' dotted paths and user-entered field names, edited in DataGridView1. The second and third buttons
' load or save either the tree or the dictionary, depending on which tab is selected, and nodepath
' is the working buffer shared by the path builders.
Imports System.IO
Imports System.Xml.Serialization
Imports System.Text
Imports System.Drawing
Imports System.Xml.Schema

Public Class frmViewer
#Region "declarations"
    ''' <summary>
    ''' Accumulates one dotted path at a time in GetParent and iterateNode; each resets it to empty
    ''' after adding a row, so no path leaks into the next leaf.
    ''' </summary>
    Private nodepath As String = String.Empty
    ''' <summary>
    ''' The dictionary table shared by every tab: one row per path, with FieldName left empty for
    ''' the user to fill in the grid.
    ''' </summary>
    Private dt As New DataTable
    Private sb As New StringBuilder
#End Region
#Region "dictname property"
    ''' <summary>
    ''' Backing value for dictname; it is kept but only read at the moment it is set.
    ''' </summary>
    Private dictnamefield As String = String.Empty
    Public WriteOnly Property dictname() As String
        Set(ByVal value As String)
            dictnamefield = value
            ' Assigning the property loads that file into dt at once, appending to rows already
            ' present, and switches the form to the dictionary tab.
            GetSzotarXml(dictnamefield)
        End Set
    End Property
#End Region
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        dt.Columns.Add("QualifyedPath", GetType(String))
        dt.Columns.Add("FieldName", GetType(String))
        ' ReadXml and WriteXml match rows by this table name, so files saved by
        ' ToolStripButton3_Click read back into the same table.
        dt.TableName = "InvoiceDictionary"

    End Sub

    ''' <summary>
    ''' Fills TreeView1 from an invoice XML or a saved tree file, then binds dt to the grid; any
    ''' load error is shown in a message box and the wait cursor is restored in Finally.
    ''' </summary>
    Private Sub XMLTreeDisplay(ByVal XMLFileName As Object)

        Try
            TabPage1.Text = "XML szerkezet"
            Me.Cursor = Cursors.WaitCursor
            ' A path containing "ITreeView" is read as a saved tree file, not as an invoice. The
            ' default names in ToolStripButton2_Click and ToolStripButton3_Click match this, so
            ' renaming those files changes which loader runs.
            If XMLFileName.ToString.Contains("ITreeView") Then
                TreeView1.Nodes.Clear()
                Dim treeSerializer As New TreeViewSerializer
                treeSerializer.LoadXmlFileInTreeView(Me.TreeView1, XMLFileName)
            Else
                Dim xmlDoc As New Xml.XmlDocument
                ' With no resolver, external DTDs and entities referenced by the document are not
                ' fetched.
                xmlDoc.XmlResolver = Nothing
                xmlDoc.Load(XMLFileName)

                TreeView1.Nodes.Clear()

                TreeView1.Nodes.Add(New TreeNode(xmlDoc.DocumentElement.Name))
                Dim tNode As TreeNode = TreeView1.Nodes(0)
                addTreeNode(xmlDoc.DocumentElement, tNode)
            End If
            TreeView1.ExpandAll()
            ' Binding dt raises DataSourceChanged only when the source actually changes, so the
            ' widths are set again below to 400 and 100.
            DataGridView1.DataSource = dt
            DataGridView1.Columns(0).Width = 400
            DataGridView1.Columns(1).Width = 100

        Catch ex As Xml.XmlException
            MessageBox.Show(ex.Message)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Recursively mirrors the XML under xmlNode into treeNode, adding one tree node per child
    ''' before descending. A leaf text node is then folded into its parent's text, so
    ''' &lt;Name&gt;John&lt;/Name&gt; ends up as a single node reading "Name : John".
    ''' </summary>
    Private Sub addTreeNode(ByVal xmlNode As Xml.XmlNode, ByVal treeNode As TreeNode)

        Dim xNode As Xml.XmlNode
        Dim tNode As TreeNode
        Dim xNodeList As Xml.XmlNodeList
        Dim nNode As Integer
        ' Elements always take this branch, even with no children; only non-element leaves such as
        ' text or comments reach the Else.
        If xmlNode.HasChildNodes OrElse TypeOf xmlNode Is Xml.XmlElement Then
            xNodeList = xmlNode.ChildNodes
            For nNode = 0 To xNodeList.Count - 1
                xNode = xmlNode.ChildNodes(nNode)
                treeNode.Nodes.Add(New TreeNode(xNode.Name))
                tNode = treeNode.Nodes(treeNode.Nodes.Count - 1)

                addTreeNode(xNode, tNode)
            Next
        Else
            With treeNode.Parent
                ' The parent receives the text leaf's OuterXml; an empty element keeps its own node.
                .Text &= " : " & xmlNode.OuterXml.Trim
            End With
            treeNode.Remove()
        End If
    End Sub

    ''' <summary>
    ''' Builds a dotted path by walking parent nodes upward and prepending each name until it
    ''' reaches a node named Invoice; that path is then added to dt once. For Name under Supplier
    ''' under Invoice, nodepath goes "Name", then "Supplier.Name", and that row is added.
    ''' </summary>
    Public Sub GetParent(ByVal xmlnode As Xml.XmlNode)
        If xmlnode.Name = "Invoice" Then

            ' Duplicate paths are skipped, so a repeating element yields a single dictionary row.
            Dim exists As Boolean = dt.AsEnumerable().Where(Function(c) c.Field(Of String)("QualifyedPath").Equals(nodepath)).Count > 0
            If Not exists Then
                dt.Rows.Add(nodepath, "")
            Else
            End If

            ' The Invoice node itself is not part of the path.
            nodepath = String.Empty
        Else
            nodepath = xmlnode.Name + IIf(String.IsNullOrEmpty(nodepath), nodepath, "." + nodepath)
            GetParent(xmlnode.ParentNode)
        End If
    End Sub

    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        Dim dlg As New OpenFileDialog
        dlg.Title = "Open XML Document"
        dlg.Filter = "XSD fájl (*.xsd)|*.xsd| XML fájl(*.xml)|*.xml"
        ' The first filter entry is XSD, so the dialog opens filtered to schemas.
        dlg.FileName = Application.StartupPath & "\\..\\..\\example.xml"

        If dlg.ShowDialog = DialogResult.OK Then
            ' Only names ending in XML, case ignored, go to the XML loader; every other choice is
            ' treated as a schema.
            If dlg.FileName.ToUpper.EndsWith("XML") Then
                XMLTreeDisplay(dlg.FileName)
            Else
                XSDTreeDisplay(dlg.FileName)
            End If
        End If
    End Sub

    Private Sub frmViewer_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Width = 1024
    End Sub

    ''' <summary>
    ''' Reads test.xsd from the working directory and writes, for each restriction whose base is
    ''' ENUMTYPE, the grandparent's name attribute and then every child's value attribute to the
    ''' console.
    ''' </summary>
    Private Sub ReadXSD()
        Dim xDoc As New System.Xml.XmlDocument
        xDoc.XmlResolver = Nothing
        xDoc.Load("test.xsd")

        Dim nsMgr As New Xml.XmlNamespaceManager(xDoc.NameTable)
        nsMgr.AddNamespace("xsd", "http://www.w3.org/2001/XMLSchema")
        Dim Elements As System.Xml.XmlNodeList
        Elements = xDoc.SelectNodes( _
        "//xsd:restriction[@base=" & Chr(34) & "ENUMTYPE" & Chr(34) & "]", nsMgr)
        For Each Element As Xml.XmlNode In Elements
            Console.WriteLine("Element " & Element.ParentNode.ParentNode.Attributes.GetNamedItem("name").Value)
            For Each Element2 As Xml.XmlNode In Element.ChildNodes
                Console.WriteLine("  " & Element2.Attributes.GetNamedItem("value").Value)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Writes each enumeration facet value of a simple type restricted by facets to the console;
    ''' any other kind of type prints nothing.
    ''' </summary>
    Public Sub ListEnumerations(ByVal schemaType As System.Xml.Schema.XmlSchemaType)
        If TypeOf schemaType Is XmlSchemaSimpleType Then
            Dim simpleType As XmlSchemaSimpleType = CType(schemaType, XmlSchemaSimpleType)
            If TypeOf simpleType.Content Is XmlSchemaSimpleTypeRestriction Then
                Dim restriction As XmlSchemaSimpleTypeRestriction = CType(simpleType.Content, XmlSchemaSimpleTypeRestriction)
                For Each facet As XmlSchemaFacet In restriction.Facets
                    If TypeOf facet Is XmlSchemaEnumerationFacet Then
                        Dim enumeration As XmlSchemaEnumerationFacet = CType(facet, XmlSchemaEnumerationFacet)
                        Console.WriteLine("Enumeration value is ""{0}""", enumeration.Value)
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Compiles the schema together with whatever it includes or imports, then gives each schema in
    ''' the set its own root node named after its file. Validation problems are reported through
    ''' ValidationCallback; an exception leaves the existing tree unchanged.
    ''' </summary>
    Public Sub XSDTreeDisplay(ByVal XSDFilename As String)
        TabPage1.Text = "XSD szerkezet"

        'Create the XmlSchemaSet class.
        Dim xss As New XmlSchemaSet()
        AddHandler xss.ValidationEventHandler, AddressOf ValidationCallback

        Try
            'Add the schema to the collection.
            xss.Add(Nothing, XSDFilename)
            'Compile the schemas.
            xss.Compile()
        Catch ex As Exception
            ' A file that is not XML is reported as the XML loader does, and the tree is kept.
            MessageBox.Show(ex.Message)
            Exit Sub
        End Try

        Me.TreeView1.Nodes.Clear()

        'Loop through each XmlSchema in the XmlSchemaSet.
        Dim schema As XmlSchema
        For Each schema In xss.Schemas
            'Get a Uri object for each schema and create a main node for each XSD.
            Dim url As New Uri(schema.SourceUri)
            Dim mainNode As New TreeNode(System.IO.Path.GetFileName(url.LocalPath))
            Me.TreeView1.Nodes.Add(mainNode)

            'Traverse the schema's SOM and populate the TreeView.
            TraverseSOM(schema, mainNode)
        Next schema
    End Sub

    Private Sub ValidationCallback(ByVal sender As Object, ByVal args As ValidationEventArgs)
        If args.Severity = XmlSeverityType.Warning Then
            MessageBox.Show("WARNING: " & args.Message)
        ElseIf args.Severity = XmlSeverityType.Error Then
            MessageBox.Show("ERROR: " & args.Message)
        End If
    End Sub

    ''' <summary>
    ''' Only global elements of the schema are walked; their content is reached through
    ''' ProcessElement.
    ''' </summary>
    Private Sub TraverseSOM(ByVal Schema As XmlSchema, ByVal tnode As TreeNode)

        'Add each element and element content node
        Dim EnumElements As IEnumerator = Schema.Elements.Values.GetEnumerator
        ' Never assigned, so it holds the default Color, which is Empty, and top-level nodes keep
        ' the tree's colour.
        Dim color As Color

        While EnumElements.MoveNext
            Dim elem As XmlSchemaElement = EnumElements.Current
            ProcessElement(elem, tnode, color)
        End While
        Me.TreeView1.ExpandAll()
    End Sub

    ''' <summary>
    ''' Adds one node for a schema element, with its documentation as Tag and tooltip, regular font
    ''' when minOccurs is 0, "[]" when maxOccurs exceeds 1 (unbounded included), and colour when it
    ''' comes from a choice.
    ''' </summary>
    Private Sub ProcessElement(ByVal elem As XmlSchemaElement, ByVal treenode As TreeNode, Optional ByVal color As Color = Nothing)
        If elem.ElementSchemaType.GetType Is GetType(XmlSchemaComplexType) Then
            Dim complex As XmlSchemaComplexType = CType(elem.ElementSchemaType, XmlSchemaComplexType)
            ' This loop over attribute uses has an empty body, so attributes do not appear in the
            ' tree.
            For Each item As DictionaryEntry In complex.AttributeUses
            Next
            Dim newnode As New TreeNode(elem.Name)
            If Not elem.Annotation Is Nothing Then
                newnode.Tag = getAnnotation(elem.Annotation)
                newnode.ToolTipText = newnode.Tag
            End If

            'set Font to regular for optional elements :)
            If elem.MinOccurs = 0 Then newnode.NodeFont = New Drawing.Font(TreeView1.Font, FontStyle.Regular)
            If Not color.IsEmpty Then newnode.ForeColor = color

            If elem.MaxOccurs > 1 Then
                newnode.Text &= "[]"
            End If
            treenode.Nodes.Add(newnode)

            ' Children are drawn with Color.Empty, so the red of a choice marks only its direct
            ' items and not their descendants.
            ProcessSchemaObject(complex.ContentTypeParticle, newnode, Drawing.Color.Empty)

        Else
            'Simple Type
            Dim simplenode As XmlSchemaSimpleType = CType(elem.ElementSchemaType, XmlSchemaSimpleType)
            Dim newnode As New TreeNode(elem.Name)
            If Not elem.Annotation Is Nothing Then
                newnode.Tag = getAnnotation(elem.Annotation)
                newnode.ToolTipText = newnode.Tag
            End If

            ' List and union types have no restriction content, so their tooltip gets no type or
            ' facet lines.
            Dim restriction As XmlSchemaSimpleTypeRestriction = TryCast(simplenode.Content, XmlSchemaSimpleTypeRestriction)

            If Not restriction Is Nothing Then
                ' A built-in type shows its own datatype class name, with its leading "Datatype_"
                ' removed.
                If restriction.BaseTypeName.Name = "anySimpleType" OrElse simplenode.QualifiedName.Namespace = XmlSchema.Namespace Then
                    newnode.ToolTipText &= "[" & elem.ElementType.GetType.Name.Replace("Datatype_", "") & "]"

                Else
                    ' A derived simple type shows its base type name instead, e.g. [string] for a
                    ' restriction of xs:string.
                    newnode.ToolTipText &= "[" & restriction.BaseTypeName.Name & "]"
                End If
                If Not elem.DefaultValue Is Nothing Then
                    newnode.ToolTipText &= " : " & elem.DefaultValue & vbCrLf
                Else
                    newnode.ToolTipText &= vbCrLf
                End If
                ' The facet lines follow the type line, e.g. "[string]" then "MaxLength:50".
                newnode.ToolTipText &= getRestriction(restriction.Facets)
            End If

            'set Font to regular for optional elements :)
            If elem.MinOccurs = 0 Then newnode.NodeFont = New Drawing.Font(TreeView1.Font, FontStyle.Regular)
            If Not color.IsEmpty Then newnode.ForeColor = color

            If elem.MaxOccurs > 1 Then
                newnode.Text &= "[]"
            End If

            treenode.Nodes.Add(newnode)
        End If
    End Sub

    ''' <summary>
    ''' Dispatch compares exact runtime types, so schema objects other than element, choice and
    ''' sequence (any, group references and so on) add nothing to the tree.
    ''' </summary>
    Private Sub ProcessSchemaObject(ByVal obj As XmlSchemaObject, ByVal treenode As TreeNode, Optional ByVal color As Color = Nothing)
        If obj.GetType Is GetType(XmlSchemaElement) Then
            ProcessElement(CType(obj, XmlSchemaElement), treenode, color)
        End If

        If obj.GetType Is GetType(XmlSchemaChoice) Then
            ProcessChoice(CType(obj, XmlSchemaChoice), treenode)
        End If

        If obj.GetType Is GetType(XmlSchemaSequence) Then
            ProcessSequence(CType(obj, XmlSchemaSequence), treenode)
        End If

    End Sub

    Private Sub ProcessChoice(ByVal choice As XmlSchemaChoice, ByVal treenode As TreeNode)
        ' Items of a choice are drawn in red, marking alternatives.
        ProcessItemCollection(choice.Items, treenode, Color.Red)
    End Sub

    Private Sub ProcessItemCollection(ByVal objs As XmlSchemaObjectCollection, ByVal treenode As TreeNode, Optional ByVal color As Color = Nothing)
        Dim enumobjs As XmlSchemaObjectEnumerator = objs.GetEnumerator

        While enumobjs.MoveNext
            ProcessSchemaObject(enumobjs.Current, treenode, color)
        End While
    End Sub

    Private Sub ProcessSequence(ByVal sequence As XmlSchemaSequence, ByVal treenode As TreeNode)
        ' No colour is passed, so sequence items use the default, which is Empty.
        ProcessItemCollection(sequence.Items, treenode)
    End Sub

    ''' <summary>
    ''' Joins the inner text of every documentation node, one line each, for the node's tooltip;
    ''' appinfo items are skipped.
    ''' </summary>
    Private Function getAnnotation(ByVal Annotation As XmlSchemaAnnotation) As String
        Dim s As String = String.Empty
        Dim enumitems As XmlSchemaObjectEnumerator = Annotation.Items.GetEnumerator
        While enumitems.MoveNext
            Dim doc As XmlSchemaDocumentation = TryCast(enumitems.Current, XmlSchemaDocumentation)
            If doc Is Nothing Then Continue While
            Dim nodes As Xml.XmlNode() = doc.Markup
            For Each node As Xml.XmlNode In nodes
                s &= node.InnerText & vbCrLf
            Next node
        End While
        Return s
    End Function

    ''' <summary>
    ''' Lists enumeration facets as bare values, one per line; any other facet becomes its class
    ''' name with "XmlSchema" and "Facet" removed, e.g. XmlSchemaMaxLengthFacet with value 50 gives
    ''' "MaxLength:50".
    ''' </summary>
    Private Function getRestriction(ByVal facets As XmlSchemaObjectCollection) As String

        Dim s As String = String.Empty
        For Each obj As XmlSchemaObject In facets
            If obj.GetType Is GetType(XmlSchemaEnumerationFacet) Then
                s &= CType(obj, XmlSchemaEnumerationFacet).Value & vbCrLf
            Else
                s &= obj.GetType.Name.Replace("XmlSchema", "").Replace("Facet", "") & ":"
                s &= CType(obj, XmlSchemaFacet).Value.ToString & vbCrLf
            End If
        Next
        Return s
    End Function

    ''' <summary>
    ''' Recursively adds a tree node for xmlNode, then one child per attribute and one per child
    ''' node.
    ''' </summary>
    Private Function ConvertXmlNodeToTreeNode(ByVal xmlNode As Xml.XmlNode, _
        ByVal treenodes As TreeNodeCollection) 'convert XMLNODE to Our Custom Developed TreeNode
        Dim tn As TreeNode = treenodes.Add(xmlNode.Name)
        Select Case xmlNode.NodeType
            ' A VB Case with no statements does not fall through, so processing instructions and
            ' text nodes keep the name given at creation, such as "#text".
            Case Xml.XmlNodeType.ProcessingInstruction
            Case Xml.XmlNodeType.XmlDeclaration
                tn.Text = "<?" + xmlNode.Name + " " + xmlNode.Value + "?>"
            Case Xml.XmlNodeType.Element 'element tree node
                tn.Text = "<" + xmlNode.Name + ">"
            Case Xml.XmlNodeType.Attribute 'attribute tree node
                tn.Text = "ATTRIBUTE: " + xmlNode.Name
            Case Xml.XmlNodeType.Text
            Case Xml.XmlNodeType.CDATA
                tn.Text = xmlNode.Value
            Case Xml.XmlNodeType.Comment 'comment tree node
                tn.Text = "<!--" + xmlNode.Value + "-->"
        End Select

        If xmlNode.Attributes IsNot Nothing Then 'if xml element has attributes
            For Each xa As Xml.XmlAttribute In xmlNode.Attributes 'repeat ConvertXmlNodeToTreeNode for each attribute in xml element
                ConvertXmlNodeToTreeNode(xa, tn.Nodes)
            Next xa
        End If
        For Each xn As Xml.XmlNode In xmlNode.ChildNodes 'repeat ConvertXmlNodeToTreeNode for each element node (recurssion)
            ConvertXmlNodeToTreeNode(xn, tn.Nodes)
        Next xn
    End Function

    ''' <summary>
    ''' On the structure tab this loads a saved tree file; on the dictionary tab it replaces dt with
    ''' a dictionary file after confirming that existing rows may be overwritten.
    ''' </summary>
    Private Sub ToolStripButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton2.Click
        If TabControl1.SelectedTab Is TabPage1 Then
            OpenFileDialog1.Title = "Treeview XML kiválasztása"
            OpenFileDialog1.Filter = "XML fájl(*.xml)|*.xml"
            OpenFileDialog1.FileName = Application.StartupPath & "\ITreeView.xml"
            If OpenFileDialog1.ShowDialog = DialogResult.OK Then
                ' The check is case-sensitive, so a name ending in ".XML" is not loaded.
                If OpenFileDialog1.FileName.EndsWith("xml") Then
                    TreeView1.Nodes.Clear()
                    Dim SerzObject As New TreeViewSerializer
                    SerzObject.DeserializeTreeView(TreeView1, OpenFileDialog1.FileName)
                End If
            End If
        Else
            If dt.Rows.Count > 0 Then
                If MessageBox.Show("Felülírja a beolvasott szótár adatokat?", "", MessageBoxButtons.YesNo) = DialogResult.No Then
                    Exit Sub
                End If
            End If
            ' Rows are cleared before the dialog opens, so cancelling it leaves the dictionary
            ' empty.
            dt.Rows.Clear()
            OpenFileDialog1.Title = "Szótár XML kiválasztása"
            OpenFileDialog1.Filter = "XML fájl(*.xml)|*.xml"
            OpenFileDialog1.FileName = Application.StartupPath & "\ISzotar.xml"
            If OpenFileDialog1.ShowDialog = DialogResult.OK Then
                If OpenFileDialog1.FileName.EndsWith("xml") Then
                    GetSzotarXml(OpenFileDialog1.FileName)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Appends the file's rows to dt, shows the dictionary tab, and leaves only the save button
    ''' enabled.
    ''' </summary>
    Private Sub GetSzotarXml(ByVal filename As String)
        Using reader As New Xml.XmlTextReader(filename)
            reader.XmlResolver = Nothing
            dt.ReadXml(reader)
        End Using
        DataGridView1.DataSource = dt
        TabControl1.SelectedTab = TabPage2
        ' Changing the tab above raises SelectedIndexChanged, which sets the buttons first; these
        ' lines run after it and take precedence.
        ToolStripButton1.Enabled = False
        ToolStripButton2.Enabled = False
        ToolStripButton3.Enabled = True
    End Sub


    ''' <summary>
    ''' Saves the tree on the structure tab; otherwise writes dt's schema and data as two files.
    ''' </summary>
    Private Sub ToolStripButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton3.Click
        If TabControl1.SelectedTab Is TabPage1 Then
            SaveFileDialog1.Filter = "XML fájl|*.xml"
            SaveFileDialog1.Title = "Treeview fájl mentése"
            SaveFileDialog1.FileName = Application.StartupPath & "\ITreeView.xml"
            If SaveFileDialog1.ShowDialog = DialogResult.OK Then
                Dim SerzObject As New TreeViewSerializer
                SerzObject.SerializeTreeView(TreeView1, SaveFileDialog1.FileName)
            End If
        Else
            ' The overwrite prompt checks a fixed InvoiceDefs folder under the startup path,
            ' whatever file is chosen in the dialog that follows.
            If System.IO.File.Exists(Application.StartupPath & "\InvoiceDefs\ISzotar.xsd") OrElse System.IO.File.Exists(Application.StartupPath & "\InvoiceDefs\ISzotar.xml") Then
                If MessageBox.Show("Felülírja a mentett szótár adatokat?", "", MessageBoxButtons.YesNo) = DialogResult.No Then
                    Exit Sub
                End If
            End If
            SaveFileDialog1.Filter = "XML fájl|*.xml"
            SaveFileDialog1.Title = "Szótár fájl mentése"
            If SaveFileDialog1.ShowDialog = DialogResult.OK Then
                ' The schema goes next to the data file, e.g. ISzotar.xml gets ISzotar.xsd in the
                ' same folder.
                dt.WriteXmlSchema(System.IO.Path.ChangeExtension(SaveFileDialog1.FileName, ".xsd"), True)
                dt.WriteXml(SaveFileDialog1.FileName, True)
            End If
        End If
    End Sub

    Private Sub TreeView1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeView1.MouseUp
        'Ha jobb gombot nyomtak kivákasztjuk az adott elemet a fánál és felhozzuk a kontextusmenüt
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim ClickPoint As Point = New Point(e.X, e.Y)
            Dim ClickedNode As TreeNode = TreeView1.GetNodeAt(ClickPoint)

            If Not ClickedNode Is Nothing Then
                ' Schema root nodes (text containing ".xsd") and leaves get the menu with its
                ' first three items hidden.
                If ClickedNode.Text.ToLower.Contains(".xsd") OrElse ClickedNode.GetNodeCount(False) = 0 Then
                    Me.ContextMenuStrip1.Items(0).Visible = False
                    Me.ContextMenuStrip1.Items(1).Visible = False
                    Me.ContextMenuStrip1.Items(2).Visible = False
                Else
                    Me.ContextMenuStrip1.Items(0).Visible = True
                    Me.ContextMenuStrip1.Items(1).Visible = True
                    Me.ContextMenuStrip1.Items(2).Visible = True
                End If
                ' The selection is moved to the clicked node because the menu handlers act on
                ' SelectedNode.
                m_OldSelectNode = TreeView1.SelectedNode
                TreeView1.SelectedNode = ClickedNode
                ContextMenuStrip1.Show(TreeView1, ClickPoint)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Holds the node that was selected before the last right-click.
    ''' </summary>
    Private m_OldSelectNode As TreeNode

    Private Sub NodeMásolásToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NodeMásolásToolStripMenuItem.Click
        ' The clone carries the whole subtree, and TreeView2's previous content is replaced by it.
        Dim CopyNode As TreeNode = DirectCast(TreeView1.SelectedNode.Clone(), TreeNode)
        TreeView2.Nodes.Clear()
        TreeView2.Nodes.Add(CopyNode)
        TreeView2.ExpandAll()
    End Sub
    Private Sub NodeTörlésToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NodeTörlésToolStripMenuItem.Click
        If TreeView1.SelectedNode Is Nothing Then Exit Sub
        TreeView1.SelectedNode.Remove()
    End Sub
    ''' <summary>
    ''' Rebuilds dt from the leaves under the selected node after confirming that existing rows may
    ''' be overwritten; with nothing selected the table is left empty.
    ''' </summary>
    Private Sub SzótárGenerálásToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SzótárGenerálásToolStripMenuItem.Click
        If dt.Rows.Count > 0 Then
            If MessageBox.Show("Felülírja az eddigi szótár adatokat?", "", MessageBoxButtons.YesNo) = DialogResult.No Then
                Exit Sub
            End If
        End If
        dt.Rows.Clear()
        If TreeView1.SelectedNode Is Nothing Then Exit Sub
        nodepath = String.Empty
        iterateNode(TreeView1.SelectedNode)
        DataGridView1.DataSource = dt
        TabControl1.SelectedTab = TabPage2
    End Sub
    ''' <summary>
    ''' Adds one dictionary row per leaf below treeNode, skipping paths already present.
    ''' </summary>
    Private Sub iterateNode(ByVal treeNode As TreeNode)
        If treeNode.GetNodeCount(False) > 0 Then
            For Each childnode As TreeNode In treeNode.Nodes
                iterateNode(childnode)
            Next
        Else
            ' FullPath uses the backslash separator, so this turns e.g.
            ' "example.xsd\Invoice\Supplier\Name" into "example.xsd.Invoice.Supplier.Name".
            nodepath = treeNode.FullPath.Replace("\", ".")
            ' The path is cut so it starts at the selected node: with Invoice selected,
            ' ".Invoice." is found at index 11 and the substring from 12 is
            ' "Invoice.Supplier.Name". If the text is not found, IndexOf returns -1 and the full
            ' path is kept.
            nodepath = nodepath.Substring(nodepath.IndexOf("." & TreeView1.SelectedNode.Text & ".") + 1)
            'Ha idáig van kijelölve a fa (pl a longlines elem nem kell a nodepath-be.)
            If nodepath.IndexOf(" : ") > 0 Then
                ' Leaves from the XML loader read like "Name : John", so the value part is dropped
                ' and only the path remains.
                nodepath = Strings.Left(nodepath, nodepath.IndexOf(" : "))
            End If

            Dim exists As Boolean = dt.AsEnumerable().Where(Function(c) c.Field(Of String)("QualifyedPath").Equals(nodepath)).Count > 0
            If Not exists Then
                dt.Rows.Add(nodepath, "")
            Else
            End If
            nodepath = String.Empty
        End If
    End Sub

    ''' <summary>
    ''' The structure tab enables all three buttons; the dictionary tab disables opening files and
    ''' enables save only while dt has rows.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        If TabControl1.SelectedTab Is TabPage1 Then
            ToolStripButton1.Enabled = True
            ToolStripButton2.Enabled = True
            ToolStripButton3.Enabled = True
        End If

        If TabControl1.SelectedTab Is TabPage2 Then
            ToolStripButton1.Enabled = False
            ToolStripButton2.Enabled = True
            If dt.Rows.Count > 0 Then ToolStripButton3.Enabled = True Else ToolStripButton3.Enabled = False
        End If
    End Sub
    Private Sub DataGridView1_DataSourceChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridView1.DataSourceChanged
        DataGridView1.Columns(0).Width = 800
        DataGridView1.Columns(1).Width = 100
        ' Paths are fixed; only the FieldName column can be edited in the grid.
        DataGridView1.Columns(0).ReadOnly = True
        DataGridView1.Columns(1).ReadOnly = False
    End Sub
    Private Sub MindetÖsszecsukToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MindetÖsszecsukToolStripMenuItem.Click
        TreeView1.CollapseAll()
    End Sub

    Private Sub MindetKinyitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MindetKinyitToolStripMenuItem.Click
        TreeView1.ExpandAll()
    End Sub

    Private Sub KiválaszottÖsszecsukToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KiválaszottÖsszecsukToolStripMenuItem.Click
        TreeView1.SelectedNode.Collapse()
    End Sub

    Private Sub KiválasztottKinyitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KiválasztottKinyitToolStripMenuItem.Click
        TreeView1.SelectedNode.ExpandAll()
    End Sub

    Private Sub ToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem2.Click
        Dim p As New PrintHelper
        ' Hands TreeView1 to PrintHelper for a print preview titled "Structure".
        p.PrintPreviewTree(TreeView1, "Structure")
    End Sub

End Class
