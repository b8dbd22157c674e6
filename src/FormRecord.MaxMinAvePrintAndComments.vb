' Prints the max/min/average view and handles the grid check edits and the comment actions for it.
' PrintMinMaxAveImageDraw picks one of three page layouts from CurrentPage and PrintPageMax: a
' table of channel slots, a graph with its scale, or a table of per-channel values. It then adds
' the header, footer, file name and group name. The graph layout uses
' DrawPicGraphForMaxMinAvePrint, which turns MMAStTim and MMAEdTim into fDispRec indices and plots
' each scale slot of CurGrp. The grid handlers copy check states into tagdat and scaledat and
' redraw, while the comment routines extend fDispCmt or pass a row to DeleteCmtSub.
Imports System.Drawing.Printing

Partial Public Class FormRecord
    Inherits System.Windows.Forms.Form

    '↓2011.09.05 コメント追加

    ' ↓以下部品化にて追加
    '内部変数
    'ボタン添え字配列

#Region "印刷用、関連関数"

    ''' <summary>
    ''' Draws one print page in page units offset by the margin. pn selects the layout from how many
    ''' pages remain. If PrintPageMax - CurrentPage is 0 (last page), pn is 2, the value table. If
    ''' it is 1, pn is 0 on page 1 when MMAChkPrint(0) = 1, otherwise 1, the graph. If it is 2, pn
    ''' is 0. Any other difference leaves pn at its initial 0. For example, PrintPageMax 3 and
    ''' CurrentPage 2 give 1, then pn is 1 because the page is not page 1.
    ''' </summary>
    Private Sub PrintMinMaxAveImageDraw(ByRef g As Graphics, ByVal e As PrintPageEventArgs)
        Dim OFF_X As Integer = e.MarginBounds.Left      '描画開始座標
        Dim OFF_Y As Integer = e.MarginBounds.Top       '描画開始座標
        Dim OpsX As Integer
        Dim OpsY As Integer
        Dim MaxX As Integer
        Dim CalY As Integer
        Dim printex As String
        Dim stX As Integer
        Dim stY As Integer
        Dim y1 As Integer
        Dim y2 As Integer
        Dim wkx As Integer
        Dim wky As Integer
        Dim wkint, i As Integer

        Dim ft As New Font("ＭＳ ゴシック", 9)
        Dim fts As New Font("ＭＳ ゴシック", 6.5)

        ' CalY always works out to 152, since it is Height minus (Height - 152). With
        ' imgPrint.Height 1000, MaxX is 848 and the pivot lies 76 below it, plus half the measured
        ' width of fLink.prt.y.
        MaxX = imgPrint.Height - 152
        CalY = imgPrint.Height - MaxX
        g.TranslateTransform(0, CSng(MaxX + (CalY / 2) + g.MeasureString(fLink.prt.y, ft).Width / 2))    '文字の中心点へ移動
        g.RotateTransform(-90)                                                                          '90度回転(反時計回り)
        ResetPrintTransform(g)

        '最上部余白分スタートにオフセットする
        g.TranslateTransform(OFF_X, OFF_Y)
        '日付の描画
        OpsX = 88 : OpsY = 88
        ' In every layout y1 is the top of the text and y2 - 3 is the top of the box drawn around
        ' it. Both start at 88, just below the four header lines at y 0 to 60.
        y1 = OpsX : y2 = OpsY
        stX = 5 : stY = stX

        ' The period label is message 51 followed by the start and end times in DateFmt. Case 1
        ' draws it again after the graph.
        printex = XmlModule.GetXmlMsg(PublicDefine.gCulture, "msg", 51)     '期間　を取得
        printex = printex & PublicModule.DateFmtConv(MMAStTim, DateFmt) & "～" & PublicModule.DateFmtConv(MMAEdTim, DateFmt)
        g.DrawString(printex, ft, Brushes.Black, stY, y1)

        Dim pn As Integer = 0

        ' 表示するページ数判断
        If PrintPageMax - CurrentPage = 0 Then      '表示するページ数は2ページ目のみの場合
            ' pn 2 draws the value table, pn 1 the graph and scale, and pn 0 the channel-slot
            ' table.
            pn = 2
        ElseIf PrintPageMax - CurrentPage = 1 Then          '表示するページ数は2ページある場合
            If CurrentPage = 1 And MMAChkPrint(0) = 1 Then  '最初のページの場合チェックONなら印刷
                pn = 0
            Else
                pn = 1
            End If
        ElseIf PrintPageMax - CurrentPage = 2 Then      '表示するページ数は1ページ目のみの場合
            pn = 0
        End If

        'データ一覧の描画
        Select Case pn
            Case 0      '1ページ分
                ' The header row sits 36 units below the period line, which leaves one blank
                ' 36-unit band.
                y1 += 18 * 2
                y2 += 18 * 2
                ' Four column pairs run across the page. Each pair is a CH box CH_WID wide
                ' followed by a TAG box 90 wide, so pair i starts at x = 5 + (CH_WID + 90) * i.
                For i = 0 To 3
                    '１行目
                    printex = "CH No."
                    stX = 5 + CH_WID * i + 90 * i
                    ' stY holds the x position of the text here, not a y value. It centres the
                    ' text in a box: box left + (box width - text width) / 2.
                    stY = stX + (CH_WID - g.MeasureString(printex, ft).Width) / 2
                    g.FillRectangle(Brushes.LightGray, stX, (y2 - 3), CH_WID, 36)
                    g.DrawString(printex, ft, Brushes.Black, stY, y1)

                    printex = "(UNIT)"
                    stY = stX + (CH_WID - g.MeasureString(printex, ft).Width) / 2
                    g.DrawString(printex, ft, Brushes.Black, stY, y1 + 18)

                    g.DrawRectangle(Pens.Black, stX, y2 - 3, CH_WID, 36)

                    '２行目
                    printex = "TAG No."
                    stX = stX + CH_WID
                    stY = stX + (90 - g.MeasureString(printex, ft).Width) / 2
                    g.FillRectangle(Brushes.LightGray, stX, (y2 - 3), 90, 36)
                    g.DrawString(printex, ft, Brushes.Black, stY, y1 + 9)

                    g.DrawRectangle(Pens.Black, stX, y2 - 3, 90, 36)
                Next i

                Dim k, tmp As Integer
                ' The 12 slots fill three rows of four. wkx is the row and wky the column. For
                ' slot 5 the row is 1 and the column is 1, so the y is 88 + (1 + 2) * 36 = 196.
                ' The +2 places the first data row one row below the header at 124.
                For tmp = 0 To 11
                    ' k is a 1-based channel number, and 0 means the slot is empty. In the rectyp
                    ' 2 branch the record type comes from fSubTrd.ch at the slot index tmp. In the
                    ' other branch it comes from fMainTrd.ch at the channel index k - 1, and only
                    ' when k is non-zero, because k - 1 would be -1 otherwise.
                    If fLink.rectyp = 2 Then
                        ' 瞬時値
                        If CurGrp > GrpCnt - 1 Then
                            ' When CurGrp is past the last group, the slot is treated as empty and
                            ' gets only its frame.
                            k = 0
                        Else
                            k = fSubTrd.grp.chno(tmp)
                        End If
                        wkint = fSubTrd.ch(tmp).rectyp
                    Else
                        ' 周期
                        k = fMainTrd.grp(CurGrp).chno(tmp)
                        wkint = 0
                        If k <> 0 Then
                            wkint = fMainTrd.ch(k - 1).rectyp
                        End If
                    End If

                    ' A slot is filled only when it names a channel and that channel has a
                    ' non-zero record type. Otherwise the Else branch draws the same two outlines
                    ' with no fill or text.
                    If k <> 0 And wkint <> 0 Then
                        'データ登録済みの場合は表示
                        'ファイル呼び出しなしでは実データは取れないので、所得済みのデータより表示する
                        printex = "CH" & String.Format("{0:D2}", k)
                        wkx = tmp \ 4
                        wky = tmp Mod 4
                        y1 = OpsX + ((wkx + 2) * 18 * 2)
                        y2 = OpsY + ((wkx + 2) * 18 * 2)
                        stX = 5 + CH_WID * wky + 90 * wky


                        ' The CH cell uses the channel's own background and text colours. The
                        ' Using block disposes both brushes before the outline is drawn.
                        Using bgBrush As New SolidBrush(fLink.ch(k - 1).cl), txtBrush As New SolidBrush(fLink.ch(k - 1).textcl)
                            g.FillRectangle(bgBrush, stX, y2 - 3, CH_WID, 36)
                            stY = stX + (CH_WID - g.MeasureString(printex, ft).Width) / 2
                            g.DrawString(printex, ft, txtBrush, stY, y1)


                            printex = "(" & fLink.ch(k - 1).unit & ")"
                            stY = stX + (CH_WID - g.MeasureString(printex, ft).Width) / 2
                            g.DrawString(printex, ft, txtBrush, stY, y1 + 18)
                        End Using
                        g.DrawRectangle(Pens.Black, stX, y2 - 3, CH_WID, 36)

                        ' The tag number is drawn in black and centred in the 90-wide box, halfway
                        ' between the two text lines of the CH cell.
                        printex = fLink.ch(k - 1).tagno
                        stX = stX + CH_WID
                        stY = stX + (90 - g.MeasureString(printex, ft).Width) / 2
                        g.DrawString(printex, ft, Brushes.Black, stY, y1 + 9)
                        g.DrawRectangle(Pens.Black, stX, y2 - 3, 90, 36)

                    Else
                        '未測定CHの場合は枠のみ描画
                        wkx = tmp \ 4
                        ' The position math is the same as in the filled case, so empty slots keep
                        ' the grid aligned.
                        wky = tmp Mod 4
                        y1 = OpsX + ((wkx + 2) * 18 * 2)
                        y2 = OpsY + ((wkx + 2) * 18 * 2)
                        stX = 5 + CH_WID * wky + 90 * wky

                        g.DrawRectangle(Pens.Black, stX, y2 - 3, CH_WID, 36)

                        stX = stX + CH_WID
                        g.DrawRectangle(Pens.Black, stX, y2 - 3, 90, 36)

                    End If
                Next tmp
            ' The graph starts to the right of ScaleCnt scale columns plus a 20-unit gap. Its
            ' height leaves out the 152-unit band, the area above y1 and a 50-unit bottom margin.
            ' For example, with y1 at 124 the height is Height - 326.
            Case 1      '1ページ分
                y1 += 36
                '定数の確定
                OpsX = ScaleCnt * CH_WID + 20
                'グラフの描画とガイドの為の矩形設定を行う
                DrawPicGraphForMaxMinAvePrint(g, OpsX, y1, imgPrint.Width - OpsX - 5, imgPrint.Height - CalY - y1 - 50)
                'スケールの描画
                DrawPicScaleForPrint(g, 5, y1, imgPrint.Height - CalY - y1 - 50)
                ' The graph routine paints white over the whole band above the graph across the
                ' graph's width. That can cover the period text drawn earlier, so the positions
                ' are reset and the text is drawn again.
                OpsX = 88 : OpsY = 88
                y1 = OpsX : y2 = OpsY
                stX = 5 : stY = stX

                printex = XmlModule.GetXmlMsg(PublicDefine.gCulture, "msg", 51)     '期間　を取得
                printex = printex & PublicModule.DateFmtConv(MMAStTim, DateFmt) & "～" & PublicModule.DateFmtConv(MMAEdTim, DateFmt)
                g.DrawString(printex, ft, Brushes.Black, stY, y1)
            ' Message 56 is split on commas, and indices 0 to 4 are read from the result, so it
            ' must have at least five parts. Which MAX, MIN and AVE groups appear depends on the
            ' MMAchkDisp flags, and each group moves stX right only when it is shown.
            Case 2      '1ページ分(項目のチェックがonの項目数に応じてスペックは異なります)
                y1 += 18
                y2 += 18
                Dim spHeader As String = XmlModule.GetXmlMsg(PublicDefine.gCulture, "msg", 56)     'CH Nomber MAX MIN AVE UNIT を取得
                Dim spHeaders() As String = Split(spHeader, ",")
                'ヘッダー行の描画(1行目)
                printex = "CH No."
                ' In landscape the CH column is 120 wide. In portrait it is CH_WID wide, but the
                ' text is centred over 60.
                If PrintDoc.DefaultPageSettings.Landscape Then
                    stX = 5
                    stY = stX + (120 - g.MeasureString(printex, ft).Width) / 2
                    g.DrawString(printex, ft, Brushes.Black, stY, y1 + 9)
                    g.DrawRectangle(Pens.Black, stX, y2 - 3, 120, 36)
                Else
                    stX = 5
                    stY = stX + (60 - g.MeasureString(printex, ft).Width) / 2
                    g.DrawString(printex, ft, Brushes.Black, stY, y1 + 9)
                    g.DrawRectangle(Pens.Black, stX, y2 - 3, CH_WID, 36)
                End If

                printex = "TAG No."
                If PrintDoc.DefaultPageSettings.Landscape Then
                    stX = stX + 120
                Else
                    stX = stX + CH_WID
                End If
                stY = stX + (60 - g.MeasureString(printex, ft).Width) / 2
                g.DrawString(printex, ft, Brushes.Black, stY, y1 + 9)
                g.DrawRectangle(Pens.Black, stX, y2 - 3, CH_WID, 36)

                stX = stX + CH_WID
                ' The 210-wide MAX and MIN headers span the 150-wide cell and the CH_WID-wide cell
                ' that sit below them in the second header row. The AVE header covers one CH_WID
                ' cell.
                If MMAchkDisp(0) = 1 Then
                    printex = spHeaders(1)
                    stY = stX + (210 - g.MeasureString(printex, ft).Width) / 2
                    g.DrawString(printex, ft, Brushes.Black, stY, y1)
                    g.DrawRectangle(Pens.Black, stX, y2 - 3, 210, 18)
                    stX = stX + 210
                End If
                If MMAchkDisp(1) = 1 Then
                    printex = spHeaders(2)
                    stY = stX + (210 - g.MeasureString(printex, ft).Width) / 2
                    g.DrawString(printex, ft, Brushes.Black, stY, y1)
                    g.DrawRectangle(Pens.Black, stX, y2 - 3, 210, 18)
                    stX = stX + 210
                End If

                If MMAchkDisp(2) = 1 Then
                    printex = spHeaders(3)
                    stY = stX + (60 - g.MeasureString(printex, ft).Width) / 2
                    g.DrawString(printex, ft, Brushes.Black, stY, y1)
                    g.DrawRectangle(Pens.Black, stX, y2 - 3, CH_WID, 18)
                End If

                'ヘッダー行の描画(2行目)
                y1 += 18
                y2 += 18
                If PrintDoc.DefaultPageSettings.Landscape Then
                    ' The second header row must start where the first MAX header started: 5 plus
                    ' the CH and TAG widths of the current orientation.
                    stX = 185
                Else
                    stX = 125
                End If
                ' For each shown group, spHeaders(0) labels the 150-wide cell and spHeaders(4)
                ' labels the CH_WID cell. AVE has only the spHeaders(4) cell.
                If MMAchkDisp(0) = 1 Then
                    printex = spHeaders(0)
                    stY = stX + (150 - g.MeasureString(printex, ft).Width) / 2
                    g.DrawString(printex, ft, Brushes.Black, stY, y1)
                    g.DrawRectangle(Pens.Black, stX, y2 - 3, 150, 18)
                    stX = stX + 150
                    printex = spHeaders(4)
                    stY = stX + (60 - g.MeasureString(printex, ft).Width) / 2
                    g.DrawString(printex, ft, Brushes.Black, stY, y1)
                    g.DrawRectangle(Pens.Black, stX, y2 - 3, CH_WID, 18)
                    stX = stX + CH_WID
                End If

                If MMAchkDisp(1) = 1 Then
                    printex = spHeaders(0)
                    stY = stX + (150 - g.MeasureString(printex, ft).Width) / 2
                    g.DrawString(printex, ft, Brushes.Black, stY, y1)
                    g.DrawRectangle(Pens.Black, stX, y2 - 3, 150, 18)
                    stX = stX + 150
                    printex = spHeaders(4)
                    stY = stX + (60 - g.MeasureString(printex, ft).Width) / 2
                    g.DrawString(printex, ft, Brushes.Black, stY, y1)
                    g.DrawRectangle(Pens.Black, stX, y2 - 3, CH_WID, 18)
                    stX = stX + CH_WID
                End If

                If MMAchkDisp(2) = 1 Then
                    printex = spHeaders(4)
                    stY = stX + (60 - g.MeasureString(printex, ft).Width) / 2
                    g.DrawString(printex, ft, Brushes.Black, stY, y1)
                    g.DrawRectangle(Pens.Black, stX, y2 - 3, CH_WID, 18)
                End If
                ' Data rows start one 18-unit row below the second header row.
                y1 += 18
                y2 += 18
                Dim j As Integer
                '各チャンネルの表示を開始
                For j = 0 To 11
                    ' Only rows with MMAchkCH(j) = 1 are printed. MMAchno(j) is a 0-based index
                    ' into fLink.ch, which is why 1 is added for the printed number.
                    If MMAchkCH(j) = 1 Then
                        'CH Nomberの描画
                        If PrintDoc.DefaultPageSettings.Landscape Then
                            ' Landscape puts the number and the unit in one 18-high cell. Portrait
                            ' uses a 36-high cell with the unit in the smaller font on a second
                            ' line.
                            printex = "CH" & String.Format("{0:D2}", MMAchno(j) + 1) & "(" & fLink.ch(MMAchno(j)).unit & ")"
                            stX = 5
                            stY = stX + (120 - g.MeasureString(printex, ft).Width) / 2
                            g.DrawString(printex, ft, Brushes.Black, stY, y1)
                            g.DrawRectangle(Pens.Black, stX, y2 - 3, 120, 18)

                            stX = stX + 120
                        Else
                            printex = "CH" & String.Format("{0:D2}", MMAchno(j) + 1)
                            stX = 5
                            stY = stX + (60 - g.MeasureString(printex, ft).Width) / 2
                            g.DrawString(printex, ft, Brushes.Black, stY, y1)

                            printex = "(" & fLink.ch(MMAchno(j)).unit & ")"
                            stY = stX + (60 - g.MeasureString(printex, fts).Width) / 2
                            g.DrawString(printex, fts, Brushes.Black, stY, y1 + 18)
                            g.DrawRectangle(Pens.Black, stX, y2 - 3, CH_WID, 36)

                            stX = stX + CH_WID
                        End If

                        ' The tag cell is CH_WID wide in both orientations, and its text is
                        ' centred over 60.
                        printex = fLink.ch(MMAchno(j)).tagno
                        stY = stX + (60 - g.MeasureString(printex, ft).Width) / 2
                        If PrintDoc.DefaultPageSettings.Landscape Then
                            g.DrawString(printex, ft, Brushes.Black, stY, y1)
                            g.DrawRectangle(Pens.Black, stX, y2 - 3, CH_WID, 18)
                        Else
                            g.DrawString(printex, ft, Brushes.Black, stY, y1 + 9)
                            g.DrawRectangle(Pens.Black, stX, y2 - 3, CH_WID, 36)
                        End If

                        stX = stX + CH_WID

                        If MMAchkDisp(0) = 1 Then
                            'MAXの描画
                            printex = MMAmaxd(j)
                            stY = stX + (150 - g.MeasureString(printex, ft).Width) / 2
                            If PrintDoc.DefaultPageSettings.Landscape Then
                                g.DrawString(printex, ft, Brushes.Black, stY, y1)
                                g.DrawRectangle(Pens.Black, stX, y2 - 3, 150, 18)
                            Else
                                g.DrawString(printex, ft, Brushes.Black, stY, y1 + 9)
                                g.DrawRectangle(Pens.Black, stX, y2 - 3, 150, 36)
                            End If

                            printex = MMAmaxv(j)
                            stX = stX + 150

                            stY = stX + (60 - g.MeasureString(printex, ft).Width) / 2
                            If PrintDoc.DefaultPageSettings.Landscape Then
                                g.DrawString(printex, ft, Brushes.Black, stY, y1)
                                g.DrawRectangle(Pens.Black, stX, y2 - 3, CH_WID, 18)
                            Else
                                g.DrawString(printex, ft, Brushes.Black, stY, y1 + 9)
                                g.DrawRectangle(Pens.Black, stX, y2 - 3, CH_WID, 36)
                            End If

                            stX = stX + CH_WID
                        End If

                        If MMAchkDisp(1) = 1 Then
                            'MINの描画
                            printex = MMAmind(j)
                            stY = stX + (150 - g.MeasureString(printex, ft).Width) / 2
                            If PrintDoc.DefaultPageSettings.Landscape Then
                                g.DrawString(printex, ft, Brushes.Black, stY, y1)
                                g.DrawRectangle(Pens.Black, stX, y2 - 3, 150, 18)
                            Else
                                g.DrawString(printex, ft, Brushes.Black, stY, y1 + 9)
                                g.DrawRectangle(Pens.Black, stX, y2 - 3, 150, 36)
                            End If

                            printex = MMAminv(j)
                            stX = stX + 150
                            stY = stX + (60 - g.MeasureString(printex, ft).Width) / 2
                            If PrintDoc.DefaultPageSettings.Landscape Then
                                g.DrawString(printex, ft, Brushes.Black, stY, y1)
                                g.DrawRectangle(Pens.Black, stX, y2 - 3, CH_WID, 18)
                            Else
                                g.DrawString(printex, ft, Brushes.Black, stY, y1 + 9)
                                g.DrawRectangle(Pens.Black, stX, y2 - 3, CH_WID, 36)
                            End If

                            stX = stX + CH_WID
                        End If

                        If MMAchkDisp(2) = 1 Then
                            'AVEの描画
                            printex = MMAavev(j)
                            stY = stX + (60 - g.MeasureString(printex, ft).Width) / 2
                            If PrintDoc.DefaultPageSettings.Landscape Then
                                g.DrawString(printex, ft, Brushes.Black, stY, y1)
                                g.DrawRectangle(Pens.Black, stX, y2 - 3, CH_WID, 18)
                            Else
                                g.DrawString(printex, ft, Brushes.Black, stY, y1 + 9)
                                g.DrawRectangle(Pens.Black, stX, y2 - 3, CH_WID, 36)
                            End If

                        End If
                        ' Rows advance by the height of the cells just drawn: 18 in landscape and
                        ' 36 in portrait.
                        If PrintDoc.DefaultPageSettings.Landscape Then
                            y1 += 18
                            y2 += 18
                        Else
                            y1 += 36
                            y2 += 36
                        End If

                    End If
                Next j
        End Select

        ''FormRecord.vbからこの辺まで案件17用
        MaxX = imgPrint.Height - 152
        ' These are worked out again after the layout switch, and the cursor is drawn on every
        ' layout.
        CalY = imgPrint.Height - MaxX
        DrawPicCursolForPrint(g, MaxX, CalY, imgPrint.Width)

        ' The array has five elements, but only indices 0 to 3 are filled. Index 4 stays 0, and
        ' since it is not above any measured width, it does not change the maximum.
        Dim HeaderOutput(4) As Integer

        Dim machineinf As String
        Dim pName As String
        Dim softname As String
        Dim datetim As String
        Dim fname As String
        Dim spcont As String


        'ヘッダー用データ取得及び文字列編集
        printex = XmlModule.GetXmlMsg(PublicDefine.gCulture, "printhead2", 0)
        Dim CtrName() As String
        ' The printhead2 message is split on commas. Parts 0 to 3 are used as the prefixes of the
        ' four header lines.
        CtrName = Split(printex, ",")

        machineinf = CtrName(0) & mcninf & "," & mcnmemo
        pName = CtrName(1)
        pName = pName & fLink.softversion
        ' Line breaks in the version text are replaced by a space so the header line stays on one
        ' line.
        pName = pName.Replace(vbCrLf, Space(1))
        softname = CtrName(2)
        softname = softname & PublicDefine.GeneralTbl(3) & Space(1) & XmlModule.GetVersionXML()
        datetim = CtrName(3)
        datetim = datetim & PublicModule.DateFmtConv(Now, DateFmt)

        '各レコードの横幅を計測
        HeaderOutput(0) = g.MeasureString(machineinf, ft).Width
        HeaderOutput(1) = g.MeasureString(pName, ft).Width
        HeaderOutput(2) = g.MeasureString(softname, ft).Width
        HeaderOutput(3) = g.MeasureString(datetim, ft).Width
        '計測した横幅から一番大きいものを探す
        stX = imgPrint.Width - Enumerable.Max(HeaderOutput)

        ' All four header lines share one x position: the page width minus the widest line. This
        ' right-aligns the block so the widest line ends at the right edge.
        g.DrawString(machineinf, ft, Brushes.Black, stX, 0)
        g.DrawString(pName, ft, Brushes.Black, stX, 20)
        g.DrawString(softname, ft, Brushes.Black, stX, 40)
        g.DrawString(datetim, ft, Brushes.Black, stX, 60)
        '表題の出力
        g.DrawString(fLink.prt.title, ft, Brushes.Black, 0, 20)
        ' The page number is printed centred at 20 units above the bottom, and only when
        ' fLink.prt.pflg is 1, as set by setPagePrint.
        If fLink.prt.pflg = 1 Then
            '改ページの設定がONならページ数を出力する
            spcont = String.Format("( {0}/ {1} )", CurrentPage, PrintPageMax)
            stX = (imgPrint.Width - g.MeasureString(spcont, ft).Width) / 2
            OpsY = 20
            CalY = imgPrint.Height - OpsY
            g.DrawString(spcont, ft, Brushes.Black, stX, CalY)
        End If
        '現在表示しているﾌｧｲﾙ名の出力
        If SecMode = True Then
            '生データ閲覧モードならバッチ名を末尾につけて表示する
            fname = System.IO.Path.GetFileName(FilePath) & Space(1) & BatchName
        Else
            fname = System.IO.Path.GetFileName(FilePath)
        End If
        ' The left column holds the title at y 20, the file name at y 40 and the group name at y
        ' 60.
        g.DrawString(fname, ft, Brushes.Black, 0, 40)
        'グループ名の出力(フォント変更)
        ft.Dispose()
        ' The regular font is disposed before the variable is given the underlined font, and that
        ' font is disposed at the end.
        ft = New Font("ＭＳ ゴシック", 9, FontStyle.Underline)
        g.DrawString(RadioGrp(CurGrp).Text, ft, Brushes.Black, 0, 60)

        ft.Dispose()
        fts.Dispose()
    End Sub
    ''' <summary>
    ''' Draws the graph area of the print for the period MMAStTim to MMAEdTim. The period is mapped
    ''' to record indices, a zero-line grid is drawn from the first usable scale, each assigned
    ''' channel is plotted, the overflow is painted white, and then the time labels are drawn.
    ''' </summary>
    Private Sub DrawPicGraphForMaxMinAvePrint(ByRef g As Graphics, _
                                              ByVal OFF_X As Integer, _
                                              ByVal OFF_Y As Integer, _
                                              ByVal G_WD As Integer, _
                                              ByVal G_HI As Integer)
        '瞬時値用描画関数
        Dim pen As Pen = New Pen(Color.Black)
        Dim brush As SolidBrush = New SolidBrush(OPT_BG_CL)
        Dim ft As Font = New Font("ＭＳ ゴシック", 9)

        Dim fTim As Integer
        Dim i, j As Integer
        Dim eTim, tmp, cnt As Integer
        Dim scale_lo As Integer
        Dim scale_hi As Integer
        Dim rangelo1 As Decimal
        Dim rangehi1 As Decimal
        Dim f_div As Single
        Dim f_stop As Boolean

        '表示スケールすべてをチェックし、scaledatの表示モードに応じて描画を行う
        '縦線の位置(時間位置)は一番最初に登録されているチャンネルを元に描画を行う


        '1000 / 2009/07/09 ここから-----
        For i = 0 To fDispRec.Length - 1
            ' A match requires the same whole second, so milliseconds are ignored. The first
            ' matching record wins. If none matches, fTim or eTim keeps its initial 0.
            If DateDiff(DateInterval.Second, MMAStTim, fDispRec(i).rectime) = 0 Then
                fTim = i
                Exit For
            End If
        Next i

        For i = 0 To fDispRec.Length - 1
            If DateDiff(DateInterval.Second, MMAEdTim, fDispRec(i).rectime) = 0 Then
                eTim = i
                Exit For
            End If
        Next i

        ' cnt is the number of record steps across the graph, and f_div is the horizontal units
        ' per step. For example, a width of 600 over 300 steps gives 2.0.
        cnt = eTim - fTim
        '1000 / 2009/07/09 ここまで-----

        f_div = G_WD / cnt

        ' グラフ部背景と枠の描画
        g.FillRectangle(brush, OFF_X, OFF_Y, G_WD, G_HI)
        ' The frame is one unit wider than the fill.
        g.DrawRectangle(Pens.Black, OFF_X, OFF_Y, G_WD + 1, G_HI)

        '存在するスケールのうち、最初に設定されたスケールに基づき、0点と100%を表示する
        f_stop = False
        For i = 0 To 11
            ' Only the first slot with sts = 1 sets the grid. If there is none, every common-scale
            ' slot with sts = 1 draws its own grid, using the channel of that common scale.
            If scaledat(CurGrp, i).sts = 1 Then
                ' scaledat holds a 1-based channel number, so 1 is subtracted to get the fLink.ch
                ' index.
                tmp = scaledat(CurGrp, i).ch - 1
                scale_lo = GetScaleLo(tmp)
                scale_hi = GetScaleHi(tmp, scale_lo)
                '0％の位置に線を描画
                DrawGridY(g, tmp, scale_lo, scale_hi, G_HI, G_WD, OFF_X, OFF_Y)
                f_stop = True
                Exit For
            End If
        Next i
        If f_stop = False Then  '追加2010/09/08　共通レンジも見る
            For i = 0 To 11
                If comscldat(CurGrp, i).sts = 1 Then
                    ' The comscldat channel is used as stored, without subtracting 1. Its range
                    ' bounds are Decimal, unlike the Integer scale bounds above.
                    tmp = comscldat(CurGrp, i).ch
                    rangelo1 = CDec(GetRangeLo(tmp))
                    rangehi1 = CDec(GetRangeHi(tmp, rangelo1))
                    '0％の位置に線を描画
                    '1バイト整数型が引数なので、新しくスケールを算出
                    '0停止だったため、曲線をゼロ表示されてしまう　2009.01.23
                    DrawGridY(g, tmp, rangelo1, rangehi1, G_HI, G_WD, OFF_X, OFF_Y)

                End If
            Next i
        End If


        ' Every RectGuide entry is reset to Nothing before any channel is plotted.
        For i = 0 To RectGuide.Length - 1
            RectGuide(i) = Nothing
        Next i

        'スケール表示順にデータを書く
        '順番に描画
        'スケールの必要物は描画
        For j = 0 To 11

            ' Slots with sts 0 or 1 are plotted, and other values are skipped. A slot with channel
            ' 0 gives tmp -1 and is skipped by the check below.
            If scaledat(CurGrp, j).sts = 1 Or scaledat(CurGrp, j).sts = 0 Then
                tmp = scaledat(CurGrp, j).ch - 1

                If tmp >= 0 Then
                    '番号があるとき
                    'プロット
                    If fLink.ch(tmp).typ = 1 Then
                        'MAX/MINのデータなら、MAXMINプロの関数で処理
                        DrawGraphMaxMin(g, tmp, fTim, eTim, cnt, G_HI, G_WD, f_div, 0, OFF_X, OFF_Y)
                    Else
                        'それ以外なら、AVG/INSTの関数で処理
                        DrawGraphAvgInst(g, tmp, fTim, eTim, cnt, G_HI, G_WD, f_div, 0, OFF_X, OFF_Y)
                    End If
                End If
            End If
        Next j
        'ガイド線消し
        g.FillRectangle(Brushes.White, OFF_X - 1, 0, G_WD + 2, OFF_Y - 1)
        ' Plot lines can run past the frame. These two white bands clear the area above the graph
        ' from the top edge, and a G_HI-tall area from one unit below the bottom border.
        g.FillRectangle(Brushes.White, OFF_X - 1, OFF_Y + G_HI + 1, G_WD + 2, G_HI)

        '時間文字列表示
        DrawGraphTimeForPrint(g, fTim, eTim, cnt, G_HI, G_WD, f_div, OFF_X, OFF_Y)

        ' The pen, brush and font are created here and disposed after drawing.
        pen.Dispose()
        brush.Dispose()
        ft.Dispose()

    End Sub

#End Region

    ''' <summary>
    ''' 1 turns on the page break and page-number footer. Any other value turns it off.
    ''' </summary>
    Public Sub setPagePrint(ByVal page As Integer)
        If page = 1 Then        '改ページを含む
            fLink.prt.pflg = 1
        Else        '改ページを含まない
            fLink.prt.pflg = 0

        End If
    End Sub

    ''' <summary>
    ''' Handles a committed value change in the cursor grid. It acts only when flg is 1 and the cell
    ''' is a checkbox in a column that is a multiple of 3. The grid has 3 rows and 4 groups of 3
    ''' columns, and row i, checkbox column j * 3 maps to slot i * 4 + j. For example, row 1, column
    ''' 6 is slot 6. All 12 states are copied into tagdat and then into scaledat before the redraw.
    ''' </summary>
    Private Sub DgvCur_CellValueChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DgvCur.CellValueChanged
        Dim i, j As Integer

        With CType(sender, DataGridView)
            '****************************************************
            'チェックボックス以外にて編集モードになったときはスルー
            '2011.09.28 フラグ判定の条件追加
            If flg = 1 AndAlso e.ColumnIndex Mod 3 = 0 AndAlso .Columns(e.ColumnIndex).CellType.Name = "DataGridViewCheckBoxCell" Then
                ' *****************************************************
                ' *****************************************************
                For i = 0 To 2 Step 1
                    For j = 0 To 3 Step 1
                        tagdat(CurGrp, i * 4 + j).sts = CInt(.Item(j * 3, i).Value)
                    Next j
                Next i
                For i = 0 To 11 Step 1
                    scaledat(CurGrp, i) = tagdat(CurGrp, i)
                Next i
                ' *****************************************************

                ' *****************************************************
                If CommonScale = True Then
                    SetScaleObject()
                    DrawPicScale()
                    DrawPicGraph()
                Else
                    BtnSclCH_Click(BtnSclCH(0), Nothing)
                End If
                ' *****************************************************
            End If

        End With
    End Sub

    ''' <summary>
    ''' A checkbox edit normally commits only when the cell loses focus. Committing here makes
    ''' CellValueChanged fire as soon as the box is clicked.
    ''' </summary>
    Private Sub DgvCur_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DgvCur.CurrentCellDirtyStateChanged
        If DgvCur.CurrentCellAddress.X Mod 3 = 0 Then
            If DgvCur.IsCurrentCellDirty = True Then
                DgvCur.CommitEdit(DataGridViewDataErrorContexts.Commit)
            End If
        End If
    End Sub
    'コメントダイアログの表示
    Public Sub SetNewComment()
        ' Opens the comment dialog for the record under the current cursor of CurGrp. The time
        ' includes milliseconds when fLink.reccyc is 1. The channel combo lists the 1-based number
        ' of each channel whose typ is not 0, and at least one must exist, because index 0 is
        ' selected.
        Dim i As Integer

        Dim dlg As New DlgInputCmt()                            'コメントダイアログの表示

        Dim sptim As String = PublicModule.DateFmtConv(fDispRec(CurPos(CurGrp)).rectime, DateFmt)
        If fLink.reccyc = 1 Then
            sptim = PublicModule.DateFmtAddMsec(sptim, fDispRec(CurPos(CurGrp)).msec)
        End If

        dlg.LblTime.Text = sptim            '時間表示を変更させる(2009/2/23)
        For i = 0 To fLink.ch.Length - 1
            If fLink.ch(i).typ <> 0 Then
                dlg.ComboCh.Items.Add(i + 1)        'CH-NOコンボの設定
            End If
        Next

        dlg.ComboCh.SelectedIndex = 0
        If dlg.ShowDialog() = DialogResult.OK Then

            Dim c As Integer
            Try
                ' When fDispCmt has not been created, reading Length throws, and c falls back to
                ' 0. ReDim Preserve to upper bound c adds exactly one element at index c. For
                ' example, 3 comments give c = 3 and an array of 4.
                c = fDispCmt.Length
            Catch

                c = 0
            End Try

            ReDim Preserve fDispCmt(c)                          'コメントデータ配列を１つかくちょうする


            With fDispCmt(c)
                .flg = 1                                        'コメントデータ書き込み(有効)
                .rectime = fDispRec(CurPos(CurGrp)).rectime     'レコード書き込み時間 
                .msec = fDispRec(CurPos(CurGrp)).msec
                ' The channel is read back from the combo's text, which is a number the loop above
                ' added.
                .chid = CShort(dlg.ComboCh.Text)                  'CH指定
                .dat = dlg.TextCmt.Text                         'コメント本文
            End With
            ' The comment list is rebuilt, sorted by its first column and the graph repainted, so
            ' the new comment shows in both places.
            DispCommentData()

            DgvCmt.Sort(DgvCmt.Columns(0), System.ComponentModel.ListSortDirection.Ascending)

            DrawPicGraph()                                      'コメントポイントを再ペイント(追加したコメントを再描画)

        End If
        ' The dialog is disposed whether it returned OK or not.
        dlg.Dispose()
    End Sub
    'コメント削除
    Public Sub DeleteComment()

        ' Passes the cursor position and an empty string. The context-menu delete passes a grid
        ' column value and a time text instead.
        DeleteCmtSub(CurPos(CurGrp), "")

    End Sub
    'コメントメニュー別ウィンドウの削除
    Private Sub TsmCmtDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TsmCmtDel.Click
        If DgvCmt.RowCount > 0 Then
            ' The grid must have rows before the current row is read. Column 3 is converted to
            ' Integer and column 2 to String, and both are passed to DeleteCmtSub.
            Dim r As Integer = CInt(DgvCmt.Item(3, DgvCmt.CurrentCell.RowIndex).Value)       'CH指定
            Dim t As String = CStr(DgvCmt.Item(2, DgvCmt.CurrentCell.RowIndex).Value)       '時間
            DeleteCmtSub(r, t)
        End If
    End Sub

End Class
