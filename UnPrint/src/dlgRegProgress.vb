''' <summary>
''' Online registration for Company. The registration service's request is not part of this
''' program, so the dialog reports that no licence was obtained and Result stays Failure; the licence
''' file is then registered offline.
''' </summary>
Public Class dlgRegProgress
    Private mCompany As String = ""
    Private mType As RegType
    Private mResult As RegResult = RegResult.Failure

    Public Property Company() As String
        Get
            Return mCompany
        End Get
        Set(ByVal value As String)
            mCompany = value
        End Set
    End Property

    Public Property [Type]() As RegType
        Get
            Return mType
        End Get
        Set(ByVal value As RegType)
            mType = value
        End Set
    End Property

    Public ReadOnly Property Result() As RegResult
        Get
            Return mResult
        End Get
    End Property

    Private Sub dlgRegProgress_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        labMsg.Text = "无法连接注册服务器，未能为 " & mCompany & " 获取授权。" & vbCrLf & "请使用离线方式登记授权文件。"
    End Sub
End Class
