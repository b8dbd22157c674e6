Imports System.IO
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports Ex.SecViewer

''' <summary>
''' The print jobs of an open record as FormMain starts them: preview, then the preview's Print
''' button to the default printer (cups-pdf "PDF", whose pages land in ~/PDF), read back with
''' pdftotext. Data from RecordData.WriteMain: record i (0..199) is Base + i s, ch1 = i, ch2 = i + 0.5.
''' </summary>
Public Class PrintTests
    Private ReadOnly main As FormMain = Ex.SecViewer.My.MyProject.Forms.FormMain

    Private Function OpenRecord() As FormRecord
        main.Show()
        main.OpenFileMdiChild(RecordData.WriteMain(Path.Combine(Path.GetTempPath(), "prt_" & Guid.NewGuid().ToString("N"))))
        Application.DoEvents()
        Return CType(main.ActiveMdiChild, FormRecord)
    End Function

    ''' <summary>Closes what a test left open (a preview after a failure) and the main window.</summary>
    Private Sub CloseAll()
        For Each f As DlgPreview In Application.OpenForms.OfType(Of DlgPreview)().ToArray()
            f.Close()
        Next
        main.Close()
    End Sub

    Private Shared Function Preview() As DlgPreview
        Application.DoEvents()
        Return Application.OpenForms.OfType(Of DlgPreview)().Single()
    End Function

    ''' <summary>
    ''' Clicks Print in the preview, answers the print dialog and the message boxes with OK
    ''' (their texts go to msgs) and returns the text of each printed page.
    ''' </summary>
    Private Shared Function PrintFromPreview(ByVal prev As DlgPreview, ByVal msgs As List(Of String)) As String()
        Dim dir As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
        Dim before() As String = If(Directory.Exists(dir), Directory.GetFiles(dir), New String() {})
        Using ModalHelper.Handle(Of Form)(Sub(f)
                                              If TypeOf f Is DlgMsgBox Then
                                                  msgs.Add(CType(f, DlgMsgBox).LblMsg.Text)
                                                  f.DialogResult = DialogResult.OK
                                              ElseIf f.GetType().Name = "DialogForm" Then  ' Mono's PrintDialog
                                                  CType(f.AcceptButton, Button).PerformClick()
                                              End If
                                          End Sub)
            prev.BtnPrint.PerformClick()
        End Using
        Dim info As String = ""
        Dim pdf As String = Nothing
        For i As Integer = 1 To 300
            If Directory.Exists(dir) Then pdf = Directory.GetFiles(dir).Except(before).FirstOrDefault()
            If pdf IsNot Nothing Then info = Run("pdfinfo", """" & pdf & """")
            If info.Contains("Pages:") Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Dim n As Integer = CInt(Regex.Match(info, "Pages:\s+(\d+)").Groups(1).Value)
        Return Enumerable.Range(1, n).Select(Function(p) Run("pdftotext", String.Format("-f {0} -l {0} -layout ""{1}"" -", p, pdf))).ToArray()
    End Function

    Private Shared Function Run(ByVal exe As String, ByVal args As String) As String
        Dim psi As New ProcessStartInfo(exe, args) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
        Using p As Process = Process.Start(psi)
            Dim s As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return s
        End Using
    End Function

    ''' <summary>Raises a left-button mouse event (OnMouseDown/Move/Up) on a control at x.</summary>
    Private Shared Sub Mouse(ByVal ctl As Control, ByVal evt As String, ByVal x As Integer)
        GetType(Control).GetMethod(evt, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(ctl, {New MouseEventArgs(MouseButtons.Left, 1, x, 50, 0)})
    End Sub

    ''' <summary>Page text with runs of blanks made one space, so that table rows can be matched.</summary>
    Private Shared Function Flat(ByVal page As String) As String
        Return Regex.Replace(page, "[ \t]+", " ")
    End Function

    <Fact>
    Public Sub GraphPrintsTheSelectedSpanPageByPage()
        Dim frm As FormRecord = OpenRecord()
        Try
            ' Select records 0 to 100 with the mouse (one record per pixel): each page spans 100
            ' records and shares its last one with the next, so records 0..199 take 2 pages.
            main.TsbZoomSel.PerformClick()
            Mouse(frm.PicGraph, "OnMouseDown", 0)
            Mouse(frm.PicGraph, "OnMouseMove", 100)
            Mouse(frm.PicGraph, "OnMouseUp", 100)
            main.MenuFilePrint.PerformClick()
            Assert.Equal("/ 2", Preview().LblPageMax.Text)
            ' Option: the print options come back from DlgPrintOpt and the preview is made anew.
            Using ModalHelper.Handle(Of DlgPrintOpt)(Sub(d)
                                                         d.TxtTitle.Text = "TREND TITLE"
                                                         d.OK_Button.PerformClick()
                                                     End Sub)
                Preview().BtnOption.PerformClick()
            End Using
            Dim msgs As New List(Of String)
            Dim pages() As String = PrintFromPreview(Preview(), msgs)
            Assert.Contains("2 page(s)", msgs.Last())
            Assert.Equal(2, pages.Length)
            Assert.All(pages, Sub(p) Assert.Contains("TREND TITLE", p))
            ' Time axis: first and last record of each page.
            Assert.Matches("03:04:00[\s\S]*03:05:40", pages(0))
            Assert.Matches("03:05:40[\s\S]*03:07:19", pages(1))
            Assert.DoesNotContain("03:07:19", pages(0))
        Finally
            CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub InstantValuesPrintEveryRecordOfTheRangeOncePerChannel()
        Dim frm As FormRecord = OpenRecord()
        Try
            Dim dlgPages As String = Nothing
            Using ModalHelper.Handle(Of DlgInstValue)(Sub(d)
                                                          d.NudColumn.Value = 1   ' one channel per page: CH1 and CH2 pages alternate
                                                          d.TimePick1.Value = RecordData.Base.AddSeconds(60)   ' from record 60
                                                          dlgPages = d.LblPrintPages.Text
                                                          d.OK_Button.PerformClick()
                                                      End Sub)
                main.MenuFileInst.PerformClick()
            End Using
            Dim n As Integer = CInt(dlgPages.Split(" "c)(0))
            Assert.Equal("/ " & n, Preview().LblPageMax.Text)
            ' The preview counts its row blocks from the range's first record, as printing does.
            Assert.Equal(60, GetType(FormRecord).GetField("bakLineIdx", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frm))
            Dim msgs As New List(Of String)
            Dim pages() As String = PrintFromPreview(Preview(), msgs)
            Assert.Contains(n & " page(s)", msgs.Last())
            Assert.Equal(n, pages.Length)
            ' Each row is "date time value"; the CH1 pages hold i and the CH2 pages i + 0.5.
            For c As Integer = 0 To 1
                Dim rows = pages.Where(Function(p, k) k Mod 2 = c).SelectMany(Function(p) Regex.Matches(p, "(\d{4}/\d\d/\d\d \d\d:\d\d:\d\d) +([\d.]+)").Cast(Of Match)()).ToList()
                Assert.Equal(140, rows.Count)
                For i As Integer = 60 To 199
                    Assert.Equal(RecordData.Base.AddSeconds(i).ToString("yyyy/MM/dd HH:mm:ss"), rows(i - 60).Groups(1).Value)
                    Assert.Equal(If(c = 0, CStr(i), i & ".5"), rows(i - 60).Groups(2).Value)
                Next
            Next
            ' Margins that leave no room for a row: one row block of pages, and the preview opens.
            Dim oldMargins As Printing.Margins = PublicDefine.wkPageSet.Margins
            PublicDefine.wkPageSet.Margins = New Printing.Margins(100, 100, 480, 480)
            Try
                Assert.Equal(2, frm.checkInstPages(New Printing.PrintDocument(), RecordData.Base, RecordData.Base.AddSeconds(199)))
                frm.PrintInstant(1, False)
                Assert.Equal("/ 2", Preview().LblPageMax.Text)
            Finally
                PublicDefine.wkPageSet.Margins = oldMargins
            End Try
        Finally
            CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub ReportsPrintTheRecordsAndDaysOfTheirPeriod()
        Dim frm As FormRecord = OpenRecord()
        Try
            ' Daily report from 03:05:00 (record 60) to the end, with max/min, average and instant (the defaults).
            Using ModalHelper.Handle(Of DlgReportPrint)(Sub(d)
                                                            d.TxtGrpTitle.Text = "DAILY"
                                                            d.TimePick1.Value = RecordData.Base.AddSeconds(60)
                                                            d.OK_Button.PerformClick()
                                                        End Sub)
                main.MenuFilePro.PerformClick()
            End Using
            Assert.Equal("/ 1", Preview().LblPageMax.Text)
            Dim page As String = Flat(PrintFromPreview(Preview(), New List(Of String)).Single())
            ' Records 03:05:00..03:07:19: ch1 60..199 (average 129.5, stored as Short 130),
            ' ch2 60.5..199.5; no record at 03:00:00, so no instant value.
            Assert.Contains(" 03:00:00 199 60 130 199.5 60.5 130.0" & vbLf, page)
            Assert.Contains(" Total 199 60 130 - 199.5 60.5 130.0 -", page)
            Assert.Contains(" 02:00:00" & vbLf, page)
            Assert.Contains("DAILY", page)

            ' A period of one whole day (as the preview's option reopens it) prints the end date too.
            frm.ReportedTim = frm.ReportstTim.AddDays(1)
            frm.PrintReport(1, False)
            Assert.Equal("/ 2", Preview().LblPageMax.Text)
            Preview().Close()

            ' Monthly from the start day 2023/12/02: the page to 2024/01/01 holds no record of 01/02.
            frm.ReportType = 1
            frm.ReportFormat = 1
            frm.ReportstTim = New Date(2023, 12, 2)
            frm.ReportedTim = RecordData.Base.AddSeconds(199)
            frm.PrintReport(1, False)
            Dim pages() As String = PrintFromPreview(Preview(), New List(Of String))
            Assert.Equal(2, pages.Length)
            Assert.DoesNotContain(" Total 199", Flat(pages(0)))
            Assert.Contains(" Total 199 0 100 - 199.5 0.5 100.0 -", Flat(pages(1)))
        Finally
            CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub MaxMinAverageListsAndPrintsMinAndAverageWithoutMax()
        OpenRecord()
        Try
            Dim rows As New List(Of String)
            Dim pages() As String = Nothing
            Using h1 = ModalHelper.Handle(Of DlgMaxMinAvePrint)(Sub(d)
                                                                    For Each r As DataGridViewRow In d.dgvMaxMinAveList.Rows
                                                                        rows.Add(String.Join("|", r.Cells.Cast(Of DataGridViewCell).Select(Function(c) CStr(c.Value).Trim())))
                                                                    Next
                                                                    d.BtnPreview.PerformClick()
                                                                    pages = PrintFromPreview(Preview(), New List(Of String))
                                                                    d.OK_Button.PerformClick()
                                                                End Sub),
                  h2 = ModalHelper.Handle(Of DlgMaxMinAve)(Sub(d)
                                                               d.ChkDisplay1.Checked = False   ' no maximum
                                                               d.OK_Button.PerformClick()
                                                           End Sub)
                main.MenuFileMma.PerformClick()
            End Using
            Assert.Equal({"CH1(℃)|TI-101|2024/01/02 03:04:00|0|100", "CH2(m3/h)|FI-102|2024/01/02 03:04:00|0.5|100.0"}, rows.Skip(2))
            Assert.Equal(3, pages.Length)   ' channel list, graph, table
            Assert.Contains(" FI-102 2024/01/02 03:04:00 0.5 100.0" & vbLf, Flat(pages(2)))
        Finally
            CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub UnsignedExtendedValueIsTheInverseOfItsCount()
        Dim ch As New DispFmtDef.stDispCh With {.burnout = 130, .recrngL = 100, .recrngH = 1100}
        ' Unsigned counts 0..60000 span Lo..Hi (10.0..110.0 at one decimal); 45000 is 85.0.
        Assert.Equal(45000, CnvExtToUCnt(850, 1, 100, 1100))
        Assert.Equal("85.0", ChDatCnvDigi(CShort(45000 - 65536), 1, ch).Trim())
        Assert.Equal("10.0", ChDatCnvDigi(0, 1, ch).Trim())
    End Sub
End Class
