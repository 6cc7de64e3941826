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

    ' What a template's selection allows (here: align, with two texts selected) comes back with its tab.
    <Fact>
    Public Sub TemplateTabKeepsItsCommandsAcrossTabSwitch()
        CheckSysFiles()
        Dim main As New frmMain
        PubModel.gMainform = main
        main.Show()
        Dim d As New DesignForm With {.MdiParent = main}
        d.Show()
        For Each name As String In {"t1", "t2"}
            IO.Directory.CreateDirectory(mdlDesign.NDFPath)
            Dim n As New AxNote With {.NoteName = name}
            n.SaveBinary(mdlDesign.NDFPath & name & ".ndf")
            Dialogs.Run(Sub() d.DesignFile(name & ".ndf", 1)) ' its keywords and formats are read from the template database, which is absent
        Next
        d.Tab.SelectedIndex = 0
        Dim first As AxNote = CType(d.Tab.TabPages(0).Controls(0), UNote).Note
        GetType(AxNote).GetMethod("RaiseOnSelectChange", NP).Invoke(first, {first, New _DNoteEvents_SelectChangeEvent(2, 0, 0, 2, 0, 0)})
        Assert.True(d.ABar.Tools("AlignLeft").Enabled)
        d.Tab.SelectedIndex = 1
        Assert.False(d.ABar.Tools("AlignLeft").Enabled)
        d.Tab.SelectedIndex = 0
        Assert.True(d.ABar.Tools("AlignLeft").Enabled)
        Dialogs.Run(Sub() main.Close())
        PubModel.gMainform = Nothing : PubModel.MainUI = Nothing
    End Sub
End Class
