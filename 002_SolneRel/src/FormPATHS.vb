''' <summary>
''' Shows the fixed and removable drives as a tree of folders and files, lets the user check
''' entries, and collects the checked absolute paths into ZPATHSTMP. Each node carries a
''' CustomTreeView.CustomNodeState in its Tag, holding its check state, its kind and its absolute
''' path. FillTreeNode builds one level of children from that path. On load the tree is filled and
''' KTV.MarkiereAlleNodes receives the current ZPATHSTMP, so a caller sets that field before showing
''' the form. On OK the field is cleared and rebuilt from the check states, and the dialog closes
''' with DialogResult.OK.
''' </summary>
Public Class FormPATHS

    ''' <summary>
    ''' Holds the selected paths that the caller reads after OK. It is Nothing when no node is
    ''' checked. On load it is also the input to MarkiereAlleNodes.
    ''' </summary>
    Public ZPATHSTMP() As String

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Adds one root node per fixed or removable drive, in the order GetDrives returns them.
    ''' Network, optical and other drive types are left out.
    ''' </summary>
    Public Sub ShowTree()
        Dim drv As IO.DriveInfo

        For Each drv In IO.DriveInfo.GetDrives
            Select Case drv.DriveType
                Case IO.DriveType.Fixed, IO.DriveType.Removable
                    ShowTree(drv.Name)
            End Select
        Next
    End Sub
    ''' <summary>
    ''' Adds a root node labelled with Path and marked Laufwerk, then fills its first level of
    ''' children at once.
    ''' </summary>
    Public Sub ShowTree(ByVal Path As String)
        'initiale treeview füllen
        Dim oNode As TreeNode

        ' Image index 0 is used for both the normal and the selected image.
        oNode = New TreeNode(Path, 0, 0)
        Dim ctNode As New CustomTreeView.CustomNodeState
        With ctNode
            .Ccheckstate = CheckState.Unchecked
            .CNodeState = CustomTreeView.NodeState.Laufwerk
            .AbsolutPath = Path
        End With
        oNode.Tag = ctNode
        KTV.Nodes.Add(oNode)
        'unterste nodes einfügen
        Call FillTreeNode(oNode)
    End Sub
    ''' <summary>
    ''' Works like the parameterless overload, but only for the one drive type the caller passes.
    ''' </summary>
    Public Sub ShowTree(ByVal DriveType As IO.DriveType)
        Dim drv As IO.DriveInfo

        For Each drv In IO.DriveInfo.GetDrives
            If drv.DriveType = DriveType Then
                ShowTree(drv.Name)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Reads the absolute path from dNode's tag and adds one child per subdirectory, then one per
    ''' file. Any exception, such as a drive that is not ready or access being denied, is swallowed,
    ''' and the children added before the failure stay in place.
    ''' </summary>
    Private Sub FillTreeNode(ByVal dNode As TreeNode)
        Dim obj As IO.DirectoryInfo
        Dim FIO As IO.FileInfo
        Dim cNode As TreeNode

        Try
            ' AbsolutPath holds the path with the system's directory separator.
            obj = New IO.DirectoryInfo(CType(dNode.Tag, CustomTreeView.CustomNodeState).AbsolutPath)
            ' A path that names a file gets no children.
            If (obj.Attributes And IO.FileAttributes.Directory) = 0 Then
                Return
            Else
                For Each subobj In obj.GetDirectories
                    cNode = New TreeNode(subobj.Name)
                    Dim ctNode As New CustomTreeView.CustomNodeState
                    With ctNode
                        .Ccheckstate = CheckState.Unchecked
                        .AbsolutPath = subobj.FullName
                        ' The entries come from GetDirectories, so this normally yields
                        ' Verzeichnis. IIf evaluates both branches and returns an Object that is
                        ' converted to the enum.
                        .CNodeState = IIf(Not (((CType(subobj, IO.FileSystemInfo).Attributes) And IO.FileAttributes.Directory) = 0), CustomTreeView.NodeState.Verzeichnis, CustomTreeView.NodeState.Datei)
                    End With
                    cNode.Tag = ctNode
                    dNode.Nodes.Add(cNode)
                    ' The empty child makes the TreeView show an expand marker for the folder
                    ' without reading its contents yet.
                    Call cNode.Nodes.Add("")
                Next
                For Each FIO In obj.GetFiles
                    cNode = New TreeNode(FIO.Name)
                    Dim ctNode As New CustomTreeView.CustomNodeState
                    With ctNode
                        .Ccheckstate = CheckState.Unchecked
                        .AbsolutPath = FIO.FullName
                        .CNodeState = IIf(Not (((CType(FIO, IO.FileSystemInfo).Attributes) And IO.FileAttributes.Directory) = 0), CustomTreeView.NodeState.Verzeichnis, CustomTreeView.NodeState.Datei)
                    End With
                    cNode.Tag = ctNode
                    dNode.Nodes.Add(cNode)
                Next
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub FormPATHS_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Any combination with Alt, Ctrl or Shift passes through unhandled, so for example Ctrl+F1
        ' opens no help.
        If e.Alt Or e.Control Or e.Shift Then e.Handled = False : Exit Sub

        Select Case e.KeyCode
            Case Keys.F1
                Try
                    ' If ShowHelp throws, for example because the help file is missing, the error
                    ' is swallowed and the key stays unhandled.
                    Help.ShowHelp(Me, M_Dbfunction.Helpfile, HelpNavigator.TopicId, "7")
                    e.Handled = True
                Catch ex As Exception

                End Try
            Case Else
                e.Handled = False
        End Select
    End Sub

    Private Sub FormPATHS_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' The first failing step skips the rest silently. If SetLanguage throws, for example,
            ' the tree stays empty.
            M_CCollection.SetLanguage(Me)
            M_Design.setDesignload(Me)
            Me.Text = M_CCollection.GetResstring("FORMPATH_TEXT", PNAME)
            ' Liste mit Laufwerken füllen
            ShowTree()

            KTV.MarkiereAlleNodes(ZPATHSTMP)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' A Checked node adds its own path and is not descended into, so its children are never listed
    ''' separately. An Indeterminate node recurses into its children. An Unchecked node is skipped
    ''' together with its whole subtree.
    ''' </summary>
    Private Sub LeseAlleNodes(ByVal n As TreeNode)
        Dim t As TreeNode
        Dim CustomNode As CustomTreeView.CustomNodeState = n.Tag
        Select Case CustomNode.Ccheckstate
            Case CheckState.Checked
                If ZPATHSTMP Is Nothing Then
                    ReDim ZPATHSTMP(0)
                    CustomNode = n.Tag
                    ZPATHSTMP(UBound(ZPATHSTMP)) = CustomNode.AbsolutPath
                Else
                    ' The array grows by one per checked node. The first hit creates index 0
                    ' (length 1), and the second makes the length 2 and writes index 1.
                    ReDim Preserve ZPATHSTMP(UBound(ZPATHSTMP) + 1)
                    CustomNode = n.Tag
                    ZPATHSTMP(UBound(ZPATHSTMP)) = CustomNode.AbsolutPath
                End If
            Case CheckState.Indeterminate
                For Each t In n.Nodes
                    LeseAlleNodes(t)
                Next
            Case Else
                'nix
        End Select
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim n As TreeNode

        ' Clearing first makes the result reflect only the current check states and not the list
        ' passed in on load. If nothing is checked, the field stays Nothing.
        ZPATHSTMP = Nothing
        For Each n In KTV.Nodes
            LeseAlleNodes(n)
        Next
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
End Class
