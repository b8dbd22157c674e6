Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports Ex.SecViewer
Imports Ex.SecViewer.FileFmtDef

''' <summary>
''' Comments, link files, joined records and CSV export on a record opened as FormMain opens it.
''' </summary>
Public Class RecordEditTests
    Implements IDisposable

    ''' <summary>
    ''' The default FormMain from My.Forms. xUnit builds a new class instance per test, so each test
    ''' gets its own temp folder, which Dispose removes.
    ''' </summary>
    Private ReadOnly main As FormMain = Ex.SecViewer.My.MyProject.Forms.FormMain
    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), "RecordEdit_" & Guid.NewGuid().ToString("N"))

    ''' <summary>
    ''' Opens the file the way FormMain does and returns the active MDI child. DoEvents lets pending
    ''' load and layout messages run before the test reads the form.
    ''' </summary>
    Private Function Open(ByVal file As String) As FormRecord
        main.Show()
        main.OpenFileMdiChild(file)
        Application.DoEvents()
        Return CType(main.ActiveMdiChild, FormRecord)
    End Function

    ''' <summary>A private field of the form (what it holds is not shown otherwise).</summary>
    Private Shared Function Priv(ByVal frm As FormRecord, ByVal name As String) As Object
        ' Reads a non-public instance field. A wrong or renamed name makes GetField return Nothing
        ' and the call fail with NullReferenceException.
        Return GetType(FormRecord).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frm)
    End Function

    ''' <summary>
    ''' Column 2 of the comment grid holds the text; rows come in display order.
    ''' </summary>
    Private Shared Function CmtTexts(ByVal frm As FormRecord) As String()
        Return frm.DgvCmt.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(2).Value)).ToArray()
    End Function

    ''' <summary>Adds a comment at the cursor through the menu, DlgInputCmt answered with text (and channel ch when given).</summary>
    Private Sub AddComment(ByVal text As String, Optional ByVal ch As Integer = -1)
        ' Runs the lambda on the dialog once it opens. Setting DialogResult closes the dialog with
        ' OK; a ch of -1 keeps the dialog's own channel choice.
        Using ModalHelper.Handle(Of DlgInputCmt)(Sub(d)
                                                      If ch >= 0 Then d.ComboCh.SelectedIndex = ch
                                                      d.TextCmt.Text = text
                                                      d.DialogResult = DialogResult.OK
                                                  End Sub)
            main.MenuCmtSet.PerformClick()
        End Using
    End Sub

    ''' <summary>
    ''' Closing main also closes its MDI children. Delete errors are swallowed so a file still held
    ''' open does not fail a passed test.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        main.Close()
        Try
            Directory.Delete(dir, True)
        Catch
        End Try
    End Sub

    <Fact>
    Public Sub CommentIsAddedAtCursorListedMarkedAndDeleted()
        Dim frm As FormRecord = Open(RecordData.WriteMain(dir))
        frm.CurPos(0) = 50
        AddComment("NEW", 1)
        ' The list is ordered by record: the new comment at record 50 falls between the file
        ' comments at records 10 and PerFile + 20 = 120.
        Assert.Equal({RecordData.CmtText(0), "NEW", RecordData.CmtText(1)}, CmtTexts(frm))
        ' Combo index 1 is listed as channel 2; column 3 holds the record index.
        Assert.Equal(2, CInt(frm.DgvCmt.Item(1, 1).Value))
        Assert.Equal(50, CInt(frm.DgvCmt.Item(3, 1).Value))
        ' Each icoInf element's buf text is taken; the mark of the new comment ends with CR and
        ' its text.
        Dim marks = CType(Priv(frm, "icoInf"), Array).Cast(Of Object)().Select(Function(i) i.GetType().GetField("buf").GetValue(i).ToString())
        Assert.Contains(marks, Function(b) b.EndsWith(vbCr & "NEW"))

        ' Deletion confirms with exactly one message box and removes only the comment added above.
        Using h = ModalHelper.Answer(DialogResult.OK)
            main.MenuCmtDel.PerformClick()
            Assert.Single(h.Messages)
        End Using
        Assert.Equal({RecordData.CmtText(0), RecordData.CmtText(1)}, CmtTexts(frm))

        ' Two more comments at the same record: the one edited in the list keeps the edit.
        AddComment("NEW2")
        AddComment("NEW3", 1)
        frm.DgvCmt.CurrentCell = frm.DgvCmt.Item(2, Array.IndexOf(CmtTexts(frm), "NEW3"))
        frm.DgvCmt.BeginEdit(True)
        frm.DgvCmt.EditingControl.Text = "EDITED"
        frm.DgvCmt.EndEdit()
        ' c.flg and c.dat are late-bound on Object. The entries with flg 1 must hold NEW2
        ' unchanged and EDITED in place of NEW3, in that order.
        Dim listed = CType(Priv(frm, "fDispCmt"), Array).Cast(Of Object)().Where(Function(c) CInt(c.flg) = 1).Select(Function(c) CStr(c.dat))
        Assert.Equal({"NEW2", "EDITED"}, listed.Where(Function(t) t.StartsWith("NEW") OrElse t = "EDITED"))
    End Sub

    <Fact>
    Public Sub CommentListRightClickDeletesThatRowAndEditKeepsTo52Bytes()
        Dim frm As FormRecord = Open(RecordData.WriteMain(dir))
        Dim onMouseDown = GetType(DataGridView).GetMethod("OnCellMouseDown", BindingFlags.NonPublic Or BindingFlags.Instance)
        ' OnCellMouseDown is protected, so it is invoked through reflection with a right click on
        ' row 1, column 0. That right click alone must select the row the context-menu delete then
        ' removes.
        onMouseDown.Invoke(frm.DgvCmt, {New DataGridViewCellMouseEventArgs(0, 1, 5, 5, New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0))})
        Assert.True(frm.DgvCmt.Rows(1).Selected)
        Using ModalHelper.Answer(DialogResult.OK)
            frm.TsmCmtDel.PerformClick()
        End Using
        Assert.Equal({RecordData.CmtText(0)}, CmtTexts(frm))

        frm.DgvCmt.CurrentCell = frm.DgvCmt.Item(2, 0)
        Assert.True(frm.DgvCmt.BeginEdit(True))
        Dim tb = CType(frm.DgvCmt.EditingControl, TextBox)
        ' 26 full-width characters take 2 bytes each in code page 932, 52 bytes in all, so even
        ' the one-byte keys "A" and "." must be rejected (Handled True).
        tb.Text = New String("あ"c, 26)
        For Each c As Char In "A."
            Dim key As New KeyPressEventArgs(c)
            GetType(Control).GetMethod("OnKeyPress", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(tb, {key})
            Assert.True(key.Handled)
        Next
        frm.DgvCmt.EndEdit()
        ' The stored text is still the 26 characters after EndEdit.
        Assert.Equal(New String("あ"c, 26), CType(Priv(frm, "fDispCmt"), Array).Cast(Of Object)().Select(Function(c) c.GetType().GetField("dat").GetValue(c)).First(Function(s) s IsNot Nothing AndAlso s.ToString().StartsWith("あ")))
    End Sub

    <Fact>
    Public Sub LinkFileReopensWithSameDataGroupsScalesAndComments()
        Dim frm As FormRecord = Open(RecordData.WriteMain(dir))
        ' The dialog's group gidx gets a manual scale of -50..150 on channel slot 1 in
        ' PublicDefine.wkLink, which SetRecordScale applies on OK.
        Using ModalHelper.Handle(Of DlgScale)(Sub(d)
                                                   PublicDefine.wkLink.grp(d.gidx).ch(1).man = 1
                                                   PublicDefine.wkLink.grp(d.gidx).ch(1).mLo = -50
                                                   PublicDefine.wkLink.grp(d.gidx).ch(1).mHi = 150
                                                   d.DialogResult = DialogResult.OK
                                               End Sub)
            frm.SetRecordScale()
        End Using
        ' Record 150 lies in T0002; the comma in the text must survive the link file.
        frm.CurPos(0) = 150
        Using ModalHelper.Handle(Of DlgInputCmt)(Sub(d)
                                                      d.TextCmt.Text = "LINKED, TEXT"
                                                      d.DialogResult = DialogResult.OK
                                                  End Sub)
            frm.SetNewComment()
        End Using
        Dim dlk As String = Path.Combine(dir, "saved.dlk")
        ' A save that fails leaves the form on the file it shows.
        Dim shown As String = frm.FilePath
        Using ModalHelper.Answer(DialogResult.OK)
            ' The missing folder makes this save fail; its error box is answered OK.
            frm.SaveLinkFile(Path.Combine(dir, "missing", "saved.dlk"))
        End Using
        Assert.Equal(shown, frm.FilePath)
        frm.SaveLinkFile(dlk)   'MenuFileSave の SaveFileDialog の先

        Dim frm2 As FormRecord
        ' Reopening the link file must show no message box.
        Using h = ModalHelper.Answer(DialogResult.OK)
            frm2 = Open(dlk)
            Assert.Empty(h.Messages)
        End Using
        Assert.NotSame(frm, frm2)
        Assert.Equal(dlk, frm2.FilePath)
        Assert.Equal(frm.RecCnt, frm2.RecCnt)
        Assert.Equal(CmtTexts(frm), CmtTexts(frm2))
        Assert.Equal(frm.DgvCmt.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(0).Value), frm2.DgvCmt.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(0).Value))
        ' stLinkData is compared field by field: headers, chain names, colours, tags, the manual
        ' scale and group channel numbers.
        Dim l1 As DispFmtDef.stLinkData = Priv(frm, "fLink"), l2 As DispFmtDef.stLinkData = Priv(frm2, "fLink")
        Assert.Equal({l1.serialno, l1.softversion, l1.prevfname, l1.nextfname, l1.mngfname}, {l2.serialno, l2.softversion, l2.prevfname, l2.nextfname, l2.mngfname})
        Assert.Equal(l1.fname, l2.fname)
        For c As Integer = 0 To 3
            Assert.Equal(l1.ch(c).cl.ToArgb(), l2.ch(c).cl.ToArgb())
            Assert.Equal(l1.ch(c).tagno, l2.ch(c).tagno)
        Next
        Assert.Equal({1, -50, 150}, {l2.grp(0).ch(1).man, l2.grp(0).ch(1).mLo, l2.grp(0).ch(1).mHi})
        Assert.Equal(l1.grp(1).ch.Select(Function(g) g.cno), l2.grp(1).ch.Select(Function(g) g.cno))
    End Sub

    <Fact>
    Public Sub UniteNextJoinsTheNextFileOfTheChain()
        RecordData.WriteMain(dir)
        ' Opening T0001.dmt alone gives PerFile records. Unite follows its next-file name to
        ' T0002, doubling the count, bringing in both comments and moving the end to Base + 199 s.
        Dim frm As FormRecord = Open(Path.Combine(dir, "T0001.dmt"))
        Assert.Equal(RecordData.PerFile, frm.RecCnt)
        main.MenuUniteNext.PerformClick()
        Assert.Equal(2 * RecordData.PerFile, frm.RecCnt)
        Assert.Equal(RecordData.CmtText, CmtTexts(frm))
        Assert.Equal(RecordData.Base.AddSeconds(2 * RecordData.PerFile - 1), frm.GetStEdTime(1))
    End Sub

    <Fact>
    Public Sub UniteAtChainEndOpensTheNextManagementFile()
        Dim dm As String = RecordData.WriteMain(dir)
        File.Copy(dm, Path.Combine(dir, "M0002.dm"))
        Dim b() As Byte = File.ReadAllBytes(dm)
        ' The offset comes from the marshalled layouts. The ASCII name overwrites the start of
        ' nextfmng; FillMng never sets that field, so the rest stays NUL.
        Dim off As Integer = Marshal.OffsetOf(GetType(stMainMng), "subhed").ToInt32() + Marshal.OffsetOf(GetType(stSubHedMng), "nextfmng").ToInt32()
        Text.Encoding.ASCII.GetBytes("M0002").CopyTo(b, off)
        File.WriteAllBytes(dm, b)
        Dim frm As FormRecord = Open(dm)
        Using h = ModalHelper.Answer(DialogResult.OK)
            main.MenuUniteNext.PerformClick()
            Application.DoEvents()
            Assert.Single(h.Messages)
        End Using
        ' After the one message is answered, the form is closed and M0002.dm, a copy covering the
        ' same chain, opens as the active child.
        Assert.True(frm.IsDisposed)
        Dim frm2 As FormRecord = CType(main.ActiveMdiChild, FormRecord)
        Assert.Equal("M0002.dm", Path.GetFileName(frm2.FilePath))
        Assert.Equal(2 * RecordData.PerFile, frm2.RecCnt)
    End Sub

    <Fact>
    Public Sub CsvExportWritesTrendEventAndCommentFiles()
        Dim dm As String = RecordData.WriteMain(dir)
        'the recorder's clock was set back before the last record: it is still one of "all" (rng 0)
        Using fs As New FileStream(Path.Combine(dir, "T0002.dmt"), FileMode.Open)
            ' Past the T0002 header to byte 4 of the last record (index 199), the minute of its
            ' stamp. Minute 7 becomes 5, so 03:07:19 turns into 03:05:19.
            fs.Seek(Marshal.SizeOf(GetType(stMainTrd)) + (RecordData.PerFile - 1) * 18 + 4, SeekOrigin.Begin)
            fs.WriteByte(5)
        End Using
        Dim frm As FormRecord = Open(dm)
        ' Record 30 is Base + 30 s, 03:04:30, the time expected on the last comment line.
        frm.CurPos(0) = 30
        AddComment("VALVE ""V2"", OPEN")
        Dim csv As String = Path.Combine(dir, "out.csv")
        frm.ConvDataToCSV(csv, 1, 0, frm.GetStEdTime(0), frm.GetStEdTime(1))   'MenuFileCsv の SaveFileDialog の先

        Dim enc = Text.Encoding.GetEncoding(932)
        Dim trd() As String = File.ReadAllLines(Path.Combine(dir, "out_dmt.csv"), enc)
        Assert.Equal("Serial No.,""" & RecordData.SerialNo & """", trd(0))
        Assert.Contains("04,Instant,Magenta,2,0,10000,""%"",""LI-104"",""チャンネル4""", trd)
        Dim rows = trd.Where(Function(l) l.StartsWith("2024/")).ToArray()
        Assert.Equal(2 * RecordData.PerFile, rows.Length)
        ' Record 10: ch1 10, ch2 105 with one decimal is 10.5, ch3 max 20 and min 10, ch4 (10000 -
        ' 10) / 100 = 99.90.
        Assert.Equal("2024/01/02,03:04:10,000,      10,    10.5,      20,      10,   99.90", rows(10))
        ' Embedded quotes are doubled inside the quoted field.
        Assert.Contains(File.ReadAllLines(Path.Combine(dir, "out_dme.csv"), enc), Function(l) l.EndsWith(",""PUMP """"P1"""" START"""))
        Dim cmt() As String = File.ReadAllLines(Path.Combine(dir, "out_dmc.csv"), enc)
        ' The second file comment is at record 120, 03:06:00, on channel 2.
        Assert.Contains("2024/01/02,03:06:00.0,02,""" & RecordData.CmtText(1) & """", cmt)
        Assert.Equal("2024/01/02,03:04:30.0,01,""VALVE """"V2"""", OPEN""", cmt.Last())
        ' Only the trend, event and comment files are written for a main record.
        Assert.False(File.Exists(Path.Combine(dir, "out_dms.csv")))
        ' An upper-case extension gets the suffixes too, so the files do not overwrite each other.
        frm.ConvDataToCSV(Path.Combine(dir, "up.CSV"), 1, 0, frm.GetStEdTime(0), frm.GetStEdTime(1))
        ' An upper-case extension still gets the _dmt and _dmc suffixes.
        Assert.True(File.Exists(Path.Combine(dir, "up_dmt.CSV")) AndAlso File.Exists(Path.Combine(dir, "up_dmc.CSV")))
    End Sub
End Class
