Imports System.Reflection
Imports AxNOTELib
Imports NOTELib

' Print/preview through NotePrint, and the template designer's toolbar, as far as they go without their hosts.
Public Class PrintDesignTests
    Private Const NP As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance

    <Fact>
    Public Sub PreviewAsksTheVoucherWindowAndMarksUnlicensedOutput()
        Assert.False(IO.File.Exists(mdlReg.licFile()))
        Dim f As frmldgVoucher = Nothing
        ' Setting the note type reads the template database, which is absent: its messages are closed.
        Dialogs.Run(Sub() f = New frmldgVoucher(Nothing, "Jan"))
        Dim note = CType(GetType(NotePrint).GetProperty("Note", NP).GetValue(f.NotePrint1), AxNote)
        Utility.g_DataV.mExp = "Office rent"
        Utility.g_DataV.mFullName = "Cash"
        Dim seen As New Dictionary(Of String, String)
        AddHandler note.QueryData, Sub(s, e) seen(e.szKey & e.nEntryNo) = e.szText ' runs after NotePrint's handler
        note.AddKeyWord("Exp", 1S, 0)
        note.AddKeyWord("VchAcctName", 1S, 0)
        note.RecordCount = 1
        note.EntrysInRecord(1) = 2
        GetType(NotePrint).GetMethod("getRegStatus", NP).Invoke(f.NotePrint1, Nothing)
        note.Action = KN_ACTION.KN_PREVIEW
        Assert.Equal("Office rent", seen("Exp1"))
        Assert.NotEqual("Cash", seen("VchAcctName1"))
        Assert.Contains("授权", seen("VchAcctName2"))
    End Sub

    <Fact>
    Public Sub DesignerToolbarReachesTheNoteAndPrintKeepsUnsavedEdits()
        Dim d As New DesignForm()
        Dim note As New AxNote()
        GetType(DesignForm).GetField("ActiveNote", NP).SetValue(d, note)
        d.Tab.TabPages.Add(New TabPage()) ' the File and Edit commands need an open tab
        ' The real toolbar's categories come from its designed layout, which the stand-in does not read.
        Dim click = Sub(name As String, category As String)
                        Dim tool = d.ABar.Tools(name)
                        tool.Category = category
                        d.ABar.RaiseOnToolClick(tool)
                    End Sub
        click("Line", "绘制(D)")
        Assert.Equal(KN_DRAWMODE.knDrawLine, note.DrawMode)
        click("Undo", "编辑(E)")
        Assert.Equal(KN_ACTION.knActionUndo, note.Action)
        note.Dirty = True
        click("PageSetup", "文件(F)")
        Assert.Equal(KN_ACTION.knActionPageSetup, note.Action)
        Assert.True(note.Dirty)
    End Sub
End Class
