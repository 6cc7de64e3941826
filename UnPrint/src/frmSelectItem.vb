''' <summary>
''' Lets the user pick an accounting item from tabs, one per item class that owns items, and returns
''' its identifier through sResultItem. CreateItemTabPage fills each tab with a flat tree. Each
''' node's Tag is the item's ItemID when g_SoftTag is 1 and its NumberID otherwise. Selecting a node
''' copies the Tag into the backing field, double-click also sets DialogResult to OK, and Exit
''' clears the value and cancels.
''' </summary>
Public Class frmSelectItem
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Starts empty and keeps any value set through sResultItem until a selection or Exit replaces
    ''' it.
    ''' </summary>
    Private ResultItem_ As String = String.Empty

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub frmSelectitem_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        CreateItemTabPage()
        ResultItem_ = Me.sResultItem
    End Sub
    Property sResultItem() As String
        Get
            Return ResultItem_
        End Get
        Set(ByVal Value As String)
            ResultItem_ = Value
        End Set
    End Property
    Private Sub CreateItemTabPage()
        Dim rsTMP As DataTable
        Dim rs As DataTable
        Dim Groups As String
        Dim IDs As String
        Dim i, j As Integer
        Dim KeyItem As TabPage
        Dim TreeItem As TreeView
        Dim Node As TreeNode

        Try

            Groups = ""
            IDs = ""
            ''显示项目分类的树结构
            rsTMP = ModDTSCall.SelectRecord("SELECT * from itemclass where itemclassid in(select distinct itemclassid from item) and NumberID<>'*' order by numberID").Tables(0)

            If rsTMP Is Nothing Then Exit Sub

            If rsTMP.Rows.Count = 0 Then Exit Sub
            For i = 0 To rsTMP.Rows.Count - 1
                TreeItem = New TreeView
                KeyItem = New TabPage
                ' The tab is added before its items are read, so a class whose item query returns
                ' no rows still shows an empty tab.
                TabItem.TabPages.Add(KeyItem)
                ' The column chosen here must match the one read in the node loop below, so the
                ' two g_SoftTag tests have to change together.
                Select Case g_SoftTag
                    Case 1
                        rs = ModDTSCall.SelectRecord("select distinct ItemID,Name from item where itemclassID='" & Replace(CStr(VIsDBNulls(rsTMP.Rows(i)("itemclassID"), 0)), "'", "''") & "'").Tables(0)
                    Case Else
                        rs = ModDTSCall.SelectRecord("select NumberID,Name from item where itemclassID='" & Replace(CStr(VIsDBNulls(rsTMP.Rows(i)("itemclassID"), 0)), "'", "''") & "'").Tables(0)
                End Select
                ' A Nothing table stops the whole build, and tabs already added remain.
                If rs Is Nothing Then Exit Sub

                If rs.Rows.Count > 0 Then
                    For j = 0 To rs.Rows.Count - 1
                        If g_SoftTag = 1 Then
                            IDs = Trim(VIsDBNulls(rs.Rows(j)("ItemID"), 0))
                        Else
                            IDs = Trim(VIsDBNulls(rs.Rows(j)("NumberID"), 0))
                        End If

                        ' Groups is reused here to hold the item name, not a group list.
                        Groups = Trim(VIsDBNulls(rs.Rows(j)("Name"), 0))
                        ' Example: ItemID "A01" named "Sales" gives the text "A01 - Sales" and the
                        ' Tag "A01".
                        Node = New TreeNode(IDs & " - " & Groups)
                        Node.Tag = IDs
                        TreeItem.Nodes.Add(Node)
                    Next
                End If
                ' The tab caption is the class Name from the outer query.
                KeyItem.Text = VIsDBNulls(rsTMP.Rows(i)("Name"), 0)
                AddHandler TreeItem.AfterSelect, AddressOf Tree_AfterSelect
                AddHandler TreeItem.DoubleClick, AddressOf tree_DoubleClick
                TreeItem.Dock = DockStyle.Fill
                KeyItem.Controls.Add(TreeItem)
            Next
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
            Call MsgShow(ex, "18003", "加载核算项目出错。", "")
        End Try
    End Sub


    Private Sub tree_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim treeItem As TreeView = CType(sender, TreeView)
            ' Reading Tag throws when no node is selected; the error is logged, and the dialog
            ' stays open.
            ResultItem_ = treeItem.SelectedNode.Tag
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Catch ex As Exception
            WriteErrorLogs(ex.ToString)
        End Try
    End Sub

    Private Sub btnEnter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnter.Click
        ' Returns OK with the last selected Tag, or the initial value if nothing was selected.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Tree_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs)
        Dim treeItem As TreeView = CType(sender, TreeView)
        ResultItem_ = treeItem.SelectedNode.Tag
    End Sub

    Private Sub Butexit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Butexit.Click
        ' Clearing the value means a cancelled dialog reports an empty sResultItem.
        ResultItem_ = ""
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub
End Class
