<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditJnl
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEditJnl))
        Me.btnSave = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.lblAcct = New System.Windows.Forms.Label
        Me.txtAcct = New System.Windows.Forms.TextBox
        Me.txtCy = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtDate = New System.Windows.Forms.TextBox
        Me.txtVchType = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtVchNo = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtExp = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtAcct2 = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.txtDebitB = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.txtDehl = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.txtdebit = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.txtCreditB = New System.Windows.Forms.TextBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.txtCrhl = New System.Windows.Forms.TextBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.txtCredit = New System.Windows.Forms.TextBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.txtSettleNo = New System.Windows.Forms.TextBox
        Me.labSettleNo = New System.Windows.Forms.Label
        Me.txtSettleType = New System.Windows.Forms.TextBox
        Me.labSettleType = New System.Windows.Forms.Label
        Me.btnLookAcct = New System.Windows.Forms.Button
        Me.btnDetail = New System.Windows.Forms.Button
        Me.txtPeriod = New System.Windows.Forms.TextBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.txtYear = New System.Windows.Forms.TextBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(345, 260)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(64, 24)
        Me.btnSave.TabIndex = 19
        Me.btnSave.Text = "保存(&S)"
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(440, 260)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(64, 24)
        Me.btnClose.TabIndex = 20
        Me.btnClose.Text = "关闭(&C)"
        '
        'lblAcct
        '
        Me.lblAcct.Location = New System.Drawing.Point(5, 13)
        Me.lblAcct.Name = "lblAcct"
        Me.lblAcct.Size = New System.Drawing.Size(75, 16)
        Me.lblAcct.TabIndex = 56
        Me.lblAcct.Text = "科目："
        Me.lblAcct.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtAcct
        '
        Me.txtAcct.BackColor = System.Drawing.Color.White
        Me.txtAcct.Enabled = False
        Me.txtAcct.Location = New System.Drawing.Point(86, 9)
        Me.txtAcct.Name = "txtAcct"
        Me.txtAcct.Size = New System.Drawing.Size(291, 21)
        Me.txtAcct.TabIndex = 0
        '
        'txtCy
        '
        Me.txtCy.BackColor = System.Drawing.Color.White
        Me.txtCy.Enabled = False
        Me.txtCy.Location = New System.Drawing.Point(437, 9)
        Me.txtCy.Name = "txtCy"
        Me.txtCy.Size = New System.Drawing.Size(67, 21)
        Me.txtCy.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(383, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(48, 16)
        Me.Label1.TabIndex = 58
        Me.Label1.Text = "币别："
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(5, 44)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(75, 16)
        Me.Label2.TabIndex = 59
        Me.Label2.Text = "日期："
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtDate
        '
        Me.txtDate.BackColor = System.Drawing.Color.White
        Me.txtDate.Enabled = False
        Me.txtDate.Location = New System.Drawing.Point(86, 40)
        Me.txtDate.Name = "txtDate"
        Me.txtDate.Size = New System.Drawing.Size(105, 21)
        Me.txtDate.TabIndex = 2
        '
        'txtVchType
        '
        Me.txtVchType.BackColor = System.Drawing.Color.White
        Me.txtVchType.Enabled = False
        Me.txtVchType.Location = New System.Drawing.Point(86, 71)
        Me.txtVchType.Name = "txtVchType"
        Me.txtVchType.Size = New System.Drawing.Size(105, 21)
        Me.txtVchType.TabIndex = 5
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(5, 75)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(75, 16)
        Me.Label3.TabIndex = 61
        Me.Label3.Text = "凭证字："
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtVchNo
        '
        Me.txtVchNo.BackColor = System.Drawing.Color.White
        Me.txtVchNo.Enabled = False
        Me.txtVchNo.Location = New System.Drawing.Point(264, 71)
        Me.txtVchNo.Name = "txtVchNo"
        Me.txtVchNo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtVchNo.Size = New System.Drawing.Size(92, 21)
        Me.txtVchNo.TabIndex = 6
        Me.txtVchNo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(197, 75)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(61, 16)
        Me.Label4.TabIndex = 63
        Me.Label4.Text = "凭证号："
        '
        'txtExp
        '
        Me.txtExp.BackColor = System.Drawing.Color.White
        Me.txtExp.Enabled = False
        Me.txtExp.Location = New System.Drawing.Point(86, 102)
        Me.txtExp.MaxLength = 255
        Me.txtExp.Name = "txtExp"
        Me.txtExp.Size = New System.Drawing.Size(353, 21)
        Me.txtExp.TabIndex = 7
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(5, 106)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(75, 16)
        Me.Label5.TabIndex = 66
        Me.Label5.Text = "摘要："
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtAcct2
        '
        Me.txtAcct2.BackColor = System.Drawing.Color.White
        Me.txtAcct2.Enabled = False
        Me.txtAcct2.Location = New System.Drawing.Point(86, 133)
        Me.txtAcct2.MaxLength = 255
        Me.txtAcct2.Name = "txtAcct2"
        Me.txtAcct2.Size = New System.Drawing.Size(353, 21)
        Me.txtAcct2.TabIndex = 8
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(5, 137)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(75, 16)
        Me.Label6.TabIndex = 68
        Me.Label6.Text = "对方科目："
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtDebitB
        '
        Me.txtDebitB.BackColor = System.Drawing.Color.White
        Me.txtDebitB.Enabled = False
        Me.txtDebitB.Location = New System.Drawing.Point(418, 164)
        Me.txtDebitB.Name = "txtDebitB"
        Me.txtDebitB.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtDebitB.Size = New System.Drawing.Size(86, 21)
        Me.txtDebitB.TabIndex = 13
        Me.txtDebitB.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(343, 168)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(69, 16)
        Me.Label7.TabIndex = 73
        Me.Label7.Text = "本位币额："
        '
        'txtDehl
        '
        Me.txtDehl.BackColor = System.Drawing.Color.White
        Me.txtDehl.Enabled = False
        Me.txtDehl.Location = New System.Drawing.Point(251, 164)
        Me.txtDehl.Name = "txtDehl"
        Me.txtDehl.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtDehl.Size = New System.Drawing.Size(86, 21)
        Me.txtDehl.TabIndex = 12
        Me.txtDehl.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(178, 168)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(67, 16)
        Me.Label8.TabIndex = 71
        Me.Label8.Text = "汇率："
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtdebit
        '
        Me.txtdebit.BackColor = System.Drawing.Color.White
        Me.txtdebit.Enabled = False
        Me.txtdebit.Location = New System.Drawing.Point(86, 164)
        Me.txtdebit.Name = "txtdebit"
        Me.txtdebit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtdebit.Size = New System.Drawing.Size(86, 21)
        Me.txtdebit.TabIndex = 11
        Me.txtdebit.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(5, 168)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(75, 16)
        Me.Label9.TabIndex = 69
        Me.Label9.Text = "借方金额："
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtCreditB
        '
        Me.txtCreditB.BackColor = System.Drawing.Color.White
        Me.txtCreditB.Enabled = False
        Me.txtCreditB.Location = New System.Drawing.Point(418, 195)
        Me.txtCreditB.Name = "txtCreditB"
        Me.txtCreditB.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtCreditB.Size = New System.Drawing.Size(86, 21)
        Me.txtCreditB.TabIndex = 16
        Me.txtCreditB.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(343, 199)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(69, 16)
        Me.Label10.TabIndex = 79
        Me.Label10.Text = "本位币额："
        '
        'txtCrhl
        '
        Me.txtCrhl.BackColor = System.Drawing.Color.White
        Me.txtCrhl.Enabled = False
        Me.txtCrhl.Location = New System.Drawing.Point(251, 195)
        Me.txtCrhl.Name = "txtCrhl"
        Me.txtCrhl.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtCrhl.Size = New System.Drawing.Size(86, 21)
        Me.txtCrhl.TabIndex = 15
        Me.txtCrhl.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(178, 199)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(67, 16)
        Me.Label11.TabIndex = 77
        Me.Label11.Text = "汇率："
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtCredit
        '
        Me.txtCredit.BackColor = System.Drawing.Color.White
        Me.txtCredit.Enabled = False
        Me.txtCredit.Location = New System.Drawing.Point(86, 195)
        Me.txtCredit.Name = "txtCredit"
        Me.txtCredit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtCredit.Size = New System.Drawing.Size(86, 21)
        Me.txtCredit.TabIndex = 14
        Me.txtCredit.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(5, 199)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(75, 16)
        Me.Label12.TabIndex = 75
        Me.Label12.Text = "贷方金额："
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtSettleNo
        '
        Me.txtSettleNo.BackColor = System.Drawing.Color.White
        Me.txtSettleNo.Enabled = False
        Me.txtSettleNo.Location = New System.Drawing.Point(251, 226)
        Me.txtSettleNo.Name = "txtSettleNo"
        Me.txtSettleNo.Size = New System.Drawing.Size(86, 21)
        Me.txtSettleNo.TabIndex = 18
        '
        'labSettleNo
        '
        Me.labSettleNo.Location = New System.Drawing.Point(178, 230)
        Me.labSettleNo.Name = "labSettleNo"
        Me.labSettleNo.Size = New System.Drawing.Size(67, 16)
        Me.labSettleNo.TabIndex = 83
        Me.labSettleNo.Text = "结算号："
        Me.labSettleNo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtSettleType
        '
        Me.txtSettleType.BackColor = System.Drawing.Color.White
        Me.txtSettleType.Enabled = False
        Me.txtSettleType.Location = New System.Drawing.Point(86, 226)
        Me.txtSettleType.Name = "txtSettleType"
        Me.txtSettleType.Size = New System.Drawing.Size(86, 21)
        Me.txtSettleType.TabIndex = 17
        '
        'labSettleType
        '
        Me.labSettleType.Location = New System.Drawing.Point(5, 230)
        Me.labSettleType.Name = "labSettleType"
        Me.labSettleType.Size = New System.Drawing.Size(75, 16)
        Me.labSettleType.TabIndex = 81
        Me.labSettleType.Text = "结算方式："
        Me.labSettleType.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnLookAcct
        '
        Me.btnLookAcct.Enabled = False
        Me.btnLookAcct.Image = CType(resources.GetObject("btnLookAcct.Image"), System.Drawing.Image)
        Me.btnLookAcct.Location = New System.Drawing.Point(388, 134)
        Me.btnLookAcct.Name = "btnLookAcct"
        Me.btnLookAcct.Size = New System.Drawing.Size(24, 20)
        Me.btnLookAcct.TabIndex = 9
        '
        'btnDetail
        '
        Me.btnDetail.Enabled = False
        Me.btnDetail.Location = New System.Drawing.Point(418, 132)
        Me.btnDetail.Name = "btnDetail"
        Me.btnDetail.Size = New System.Drawing.Size(86, 24)
        Me.btnDetail.TabIndex = 10
        Me.btnDetail.Text = "核算项目"
        '
        'txtPeriod
        '
        Me.txtPeriod.BackColor = System.Drawing.Color.White
        Me.txtPeriod.Enabled = False
        Me.txtPeriod.Location = New System.Drawing.Point(437, 40)
        Me.txtPeriod.Name = "txtPeriod"
        Me.txtPeriod.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtPeriod.Size = New System.Drawing.Size(67, 21)
        Me.txtPeriod.TabIndex = 4
        Me.txtPeriod.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(362, 44)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(69, 16)
        Me.Label15.TabIndex = 89
        Me.Label15.Text = "凭证期间："
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtYear
        '
        Me.txtYear.BackColor = System.Drawing.Color.White
        Me.txtYear.Enabled = False
        Me.txtYear.Location = New System.Drawing.Point(264, 40)
        Me.txtYear.Name = "txtYear"
        Me.txtYear.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtYear.Size = New System.Drawing.Size(92, 21)
        Me.txtYear.TabIndex = 3
        Me.txtYear.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(199, 44)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(54, 16)
        Me.Label16.TabIndex = 88
        Me.Label16.Text = "凭证年："
        '
        'frmEditJnl
        '
        Me.AcceptButton = Me.btnSave
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(516, 288)
        Me.Controls.Add(Me.txtPeriod)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.txtYear)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.btnDetail)
        Me.Controls.Add(Me.btnLookAcct)
        Me.Controls.Add(Me.txtSettleNo)
        Me.Controls.Add(Me.labSettleNo)
        Me.Controls.Add(Me.txtSettleType)
        Me.Controls.Add(Me.labSettleType)
        Me.Controls.Add(Me.txtCreditB)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.txtCrhl)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.txtCredit)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.txtDebitB)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.txtDehl)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.txtdebit)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.txtAcct2)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.txtExp)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txtVchNo)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtVchType)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtDate)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtCy)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtAcct)
        Me.Controls.Add(Me.lblAcct)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmEditJnl"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblAcct As System.Windows.Forms.Label
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents txtAcct As System.Windows.Forms.TextBox
    Friend WithEvents txtCy As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtDate As System.Windows.Forms.TextBox
    Friend WithEvents txtVchType As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtVchNo As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtExp As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtAcct2 As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtDebitB As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtDehl As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtdebit As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtCreditB As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtCrhl As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents txtCredit As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txtSettleNo As System.Windows.Forms.TextBox
    Friend WithEvents labSettleNo As System.Windows.Forms.Label
    Friend WithEvents txtSettleType As System.Windows.Forms.TextBox
    Friend WithEvents labSettleType As System.Windows.Forms.Label
    Friend WithEvents btnLookAcct As System.Windows.Forms.Button
    Friend WithEvents btnDetail As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtPeriod As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents txtYear As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
End Class
