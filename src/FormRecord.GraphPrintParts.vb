' Print-time drawing helpers for the record form, working on shared form state such as fDispRec,
' fLink, CurGrp and the scale and tag tables. AdjustRectGuide pushes overlapping guide rectangles
' in RectGuide apart vertically, in place. The three Draw methods each take a Graphics plus
' offsets and sizes from their caller: the time axis with its vertical grid, one scale column per
' active channel, and either a signal table or a cursor-value grid. Each Draw method creates its
' own pens, brushes and fonts and disposes them before returning, so callers pass only the
' Graphics.
Option Strict Off
Option Explicit On


Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

Partial Public Class FormRecord
    Inherits System.Windows.Forms.Form

    'SectionMode


    'x-----------------------------------------------------------------------------
    '   機能：関数名  ：AdjustRectGuide
    '         機能名  ：
    '         機能説明：四角ガイド座標の重なり調整
    '   備考：
    '   履歴：2013.02.12
    '-----------------------------------------------------------------------------x
    Private Sub AdjustRectGuide(ByVal TopY As Single, ByVal BtmY As Single)
        ' Works in passes. Each pass finds the single pair of non-empty rectangles with the
        ' tallest vertical overlap and moves one or both apart by that height. It stops when no
        ' pair overlaps or when the pass limit is hit, so some overlap can remain afterwards.
        Dim i, j, retry As Integer
        Dim OvLpHi As Single
        Dim idx1, idx2 As Integer
        Dim RectOvLp As RectangleF
        ' Per-rectangle flags indexed like RectGuide (48 slots): 1 marks a rectangle that has
        ' already been moved, and later passes then move only its unflagged partner.
        Dim Ptbl(47) As Integer

        ' Example: A at Y=100 and B at Y=110, both 20 high, overlap by 10. A moves to 95 and B to
        ' 115. A then ends at 115 where B starts, and IntersectsWith reports no overlap.
        Do
            OvLpHi = 0
            idx1 = -1
            idx2 = -1

            ' Entries equal to the default RectangleF are skipped. Each pair is tested in both
            ' orders, but only a strictly taller overlap replaces the current pick, so the first
            ' order found is kept.
            For i = 0 To RectGuide.Length - 1
                If RectGuide(i) <> Nothing Then
                    For j = 0 To RectGuide.Length - 1
                        If i <> j Then
                            If RectGuide(j) <> Nothing Then
                                If RectGuide(i).IntersectsWith(RectGuide(j)) Then
                                    RectOvLp = RectangleF.Intersect(RectGuide(j), RectGuide(i))
                                    If RectOvLp.Height > OvLpHi Then
                                        OvLpHi = RectOvLp.Height
                                        idx1 = i
                                        idx2 = j
                                    End If

                                End If
                            End If
                        End If
                    Next
                End If
            Next
            ' A zero best overlap means no pair intersects (or the only overlaps have zero
            ' height), so the layout is final.
            If OvLpHi = 0.0F Then
                Exit Do
            End If

            ' Neither rectangle has moved yet. After the swap, idx1 is the upper one (smaller Y).
            ' Each moves half the overlap, away from the other.
            If Ptbl(idx1) = 0 And Ptbl(idx2) = 0 Then
                If RectGuide(idx1).Y > RectGuide(idx2).Y Then
                    i = idx1
                    idx1 = idx2
                    idx2 = i
                End If
                RectGuide(idx1).Y -= OvLpHi / 2.0F   'idx1を上に移動
                RectGuide(idx2).Y += OvLpHi / 2.0F   'idx2を下に移動

                ' Clamp against the band. If the upper one passes TopY, the excess is added to the
                ' lower one instead. Example: TopY=98 and A.Y=95 gives A.Y=98 and B.Y three more.
                ' Only the Y of idx2, its top edge, is tested against BtmY.
                If RectGuide(idx1).Y < TopY Then
                    RectGuide(idx2).Y += (TopY - RectGuide(idx1).Y)
                    RectGuide(idx1).Y = TopY
                ElseIf RectGuide(idx2).Y > BtmY Then
                    RectGuide(idx1).Y += (RectGuide(idx2).Y - BtmY)
                    RectGuide(idx2).Y = BtmY
                End If

            ElseIf Ptbl(idx1) = 1 And Ptbl(idx2) = 0 Then
                ' idx1 is already placed, so idx2 takes the whole overlap, moving away from idx1.
                ' No clamp to TopY/BtmY is applied in this case or the next.
                If RectGuide(idx1).Y > RectGuide(idx2).Y Then
                    RectGuide(idx2).Y -= OvLpHi  'idx2を上に移動
                Else
                    RectGuide(idx2).Y += OvLpHi  'idx2を下に移動
                End If

            ElseIf Ptbl(idx1) = 0 And Ptbl(idx2) = 1 Then
                ' Mirror of the previous case: idx2 stays and idx1 takes the whole overlap.
                If RectGuide(idx2).Y > RectGuide(idx1).Y Then
                    RectGuide(idx1).Y -= OvLpHi  'idx1を上に移動
                Else
                    RectGuide(idx1).Y += OvLpHi  'idx1を下に移動
                End If

            End If
            ' When both were already flagged, none of the branches above moves anything. The same
            ' pair is then found again on every pass until the retry limit ends the loop.
            Ptbl(idx1) = 1
            Ptbl(idx2) = 1
            retry += 1
            ' retry starts at 0, so the loop stops after 101 adjusting passes.
            If retry > 100 Then
                Exit Do
            End If

        Loop

    End Sub

    'x-----------------------------------------------------------------------------
    '   機能：関数名  ：DrawGraphTimeForPrint
    '         機能名  ：
    '         機能説明：印刷用の時間軸・罫線を描画
    '   備考：
    '   履歴：2013.02.12
    '-----------------------------------------------------------------------------x
    Private Sub DrawGraphTimeForPrint(ByVal g As Graphics, ByVal st As Integer,
                ByVal ed As Integer, ByVal dcnt As Integer, ByVal gh As Integer,
                ByVal gw As Integer, ByVal K2 As Single, Optional ByVal Xoff As Integer = 0,
                Optional ByVal Yoff As Integer = 0)
        ' Draws the start and end time labels, an end-of-data line, and evenly stepped vertical
        ' grid lines with labels across the used width LP. Records st..ed of fDispRec supply the
        ' time range, K2 is pixels per record, and Xoff/Yoff shift everything.
        Dim CntY, CntX As Integer
        Dim i As Integer
        Dim Sttime, Edtime As Date
        Dim btm As Date
        Dim LP As Integer
        Dim off As Single
        Dim span As Long
        Dim tmp, wd As Integer
        Dim suffix As String

        ' Two label rows sit under the graph area of height gh. The FMT_TIME text goes at CntY.
        ' The DateFmtConv text goes at CntX after AutoScaleCalHeight scaling.
        CntY = 2 + Yoff + gh      'グラフエリア日付部のY_pos
        CntX = 16 + Yoff + gh     'グラフエリア時間部のY_pos
        '--- グラフ領域 ---
        Dim GRID_PEN As Pen = New System.Drawing.Pen(OPT_GRID_CL)
        Dim TEXT_FONT As Font = New Font("ＭＳ ゴシック", 9.0!)
        ' msec is scaled by 100 ms, so msec=3 adds 300 ms to rectime.
        Sttime = fDispRec(st).rectime.AddMilliseconds(fDispRec(st).msec * 100)     'データ抜粋レコードの始点時刻
        Edtime = fDispRec(ed).rectime.AddMilliseconds(fDispRec(ed).msec * 100)     'データ抜粋レコードの終点時刻
        ' tmp is the width reserved for one label. With reccyc=1 labels carry milliseconds, so a
        ' wider sample string is measured.
        If fLink.reccyc = 1 Then
            tmp = CInt(g.MeasureString("XX:XX:XX.XXX", TEXT_FONT).Width)
        Else
            tmp = CInt(g.MeasureString("XXXX/XX/XX", TEXT_FONT).Width)
        End If

        '--- 目盛り -------------------------------------------------------------------
        If zoomX = 0 Then
            ' When dcnt is larger than the record count, the data ends before the right edge. LP
            ' becomes count*K2, rounded to Integer, and a line marks that end. Example: st=0,
            ' ed=99, K2=2.5 gives LP=250. Otherwise, and for other zoomX values, LP is the full
            ' width gw.
            If dcnt > (ed - st + 1) Then
                LP = (ed - st + 1) * K2
                g.DrawLine(GRID_PEN, Xoff + LP, Yoff, Xoff + LP, Yoff + gh)
            Else
                LP = gw
            End If

        ElseIf zoomX = 3 Then
            If dcnt > (ed - st + 1) Then
                LP = (ed - st + 1) * K2
                g.DrawLine(GRID_PEN, Xoff + LP, Yoff, Xoff + LP, Yoff + gh)
            Else
                LP = gw
            End If

        ElseIf zoomX = 2 Then
            If dcnt > (ed - st + 1) Then
                LP = (ed - st + 1) * K2
                g.DrawLine(GRID_PEN, Xoff + LP, Yoff, Xoff + LP, Yoff + gh)
            Else
                LP = gw
            End If

        Else
            LP = gw
        End If

        '--- グラフエリア時間部 ---
        suffix = Format(Sttime, FMT_TIME)
        ' The start label is always drawn at the left edge.
        If fLink.reccyc = 1 Then
            suffix = DateFmtAddMsec(suffix, fDispRec(st).msec)
        End If
        g.DrawString(suffix, TEXT_FONT, Brushes.Black, Xoff, CntY)
        g.DrawString(DateFmtConv(Sttime, DateFmt, 1), TEXT_FONT, Brushes.Black, Xoff, AutoScaleCalHeight(CntX, staticASFactor))

        ' End labels are drawn only when LP is wider than one label, which keeps them off the
        ' start label. If LP is within one label width of gw, they are right-aligned to gw.
        ' Otherwise they start at LP.
        If LP > tmp And LP >= (gw - tmp) Then
            suffix = Format(Edtime, FMT_TIME)
            If fLink.reccyc = 1 Then
                suffix = DateFmtAddMsec(suffix, fDispRec(ed).msec)
            End If
            g.DrawString(suffix, TEXT_FONT, Brushes.Black, Xoff + gw - CInt(g.MeasureString(suffix, TEXT_FONT).Width), CntY)
            suffix = DateFmtConv(Edtime, DateFmt, 1)
            g.DrawString(suffix, TEXT_FONT, Brushes.Black, Xoff + gw - CInt(g.MeasureString(suffix, TEXT_FONT).Width), AutoScaleCalHeight(CntX, staticASFactor))
        ElseIf LP > tmp And LP < (gw - tmp) Then
            suffix = Format(Edtime, FMT_TIME)
            If fLink.reccyc = 1 Then
                suffix = DateFmtAddMsec(suffix, fDispRec(ed).msec)
            End If
            g.DrawString(suffix, TEXT_FONT, Brushes.Black, Xoff + LP, CntY)
            suffix = DateFmtConv(Edtime, DateFmt, 1)
            g.DrawString(suffix, TEXT_FONT, Brushes.Black, Xoff + LP, AutoScaleCalHeight(CntX, staticASFactor))

        End If
        '--------------------------

        wd = LP \ (tmp + 100)
        ' wd is how many labels fit in LP at tmp+100 pixels each. Example: LP=1000 and tmp=80 give
        ' wd=5. At 0 no grid is drawn.
        If wd > 0 Then
            ' The first interval in dInterval with a positive step per slot sets the grid. Its Do
            ' loop ends only through Exit For, so later intervals are never tried.
            For i = 0 To dInterval.Length - 1
                span = DateDiff(dInterval(i), Sttime, Edtime)
                span = span \ wd
                If span > 0 Then
                    Dim no As Integer = 0
                    ' Grid lines count in whole steps from the base time GetBaseTime returns. For
                    ' minute and second intervals the step first passes through TimeSpanChange.
                    Dim item2 As Date = GetBaseTime(dInterval(i), Sttime)
                    If dInterval(i) = DateInterval.Minute Then
                        span = TimeSpanChange(span)
                    ElseIf dInterval(i) = DateInterval.Second Then
                        span = TimeSpanChange(span)
                    End If
                    Do
                        no += 1
                        btm = DateAdd(dInterval(i), no * span, item2)     'グラフ枠の間隔の境界
                        ' A grid line's position is its fraction of the elapsed time (with
                        ' milliseconds) times LP. Lines at or before the start are skipped, and the
                        ' count goes on until one reaches LP.
                        off = (btm - Sttime).TotalMilliseconds / (Edtime - Sttime).TotalMilliseconds
                        off *= LP
                        ' Boundaries at or before Sttime are skipped without drawing, and counting
                        ' continues.
                        If off > 0 Then
                            If off < LP Then
                                g.DrawLine(GRID_PEN, Xoff + off, Yoff, Xoff + off, Yoff + gh)

                                ' The label is centred on the line by shifting it left by half a
                                ' label width. It is drawn only if it stays more than tmp+50 px
                                ' clear of both the start label and the end at LP.
                                off = off - tmp / 2              '---- 中央ぞろいに設定
                                '===グラフエリア時間部
                                If tmp + 50.0 < off And off + tmp < LP - (tmp + 50.0) Then
                                    suffix = Format(btm, FMT_TIME)

                                    ' Grid boundaries fall on whole steps, so a zero millisecond
                                    ' part is appended to match the width of the start and end
                                    ' labels.
                                    If fLink.reccyc = 1 Then
                                        suffix = DateFmtAddMsec(suffix, 0)
                                    End If
                                    g.DrawString(suffix, TEXT_FONT, Brushes.Black, Xoff + off, CntY)
                                    g.DrawString(DateFmtConv(btm, DateFmt, 1), TEXT_FONT, Brushes.Black, Xoff + off, AutoScaleCalHeight(CntX, staticASFactor))
                                End If
                            Else
                                ' The first boundary at or past LP ends the grid by leaving the
                                ' interval loop.
                                Exit For
                            End If
                        End If
                    Loop
                End If
            Next
        End If

        ' Pen and font were created here, so they are released before return.
        GRID_PEN.Dispose()
        TEXT_FONT.Dispose()

    End Sub

    'x-----------------------------------------------------------------------------
    '   機能：関数名  ：DrawPicScaleForPrint
    '         機能名  ：
    '         機能説明：印刷用のスケール目盛描画
    '   備考：
    '   履歴：2013.02.12
    '-----------------------------------------------------------------------------x
    Private Sub DrawPicScaleForPrint(ByVal g As Graphics, ByVal OFF_X As Integer, ByVal OFF_Y As Integer, ByVal G_HI As Integer)
        ' Draws a scale column for each scaledat entry of the current group with sts=1, then, if
        ' CommonScale is on, for each comscldat entry with sts=1. Each column gets an axis,
        ' low/high ticks and labels, intermediate ticks and a unit caption. The counter ctr is
        ' shared by both loops, so columns fill from the right-most slot leftward.
        Dim i As Integer

        Dim j As Single
        Dim ctr As Integer
        Dim LP As Single
        Dim YP, YP1, YP2 As Single
        Dim LUnit As String
        Dim wkCh As Integer
        Dim wkLo As Integer
        Dim wkHi As Integer
        Dim wkWrk As Integer
        Dim wkSpn As Integer
        Dim wkRate As Single
        Dim ADJ_Y As Single

        '--- グラフ領域 ---
        Dim SCALE_PEN As Pen = New System.Drawing.Pen(System.Drawing.Color.Black)
        Dim TEXT_FONT As Font = New Font("ＭＳ ゴシック", 9.0!)
        Dim blackbrush As New SolidBrush(System.Drawing.Color.Black)

        '---スケール目盛り ----------------------------------------------------------------
        If ScaleCnt = 0 Then
            ' With no scales there is nothing to draw, but the pen, brush and font already created
            ' are still disposed.
            SCALE_PEN.Dispose()
            blackbrush.Dispose()
            TEXT_FONT.Dispose()
            Exit Sub
        End If

        ctr = 0
        For i = 0 To 11   '++++ 単独スケール目盛り ++++
            If scaledat(CurGrp, i).sts = 1 Then

                ' The stored channel number is one-based, and fLink.ch is indexed from zero.
                wkCh = scaledat(CurGrp, i).ch - 1

                '--- スケール目盛り表示エリアの背景色設定 ---
                LP = (ScaleCnt - 1 - ctr) * CH_WID
                ' Column left edge is (ScaleCnt-1-ctr)*CH_WID, so the first active scale takes the
                ' right-most column. ADJ_Y here is the 15 px header height above OFF_Y.
                ADJ_Y = 15
                '--- スケールヘッダー表示エリアの背景色設定 ---
                SCALE_PEN.Color = System.Drawing.Color.Black
                blackbrush.Color = fLink.ch(wkCh).cl
                ' The header box is filled with the channel colour and then outlined in black.
                g.FillRectangle(blackbrush, LP + OFF_X, OFF_Y - ADJ_Y, CH_WID, ADJ_Y)
                g.DrawRectangle(SCALE_PEN, LP + OFF_X, OFF_Y - ADJ_Y, CH_WID, ADJ_Y)
                '--- スケールヘッダー表示エリアへのCH_NO表示 ---
                TEXT_FONT.Dispose()
                ' The single font object is replaced, disposing the old one first: bold 9.75 for
                ' the header, then regular 9 for the values below.
                TEXT_FONT = New Font("ＭＳ ゴシック", 9.75!, FontStyle.Bold)
                blackbrush.Color = fLink.ch(wkCh).textcl
                g.DrawString("CH" & (wkCh + 1).ToString("00"), TEXT_FONT, blackbrush, LP + 5 + OFF_X, OFF_Y - ADJ_Y + 1)

                '--- スケール目盛り表示エリアへのスケール値表示 ---
                SCALE_PEN.Color = fLink.ch(wkCh).cl      'オシロのグラフラインのPEN属性を設定

                TEXT_FONT.Dispose()
                TEXT_FONT = New Font("ＭＳ ゴシック", 9.0!, FontStyle.Regular)

                '--- 目盛の枠表示 ---
                LP = (ScaleCnt - ctr) * CH_WID - 5 + OFF_X     '最高値の下段にスケール目盛り値を記入( LF始点 )
                ' The axis runs 5 px left of the column's right edge, from GRH_MRG below OFF_Y to
                ' GRH_MRG above the bottom. YP holds that x position and is used as an X
                ' coordinate below.
                YP = LP
                YP1 = OFF_Y + GRH_MRG
                YP2 = OFF_Y + G_HI - GRH_MRG

                g.DrawLine(SCALE_PEN, LP, YP1, YP, YP2)

                ' The low and high ends get 11 px ticks with their values, padded to 6 characters
                ' and placed 5 px above the tick.
                LP = YP - 11                     '最低値の下段にスケール目盛り値を記入( LF始点 )
                wkLo = GetScaleLo(wkCh)
                LUnit = Trim(ChDatCnv(wkLo, fLink.ch(wkCh).dpt))
                g.DrawLine(SCALE_PEN, LP, YP2, YP, YP2)
                g.DrawString(LUnit.PadLeft(6), TEXT_FONT, Brushes.Black, (ScaleCnt - 1 - ctr) * CH_WID + 1 + OFF_X, YP2 - 5&)

                LP = YP - 11                     '最高値の下段にスケール目盛り値を記入( LF始点 )
                wkHi = GetScaleHi(wkCh, wkLo)
                LUnit = Trim(ChDatCnv(wkHi, fLink.ch(wkCh).dpt))
                g.DrawLine(SCALE_PEN, LP, YP1, YP, YP1)
                g.DrawString(LUnit.PadLeft(6), TEXT_FONT, Brushes.Black, (ScaleCnt - 1 - ctr) * CH_WID + 1 + OFF_X, YP1 - 5&)

                '--- スケール目盛の値を表示、グラフ領域へ線を引く ---
                wkRate = (G_HI - 20) / (wkHi - wkLo)
                ' Values map to y linearly: y = OFF_Y + (G_HI - GRH_MRG) - (value - wkLo) *
                ' wkRate, so wkLo is at the bottom. Example: G_HI=220, wkLo=0, wkHi=1000 give a
                ' rate of 0.2, so 500 sits 100 px above the bottom.
                ADJ_Y = G_HI - GRH_MRG

                ' The tick step is expected to be positive. Zero would fail the integer division
                ' below or never advance the loop.
                wkSpn = GetGridYSpan(wkLo, wkHi, fLink.ch(wkCh))

                ' Ticks fall on multiples of wkSpn. \ truncates toward zero. With wkLo=-250 and
                ' step 100 the first tick is -200. With wkLo=250 it is 300. With wkLo=200 it is
                ' also 300, because 200 already has the low-end tick.
                If (fLink.ch(wkCh).scaling >> 2) = 0 Then
                    wkWrk = wkLo \ wkSpn   '増加方向にスケールが計られているch
                    If wkLo < 0 Then
                        wkWrk = wkWrk * wkSpn
                    Else
                        wkWrk = (wkWrk + 1) * wkSpn
                    End If
                    LP = YP - 7

                    ' Intermediate ticks are 7 px, stopping before wkHi, which already has its
                    ' tick.
                    Do While wkWrk < wkHi
                        j = OFF_Y + ADJ_Y - (wkWrk - wkLo) * wkRate
                        LUnit = Trim(ChDatCnv(wkWrk, fLink.ch(wkCh).dpt))     '左に目盛り値を表示
                        g.DrawLine(SCALE_PEN, LP, j, YP, j)
                        ' The value is printed only if its 10 px text box keeps 8 px from the top
                        ' and bottom labels. Otherwise just the tick is drawn.
                        If YP1 + 5 + 3 < j - 5 And j + 5 < YP2 - 5 - 3 Then
                            g.DrawString(LUnit.PadLeft(6), TEXT_FONT, Brushes.Black, (ScaleCnt - 1 - ctr) * CH_WID + 1 + OFF_X, j - 5)
                        End If
                        wkWrk += wkSpn
                    Loop
                Else    '減少方向にスケールが計られているch
                    ' For this scaling, ticks are offset from wkLo by whole steps rather than
                    ' aligned to multiples of the step.
                    wkWrk = wkSpn + wkLo
                    LP = YP - 7

                    Do While wkWrk < wkHi
                        j = OFF_Y + ADJ_Y - (wkWrk - wkLo) * wkRate
                        LUnit = Trim(ChDatCnv(wkWrk, fLink.ch(wkCh).dpt))     '左に目盛り値を表示
                        g.DrawLine(SCALE_PEN, LP, j, YP, j)
                        If YP1 + 5 + 3 < j - 5 And j + 5 < YP2 - 5 - 3 Then
                            g.DrawString(LUnit.PadLeft(6), TEXT_FONT, Brushes.Black, (ScaleCnt - 1 - ctr) * CH_WID + 1 + OFF_X, j - 5)
                        End If
                        wkWrk += wkSpn
                    Loop
                End If

                ' The unit caption is centred assuming 9 px per character and drawn 8 px below the
                ' graph height.
                LUnit = "[" & fLink.ch(wkCh).unit & "]"                   '左に単位を表示
                LP = (ScaleCnt - 1 - ctr) * CH_WID + (CH_WID - LUnit.Length * 9) / 2
                YP = OFF_Y + G_HI + 8 '右下部分に単位を表示
                g.DrawString(LUnit, TEXT_FONT, Brushes.Black, LP + OFF_X, YP)

                ' ctr advances only for drawn scales, so inactive entries leave no gap.
                ctr = ctr + 1
            End If
        Next

        ' Common scales continue leftward from where the single scales stopped. They draw no
        ' coloured header.
        If CommonScale = True Then
            For i = 0 To 11   '++++ 共通スケール目盛り ++++
                If comscldat(CurGrp, i).sts = 1 Then

                    ' This channel value is used directly as the fLink.ch index, while the loop
                    ' above subtracts one from scaledat's value.
                    wkCh = comscldat(CurGrp, i).ch
                    j = scaledat(CurGrp, i).idx - 1

                    '--- スケール目盛り表示エリアの背景色設定 ---
                    LP = (ScaleCnt - 1 - ctr) * CH_WID
                    ADJ_Y = 15
                    SCALE_PEN.Color = System.Drawing.Color.Black
                    blackbrush.Color = fLink.ch(wkCh).cl

                    '--- 目盛の枠表示 ---
                    LP = (ScaleCnt - ctr) * CH_WID - 5 + OFF_X     '最高値の下段にスケール目盛り値を記入( LF始点 )
                    YP = LP
                    YP1 = OFF_Y + GRH_MRG
                    YP2 = OFF_Y + G_HI - GRH_MRG

                    g.DrawLine(SCALE_PEN, LP, YP1, YP, YP2)

                    LP = YP - 11                     '最低値の下段にスケール目盛り値を記入( LF始点 )
                    wkLo = GetScaleLo(wkCh)
                    LUnit = Trim(ChDatCnv(wkLo, fLink.ch(wkCh).dpt))
                    g.DrawLine(SCALE_PEN, LP, YP2, YP, YP2)
                    g.DrawString(LUnit.PadLeft(6), TEXT_FONT, Brushes.Black, (ScaleCnt - 1 - ctr) * CH_WID + 1 + OFF_X, YP2 - 5&)

                    LP = YP - 11                     '最高値の下段にスケール目盛り値を記入( LF始点 )
                    wkHi = GetScaleHi(wkCh, wkLo)
                    LUnit = Trim(ChDatCnv(wkHi, fLink.ch(wkCh).dpt))
                    g.DrawLine(SCALE_PEN, LP, YP1, YP, YP1)
                    g.DrawString(LUnit.PadLeft(6), TEXT_FONT, Brushes.Black, (ScaleCnt - 1 - ctr) * CH_WID + 1 + OFF_X, YP1 - 5&)

                    '--- スケール目盛の値を表示、グラフ領域へ線を引く ---
                    wkRate = (G_HI - 20) / (wkHi - wkLo)
                    ADJ_Y = G_HI - GRH_MRG

                    wkSpn = GetGridYSpan(wkLo, wkHi, fLink.ch(wkCh))

                    If (fLink.ch(wkCh).scaling >> 2) = 0 Then
                        wkWrk = wkLo \ wkSpn   '増加方向にスケールが計られているch
                        If wkLo < 0 Then
                            wkWrk = wkWrk * wkSpn
                        Else
                            wkWrk = (wkWrk + 1) * wkSpn
                        End If
                        LP = YP - 7

                        Do While wkWrk < wkHi
                            j = OFF_Y + ADJ_Y - (wkWrk - wkLo) * wkRate
                            LUnit = Trim(ChDatCnv(wkWrk, fLink.ch(wkCh).dpt))     '左に目盛り値を表示
                            g.DrawLine(SCALE_PEN, LP, j, YP, j)
                            If YP1 + 5 + 3 < j - 5 And j + 5 < YP2 - 5 - 3 Then
                                g.DrawString(LUnit.PadLeft(6), TEXT_FONT, Brushes.Black, (ScaleCnt - 1 - ctr) * CH_WID + 1 + OFF_X, j - 5)
                            End If
                            wkWrk += wkSpn
                        Loop
                    Else    '減少方向にスケールが計られているch
                        wkWrk = wkSpn + wkLo
                        LP = YP - 7

                        Do While wkWrk < wkHi
                            j = OFF_Y + ADJ_Y - (wkWrk - wkLo) * wkRate
                            LUnit = Trim(ChDatCnv(wkWrk, fLink.ch(wkCh).dpt))     '左に目盛り値を表示
                            g.DrawLine(SCALE_PEN, LP, j, YP, j)
                            If YP1 + 5 + 3 < j - 5 And j + 5 < YP2 - 5 - 3 Then
                                g.DrawString(LUnit.PadLeft(6), TEXT_FONT, Brushes.Black, (ScaleCnt - 1 - ctr) * CH_WID + 1 + OFF_X, j - 5)
                            End If
                            wkWrk += wkSpn
                        Loop
                    End If

                    LUnit = "[" & fLink.ch(wkCh).unit & "]"                   '左に単位を表示
                    LP = (ScaleCnt - 1 - ctr) * CH_WID + (CH_WID - LUnit.Length * 9) / 2
                    YP = OFF_Y + G_HI + 8 '右下部分に単位を表示
                    g.DrawString(LUnit, TEXT_FONT, Brushes.Black, LP + OFF_X, YP)
                    ctr = ctr + 1
                End If
            Next
        End If

        ' Disposes the last font created in the loops, plus the pen and brush.
        SCALE_PEN.Dispose()
        blackbrush.Dispose()
        TEXT_FONT.Dispose()

    End Sub

    'x-----------------------------------------------------------------------------
    '   機能：関数名  ：DrawPicCursolForPrint
    '         機能名  ：
    '         機能説明：印刷用の表示項目部分描画
    '   備考：
    '   履歴：2013.02.12
    '-----------------------------------------------------------------------------x
    Private Sub DrawPicCursolForPrint(ByVal g As Graphics, ByVal OFF_Y As Integer, ByVal G_HI As Integer, ByVal G_WD As Integer)

        ' Draws the item area below the graph in one of two layouts chosen by SecMode. One is a
        ' three-row signal table from fSecMMng or fSecSMng. The other is a 3x4 grid of tag names
        ' and values at the current cursor record. The passed G_HI is replaced by a fixed 20 px
        ' row height in both layouts.
        Dim MgnWd As Integer  'データ表示部 前後マージン
        Dim i, j As Integer
        Dim ii As Integer = 0
        Dim ch_no As Integer
        Dim XP, YP As Single
        Dim wk_str As String

        '--- 表示項目エリア ---
        Dim ITEM_PEN As Pen = New System.Drawing.Pen(System.Drawing.Color.Black)    '表示項目のBOX罫線色
        Dim TEXT_FONT As Font = New Font("ＭＳ ゴシック", 9.0!)                     '表示項目の文字種別・大きさ
        Dim blackbrush As New SolidBrush(System.Drawing.Color.Black)                '表示項目の文字背景色

        ' Width of each value box. The usable width is split into four columns, and the 72 px tag
        ' box is taken off. Example: G_WD=1004 gives 250-72=178, and column i starts at i*250.
        MgnWd = (G_WD - 4) \ 4 - 72   'データ表示部 前後マージン

        If SecMode Then
            G_HI = 20
            For j = 0 To 2

                XP = 0
                ' Each signal uses two 20 px lines, so signal j starts 40*j below OFF_Y.
                YP = OFF_Y + G_HI * j * 2
                Dim xval1 As Long
                Dim xval2 As DateTime
                Dim xval3 As Integer
                Dim xval4 As Integer

                ' Width left over after the fixed boxes. 70% of it, capped at 500, sizes the
                ' sender box.
                xval4 = G_WD - 490

                ' rectyp=1 reads the signal data from fSecMMng, any other value from fSecSMng. The
                ' same choice repeats for user, time and message.
                If fLink.rectyp = 1 Then
                    xval3 = fSecMMng.sig(j).sinsts
                Else
                    xval3 = fSecSMng.sig(j).sinsts
                End If

                '通番
                g.DrawString(j + 1, TEXT_FONT, blackbrush, XP + 2, YP + 4)

                g.DrawRectangle(ITEM_PEN, XP, YP, 15, G_HI)

                XP += 15
                'タグ名
                g.DrawString(SignPrintTable(0), TEXT_FONT, blackbrush, XP + 2, YP + 4)
                g.DrawRectangle(ITEM_PEN, XP, YP, 70, G_HI)

                XP += 70
                'シグナル処理状態
                Dim a As Integer = 140
                ITEM_PEN.Color = System.Drawing.Color.Black
                ' The status text is always looked up and drawn. The values further on are drawn
                ' only when the status is nonzero, leaving empty boxes for status 0.
                wk_str = SignStsTable(xval3)
                g.DrawString(wk_str, TEXT_FONT, blackbrush, XP + 2, YP + 4)
                g.DrawRectangle(ITEM_PEN, XP, YP, a, G_HI)

                XP += a
                'シグナル発生
                g.DrawString(SignPrintTable(1), TEXT_FONT, blackbrush, XP + 2, YP + 4)
                g.DrawRectangle(ITEM_PEN, XP, YP, 45, G_HI)

                XP += 45
                ITEM_PEN.Color = System.Drawing.Color.Black
                '発生者情報
                If fLink.rectyp = 1 Then
                    wk_str = SetByteToStr(fSecMMng.sig(j).user) & Space(1) & SetByteToStr(fSecMMng.sig(j).optchar)
                Else
                    wk_str = SetByteToStr(fSecSMng.sig(j).user) & Space(1) & SetByteToStr(fSecSMng.sig(j).optchar)
                End If

                If xval4 * 0.7 < 500 Then
                    a = xval4 * 0.7
                Else
                    a = 500
                End If
                Dim strbuf As String
                ' The text grows one character at a time until it is wider than the box, then it
                ' is cut to the characters before the one that overflowed. Example: if "ABCD" is
                ' too wide, "ABC" is drawn.
                If xval3 <> 0 Then
                    strbuf = ""

                    For i = 0 To wk_str.Length - 1
                        strbuf = strbuf & wk_str.Substring(i, 1)

                        If g.MeasureString(strbuf, TEXT_FONT).Width > a Then
                            strbuf = wk_str.Substring(0, i)
                            Exit For
                        End If
                    Next
                    g.DrawString(strbuf, TEXT_FONT, blackbrush, XP + 2, YP + 4)
                End If
                g.DrawRectangle(ITEM_PEN, XP, YP, a, G_HI)

                XP += a
                'シグナル発生時刻
                g.DrawString(SignPrintTable(2), TEXT_FONT, blackbrush, XP + 2, YP + 4)
                g.DrawRectangle(ITEM_PEN, XP, YP, 45, G_HI)

                XP += 45
                ITEM_PEN.Color = System.Drawing.Color.Black
                '発生時刻
                If fLink.rectyp = 1 Then
                    xval1 = fSecMMng.sig(j).sintime
                Else
                    xval1 = fSecSMng.sig(j).sintime
                End If
                ' sintime is stored as a Long and passes through FromUnixTime before formatting.
                xval2 = FromUnixTime(xval1)
                wk_str = DateFmtConv(xval2, DateFmt, 0)

                a = 150
                ' The time box stretches to the right edge G_WD.
                a = G_WD - XP
                If xval3 <> 0 Then
                    g.DrawString(wk_str, TEXT_FONT, blackbrush, XP + 2, YP + 4)
                End If
                g.DrawRectangle(ITEM_PEN, XP, YP, a, G_HI)

                ' The second line starts under the tag-name column, after the 15 px number box.
                ' The message box runs to G_WD.
                XP = 15
                YP += G_HI
                'シグナルメッセージ
                g.DrawString(SignPrintTable(3), TEXT_FONT, blackbrush, XP + 2, YP + 4)
                g.DrawRectangle(ITEM_PEN, XP, YP, 70, G_HI)

                XP += 70
                ITEM_PEN.Color = System.Drawing.Color.Black
                If fLink.rectyp = 1 Then
                    wk_str = SetByteToStr(fSecMMng.sig(j).msg)
                Else
                    wk_str = SetByteToStr(fSecSMng.sig(j).msg)
                End If

                If xval3 <> 0 Then
                    strbuf = ""
                    For i = 0 To wk_str.Length - 1
                        strbuf = strbuf & wk_str.Substring(i, 1)

                        ' The limit is the message box width less the 2 px left padding used when
                        ' drawing.
                        If g.MeasureString(strbuf, TEXT_FONT).Width > (G_WD - XP) - 2 Then
                            strbuf = wk_str.Substring(0, i)
                            Exit For
                        End If
                    Next
                    g.DrawString(strbuf, TEXT_FONT, blackbrush, XP + 2, YP + 4)
                End If
                g.DrawRectangle(ITEM_PEN, XP, YP, (G_WD - XP), G_HI)

            Next
        Else
            '---Left

            wk_str = DateFmtConv(fDispRec(CurPos(CurGrp)).rectime, DateFmt, 0)
            ' The cursor record's time is printed above the grid, with milliseconds when reccyc=1,
            ' using the initial 9 pt font.
            If fLink.reccyc = 1 Then
                wk_str = DateFmtAddMsec(wk_str, fDispRec(CurPos(CurGrp)).msec)
            End If

            g.DrawString(wk_str, TEXT_FONT, Brushes.Black, 0, OFF_Y - 3)

            ' The grid starts 12 px below that line.
            OFF_Y += 12
            G_HI = 20

            For j = 0 To 2
                For i = 0 To 3
                    wk_str = ""
                    ' ii moves through tagdat only when a nonzero channel is found. Once an entry
                    ' has ch=0, every remaining cell reads that same entry and stays blank.
                    ch_no = tagdat(CurGrp, ii).ch
                    '--- タグ名 ---
                    XP = i * (72 + MgnWd)
                    ' Each cell is a 72 px tag box followed by a MgnWd value box.
                    YP = OFF_Y + G_HI * j
                    ITEM_PEN.Color = System.Drawing.Color.Black

                    If ch_no <> 0 Then
                        blackbrush.Color = fLink.ch(ch_no - 1).cl
                        g.FillRectangle(blackbrush, XP, YP, 72, G_HI)
                        ' The font is recreated bold for the tag name and later recreated regular
                        ' for the value, with the previous one disposed each time.
                        TEXT_FONT.Dispose()
                        TEXT_FONT = New Font("ＭＳ ゴシック", 9.75!, FontStyle.Bold)
                        blackbrush.Color = fLink.ch(ch_no - 1).textcl
                        g.DrawString(fLink.ch(ch_no - 1).tagno, TEXT_FONT, blackbrush, XP + 2, YP + 4)
                    End If
                    g.DrawRectangle(ITEM_PEN, XP, YP, 72, G_HI)
                    XP += 72
                    '--- データ値 ---
                    ITEM_PEN.Color = System.Drawing.Color.Black
                    ' A value is shown only while the cursor index lies within StIdx..EdIdx.
                    ' Otherwise the value box is drawn empty.
                    If StIdx <= CurPos(CurGrp) And CurPos(CurGrp) <= EdIdx Then
                        If ch_no <> 0 Then
                            With fLink.ch(ch_no - 1)
                                ' typ=1 channels show the two stored values for the record as
                                ' "first / second". Others show only the first. The unit follows
                                ' in brackets.
                                If .typ = 1 Then
                                    wk_str = " " & Trim(ChDatCnvDigi(fDispRec(CurPos(CurGrp)).dat(.ridx, 0), .dpt, fLink.ch(CInt(ch_no - 1)))) & " / "
                                    wk_str &= Trim(ChDatCnvDigi(fDispRec(CurPos(CurGrp)).dat(.ridx, 1), .dpt, fLink.ch(CInt(ch_no - 1))))
                                Else
                                    wk_str = ChDatCnvDigi(fDispRec(CurPos(CurGrp)).dat(.ridx, 0), .dpt, fLink.ch(CInt(ch_no - 1)))
                                End If
                                wk_str &= " [" & .unit & "]"
                                TEXT_FONT.Dispose()
                                TEXT_FONT = New Font("ＭＳ ゴシック", 9.75!, FontStyle.Regular)
                                g.DrawString(wk_str, TEXT_FONT, Brushes.Black, XP + 2, YP + 4)
                            End With
                        End If
                    End If
                    g.DrawRectangle(ITEM_PEN, XP, YP, MgnWd, G_HI)

                    If ch_no <> 0 Then
                        ii += 1
                    End If
                Next
            Next

        End If

        ' Releases the pen, the brush and whichever font object is current.
        ITEM_PEN.Dispose()
        blackbrush.Dispose()
        TEXT_FONT.Dispose()

    End Sub

End Class
