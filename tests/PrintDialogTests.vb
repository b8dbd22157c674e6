Imports Ex.SecViewer

''' <summary>
''' The print settings dialogs: what they hand back decides what the graph and report prints do.
''' </summary>
Public Class PrintDialogTests

    ''' <summary>
    ''' The record runs from 2020/01/15 10:00:00 to 2020/03/10 08:00:00. The report dialog checks
    ''' its period against these two times.
    ''' </summary>
    Private Shared ReadOnly RecSt As New Date(2020, 1, 15, 10, 0, 0)
    Private Shared ReadOnly RecEd As New Date(2020, 3, 10, 8, 0, 0)

    ''' <summary>A record window whose records run from RecSt to RecEd (the report dialog's owner).</summary>
    Private Shared Function MakeRecord() As FormRecord
        Dim main As FormMain = Ex.SecViewer.My.MyProject.Forms.FormMain   ' the start sets up the globals
        Dim frm As New FormRecord
        ' Only the first and last record times matter for the span, so two records are enough.
        Dim recs() As DispFmtDef.stDispRec = {New DispFmtDef.stDispRec(1) With {.rectime = RecSt},
                                              New DispFmtDef.stDispRec(1) With {.rectime = RecEd}}
        ' fDispRec is private, so it is set by reflection. The dialog owned by frm then sees this
        ' span without a file being loaded.
        GetType(FormRecord).GetField("fDispRec", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(frm, recs)
        Return frm
    End Function

    <Fact>
    Public Sub PreviewOptionsWriteGraphPrintOptions()
        Dim main As FormMain = Ex.SecViewer.My.MyProject.Forms.FormMain   ' the start sets up the globals
        Dim o As DispFmtDef.stPrintOpt
        ' Fields the dialog does not touch, such as title "T" and y "Y", should come back
        ' unchanged. The empty x should be replaced by the text typed.
        o.typ = 1 : o.gflg = 1 : o.fnt = 2 : o.title = "T" : o.x = "" : o.y = "Y"
        o.alm.onoff = 1 : o.alm.pos = 1
        PublicDefine.wkPrintOpt = o
        Dim prev As New DlgPreview With {.PrintType = 0}
        ' The preview is shown modelessly, so the test thread can click its Option button while
        ' the helper answers DlgPrintOpt.
        prev.Show()
        Using ModalHelper.Handle(Of DlgPrintOpt)(Sub(d)
                                                     d.RadAll.Checked = True
                                                     d.ChkPage.Checked = True
                                                     d.ChkTag.Checked = False
                                                     d.TxtX.Text = "time"
                                                     d.CmbFnt.SelectedIndex = 5
                                                     d.ChkAlm.Checked = False
                                                     d.ChkMsg.Checked = True
                                                     d.CmbMsgPos.SelectedIndex = 1
                                                     d.OK_Button.PerformClick()
                                                 End Sub)
            prev.BtnOption.PerformClick()
        End Using
        ' OK in the options closes the preview with OK: its Closed handler re-previews with them.
        Assert.Equal(DialogResult.OK, prev.DialogResult)
        With PublicDefine.wkPrintOpt
            ' The alarm is switched off but keeps position 1, and messages are on at position 1.
            Assert.Equal({0, 1, 0, 5}, {.typ, .pflg, .gflg, .fnt})
            Assert.Equal({"T", "time", "Y"}, {.title, .x, .y})
            Assert.Equal({0, 1, 1, 1, 0}, {.alm.onoff, .alm.pos, .msg.onoff, .msg.pos, .cmt.onoff})
        End With
        ' A modeless form is not disposed by closing a dialog, so it is disposed here.
        prev.Dispose()
    End Sub

    <Fact>
    Public Sub ReportWholeRecordMonthlyHandsBackRecordSpan()
        Dim frm As FormRecord = MakeRecord()
        ' The group title given here should be copied into the title box.
        Dim dlg As New DlgReportPrint With {.GrpNam = "G1", .GrpTitle = "Boiler"}
        Dim rtn As DialogResult
        Using ModalHelper.Handle(Of DlgReportPrint)(Sub(d)
                                                        d.RadMonthly.Checked = True
                                                        d.CmbFormat.SelectedIndex = 1
                                                        d.ChkAve.Checked = False
                                                        d.OK_Button.PerformClick()
                                                    End Sub)
            ' Passing frm as owner lets the dialog take its span from the record set up by
            ' MakeRecord.
            rtn = dlg.ShowDialog(frm)
        End Using
        Assert.Equal(DialogResult.OK, rtn)
        ' rng 0 means the whole record, so the handed-back times equal RecSt and RecEd exactly.
        Assert.Equal(0, dlg.rng)
        Assert.Equal({RecSt, RecEd}, {dlg.stTim, dlg.edTim})
        Assert.Equal({1, 1}, {dlg.ReportType, dlg.ReportFormat})
        ' ReportItem reads 1, 0, 1 when the average box is cleared.
        Assert.Equal({1, 0, 1}, dlg.ReportItem)
        Assert.Equal("Boiler", dlg.TxtGrpTitle.Text)
        dlg.Dispose()
        frm.Dispose()
    End Sub

    <Fact>
    Public Sub ReportSpecifiedPeriodRejectsOutsideOrInvertedThenHandsBackPickedTimes()
        Dim frm As FormRecord = MakeRecord()
        Dim dlg As New DlgReportPrint
        Dim rtn As DialogResult
        Dim stays As New List(Of Boolean)
        ' The messages come up while the dialog's own handler runs, so a second helper answers them.
        Using msgs = ModalHelper.Answer(DialogResult.OK), h = ModalHelper.Handle(Of DlgReportPrint)(Sub(d)
                                                            ' end before start
                                                            d.DatePick2.Value = New Date(2020, 2, 1)
                                                            ' A start of 2020/02/02 and an end of 2020/02/01
                                                            ' form an inverted period, which must be refused.
                                                            d.DatePick1.Value = New Date(2020, 2, 2)
                                                            d.OK_Button.PerformClick()
                                                            ' A refused OK leaves the dialog open, so Visible is
                                                            ' still True at this point.
                                                            stays.Add(d.Visible)
                                                            ' start before the record
                                                            d.DatePick1.Value = New Date(2020, 1, 14)
                                                            d.DatePick2.Value = New Date(2020, 3, 1)
                                                            d.OK_Button.PerformClick()
                                                            stays.Add(d.Visible)
                                                            d.DatePick1.Value = New Date(2020, 2, 1)
                                                            ' Only the time of day of this value is expected in
                                                            ' stTim: 2020/02/01 from DatePick1 plus 06:30:15
                                                            ' gives 2020/02/01 06:30:15.
                                                            d.TimePick1.Value = New Date(2020, 1, 1, 6, 30, 15)
                                                            d.OK_Button.PerformClick()
                                                        End Sub)
            rtn = dlg.ShowDialog(frm)
            ' The messages must come in click order: csv 7 for the inverted period, then csv 6 for
            ' the start before the record.
            Assert.Equal({GetXmlMsg(PublicDefine.gCulture, "csv", 7), GetXmlMsg(PublicDefine.gCulture, "csv", 6)}, msgs.Messages)
        End Using
        Assert.Equal({True, True}, stays)
        Assert.Equal(DialogResult.OK, rtn)
        ' rng 1 marks a period picked by hand rather than the whole record.
        Assert.Equal(1, dlg.rng)
        Assert.Equal(New Date(2020, 2, 1, 6, 30, 15), dlg.stTim)
        ' The end takes DatePick2's date with the end time left untouched. That time, 08:00:00,
        ' equals RecEd's time of day.
        Assert.Equal(New Date(2020, 3, 1, 8, 0, 0), dlg.edTim)
        Assert.Equal(0, dlg.ReportType)
        dlg.Dispose()
        frm.Dispose()
    End Sub
End Class
