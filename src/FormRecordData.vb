' Draws the recorded-data trend graph and its scale values: per-channel min/max bars or value
' polylines, an alarm strip, horizontal grid lines, and the cursor readout grid. The range helpers
' (GetRangeLo/Hi, GetScaleLo/Hi, GetDspRngLo/Hi) turn a channel's stored range, or a manual range
' from the current group, into the vertical window chosen by zoomY and the SBarY scroll bar. The
' drawing routines then map fDispRec values into pixels with that window. Each Lo helper must run
' before its Hi partner, since Hi adds the zoomed span to the Lo it is given. Mouse handlers on
' the icon strip and the graph move CurPos or start touch scrolling, then redraw through
' DrawPicGraph and DispCursolData.
Imports System.Runtime.InteropServices

Partial Public Class FormRecord
    Inherits System.Windows.Forms.Form

#Region "定数"

#End Region
#Region "変数"


#End Region
#Region "メソッド"
    ''' <summary>
    ''' Draws channel cno for records st..ed as vertical bars from each record's dat column 0 down
    ''' to column 1, scaled into a gh by gw plot shifted by Xoff/Yoff; K2 is the horizontal pixel
    ''' step per record. When gflg is 1 it also stores in RectGuide(cno) where the channel's tagno
    ''' label goes at the right edge, level with the last bar.
    ''' </summary>
    Private Sub DrawGraphMaxMin(ByVal g As Graphics, ByVal cno As Integer, ByVal st As Integer, ByVal ed As Integer, _
                                ByVal dcnt As Integer, ByVal gh As Integer, ByVal gw As Integer, ByVal K2 As Single, _
                                ByVal gflg As Integer, Optional ByVal Xoff As Integer = 0, Optional Yoff As Integer = 0)
        Dim idx, i As Integer
        Dim ydiv As Single
        Dim DsX, PbX As Single
        Dim PpX As Single = 0
        Dim PpY As Single
        Dim DsY, PbY, DsHgt As Single
        Dim PpHgt As Single = 0
        Dim dots As Integer
        Dim Wk As Single

        ' Brush, pen and font are disposed on both the early-exit path and the normal path below.
        Dim cb As New SolidBrush(fLink.ch(cno).cl)
        Dim pn As New Pen(fLink.ch(cno).cl)

        Dim fn As New Font("ＭＳ ゴシック", 9)
        Dim Dsp_Lo As Single = GetRangeLo(cno)
        ' The Hi bound is built from the Lo bound, so GetRangeLo must run first; Lo is passed
        ' through CInt.
        Dim Dsp_Hi As Single = GetRangeHi(cno, CInt(Dsp_Lo))

        ' An empty or inverted range would make the scale below zero-width or negative, so the
        ' user is warned and nothing is drawn.
        If Dsp_Lo >= Dsp_Hi Then
            Dim msg As String = XmlModule.GetXmlMsg(PublicDefine.gCulture, "msg", 12)
            PublicModule.MsgBoxEx(Me, msg, MsgBoxStyle.Exclamation, "")
            cb.Dispose()
            pn.Dispose()
            fn.Dispose()
            Exit Sub
        End If

        Try
            ' Wk is pixels per raw unit over gh minus 20 pixels; a value v maps to y = ydiv - (v -
            ' Dsp_Lo) * Wk, so Dsp_Lo sits at ydiv and larger values go up. Example: gh 220, range
            ' 0..1000 gives Wk 0.2, and v 500 lands 100 px above ydiv.
            Wk = (gh - 20) / (Dsp_Hi - Dsp_Lo)
            ydiv = gh - GRH_MRG
            ' With zoomX 0 each record gets its own column; otherwise, when many more records than
            ' pixels are shown, dots records share one column. Example: st 0, ed 3000, gw 500
            ' gives dots 6. A ratio of 1 or 2 is treated as 1, so light decimation is skipped.
            If zoomX = 0 Then
                dots = 1
            Else
                dots = Math.Max((ed - st) \ gw, 1)
                If dots < 3 Then
                    dots = 1
                End If
            End If
            i = fLink.ch(cno).ridx
            ' Decimated path: the local K2 is widened to cover dots records, and each group
            ' collapses into one bar from its highest column-0 value to its lowest column-1 value.
            If 1 < dots Then
                K2 *= dots
                PpX = 0
                PbX = Math.Max(1, K2)
                idx = st
                Do
                    Dim m1 As Short = fDispRec(idx).dat(i, 0)
                    Dim m2 As Short = fDispRec(idx).dat(i, 1)
                    ' idx also advances inside this loop; when it passes ed, the partial last
                    ' group is still drawn and the outer Do then ends.
                    For j As Integer = 1 To dots - 1
                        idx = idx + 1
                        If ed < idx Then
                            Exit For
                        Else
                            m1 = Math.Max(m1, fDispRec(idx).dat(i, 0))
                            m2 = Math.Min(m2, fDispRec(idx).dat(i, 1))
                        End If
                    Next
                    ' DsY is the bar top from the group maximum; DsHgt becomes the pixel distance
                    ' down to the minimum, at least 1 px so flat data stays visible.
                    DsY = ydiv - (m1 - Dsp_Lo) * Wk
                    DsHgt = ydiv - (m2 - Dsp_Lo) * Wk
                    DsHgt = Math.Abs(DsY - DsHgt)
                    DsHgt = Math.Max(DsHgt, 1)
                    g.FillRectangle(cb, Xoff + PpX, Yoff + DsY, PbX, DsHgt)
                    ' From the second column on, a vertical connector joins this bar to the
                    ' previous one when they do not overlap: from the previous top down to this
                    ' bar's bottom, or from this bar's top up to the previous bottom. Without it
                    ' the trace would show gaps between columns.
                    If 0 < PpX Then
                        If DsY + DsHgt < PpY Then
                            g.DrawLine(pn, Xoff + PpX, Yoff + PpY, Xoff + PpX, Yoff + DsY + DsHgt)
                        Else
                            If DsY > PpY + PpHgt Then
                                g.DrawLine(pn, Xoff + PpX, Yoff + DsY, Xoff + PpX, Yoff + PpY + PpHgt)
                            End If
                        End If
                    End If

                    ' The previous bar's top and height feed the next connector test.
                    PpY = DsY
                    PpHgt = DsHgt
                    PpX = PpX + K2
                    idx = idx + 1
                Loop While idx <= ed
            Else
                ' Undecimated path: one bar per record at x = K2 * (idx - st), at least 1 px wide.
                PbX = Math.Max(1, K2)
                For idx = st To ed
                    PpX = K2 * (idx - st)
                    DsY = ydiv - (fDispRec(idx).dat(i, 0) - Dsp_Lo) * Wk
                    DsHgt = ydiv - (fDispRec(idx).dat(i, 1) - Dsp_Lo) * Wk
                    DsHgt = Math.Abs(DsY - DsHgt)
                    DsHgt = Math.Max(DsHgt, 1)
                    ' A bar that would cross the right edge gw is cut to the remaining width,
                    ' never below 1 px.
                    If gw < (PpX + PbX) Then
                        g.FillRectangle(cb, Xoff + PpX, Yoff + DsY, Math.Max(gw - PpX, 1), DsHgt)
                    Else
                        g.FillRectangle(cb, Xoff + PpX, Yoff + DsY, PbX, DsHgt)
                    End If

                    If 0 < PpX Then
                        If DsY + DsHgt < PpY Then
                            g.DrawLine(pn, Xoff + PpX, Yoff + PpY, Xoff + PpX, Yoff + DsY + DsHgt)
                        Else
                            If DsY > PpY + PpHgt Then
                                g.DrawLine(pn, Xoff + PpX, Yoff + DsY, Xoff + PpX, Yoff + PpY + PpHgt)
                            End If
                        End If
                    End If

                    PpY = DsY
                    PpHgt = DsHgt
                Next

            End If
            ' The label is centred on the middle of the last bar, then clamped so its centre stays
            ' between Yoff and Yoff + gh, and placed just right of the plot at Xoff + gw.
            If gflg = 1 Then
                Dim sz As SizeF = g.MeasureString(fLink.ch(cno).tagno, fn)

                PpY = Yoff + DsY + DsHgt / 2 - sz.Height / 2
                PpY = Math.Max(PpY, Yoff - sz.Height / 2)
                PpY = Math.Min(PpY, (Yoff + gh - sz.Height / 2))
                RectGuide(cno) = New RectangleF(Xoff + gw, PpY, sz.Width, sz.Height)
            End If
        Catch ex As System.Exception
            ' Drawing errors are reported in a message box instead of being thrown, and the GDI
            ' objects are still disposed afterwards.
            PublicModule.MsgBoxEx(Me, ex.Message, MsgBoxStyle.Critical, "")
        End Try
        cb.Dispose()
        pn.Dispose()
        fn.Dispose()
    End Sub

    ''' <summary>
    ''' Draws channel cno for records st..ed as a line through each record's dat column 0, with the
    ''' same scaling, range check, decimation rule and label placement as DrawGraphMaxMin.
    ''' </summary>
    Private Sub DrawGraphAvgInst(ByVal g As Graphics, ByVal cno As Integer, ByVal st As Integer, ByVal ed As Integer, _
                                 ByVal dcnt As Integer, ByVal gh As Integer, ByVal gw As Integer, ByVal K2 As Single, _
                                 ByVal gflg As Integer, Optional ByVal Xoff As Integer = 0, Optional Yoff As Integer = 0)
        Dim idx, i As Integer
        Dim ydiv As Single
        Dim DsX, DsX2, PbX As Single
        Dim DsY, DsY2, PbY As Single
        Dim dots As Integer
        Dim Wk As Single
        Dim tbuf As String
        Dim PpY As Single
        Dim pn As New Pen(fLink.ch(cno).cl)

        Dim fn As New Font("ＭＳ ゴシック", 9)
        Dim Dsp_Lo As Single = GetRangeLo(cno)
        Dim Dsp_Hi As Single = GetRangeHi(cno, CInt(Dsp_Lo))

        If Dsp_Lo >= Dsp_Hi Then
            Dim msg As String = XmlModule.GetXmlMsg(PublicDefine.gCulture, "msg", 12)
            PublicModule.MsgBoxEx(Me, msg, MsgBoxStyle.Exclamation, "")
            pn.Dispose()
            fn.Dispose()
            Exit Sub
        End If

        Try
            Wk = (gh - 20) / (Dsp_Hi - Dsp_Lo)
            ydiv = gh - GRH_MRG
            If zoomX = 0 Then
                dots = 1
            Else
                dots = Math.Max((ed - st) \ gw, 1)
                If dots < 3 Then
                    dots = 1
                End If
            End If
            i = fLink.ch(cno).ridx
            ' Decimated path: each group of dots records becomes a vertical segment from its
            ' minimum to its maximum, and a diagonal joins the previous group's maximum (PpY) to
            ' this group's minimum.
            If 1 < dots Then
                K2 *= dots
                PbX = 0
                idx = st
                Do
                    Dim m1 As Short = fDispRec(idx).dat(i, 0)
                    ' Both ends start at the first value, so a group holding a single record gives
                    ' a zero-length segment.
                    Dim m2 As Short = m1
                    For j As Integer = 1 To dots - 1
                        idx = idx + 1
                        If ed < idx Then
                            Exit For
                        Else
                            Dim m3 As Short = fDispRec(idx).dat(i, 0)
                            m1 = Math.Min(m1, m3)
                            m2 = Math.Max(m2, m3)
                        End If
                    Next
                    DsY = ydiv - (m1 - Dsp_Lo) * Wk
                    DsY2 = ydiv - (m2 - Dsp_Lo) * Wk
                    ' PbX is 0 only for the first group, which has nothing before it to join.
                    If 0 < PbX Then
                        g.DrawLine(pn, Xoff + PbX - K2, Yoff + PpY, Xoff + PbX, Yoff + DsY)
                    End If
                    g.DrawLine(pn, Xoff + PbX, Yoff + DsY, Xoff + PbX, Yoff + DsY2)
                    PpY = DsY2
                    PbX = PbX + K2
                    idx = idx + 1
                Loop While idx <= ed
            Else
                ' Undecimated path: one segment from each record to the next, so the loop stops at
                ' ed - 1 and n records give n - 1 segments; with st equal to ed nothing is drawn.
                For idx = st To ed - 1
                    DsX = K2 * (idx - st)
                    DsX2 = DsX + K2
                    DsY = ydiv - (fDispRec(idx).dat(i, 0) - Dsp_Lo) * Wk
                    DsY2 = ydiv - (fDispRec(idx + 1).dat(i, 0) - Dsp_Lo) * Wk
                    g.DrawLine(pn, Xoff + DsX, Yoff + DsY, Xoff + DsX2, Yoff + DsY2)
                Next
            End If
            ' The label is centred on DsY2, the y of the last point drawn; if no segment was drawn
            ' DsY2 is still 0, so the label centres on Yoff. It is then clamped as in
            ' DrawGraphMaxMin.
            If gflg = 1 Then
                Dim sz As SizeF = g.MeasureString(fLink.ch(cno).tagno, fn)
                PpY = Yoff + DsY2 - sz.Height / 2
                PpY = Math.Max(PpY, Yoff - sz.Height / 2)
                PpY = Math.Min(PpY, (Yoff + gh - sz.Height / 2))
                RectGuide(cno) = New RectangleF(Xoff + gw, PpY, sz.Width, sz.Height)
            End If
        Catch ex As System.Exception
            PublicModule.MsgBoxEx(Me, ex.Message, MsgBoxStyle.Critical, "")
        End Try
        pn.Dispose()
        fn.Dispose()
    End Sub

    ''' <summary>
    ''' Marks records whose CmnAlm is 1 with a 2-pixel-high strip in COLOR_AZ along the top edge of
    ''' the plot (Yoff); nothing is drawn when fLink.rectyp is 2.
    ''' </summary>
    Private Sub DrawGraphAlmZone(ByVal g As Graphics, ByVal st As Integer, ByVal ed As Integer, _
                                 ByVal dcnt As Integer, ByVal gh As Integer, ByVal gw As Integer, ByVal K2 As Single, _
                                 Optional ByVal Xoff As Integer = 0, Optional Yoff As Integer = 0)

        Dim idx As Integer
        Dim DsX, DsY As Single
        Dim cb As New SolidBrush(COLOR_AZ)

        If fLink.rectyp <> 2 Then
            Try
                ' One record wide, at least 1 px (as the bars of DrawGraphMaxMin).
                DsY = Math.Max(1, K2)
                ' x uses the K2 * (idx - st) mapping of the undecimated graph paths, so marks line
                ' up with those records.
                For idx = st To ed - 1
                    If fDispRec(idx).CmnAlm = 1 Then
                        DsX = K2 * (idx - st)
                        g.FillRectangle(cb, Xoff + DsX, Yoff, DsY, 2)
                    End If
                Next
            Catch ex As System.Exception
                PublicModule.MsgBoxEx(Me, ex.Message, MsgBoxStyle.Critical, "")
            End Try
        End If
        cb.Dispose()
    End Sub

    ''' <summary>
    ''' Returns the first record index to show: 0 when the horizontal scroll bar has no range
    ''' (Maximum 0), otherwise the given bar value; dcnt is not used.
    ''' </summary>
    Private Function GetStartPos(ByVal dcnt As Integer, ByVal barVal As Integer) As Integer
        If SBarX.Maximum = 0 Then
            Return 0
        End If
        Return barVal
    End Function
    ''' <summary>
    ''' Returns the last record index to show, pos + dcnt clamped to RecCnt - 1, or RecCnt - 1 when
    ''' there is no horizontal scroll range. Example: pos 900, dcnt 200, RecCnt 1000 gives 999.
    ''' </summary>
    Private Function GetEndPos(ByVal pos As Integer, ByVal dcnt As Integer) As Integer
        If SBarX.Maximum = 0 Then
            Return RecCnt - 1
        End If

        GetEndPos = pos + dcnt
        If GetEndPos > RecCnt - 1 Then
            GetEndPos = RecCnt - 1
        End If
    End Function

    ''' <summary>
    ''' Returns the raw low bound of the visible vertical window for channel cno. With no vertical
    ''' scroll (SBarY.Maximum 0) it is rngL. Otherwise the hidden part of the span, (rngH - rngL) *
    ''' (1 - zoomY), is spread over the scroll range, so Value 0 shows the top of the range. A
    ''' manual range (man 1) on the matching entry of the current group replaces rngL/rngH with
    ''' mLo/mHi.
    ''' </summary>
    Private Function GetRangeLo(ByVal cno As Integer) As Integer
        Dim idx As Integer
        With fLink
            With .ch(cno)

                If SBarY.Maximum = 0 Then
                    GetRangeLo = .rngL
                Else
                    ' Example: rngL 0, rngH 1000, zoomY 0.5, Maximum 10, Value 4 gives 0 + 1000 *
                    ' 0.5 / 10 * 6 = 300.
                    GetRangeLo = CInt(.rngL + CSng(CDec(.rngH) - CDec(.rngL)) * (1 - zoomY) / SBarY.Maximum * (SBarY.Maximum - SBarY.Value))
                End If
            End With
            ' Group entries hold 1-based channel numbers, hence .cno - 1 against the 0-based cno;
            ' the first match decides and the loop stops.
            For idx = 0 To .grp(CurGrp).ch.Length - 1
                With .grp(CurGrp).ch(idx)
                    If ((.cno - 1) = cno) Then
                        If (.man <> 1) Then
                            Exit For
                        Else
                            ' Both burnout branches give the same manual offset; the one for
                            ' burnout 129 or more takes the span through Decimal first.
                            If fLink.ch(cno).burnout < 129 Then
                                If SBarY.Maximum = 0 Then
                                    Return .mLo
                                Else
                                    GetRangeLo = CInt(.mLo + (.mHi - .mLo) * (1 - zoomY) / SBarY.Maximum * (SBarY.Maximum - SBarY.Value))
                                End If
                            Else
                                If SBarY.Maximum = 0 Then
                                    Return .mLo
                                Else
                                    GetRangeLo = CInt(.mLo + CSng(CDec(.mHi) - CDec(.mLo)) * (1 - zoomY) / SBarY.Maximum * (SBarY.Maximum - SBarY.Value))
                                End If
                            End If
                        End If
                        Exit For
                    End If
                End With
            Next
        End With
    End Function
    ''' <summary>
    ''' Returns Lo plus the zoomed span, (rngH - rngL) * zoomY, or (mHi - mLo) * zoomY when the
    ''' current group sets a manual range for cno. Scrolling only moves Lo, so the window height
    ''' stays fixed. Example: Lo 300, span 1000, zoomY 0.5 gives 800.
    ''' </summary>
    Private Function GetRangeHi(ByVal cno As Integer, ByVal Lo As Integer) As Integer
        Dim idx As Integer
        With fLink
            With .ch(cno)
                GetRangeHi = CInt(Lo + (.rngH - .rngL) * zoomY)
            End With
            For idx = 0 To .grp(CurGrp).ch.Length - 1
                With .grp(CurGrp).ch(idx)
                    If ((.cno - 1) = cno) Then
                        If (.man <> 1) Then
                            Exit For
                        Else
                            If fLink.ch(cno).burnout < 129 Then
                                GetRangeHi = CInt(Lo + (.mHi - .mLo) * zoomY)
                            Else
                                GetRangeHi = CInt(Lo + (.mHi - .mLo) * zoomY)
                            End If
                        End If
                        Exit For
                    End If
                End With
            Next
        End With
    End Function

    ''' <summary>
    ''' Works like GetRangeLo but feeds the scale labels: when the channel's burnout is 129 or more,
    ''' the range ends first go through PublicModule.ChDatCnvDigiInt with the channel's dpt, and the
    ''' scroll offset is applied to the converted values.
    ''' </summary>
    Private Function GetScaleLo(ByVal cno As Integer) As Integer
        Dim idx, v1, v2 As Integer
        With fLink
            With .ch(cno)
                If SBarY.Maximum = 0 Then
                    If .burnout < 129 Then
                        GetScaleLo = .rngL
                    Else
                        GetScaleLo = PublicModule.ChDatCnvDigiInt(.rngL, .dpt, fLink.ch(cno))
                    End If
                Else
                    If .burnout < 129 Then
                        GetScaleLo = CInt(.rngL + (.rngH - .rngL) * (1 - zoomY) / SBarY.Maximum * (SBarY.Maximum - SBarY.Value))
                    Else
                        v1 = PublicModule.ChDatCnvDigiInt(.rngL, .dpt, fLink.ch(cno))
                        v2 = PublicModule.ChDatCnvDigiInt(.rngH, .dpt, fLink.ch(cno))
                        GetScaleLo = CInt(v1 + (v2 - v1) * (1 - zoomY) / SBarY.Maximum * (SBarY.Maximum - SBarY.Value))
                    End If
                End If
            End With
            For idx = 0 To .grp(CurGrp).ch.Length - 1
                With .grp(CurGrp).ch(idx)
                    If ((.cno - 1) = cno) Then
                        If (.man <> 1) Then
                            Exit For
                        Else
                            If SBarY.Maximum = 0 Then
                                If fLink.ch(cno).burnout < 129 Then
                                    Return .mLo
                                Else
                                    Return PublicModule.ChDatCnvDigiInt(.mLo, fLink.ch(cno).dpt, fLink.ch(cno))
                                End If
                            Else
                                If fLink.ch(cno).burnout < 129 Then
                                    GetScaleLo = CInt(.mLo + (.mHi - .mLo) * (1 - zoomY) / SBarY.Maximum * (SBarY.Maximum - SBarY.Value))
                                Else
                                    v1 = PublicModule.ChDatCnvDigiInt(.mLo, fLink.ch(cno).dpt, fLink.ch(cno))
                                    v2 = PublicModule.ChDatCnvDigiInt(.mHi, fLink.ch(cno).dpt, fLink.ch(cno))
                                    GetScaleLo = CInt(v1 + (v2 - v1) * (1 - zoomY) / SBarY.Maximum * (SBarY.Maximum - SBarY.Value))
                                End If
                            End If
                        End If
                        Exit For
                    End If
                End With
            Next

        End With
    End Function
    ''' <summary>
    ''' Scale-label partner of GetRangeHi: Lo plus the zoomed span, the span taken from converted
    ''' ends when burnout is 129 or more, and from mLo/mHi when the current group sets a manual
    ''' range.
    ''' </summary>
    Private Function GetScaleHi(ByVal cno As Integer, ByVal Lo As Integer) As Integer
        Dim idx, v1, v2 As Integer
        With fLink
            With .ch(cno)
                If .burnout < 129 Then
                    GetScaleHi = CInt(Lo + (.rngH - .rngL) * zoomY)
                Else
                    v1 = PublicModule.ChDatCnvDigiInt(.rngL, fLink.ch(cno).dpt, fLink.ch(cno))
                    v2 = PublicModule.ChDatCnvDigiInt(.rngH, .dpt, fLink.ch(cno))
                    GetScaleHi = CInt(Lo + (v2 - v1) * zoomY)
                End If
            End With
            For idx = 0 To .grp(CurGrp).ch.Length - 1
                With .grp(CurGrp).ch(idx)
                    If ((.cno - 1) = cno) Then
                        If (.man <> 1) Then
                            Exit For
                        Else
                            If fLink.ch(cno).burnout < 129 Then
                                GetScaleHi = CInt(Lo + (.mHi - .mLo) * zoomY)
                            Else
                                v1 = PublicModule.ChDatCnvDigiInt(.mLo, fLink.ch(cno).dpt, fLink.ch(cno))
                                v2 = PublicModule.ChDatCnvDigiInt(.mHi, fLink.ch(cno).dpt, fLink.ch(cno))
                                GetScaleHi = CInt(Lo + (v2 - v1) * zoomY)
                            End If
                        End If
                        Exit For
                    End If
                End With
            Next
        End With
    End Function
    ''' <summary>
    ''' Decimal display form of GetScaleLo: the low bound is chosen the same way, including the
    ''' manual override, and then divided by 10 to the power dpt.
    ''' </summary>
    Private Function GetDspRngLo(ByVal cno As Integer) As Decimal
        Dim idx, v1, v2 As Integer
        With fLink
            With .ch(cno)

                If SBarY.Maximum = 0 Then
                    If .burnout < 129 Then
                        GetDspRngLo = CDec(.rngL)
                    Else
                        GetDspRngLo = PublicModule.ChDatCnvDigiInt(.rngL, .dpt, fLink.ch(cno))
                    End If
                Else
                    If .burnout < 129 Then
                        GetDspRngLo = CDec(.rngL + (.rngH - .rngL) * (1 - zoomY) / SBarY.Maximum * (SBarY.Maximum - SBarY.Value))
                    Else
                        v1 = PublicModule.ChDatCnvDigiInt(.rngL, .dpt, fLink.ch(cno))
                        v2 = PublicModule.ChDatCnvDigiInt(.rngH, .dpt, fLink.ch(cno))
                        GetDspRngLo = CDec(v1 + (v2 - v1) * (1 - zoomY) / SBarY.Maximum * (SBarY.Maximum - SBarY.Value))
                    End If
                End If
            End With
            For idx = 0 To .grp(CurGrp).ch.Length - 1
                With .grp(CurGrp).ch(idx)
                    If ((.cno - 1) = cno) Then
                        If (.man <> 1) Then
                            Exit For
                        Else
                            If SBarY.Maximum = 0 Then
                                If fLink.ch(cno).burnout < 129 Then
                                    GetDspRngLo = CDec(.mLo)
                                Else
                                    GetDspRngLo = PublicModule.ChDatCnvDigiInt(.mLo, fLink.ch(cno).dpt, fLink.ch(cno))
                                End If
                            Else
                                If fLink.ch(cno).burnout < 129 Then
                                    GetDspRngLo = CDec(.mLo + (.mHi - .mLo) * (1 - zoomY) / SBarY.Maximum * (SBarY.Maximum - SBarY.Value))
                                Else
                                    v1 = PublicModule.ChDatCnvDigiInt(.mLo, fLink.ch(cno).dpt, fLink.ch(cno))
                                    v2 = PublicModule.ChDatCnvDigiInt(.mHi, fLink.ch(cno).dpt, fLink.ch(cno))
                                    GetDspRngLo = CDec(v1 + (v2 - v1) * (1 - zoomY) / SBarY.Maximum * (SBarY.Maximum - SBarY.Value))
                                End If
                            End If
                        End If
                        Exit For
                    End If
                End With
            Next
            ' The dpt scaling happens once, after any override, so every branch above works in raw
            ' integer units; with dpt 1 a raw 250 becomes 25.
            GetDspRngLo = CDec(GetDspRngLo / Math.Pow(10, (fLink.ch(cno).dpt)))
        End With
    End Function

    ''' <summary>
    ''' Adds the zoomed span (channel or manual range, converted when burnout is 129 or more) to Lo
    ''' through Single arithmetic, then divides the sum by 10 to the power dpt.
    ''' </summary>
    Private Function GetDspRngHi(ByVal cno As Integer, ByVal Lo As Decimal) As Decimal
        Dim idx, v1, v2 As Integer
        With fLink
            With .ch(cno)
                If .burnout < 129 Then
                    GetDspRngHi = CDec(CType(Lo, Single) + (.rngH - .rngL) * zoomY)
                Else
                    v1 = PublicModule.ChDatCnvDigiInt(.rngL, fLink.ch(cno).dpt, fLink.ch(cno))
                    v2 = PublicModule.ChDatCnvDigiInt(.rngH, .dpt, fLink.ch(cno))
                    GetDspRngHi = CDec(CType(Lo, Single) + (v2 - v1) * zoomY)
                End If
            End With
            For idx = 0 To .grp(CurGrp).ch.Length - 1
                With .grp(CurGrp).ch(idx)
                    If ((.cno - 1) = cno) Then
                        If (.man <> 1) Then
                            Exit For
                        End If
                        If fLink.ch(cno).burnout < 129 Then
                            GetDspRngHi = CDec(CType(Lo, Single) + (.mHi - .mLo) * zoomY)
                        Else
                            v1 = PublicModule.ChDatCnvDigiInt(.mLo, fLink.ch(cno).dpt, fLink.ch(cno))
                            v2 = PublicModule.ChDatCnvDigiInt(.mHi, fLink.ch(cno).dpt, fLink.ch(cno))
                            GetDspRngHi = CDec(CType(Lo, Single) + (v2 - v1) * zoomY)
                        End If
                        Exit For
                    End If
                End With
            Next
            GetDspRngHi = CDec(GetDspRngHi / Math.Pow(10, (fLink.ch(cno).dpt)))
        End With
    End Function

    ''' <summary>
    ''' Draws horizontal grid lines for a scale running from iLo to iHi, plus fixed lines at GRH_MRG
    ''' and at the bottom baseline.
    ''' </summary>
    Private Sub DrawGridY(ByVal g As Graphics, ByVal cno As Integer, ByVal iLo As Integer, ByVal iHi As Integer, _
                          ByVal gh As Integer, ByVal gw As Integer, Optional Xoff As Integer = 0, Optional Yoff As Integer = 0)
        Dim cb As New Pen(OPT_GRID_CL)	'' ｸﾞﾘｯﾄﾞ色
        Dim line_span, awc, awcm As Single
        Dim ic, ro As Integer

        Try
            ' awc and awcm match Wk and ydiv in the graph routines, so grid lines sit at the same
            ' heights as plotted values.
            awc = (gh - 20) / (iHi - iLo)
            awcm = gh - GRH_MRG

            ' ro is the spacing between grid values, taken from GraphModule.GetGridYSpan for this
            ' range and channel.
            ro = GraphModule.GetGridYSpan(iLo, iHi, fLink.ch(cno))

            ' The bits of scaling above the low two select the mode; in the automatic mode, lines
            ' fall on multiples of ro.
            If (fLink.ch(cno).scaling >> 2) = 0 Then
                'ｽｹｰﾙ区間=0 自動
                ic = iLo \ ro
                ' Integer division truncates toward zero, so for negative iLo the product is
                ' already the first multiple at or above iLo, while for other iLo the next
                ' multiple up is taken. Example: iLo -250, ro 100 gives -200; iLo 250 gives 300.
                If iLo < 0 Then
                    ic = ic * ro
                Else
                    ic = (ic + 1) * ro
                End If
                While ic < iHi
                    line_span = awcm - (ic - iLo) * awc
                    g.DrawLine(cb, Xoff, Yoff + line_span, Xoff + gw, Yoff + line_span)
                    ic += ro
                End While
            Else
                'ｽｹｰﾙ区間≠0
                ic = ro + iLo
                ' In the fixed mode the lines are offset from iLo rather than aligned to
                ' multiples: iLo + ro, iLo + 2ro, and so on below iHi.
                While ic < iHi
                    line_span = awcm - (ic - iLo) * awc
                    g.DrawLine(cb, Xoff, Yoff + line_span, Xoff + gw, Yoff + line_span)
                    ic += ro
                End While
            End If
            ' The top line at GRH_MRG and the baseline are drawn whatever the spacing.
            g.DrawLine(cb, Xoff, Yoff + GRH_MRG, Xoff + gw, Yoff + GRH_MRG)
            g.DrawLine(cb, Xoff, Yoff + awcm, Xoff + gw, Yoff + awcm)
        Catch ex As System.Exception
            PublicModule.MsgBoxEx(Me, ex.Message, MsgBoxStyle.Critical, "")
        End Try
        cb.Dispose()
    End Sub

    'カーソル記録データ表示
    Private Sub DispCursolData()
        ' Fills the cursor readout: GrpCur shows the time of record CurPos(CurGrp), with
        ' milliseconds added when reccyc is 1. DgvCur shows twelve tag slots, 3 rows by 4, in
        ' columns didx * 3 + 2.
        Dim ridx, didx, cno As Integer
        Dim tbuf As String
        Dim tdx As Integer = 0

        Try
            tbuf = PublicModule.DateFmtConv(fDispRec(CurPos(CurGrp)).rectime, DateFmt, 0)
            If fLink.reccyc = 1 Then
                tbuf = PublicModule.DateFmtAddMsec(tbuf, fDispRec(CurPos(CurGrp)).msec)
            End If
            GrpCur.Text = tbuf

            For ridx = 0 To 2
                For didx = 0 To 3
                    tbuf = ""
                    ' tagdat holds 1-based channel numbers, and 0 leaves the cell blank; tdx walks
                    ' the slots row by row.
                    cno = tagdat(CurGrp, tdx).ch
                    If cno Then
                        With fLink.ch(cno - 1)
                            ' Channels with typ 1 show column 0 and column 1 separated by a slash;
                            ' the others show column 0 only.
                            If .typ = 1 Then
                                'ステータス
                                tbuf = " " & _
                                    Trim$(PublicModule.ChDatCnvDigi(fDispRec(CurPos(CurGrp)).dat(.ridx, 0), .dpt, fLink.ch(cno - 1))) & _
                                    " / " & _
                                    Trim$(PublicModule.ChDatCnvDigi(fDispRec(CurPos(CurGrp)).dat(.ridx, 1), .dpt, fLink.ch(cno - 1)))
                            Else
                                tbuf = PublicModule.ChDatCnvDigi(fDispRec(CurPos(CurGrp)).dat(.ridx, 0), .dpt, fLink.ch(cno - 1))
                            End If
                            ' The unit is added in brackets after the value.
                            tbuf = tbuf & " [" & .unit & "]"
                        End With
                    Else
                        tbuf = ""
                    End If

                    DgvCur.Item((didx * 3) + 2, ridx).Value = tbuf
                    tdx += 1
                Next
            Next
        Catch ex As System.Exception
            PublicModule.MsgBoxEx(Me, ex.Message, MsgBoxStyle.Critical, "")
        End Try
    End Sub

    ''' <summary>
    ''' オプション設定反映処理
    ''' </summary>
    ''' <remarks>画像の再描画やデータグリッドの再表示をおこなう</remarks>
    Public Sub OptionSettingUpdate()
        If flg <> 1 Then
            Exit Sub    'Form_load処理中を考慮
        End If
        ' The common-scale setting is read before ReadXmlSetting reloads the options, so the
        ' group, scale and readout layouts are rebuilt only when that setting changes.
        Dim fCmnScale As Boolean = Me.CommonScale
        ReadXmlSetting()
        'プロパティ変更
        PicGraph.BackColor = Me.OPT_BG_CL
        If fCmnScale <> CommonScale Then
            SetGrpData()
            SetCmmData()
            SetScaleObject()
            DrawPicScale()
            dgvCurRowAdd()
        End If
        ' The graph, cursor readout, page, events and comments are always redrawn; DispSingData
        ' runs only when SecMode is set.
        DrawPicGraph()
        DispCursolData()
        ComboPage_SelectedIndexChanged(Nothing, Nothing)     'イベント、コメント等再表示のため
        DispEventData()
        DispCommentData()

        If SecMode Then
            DispSingData()
        End If
    End Sub

#End Region
#Region "イベント"
    ''' <summary>
    ''' Hit-tests each icon rectangle in icoInf, edges included; the first hit moves the current
    ''' group's cursor to that icon's record index and refreshes the readout and graph.
    ''' </summary>
    Private Sub PicIcon_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PicIcon.MouseClick
        Dim ridx As Integer

        For ridx = 0 To icoInf.Length - 1
            If (icoInf(ridx).x <= e.X And e.X <= (icoInf(ridx).x + icoInf(ridx).w) And _
                icoInf(ridx).y <= e.Y And e.Y <= (icoInf(ridx).y + icoInf(ridx).h)) Then
                CurPos(CurGrp) = icoInf(ridx).idx
                DispCursolData()
                DrawPicGraph()
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Shows the tooltip text of the icon under the mouse, calling SetToolTip only when the text
    ''' changes; outside every icon the tooltip is cleared.
    ''' </summary>
    Private Sub PicIcon_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PicIcon.MouseMove
        Dim ridx As Integer

        For ridx = 0 To icoInf.Length - 1
            If (icoInf(ridx).x <= e.X And e.X <= (icoInf(ridx).x + icoInf(ridx).w) And _
                icoInf(ridx).y <= e.Y And e.Y <= (icoInf(ridx).y + icoInf(ridx).h)) Then
                If ToolTip1.GetToolTip(PicIcon) <> icoInf(ridx).buf Then
                    ToolTip1.SetToolTip(PicIcon, icoInf(ridx).buf)
                End If
                Exit Sub
            End If
        Next
        ToolTip1.SetToolTip(PicIcon, "")
    End Sub

    ''' <summary>
    ''' In touch mode a press only records the start point and switches to the move cursor for drag
    ''' scrolling. Otherwise the press becomes a record index tp, stored as both TouchX1 and
    ''' TouchX2, and is passed on to PicGraph_MouseMove as if the mouse had moved.
    ''' </summary>
    Private Sub PicGraph_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PicGraph.MouseDown
        Dim tp As Integer

        If flgTouch = True Then

            'ズーム中のマウス操作
            '  コントロールを押している間、マウス移動量にしたがってスクロールする 2005.07.02追加
            MouseFlg = True
            startX = e.X
            startY = e.Y
            Try
                PicGraph.Cursor = New Cursor(curMove)
            Catch ex As System.Exception
                PublicModule.MsgBoxEx(Me, ex.Message, MsgBoxStyle.Critical, "")
            End Try
            Exit Sub
        End If

        MouseFlg = True

        Try
            ' Pixel-to-record mapping per zoomX: 0 is one record per pixel, 3 divides by the
            ' per-record width 1 / zoomRate, and other modes scale by the shown record count over
            ' the picture width. Example: StIdx 100, EdIdx 1100, width 500, e.X 250 gives 600.
            If zoomX = 0 Then
                tp = StIdx + e.X
            ElseIf zoomX = 3 Then
                'ぎっちり表示
                tp = CInt(StIdx + (e.X / (1 / Me.zoomRate)))
            Else
                tp = CInt(StIdx + e.X * ((EdIdx - StIdx) / PicGraph.Width))
            End If
            ' The index is clamped into 0..RecCnt - 1 before it is stored.
            If tp < 0 Then
                tp = 0
            ElseIf tp > RecCnt - 1 Then
                tp = RecCnt - 1
            End If
        Catch ex As System.Exception
            PublicModule.MsgBoxEx(Me, ex.Message, MsgBoxStyle.Critical, "")
        End Try
        TouchX1 = tp
        TouchX2 = tp
        PicGraph_MouseMove(sender, e)
    End Sub

#End Region
End Class
