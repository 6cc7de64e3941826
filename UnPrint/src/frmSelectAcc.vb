''' <summary>
''' Lets the user pick an account from trees of the Account table, with one tab for each account
''' group, and reports the pick through the shared ResultAccountID. CreateAcctTabPage builds one tab
''' per group from level-1 accounts, and TreeAcctLoading recursively adds deeper levels whose
''' NumberID starts with the parent's. Selecting a node copies its NumberID Tag into
''' ResultAccountID. Double-click also sets DialogResult to OK, and Exit clears the value and
''' cancels.
''' </summary>
Public Class frmSelectAcc
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub frmSelectAcc_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ''会计科目
        CreateAcctTabPage()
        ' Reset after the trees are built, so only a selection made here fills it; pressing OK
        ' without selecting returns it empty.
        ResultAccountID = ""
    End Sub

    Private Sub CreateAcctTabPage()
        Dim rs As DataTable
        Dim rsTMP As DataTable
        Dim Groups As String
        Dim keys() As String
        Dim i, j As Integer
        Dim KeyItem As TabPage
        Dim TreeItem As TreeView
        Dim Node As TreeNode
        Dim strnAccName As String
        Dim intGrp As Integer

        Try
            ' Returns one row per distinct first character of GroupID, and each row becomes a tab.
            rsTMP = ModDTSCall.SelectRecord("SELECT distinct left(groupID,1)as GrpID from account").Tables(0)


            If rsTMP Is Nothing Then Exit Sub

            ' Group code n takes the n-th name in this list; other codes show the code itself.
            Groups = "资产:负债:权益:成本:损益:共同:表外"
            keys = Groups.Split(":")

            If rsTMP.Rows.Count = 0 Then Exit Sub
            For i = 0 To rsTMP.Rows.Count - 1
                ' Val reads leading digits, so code "3" gives 3 and a non-numeric code gives 0,
                ' which later falls outside the name list.
                intGrp = CInt(Val(CStr(VIsDBNulls(rsTMP.Rows(i)("GrpID"), 1))))
                TreeItem = New TreeView
                KeyItem = New TabPage
                rs = ModDTSCall.SelectRecord("SELECT distinct NumberID,Name,Levenl FROM Account where Levenl=1 and left(GroupID,1)='" & Replace(CStr(VIsDBNulls(rsTMP.Rows(i)("GrpID"), 1)), "'", "''") & "'  Order By NumberID").Tables(0)
                ' A Nothing table ends the whole build, and any tabs already added stay on the
                ' form.
                If rs Is Nothing Then Exit Sub
                ' The page is added before its tree is filled, so a group with no level-1 accounts
                ' still shows an empty tab.
                TabAcct.TabPages.Add(KeyItem)
                If rs.Rows.Count > 0 Then
                    For j = 0 To rs.Rows.Count - 1
                        ' The node text is "NumberID - Name", but the Tag holds only the trimmed
                        ' NumberID, which is what a selection reports.
                        strnAccName = Trim(VIsDBNulls(rs.Rows(j)("NumberID"), 0)) & " - " & VIsDBNulls(rs.Rows(j)("Name"), 0)
                        Node = New TreeNode(Trim(strnAccName))
                        Node.Tag = Trim(VIsDBNulls(rs.Rows(j)("NumberID"), 0))
                        TreeItem.Nodes.Add(Node)
                        '创建子节点
                        Call TreeAcctLoading(intGrp, Node, 2)
                    Next
                End If
                ' Example: code 3 picks keys(2), the third name; code 0 or 8 falls outside the
                ' seven names and shows the raw code.
                If intGrp >= 1 AndAlso intGrp <= keys.Length Then
                    KeyItem.Text = keys(intGrp - 1).ToString
                Else
                    KeyItem.Text = CStr(VIsDBNulls(rsTMP.Rows(i)("GrpID"), 1))
                End If
                ' Both handlers read the sender's SelectedNode, so one pair serves the trees on
                ' every tab.
                AddHandler TreeItem.AfterSelect, AddressOf Tree_AfterSelect
                AddHandler TreeItem.DoubleClick, AddressOf tree_DoubleClick
                TreeItem.Dock = DockStyle.Fill
                KeyItem.Controls.Add(TreeItem)
            Next


        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            Call MsgShow(ex, "18001", "加载会计科目出错。", "")
        End Try
    End Sub
    ''' <summary>
    ''' Adds under tree the accounts at level intLevel in group AccType whose NumberID begins with
    ''' the parent's Tag, then recurses one level deeper for each child. Recursion stops when a
    ''' level returns no rows. Example: a level-1 parent tagged 1001 loads level-2 codes such as
    ''' 100101, and each of those is queried at level 3.
    ''' </summary>
    Private Sub TreeAcctLoading(ByVal AccType As Integer, ByRef tree As TreeNode, ByVal intLevel As Integer)
        Dim rs As DataTable
        Dim i As Integer
        Dim Node As TreeNode
        Dim strnAccName As String

        Try
            ' The parent tag has its single quotes doubled for the LIKE prefix, while AccType is
            ' an integer and goes in unquoted.
            rs = ModDTSCall.SelectRecord("SELECT distinct NumberID,Name,Levenl FROM Account where NumberID like '" & Replace(CStr(tree.Tag), "'", "''") & "%' and  Levenl=" & intLevel & " and left(GroupID,1)='" & AccType & "' Order By NumberID").Tables(0)
            If rs Is Nothing Then Exit Sub
            If rs.Rows.Count = 0 Then Exit Sub

            For i = 0 To rs.Rows.Count - 1
                strnAccName = Trim(VIsDBNulls(rs.Rows(i)("NumberID"), 0)) & " - " & VIsDBNulls(rs.Rows(i)("Name"), 0)
                Node = New TreeNode(Trim(strnAccName))
                Node.Tag = Trim(VIsDBNulls(rs.Rows(i)("NumberID"), 0))
                tree.Nodes.Add(Node)
                TreeAcctLoading(AccType, Node, intLevel + 1)
            Next
        Catch ex As Exception
            ' An error is caught at the depth where it occurs, so it stops only that node's
            ' subtree, and the caller's loop carries on with the next sibling.
            WriteErrorLogs(ex.ToString)
            Call MsgShow(ex, "18002", "加载科目代码出错。", "")
        End Try

    End Sub

    Private Sub tree_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Try

            Dim treeItem As TreeView = CType(sender, TreeView)
            ' When no node is selected, reading Tag throws; the error is only logged, and the
            ' dialog stays open.
            ResultAccountID = treeItem.SelectedNode.Tag
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
        End Try
    End Sub

    Private Sub btnEnter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnter.Click
        ' Returns OK with whatever the last selection left in ResultAccountID.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Tree_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs)
        Dim treeItem As TreeView = CType(sender, TreeView)
        ResultAccountID = treeItem.SelectedNode.Tag
    End Sub


    Private Sub Butexit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Butexit.Click
        ResultAccountID = ""
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub
End Class
