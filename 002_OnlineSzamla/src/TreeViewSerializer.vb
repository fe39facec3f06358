Imports System.Drawing
Imports System.Xml

''' <summary>
''' Saves a TreeView's nodes to an XML file and loads them back: text, tag, tooltip, font and colour.
''' </summary>
Public Class TreeViewSerializer

    ''' <summary>
    ''' The file holds a TreeView root with one nested node element per TreeNode, so the XML nesting
    ''' mirrors the tree.
    ''' </summary>
    Public Sub SerializeTreeView(ByVal treeView As TreeView, ByVal fileName As String)
        Dim document As New XmlDocument
        document.AppendChild(document.CreateXmlDeclaration("1.0", "utf-8", Nothing))
        Dim root As XmlElement = document.CreateElement("TreeView")
        document.AppendChild(root)
        For Each node As TreeNode In treeView.Nodes
            WriteNode(document, root, node)
        Next
        document.Save(fileName)
    End Sub

    Private Sub WriteNode(ByVal document As XmlDocument, ByVal parent As XmlElement, ByVal node As TreeNode)
        Dim element As XmlElement = document.CreateElement("node")
        element.SetAttribute("text", node.Text)
        ' Tag is saved through ToString, so it loads back as a String whatever its original type.
        If node.Tag IsNot Nothing Then element.SetAttribute("tag", node.Tag.ToString())
        If Not String.IsNullOrEmpty(node.ToolTipText) Then element.SetAttribute("tooltip", node.ToolTipText)
        ' The invariant form keeps the font text the same under every culture, so ReadNode can
        ' parse it back.
        If node.NodeFont IsNot Nothing Then element.SetAttribute("font", New FontConverter().ConvertToInvariantString(node.NodeFont))
        ' ToHtml gives a name for known colours and #RRGGBB otherwise, dropping alpha. FromHtml
        ' reads both forms.
        If Not node.ForeColor.IsEmpty Then element.SetAttribute("color", ColorTranslator.ToHtml(node.ForeColor))
        parent.AppendChild(element)
        For Each child As TreeNode In node.Nodes
            WriteNode(document, element, child)
        Next
    End Sub

    Public Sub DeserializeTreeView(ByVal treeView As TreeView, ByVal fileName As String)
        ' With no resolver, external DTDs and entities named in the file are not fetched.
        Dim document As New XmlDocument With {.XmlResolver = Nothing}
        ' The file is loaded before the tree is cleared, so a file that fails to load leaves the
        ' current nodes in place.
        document.Load(fileName)
        ' Redrawing is held until EndUpdate, so the tree is not repainted for each added node.
        treeView.BeginUpdate()
        treeView.Nodes.Clear()
        ' SelectNodes matches only the root's direct node children. Deeper nodes come through
        ' ReadNode's recursion.
        For Each element As XmlElement In document.DocumentElement.SelectNodes("node")
            treeView.Nodes.Add(ReadNode(element))
        Next
        treeView.EndUpdate()
    End Sub

    ''' <summary>
    ''' The XML loader of frmViewer hands a saved tree file (a name holding "ITreeView") to this.
    ''' </summary>
    Public Sub LoadXmlFileInTreeView(ByVal treeView As TreeView, ByVal fileName As String)
        ' This loads exactly as DeserializeTreeView does and replaces all the tree's nodes.
        DeserializeTreeView(treeView, fileName)
    End Sub

    Private Function ReadNode(ByVal element As XmlElement) As TreeNode
        Dim node As New TreeNode(element.GetAttribute("text"))
        ' Attributes that were not saved are skipped, so those properties keep a new node's
        ' defaults.
        If element.HasAttribute("tag") Then node.Tag = element.GetAttribute("tag")
        If element.HasAttribute("tooltip") Then node.ToolTipText = element.GetAttribute("tooltip")
        If element.HasAttribute("font") Then node.NodeFont = CType(New FontConverter().ConvertFromInvariantString(element.GetAttribute("font")), Font)
        If element.HasAttribute("color") Then node.ForeColor = ColorTranslator.FromHtml(element.GetAttribute("color"))
        ' The recursion rebuilds each subtree in file order, which is the order WriteNode wrote
        ' it.
        For Each child As XmlElement In element.SelectNodes("node")
            node.Nodes.Add(ReadNode(child))
        Next
        Return node
    End Function
End Class
