Imports System.Drawing
Imports System.Drawing.Printing

''' <summary>
''' Prints a TreeView's expanded nodes as indented lines, shown first in a print preview.
''' </summary>
Public Class PrintHelper

    ''' <summary>
    ''' Each entry pairs a depth with its node, in the order the lines are printed. PrintPreviewTree
    ''' rebuilds the list on each call.
    ''' </summary>
    Private ReadOnly lines As New List(Of KeyValuePair(Of Integer, TreeNode))
    ''' <summary>
    ''' This is the index of the first line for the next page. It survives between PrintPage calls
    ''' and so carries the page breaks.
    ''' </summary>
    Private nextLine As Integer
    Private title As String

    Public Sub PrintPreviewTree(ByVal treeView As TreeView, ByVal title As String)
        Me.title = title
        lines.Clear()
        For Each node As TreeNode In treeView.Nodes
            AddLines(node, 0)
        Next
        Using document As New PrintDocument With {.DocumentName = title}
            AddHandler document.BeginPrint, Sub(sender, e) nextLine = 0
            AddHandler document.PrintPage, AddressOf PrintPage
            Using preview As New PrintPreviewDialog With {.Document = document, .Width = 800, .Height = 600}
                preview.ShowDialog()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' The walk is depth first and takes children only of expanded nodes, so a collapsed node
    ''' prints as one line and its subtree not at all.
    ''' </summary>
    Private Sub AddLines(ByVal node As TreeNode, ByVal level As Integer)
        lines.Add(New KeyValuePair(Of Integer, TreeNode)(level, node))
        If node.IsExpanded Then
            For Each child As TreeNode In node.Nodes
                AddLines(child, level + 1)
            Next
        End If
    End Sub

    Private Sub PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        Dim y As Single = e.MarginBounds.Top
        Using titleFont As New Font(FontFamily.GenericSansSerif, 12, FontStyle.Bold), textFont As New Font(FontFamily.GenericSansSerif, 9)
            e.Graphics.DrawString(title, titleFont, Brushes.Black, e.MarginBounds.Left, y)
            ' The title takes twice its font's height on every page.
            y += titleFont.GetHeight(e.Graphics) * 2
            ' A line is placed only if it fits whole above the bottom margin. The row height comes
            ' from the 9-point font, whatever font the node is drawn in.
            While nextLine < lines.Count AndAlso y + textFont.GetHeight(e.Graphics) <= e.MarginBounds.Bottom
                Dim line As KeyValuePair(Of Integer, TreeNode) = lines(nextLine)
                Dim color As Color = If(line.Value.ForeColor.IsEmpty, Color.Black, line.Value.ForeColor)
                Using brush As New SolidBrush(color)
                    ' The indent is 20 per level, so depth 2 starts 40 right of the left margin. A
                    ' node without its own font uses the TreeView's font.
                    e.Graphics.DrawString(line.Value.Text, If(line.Value.NodeFont, line.Value.TreeView.Font), brush, e.MarginBounds.Left + line.Key * 20, y)
                End Using
                y += textFont.GetHeight(e.Graphics)
                nextLine += 1
            End While
        End Using
        ' True makes the print system call PrintPage again for another page.
        e.HasMorePages = nextLine < lines.Count
    End Sub
End Class
