''' <summary>
''' Asks for a name under which to save a query scheme. The caller must set the public fields
''' m_strSchemeType and m_strSchemeName before the form loads, because Load prefixes the label with
''' the type and pre-selects any existing name. OK accepts only non-blank text, stores it in
''' m_strSchemeName and returns OK. Exit clears the name before closing.
''' </summary>
Public Class FrmSaveQueryScheme
    Inherits System.Windows.Forms.Form
    Public m_strSchemeType As String
    Public m_strSchemeName As String

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub btnEnter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnter.Click
        If Trim(txtSchemeName.Text) = "" Then
            MessageBox.Show("方案名称必须填写！", "信息提示", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            txtSchemeName.Focus()
            Exit Sub
        End If
        ' The emptiness check trims the text, but the text is stored untrimmed, so leading or
        ' trailing spaces are kept.
        m_strSchemeName = txtSchemeName.Text
        Me.DialogResult = Windows.Forms.DialogResult.OK

    End Sub
    Private Sub FrmSaveQueryScheme_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.BackColor = Me.btnEnter.BackColor
        lblLabel.Text = m_strSchemeType & lblLabel.Text
        txtSchemeName.Text = m_strSchemeName
        If Not m_strSchemeName = "" Then
            txtSchemeName.SelectionStart = 0
            txtSchemeName.SelectionLength = Len(m_strSchemeName)
        End If
    End Sub

    Private Sub Butexit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Butexit.Click
        ' Clearing the name gives the caller an empty m_strSchemeName on cancel as well as a
        ' non-OK DialogResult.
        m_strSchemeName = ""
        Me.Close()
    End Sub
End Class
