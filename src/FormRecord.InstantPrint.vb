' Prints the current group's instantaneous values as a table, either sent to a printer or shown in
' a preview dialog. PrintInstant gathers the settings, sizes the page and counts the pages, then
' hands a PrintDocument whose PrintPage handler calls PrintInstImageDraw once per page. Every page
' shows the timestamp column plus as many value columns as columnNum allows. Pages first run
' across all columns for one block of rows and then move down to the next block. The fields
' bakCHIdx, bakColMinMax, bakColIdx and bakLineIdx carry the resume position from one page to the
' next, so PrintInstant resets them before each run. In preview mode the position is rebuilt from
' CurrentPage alone.
Imports Ex.SecViewer.DispFmtDef
Imports Ex.SecViewer.FileFmtDef

Partial Public Class FormRecord
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' When dinstFlag is True the settings come from DlgInstValue, and cancelling it ends the
    ''' method. When it is False, the values already held in the printer, page, column and
    ''' time-range fields are reused as they stand.
    ''' </summary>
    Public Sub PrintInstant(ByVal preview As Integer, Optional ByVal dinstFlag As Boolean = True)
        If (dinstFlag = True) Then
            dlgInst = New DlgInstValue()
            dlgInst.GrpNam = RadioGrp(CurGrp).Text
            dlgInst.GrpTitle = fLink.prt.title
            dlgInst.columnMax = checkInstColumn()
            If dlgInst.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then
                dlgInst.Dispose()
                Exit Sub
            End If
            InstPrinter = dlgInst.CmbPrinter.Text
            fLink.prt.title = dlgInst.TxtGrpTitle.Text
            ' PageSet is replaced here, so a value passed to SetPageSetting only lasts when the
            ' dialog is skipped.
            PageSet = wkPageSet
            pagePrint = dlgInst.pagePrint
            columnNum = dlgInst.columnNum
            PrintRenge = dlgInst.rng
            PrintstTim = dlgInst.stTim
            PrintedTim = dlgInst.edTim
            dlgInst.Dispose()
        End If

        PrintDoc = New System.Drawing.Printing.PrintDocument
        AddHandler PrintDoc.PrintPage, AddressOf PrintInstDoc_PrintPage
        PrintDoc.DefaultPageSettings = PageSet
        PrintDoc.PrinterSettings.PrinterName = InstPrinter
        ' Margins are taken from PageSet. Page settings are then replaced by the named printer's
        ' defaults and the margins are put back, so paper size and orientation come from the
        ' printer while the margins come from PageSet. The printer name must be set first so that
        ' the right defaults are loaded.
        Dim m As System.Drawing.Printing.Margins = PrintDoc.DefaultPageSettings.Margins
        PrintDoc.DefaultPageSettings = PrintDoc.PrinterSettings.DefaultPageSettings
        PrintDoc.DefaultPageSettings.Margins = m

        ' Pages needed across the column set, using floating division. For example, 14 columns at
        ' 5 per page gives Ceiling(2.8) = 3.
        Dim cstep As Integer = CInt(Math.Ceiling(checkInstColumn() / columnNum))
        Dim line As Integer = 1
        Dim hstep As Integer = 0
        '印刷可能な用紙の幅と高さを調べる
        Dim pw, ph As Integer
        ' PaperSize gives width and height in portrait terms, so they are swapped when the
        ' printer's default is landscape before the margins are subtracted.
        If PrintDoc.PrinterSettings.DefaultPageSettings.Landscape Then
            pw = PageSet.PaperSize.Height - PageSet.Margins.Left - PageSet.Margins.Right
            ph = PageSet.PaperSize.Width - PageSet.Margins.Top - PageSet.Margins.Bottom
        Else
            pw = PageSet.PaperSize.Width - PageSet.Margins.Left - PageSet.Margins.Right
            ph = PageSet.PaperSize.Height - PageSet.Margins.Top - PageSet.Margins.Bottom
        End If
        Dim ROW_SPAN As Integer
        Dim COL_SPAN As Integer
        ' The font size returned is discarded. Only the two spans it writes back are used here.
        Call checkInstFontSize(pw, ph, PrintDoc.DefaultPageSettings.Landscape, COL_SPAN, ROW_SPAN)

        ' LP_Height always works out to 152, the strip reserved under SectionLine.
        Dim SectionLine As Integer = ph - 152
        Dim LP_Height As Integer = ph - SectionLine
        Dim HdBdArea As Integer = 88 + ROW_SPAN * 3                 ' ヘッダー/ボディ領域
        ' Counts the record rows that fit between the header block and SectionLine, capped at the
        ' record count. For example, ph 1000 gives SectionLine 848, and with ROW_SPAN 20 the
        ' header ends at 148, so (848 - 148) / 20 = 35 rows.
        For i As Integer = 0 To fDispRec.Length - 1
            If HdBdArea + ROW_SPAN > SectionLine Then
                Exit For
            End If
            HdBdArea += ROW_SPAN
            hstep += 1
        Next
        Dim secsum As Integer = 0
        ' Counts records whose time lies inside PrintstTim..PrintedTim, with both ends included,
        ' at the seconds granularity DateDiff reports.
        For idx As Integer = 0 To fDispRec.Length - 1
            Dim pTim As DateTime = fDispRec(idx).rectime
            If DateDiff(DateInterval.Second, PrintstTim, pTim) >= 0 And _
                DateDiff(DateInterval.Second, pTim, PrintedTim) >= 0 Then
                secsum += 1
            End If
        Next
        ' Pages down: for example, 50 records in range at 20 rows per page gives 3. When no row
        ' fits (hstep 0), line stays 1.
        If hstep > 0 Then line = CInt(Math.Ceiling(secsum / hstep))

        ' Total pages is pages across times pages down. For example, 3 across and 3 down gives 9,
        ' the value both the preview limits and the end-of-print test use.
        PrintPageMax = CInt(cstep * line)
        ' These resume fields are advanced by PrintInstImageDraw on each page, so they must start
        ' at zero for every new run.
        CurrentPage = 1
        bakCHIdx = 0
        bakColIdx = 0
        bakColMinMax = False
        bakLineIdx = 0
        Try
            If preview = 1 Then
                Dim win As FormMain = Me.ParentForm
                ' previewMode makes the page handler draw a single page per call and rebuild its
                ' position from CurrentPage.
                win.previewMode = True
                wkPrintOpt = fLink.prt
                Dim dlg As New DlgPreview
                With dlg
                    .PrintType = 2
                    With .ppc
                        .Document = PrintDoc
                        ' The preview's document allows pages 1..PrintPageMax, and these limits
                        ' are also copied into the default page settings' printer settings.
                        With .Document.PrinterSettings
                            .MinimumPage = 1
                            .MaximumPage = PrintPageMax
                            .FromPage = .MinimumPage
                            .ToPage = .MaximumPage
                            .PrinterName = InstPrinter
                        End With
                        With .Document
                            .DefaultPageSettings.PrinterSettings.FromPage = .PrinterSettings.FromPage
                            .DefaultPageSettings.PrinterSettings.ToPage = .PrinterSettings.ToPage
                        End With
                        .Zoom = 1
                        .AutoZoom = True
                    End With
                    .UpDwnPage.Maximum = PrintPageMax
                    .UpDwnPage.Enabled = (PrintPageMax > 1)
                    .LblPageMax.Text = "/ " & PrintPageMax
                    AddHandler dlg.Closed, AddressOf DlgInstPreview_Closed
                    Me.ParentForm.Enabled = False
                    .Show(Me)
                End With
            Else
                Dim msg As String
                msg = GetXmlMsg(gCulture, "msg", 42)
                ' The first confirmation can stop the run. The second one, below, shows the page
                ' count by replacing the "[0]" placeholder.
                If MsgBoxEx(Me, msg, MsgBoxStyle.OkCancel + MsgBoxStyle.Question, "") <> Windows.Forms.DialogResult.OK Then
                    Return
                End If
                msg = GetXmlMsg(gCulture, "msg", 47)
                msg = msg.Replace("[0]", PrintPageMax)
                If MsgBoxEx(Me, msg, MsgBoxStyle.OkCancel + MsgBoxStyle.Question, "") <> Windows.Forms.DialogResult.OK Then
                    Return
                End If
                ' Repeats the printer, margin and default-settings sequence used above so that the
                ' document printed matches the chosen printer.
                PrintDoc.PrinterSettings.PrinterName = InstPrinter
                m = PrintDoc.DefaultPageSettings.Margins
                PrintDoc.DefaultPageSettings = PrintDoc.PrinterSettings.DefaultPageSettings
                PrintDoc.DefaultPageSettings.Margins = m
                PrintDoc.Print()
            End If
        Catch ex As Exception
            ' Any failure while previewing or printing is reported in a message box rather than
            ' thrown to the caller.
            Call MsgBoxEx(Me, Err.Description, MsgBoxStyle.Critical, "")
        End Try
        PrintDoc.Dispose()
        If imgPrint IsNot Nothing Then
            imgPrint.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Picks the largest font in ftsiz whose layout fits the given area, and returns the column and
    ''' row span units for that font through the ByRef arguments. If no size fits, the last size
    ''' tried, 1, is the one reported.
    ''' </summary>
    Private Function checkInstFontSize(ByVal img_wd As Integer, ByVal img_hi As Integer, _
                                       ByVal landscape As Boolean, _
                                       ByRef COL_SPAN As Integer, ByRef ROW_SPAN As Integer) As Integer
        Dim maxwid As Integer = 0
        Dim fsize As Double
        Dim satuStr As String
        Dim ftsiz() As Double = {10, 9, 8, 7, 6, 5, 4.5, 4, 3.75, 3.5, 3.25, 3, 2.8, 2.6, 2.4, 2.2, 2, _
                                1.9, 1.8, 1.7, 1.6, 1.5, 1.4, 1.3, 1.2, 1.1, 1}
        For i As Integer = 0 To ftsiz.Length - 1

            ' A new font, bitmap and Graphics are made for each candidate and disposed at the end
            ' of that pass.
            Dim Font_B As New System.Drawing.Font("ＭＳ ゴシック", CType(ftsiz(i), Single))        '文字フォントの設定

            ' A timestamp built from the current time, with milliseconds added when reccyc is 1,
            ' stands in for the widest cell text.
            Dim dtStr As String = DateFmtConv(Now, DateFmt, 0)
            If fLink.reccyc = 1 Then
                dtStr = DateFmtAddMsec(dtStr, 0)
            End If
            Dim bitMP As New System.Drawing.Bitmap(img_wd, img_hi)
            '解像度の設定
            bitMP.SetResolution(96.0F, 96.0F)
            Dim g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(bitMP)
            '文字列を描画するのに必要な幅と高さを計算
            COL_SPAN = CInt(Math.Ceiling(g.MeasureString(dtStr, Font_B).Width / 6))
            ROW_SPAN = CInt(Math.Ceiling(g.MeasureString(dtStr, Font_B).Height + 3))

            satuStr = "99999999"

            ' Each span is widened by one sixteenth of an eight-digit sample. It is then kept at
            ' least half that sample's width plus the same margin, so a two-span value column
            ' always holds eight digits.
            maxwid = CInt(g.MeasureString(satuStr, Font_B).Width / 16)    'CH名列幅
            COL_SPAN += maxwid
            Dim mx As Integer = CInt(Math.Ceiling(g.MeasureString(satuStr, Font_B).Width / 2) + maxwid)
            If COL_SPAN < mx Then
                COL_SPAN = mx
            End If
            g.Dispose()
            bitMP.Dispose()
            Font_B.Dispose()

            ' Needed width is 6 spans for the timestamp plus 2 per value column. For example,
            ' COL_SPAN 20 with columnNum 5 gives 120 + 200 = 320, which must be under img_wd.
            Dim w As Integer = COL_SPAN * 6 + (COL_SPAN * 2) * columnNum

            fsize = ftsiz(i)
            If w < img_wd Then
                Dim h As Integer
                If landscape Then
                    h = ROW_SPAN * 23
                Else
                    h = ROW_SPAN * 43
                End If
                ' The height test uses a fixed row count that depends on orientation: 23 rows in
                ' landscape, 43 in portrait.
                If h < img_hi + 88 Then
                    Exit For
                End If
            End If
        Next
        ' CInt rounds to the nearest integer, with ties going to the even number, so 4.5 returns 4
        ' and 2.6 returns 3, while the spans were measured at the unrounded size.
        Return CInt(fsize)
    End Function

    ''' <summary>
    ''' Called once per printed or previewed page. It draws through PrintInstImageDraw and then
    ''' decides whether more pages follow.
    ''' </summary>
    Private Sub PrintInstDoc_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Console.WriteLine("瞬時値印刷")
        '印刷開始位置が２ページ目以降からの場合
        If e.PageSettings.PrinterSettings.PrintRange = System.Drawing.Printing.PrintRange.SomePages Then
            ' For a page range, the first call jumps the page counter to FromPage.
            If CurrentPage = 1 Then
                CurrentPage = e.PageSettings.PrinterSettings.FromPage
            End If
        End If

        Dim x As Integer = e.MarginBounds.Left
        Dim y As Integer = e.MarginBounds.Top
        Dim w As Integer = e.MarginBounds.Width
        Dim h As Integer = e.MarginBounds.Height
        If Not CType(Me.ParentForm, FormMain).previewMode Then SetPrintPageUnit(e.Graphics)
        ' imgPrint is a blank bitmap the size of the margin area. Its width and height give
        ' PrintInstImageDraw its drawable area and bound the clearing below.
        imgPrint = New System.Drawing.Bitmap(w, h)
        e.Graphics.DrawImage(imgPrint, 0, 0)

        Dim gr As Graphics = e.Graphics

        '原点を印刷可能開始位置に移動
        gr.TranslateTransform(x, y)

        Try
            '原点を印刷可能開始位置に移動
            gr.TranslateTransform(e.MarginBounds.Left, e.MarginBounds.Top)

            ' Drawing errors are shown in a message box, and the page still ends normally below.
            Call PrintInstImageDraw(gr, e)

            ' 用紙余白外印刷領域のクリア
            ResetPrintTransform(gr)
            ' Paints everything outside the margin rectangle white so that drawing which ran past
            ' the margins does not print. Excluding a rectangle inside the page leaves only the
            ' border strip.
            Dim rct As New System.Drawing.Region(e.PageBounds)
            Dim rct2 As New System.Drawing.Rectangle(e.MarginBounds.Left, e.MarginBounds.Top, _
                                                    imgPrint.Width + 1, imgPrint.Height + 1)
            rct.Exclude(rct2)
            gr.FillRegion(Brushes.White, rct)

        Catch ex As Exception
            Call MsgBoxEx(Me, ex.Message, MsgBoxStyle.Critical, "")
        End Try

        ' e.Graphics belongs to the print controller, which ends the page with it: not disposed here

        '印刷終了するか判断する
        If (CType(Me.ParentForm, FormMain).previewMode) OrElse (CurrentPage >= PrintPageMax) OrElse _
           (e.PageSettings.PrinterSettings.PrintRange = System.Drawing.Printing.PrintRange.SomePages _
        AndAlso e.PageSettings.PrinterSettings.ToPage <= CurrentPage) Then
            '印刷しない
            e.HasMorePages = False
            ' Preview renders one page per call and sets the counter back to 1. When printing,
            ' output stops at PrintPageMax or at ToPage for a page range.
            If CType(Me.ParentForm, FormMain).previewMode Then
                CurrentPage = 1
            End If
        Else
            '印刷する
            e.HasMorePages = True
            ' The next call then draws the following page, continuing from the resume fields this
            ' page advanced.
            CurrentPage += 1
        End If
    End Sub

    ''' <summary>
    ''' Draws one page: the header row, the record rows and the footer text. Throughout this method
    ''' x holds the vertical position and y the horizontal one, so DrawString(…, dx, x) means
    ''' horizontal dx and vertical x. On return, the resume fields point at the next page's first
    ''' channel or row block.
    ''' </summary>
    Private Sub PrintInstImageDraw(ByRef g As Graphics, ByVal e As System.Drawing.Printing.PrintPageEventArgs)

        ' cstep is recomputed here with the same formula as PrintInstant, and is only used to
        ' rebuild the position in preview.
        Dim cstep As Integer = CInt(Math.Ceiling(checkInstColumn() / columnNum))

        Dim ori_x As Integer = e.MarginBounds.Left
        Dim ori_y As Integer = e.MarginBounds.Top
        Dim smallfont As New System.Drawing.Font("ＭＳ ゴシック", 9)
        Dim fsize As Double = 6
        Dim minmax_wd As Integer
        Dim ROW_SPAN As Integer
        Dim COL_SPAN As Integer

        fsize = checkInstFontSize(e.MarginBounds.Width, e.MarginBounds.Height, _
                                  e.PageSettings.Landscape, COL_SPAN, ROW_SPAN)

        Dim bigfont As New System.Drawing.Font("ＭＳ ゴシック", CType(fsize, Single))      '文字フォントの設定
        ' Unit text is drawn one point smaller than the other cell text.
        Dim stdfont As New System.Drawing.Font("ＭＳ ゴシック", CType(fsize - 1, Single))

        Dim SectionLine As Integer = imgPrint.Height - 152
        Dim LP_Height As Integer = imgPrint.Height - SectionLine

        Dim satuStr As String

        g.TranslateTransform(0, SectionLine + LP_Height / 2 + g.MeasureString(fLink.prt.y, smallfont).Width / 2)
        g.RotateTransform(-90)
        ResetPrintTransform(g)

        g.TranslateTransform(ori_x, ori_y)

        '項目名
        Dim y As Integer
        Dim x As Integer
        Dim dx As Integer
        Dim title As String = DgvInst.Columns(0).HeaderText
        ' Centres the first column's header text vertically in the three-row header box, which
        ' starts at 85, and horizontally in its six-span width.
        x = CInt(88 + (((ROW_SPAN * 3) - g.MeasureString(title, bigfont).Height) / 2))
        y = 5
        dx = CInt(y + (((COL_SPAN * 6) - g.MeasureString(title, bigfont).Width) / 2))
        g.DrawString(title, bigfont, Brushes.Black, dx, x)

        g.DrawRectangle(Pens.Black, y, 85, COL_SPAN * 6, ROW_SPAN * 3)

        Dim bakPgSt As Integer = 0
        Dim bakCOXIdx As Integer = 0
        Dim bakCk As Boolean = False
        ' Preview can show any page on its own, so the start channel and row block are derived
        ' from CurrentPage instead of from the previous page.
        If CType(Me.ParentForm, FormMain).previewMode Then
            If cstep = 1 Then
                bakCHIdx = 0
                bakColMinMax = False
            Else
                ' Position within a horizontal strip, counted from 0. For example, with cstep 3,
                ' pages 1, 2, 3 and 4 give 0, 1, 2 and 0.
                bakPgSt = (CurrentPage Mod cstep) - 1
                If bakPgSt < 0 Then
                    bakPgSt = cstep - 1
                End If
                If bakPgSt = 0 Then
                    bakCHIdx = 0
                    bakColMinMax = False
                Else
                    Dim ch As Integer
                    ' Walks the channels counting columns, with two columns for type 1, until
                    ' bakPgSt * columnNum columns are used up. When the count is reached on a
                    ' type-1 channel's first column, the page starts on that channel's second half
                    ' (bakCk True). Otherwise it starts at the next channel.
                    For ch = 0 To 11
                        Dim chno As Integer = 0
                        If fLink.rectyp = 2 Then
                            If CurGrp <= GrpCnt - 1 Then
                                chno = fSubTrd.grp.chno(ch) - 1
                            Else
                                chno = 0
                            End If
                        Else
                            chno = fMainTrd.grp(CurGrp).chno(ch) - 1
                        End If
                        If chno <> -1 Then
                            If fLink.ch(chno).typ = 1 Then
                                bakCk = True
                            End If
                            bakCOXIdx += 1
                            If bakPgSt * columnNum <= bakCOXIdx Then
                                If fLink.ch(chno).typ = 1 Then
                                    Exit For
                                Else
                                    ch += 1
                                    Exit For
                                End If
                            Else
                                If fLink.ch(chno).typ = 1 Then
                                    bakCk = False
                                    bakCOXIdx += 1
                                    If bakPgSt * columnNum <= bakCOXIdx Then
                                        ch += 1
                                        Exit For
                                    End If
                                End If
                            End If
                        End If
                    Next
                    ' If the walk finishes without Exit For, ch is 12 and the channel loops below
                    ' draw no columns.
                    bakCHIdx = ch
                    bakColMinMax = bakCk
                End If
            End If
            '条件をオフセットから行数へ
            Dim row As Integer
            ' Counts how many rows fit under the header before SectionLine. That count is used as
            ' the row-block size in the formula below.
            For row = 0 To fDispRec.Length - 1
                If (x + ROW_SPAN * row) + ROW_SPAN * 2 > SectionLine Then
                    Exit For
                End If
            Next
            ' Each row block holds row - 1 records, and the block index is floor((CurrentPage - 1)
            ' / cstep), counted from the first record of the range. For example, with 20 rows per
            ' page, cstep 3 and page 5, floor(4 / 3) = 1, so drawing starts 20 records after it.
            bakLineIdx = Array.FindIndex(fDispRec, Function(r) DateDiff(DateInterval.Second, PrintstTim, r.rectime) >= 0) + _
                CInt((row - 1) * CUInt(System.Math.Floor((CurrentPage - 1) / cstep)))
        End If

        ' The first column step below adds another 2 spans, so the first value column starts right
        ' after the six-span timestamp box.
        y += COL_SPAN * 4
        minmax_wd = 0

        ' nextChIdx counts the channels handled on this page and becomes the next page's start
        ' channel when the row block isn't finished.
        Dim nextChIdx As Integer = bakCHIdx
        Dim bakcol As Integer = bakCHIdx
        Dim minmax As Boolean = bakColMinMax
        Dim maxcolumn As Integer = checkInstColumn()
        Dim columNo As Integer = columnNum
        For ch1st As Integer = bakcol To 11
            Dim chno1st As Integer = 0
            If fLink.rectyp = 2 Then
                If CurGrp <= GrpCnt - 1 Then
                    chno1st = fSubTrd.grp.chno(ch1st) - 1
                Else
                    chno1st = 0
                End If
            Else
                chno1st = fMainTrd.grp(CurGrp).chno(ch1st) - 1
            End If

            ' Channel numbers are stored from 1, so 0 becomes -1 and marks an empty slot. Empty
            ' slots do not advance nextChIdx.
            If chno1st = -1 Then
                Continue For
            End If
            If fLink.ch(chno1st).typ <> 0 Then
                If minmax <> True Then
                    title = "CH" & (chno1st + 1).ToString
                    x = 88
                    y += COL_SPAN * 2

                    dx = CInt(y + (((COL_SPAN * 2) - g.MeasureString(title, bigfont).Width) / 2))
                    g.DrawString(title, bigfont, Brushes.Black, dx, x)

                    satuStr = "[" + fLink.ch(chno1st).unit + "]"
                    dx = CInt(y + (((COL_SPAN * 2) - g.MeasureString(satuStr, stdfont).Width) / 2))
                    x += ROW_SPAN
                    g.DrawString(satuStr, stdfont, Brushes.Black, dx, x)

                    ' For a type-1 channel, minmax is set to True after its first column, so the
                    ' next column drawn is that channel's second half, labelled RecTable(1).
                    Select Case fLink.ch(chno1st).typ
                        Case 1
                            satuStr = RecTable(0)
                            minmax = True
                        Case 2
                            satuStr = RecTable(2)
                        Case 3
                            satuStr = RecTable(3)
                    End Select
                    dx = CInt(y + (((COL_SPAN * 2) - g.MeasureString(satuStr, bigfont).Width) / 2))
                    x += ROW_SPAN
                    g.DrawString(satuStr, bigfont, Brushes.Black, dx, x)
                    g.DrawRectangle(Pens.Black, y, 85, COL_SPAN * 2, ROW_SPAN * 3)

                    minmax_wd += 1
                End If

                ' When the page's columns are full after a type-1 first half, nextChIdx stays on
                ' that channel so the next page resumes with its second half.
                If columNo <= minmax_wd Then
                    If fLink.ch(chno1st).typ = 1 Then
                        Exit For
                    Else
                        nextChIdx += 1
                        Exit For
                    End If
                End If

                If fLink.ch(chno1st).typ = 1 Then
                    title = "CH" & (chno1st + 1).ToString
                    x = 88
                    y += COL_SPAN * 2

                    dx = CInt(y + (((COL_SPAN * 2) - g.MeasureString(title, bigfont).Width) / 2))
                    g.DrawString(title, bigfont, Brushes.Black, dx, x)

                    satuStr = "[" + fLink.ch(chno1st).unit + "]"
                    dx = CInt(y + (((COL_SPAN * 2) - g.MeasureString(satuStr, stdfont).Width) / 2))
                    x += ROW_SPAN
                    g.DrawString(satuStr, stdfont, Brushes.Black, dx, x)

                    ' The second-half header of a type-1 channel uses RecTable(1), while the first
                    ' half uses RecTable(0).
                    satuStr = RecTable(1)
                    dx = CInt(y + (((COL_SPAN * 2) - g.MeasureString(satuStr, bigfont).Width) / 2))
                    x += ROW_SPAN
                    g.DrawString(satuStr, bigfont, Brushes.Black, dx, x)

                    g.DrawRectangle(Pens.Black, y, 85, COL_SPAN * 2, ROW_SPAN * 3)
                    minmax = False
                    nextChIdx += 1
                    minmax_wd += 1
                Else
                    nextChIdx += 1
                End If

                If columNo <= minmax_wd Then
                    Exit For
                End If
            Else
                nextChIdx += 1
                Continue For
            End If
        Next

        ' rwCnt counts records by index position, including records outside the time range (see
        ' the Else branch), so that bakLineIdx can advance by it directly.
        Dim rwCnt As Integer = 0
        For i As Integer = bakLineIdx To fDispRec.Length - 1
            Dim pTim As DateTime = fDispRec(i).rectime
            If DateDiff(DateInterval.Second, PrintstTim, pTim) >= 0 And _
                DateDiff(DateInterval.Second, pTim, PrintedTim) >= 0 Then
                ' Stops before a row whose box would cross SectionLine. The first row lands at 88
                ' + 3 * ROW_SPAN, right under the header box.
                If (x + ROW_SPAN * 2) > SectionLine Then
                    Exit For
                End If
                rwCnt += 1

                title = DateFmtConv(fDispRec(i).rectime, DateFmt, 0)
                If fLink.reccyc = 1 Then
                    title = DateFmtAddMsec(title, fDispRec(i).msec)
                End If
                y = 5
                dx = CInt(y + (((COL_SPAN * 6) - g.MeasureString(title, bigfont).Width) / 2))
                x += ROW_SPAN
                g.DrawString(title, bigfont, Brushes.Black, dx, x)

                ' The row box top sits 3 above the text position.
                g.DrawRectangle(Pens.Black, y, x - 3, COL_SPAN * 6, ROW_SPAN)

                ' Every row repeats the same channel walk as the header, starting from the same
                ' saved channel and half, so the values line up under their headers.
                y += COL_SPAN * 4
                minmax_wd = 0
                nextChIdx = bakCHIdx
                bakcol = bakCHIdx
                minmax = bakColMinMax
                columNo = columnNum
                For ch1st As Integer = bakcol To 11
                    Dim chno1st As Integer = 0
                    If fLink.rectyp = 2 Then
                        If CurGrp <= GrpCnt - 1 Then
                            chno1st = fSubTrd.grp.chno(ch1st) - 1
                        Else
                            chno1st = 0
                        End If
                    Else
                        chno1st = fMainTrd.grp(CurGrp).chno(ch1st) - 1
                    End If

                    If chno1st = -1 Then
                        Continue For
                    End If

                    With fLink.ch(chno1st)
                        If .typ <> 0 Then
                            If minmax <> True Then
                                ' The first half, or the only column, shows element 0 of the
                                ' channel's data at index .ridx. A type-1 channel's second half,
                                ' below, shows element 1.
                                title = ChDatCnvDigi(fDispRec(i).dat(.ridx, 0), .dpt, fLink.ch(chno1st))
                                y += (COL_SPAN * 2)
                                dx = y
                                g.DrawString(title, bigfont, Brushes.Black, dx, x)
                                g.DrawRectangle(Pens.Black, y, x - 3, COL_SPAN * 2, ROW_SPAN)
                                If .typ = 1 Then minmax = True
                                minmax_wd += 1
                            End If

                            If columNo <= minmax_wd Then
                                If .typ = 1 Then
                                    Exit For
                                Else
                                    nextChIdx += 1
                                    Exit For
                                End If
                            End If

                            If .typ = 1 Then '(最小)
                                title = ChDatCnvDigi(fDispRec(i).dat(.ridx, 1), .dpt, fLink.ch(chno1st))
                                y += (COL_SPAN * 2)
                                dx = y
                                g.DrawString(title, bigfont, Brushes.Black, dx, x)
                                g.DrawRectangle(Pens.Black, y, x - 3, COL_SPAN * 2, ROW_SPAN)
                                minmax = False
                                nextChIdx += 1
                                minmax_wd += 1
                            Else
                                nextChIdx += 1
                            End If

                            If columNo <= minmax_wd Then
                                Exit For
                            End If
                        Else
                            nextChIdx += 1
                            Continue For
                        End If
                    End With
                Next
            Else
                ' Out-of-range records are skipped but still counted, to keep the count aligned
                ' with array indexes.
                rwCnt += 1
            End If
        Next

        '翌列処理へ
        bakColIdx += minmax_wd
        ' Once the columns drawn add up to the full column count, the row block is finished: the
        ' next page starts at column 0 of the following block. For example, 14 columns at 5 per
        ' page gives running totals of 5, 10 and 14 over three pages. Otherwise the next page
        ' keeps the same rows and continues from nextChIdx.
        If bakColIdx >= maxcolumn Then '翌行のチェック
            bakLineIdx += rwCnt
            bakColIdx = 0
            bakCHIdx = 0
            bakColMinMax = False
        Else
            bakCHIdx = nextChIdx
            bakColMinMax = minmax
        End If

        'フッター
        SectionLine = imgPrint.Height - 152
        LP_Height = imgPrint.Height - SectionLine
        'カーソル位置の印字
        DrawPicCursolForPrint(g, SectionLine, LP_Height, imgPrint.Width)

        Dim dbgcol(4) As Integer
        'システム情報
        title = GetXmlMsg(gCulture, "printhead2", 0)
        ' The message is split on commas into four labels, which prefix the machine info, software
        ' version, database version and print time.
        Dim msg() As String = Split(title, ",")
        Dim mcninf_Str As String = msg(0)
        mcninf_Str &= mcninf & "," & mcnmemo
        dbgcol(0) = CInt(g.MeasureString(mcninf_Str, smallfont).Width)
        Dim swver_Str As String = msg(1)
        swver_Str &= fLink.softversion
        swver_Str = swver_Str.Replace(ControlChars.CrLf, Space(1))
        dbgcol(1) = CInt(g.MeasureString(swver_Str, smallfont).Width)
        Dim dbver_Str As String = msg(2)
        dbver_Str &= GeneralTbl(3) & Space(1) & GetVersionXML()
        dbgcol(2) = CInt(g.MeasureString(dbver_Str, smallfont).Width)
        Dim prtim_Str As String = msg(3)
        prtim_Str &= DateFmtConv(Now, DateFmt, 0)
        dbgcol(3) = CInt(g.MeasureString(prtim_Str, smallfont).Width)
        ' Right-aligns all four info lines on the widest one. The unused fifth element is 0, so it
        ' never sets the maximum.
        Dim sx As Integer = imgPrint.Width - dbgcol.Max
        g.DrawString(mcninf_Str, smallfont, Brushes.Black, _
                     sx, 0)
        g.DrawString(swver_Str, smallfont, Brushes.Black, _
                     sx, 20)
        g.DrawString(dbver_Str, smallfont, Brushes.Black, _
                     sx, 40)
        g.DrawString(prtim_Str, smallfont, Brushes.Black, _
                     sx, 60)

        'グループタイトル
        g.DrawString(fLink.prt.title, smallfont, Brushes.Black, 0, 20)

        ' ページ
        If pagePrint = 1 Then    'ページ印刷
            ' The page number is centred 20 units above the bottom of the drawable area.
            Dim PgNum As String = String.Format("( {0}/ {1} )", CurrentPage, PrintPageMax)
            sx = CInt((imgPrint.Width - g.MeasureString(PgNum, smallfont).Width) / 2)
            Dim sy As Integer = 20
            Dim PgNumHi As Integer = imgPrint.Height - sy
            g.DrawString(PgNum, smallfont, Brushes.Black, sx, PgNumHi)
        End If
        '印刷ファイル&シリアル
        Dim pFL As String
        ' In SecMode, BatchName is printed after the file name.
        If SecMode Then
            pFL = System.IO.Path.GetFileName(FilePath) & Space(1) & BatchName
        Else
            pFL = System.IO.Path.GetFileName(FilePath)
        End If
        g.DrawString(pFL, smallfont, Brushes.Black, 0, 40)

        ' Replaces smallfont with an underlined copy for the group name, and that copy is disposed
        ' immediately after use.
        smallfont = New System.Drawing.Font("ＭＳ ゴシック", 9, System.Drawing.FontStyle.Underline)
        g.DrawString(RadioGrp(CurGrp).Text, smallfont, Brushes.Black, 0, 60)
        smallfont.Dispose()

    End Sub

    ''' <summary>
    ''' Counts the table's value columns for the current group: 2 for type 1, 1 for types 2 and 3,
    ''' and none for any other type. For example, channels of type 1, 2 and 3 give 4. In rectyp 2
    ''' with CurGrp past the last group, every slot reads channel index 0.
    ''' </summary>
    Private Function checkInstColumn() As Integer
        Dim imgw As Integer = 0
        Dim i As Integer
        For i = 0 To 11
            Dim chno As Integer
            If fLink.rectyp = 2 Then
                If CurGrp <= GrpCnt - 1 Then
                    chno = fSubTrd.grp.chno(i) - 1
                Else
                    chno = 0
                End If
            Else
                chno = fMainTrd.grp(CurGrp).chno(i) - 1
            End If

            If chno = -1 Then
                Continue For
            End If

            Select Case fLink.ch(chno).typ
                Case 1
                    imgw += 2
                    Continue For
                Case 2
                    imgw += 1
                    Continue For
                Case 3
                Case Else
                    Continue For
            End Select
            imgw += 1
        Next
        Return imgw
    End Function

    ''' <summary>
    ''' PrintInstant uses this value only when its dialog is skipped, because showing the dialog
    ''' overwrites PageSet.
    ''' </summary>
    Public Sub SetPageSetting(ByVal page As System.Drawing.Printing.PageSettings)
        PageSet = page
    End Sub

    Public Function GetSoftVer() As String
        Return fLink.softversion
    End Function

    Public Function GetGrpTitle() As String
        Return fLink.prt.title
    End Function
    Public Sub SetGrpTitle(ByVal title As String)
        fLink.prt.title = title
    End Sub

    Public Function GetGrpName() As String
        Return RadioGrp(CurGrp).Text
    End Function

    ''' <summary>
    ''' Returns 1 when the group has both type-1 and other channels, 2 when all of its channels are
    ''' type 1, and 0 when it has no type-1 channel or no channels. Unlike checkInstColumn, an
    ''' out-of-range sub group counts as having no channels.
    ''' </summary>
    Public Function CheckPrintReport() As Integer
        Dim ch As Integer = 0
        Dim i As Integer
        Dim Rec As Integer = 0
        Dim psio As Integer = 0
        For i = 0 To 11
            Dim chno As Integer
            If fLink.rectyp = 2 Then
                If CurGrp <= GrpCnt - 1 Then
                    chno = fSubTrd.grp.chno(i) - 1
                Else
                    chno = -1
                End If
            Else
                chno = fMainTrd.grp(CurGrp).chno(i) - 1
            End If

            If chno = -1 Then
                Continue For
            End If

            Select Case fLink.ch(chno).typ
                Case 1
                    psio = 1
                Case Else
                    Rec = 1
            End Select
        Next
        If Rec = 1 Then
            If psio = 1 Then
                ch = 1
            End If
        Else
            If psio = 1 Then
                ch = 2
            End If
        End If
        Return ch
    End Function

    ''' <summary>
    ''' Lists the group's type-1 channels as one-based names joined by commas, followed by three
    ''' spaces. For example, channels 3 and 7 give "CH3,CH7   ", and a group without any gives just
    ''' the spaces.
    ''' </summary>
    Public Function PrintReportMaxMin() As String
        Dim prvS As String = ""
        Dim i As Integer
        Dim Maxcnt As Integer = 0
        Dim PChIdx As Integer = 0
        For i = 0 To 11
            Dim chno As Integer
            If fLink.rectyp = 2 Then
                If CurGrp <= GrpCnt - 1 Then
                    chno = fSubTrd.grp.chno(i) - 1
                Else
                    chno = -1
                End If
            Else
                chno = fMainTrd.grp(CurGrp).chno(i) - 1
            End If

            If chno = -1 Then
                Continue For
            End If

            If fLink.ch(chno).typ = 1 Then
                If PChIdx <> 0 Then
                    prvS &= ","
                End If
                prvS &= String.Format("CH{0}", chno + 1)
                PChIdx += 1
            End If
        Next
        prvS &= Space(3)
        Return prvS
    End Function

    ''' <summary>
    ''' Counts calendar months from baseDay to day with both months included, and throws when day is
    ''' earlier. For example, 20 Jan to 10 Mar gives 0 * 12 + 2 + 1 = 3. When ReportFormat is 1, a
    ''' day-of-month earlier than baseDay's removes the unfinished month, giving 2.
    ''' </summary>
    Private Function GetElapsedMonths(ByVal baseDay As DateTime, ByVal day As DateTime) As Integer
        If day < baseDay Then
            Throw New ArgumentException()
        End If

        Dim months As Integer = (day.Year - baseDay.Year) * 12 + (day.Month - baseDay.Month) + 1

        If ReportFormat = 1 And baseDay.Day > day.Day Then
            months -= 1
        End If

        Return months
    End Function
End Class
