''' <summary>
''' Error dialog that shows an error code and message, and can expand to show the exception message
''' and stack trace. The constructor fills everything and starts collapsed at height 150. The detail
''' button toggles between that and 260, and is disabled when no exception is passed.
''' </summary>
Friend Class frmMsg
	Inherits System.Windows.Forms.Form

	Public Sub New(ByRef ex As Exception, ByVal NO As String, ByVal info As String, ByVal title As String)
		MyBase.New()

		'该调用是 Windows 窗体设计器所必需的。
		InitializeComponent()

		' A failure in any later step, such as a Nothing NO or info, is skipped and the rest of
		' the setup still runs.
		On Error Resume Next
		Me.Icon = PubModel.GetIcon()
		Me.Text = title

		Me.labErrorNO.Text = ""
		Me.labErrorInfo.Text = ""
		Me.txtDetail.Text = ""
		Me.txtDetail.Visible = False
		Me.Height = 150

		If ex Is Nothing Then
			Me.btnDetail.Enabled = False
		Else
			Me.labErrorNO.Text = "错误代码：" & NO.Trim
			Me.labErrorInfo.Text = "错误信息：" & info.Trim


			Dim sb As New System.Text.StringBuilder
			With sb
				.Append("Description:")
				.Append(ControlChars.NewLine)
				.Append(ex.Message)
				.Append(ControlChars.NewLine)
				.Append("Stack:")
				.Append(ControlChars.NewLine)
				.Append(ex.StackTrace)
				Me.txtDetail.Text = .ToString
			End With
		End If
	End Sub


	Private Sub btnDetail_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDetail.Click
		' Static keeps the expanded state between clicks, so each click flips the view.
		Static ShowDetail As Boolean = False

		If ShowDetail = False Then
			Me.Height = 260
			Me.txtDetail.Visible = True
			Me.btnDetail.Text = "详细信息↑"
			ShowDetail = True
		Else
			Me.Height = 150
			Me.txtDetail.Visible = False
			Me.btnDetail.Text = "详细信息↓"
			ShowDetail = False
		End If
	End Sub
	Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
		Me.Close()
	End Sub
	Private Sub frmMsg_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
	End Sub
End Class
