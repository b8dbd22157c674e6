Imports System.IO
Imports System.Reflection
Imports Ex.SecViewer

''' <summary>
''' Opening and viewing plain records (RecordData) through FormMain as the program does it.
''' </summary>
Public Class RecordViewTests
    Implements IDisposable

    ''' <summary>
    ''' One fresh folder per test instance; each test writes its records there and Dispose deletes
    ''' it.
    ''' </summary>
    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), "recview_" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' The default instance shared by every test, as the program uses it; the constructor shows it
    ''' and Dispose closes it.
    ''' </summary>
    Private ReadOnly main As FormMain = Ex.SecViewer.My.MyProject.Forms.FormMain
    Private ReadOnly msgs As New List(Of String)

    Public Sub New()
        main.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        main.Close()
        Directory.Delete(dir, True)
    End Sub

    ''' <summary>Opens path through FormMain (message boxes answered OK) and returns the record window.</summary>
    Private Function Open(ByVal path As String) As FormRecord
        ' Message boxes are answered OK, and their texts are kept in msgs for the test to check
        ' afterwards.
        Using h = ModalHelper.Answer(DialogResult.OK)
            main.OpenFileMdiChild(path)
            ' Lets the new child window open and activate before ActiveMdiChild is read.
            Application.DoEvents()
            msgs.AddRange(h.Messages)
        End Using
        ' Nothing when no record window is active, as after a file that cannot be read.
        Return TryCast(main.ActiveMdiChild, FormRecord)
    End Function

    ''' <summary>Topmost row of column x of the graph painted in colour c (-1 if none).</summary>
    Private Shared Function TraceY(ByVal frm As FormRecord, ByVal x As Integer, ByVal c As Color) As Integer
        ' Scans column x from top to bottom, so the first match is the highest pixel of that
        ' colour; -1 means the trace does not cross x.
        Dim bmp As Bitmap = CType(frm.PicGraph.Image, Bitmap)
        For y As Integer = 0 To bmp.Height - 1
            If bmp.GetPixel(x, y).ToArgb() = c.ToArgb() Then Return y
        Next
        Return -1
    End Function

    Private Shared Function Cells(ByVal g As DataGridView, ByVal col As Integer) As String()
        ' FormattedValue is trimmed, since cells may carry padding around the shown text.
        Return g.Rows.Cast(Of DataGridViewRow).Select(Function(r) Trim(CStr(r.Cells(col).FormattedValue))).ToArray()
    End Function

    <Fact>
    Public Sub OpenMainShowsGroupsTracesCursorListsAndInstantValues()
        Dim frm As FormRecord = Open(RecordData.WriteMain(dir))
        Assert.Empty(msgs)
        ' Two trend files in the chain, each holding PerFile records.
        Assert.Equal(2 * RecordData.PerFile, frm.RecCnt)
        Assert.EndsWith("M0001.dm", frm.Text)
        ' Groups with channels get a visible button named from the file.
        Dim grp = AllControls(frm).OfType(Of RadioButton).Where(Function(r) r.Visible).Select(Function(r) r.Text).ToArray()
        Assert.Equal(RecordData.GrpNames, grp)
        ' Scale buttons and traces of group 1 (ch1 red, ch2 blue); common alarm strip at 20..22.
        Assert.Contains("CH01", AllControls(frm).OfType(Of Button).Where(Function(b) b.Visible).Select(Function(b) b.Text))
        ' Greater than 0 only shows that the trace is drawn at x; the exact height is not checked.
        Assert.True(TraceY(frm, 100, PublicDefine.ColorTbl(0).bgcl) > 0)
        Assert.True(TraceY(frm, 5, PublicDefine.ColorTbl(1).bgcl) > 0)
        Dim icon As Bitmap = CType(frm.PicIcon.Image, Bitmap)
        ' On the icon's bottom row, x = 21 lies inside the alarm strip and x = 30 outside it.
        Assert.Equal(Color.DeepPink.ToArgb(), icon.GetPixel(21, icon.Height - 1).ToArgb())
        Assert.NotEqual(Color.DeepPink.ToArgb(), icon.GetPixel(30, icon.Height - 1).ToArgb())
        ' Cursor at record 0.
        Assert.Equal("2024/01/02 03:04:00", frm.GrpCur.Text)
        Assert.Equal("TI-101", frm.DgvCur.Item(1, 0).Value)
        ' Units are appended to each value: ch1 is 0 at record 0 and ch2 is 0.5.
        Assert.Equal("0 [℃]", CStr(frm.DgvCur.Item(2, 0).Value).Trim())
        Assert.Equal("0.5 [m3/h]", CStr(frm.DgvCur.Item(5, 0).Value).Trim())
        ' Lists: alarms, events, all (with the record each points at), comments.
        Assert.Equal({"2024/01/02 03:04:03", "2024/01/02 03:04:08"}, Cells(frm.DgvAlm, 0))
        Assert.Equal({"High", "Recovered"}, Cells(frm.DgvAlm, 3))
        Assert.Equal(RecordData.EvtMsgs, Cells(frm.DgvEvt, 2))
        Assert.Equal(RecordData.Events.Select(Function(e) e.idx.ToString()).ToArray(), Cells(frm.DgvAll, 3))
        Assert.Equal(RecordData.CmtText, Cells(frm.DgvCmt, 2))
        Assert.Equal(RecordData.CmtIdx.Select(Function(i) i.ToString()).ToArray(), Cells(frm.DgvCmt, 3))
        Assert.Equal(RecordData.CmtCh.Select(Function(i) i.ToString()).ToArray(), Cells(frm.DgvCmt, 1))
        ' Instant values, row = record: ch1, ch2, ch3 max/min, ch4.
        Dim row = frm.DgvInst.Rows(150).Cells.Cast(Of DataGridViewCell).Select(Function(c) Trim(CStr(c.Value))).ToArray()
        ' Record 150 lies 150 s after 03:04:00, at 03:06:30; ch2 shows 150.5 and ch3 shows its max
        ' 300 and min 150.
        Assert.Equal({"2024/01/02 03:06:30", "150", "", "150.5", "", "300", "150", "98.50"}, row.Take(8).ToArray())
        ' Group 2 shows its channels at its own cursor.
        AllControls(frm).OfType(Of RadioButton).First(Function(r) r.Text = "GROUP-B").PerformClick()
        Assert.Equal("PI-103", frm.DgvCur.Item(1, 0).Value)
        ' The first column of group B shows two values split by a slash, each 0 at the cursor.
        Assert.Equal("0 / 0 [kPa]", CStr(frm.DgvCur.Item(2, 0).Value).Trim())
        Assert.Equal("100.00 [%]", CStr(frm.DgvCur.Item(5, 0).Value).Trim())
    End Sub

    Private Shared Function AllControls(ByVal c As Control) As IEnumerable(Of Control)
        ' Depth-first and recursive, so controls nested in panels and group boxes are found too.
        Return c.Controls.Cast(Of Control).SelectMany(Function(x) {x}.Concat(AllControls(x)))
    End Function

    <Fact>
    Public Sub OpenSubShowsOneGroupWithMilliseconds()
        Dim frm As FormRecord = Open(RecordData.WriteSub(dir))
        Assert.Empty(msgs)
        ' The sub format is also read as two files of PerFile records each.
        Assert.Equal(2 * RecordData.PerFile, frm.RecCnt)
        Assert.Equal({"SUB"}, AllControls(frm).OfType(Of RadioButton).Where(Function(r) r.Visible).Select(Function(r) r.Text).ToArray())
        ' Only one tab remains, as the comment below states.
        Assert.Equal(1, frm.TabEvt.TabPages.Count)
        Assert.Equal("2024/01/02 03:04:00.000", frm.GrpCur.Text)
        Dim row = frm.DgvInst.Rows(115).Cells.Cast(Of DataGridViewCell).Select(Function(c) Trim(CStr(c.Value))).ToArray()
        ' Record 115 is at 11.500 s, so the sub records are 0.1 s apart (115 × 0.1 = 11.5).
        Assert.Equal({"2024/01/02 03:04:11.500", "115", "", "38.5"}, row.Take(4).ToArray())
        ' Only the comment page is left, and it is the one shown.
        Assert.True(frm.TPageCmt.Visible)
        ' Select 5 (03:04:00.500) .. 195 (03:04:19.500): the 03:04:10 grid line is at 9.5 / 19.
        main.TbarZoomSel.PerformClick()
        Mouse(frm.PicGraph, "OnMouseDown", 5) : Mouse(frm.PicGraph, "OnMouseMove", 195) : Mouse(frm.PicGraph, "OnMouseUp", 195)
        Dim bmp As Bitmap = CType(frm.PicGraph.Image, Bitmap)
        ' A column counts as a grid line when more than half its pixels are Silver, so that traces
        ' crossing it do not matter.
        Dim grid = Function(x As Integer) Enumerable.Range(0, bmp.Height).Count(Function(y) bmp.GetPixel(x, y).ToArgb() = Color.Silver.ToArgb()) > bmp.Height \ 2
        Assert.True(grid(CInt(bmp.Width * 9.5 / 19)))
        ' Manual zoom on a graph wider than ten records a pixel: the rate stays at least 0.1.
        frm.PicGraph.Width = 10 * frm.RecCnt + 100
        Using h = ModalHelper.Answer(DialogResult.OK)
            ZoomManual("0.5")
            Assert.Empty(h.Messages)
        End Using
        Assert.Equal(0.1F, frm.zoomRate)
    End Sub

    <Fact>
    Public Sub ZoomItemsChangeTheGraph()
        Dim frm As FormRecord = Open(RecordData.WriteMain(dir))
        ' Zoom all shows every record at once, which leaves nothing to scroll: the bar's maximum
        ' is 0.
        main.TbarZoomAll.PerformClick()
        Assert.Equal(1, frm.zoomX)
        Assert.Equal(0, frm.SBarX.Maximum)
        Assert.True(main.TsbZoomAll.Checked)
        ' Manual: the rate (records per pixel) is capped at what fills the graph.
        ZoomManual("5")
        ' The cap truncates to one decimal: for example 400 records over 600 px gives 0.666…, × 10
        ' = 6.67, Fix gives 6, so 0.6.
        Dim cap As Double = Fix(frm.RecCnt / frm.PicGraph.Width * 10) / 10
        Assert.Equal(3, frm.zoomX)
        Assert.Equal(cap, frm.zoomRate, 3)
        Assert.Equal(Format(cap, "#0.0"), main.TstZoom.Text)
        ' A page is the graph's width times records per pixel, i.e. the number of records visible
        ' at once.
        Assert.Equal(CInt(Fix(frm.PicGraph.Width * frm.zoomRate)), frm.SBarX.LargeChange)
        ' Select: drag from record 10 to 50 in dot mode shows 10..50.
        main.TbarZoomDot.PerformClick()
        Assert.Equal(0, frm.zoomX)
        main.TbarZoomSel.PerformClick()
        ' In dot mode one pixel is one record, so dragging from x = 10 to x = 50 selects records
        ' 10..50: start 10, page 40.
        Mouse(frm.PicGraph, "OnMouseDown", 10) : Mouse(frm.PicGraph, "OnMouseMove", 50) : Mouse(frm.PicGraph, "OnMouseUp", 50)
        Assert.Equal(2, frm.zoomX)
        Assert.Equal(10, frm.SBarX.Value)
        Assert.Equal(40, frm.SBarX.LargeChange)
        ' Y levels: a smaller level gives more vertical steps; 0.1 is the largest.
        main.TbarZoomY3.PerformClick()
        Assert.Equal(0.5F, frm.zoomY)
        Assert.Equal(10, frm.SBarY.Maximum)
        main.TbarZoomY5.PerformClick()
        ' Going from level 3 (0.5) to level 5 raises the scroll range from 10 to 18 steps.
        Assert.Equal(18, frm.SBarY.Maximum)
        ' The default resets both axes: Y to 1.0 with no scroll, X back to dot mode.
        main.MenuZoomDef.PerformClick()
        Assert.Equal(1.0F, frm.zoomY)
        Assert.Equal(0, frm.SBarY.Maximum)
        Assert.Equal(0, frm.zoomX)
    End Sub

    ''' <summary>Types a rate into the toolbar's zoom box and presses Enter.</summary>
    Private Sub ZoomManual(ByVal rate As String)
        main.TstZoom.Text = rate
        ' Calls the form's private key handler directly with an Enter key, as pressing Enter in
        ' the box would.
        GetType(FormMain).GetMethod("TstZoom_KeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(main, {main.TstZoom, New KeyEventArgs(Keys.Enter)})
    End Sub

    Private Shared Sub Mouse(ByVal c As Control, ByVal ev As String, ByVal x As Integer)
        ' Calls Control's protected OnMouseDown/Move/Up through reflection so the form's handlers
        ' run; y is fixed at 10 and the left button is held.
        GetType(Control).GetMethod(ev, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {New MouseEventArgs(MouseButtons.Left, 1, x, 10, 0)})
    End Sub

    <Fact>
    Public Sub HandToolDragsTheView()
        Dim frm As FormRecord = Open(RecordData.WriteMain(dir))
        ' Cursor files lie beside the exe; under the test runner StartupPath is the runner's folder.
        For Each f As String In {"curArrow", "curMove"}
            Dim fi As FieldInfo = GetType(FormRecord).GetField(f, BindingFlags.NonPublic Or BindingFlags.Instance)
            ' The file name is kept and the folder replaced with the test's base directory, where
            ' the cursor files are found.
            fi.SetValue(frm, Path.Combine(AppDomain.CurrentDomain.BaseDirectory, Path.GetFileName(CStr(fi.GetValue(frm)))))
        Next
        ' 0.1 records a pixel is ten pixels a record, the scale the drag below relies on.
        ZoomManual("0.1")
        main.TsbDispHand.PerformClick()
        Assert.True(frm.flgTouch)
        Assert.True(main.TsbDispHand.Checked)
        Assert.NotEqual(Cursors.Default, frm.PicGraph.Cursor)
        ' Dragging 200 px to the left at about 10 px per record scrolls about 20 records on.
        Mouse(frm.PicGraph, "OnMouseDown", 500) : Mouse(frm.PicGraph, "OnMouseMove", 300) : Mouse(frm.PicGraph, "OnMouseUp", 300)
        ' 200 px at ten pixels a record is 20 records; 19 is also allowed for rounding.
        Assert.InRange(frm.SBarX.Value, 19, 20)
        ' Dragging scrolls the view only; the cursor stays on record 0.
        Assert.Equal("2024/01/02 03:04:00", frm.GrpCur.Text)
        main.TsbDispHand.PerformClick()
        Assert.Equal(Cursors.Default, frm.PicGraph.Cursor)
    End Sub

    <Fact>
    Public Sub SearchMovesTheCursorToShownMarks()
        Dim frm As FormRecord = Open(RecordData.WriteMain(dir))
        Dim at = Function() frm.GrpCur.Text
        Dim t = Function(i As Integer) RecordData.Base.AddSeconds(i).ToString("yyyy/MM/dd HH:mm:ss")
        ' Marks lie at 3, 6, 8, 10, 105 and 120 s; 120 is repeated because Next at the last mark
        ' leaves the cursor where it is.
        For Each i As Integer In {3, 6, 8, 10, 105, 120, 120}
            main.MenuSchNext.PerformClick()
            Assert.Equal(t(i), at())
        Next
        ' At record 120 ch1 reads 120, as at record 150 it reads 150.
        Assert.Equal("120 [℃]", CStr(frm.DgvCur.Item(2, 0).Value).Trim())
        main.MenuSchPrev.PerformClick()
        Assert.Equal(t(105), at())
        ' A/E/C toggles: hidden marks are skipped.
        main.MenuEvtE.PerformClick()
        main.MenuEvtC.PerformClick()
        Assert.False(frm.dspEvt)
        Assert.False(frm.dspCmt)
        Assert.False(main.TsbDispCmt.Checked)
        ' With events and comments hidden, Prev from 105 passes over them to the alarm at 8 s (the
        ' second alarm row).
        main.MenuSchPrev.PerformClick()
        Assert.Equal(t(8), at())
        main.MenuEvtA.PerformClick()
        Assert.False(main.TsbDispAlm.Checked)
        ' With alarms hidden as well, no mark is shown, and the cursor stays at 8 s.
        main.MenuSchPrev.PerformClick()
        Assert.Equal(t(8), at())
        main.TsbDispCmt.PerformClick()
        Assert.True(frm.dspCmt)
        ' Comments are shown again, so Next stops at the comment at 10 s.
        main.MenuSchNext.PerformClick()
        Assert.Equal(t(10), at())
    End Sub

    <Fact>
    Public Sub InstantAndEventPanelsHideAndShow()
        Dim frm As FormRecord = Open(RecordData.WriteMain(dir))
        main.MenuDispInst.PerformClick()
        Assert.False(frm.InstVisible)
        ' Hiding instant values collapses SplitContainer2's first panel, while the events panel
        ' keeps SplitContainer1's second panel open.
        Assert.True(frm.SplitContainer2.Panel1Collapsed)
        Assert.False(frm.SplitContainer1.Panel2Collapsed)
        main.MenuDispEvt.PerformClick()
        ' With both hidden, SplitContainer1's whole second panel collapses.
        Assert.True(frm.SplitContainer1.Panel2Collapsed)
        main.MenuDispInst.PerformClick()
        Assert.False(frm.SplitContainer1.Panel2Collapsed)
        Assert.False(frm.SplitContainer2.Panel1Collapsed)
        ' Instant values back with events still hidden: the outer panel reopens, and only the
        ' events side is collapsed.
        Assert.True(frm.SplitContainer2.Panel2Collapsed)
    End Sub

    <Fact>
    Public Sub UnreadableFileGivesTheProgramsMessage()
        Directory.CreateDirectory(dir)
        Dim bad As String = Path.Combine(dir, "BAD.dm")
        ' Ten bytes, far too short to be a record, so the reader must fail.
        File.WriteAllBytes(bad, New Byte(9) {})
        Dim frm As FormRecord = Open(bad)
        Application.DoEvents()
        ' The failure's message box is the last one Open collected.
        Assert.Equal(XmlModule.GetXmlMsg(PublicDefine.gCulture, "msg", 6), msgs.Last())
        ' The failed window is not kept as a child of FormMain.
        Assert.Empty(main.MdiChildren)
    End Sub

    <Fact>
    Public Sub MaxMinAverageComputesTheChosenItems()
        ' As DlgMaxMinAve leaves its choices: minimum and average of ch1 over the whole record.
        Dim frm As FormRecord = Open(RecordData.WriteMain(dir))
        ' The three flags mean max, min and average; only min and average are on, as the dialog
        ' would leave them.
        frm.MMAchkDisp = {0, 1, 1}
        ' Marks ch1 as the only channel to compute.
        frm.MMAchkCH(0) = 1
        frm.MMAStTim = RecordData.Base
        ' RecCnt - 1 seconds after Base is the last record, one second per record.
        frm.MMAEdTim = RecordData.Base.AddSeconds(frm.RecCnt - 1)
        frm.CalcMaxMinAve()
        ' The maximum is switched off, so its slot stays Nothing.
        Assert.Null(frm.MMAmaxv(0))
        Assert.Equal("0", Trim(frm.MMAminv(0)))
        Assert.Equal("100", Trim(frm.MMAavev(0)))
    End Sub

    <Fact>
    Public Sub ScaleSetInDlgScaleIsUsed()
        Dim frm As FormRecord = Open(RecordData.WriteMain(dir))
        ' ch1's height at x = 100 on its own 0..1000 scale, to compare with after the scale
        ' change.
        Dim before As Integer = TraceY(frm, 100, PublicDefine.ColorTbl(0).bgcl)
        ' ch1 (0..1000) gets its own range 0..200: record 100 moves from near the bottom to mid height.
        Using ModalHelper.Handle(Of DlgScale)(Sub(d)
                                                 Dim row = d.DgvScl.Rows(0)
                                                 ' The manual flag must be ticked for the Lo/Hi
                                                 ' values of row 0 (ch1) to be used.
                                                 row.Cells(d.ColMan.Index).Value = True
                                                 row.Cells(d.ColLo.Index).Value = "0"
                                                 row.Cells(d.ColHi.Index).Value = "200"
                                                 d.OK_Button.PerformClick()
                                             End Sub)
            frm.SetRecordScale()
        End Using
        Dim after As Integer = TraceY(frm, 100, PublicDefine.ColorTbl(0).bgcl)
        ' Narrowing the range to 0..200 must raise the trace by at least 100 px and keep it inside
        ' the picture.
        Assert.InRange(after, 1, before - 100)
    End Sub
End Class
