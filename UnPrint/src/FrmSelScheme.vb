''' <summary>
''' Fills a drop-down with scheme names read from the XML file at IniPath, and sets DialogResult
''' from the buttons. OK passes the trimmed chosen name to WriteIni under the key SetSvrSQLConnIni,
''' then reports OK; Exit reports Cancel.
''' </summary>
Public Class FrmSelScheme

#Region "窗体事件"
    Private Sub FrmSelScheme_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            comboScheme.Items.Clear()
            Dim m_da As New DataSet()
            ' A read failure or missing "Ini" table falls to the Catch, which reports it and
            ' leaves the list empty.
            m_da.ReadXml(IniPath, XmlReadMode.ReadSchema)
            If Not m_da Is Nothing Then
                Dim tb As DataTable = m_da.Tables("Ini")
                ' Only rows whose FKeyName is FSetSchemeName are used, and each row's FKeyValue
                ' becomes one item, so duplicate values are listed twice.
                Dim rowsIni() As DataRow = tb.Select("FKeyName='FSetSchemeName'")
                If (rowsIni.Length > 0) Then
                    Dim I As Integer
                    For I = 0 To rowsIni.Length - 1
                        Call comboScheme.Items.Add(rowsIni(I).Item("FKeyValue"))
                    Next
                    ' Preselects the first name; with no matching rows the box stays empty.
                    comboScheme.SelectedIndex = 0
                End If

                m_da.Dispose()
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

#End Region
#Region "按钮事件"

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            ' Blank or whitespace-only text returns without setting DialogResult.
            If Trim(comboScheme.Text) = "" Then
                Exit Sub
            End If
            Call WriteIni("SetSvrSQLConnIni", Trim(comboScheme.Text), "")
            ' Reached only after WriteIni returns; if it throws, the message is shown and
            ' DialogResult stays unset.
            Me.DialogResult = DialogResult.OK
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub
#End Region
End Class
