' Prints or previews a report of the current group's channels. PrintReport can first collect
' settings from a dialog into form-level fields. It then builds a PrintDocument that uses the
' chosen printer's paper and works out the page total as column pages times time pages (days or
' months). checkReportFontSize steps down through font sizes until the measured date and value
' columns fit the printable area. The document raises PrintReportDoc_PrintPage once per page, and
' each call draws a page through PrintReportImageDraw. These calls rely on CurrentPage,
' PrintPageMax and the bak* indices, which PrintReport resets before any printing starts.
Imports System.Drawing.Printing

Partial Public Class FormRecord
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' preview is 1 for a modeless preview window and any other value for a direct print. Passing
    ''' dreportFlag False reuses the report settings already held in the form fields.
    ''' </summary>
    Public Sub PrintReport(ByVal preview As Integer, Optional ByVal dreportFlag As Boolean = True)
        Dim marg As System.Drawing.Printing.Margins
        Dim img_wd, img_hi, wd, hi, pagew, pageh As Integer
        Dim wsColSpn, wsRowSpn As Integer
        'レポート用データ 2016.05.27
        If dreportFlag = True Then
            dlgReport = New DlgReportPrint
            ' dreportFlag=True の場合、ダイアログモードであり印刷設定の通信が必要なため印刷設定ダイアログを開く
            dlgReport.GrpNam = RadioGrp(CurGrp).Text
            dlgReport.GrpTitle = fLink.prt.title
            ' If the dialog is cancelled, the method returns before any PrintDocument is created,
            ' so no page state is reset.
            If dlgReport.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then
                'Cancel
                dlgReport.Dispose()
                Exit Sub
            End If
            ReportPrinter = dlgReport.CmbPrinter.Text
            fLink.prt.title = dlgReport.TxtGrpTitle.Text

            ' The page layout comes from wkPageSet, while the time range, type, format and item
            ' flags are copied from the dialog before it is disposed.
            PageSet = wkPageSet
            pagePrint = dlgReport.pagePrint
            ' 印刷設定ダイアログ内の選択した画面を取得  2016.09.21
            ReportRenge = dlgReport.rng
            ReportstTim = dlgReport.stTim
            ReportedTim = dlgReport.edTim
            ReportType = dlgReport.ReportType
            ReportFormat = dlgReport.ReportFormat
            ' 2016.09.29
            Dim i As Integer
            For i = 0 To 2
                ReportItem(i) = dlgReport.ReportItem(i)
            Next
            dlgReport.Dispose()
        End If '2016.09.21
        '
        PrintDoc = New PrintDocument
        ' The PrintPage handler gets one call for each page this document produces.
        AddHandler PrintDoc.PrintPage, AddressOf PrintReportDoc_PrintPage

        ' Set initial Page information
        PrintDoc.DefaultPageSettings = PageSet
        ' set Printer information
        PrintDoc.PrinterSettings.PrinterName = ReportPrinter

        'PaperSizeをプリンタに一致させる
        marg = PrintDoc.DefaultPageSettings.Margins
        ' This swaps in the printer's own default paper but puts back the margins saved just
        ' before, so only the paper and orientation follow the printer.
        PrintDoc.DefaultPageSettings = PrintDoc.PrinterSettings.DefaultPageSettings
        PrintDoc.DefaultPageSettings.Margins = marg


        ' Columns per page: RPT_COL_SID in landscape, 16 in portrait. The page count below divides
        ' the result of checkReportColumn by this width and rounds up.
        If PrintDoc.DefaultPageSettings.Landscape = True Then
            wd = RPT_COL_SID
        Else
            wd = 16
        End If
        'ページ数の計算
        pageh = Math.Ceiling(checkReportColumn(wd) / wd)
        pagew = 1

        ' When the printer's default is landscape, the paper height is used as the image width.
        ' For example, 1169 by 827 paper with margins of 50 on each side gives a 1069 by 727 area.
        If PrintDoc.PrinterSettings.DefaultPageSettings.Landscape = True Then
            img_wd = PageSet.PaperSize.Height - PageSet.Margins.Left - PageSet.Margins.Right
            img_hi = PageSet.PaperSize.Width - PageSet.Margins.Top - PageSet.Margins.Bottom
        Else
            img_wd = PageSet.PaperSize.Width - PageSet.Margins.Left - PageSet.Margins.Right
            img_hi = PageSet.PaperSize.Height - PageSet.Margins.Top - PageSet.Margins.Bottom
        End If

        ' The chosen font size is not kept. Only the column and row spans come back, through the
        ' ByRef arguments.
        checkReportFontSize(img_wd, img_hi, PrintDoc.DefaultPageSettings.Landscape, wsColSpn, wsRowSpn)

        Dim pagecnt As Integer = 0
        Dim ts As TimeSpan = (ReportedTim - ReportstTim)
        ' For a daily report, each whole day is one page and the start date adds one more. If
        ' the leftover time crosses midnight, it adds another. E.g. 10:00 on day 1 to 08:00 on
        ' day 3 is 1 day 22h, giving 2 pages; 10:00 plus 22h falls on the next date, giving 3.
        ' 06:00 to 06:00 the next day gives 2.
        If ReportType = 0 Then
            ' Dayrepot DI/DO
            pagecnt = ts.Days
            pagecnt += 1
            Dim c As DateTime = ReportstTim
            c = c.AddHours(ts.Hours)
            c = c.AddMinutes(ts.Minutes)
            c = c.AddSeconds(ts.Seconds)
            If ReportstTim.Day <> c.Day Then pagecnt += 1

        Else
            ' For a monthly report, each elapsed month counted by GetElapsedMonths is one page
            ' across.
            pagecnt = GetElapsedMonths(ReportstTim, ReportedTim)
        End If

        pagew = pagecnt

        ' Total pages are the column pages times the time pages. For example, 2 column pages over
        ' 3 days gives 6.
        PrintPageMax = pageh * pagew
        CurrentPage = 1
        ' These resume indices start from the first channel, column, record and the start time, so
        ' page 1 begins at the top of the report.
        bakCHIdx = 0
        bakColIdx = 0
        bakRptRecIdx = 0
        bakRptLineTim = ReportstTim

        Try
            If preview = 1 Then
                ' set preview mode on
                CType(ParentForm, FormMain).previewMode = True

                ' set Print configration information
                wkPrintOpt = fLink.prt

                ' The preview is shown modelessly, with the parent form disabled.
                ' DlgReportPreview_Closed runs when the preview closes.
                Dim dpreview As New DlgPreview
                dpreview.PrintType = 3 ' Report Print Preview
                With dpreview

                    ' PrintDoc object is used at PrintPreview object, but done net methodownerdraw
                    .ppc.Document = PrintDoc

                    '
                    ' set printer set for dialog
                    With .ppc.Document.PrinterSettings
                        ' The preview's printer settings default to the full range, from page 1 to
                        ' PrintPageMax.
                        .MinimumPage = 1
                        .MaximumPage = PrintPageMax
                        'デフォルトは全ページ
                        .FromPage = .MinimumPage
                        .ToPage = .MaximumPage
                        .PrinterName = ReportPrinter
                    End With
                    With .ppc.Document
                        .DefaultPageSettings.PrinterSettings.FromPage = .PrinterSettings.FromPage
                        .DefaultPageSettings.PrinterSettings.ToPage = .PrinterSettings.ToPage
                    End With

                    ' Preview Zoom set 1=100%
                    .ppc.Zoom = 1
                    .ppc.AutoZoom = True

                    .UpDwnPage.Maximum = PrintPageMax
                    ' The page spinner is disabled when the report has only one page.
                    .UpDwnPage.Enabled = IIf(1 >= PrintPageMax, False, True)
                    .LblPageMax.Text = "/ " & PrintPageMax
                    AddHandler dpreview.Closed, AddressOf DlgReportPreview_Closed

                    Me.ParentForm.Enabled = False
                    .Show(Me)
                End With

            Else
                ' Direct Print
                PrintDoc.PrinterSettings.PrinterName = ReportPrinter

                'PaperSizeをプリンタに一致させる
                marg = PrintDoc.DefaultPageSettings.Margins
                ' Reapplies the printer's paper while keeping the margins, as was done above,
                ' before printing starts.
                PrintDoc.DefaultPageSettings = PrintDoc.PrinterSettings.DefaultPageSettings
                PrintDoc.DefaultPageSettings.Margins = marg


                ' Print raises PrintReportDoc_PrintPage once per page until HasMorePages is False.
                PrintDoc.Print()
            End If
        Catch oExcept As Exception
            ' Any failure while setting up the preview or printing is shown in a message box
            ' instead of being thrown.
            MsgBoxEx(Me, Err.Description, MsgBoxStyle.Critical, "")
        End Try
        PrintDoc.Dispose()
        If imgPrint IsNot Nothing Then imgPrint.Dispose()

    End Sub

    ''' <summary>
    ''' Tries each font size in pts from largest to smallest and returns the first one whose table
    ''' fits. COL_SPAN and ROW_SPAN are left holding that size's measurements. If no size fits, the
    ''' last size, 1 point, is returned.
    ''' </summary>
    Private Function checkReportFontSize(ByVal img_wd As Integer, ByVal img_hi As Integer, ByVal landscape As Boolean, ByRef COL_SPAN As Integer, ByRef ROW_SPAN As Integer) As Integer
        Dim minptsize As Integer = 0
        Dim retpts As Double
        Dim sampl As String
        Dim y, wd, i, limitLine As Integer
        Dim pts As Double() = New Double() {10, 9, 8, 7, 6, 5, 4.5, 4, 3.75, 3.5, 3.25, 3, 2.8, 2.6, 2.4, 2.2, 2, 1.9, 1.8, 1.7, 1.6, 1.5, 1.4, 1.3, 1.2, 1.1, 1}
        Dim maxColSpn As Integer

        ' Height reserved outside the table: 232 in landscape, 322 in portrait, plus a further 152
        ' in the fit test.
        If PrintDoc.DefaultPageSettings.Landscape = True Then
            limitLine = 232
        Else
            limitLine = 322
        End If

        ' Rows to fit: 25 for a daily report, RPT_COL_SID for a monthly one.
        If ReportType = 0 Then
            ' DayReport
            wd = 25
        Else
            ' MonthReport
            wd = RPT_COL_SID

        End If

        Dim channel_kry As String

        Dim recCnt As Integer = 0
        ' Counts the data columns across the 12 channel slots. Slots with channel number 0 and
        ' channels of type 0 or 1 are skipped. Each selected report item adds one column, and item
        ' 0 adds two. For example, 2 channels with items 0 and 1 give 6.
        For i = 0 To 11
            Dim CHidx As Integer = 0
            If fLink.rectyp = 2 Then
                If CurGrp > GrpCnt - 1 Then
                    CHidx = 0
                Else
                    CHidx = fSubTrd.grp.chno(i) - 1
                End If
            Else
                CHidx = fMainTrd.grp(CurGrp).chno(i) - 1
            End If

            If CHidx = -1 Then Continue For
            If fLink.ch(CHidx).typ = 0 Or fLink.ch(CHidx).typ = 1 Then Continue For
            Dim k As Integer = 0
            For j = 0 To 2
                If ReportItem(j) = 1 Then
                    channel_kry = RecTable(k)
                    recCnt = recCnt + 1
                    If j = 0 Then
                        recCnt = recCnt + 1
                    End If
                End If
            Next
        Next

        y = 0
        For i = 0 To pts.Length - 1
            Dim img_font As New Drawing.Font("ＭＳ ゴシック", pts(i))

            sampl = DateFmtConv(Now, DateFmt, 0)
            If fLink.reccyc = 1 Then sampl = DateFmtAddMsec(sampl, 0)


            ' Measurements use a throwaway bitmap at 96 dpi, so the results do not depend on the
            ' printer's resolution.
            Dim img_ary As New Bitmap(img_wd, img_hi)
            img_ary.SetResolution(96, 96)
            Dim importG As Graphics = Graphics.FromImage(img_ary)

            ' The date column spans 6 units, so one unit is a sixth of the sample timestamp's
            ' width. A row is the text height plus 3.
            COL_SPAN = Math.Ceiling(importG.MeasureString(sampl, img_font).Width / 6)
            ROW_SPAN = Math.Ceiling(importG.MeasureString(sampl, img_font).Height + 3)
            sampl = "99999999"
            ' An eight-digit value must fit in two units: one unit is at least half its width plus
            ' a sixteenth of that width as padding.
            minptsize = importG.MeasureString(sampl, img_font).Width / 16
            COL_SPAN = COL_SPAN + minptsize
            y = Math.Ceiling(importG.MeasureString(sampl, img_font).Width / 2) + minptsize
            If COL_SPAN < y Then
                COL_SPAN = y
            End If
            importG.Dispose()
            img_ary.Dispose()
            img_font.Dispose()

            If PrintDoc.DefaultPageSettings.Landscape = True Then
                maxColSpn = RPT_COL_SID
            Else
                maxColSpn = 16
            End If

            If recCnt < maxColSpn Then
                maxColSpn = recCnt
            End If

            ' Table width is 6 units for the date plus 2 units per data column. The data columns
            ' are capped at the page's column count. For example, with COL_SPAN 20 and 6 columns,
            ' the width is 120 + 240 = 360.
            Dim totalWd As Integer = COL_SPAN * 6 + COL_SPAN * 2 * maxColSpn
            retpts = pts(i)
            ' Both the width and the rows must fit for this size to be accepted.
            If totalWd < img_wd AndAlso ROW_SPAN * wd < img_hi - 152 - limitLine Then
                Exit For
            End If

        Next
        Return retpts
    End Function

    ''' <summary>
    ''' Draws a single page. It decides whether another page follows from CurrentPage, PrintPageMax
    ''' and the requested page range.
    ''' </summary>
    Private Sub PrintReportDoc_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim rct As Rectangle
        Dim g As Graphics

        Console.WriteLine("レポート印刷")

        ' For a partial print, the first call jumps CurrentPage to the first requested page.
        If e.PageSettings.PrinterSettings.PrintRange = PrintRange.SomePages Then
            If CurrentPage = 1 Then CurrentPage = e.PageSettings.PrinterSettings.FromPage
        End If

        ' Page units are only set for a real print, not for the preview.
        If Not CType(Me.ParentForm, FormMain).previewMode Then SetPrintPageUnit(e.Graphics)
        rct = e.MarginBounds
        If imgPrint IsNot Nothing Then imgPrint.Dispose()
        ' imgPrint is sized to the margin bounds, and its size also sets the area kept clear
        ' below.
        imgPrint = New Bitmap(rct.Width, rct.Height)
        e.Graphics.DrawImage(imgPrint, 0, 0)
        g = e.Graphics
        g.TranslateTransform(rct.Left, rct.Top)

        Try
            'グラフィック オブジェクトの座標変換を平行移動させます
            g.TranslateTransform(e.MarginBounds.Left, e.MarginBounds.Top)

            'ページイメージを作成します 
            PrintReportImageDraw(g, e)

            'グラフィック オブジェクトの座標変換をリセットします 
            ResetPrintTransform(g)

            '印刷範囲の外の色を塗りつぶします
            Dim rg As Region = New Region(e.PageBounds)
            Dim PrintArea As New Rectangle(e.MarginBounds.Left, e.MarginBounds.Top, _
                imgPrint.Width + 1, imgPrint.Height + 1)
            ' Everything outside the margin area, plus one pixel, is painted white, which hides
            ' any drawing that ran past the margins.
            rg.Exclude(PrintArea)
            g.FillRegion(System.Drawing.Brushes.White, rg)
        Catch oExcept As Exception
            MsgBoxEx(Me, oExcept.Message, MsgBoxStyle.Critical, "")
        End Try
        ' e.Graphics belongs to the print controller, which ends the page with it: not disposed here

        ''次のページ、印刷が終了するかどうか決定する
        If CType(ParentForm, FormMain).previewMode = True OrElse _
            CurrentPage >= PrintPageMax OrElse _
            (e.PageSettings.PrinterSettings.PrintRange = PrintRange.SomePages AndAlso _
             e.PageSettings.PrinterSettings.ToPage <= CurrentPage) Then
            ' In preview, each call ends the job after one page and resets CurrentPage to 1.
            e.HasMorePages = False
            If CType(ParentForm, FormMain).previewMode = True Then CurrentPage = 1
        Else
            ' Moves on to the next page. The bak* indices left by PrintReportImageDraw decide
            ' where that page continues from.
            e.HasMorePages = True
            CurrentPage += 1
        End If
    End Sub

End Class
