' Shows a file-system tree with owner-drawn, three-state checkboxes, keeping each node's check
' state, kind and absolute path in its Tag as a CustomNodeState. Folders load lazily: a blank
' placeholder child marks an unloaded folder, and TVExpand swaps it for real entries from
' FillTreeNode when the node expands, then copies the parent's check state down. A check click
' goes through OnBeforeCheck to CheckCange, which flips the node, pushes the new state to all
' loaded descendants and recomputes the ancestors from their children. MarkiereAlleNodes restores
' checks from a list of paths, expanding along each path as it goes.
Imports System.Windows.Forms.VisualStyles

Public Class CustomTreeView
    Inherits TreeView

    ''' <summary>
    ''' This is a value type, so the boxed copy in Tag cannot be changed in place. Every update in
    ''' this class builds a new instance, copies the two unchanged fields from the old Tag and
    ''' assigns it back; a field left uncopied would fall back to its default.
    ''' </summary>
    Public Structure CustomNodeState
        Dim CNodeState As NodeState
        Dim Ccheckstate As CheckState
        Dim AbsolutPath As String
    End Structure

    ''' <summary>
    ''' OnDrawNode chooses the drive, folder or document icon from this value, and only Datei nodes
    ''' are drawn without the expander and connector lines. FillTreeNode sets Verzeichnis or Datei
    ''' by the entry's Directory attribute.
    ''' </summary>
    Public Enum NodeState
        Laufwerk = 0
        Verzeichnis = 1
        Datei = 2
    End Enum

    Public Sub New()
        ' With OwnerDrawAll the base control paints nothing itself, so OnDrawNode must draw the
        ' lines, expander, checkbox, icon and text of every node.
        DrawMode = TreeViewDrawMode.OwnerDrawAll
    End Sub

    ''' <summary>
    ''' Each entry is a path split on the system's directory separator, for example "C:\Data\a.txt".
    ''' The first segment is matched against top-level node text with and without a trailing
    ''' separator, so "C:" also finds "C:\", and "" finds "/". Entries whose root is not found are
    ''' skipped.
    ''' </summary>
    Public Sub MarkiereAlleNodes(PATHARR() As String)
        If PATHARR Is Nothing Then Exit Sub
        For Each s As String In PATHARR
            ' Only the first segment is used here; for example, "C:\Data\a.txt" gives "C:", and
            ' the remaining segments go to MarkiereAlleNodesR below.
            Dim actpath As String = s.Split(IO.Path.DirectorySeparatorChar)(0)
            Dim znode As TreeNode = Nothing
            znode = FindNode(actpath, Me.Nodes)
            If znode Is Nothing Then
                znode = FindNode(actpath + IO.Path.DirectorySeparatorChar, Me.Nodes)
            End If
            If znode IsNot Nothing Then
                ' A single segment, or any empty segment after the root (as in "C:\", which splits
                ' into "C:" and ""), checks the root node and all loaded nodes below it.
                If s.Split(IO.Path.DirectorySeparatorChar).GetUpperBound(0) = 0 Or s.Split(IO.Path.DirectorySeparatorChar).Skip(1).Contains("") = True Then
                    Dim CustSt As New CustomNodeState()
                    CustSt.Ccheckstate = CheckState.Checked
                    CustSt.AbsolutPath = CType(znode.Tag, CustomNodeState).AbsolutPath
                    CustSt.CNodeState = CType(znode.Tag, CustomNodeState).CNodeState
                    znode.Tag = CustSt
                    Me.Invalidate(znode.Bounds)

                    CheckAlleUnterhalb(znode)

                Else
                    ' Ancestors on the path are set straight to Indeterminate and are not
                    ' recomputed from their children, so the stored states come directly from the
                    ' path list.
                    Dim CustSt As New CustomNodeState()
                    CustSt.Ccheckstate = CheckState.Indeterminate
                    CustSt.AbsolutPath = CType(znode.Tag, CustomNodeState).AbsolutPath
                    CustSt.CNodeState = CType(znode.Tag, CustomNodeState).CNodeState
                    znode.Tag = CustSt
                    Me.Invalidate(znode.Bounds)

                    ' ns holds the segments after the root. For "C:\Data\a.txt" the split has
                    ' upper bound 2, so ns gets two slots and ConstrainedCopy fills them with
                    ' "Data" and "a.txt", starting from source index 1.
                    Dim ns(s.Split(IO.Path.DirectorySeparatorChar).GetUpperBound(0) - 1) As String
                    Array.ConstrainedCopy(s.Split(IO.Path.DirectorySeparatorChar), 1, ns, 0, (s.Split(IO.Path.DirectorySeparatorChar).GetUpperBound(0)))

                    ' The root's children must be loaded before the recursion can find "Data"
                    ' among them, because FindNode only searches nodes already in the tree.
                    TVExpand(znode)
                    MarkiereAlleNodesR(ns, znode)

                End If

            End If
        Next

    End Sub

    ''' <summary>
    ''' Walks one level per call by looking up PATHARR(0) among nn's loaded children. The match is
    ''' set to Checked if it is the last segment; otherwise it is set to Indeterminate, expanded and
    ''' recursed into with the remaining segments. A segment with no match silently ends that path,
    ''' leaving the ancestors already marked Indeterminate.
    ''' </summary>
    Private Sub MarkiereAlleNodesR(PATHARR() As String, nn As TreeNode)
        If PATHARR Is Nothing Then Exit Sub
        For Each s As String In PATHARR

            Dim actpath As String = PATHARR(0)
            Dim znode As TreeNode = Nothing
            znode = FindNode(actpath, nn.Nodes)
            If znode Is Nothing Then
                Exit For
            End If

            ' The last segment marks only that node as Checked; its loaded descendants are not
            ' touched here.
            If PATHARR.GetUpperBound(0) = 0 Then
                Dim CustSt As New CustomNodeState()
                CustSt.Ccheckstate = CheckState.Checked
                CustSt.AbsolutPath = CType(znode.Tag, CustomNodeState).AbsolutPath
                CustSt.CNodeState = CType(znode.Tag, CustomNodeState).CNodeState
                znode.Tag = CustSt
                Me.Invalidate(znode.Bounds)

                Exit Sub

            Else
                Dim CustSt As New CustomNodeState()
                CustSt.Ccheckstate = CheckState.Indeterminate
                CustSt.AbsolutPath = CType(znode.Tag, CustomNodeState).AbsolutPath
                CustSt.CNodeState = CType(znode.Tag, CustomNodeState).CNodeState
                znode.Tag = CustSt
                Me.Invalidate(znode.Bounds)

                Dim ns(PATHARR.GetUpperBound(0) - 1) As String
                Array.ConstrainedCopy(PATHARR, 1, ns, 0, (PATHARR.GetUpperBound(0)))

                TVExpand(znode)
                MarkiereAlleNodesR(ns, znode)

            End If

        Next

    End Sub


    ''' <summary>
    ''' Compares trimmed, lower-cased text against the direct children of SNodes only and returns
    ''' the first match, so "c:" matches "C:" but a deeper node is never found. Nothing means no
    ''' match.
    ''' </summary>
    Private Function FindNode(ByVal Text As String, ByVal SNodes As TreeNodeCollection) As TreeNode


        For Each CNode As TreeNode In SNodes
            If CNode.Text.ToLower.Trim = Text.ToLower.Trim Then
                Return CNode
            End If
        Next
        Return Nothing

    End Function
    ''' <summary>
    ''' The path comes from the node's AbsolutPath: the drive name, then each folder's full name
    ''' with the system's directory separator. Each subfolder gets a blank placeholder child so it
    ''' shows as expandable and is loaded on demand.
    ''' </summary>
    Private Sub FillTreeNode(ByVal dNode As TreeNode)
        ' Any exception, such as a folder that cannot be read, ends the fill silently and keeps
        ' whatever children were already added.
        Try

            Dim di As New System.IO.DirectoryInfo(CType(dNode.Tag, CustomNodeState).AbsolutPath)
            ' A path that names a file lacks the Directory attribute, so that node gets no
            ' children.
            If Not ((di.Attributes And IO.FileAttributes.Directory) <> 0) Then Exit Sub


            Dim SNode As TreeNode
            ' Folders are added before files, and each new node starts Unchecked; TVExpand
            ' afterwards copies the parent's Checked or Unchecked state onto them.
            For Each SUBS As System.IO.DirectoryInfo In di.GetDirectories
                SNode = New TreeNode(SUBS.Name)
                Dim CustSt As New CustomNodeState()
                CustSt.Ccheckstate = CheckState.Unchecked
                CustSt.AbsolutPath = SUBS.FullName
                CustSt.CNodeState = CType(IIf(((SUBS.Attributes And IO.FileAttributes.Directory) <> 0), NodeState.Verzeichnis, NodeState.Datei), Integer)
                SNode.Tag = CustSt
                dNode.Nodes.Add(SNode)
                SNode.Nodes.Add("")


            Next
            For Each SFile As System.IO.FileInfo In di.GetFiles
                SNode = New TreeNode(SFile.Name)

                Dim CustSt As New CustomNodeState()
                CustSt.Ccheckstate = CheckState.Unchecked
                CustSt.AbsolutPath = SFile.FullName
                CustSt.CNodeState = CType(IIf(((SFile.Attributes And IO.FileAttributes.Directory) <> 0), NodeState.Verzeichnis, NodeState.Datei), Integer)
                SNode.Tag = CustSt

                dNode.Nodes.Add(SNode)

            Next
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' A click moves Checked and Indeterminate to Unchecked, and Unchecked to Checked. The new
    ''' state is pushed to every loaded descendant and then the ancestors are recomputed, with
    ''' BeginUpdate and EndUpdate holding back repainting until both passes finish.
    ''' </summary>
    Private Sub CheckCange(ByVal n As System.Windows.Forms.TreeNode)

        Dim CustSt As New CustomNodeState()

        CustSt.CNodeState = CType(n.Tag, CustomNodeState).CNodeState
        CustSt.AbsolutPath = CType(n.Tag, CustomNodeState).AbsolutPath

        n.TreeView.BeginUpdate()

        Select Case CType(n.Tag, CustomNodeState).Ccheckstate
            Case CheckState.Checked
                CustSt.Ccheckstate = CheckState.Unchecked
                n.Tag = CustSt
                DeCheckAlleUnterhalb(n)
            Case CheckState.Unchecked
                CustSt.Ccheckstate = CheckState.Checked
                n.Tag = CustSt
                CheckAlleUnterhalb(n)
            Case CheckState.Indeterminate
                CustSt.Ccheckstate = CheckState.Unchecked
                n.Tag = CustSt
                DeCheckAlleUnterhalb(n)
        End Select

        BehandleAlleOberhalb(n)
        n.TreeView.EndUpdate()

    End Sub

    ''' <summary>
    ''' Sets n's parent from all of its children: Checked if every child is Checked, Unchecked if
    ''' every child is Unchecked, and Indeterminate otherwise. For example, one Checked and one
    ''' Unchecked child give Indeterminate. A top-level node has no parent, which ends the climb.
    ''' </summary>
    Private Sub BehandleAlleOberhalb(ByVal n As TreeNode)
        If n.Parent Is Nothing Then Exit Sub

        Dim Achecked As Boolean = True
        Dim Aunchecked As Boolean = True
        Dim Rchecked As Boolean = False

        For Each FNode As TreeNode In n.Parent.Nodes
            Achecked = Achecked And CType(FNode.Tag, CustomNodeState).Ccheckstate = CheckState.Checked
            Aunchecked = Aunchecked And CType(FNode.Tag, CustomNodeState).Ccheckstate = CheckState.Unchecked
        Next

        Rchecked = Not (Achecked Or Aunchecked)


        Dim CustSt As New CustomNodeState()

        CustSt.CNodeState = CType(n.Parent.Tag, CustomNodeState).CNodeState
        CustSt.AbsolutPath = CType(n.Parent.Tag, CustomNodeState).AbsolutPath

        If Rchecked Then CustSt.Ccheckstate = CheckState.Indeterminate
        If Achecked Then CustSt.Ccheckstate = CheckState.Checked
        If Aunchecked Then CustSt.Ccheckstate = CheckState.Unchecked

        n.Parent.Tag = CustSt
        Me.Invalidate(n.Parent.Bounds)

        ' Calling this for each child of the grandparent makes each call recompute the
        ' grandparent, so the update climbs one level at a time until it reaches a top-level node.
        If n.Parent.Parent Is Nothing Then Exit Sub
        For Each NNode As TreeNode In n.Parent.Parent.Nodes
            BehandleAlleOberhalb(NNode)
        Next

    End Sub

    ''' <summary>
    ''' Sets n and every loaded node below it to Unchecked and queues their repaint. Folders not yet
    ''' loaded get the state later, from TVExpand.
    ''' </summary>
    Private Sub DeCheckAlleUnterhalb(ByVal n As TreeNode)

        Dim CustSt As New CustomNodeState()

        CustSt.CNodeState = CType(n.Tag, CustomNodeState).CNodeState
        CustSt.Ccheckstate = CheckState.Unchecked
        CustSt.AbsolutPath = CType(n.Tag, CustomNodeState).AbsolutPath

        n.Tag = CustSt
        Me.Invalidate(n.Bounds)

        For Each FN As TreeNode In n.Nodes
            DeCheckAlleUnterhalb(FN)
        Next

    End Sub
    ''' <summary>
    ''' Mirror of DeCheckAlleUnterhalb that sets n and all loaded descendants to Checked.
    ''' </summary>
    Private Sub CheckAlleUnterhalb(ByVal n As TreeNode)

        Dim CustSt As New CustomNodeState()

        CustSt.CNodeState = CType(n.Tag, CustomNodeState).CNodeState
        CustSt.AbsolutPath = CType(n.Tag, CustomNodeState).AbsolutPath
        CustSt.Ccheckstate = CheckState.Checked

        n.Tag = CustSt
        Me.Invalidate(n.Bounds)

        For Each FN As TreeNode In n.Nodes
            CheckAlleUnterhalb(FN)
        Next

    End Sub

    ''' <summary>
    ''' Loading runs before the node opens, so the placeholder is replaced by real entries before it
    ''' can ever be drawn.
    ''' </summary>
    Private Sub CustomTreeView_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles Me.BeforeExpand

        TVExpand(e.Node)
        e.Cancel = False
    End Sub

    ''' <summary>
    ''' Loads the whole subtree under node by replacing every placeholder it meets and descending
    ''' into the new children. Unlike TVExpand, it does not copy the check state down, so the new
    ''' nodes stay Unchecked.
    ''' </summary>
    Private Sub FillAlleUnterhalbR(ByVal node As TreeNode)
        If node.Nodes.Count = 0 Then Exit Sub

        With node
            If .Nodes(0).Text = "" Then
                node.Nodes.Clear()
                FillTreeNode(node)
            End If
            For Each n As TreeNode In node.Nodes
                FillAlleUnterhalbR(n)
            Next
        End With
    End Sub

    ''' <summary>
    ''' Acts only when the first child is the blank placeholder, so a folder that is already loaded,
    ''' or a node without children, is left alone and is never reloaded.
    ''' </summary>
    Private Sub TVExpand(ByVal node As TreeNode)
        If node.Nodes.Count = 0 Then Exit Sub

        With node

            If .Nodes(0).Text = "" Then

                node.TreeView.BeginUpdate()
                .Nodes.Clear()
                FillTreeNode(node)
                ' New children arrive Unchecked, so a Checked parent passes Checked down and an
                ' Unchecked parent is reapplied. An Indeterminate parent leaves its children
                ' Unchecked.
                Select Case CType(.Tag, CustomNodeState).Ccheckstate
                    Case CheckState.Checked
                        CheckAlleUnterhalb(node)
                    Case CheckState.Unchecked
                        DeCheckAlleUnterhalb(node)
                    Case CheckState.Indeterminate

                End Select
                node.TreeView.EndUpdate()

            End If
        End With
    End Sub

    ''' <summary>
    ''' Width of the text box drawn in OnDrawNode: the trimmed text measured in the control's Font
    ''' plus 2 pixels, using a short-lived Graphics object that is disposed before returning.
    ''' </summary>
    Private Function NodeWidthTxt(ByVal node As TreeNode) As Integer
        Dim k As Integer = 0
        Dim b As Rectangle
        b = node.Bounds

        With Me.CreateGraphics
            k = CInt(.MeasureString(node.Text.Trim, Me.Font).Width) + 2
            .Dispose()
        End With
        Return k
    End Function
    ''' <summary>
    ''' Routes each check attempt on a node to CheckCange, which stores the new state in the node's
    ''' Tag.
    ''' </summary>
    Protected Overrides Sub OnBeforeCheck(ByVal e As System.Windows.Forms.TreeViewCancelEventArgs)
        CheckCange(e.Node)
    End Sub

    ''' <summary>
    ''' Horizontal layout uses fixed offsets from xpos2: the checkbox at +12, the icon at +26 and
    ''' the text at +45. For example, with Margin.Left 3, Indent 19 and level 2, xpos is 41 and
    ''' xpos2 is 47, so the checkbox starts at 59, the icon at 73 and the text at 92.
    ''' </summary>
    Protected Overrides Sub OnDrawNode(ByVal e As System.Windows.Forms.DrawTreeNodeEventArgs)

        Dim level As Integer = e.Node.Level
        Dim xpos As Integer = e.Node.TreeView.Margin.Left + e.Node.TreeView.Indent * level
        Dim xpos2 As Integer = e.Node.TreeView.Margin.Left + 5 + e.Node.TreeView.Indent * level + 1
        Dim dashValues As Single() = {2, 1, 2, 1}
        Dim whiteDotedPen As New Pen(Color.DarkGray, 1)
        whiteDotedPen.DashPattern = dashValues
        Dim loopNode As TreeNode = e.Node
        ' For each ancestor level i, loopNode climbs to the ancestor at that level. If that
        ' ancestor has a later sibling, its vertical guide line at Margin.Left+5+Indent*i is
        ' continued through this row.
        For i As Integer = level - 1 To 0 Step -1
            If (loopNode.Parent IsNot Nothing) Then
                loopNode = loopNode.Parent
            End If
            Dim xposLine As Integer = e.Node.TreeView.Margin.Left + 5 + e.Node.TreeView.Indent * i
            If (loopNode.NextNode IsNot Nothing) Then
                e.Graphics.DrawLine(whiteDotedPen, xposLine, e.Bounds.Location.Y, xposLine, e.Bounds.Location.Y + e.Bounds.Height)
            End If
        Next
        ' Folders and drives get a vertical connector, a short horizontal stub from +7 to +12 at
        ' mid-height, and a plus or minus image according to whether they are expanded; files get
        ' none of these.
        If CType(e.Node.Tag, CustomNodeState).CNodeState <> NodeState.Datei Then
            e.Graphics.DrawLine(whiteDotedPen, xpos2, e.Bounds.Location.Y, xpos2, e.Bounds.Location.Y + e.Bounds.Height)
            e.Graphics.DrawLine(whiteDotedPen, xpos2 + &H7, CInt(e.Bounds.Location.Y + e.Bounds.Height / 2), xpos2 + &HC, CInt(e.Bounds.Location.Y + e.Bounds.Height / 2))

            If e.Node.IsExpanded Then
                e.Graphics.DrawImage(My.Resources.minus3, New Point(e.Bounds.X + xpos, CInt(e.Bounds.Y + (e.Bounds.Height - My.Resources.minus3.Height) / 2)))
            Else
                e.Graphics.DrawImage(My.Resources.plus3, New Point(e.Bounds.X + xpos, CInt(e.Bounds.Y + (e.Bounds.Height - My.Resources.minus3.Height) / 2)))
            End If
        End If
        ' The checkbox is centred vertically as a 12-pixel box and mirrors the state in Tag, with
        ' Indeterminate shown as the mixed glyph.
        Select Case CType(e.Node.Tag, CustomNodeState).Ccheckstate
            Case CheckState.Checked
                CheckBoxRenderer.DrawCheckBox(e.Graphics, New Point(xpos2 + &HC, CInt(e.Bounds.Y + (e.Bounds.Height - 12) / 2)), CheckBoxState.CheckedNormal)
            Case CheckState.Unchecked
                CheckBoxRenderer.DrawCheckBox(e.Graphics, New Point(xpos2 + &HC, CInt(e.Bounds.Y + (e.Bounds.Height - 12) / 2)), CheckBoxState.UncheckedNormal)
            Case CheckState.Indeterminate
                CheckBoxRenderer.DrawCheckBox(e.Graphics, New Point(xpos2 + &HC, CInt(e.Bounds.Y + (e.Bounds.Height - 12) / 2)), CheckBoxState.MixedNormal)
        End Select

        Select Case CType(e.Node.Tag, CustomNodeState).CNodeState
            Case NodeState.Laufwerk
                e.Graphics.DrawImage(My.Resources.harddisk16, New Point(xpos2 + &H1A, CInt(e.Bounds.Y + (e.Bounds.Height - 16) / 2)))

            Case NodeState.Verzeichnis
                e.Graphics.DrawImage(My.Resources.Folder16, New Point(xpos2 + &H1A, CInt(e.Bounds.Y + (e.Bounds.Height - 16) / 2)))
            Case NodeState.Datei
                e.Graphics.DrawImage(My.Resources.document16, New Point(xpos2 + &H1A, CInt(e.Bounds.Y + (e.Bounds.Height - 16) / 2)))
        End Select
        ' The width comes from NodeWidthTxt, so the selection fill covers only the text, not the
        ' whole row.
        Dim tr As New Rectangle(xpos2 + &H2D, e.Bounds.Y, NodeWidthTxt(e.Node), e.Bounds.Height)
        Dim state As TreeNodeStates = e.State
        Dim font As Font = If(e.Node.NodeFont, e.Node.TreeView.Font)
        Dim foreColor As Color = e.Node.ForeColor

        Dim selbcolortr As String = "#94C7FC"
        Dim selfcolortr As String = "#6B6E77"

        Dim selecolortr As Color = ColorTranslator.FromHtml(selbcolortr)
        Dim selbcolortr2 As Color = ColorTranslator.FromHtml(selfcolortr)

        Dim sb As New SolidBrush(selecolortr)
        Dim st As New SolidBrush(selbcolortr2)

        If (foreColor = Color.Empty) Then
            foreColor = e.Node.TreeView.ForeColor
        End If
        ' The selected node gets the light-blue fill, a focus frame and highlight text. Other
        ' nodes are painted on the window background, which erases any leftover selection fill.
        If (e.Node Is e.Node.TreeView.SelectedNode) Then
            foreColor = SystemColors.Highlight
            e.Graphics.FillRectangle(sb, tr)
            ControlPaint.DrawFocusRectangle(e.Graphics, tr, SystemColors.Highlight, SystemColors.Highlight)
            TextRenderer.DrawText(e.Graphics, e.Node.Text, font, tr, SystemColors.HighlightText, TextFormatFlags.Default)
        Else
            foreColor = e.Node.TreeView.ForeColor
            e.Graphics.FillRectangle(SystemBrushes.Window, tr)
            TextRenderer.DrawText(e.Graphics, e.Node.Text, font, tr, foreColor, TextFormatFlags.Default)
        End If

        whiteDotedPen.Dispose()
        sb.Dispose()
        st.Dispose()

    End Sub

End Class
