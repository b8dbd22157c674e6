' Renders one printed page of the channel report onto the page Graphics. It draws a date banner, a
' 4-by-3 grid of the current group's channel slots with unit and tag, and then a value table. The
' table has one row per hour (ReportType 0) or per day of a month, ends with a Total row, and is
' followed by header text on the right and title, file name, group name and an optional page
' counter on the left. Each channel adds up to four value columns chosen by ReportItem: maximum
' and minimum together, average, and the value at the row's exact time. Columns that do not fit
' spill onto following pages, and bakCHIdx, bakColIdx, bakRptRecIdx and bakRptLineTim carry the
' starting slot, printed column count, record scan start and row start time from one call to the
' next. Values come from fDispRec, limited to ReportstTim..ReportedTim and formatted by
' ChDatCnvDigi.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports System.IO.Ports

Partial Public Class FormRecord
    Inherits System.Windows.Forms.Form

    'プリント処理(イメージプリント)
    '   PrintReportImageDraw    イメージプリントのメイン処理関数
    Private Sub PrintReportImageDraw(ByRef g As Graphics, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' rowHeight and colWidth are assigned nowhere else in this method, so the cell sizes used
        ' below come only from the checkReportFontSize call. Each value column is colWidth*2 wide
        ' and the row-label column is colWidth*3 wide.
        Dim rowHeight As Integer
        Dim colWidth As Integer
        Dim i As Integer
        Dim Left As Integer
        Dim Top As Integer
        Dim posX As Integer
        Dim sgImgHeight As Integer
        Dim sgImgBottom As Integer
        Dim tim As String
        Dim X As Integer
        Dim ChX As Integer
        Dim Y As Integer
        Dim ChY As Integer
        Dim baseY As Integer
        Dim baseChY As Integer
        ' rowcnt has two uses. In preview mode it first holds the sheet index within a day or
        ' month block, and then the first channel slot for the table loops.
        Dim rowcnt As Integer
        Dim chIdx As Integer
        ' addCnt is reused. In the channel grid it is the group position across the page (0 to 3);
        ' in the table it counts the value columns drawn so far on the current row, which is what
        ' the fit checks compare with colNum.
        Dim addCnt As Integer
        ' y_num is reused. It first holds the grid row of a slot (chno \ 4), and later the number
        ' of table rows including the Total row.
        Dim y_num As Integer
        Dim objFont As Font
        ' dpt2 only receives the TryParse output; the average cells use only whether the formatted
        ' value parses as a number.
        Dim dpt2 As Double
        Dim dpt As Double
        Dim objItemFont As Font
        Dim objTitleFont As Font
        Dim colNum As Integer
        Dim colLen As Integer
        ' overDat stays 0 until the first in-range record of a data row is found on this page. At
        ' that point bakRptRecIdx is pinned to that record so that later scans start there instead
        ' of at the front of fDispRec.
        Dim overDat As Short
        Dim Info As String
        Dim SoftInfo As String
        Dim VerInfo As String
        Dim PrtInfo As String
        ' ReportPoint holds the measured widths of the four header lines. ReDim gives it five
        ' slots, and the fifth stays 0, so it cannot exceed a measured width when Max is taken.
        Dim ReportPoint() As Integer
        Dim FileTitle As String
        Dim saveTim As Date
        Dim strTim As Date
        Dim length As Integer
        Dim chno As Integer
        Dim n As Integer

        ' columnNum is how many value columns fit across one sheet: RPT_COL_SID in landscape, 16
        ' in portrait. pagettl is the number of sheets one block needs, for example 40 total
        ' columns from checkReportColumn with 16 per sheet gives Ceiling(2.5) = 3.
        If PrintDoc.DefaultPageSettings.Landscape = True Then
            '横向き
            columnNum = RPT_COL_SID
        Else
            '縦向き
            columnNum = 16
        End If
        '１行が最後に印刷できるサイズか確認(項目列数計算)
        Dim pagettl As Integer = Math.Ceiling(checkReportColumn(columnNum) / columnNum)

        ' Left and Top feed the TranslateTransform further down, so every coordinate drawn
        ' afterwards is relative to the top-left corner of the page margins.
        Left = e.MarginBounds.Left
        Top = e.MarginBounds.Top

        'イメージのサイズを設定
        objFont = New System.Drawing.Font("ＭＳ ゴシック", 9)
        dpt = CDbl(6)

        ' checkReportFontSize returns the item font size for the printable area and orientation,
        ' which replaces the 6 set just above. Because colWidth and rowHeight are passed in here
        ' and set nowhere else, this call also decides the table geometry.
        dpt = checkReportFontSize(e.MarginBounds.Width, e.MarginBounds.Height, e.PageSettings.Landscape, colWidth, rowHeight)
        objItemFont = New System.Drawing.Font("ＭＳ ゴシック", dpt)

        'y軸のタイトル分のサイズ
        sgImgHeight = imgPrint.Height - 152
        ' By the algebra H - (H - 152), sgImgBottom equals 152 whatever the image height is.
        sgImgBottom = imgPrint.Height - sgImgHeight
        g.TranslateTransform(0, sgImgHeight + sgImgBottom / 2 + g.MeasureString(fLink.prt.y, objFont).Width / 2)
        g.RotateTransform(-90)
        ResetPrintTransform(g)
        ' After this translation, all drawing below is positioned from the margin origin rather
        ' than the paper edge.
        g.TranslateTransform(Left, Top)

        '印刷開始時刻
        If ReportType = 0 Then
            ' A daily block covers pagettl consecutive pages. For example, with pagettl 3, pages
            ' 1-3 give Floor(0..2/3) = 0 and print ReportstTim's day, while pages 4-6 give 1 and
            ' print the next day. Truncating to midnight makes AddHours(n) land on whole hours.
            saveTim = ReportstTim.AddDays(CUInt(Math.Floor((CurrentPage - 1) / pagettl)))
            bakRptLineTim = New Date(saveTim.Year, saveTim.Month, saveTim.Day, 0, 0, 0)
        Else
            ' Monthly blocks group pages the same way by month. With ReportFormat 0 the start
            ' snaps to the 1st so rows follow the calendar month; otherwise ReportstTim's day is
            ' kept and the block runs from that day for one month.
            strTim = ReportstTim.AddMonths(CUInt(Math.Floor((CurrentPage - 1) / pagettl)))
            If ReportFormat = 0 Then
                bakRptLineTim = New Date(strTim.Year, strTim.Month, 1, 0, 0, 0)
            Else
                bakRptLineTim = New Date(strTim.Year, strTim.Month, strTim.Day, 0, 0, 0)
            End If
        End If

        '印刷スケール値、初期座標値設定
        If PrintDoc.DefaultPageSettings.Landscape = True Then
            ' Portrait pages start the whole layout 90 units lower (178 against 88). The banner,
            ' grid and table are all positioned from these bases.
            baseY = 88
            baseChY = 88
        Else
            baseY = 178
            baseChY = 178
        End If
        Y = baseY
        ChY = baseChY
        ChX = 5
        X = ChX

        '時刻
        If ReportType = 0 Then
            ' Daily pages show one date. Monthly pages show a range whose length comes from the
            ' start month: starting Feb 1 in a 29-day February gives length 28 and the range Feb 1
            ' to Feb 29, and starting Jan 15 gives 30 and the range Jan 15 to Feb 14.
            tim = DateFmtConv(bakRptLineTim, DateFmt, 1)
        Else
            length = DateTime.DaysInMonth(bakRptLineTim.Year, bakRptLineTim.Month) - 1
            tim = DateFmtConv(bakRptLineTim, DateFmt, 1) & "～" & DateFmtConv(bakRptLineTim.AddDays(length), DateFmt, 1)
        End If
        ' The banner box is 16 units high and sits 3 units above the text baseline Y, matching the
        ' ChY - 3 offset used for every cell below.
        g.DrawString(tim, objFont, Brushes.Black, X, Y)
        g.DrawRectangle(Pens.Black, ChX, ChY - 3, g.MeasureString(tim, objFont).Width, 16)
        ' The grid header row goes 36 units below the banner, which is two 18-unit grid rows.
        Y = Y + 36
        ChY = ChY + 36
        'タイトル
        'タイトルフォント設定
        objTitleFont = New System.Drawing.Font("ＭＳ ゴシック", 6.5)
        'チャンネル
        For addCnt = 0 To 3
            'ＣＨ番号
            tim = "CH No."
            ' Each of the four groups is 30 + 2*CH_WID wide, so group addCnt starts at 5 +
            ' addCnt*(30 + 2*CH_WID). With CH_WID 60 the groups start at 5, 155, 305 and 455. UNIT
            ' and TAG No. text is centred within 60 units.
            ChX = 5 + 30 * addCnt + CH_WID * addCnt + CH_WID * addCnt
            X = ChX + (30 - g.MeasureString(tim, objTitleFont).Width) / 2
            g.FillRectangle(Brushes.LightGray, ChX, ChY - 3, 30, 18)
            g.DrawString(tim, objTitleFont, Brushes.Black, X, Y + 5)
            g.DrawRectangle(Pens.Black, ChX, ChY - 3, 30, 18)
            '単位
            tim = "UNIT"
            ChX = ChX + 30
            X = ChX + (60 - g.MeasureString(tim, objTitleFont).Width) / 2
            g.FillRectangle(Brushes.LightGray, ChX, ChY - 3, CH_WID, 18)
            g.DrawString(tim, objTitleFont, Brushes.Black, X, Y + 5)
            g.DrawRectangle(Pens.Black, ChX, ChY - 3, CH_WID, 18)
            'TAGNO
            tim = "TAG No."
            ChX = ChX + CH_WID
            X = ChX + (60 - g.MeasureString(tim, objTitleFont).Width) / 2
            g.FillRectangle(Brushes.LightGray, ChX, ChY - 3, CH_WID, 18)
            g.DrawString(tim, objTitleFont, Brushes.Black, X, Y + 5)
            g.DrawRectangle(Pens.Black, ChX, ChY - 3, CH_WID, 18)
        Next

        'ﾃｰﾌﾞﾙ出力
        For chno = 0 To 11
            Dim chx_num As Integer = 0
            Dim objType As Byte = 0

            ' Group entries are 1-based channel numbers, and 0 marks an empty slot, giving chx_num
            ' -1. With rectyp 2 the sub-trend group is used, falling back to channel 0 when CurGrp
            ' is past GrpCnt - 1, and objType is read by slot index. Otherwise the main-trend
            ' group of CurGrp is used and objType is read by channel index.
            If fLink.rectyp = 2 Then
                If CurGrp > GrpCnt - 1 Then
                    chx_num = 0
                Else
                    chx_num = fSubTrd.grp.chno(chno) - 1
                End If
                objType = fSubTrd.ch(chno).rectyp
            Else
                chx_num = fMainTrd.grp(CurGrp).chno(chno) - 1
                If chx_num <> -1 Then
                    objType = fMainTrd.ch(chx_num).rectyp
                End If
            End If

            ' A slot whose type is 0 or 1, including an empty main-trend slot whose objType stays
            ' 0, gets outlines only, so the grid keeps all 12 cells.
            If (objType <> 1) And (objType <> 0) Then
                'ＣＨ番号
                tim = "CH" & String.Format("{0:D2}", chx_num + 1)

                y_num = chno \ 4
                addCnt = chno Mod 4

                Y = baseY + (y_num + 3) * 18
                ChY = baseChY + (y_num + 3) * 18

                ChX = 5 + 30 * addCnt + CH_WID * addCnt + CH_WID * addCnt
                X = ChX + (30 - g.MeasureString(tim, objTitleFont).Width) / 2
                g.DrawString(tim, objTitleFont, Brushes.Black, X, Y + 5)
                g.DrawRectangle(Pens.Black, ChX, ChY - 3, 30, 18)
                '単位
                tim = fLink.ch(chx_num).unit
                ChX = ChX + 30
                X = ChX + (60 - g.MeasureString(tim, objTitleFont).Width) / 2
                g.DrawString(tim, objTitleFont, Brushes.Black, X, Y + 5)
                g.DrawRectangle(Pens.Black, ChX, ChY - 3, CH_WID, 18)

                'TAGNO
                tim = fLink.ch(chx_num).tagno
                ChX = ChX + CH_WID
                X = ChX + (60 - g.MeasureString(tim, objTitleFont).Width) / 2
                g.DrawString(tim, objTitleFont, Brushes.Black, X, Y + 5)
                g.DrawRectangle(Pens.Black, ChX, ChY - 3, CH_WID, 18)

            Else
                'ＣＨ番号
                y_num = chno \ 4
                addCnt = chno Mod 4

                Y = baseY + (y_num + 3) * 18
                ChY = baseChY + (y_num + 3) * 18

                ChX = 5 + 30 * addCnt + CH_WID * addCnt + CH_WID * addCnt
                g.DrawRectangle(Pens.Black, ChX, ChY - 3, 30, 18)

                ChX = ChX + 30
                g.DrawRectangle(Pens.Black, ChX, ChY - 3, CH_WID, 18)

                ChX = ChX + CH_WID
                g.DrawRectangle(Pens.Black, ChX, ChY - 3, CH_WID, 18)

            End If
        Next
        ' The last grid row's cells span baseY + 87 to baseY + 105. The value table is therefore
        ' placed 108 units plus two row heights below the old base.
        baseY = baseY + (108 + rowHeight * 2)
        baseChY = baseChY + (108 + rowHeight * 2)

        'タイトル&データ
        If ReportType = 0 Then
            ' The corner cell spans three column widths and both header rows, and its text is
            ' centred vertically in 2*rowHeight. Daily reports take the first column header of
            ' DgvInst; monthly reports take SignPrintTable(2).
            tim = DgvInst.Columns(0).HeaderText
        Else
            tim = SignPrintTable(2)
        End If
        Y = baseY + (rowHeight * 2 - g.MeasureString(tim, objItemFont).Height) / 2
        ChY = baseChY
        ChX = 5
        X = ChX + (colWidth * 3 - g.MeasureString(tim, objItemFont).Width) / 2
        g.DrawString(tim, objItemFont, Brushes.Black, X, Y)
        g.DrawRectangle(Pens.Black, ChX, ChY - 3, colWidth * 3, rowHeight * 2)
        ' In preview mode the starting slot is derived from CurrentPage alone and the record scan
        ' restarts at index 0. Outside preview, bakCHIdx and bakRptRecIdx keep whatever the
        ' previous call left, so pages must be drawn in order.
        If CType(Me.ParentForm, FormMain).previewMode = True Then
            'プレビューの場合
            If pagettl = 1 Then
                bakCHIdx = 0
            Else
                '2行目以降か計算
                rowcnt = CurrentPage Mod pagettl - 1
                addCnt = 0
                If rowcnt < 0 Then
                    rowcnt = pagettl - 1
                End If
                If (rowcnt = 0) Then  '1行目
                    bakCHIdx = 0
                Else                'アイテムシフト
                    ' The loop walks the slots adding each printable channel's column count until
                    ' rowcnt*columnNum columns are used up. If the count overshoots, channel i did
                    ' not fit on the earlier sheet and starts this one; if it is exact, the next
                    ' slot i + 1 starts. Example: 16 columns, all items on (4 per channel), rowcnt
                    ' 1 gives bakCHIdx 4. If nothing exits, i ends at 12.
                    For i = 0 To 11
                        Dim chx_num As Integer = 0
                        If fLink.rectyp = 2 Then
                            If CurGrp > GrpCnt - 1 Then
                                chx_num = 0
                            Else
                                chx_num = fSubTrd.grp.chno(i) - 1
                            End If
                        Else
                            chx_num = fMainTrd.grp(CurGrp).chno(i) - 1
                        End If
                        If (chx_num <> -1) Then
                            If fLink.ch(chx_num).typ <> 0 And fLink.ch(chx_num).typ <> 1 Then
                                For k As Integer = 0 To 2
                                    ' Item 0 counts as two columns because its maximum and minimum
                                    ' cells sit side by side.
                                    If ReportItem(k) = 1 Then
                                        addCnt = addCnt + 1
                                        If k = 0 Then
                                            addCnt = addCnt + 1
                                        End If
                                    End If
                                Next
                                If rowcnt * columnNum < addCnt Then
                                    Exit For
                                ElseIf rowcnt * columnNum = addCnt Then
                                    i = i + 1
                                    Exit For
                                End If
                            End If
                        End If
                    Next
                    bakCHIdx = i
                End If

            End If
            ' Restarting at 0 lets the scans below search all of fDispRec for this page's rows.
            bakRptRecIdx = 0
        End If
        'データ出力
        ChX = ChX + colWidth * 3
        addCnt = 0
        chIdx = bakCHIdx
        rowcnt = bakCHIdx
        colLen = checkReportColumn(columnNum)
        colNum = columnNum

        ' This loop builds the two header rows: each channel's label on the first, spanning its
        ' columns, and its item names on the second. A channel is drawn only if all its columns
        ' fit within colNum. For example, with 16 per sheet, a 4-column channel fits after 12
        ' columns but not after 14, and it then waits for the next sheet.
        For j As Integer = rowcnt To 11
            Dim chx_num As Integer = 0
            Dim cellX As Integer = ChX

            If fLink.rectyp = 2 Then
                If CurGrp > GrpCnt - 1 Then
                    chx_num = 0
                Else
                    chx_num = fSubTrd.grp.chno(j) - 1
                End If
            Else
                chx_num = fMainTrd.grp(CurGrp).chno(j) - 1
            End If

            If chx_num <> -1 Then
                If fLink.ch(chx_num).typ <> 0 And fLink.ch(chx_num).typ <> 1 Then
                    Dim rectn As Integer = 0
                    Dim itemNo As Integer
                    For k As Integer = 0 To 2
                        If ReportItem(k) = 1 Then
                            rectn = rectn + 1
                            If k = 0 Then
                                rectn = rectn + 1
                            End If
                        End If
                    Next
                    '横項目数を超える場合、ブレーク
                    If colNum < addCnt + rectn Then
                        Exit For
                    End If

                    itemNo = 0
                    ' itemNo indexes RecTable. Item 0 uses entries 0 and 1 for its two cells, item
                    ' 1 uses entry 2 and item 2 uses entry 3. A disabled item still advances
                    ' itemNo by its width, so ReportItem {0,1,1} uses entries 2 and 3.
                    For k As Integer = 0 To 2
                        If ReportItem(k) = 1 Then
                            'アイテム描画
                            tim = RecTable(itemNo)
                            itemNo = itemNo + 1

                            X = ChX + (colWidth * 2 - g.MeasureString(tim, objItemFont).Width) / 2
                            Y = baseY + rowHeight
                            ChY = baseChY + rowHeight

                            g.DrawString(tim, objItemFont, Brushes.Black, X, Y)
                            g.DrawRectangle(Pens.Black, ChX, ChY - 3, colWidth * 2, rowHeight)
                            addCnt = addCnt + 1
                            ChX = ChX + colWidth * 2
                            If k = 0 Then
                                tim = RecTable(itemNo)
                                itemNo = itemNo + 1

                                X = ChX + (colWidth * 2 - g.MeasureString(tim, objItemFont).Width) / 2
                                Y = baseY + rowHeight
                                ChY = baseChY + rowHeight

                                g.DrawString(tim, objItemFont, Brushes.Black, X, Y)
                                g.DrawRectangle(Pens.Black, ChX, ChY - 3, colWidth * 2, rowHeight)
                                addCnt = addCnt + 1
                                ChX = ChX + colWidth * 2
                            End If
                        Else
                            If k <> 0 Then
                                itemNo = itemNo + 1
                            Else
                                itemNo = itemNo + 2
                            End If
                        End If
                    Next

                    'ＣＨ番号
                    tim = "CH" & String.Format("{0:D2}", chx_num + 1)
                    ' cellX keeps the channel's first column, so the channel label is centred over
                    ' the full width colWidth*2*rectn of its item cells. ChX is then moved to
                    ' where those cells ended.
                    Y = baseY
                    ChY = baseChY
                    ChX = cellX

                    X = ChX + (colWidth * 2 * rectn - g.MeasureString(tim, objItemFont).Width) / 2
                    g.DrawString(tim, objItemFont, Brushes.Black, X, Y)
                    g.DrawRectangle(Pens.Black, ChX, ChY - 3, colWidth * 2 * rectn, rowHeight)
                    ChX = ChX + colWidth * 2 * rectn

                    ' Once addCnt reaches colNum the sheet is full, and the remaining slots are
                    ' left for the next page.
                    If colNum > addCnt Then
                    Else
                        Exit For
                    End If
                Else
                    chIdx = chIdx + 1
                End If
            End If

        Next

        ' Daily tables have 24 hourly rows plus Total. Monthly tables have one row per day of the
        ' start month plus Total, for example 30 + 1 for a 30-day month.
        If ReportType = 0 Then
            y_num = 25
        Else
            y_num = DateTime.DaysInMonth(bakRptLineTim.Year, bakRptLineTim.Month) + 1
        End If

        'データの初期位置設定(書き込み対象の報告書)
        Y = Y + rowHeight
        overDat = 0
        For n = 0 To y_num - 1
            ' Every row except the last gets a time label: daily rows show midnight plus n hours,
            ' for example n = 13 gives "13:00:00", and monthly rows show the start date plus n
            ' days. The last row becomes the Total row.
            If n <> y_num - 1 Then
                '時刻
                If ReportType = 0 Then
                    tim = bakRptLineTim.AddHours(n).Hour.ToString("00") & ":" & bakRptLineTim.AddHours(n).Minute.ToString("00") & ":" & bakRptLineTim.AddHours(n).Second.ToString("00")
                Else
                    tim = DateFmtConv(bakRptLineTim.AddDays(n), DateFmt, 1)
                End If
            Else
                '合計
                tim = "Total"
                ChX = 5
                X = ChX + (colWidth * 3 - g.MeasureString(tim, objItemFont).Width) / 2
                Y = Y + rowHeight
                g.DrawString(tim, objItemFont, Brushes.Black, X, Y)
                g.DrawRectangle(Pens.Black, ChX, Y - 3, colWidth * 3, rowHeight)
                tim = ""
                ' ChX is set to 5 + colWidth because each cell first adds 2*colWidth. The first
                ' Total cell therefore starts at 5 + 3*colWidth, right after the label.
                ChX = ChX + colWidth
                addCnt = 0
                chIdx = bakCHIdx
                rowcnt = bakCHIdx
                colNum = columnNum
                ' The Total row walks the slots with the same fit rule as the header. When a
                ' channel does not fit, chIdx records its slot, and the code at the end of the
                ' method uses it as the next page's starting slot.
                For j As Integer = rowcnt To 11
                    Dim chx_num As Integer = 0
                    If fLink.rectyp = 2 Then
                        If CurGrp > GrpCnt - 1 Then
                            chx_num = 0
                        Else
                            chx_num = fSubTrd.grp.chno(j) - 1
                        End If
                    Else
                        chx_num = fMainTrd.grp(CurGrp).chno(j) - 1
                    End If

                    If chx_num <> -1 Then
                        If fLink.ch(chx_num).typ <> 0 And fLink.ch(chx_num).typ <> 1 Then
                            Dim rectn As Integer = 0
                            For k As Integer = 0 To 2
                                If ReportItem(k) = 1 Then
                                    rectn = rectn + 1
                                    If k = 0 Then
                                        rectn = rectn + 1
                                    End If
                                End If
                            Next
                            If colNum < addCnt + rectn Then
                                chIdx = j
                                Exit For
                            End If
                            For k As Integer = 0 To 2
                                If ReportItem(k) = 1 Then
                                    addCnt = addCnt + 1
                                    ' The exact-time item has no total, so a dash placeholder is
                                    ' drawn, placed at the cell's left edge instead of centred.
                                    ' Being the last item, it also ends the item loop.
                                    If k = 2 Then
                                        tim = "    -   "
                                        ChX = ChX + colWidth * 2
                                        X = ChX
                                        g.DrawString(tim, objItemFont, Brushes.Black, X, Y)
                                        g.DrawRectangle(Pens.Black, ChX, Y - 3, colWidth * 2, rowHeight)
                                        Exit For
                                    End If
                                    Dim dayTim As Date
                                    Dim accDat As Long
                                    Dim accCnt As Long
                                    Dim maxDat As Short
                                    Dim maxCnt As Short
                                    If ReportType = 0 Then
                                        dayTim = bakRptLineTim
                                        ' The daily total is left blank when the block's date lies
                                        ' outside ReportstTim..ReportedTim, compared by calendar
                                        ' date only.
                                        If (DateDiff(DateInterval.Second, New Date(ReportstTim.Year, ReportstTim.Month, ReportstTim.Day, 0, 0, 0), New Date(dayTim.Year, dayTim.Month, dayTim.Day, 0, 0, 0)) < 0) Or _
                                           (DateDiff(DateInterval.Second, New Date(dayTim.Year, dayTim.Month, dayTim.Day, 0, 0, 0), New Date(ReportedTim.Year, ReportedTim.Month, ReportedTim.Day, 0, 0, 0)) < 0) Then
                                            tim = ""
                                        Else
                                            accDat = 0
                                            accCnt = 0
                                            maxDat = -32768
                                            maxCnt = 0
                                            ' The scan starts at bakRptRecIdx. Records on the
                                            ' block's day that fall inside the exact report range
                                            ' contribute, records of earlier days pass without
                                            ' effect, and the first record of a later day stops
                                            ' the scan, which relies on fDispRec being in
                                            ' ascending rectime order.
                                            For recIdx As Integer = bakRptRecIdx To fDispRec.Length - 1
                                                If (DateDiff(DateInterval.Second, New Date(dayTim.Year, dayTim.Month, dayTim.Day, 0, 0, 0), New Date(fDispRec(recIdx).rectime.Year, fDispRec(recIdx).rectime.Month, fDispRec(recIdx).rectime.Day, 0, 0, 0)) = 0) Then
                                                    ' Only records within ReportstTim to ReportedTim count, as in the monthly scans.
                                                    If (DateDiff(DateInterval.Second, ReportstTim, fDispRec(recIdx).rectime) < 0) Or (DateDiff(DateInterval.Second, ReportedTim, fDispRec(recIdx).rectime) > 0) Then Continue For
                                                    With fLink.ch(chx_num)
                                                        Select Case k
                                                            Case 0  '最大
                                                                ' The maximum starts at the smallest Short value,
                                                                ' and because the comparison uses <=, even a record
                                                                ' equal to -32768 sets maxCnt. maxCnt only marks
                                                                ' that at least one record was found.
                                                                If maxDat <= fDispRec(recIdx).dat(.ridx, 0) Then
                                                                    maxDat = fDispRec(recIdx).dat(.ridx, 0)
                                                                    maxCnt = 1
                                                                End If
                                                            Case 1  '平均
                                                                ' Only records whose formatted text parses as a
                                                                ' number are added, so non-numeric renderings are
                                                                ' left out of both the sum and the count. The sum is
                                                                ' a Long so that many large readings do not
                                                                ' overflow.
                                                                If Double.TryParse(ChDatCnvDigi(fDispRec(recIdx).dat(.ridx, 0), .dpt, fLink.ch(chx_num)), dpt2) = True Then
                                                                    accDat = accDat + fDispRec(recIdx).dat(.ridx, 0)
                                                                    accCnt = accCnt + 1
                                                                End If
                                                        End Select
                                                    End With
                                                ElseIf (DateDiff(DateInterval.Second, New Date(dayTim.Year, dayTim.Month, dayTim.Day, 0, 0, 0), New Date(fDispRec(recIdx).rectime.Year, fDispRec(recIdx).rectime.Month, fDispRec(recIdx).rectime.Day, 0, 0, 0)) > 0) Then
                                                    Exit For
                                                End If
                                            Next
                                            With fLink.ch(chx_num)
                                                Select Case k
                                                    Case 0  '最大
                                                        If maxCnt = 1 Then
                                                            tim = ChDatCnvDigi(maxDat, .dpt, fLink.ch(chx_num))
                                                        Else
                                                            tim = ""
                                                        End If
                                                    Case 1  '平均
                                                        If accCnt <> 0 Then
                                                            ' "/" yields a Double, and CShort rounds halves to
                                                            ' the even neighbour. Values 10 and 11 average 10.5,
                                                            ' which prints as 10; values 11 and 12 average 11.5,
                                                            ' which prints as 12.
                                                            tim = ChDatCnvDigi(CShort(accDat / accCnt), .dpt, fLink.ch(chx_num))
                                                        Else
                                                            tim = ""
                                                        End If
                                                End Select
                                            End With
                                        End If
                                    Else
                                        dayTim = bakRptLineTim
                                        ' When the page starts on day 1, endTim is the last day of
                                        ' the same month. When it starts mid-month, for example
                                        ' day 15, endTim is day 14 of the next month, and records
                                        ' from the start day to endTim are included.
                                        Dim endTim As Date = bakRptLineTim.AddMonths(1).AddDays(-1)
                                        ' The monthly range check compares first-of-month dates,
                                        ' so a block is blank only when its whole month lies
                                        ' before the month of ReportstTim or after the month of
                                        ' ReportedTim.
                                        If (DateDiff(DateInterval.Second, New Date(ReportstTim.Year, ReportstTim.Month, 1, 0, 0, 0), New Date(dayTim.Year, dayTim.Month, 1, 0, 0, 0)) < 0) Or _
                                           (DateDiff(DateInterval.Second, New Date(dayTim.Year, dayTim.Month, 1, 0, 0, 0), New Date(ReportedTim.Year, ReportedTim.Month, 1, 0, 0, 0)) < 0) Then
                                            tim = ""
                                        Else
                                            Dim monAcc As Long = 0
                                            Dim monCnt As Long = 0
                                            Dim monMax As Short = -32768
                                            Dim monMaxCnt As Short = 0
                                            For recIdx As Integer = bakRptRecIdx To fDispRec.Length - 1
                                                Dim lastDay As Integer
                                                ' A record counts only when it is inside the exact
                                                ' report range and its calendar date lies from
                                                ' dayTim to endTim. DateDiff by Day is >= 0 on both
                                                ' sides, so both end dates are inclusive.
                                                If (DateDiff(DateInterval.Second, ReportstTim, fDispRec(recIdx).rectime) >= 0) And _
                                                   (DateDiff(DateInterval.Second, ReportedTim, fDispRec(recIdx).rectime) <= 0) Then
                                                    If (DateDiff(DateInterval.Day, dayTim.Date, fDispRec(recIdx).rectime.Date) >= 0) And _
                                                       (DateDiff(DateInterval.Day, fDispRec(recIdx).rectime.Date, endTim.Date) >= 0) Then
                                                        With fLink.ch(chx_num)
                                                            Select Case k
                                                                Case 0  '最大
                                                                    If monMax <= fDispRec(recIdx).dat(.ridx, 0) Then
                                                                        monMax = fDispRec(recIdx).dat(.ridx, 0)
                                                                        monMaxCnt = 1
                                                                    End If
                                                                Case 1  '平均
                                                                    If Double.TryParse(ChDatCnvDigi(fDispRec(recIdx).dat(.ridx, 0), .dpt, fLink.ch(chx_num)), dpt2) = True Then
                                                                        monAcc = monAcc + fDispRec(recIdx).dat(.ridx, 0)
                                                                        monCnt = monCnt + 1
                                                                    End If
                                                            End Select
                                                        End With
                                                    End If
                                                End If
                                                lastDay = DateTime.DaysInMonth(endTim.Year, endTim.Month)
                                                ' The scan stops at the first record dated after the
                                                ' last day of endTim's calendar month. With endTim
                                                ' Feb 14, records of Feb 15 onward are still read
                                                ' but excluded by the date test until the first
                                                ' March record ends the loop.
                                                If (DateDiff(DateInterval.Second, New Date(endTim.Year, endTim.Month, lastDay, 23, 59, 59), New Date(fDispRec(recIdx).rectime.Year, fDispRec(recIdx).rectime.Month, fDispRec(recIdx).rectime.Day, 0, 0, 0)) > 0) Then
                                                    Exit For
                                                End If
                                            Next
                                            With fLink.ch(chx_num)
                                                Select Case k
                                                    Case 0  '最大
                                                        If monMaxCnt = 1 Then
                                                            tim = ChDatCnvDigi(monMax, .dpt, fLink.ch(chx_num))
                                                        Else
                                                            tim = ""
                                                        End If
                                                    Case 1  '平均
                                                        If monCnt <> 0 Then
                                                            tim = ChDatCnvDigi(CShort(monAcc / monCnt), .dpt, fLink.ch(chx_num))
                                                        Else
                                                            tim = ""
                                                        End If
                                                End Select
                                            End With
                                        End If
                                    End If
                                    ChX = ChX + colWidth * 2
                                    X = ChX + (colWidth * 2 - g.MeasureString(tim, objItemFont).Width) / 2
                                    g.DrawString(tim, objItemFont, Brushes.Black, X, Y)
                                    g.DrawRectangle(Pens.Black, ChX, Y - 3, colWidth * 2, rowHeight)
                                    ' Item 0 gets a second cell holding the minimum. It uses the
                                    ' same day or month scans as the maximum, seeded with the
                                    ' largest Short value 32767, and is drawn one column to the
                                    ' right.
                                    If k = 0 Then
                                        addCnt = addCnt + 1
                                        If ReportType = 0 Then
                                            dayTim = bakRptLineTim
                                            Dim minDat As Short = 32767
                                            Dim minCnt As Short = 0
                                            If (DateDiff(DateInterval.Second, New Date(ReportstTim.Year, ReportstTim.Month, ReportstTim.Day, 0, 0, 0), New Date(dayTim.Year, dayTim.Month, dayTim.Day, 0, 0, 0)) < 0) Or _
                                               (DateDiff(DateInterval.Second, New Date(dayTim.Year, dayTim.Month, dayTim.Day, 0, 0, 0), New Date(ReportedTim.Year, ReportedTim.Month, ReportedTim.Day, 0, 0, 0)) < 0) Then
                                                tim = ""
                                            Else
                                                For recIdx As Integer = bakRptRecIdx To fDispRec.Length - 1
                                                    If (DateDiff(DateInterval.Second, New Date(dayTim.Year, dayTim.Month, dayTim.Day, 0, 0, 0), New Date(fDispRec(recIdx).rectime.Year, fDispRec(recIdx).rectime.Month, fDispRec(recIdx).rectime.Day, 0, 0, 0)) = 0) Then
                                                        If (DateDiff(DateInterval.Second, ReportstTim, fDispRec(recIdx).rectime) < 0) Or (DateDiff(DateInterval.Second, ReportedTim, fDispRec(recIdx).rectime) > 0) Then Continue For
                                                        With fLink.ch(chx_num)
                                                            If minDat >= fDispRec(recIdx).dat(.ridx, 0) Then
                                                                minDat = fDispRec(recIdx).dat(.ridx, 0)
                                                                minCnt = 1
                                                            End If
                                                        End With
                                                    ElseIf (DateDiff(DateInterval.Second, New Date(dayTim.Year, dayTim.Month, dayTim.Day, 0, 0, 0), New Date(fDispRec(recIdx).rectime.Year, fDispRec(recIdx).rectime.Month, fDispRec(recIdx).rectime.Day, 0, 0, 0)) > 0) Then
                                                        Exit For
                                                    End If
                                                Next
                                                With fLink.ch(chx_num)
                                                    If minCnt = 1 Then
                                                        tim = ChDatCnvDigi(minDat, .dpt, fLink.ch(chx_num))
                                                    Else
                                                        tim = ""
                                                    End If
                                                End With
                                            End If
                                        Else
                                            dayTim = bakRptLineTim
                                            Dim endTim As Date = bakRptLineTim.AddMonths(1).AddDays(-1)
                                            Dim minDat As Short = 32767
                                            Dim minCnt As Short = 0
                                            If (DateDiff(DateInterval.Second, New Date(ReportstTim.Year, ReportstTim.Month, 1, 0, 0, 0), New Date(dayTim.Year, dayTim.Month, 1, 0, 0, 0)) < 0) Or _
                                               (DateDiff(DateInterval.Second, New Date(dayTim.Year, dayTim.Month, 1, 0, 0, 0), New Date(ReportedTim.Year, ReportedTim.Month, 1, 0, 0, 0)) < 0) Then
                                                tim = ""
                                            Else
                                                For recIdx As Integer = bakRptRecIdx To fDispRec.Length - 1
                                                    Dim lastDay As Integer
                                                    If (DateDiff(DateInterval.Second, ReportstTim, fDispRec(recIdx).rectime) >= 0) And _
                                                       (DateDiff(DateInterval.Second, ReportedTim, fDispRec(recIdx).rectime) <= 0) Then
                                                        If (DateDiff(DateInterval.Day, dayTim.Date, fDispRec(recIdx).rectime.Date) >= 0) And _
                                                           (DateDiff(DateInterval.Day, fDispRec(recIdx).rectime.Date, endTim.Date) >= 0) Then
                                                            With fLink.ch(chx_num)
                                                                If minDat >= fDispRec(recIdx).dat(.ridx, 0) Then
                                                                    minDat = fDispRec(recIdx).dat(.ridx, 0)
                                                                    minCnt = 1
                                                                End If
                                                            End With
                                                        End If
                                                    End If
                                                    lastDay = DateTime.DaysInMonth(endTim.Year, endTim.Month)
                                                    If (DateDiff(DateInterval.Second, New Date(endTim.Year, endTim.Month, lastDay, 23, 59, 59), New Date(fDispRec(recIdx).rectime.Year, fDispRec(recIdx).rectime.Month, fDispRec(recIdx).rectime.Day, 0, 0, 0)) > 0) Then
                                                        Exit For
                                                    End If
                                                Next
                                                With fLink.ch(chx_num)
                                                    If minCnt = 1 Then
                                                        tim = ChDatCnvDigi(minDat, .dpt, fLink.ch(chx_num))
                                                    Else
                                                        tim = ""
                                                    End If
                                                End With
                                            End If
                                        End If
                                        ChX = ChX + colWidth * 2
                                        X = ChX + (colWidth * 2 - g.MeasureString(tim, objItemFont).Width) / 2
                                        g.DrawString(tim, objItemFont, Brushes.Black, X, Y)
                                        g.DrawRectangle(Pens.Black, ChX, Y - 3, colWidth * 2, rowHeight)
                                    End If
                                End If
                            Next
                            If colNum < addCnt Then
                                Exit For
                            End If
                        End If
                    End If
                Next
                ' Total is the final row, so this leaves the row loop right after it is drawn.
                Exit For
            End If

            ChX = 5
            X = ChX + (colWidth * 3 - g.MeasureString(tim, objItemFont).Width) / 2
            Y = Y + rowHeight
            g.DrawString(tim, objItemFont, Brushes.Black, X, Y)
            g.DrawRectangle(Pens.Black, ChX, Y - 3, colWidth * 3, rowHeight)
            tim = ""
            ' The same pre-increment offset as the Total row keeps the data cells aligned under
            ' the header cells.
            ChX = ChX + colWidth
            addCnt = 0
            chIdx = bakCHIdx
            rowcnt = bakCHIdx
            colNum = columnNum
            For j As Integer = rowcnt To 11
                Dim chx_num As Integer = 0
                If fLink.rectyp = 2 Then
                    If CurGrp > GrpCnt - 1 Then
                        chx_num = 0
                    Else
                        chx_num = fSubTrd.grp.chno(j) - 1
                    End If
                Else
                    chx_num = fMainTrd.grp(CurGrp).chno(j) - 1
                End If

                If chx_num <> -1 Then
                    If (fLink.ch(chx_num).typ <> 0) And (fLink.ch(chx_num).typ <> 1) Then
                        Dim items As Integer = 0
                        For k As Integer = 0 To 2
                            If ReportItem(k) = 1 Then
                                items = items + 1
                                If k = 0 Then
                                    items = items + 1
                                End If
                            End If
                        Next

                        ' Each data row repeats the header's fit rule, so a row holds exactly the
                        ' channels whose labels were drawn. chIdx records the first slot that did
                        ' not fit.
                        If colNum < addCnt + items Then
                            chIdx = j
                            Exit For
                        End If
                        For k As Integer = 0 To 2
                            If ReportItem(k) = 1 Then
                                addCnt = addCnt + 1
                                'データ表示
                                Dim lineTim As Date
                                If ReportType = 0 Then
                                    ' Each daily cell covers one clock hour: records are matched
                                    ' on year, month, day and hour, so lineTim 13:00 collects
                                    ' 13:00:00 through 13:59:59.
                                    lineTim = bakRptLineTim.AddHours(n)
                                    If (DateDiff(DateInterval.Second, New Date(ReportstTim.Year, ReportstTim.Month, ReportstTim.Day, 0, 0, 0), New Date(lineTim.Year, lineTim.Month, lineTim.Day, 0, 0, 0)) < 0) Or _
                                       (DateDiff(DateInterval.Second, New Date(lineTim.Year, lineTim.Month, lineTim.Day, 0, 0, 0), New Date(ReportedTim.Year, ReportedTim.Month, ReportedTim.Day, 0, 0, 0)) < 0) Then
                                        tim = ""
                                    Else
                                        Dim accDat As Long = 0
                                        Dim accCnt As Long = 0
                                        Dim maxDat As Short = -32768
                                        Dim maxCnt As Short = 0
                                        Dim curDat As Short = 0
                                        Dim curCnt As Short = 0
                                        For recIdx As Integer = bakRptRecIdx To fDispRec.Length - 1
                                            If (DateDiff(DateInterval.Second, New Date(lineTim.Year, lineTim.Month, lineTim.Day, lineTim.Hour, 0, 0), New Date(fDispRec(recIdx).rectime.Year, fDispRec(recIdx).rectime.Month, fDispRec(recIdx).rectime.Day, fDispRec(recIdx).rectime.Hour, 0, 0)) = 0) Then
                                                If (DateDiff(DateInterval.Second, ReportstTim, fDispRec(recIdx).rectime) < 0) Or (DateDiff(DateInterval.Second, ReportedTim, fDispRec(recIdx).rectime) > 0) Then Continue For
                                                ' The first in-range record found on this page pins
                                                ' bakRptRecIdx. Later rows and the Total row are
                                                ' later in time, so their scans, and the next
                                                ' sheet's scans outside preview, can start from
                                                ' there.
                                                If overDat = 0 Then
                                                    overDat = 1
                                                    bakRptRecIdx = recIdx
                                                End If
                                                With fLink.ch(chx_num)
                                                    Select Case k
                                                        Case 0  '最大
                                                            If maxDat <= fDispRec(recIdx).dat(.ridx, 0) Then
                                                                maxDat = fDispRec(recIdx).dat(.ridx, 0)
                                                                maxCnt = 1
                                                            End If
                                                        Case 1  '平均
                                                            If Double.TryParse(ChDatCnvDigi(fDispRec(recIdx).dat(.ridx, 0), .dpt, fLink.ch(chx_num)), dpt2) = True Then
                                                                accDat = accDat + fDispRec(recIdx).dat(.ridx, 0)
                                                                accCnt = accCnt + 1
                                                            End If
                                                        ' The exact-time item takes the first record whose
                                                        ' rectime equals lineTim to the second, for example
                                                        ' exactly 13:00:00, and that ends the scan early.
                                                        Case 2
                                                            If (DateDiff(DateInterval.Second, lineTim, fDispRec(recIdx).rectime) = 0) Then
                                                                curDat = fDispRec(recIdx).dat(.ridx, 0)
                                                                curCnt = 1
                                                                Exit For
                                                            End If
                                                    End Select
                                                End With
                                            ElseIf (DateDiff(DateInterval.Second, lineTim, fDispRec(recIdx).rectime) > 0) Then
                                                Exit For
                                            End If
                                        Next
                                        With fLink.ch(chx_num)
                                            Select Case k
                                                Case 0  '最大
                                                    If maxCnt = 1 Then
                                                        tim = ChDatCnvDigi(maxDat, .dpt, fLink.ch(chx_num))
                                                    Else
                                                        tim = ""
                                                    End If
                                                Case 1  '平均
                                                    If accCnt <> 0 Then
                                                        tim = ChDatCnvDigi(CShort(accDat / accCnt), .dpt, fLink.ch(chx_num))
                                                    Else
                                                        tim = ""
                                                    End If
                                                Case 2
                                                    If curCnt = 1 Then
                                                        tim = ChDatCnvDigi(curDat, .dpt, fLink.ch(chx_num))
                                                    Else
                                                        tim = ""
                                                    End If
                                            End Select
                                        End With
                                    End If
                                Else
                                    ' Monthly cells cover one calendar day. Records inside the
                                    ' exact report range and on lineTim's date contribute, and the
                                    ' scan ends at the first record after 23:59:59 of that day.
                                    lineTim = bakRptLineTim.AddDays(n)
                                    If (DateDiff(DateInterval.Second, New Date(ReportstTim.Year, ReportstTim.Month, ReportstTim.Day, 0, 0, 0), New Date(lineTim.Year, lineTim.Month, lineTim.Day, 0, 0, 0)) < 0) And _
                                       (DateDiff(DateInterval.Second, New Date(lineTim.Year, lineTim.Month, lineTim.Day, 0, 0, 0), New Date(ReportedTim.Year, ReportedTim.Month, ReportedTim.Day, 0, 0, 0)) < 0) Then
                                        tim = ""
                                    Else
                                        Dim accDat As Long = 0
                                        Dim accCnt As Long = 0
                                        Dim maxDat As Short = -32768
                                        Dim maxCnt As Short = 0
                                        Dim curDat As Short = 0
                                        Dim curCnt As Short = 0
                                        For recIdx As Integer = bakRptRecIdx To fDispRec.Length - 1
                                            If (DateDiff(DateInterval.Second, ReportstTim, fDispRec(recIdx).rectime) >= 0) And _
                                               (DateDiff(DateInterval.Second, ReportedTim, fDispRec(recIdx).rectime) <= 0) Then
                                                If (DateDiff(DateInterval.Second, New Date(lineTim.Year, lineTim.Month, lineTim.Day, 0, 0, 0), New Date(fDispRec(recIdx).rectime.Year, fDispRec(recIdx).rectime.Month, fDispRec(recIdx).rectime.Day, 0, 0, 0)) = 0) Then
                                                    If overDat = 0 Then
                                                        overDat = 1
                                                        bakRptRecIdx = recIdx
                                                    End If
                                                    With fLink.ch(chx_num)
                                                        Select Case k
                                                            Case 0  '最大
                                                                If maxDat <= fDispRec(recIdx).dat(.ridx, 0) Then
                                                                    maxDat = fDispRec(recIdx).dat(.ridx, 0)
                                                                    maxCnt = 1
                                                                End If
                                                            Case 1  '平均
                                                                If Double.TryParse(ChDatCnvDigi(fDispRec(recIdx).dat(.ridx, 0), .dpt, fLink.ch(chx_num)), dpt2) = True Then
                                                                    accDat = accDat + fDispRec(recIdx).dat(.ridx, 0)
                                                                    accCnt = accCnt + 1
                                                                End If
                                                            Case 2
                                                                If (DateDiff(DateInterval.Second, lineTim, fDispRec(recIdx).rectime) = 0) Then
                                                                    curDat = fDispRec(recIdx).dat(.ridx, 0)
                                                                    curCnt = 1
                                                                    Exit For
                                                                End If
                                                        End Select
                                                    End With
                                                End If
                                            End If
                                            If (DateDiff(DateInterval.Second, New Date(lineTim.Year, lineTim.Month, lineTim.Day, 23, 59, 59), fDispRec(recIdx).rectime) > 0) Then
                                                Exit For
                                            End If
                                        Next
                                        With fLink.ch(chx_num)
                                            Select Case k
                                                Case 0  '最大
                                                    If maxCnt = 1 Then
                                                        tim = ChDatCnvDigi(maxDat, .dpt, fLink.ch(chx_num))
                                                    Else
                                                        tim = ""
                                                    End If
                                                Case 1  '平均
                                                    If accCnt <> 0 Then
                                                        tim = ChDatCnvDigi(CShort(accDat / accCnt), .dpt, fLink.ch(chx_num))
                                                    Else
                                                        tim = ""
                                                    End If
                                                Case 2
                                                    If curCnt = 1 Then
                                                        tim = ChDatCnvDigi(curDat, .dpt, fLink.ch(chx_num))
                                                    Else
                                                        tim = ""
                                                    End If
                                            End Select
                                        End With
                                    End If
                                End If
                                ' Every value cell is centred in a 2*colWidth box. DoEvents lets
                                ' the window process messages between cells, since each cell
                                ' rescans fDispRec.
                                ChX = ChX + colWidth * 2
                                X = ChX + (colWidth * 2 - g.MeasureString(tim, objItemFont).Width) / 2
                                g.DrawString(tim, objItemFont, Brushes.Black, X, Y)
                                g.DrawRectangle(Pens.Black, ChX, Y - 3, colWidth * 2, rowHeight)

                                System.Windows.Forms.Application.DoEvents()

                                ' The minimum cell for item 0 follows the maximum cell, and addCnt
                                ' counts it so the fit checks see both columns.
                                If k = 0 Then
                                    addCnt = addCnt + 1
                                    If ReportType = 0 Then
                                        lineTim = bakRptLineTim.AddHours(n)
                                        Dim minDat As Short = 32767
                                        Dim minCnt As Short = 0
                                        If (DateDiff(DateInterval.Second, New Date(ReportstTim.Year, ReportstTim.Month, ReportstTim.Day, 0, 0, 0), New Date(lineTim.Year, lineTim.Month, lineTim.Day, 0, 0, 0)) < 0) Or _
                                           (DateDiff(DateInterval.Second, New Date(lineTim.Year, lineTim.Month, lineTim.Day, 0, 0, 0), New Date(ReportedTim.Year, ReportedTim.Month, ReportedTim.Day, 0, 0, 0)) < 0) Then
                                            tim = ""
                                        Else
                                            For recIdx As Integer = bakRptRecIdx To fDispRec.Length - 1
                                                If (DateDiff(DateInterval.Second, New Date(lineTim.Year, lineTim.Month, lineTim.Day, lineTim.Hour, 0, 0), New Date(fDispRec(recIdx).rectime.Year, fDispRec(recIdx).rectime.Month, fDispRec(recIdx).rectime.Day, fDispRec(recIdx).rectime.Hour, 0, 0)) = 0) Then
                                                    If (DateDiff(DateInterval.Second, ReportstTim, fDispRec(recIdx).rectime) < 0) Or (DateDiff(DateInterval.Second, ReportedTim, fDispRec(recIdx).rectime) > 0) Then Continue For
                                                    With fLink.ch(chx_num)
                                                        If minDat >= fDispRec(recIdx).dat(.ridx, 0) Then
                                                            minDat = fDispRec(recIdx).dat(.ridx, 0)
                                                            minCnt = 1
                                                        End If
                                                    End With
                                                ElseIf (DateDiff(DateInterval.Second, lineTim, fDispRec(recIdx).rectime) > 0) Then
                                                    Exit For
                                                End If
                                                ' The minimum text is refreshed after each scanned
                                                ' record, so the cell shows whatever minimum has
                                                ' been found when the scan stops.
                                                With fLink.ch(chx_num)
                                                    If minCnt = 1 Then
                                                        tim = ChDatCnvDigi(minDat, .dpt, fLink.ch(chx_num))
                                                    Else
                                                        tim = ""
                                                    End If
                                                End With
                                            Next
                                        End If
                                    Else
                                        lineTim = bakRptLineTim.AddDays(n)
                                        Dim minDat As Short = 32767
                                        Dim minCnt As Short = 0
                                        If (DateDiff(DateInterval.Second, New Date(ReportstTim.Year, ReportstTim.Month, ReportstTim.Day, 0, 0, 0), New Date(lineTim.Year, lineTim.Month, lineTim.Day, 0, 0, 0)) < 0) And _
                                           (DateDiff(DateInterval.Second, New Date(lineTim.Year, lineTim.Month, lineTim.Day, 0, 0, 0), New Date(ReportedTim.Year, ReportedTim.Month, ReportedTim.Day, 0, 0, 0)) < 0) Then
                                            tim = ""
                                        Else
                                            For recIdx As Integer = bakRptRecIdx To fDispRec.Length - 1
                                                If (DateDiff(DateInterval.Second, ReportstTim, fDispRec(recIdx).rectime) >= 0) And _
                                                   (DateDiff(DateInterval.Second, ReportedTim, fDispRec(recIdx).rectime) <= 0) Then
                                                    If (DateDiff(DateInterval.Second, New Date(lineTim.Year, lineTim.Month, lineTim.Day, 0, 0, 0), New Date(fDispRec(recIdx).rectime.Year, fDispRec(recIdx).rectime.Month, fDispRec(recIdx).rectime.Day, 0, 0, 0)) = 0) Then
                                                        With fLink.ch(chx_num)
                                                            If minDat >= fDispRec(recIdx).dat(.ridx, 0) Then
                                                                minDat = fDispRec(recIdx).dat(.ridx, 0)
                                                                minCnt = 1
                                                            End If
                                                        End With
                                                    End If
                                                    With fLink.ch(chx_num)
                                                        If minCnt = 1 Then
                                                            tim = ChDatCnvDigi(minDat, .dpt, fLink.ch(chx_num))
                                                        Else
                                                            tim = ""
                                                        End If
                                                    End With
                                                End If
                                                If (DateDiff(DateInterval.Second, New Date(lineTim.Year, lineTim.Month, lineTim.Day, 23, 59, 59), fDispRec(recIdx).rectime) > 0) Then
                                                    Exit For
                                                End If
                                            Next
                                        End If
                                    End If
                                    'データ設定
                                    ChX = ChX + colWidth * 2
                                    X = ChX + (colWidth * 2 - g.MeasureString(tim, objItemFont).Width) / 2
                                    g.DrawString(tim, objItemFont, Brushes.Black, X, Y)
                                    g.DrawRectangle(Pens.Black, ChX, Y - 3, colWidth * 2, rowHeight)
                                    System.Windows.Forms.Application.DoEvents()
                                End If
                            End If
                        Next
                        If colNum < addCnt Then
                            Exit For
                        End If
                    End If
                End If
            Next
        Next
        ' At this point addCnt holds the Total row's count, which matches the columns printed on
        ' this sheet. When bakColIdx reaches colLen the block is finished, so the next page starts
        ' again at slot 0 for the next day or month. For example, with 40 columns and 16 per
        ' sheet, bakColIdx goes 16, 32, 40 and resets on the third sheet.
        bakColIdx = bakColIdx + addCnt
        If bakColIdx >= colLen Then
            bakColIdx = 0
            bakCHIdx = 0
        Else
            bakCHIdx = chIdx
        End If

        'y軸のタイトル分のサイズ
        sgImgHeight = imgPrint.Height - 152
        sgImgBottom = imgPrint.Height - sgImgHeight
        DrawPicCursolForPrint(g, sgImgHeight, sgImgBottom, imgPrint.Width)
        '印刷時,ヘッダー情報(装置名,Snoほか)取得
        '印刷ヘッダー情報(ソフトバージョン、ネットワーク名)を取得
        ReDim ReportPoint(4)
        ' The "printhead2" message is split on commas into four labels that prefix the machine
        ' info, software version, version and print-time lines. It must yield at least four fields
        ' or heads(3) fails.
        tim = GetXmlMsg(gCulture, "printhead2", 0)
        Dim heads() As String = Split(tim, ",")
        Info = heads(0) & mcninf & "," & mcnmemo
        SoftInfo = heads(1)
        SoftInfo = SoftInfo & fLink.softversion
        ' Line breaks inside the software version are turned into spaces so it prints on one line.
        SoftInfo = SoftInfo.Replace(vbCrLf, Space(1))
        VerInfo = heads(2)
        VerInfo = VerInfo & GeneralTbl(3) & Space(1) & GetVersionXML()
        PrtInfo = heads(3)
        PrtInfo = PrtInfo & DateFmtConv(Now, DateFmt, 0)

        ReportPoint(0) = g.MeasureString(Info, objFont).Width
        ReportPoint(1) = g.MeasureString(SoftInfo, objFont).Width
        ReportPoint(2) = g.MeasureString(VerInfo, objFont).Width
        ReportPoint(3) = g.MeasureString(PrtInfo, objFont).Width

        ' The block is right-aligned by starting every line at the widest line's offset from
        ' imgPrint.Width, and the lines are stacked 20 units apart from 0.
        posX = imgPrint.Width - ReportPoint.Max()

        g.DrawString(Info, objFont, Brushes.Black, posX, 0)
        g.DrawString(SoftInfo, objFont, Brushes.Black, posX, 20)
        g.DrawString(VerInfo, objFont, Brushes.Black, posX, 20 * 2)
        g.DrawString(PrtInfo, objFont, Brushes.Black, posX, 20 * 3)

        ' The left column stacks the print title at 20, the file name at 40 and the underlined
        ' group name at 60.
        g.DrawString(fLink.prt.title, objFont, Brushes.Black, 0, 20)
        'ページ ( / )
        If pagePrint = 1 Then
            ' The counter, for example "( 2/ 6 )", is centred horizontally and drawn 20 units
            ' above imgPrint.Height.
            tim = String.Format("( {0}/ {1} )", CurrentPage, PrintPageMax)

            posX = (imgPrint.Width - g.MeasureString(tim, objFont).Width) / 2
            sgImgHeight = 20
            sgImgBottom = imgPrint.Height - sgImgHeight

            g.DrawString(tim, objFont, Brushes.Black, posX, sgImgBottom)
        End If
        ' In SecMode the batch name follows the file name on the same line.
        If SecMode = True Then
            FileTitle = System.IO.Path.GetFileName(FilePath) & Space(1) & BatchName
        Else
            FileTitle = System.IO.Path.GetFileName(FilePath)
        End If
        g.DrawString(FileTitle, objFont, Brushes.Black, 0, 20 * 2)

        'フォント設定
        objFont = New System.Drawing.Font("ＭＳ ゴシック", 9, FontStyle.Underline)

        'タイトル設定
        g.DrawString(RadioGrp(CurGrp).Text, objFont, Brushes.Black, 0, 20 * 3)
        ' Only this underline font is disposed here, after its single use for the group name.
        objFont.Dispose()

    End Sub

End Class
