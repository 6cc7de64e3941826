''' <summary>
''' Dialog that keeps the print-test options (record count, entry count, no-data printing) in the
''' PrintTestOption INI section: Load fills the controls from it, and OK checks the ranges and
''' writes the values back.
''' </summary>
Public Class dlgPrintOption

    Private Sub dlgPrintOption_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' An unreadable or out-of-range stored value skips only that control, which keeps its
        ' designer value.
        On Error Resume Next

        updRcdCount.Value = getNotePrintINI(NotePrintINI.PrintTestOption, "RecordCount", "1")
        updEntries.Value = getNotePrintINI(NotePrintINI.PrintTestOption, "EntryCount", "3")
        ckbNoDataPrint.Checked = getNotePrintINI(NotePrintINI.PrintTestOption, "NoDataPrint", "0")
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        With updRcdCount
            If .Value < .Minimum Or .Value > .Maximum Then
                MessageBox.Show("打印份数必须在" & .Minimum & "到" & .Maximum & "之间。")
                Return
            End If
        End With
        With updEntries
            If .Value < .Minimum Or .Value > .Maximum Then
                MessageBox.Show("打印分录数必须在" & .Minimum & "到" & .Maximum & "之间。")
                Return
            End If
        End With

        ' Errors while saving are ignored, so the dialog still closes.
        On Error Resume Next

        setNotePrintINI(NotePrintINI.PrintTestOption, "RecordCount", updRcdCount.Value)
        setNotePrintINI(NotePrintINI.PrintTestOption, "EntryCount", updEntries.Value)
        ' Saved as -1/0, so the Boolean conversion on load gives True/False.
        setNotePrintINI(NotePrintINI.PrintTestOption, "NoDataPrint", IIf(ckbNoDataPrint.Checked, -1, 0))

        Me.Close()
    End Sub
End Class
