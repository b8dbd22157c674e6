' Renders the record chart into picture boxes. DrawPicGraph builds fresh bitmaps for PicGraph
' (grid and traces), PicIcon (alarm, event and comment markers and the cursor triangle) and
' PicTime (time labels). It picks the visible records StIdx..EdIdx from the zoom mode and scroll
' bar, then calls DrawGraphTime for the time axis. DrawPicScale separately draws one vertical axis
' per active scale slot into PicScale, using PicGraph's height so its ticks line up with the chart
' rows. Both read shared form state: CurGrp selects the row of scaledat and comscldat, and
' fLink.ch holds each channel's colour, decimals, unit and scaling flags.
Option Strict Off
Option Explicit On

Imports System.Drawing.Printing
Imports System.IO.Compression
Imports System.Runtime.Serialization.Formatters.Binary
Imports Ex.SecViewer.FileFmtDef
Imports Ex.SecViewer.ImageCommon
Imports Ex.SecViewer.DispFmtDef
Imports Ex.SecViewer.PublicDefine
Imports Ex.SecViewer.GraphModule
Imports Ex.SecViewer.PublicModule

Partial Public Class FormRecord
    Inherits System.Windows.Forms.Form

#Region "ファイル読み込み"
    '----------------------------------------------------------------------
    '   スケール描画
    '----------------------------------------------------------------------
    Private Sub DrawPicScale()
        ' Each active scale gets its own column. j counts the columns already drawn, and column
        ' j's axis sits at (ScaleCnt - j) column widths minus 5 px, so the first active slot lands
        ' rightmost and later ones step left. Per-channel scales come first; common scales
        ' continue the same j and so land further left.
        Dim i As Integer
        Dim j As Integer = 0
        Dim Idx As Integer
        Dim sidx As Integer
        Dim xp As Single
        Dim xpb As Single
        Dim yp As Single
        Dim Buf As String
        Dim scllo As Integer
        Dim sclhi As Integer
        Dim grid As Integer
        Dim gscl As Integer
        Dim div As Single
        Dim yphi As Single
        Dim ypb As Single
        Dim yph As Single
        '
        Dim SclPen As New Pen(Color.Black)
        Dim Font As New Font("ＭＳ ゴシック", 9)
        Dim g As Graphics
        '
        '   頻度描画しない場合は，メソッドを強制的に抜ける
        If ScaleCnt = 0 Then
            Font.Dispose()
            SclPen.Dispose()
            Exit Sub
        End If
        With PicScale
            '
            .SuspendLayout()
            ' A new bitmap the size of the box replaces the image on every call, so nothing from
            ' an earlier drawing remains.
            .Image = New Bitmap(.Width, .Height) '描画先とするImageオブジェクトを作成する
            g = Graphics.FromImage(.Image)
            '
            Try
                For i = 0 To 11
                    If scaledat(CurGrp, i).sts = 1 Then
                        ' Slot channel numbers are 1-based, hence the - 1 before indexing
                        ' fLink.ch.
                        Idx = scaledat(CurGrp, i).ch - 1
                        SclPen.Color = fLink.ch(Idx).cl
                        ' xp and xpb mark the axis line's x. Labels start 1 px inside the column's
                        ' left edge and are padded to six characters so they end near the axis.
                        xp = (ScaleCnt - j) * AutoScaleCalWidth(CH_WID, staticASFactor) - 5
                        xpb = xp
                        '
                        ypb = 10
                        ' The axis spans y = 10 to PicGraph.Height - GRH_MRG, the same rows the
                        ' chart uses. Each end gets an 11 px tick and a label raised 5 px so it
                        ' centres on the tick.
                        yph = PicGraph.Height - GRH_MRG
                        g.DrawLine(SclPen, xp, ypb, xpb, yph)
                        xp = xpb - 11
                        scllo = GetScaleLo(Idx)
                        Buf = Trim(ChDatCnv(CSng(scllo), fLink.ch(Idx).dpt))
                        g.DrawLine(SclPen, xp, yph, xpb, yph)
                        g.DrawString(Buf.PadLeft(6), Font, Brushes.Black, ((ScaleCnt - 1 - j) * AutoScaleCalWidth(CH_WID, staticASFactor)) + 1, yph - 5)
                        xp = xpb - 11
                        sclhi = GetScaleHi(Idx, scllo)
                        Buf = Trim(ChDatCnv(CSng(sclhi), fLink.ch(Idx).dpt))
                        g.DrawLine(SclPen, xp, ypb, xpb, ypb)
                        g.DrawString(Buf.PadLeft(6), Font, Brushes.Black, ((ScaleCnt - 1 - j) * AutoScaleCalWidth(CH_WID, staticASFactor)) + 1, ypb - 5)
                        ' div is pixels per scale unit over the chart height minus 20 px. For
                        ' example, a 220 px chart with a 0..100 scale gives 2 px per unit, so the
                        ' value 40 sits 80 px above the bottom tick.
                        div = (PicGraph.Height - (10 + 10)) / (sclhi - scllo)
                        yphi = PicGraph.Height - GRH_MRG
                        grid = GetGridYSpan(scllo, sclhi, fLink.ch(Idx))
                        ' When scaling shifted right by two is zero, ticks align to multiples of
                        ' grid; otherwise they step from scllo itself.
                        If fLink.ch(Idx).scaling >> 2 = 0 Then
                            ' Integer division truncates toward zero, so both branches give the
                            ' first multiple above scllo when scllo is not a multiple. With grid =
                            ' 10, scllo = -25 gives -2 * 10 = -20, and scllo = 25 gives (2 + 1) *
                            ' 10 = 30. A positive multiple such as 20 moves on to 30, since the
                            ' low end already has its own label.
                            gscl = scllo \ grid
                            If scllo < 0 Then
                                gscl = gscl * grid
                            Else
                                gscl = (gscl + 1) * grid
                            End If
                            '
                            xp = xpb - 7
                            ' Ticks stop below sclhi because the top end is already labelled.
                            ' Inner ticks are 7 px, shorter than the 11 px end ticks.
                            While gscl < sclhi
                                yp = yphi - ((gscl - scllo) * div)
                                Buf = Trim(ChDatCnv(CSng(gscl), fLink.ch(Idx).dpt))
                                g.DrawLine(SclPen, xp, yp, xpb, yp)
                                ' A tick's label is drawn only if its 10 px text band keeps at
                                ' least 3 px from the top and bottom end labels. Crowded grids
                                ' therefore still show every tick line but fewer numbers.
                                If ypb + 5 + 3 < yp - 5 And yp + 5 < yph - 5 - 3 Then
                                    g.DrawString(Buf.PadLeft(6), Font, Brushes.Black, ((ScaleCnt - 1 - j) * AutoScaleCalWidth(CH_WID, staticASFactor)) + 1, yp - 5)
                                End If
                                gscl = gscl + grid
                            End While
                        Else
                            ' Ticks fall at scllo + grid, scllo + 2 * grid and so on; for example,
                            ' scllo 5 and grid 10 give 15, 25, and so on.
                            gscl = grid + scllo
                            xp = xpb - 7
                            While gscl < sclhi
                                yp = yphi - ((gscl - scllo) * div)
                                Buf = Trim(ChDatCnv(CSng(gscl), fLink.ch(Idx).dpt))
                                g.DrawLine(SclPen, xp, yp, xpb, yp)
                                If ypb + 5 + 3 < yp - 5 And yp + 5 < yph - 5 - 3 Then
                                    g.DrawString(Buf.PadLeft(6), Font, Brushes.Black, ((ScaleCnt - 1 - j) * AutoScaleCalWidth(CH_WID, staticASFactor)) + 1, yp - 5)
                                End If
                                gscl = gscl + grid
                            End While
                        End If
                        '
                        Buf = "[" & fLink.ch(Idx).unit & "]"
                        ' The unit text is centred in the column assuming 9 px per character.
                        ' "[mm]" is 36 px, so a 60 px column would start it 12 px in. It sits 8 px
                        ' below the chart height.
                        xp = ((ScaleCnt - 1 - j) * AutoScaleCalWidth(CH_WID, staticASFactor)) + ((CH_WID - Buf.Length * 9) / 2)
                        ypb = PicGraph.Height + 8
                        g.DrawString(Buf, Font, Brushes.Black, xp, ypb)
                        '
                        j = j + 1
                    End If
                Next i
                ' Common scales use the same layout, drawn in black. Their channel number from
                ' comscldat is used as-is, and their columns are spaced by CH_WID without
                ' AutoScaleCalWidth.
                If CommonScale = True Then
                    For i = 0 To 11
                        If comscldat(CurGrp, i).sts = 1 Then
                            Idx = comscldat(CurGrp, i).ch
                            sidx = scaledat(CurGrp, i).idx - 1
                            xp = ((ScaleCnt - 1 - j) * CH_WID)
                            ypb = 15
                            SclPen.Color = Color.Black
                            xp = (ScaleCnt - j) * CH_WID - 5
                            xpb = xp
                            '
                            ypb = 10
                            yph = PicGraph.Height - GRH_MRG
                            g.DrawLine(SclPen, xp, ypb, xpb, yph)
                            xp = xpb - 11
                            scllo = GetScaleLo(Idx)
                            Buf = Trim(ChDatCnv(CSng(scllo), fLink.ch(Idx).dpt))
                            g.DrawLine(SclPen, xp, yph, xpb, yph)
                            g.DrawString(Buf.PadLeft(6), Font, Brushes.Black, ((ScaleCnt - 1 - j) * CH_WID) + 1, yph - 5)
                            xp = xpb - 11
                            sclhi = GetScaleHi(Idx, scllo)
                            Buf = Trim(ChDatCnv(CSng(sclhi), fLink.ch(Idx).dpt))
                            g.DrawLine(SclPen, xp, ypb, xpb, ypb)
                            g.DrawString(Buf.PadLeft(6), Font, Brushes.Black, ((ScaleCnt - 1 - j) * CH_WID) + 1, ypb - 5)
                            div = (PicGraph.Height - (10 + 10)) / (sclhi - scllo)
                            yphi = PicGraph.Height - GRH_MRG
                            grid = GetGridYSpan(scllo, sclhi, fLink.ch(Idx))
                            If fLink.ch(Idx).scaling >> 2 = 0 Then
                                gscl = scllo \ grid
                                If scllo < 0 Then
                                    gscl = gscl * grid
                                Else
                                    gscl = (gscl + 1) * grid
                                End If
                                '
                                xp = xpb - 7
                                While gscl < sclhi
                                    yp = yphi - ((gscl - scllo) * div)
                                    Buf = Trim(ChDatCnv(CSng(gscl), fLink.ch(Idx).dpt))
                                    g.DrawLine(SclPen, xp, yp, xpb, yp)
                                    If ypb + 5 + 3 < yp - 5 And yp + 5 < yph - 5 - 3 Then
                                        g.DrawString(Buf.PadLeft(6), Font, Brushes.Black, ((ScaleCnt - 1 - j) * CH_WID) + 1, yp - 5)
                                    End If
                                    gscl = gscl + grid
                                End While
                            Else
                                gscl = grid + scllo
                                xp = xpb - 7
                                While gscl < sclhi
                                    yp = yphi - ((gscl - scllo) * div)
                                    Buf = Trim(ChDatCnv(CSng(gscl), fLink.ch(Idx).dpt))
                                    g.DrawLine(SclPen, xp, yp, xpb, yp)
                                    If ypb + 5 + 3 < yp - 5 And yp + 5 < yph - 5 - 3 Then
                                        g.DrawString(Buf.PadLeft(6), Font, Brushes.Black, ((ScaleCnt - 1 - j) * CH_WID) + 1, yp - 5)
                                    End If
                                    gscl = gscl + grid
                                End While
                            End If
                            '
                            Buf = "[" & fLink.ch(Idx).unit & "]"
                            xp = ((ScaleCnt - 1 - j) * CH_WID) + ((CH_WID - Buf.Length * 9) / 2)
                            ypb = PicGraph.Height + 8
                            g.DrawString(Buf, Font, Brushes.Black, xp, ypb)
                            '
                            j = j + 1
                        End If
                    Next i
                End If
            Catch ex As Exception
                ' A drawing error goes to MsgBoxEx; layout still resumes and the font, graphics
                ' and pen are released afterwards.
                MsgBoxEx(Me, ex.Message, MsgBoxStyle.Critical, "")
            End Try
            .ResumeLayout()
        End With
        '
        Font.Dispose()
        g.Dispose()
        SclPen.Dispose()
    End Sub

    '   グラフィック描画
    '----------------------------------------------------------------------
    Private Sub DrawPicGraph()
        ' Redraws the chart: picks the visible record range, then draws the zoom band, grid, time
        ' axis, traces, alarm zones, event and comment markers and cursor, in that order, so later
        ' items paint over earlier ones.
        Dim i As Integer
        Dim idx As Integer = 0
        Dim ch As Integer
        Dim xp As Single
        '
        Dim scllo As Integer
        Dim sclhi As Integer
        Dim rnglo As Decimal
        Dim rnghi As Decimal
        '
        Dim RecDots As Integer
        Dim tmp As Single
        '
        Dim g As Graphics
        Dim gtime As Graphics
        Dim gicon As Graphics
        Dim GrhPen As New Pen(Color.Black)
        Dim bmpCur As New Bitmap(My.Resources.ResImage.ImgCur3)
        Dim bmpAlm As New Bitmap(My.Resources.ResImage.ImgAlm)
        '
        Dim bmpMsg As New Bitmap(My.Resources.ResImage.ImgMsg)
        Dim bmpCmt As New Bitmap(My.Resources.ResImage.ImgCmt)
        ' Magenta pixels of the icon resources become transparent.
        bmpCur.MakeTransparent(Color.Magenta)
        bmpAlm.MakeTransparent(Color.Magenta)
        bmpMsg.MakeTransparent(Color.Magenta)
        bmpCmt.MakeTransparent(Color.Magenta)
        '
        Dim icon_idx As Integer

        Dim minval As Integer
        Dim maxval As Integer
        Dim xw As Integer
        Dim yh As Integer
        Dim pos As Single

        Dim evtcnt As Integer
        Dim tbuf() As String
        Dim wbuf As Integer
        Dim CmtTime As String
        '
        '   アイコンインフォの領域確保
        evtcnt = Math.Max(DgvAll.RowCount + DgvCmt.RowCount - 1, 0)
        ReDim icoInf(evtcnt)
        '
        '   グラフィック描画先のイメージオブジェクトを生成
        PicGraph.SuspendLayout()
        PicIcon.SuspendLayout()
        PicTime.SuspendLayout()
        '
        With PicGraph
            .Image = New Bitmap(.Width, .Height) 'グラフ描画先とするImageオブジェクトを作成する
            g = Graphics.FromImage(.Image)    'ImageオブジェクトのGraphicsオブジェクトを作成する
        End With
        '
        With PicIcon
            .Image = New Bitmap(.Width, .Height) 'グラフ描画先とするImageオブジェクトを作成する
            gicon = Graphics.FromImage(.Image)    'ImageオブジェクトのGraphicsオブジェクトを作成する
        End With
        '
        With PicTime
            .Image = New Bitmap(.Width, .Height)
            gtime = Graphics.FromImage(.Image)
        End With
        '
        Try
            '
            '   データ表示個数のセット
            If zoomX = 0 Then   '標準
                ' Standard view shows one record per pixel. A WinForms scroll bar lets Value reach
                ' Maximum - LargeChange + 1, so these settings cap the start at RecCnt - RecDots.
                ' For example, 1000 records on 600 px give Maximum 999, LargeChange 600 and a top
                ' Value of 400.
                RecDots = PicGraph.Width
                minval = Math.Max(0, RecCnt - RecDots)
                maxval = RecDots
                SBarX.Maximum = minval + maxval - 1
                SBarX.LargeChange = maxval
                StIdx = GetStartPos(RecDots, SBarX.Value)
                EdIdx = GetEndPos(StIdx, RecDots)
            ElseIf zoomX = 1 Then '全体表示
                ' Whole view fits every record to the width; Maximum 0 with LargeChange 1 leaves
                ' nothing to scroll.
                RecDots = RecCnt - 1
                SBarX.Maximum = 0
                SBarX.LargeChange = 1
                StIdx = 0
                EdIdx = RecDots
            ElseIf zoomX = 2 Then 'ブロック
                ' Block view keeps the span of the existing StIdx..EdIdx and scrolls it as the
                ' standard view does.
                RecDots = EdIdx - StIdx
                minval = Math.Max(0, RecCnt - RecDots)
                maxval = RecDots
                SBarX.Maximum = minval + maxval - 1
                SBarX.LargeChange = maxval
                StIdx = GetStartPos(RecDots, SBarX.Value)
                EdIdx = GetEndPos(StIdx, RecDots)
            ElseIf zoomX = 3 Then 'リサイズ
                ' Resize view shows width × zoomRate records, capped at RecCnt - 1. When the cap
                ' is reached, all records fit and the scroll bar is set up as in whole view.
                RecDots = CInt(Fix(PicGraph.Width * zoomRate))
                '
                RecDots = Math.Min(RecDots, RecCnt - 1)
                '
                If RecDots = RecCnt - 1 Then
                    SBarX.Maximum = 0
                    SBarX.LargeChange = 1
                    StIdx = 0
                    EdIdx = RecDots
                Else
                    minval = Math.Max(0, RecCnt - RecDots)
                    maxval = RecDots
                    SBarX.Maximum = minval + maxval - 1
                    SBarX.LargeChange = maxval
                    StIdx = GetStartPos(RecDots, SBarX.Value)
                    EdIdx = GetEndPos(StIdx, RecDots)
                End If
            End If
            yh = g.VisibleClipBounds.Height
            xw = g.VisibleClipBounds.Width
            '
            '   グラフの一目盛あたりのデータ数セット
            If zoomX = 0 Then
                ' tmp is pixels per record and is used for every x position below. It is 1 in
                ' standard view and 1/zoomRate in resize view; otherwise it is width over span, so
                ' 600 px for 1200 records gives 0.5.
                tmp = 1
            ElseIf zoomX = 3 Then
                tmp = 1 / zoomRate
            Else
                tmp = xw / (EdIdx - StIdx)
            End If
            '
            '   ズーム時の範囲指定領域
            If ZoomSel = 1 And MouseFlg = True Then
                ' TouchX1 and TouchX2 are record indices. The band is filled from the smaller one
                ' so its width stays positive whichever order they hold.
                If TouchX1 > TouchX2 Then
                    g.FillRectangle(Brushes.Cyan, tmp * (TouchX2 - StIdx), 0, tmp * (TouchX1 - TouchX2), yh)
                Else
                    g.FillRectangle(Brushes.Cyan, tmp * (TouchX1 - StIdx), 0, tmp * (TouchX2 - TouchX1), yh)
                End If
            End If
            '
            '   グラフの枠と目盛描画
            Dim existdraw As Boolean = False
            ' Only the first active per-channel scale draws the grid; Exit For stops after it so
            ' no second grid overlays it.
            For i = 0 To 11
                If scaledat(CurGrp, i).sts = 1 Then
                    ch = scaledat(CurGrp, i).ch - 1
                    scllo = GetScaleLo(ch)
                    sclhi = GetScaleHi(ch, scllo)
                    DrawGridY(g, ch, scllo, sclhi, yh, xw, 0, 0)
                    existdraw = True
                    Exit For
                End If
            Next i
            '
            If existdraw = False Then
                ' With no active per-channel scale, each active common scale draws a grid from its
                ' range values instead.
                For i = 0 To 11
                    If comscldat(CurGrp, i).sts = 1 Then
                        ch = comscldat(CurGrp, i).ch
                        rnglo = GetRangeLo(ch)
                        rnghi = GetRangeHi(ch, rnglo)
                        DrawGridY(g, ch, rnglo, rnghi, yh, xw, 0, 0)
                    End If
                Next i
            End If
            '
            DrawGraphTime(g, gtime, StIdx, EdIdx, RecDots)
            '
            '   軌跡描画
            For i = 0 To 11
                ' Slots with sts 0 are traced as well as those with 1, so a trace can appear
                ' without its scale column. A channel number of 0 gives ch = -1, and that slot is
                ' skipped.
                If scaledat(CurGrp, i).sts = 1 Or scaledat(CurGrp, i).sts = 0 Then
                    ch = scaledat(CurGrp, i).ch - 1
                    If ch >= 0 Then
                        ' typ 1 channels go to DrawGraphMaxMin; all others go to DrawGraphAvgInst.
                        If fLink.ch(ch).typ = 1 Then
                            DrawGraphMaxMin(g, ch, StIdx, EdIdx, RecDots, yh, xw, tmp, 0, 0, 0)
                        Else
                            DrawGraphAvgInst(g, ch, StIdx, EdIdx, RecDots, yh, xw, tmp, 0, 0, 0)
                        End If
                    End If
                End If
            Next i
            ' Alarm zones go on the icon strip, with the strip height minus 2 as the last
            ' argument.
            DrawGraphAlmZone(gicon, StIdx, EdIdx, RecDots, yh, xw, tmp, 0, gicon.VisibleClipBounds.Height - 2)
            '
            '   イベント描画
            tbuf = Split(GetXmlMsg(gCulture, "ico_inf", 0), ",")
            ' All markers share one dashed pen whose colour is switched for each kind.
            GrhPen.DashStyle = Drawing2D.DashStyle.Dash
            For i = 0 To DgvAll.RowCount - 1
                ' DgvAll rows are matched by index to fEvtRec. evttyp 0 rows are alarms and the
                ' rest are events, each shown only when its display switch is on. Column 3 holds
                ' the record index.
                If fEvtRec(i).evttyp = 0 Then
                    If dspAlm = True Then
                        '20130523 アラーム色変更
                        GrhPen.Color = COLOR_A
                        '
                        idx = CInt(DgvAll.Item(3, i).Value)
                        If StIdx <= idx And idx <= EdIdx Then
                            ' Marker x uses the same record-to-pixel rule as the traces. The icon
                            ' is centred on the line and sits 2 px above the bottom of PicIcon.
                            xp = (idx - StIdx) * tmp
                            g.DrawLine(GrhPen, xp, 0, xp, yh)
                            xp = xp - CSng(bmpAlm.Width / 2)
                            pos = PicIcon.Height - bmpAlm.Height - 2
                            gicon.DrawImage(bmpAlm, xp, pos)
                            ' icoInf stores, in drawing order, each icon's record index, drawn
                            ' rectangle and text. Here the text is grid columns 0 and 2 joined
                            ' with carriage returns.
                            With icoInf(icon_idx)
                                .idx = idx
                                .x = xp
                                .y = pos
                                .w = bmpAlm.Width
                                .h = bmpAlm.Height
                                .buf = DgvAll.Item(0, i).Value & ControlChars.Cr & DgvAll.Item(2, i).Value
                            End With
                            icon_idx = icon_idx + 1
                            '
                        End If
                    End If
                Else
                    If dspEvt = True Then
                        '20130523 イベント色変更
                        GrhPen.Color = COLOR_M
                        '
                        idx = CInt(DgvAll.Item(3, i).Value)
                        '
                        If StIdx <= idx And idx <= EdIdx Then
                            xp = (idx - StIdx) * tmp
                            g.DrawLine(GrhPen, xp, 0, xp, yh)
                            xp = xp - CSng(bmpMsg.Width / 2)
                            pos = PicIcon.Height - bmpMsg.Height - 2
                            gicon.DrawImage(bmpMsg, xp, pos)
                            ' Event text also includes column 1 between columns 0 and 2.
                            With icoInf(icon_idx)
                                .idx = idx
                                .x = xp
                                .y = pos
                                .w = bmpMsg.Width
                                .h = bmpMsg.Height
                                .buf = DgvAll.Item(0, i).Value & ControlChars.Cr & DgvAll.Item(1, i).Value & ControlChars.Cr & DgvAll.Item(2, i).Value
                            End With
                            icon_idx = icon_idx + 1
                        End If
                    End If
                End If
            Next i
            '   コメント描画
            If dspCmt = True And Not fDispCmt Is Nothing Then
                '20130523 コメント色変更
                GrhPen.Color = COLOR_C
                For i = 0 To fDispCmt.Length - 1
                    ' Only comments with flg 1 are drawn, and their record index comes from ridx
                    ' rather than a grid column.
                    If fDispCmt(i).flg = 1 Then
                        idx = fDispCmt(i).ridx
                        If StIdx <= idx And idx <= EdIdx Then
                            xp = (idx - StIdx) * tmp
                            g.DrawLine(GrhPen, xp, 0, xp, yh)
                            xp = xp - CSng(bmpCmt.Width / 2)
                            pos = PicIcon.Height - bmpCmt.Height - 2
                            gicon.DrawImage(bmpCmt, xp, pos)
                            With icoInf(icon_idx)
                                .idx = idx
                                .x = xp
                                .y = pos
                                .w = bmpCmt.Width
                                .h = bmpCmt.Height
                                '
                                CmtTime = DateFmtConv(fDispCmt(i).rectime, DateFmt, 0)
                                If fLink.reccyc = 1 Then
                                    CmtTime = DateFmtAddMsec(CmtTime, fDispCmt(i).msec)
                                End If
                                .buf = CmtTime & ControlChars.Cr & fDispCmt(i).dat
                                '
                            End With
                            icon_idx = icon_idx + 1
                        End If
                    End If
                Next i
            End If
            '
            '   カーソル描画
            GrhPen.Color = COLOR_CP
            GrhPen.DashStyle = Drawing2D.DashStyle.Solid
            ' CurPos holds the cursor's record for each group.
            xp = (CurPos(CurGrp) - StIdx) * tmp
            ' In standard view with fewer records than pixels, the data ends at EdIdx - StIdx px,
            ' so the cursor is drawn only up to there.
            If zoomX = 0 And xw > (EdIdx - StIdx) Then
                wbuf = EdIdx - StIdx
            Else
                wbuf = xw
            End If
            If 0 <= xp And xp <= wbuf Then
                g.DrawLine(GrhPen, xp, 0, xp, yh)
                '
                '20130523 カーソルアイコン色変更
                xp = xp - CSng(bmpCur.Width / 2)
                pos = 2
                ' The cursor marker is a downward triangle at the top of the icon strip, sized
                ' from bmpCur, filled aqua and outlined navy; bmpCur itself is never drawn.
                gicon.FillPolygon(Brushes.Aqua, New PointF() {New PointF(xp, pos), New PointF(xp + bmpCur.Width, pos), New PointF(xp + (bmpCur.Width / 2), pos + bmpCur.Height - 2)})
                gicon.DrawPolygon(Pens.Navy, New PointF() {New PointF(xp, pos), New PointF(xp + bmpCur.Width, pos), New PointF(xp + (bmpCur.Width / 2), pos + bmpCur.Height - 2)})
                '
            End If
            '
            ReDim Preserve icoInf(icon_idx - 1)
            PicTime.ResumeLayout()
            PicIcon.ResumeLayout()
            PicGraph.ResumeLayout()

            ' Layout resumes before Refresh so each box repaints once with its new bitmap.
            PicTime.Refresh()
            PicIcon.Refresh()
            PicGraph.Refresh()

            GrpCur.Refresh()
            '
        Catch ex As Exception
            MsgBoxEx(Me, ex.Message, MsgBoxStyle.Critical, "")
        End Try
        '
        '   リソース解放
        bmpCur.Dispose()
        bmpAlm.Dispose()
        bmpMsg.Dispose()
        bmpCmt.Dispose()
        GrhPen.Dispose()
        g.Dispose()
        gicon.Dispose()
        gtime.Dispose()
        '
    End Sub

    ''' <summary>
    ''' Draws the time axis: vertical grid lines go on g and date/time labels on gtime. Start labels
    ''' sit at the left, end labels at the end of the data, and intermediate ticks at a rounded time
    ''' step. st and ed index fDispRec.
    ''' </summary>
    Private Sub DrawGraphTime(ByVal g As Graphics, ByVal gtime As Graphics, ByVal st As Integer, ByVal ed As Integer, ByVal dcnt As Integer)
        Dim i As Integer
        Dim j As Integer
        Dim stime As Date
        Dim etime As Date
        Dim bdate As DateTime
        Dim dat As String
        Dim xp As Single
        Dim cnt1 As Long
        Dim span As Integer
        Dim GrhPen As New Pen(OPT_GRID_CL)
        Dim Font As New Font("ＭＳ ゴシック", 9)
        Dim dbuf As DateTime
        Dim yh As Integer
        Dim xw As Integer
        Dim tsize As Integer
        Dim xwz As Integer
        Dim wid As Integer
        '
        yh = g.VisibleClipBounds.Height
        xw = g.VisibleClipBounds.Width
        '
        '20130519 日時表示
        If fLink.reccyc = 1 Then
            ' wid is the width of a sample label, longer with milliseconds when reccyc is 1. It
            ' sets the spacing and clearance of every label below.
            wid = g.MeasureString("XX:XX:XX.XXX", Font).Width
        Else
            wid = g.MeasureString("XXXX/XX/XX", Font).Width
        End If
        '
        Try
            ' msec is multiplied by 100 to get milliseconds, so a value of 3 adds 300 ms.
            stime = fDispRec(st).rectime.AddMilliseconds(fDispRec(st).msec * 100)
            etime = fDispRec(ed).rectime.AddMilliseconds(fDispRec(ed).msec * 100)
            '
            If zoomX = 0 Then
                ' xwz is the pixel width the data covers. When it ends before the right edge, a
                ' grid line marks the end of the data; for example, 400 records in standard view
                ' on 600 px give xwz 400.
                xwz = (ed - st)
                If xw > xwz Then
                    g.DrawLine(GrhPen, xwz, 0, xwz, yh)
                Else
                    xwz = xw
                End If
            ElseIf zoomX = 3 Then
                xwz = (ed - st) * (1 / zoomRate)
                If xw > xwz Then
                    g.DrawLine(GrhPen, xwz, 0, xwz, yh)
                Else
                    xwz = xw
                End If
            Else
                xwz = xw
            End If
            '
            dat = Format(stime, FMT_TIME)
            If fLink.reccyc = 1 Then
                dat = DateFmtAddMsec(dat, fDispRec(st).msec)
            End If
            ' The start time goes at the left edge, with the time on the top row and the date on a
            ' second row 15 units down after scaling.
            gtime.DrawString(dat, Font, Brushes.Black, 0, 1)
            gtime.DrawString(DateFmtConv(stime, DateFmt, 1), Font, Brushes.Black, 0, AutoScaleCalHeight(15, staticASFactor))
            '
            If xwz > wid And xwz >= xw - wid Then
                dat = Format(etime, FMT_TIME)
                If fLink.reccyc = 1 Then
                    dat = DateFmtAddMsec(dat, fDispRec(ed).msec)
                End If
                tsize = g.MeasureString(dat, Font).Width
                gtime.DrawString(dat, Font, Brushes.Black, xw - tsize, 1)
                dat = DateFmtConv(etime, DateFmt, 1)
                tsize = g.MeasureString(dat, Font).Width
                gtime.DrawString(dat, Font, Brushes.Black, xw - tsize, AutoScaleCalHeight(15, staticASFactor))
            ElseIf xwz > wid And xwz < xw - wid Then
                dat = Format(etime, FMT_TIME)
                If fLink.reccyc = 1 Then
                    dat = DateFmtAddMsec(dat, fDispRec(ed).msec)
                End If
                gtime.DrawString(dat, Font, Brushes.Black, xwz, 1)
                dat = DateFmtConv(etime, DateFmt, 1)
                gtime.DrawString(dat, Font, Brushes.Black, xwz, AutoScaleCalHeight(15, staticASFactor))
            End If
            '
            span = xwz \ (wid + 100)
            If span > 0 Then
                ' Each unit in dInterval is tried in turn. The whole units between start and end,
                ' divided by span, give the tick step; a step of 0 means the unit is too coarse,
                ' and the next one is tried.
                For i = 0 To dInterval.Length - 1
                    cnt1 = DateDiff(dInterval(i), stime, etime)
                    ' For example, two hours in minutes with span 4 gives 120 \ 4 = 30 before any
                    ' adjustment.
                    cnt1 = cnt1 \ span
                    '
                    If cnt1 > 0 Then
                        '
                        j = 0
                        ' Ticks fall at whole multiples of the step after a base time taken from
                        ' stime. Minute and second steps first pass through TimeSpanChange.
                        bdate = GetBaseTime(dInterval(i), stime)
                        If dInterval(i) = DateInterval.Minute Then
                            cnt1 = TimeSpanChange(cnt1)
                        ElseIf dInterval(i) = DateInterval.Second Then
                            cnt1 = TimeSpanChange(cnt1)
                        End If
                        While True
                            j = j + 1
                            dbuf = DateAdd(dInterval(i), j * cnt1, bdate)
                            ' The position is the share of the time (with milliseconds) elapsed
                            ' between start and end, scaled to the covered width.
                            xp = (dbuf - stime).TotalMilliseconds / (etime - stime).TotalMilliseconds
                            xp = xp * xwz
                            ' Ticks at or before the start are skipped. The first tick at or past
                            ' the covered width leaves the unit loop through Exit For, so only the
                            ' first unit with a nonzero step supplies ticks.
                            If xp > 0 Then
                                If xp < xwz Then
                                    g.DrawLine(GrhPen, xp, 0, xp, yh)
                                    xp = xp - (wid / 2)
                                    ' Tick lines are always drawn, but their labels appear only if
                                    ' they keep wid + 50 px clear of both the start labels and the
                                    ' end of the covered width.
                                    If wid + 50 < xp And xp + wid < xwz - (wid + 50) Then
                                        dat = Format(dbuf, FMT_TIME)
                                        If fLink.reccyc = 1 Then
                                            ' Tick times fall on whole units, so their
                                            ' milliseconds are shown as zero.
                                            dat = DateFmtAddMsec(dat, 0)
                                        End If
                                        gtime.DrawString(dat, Font, Brushes.Black, xp, 1)
                                        gtime.DrawString(DateFmtConv(dbuf, DateFmt, 1), Font, Brushes.Black, xp, AutoScaleCalHeight(15, staticASFactor))
                                    End If
                                Else
                                    Exit For
                                End If
                            End If
                        End While
                    End If
                    '
                Next i
            End If
            '
        Catch ex As Exception
            ' An error goes to MsgBoxEx; the pen and font are released afterwards either way.
            MsgBoxEx(Me, ex.Message, MsgBoxStyle.Critical, "")
        End Try
        GrhPen.Dispose()
        Font.Dispose()
    End Sub

#End Region

End Class
