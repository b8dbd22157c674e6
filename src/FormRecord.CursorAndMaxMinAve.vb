' Lets the user drag on the record graph and print max/min/average results. In touch mode a
' left-button drag scrolls the view through the scroll bars; otherwise it moves the current
' group's cursor, and on release a zoom selection becomes the shown range. It also edits scales on
' a working copy of the link settings and fills the max/min/average dialog. CalcMaxMinAve reads
' the MMAchkCH and MMAchkDisp flags, scans fDispRec between MMAStTim and MMAEdTim and fills the
' MMA result arrays. Printing uses CurrentPage and PrintPageMax, shared across PrintPage calls, to
' page through one to three pages.
Imports Ex.SecViewer.PublicModule
Imports Ex.SecViewer.DispFmtDef
Imports Ex.SecViewer.FileFmtDef

Partial Public Class FormRecord
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Acts only while MouseFlg is set and the left button is held. In touch mode the pixel drag is
    ''' turned into scroll-bar steps; otherwise the mouse X is mapped to a record index for the
    ''' cursor.
    ''' </summary>
    Private Sub PicGraph_MouseMove(ByVal sender As Object,
                                   ByVal e As System.Windows.Forms.MouseEventArgs) Handles PicGraph.MouseMove

        Try
            If MouseFlg Then
                If e.Button = MouseButtons.Left Then
                    If flgTouch Then
                        '画面移動（Touchの場合）
                        Dim movex, movey As Integer
                        ' The offsets are measured from startX/startY, which are reset only when a
                        ' step is applied. Small drags therefore add up until they reach a whole
                        ' scroll unit.
                        movex = e.X - startX
                        movey = e.Y - startY
                        If SBarX.Maximum > 0 Then
                            Dim rate As Single
                            ' rate is pixels per scroll unit. Example: width 800 and LargeChange
                            ' 200 give rate 4, so a 10 px drag gives Fix(2.5) = 2 units. A
                            ' rightward drag lowers Value, so the content follows the pointer.
                            rate = PicGraph.Width / SBarX.LargeChange
                            movex = CInt(Fix(movex / rate))
                            Dim val As Integer
                            If movex <> 0 Then
                                val = CInt(Math.Max(SBarX.Value - movex, SBarX.Minimum))
                                ' Maximum - LargeChange + 1 is the highest Value a WinForms scroll
                                ' bar reaches through its thumb, so the view never scrolls past
                                ' the last page.
                                val = Math.Min(SBarX.Maximum - SBarX.LargeChange + 1, val)
                                SBarX.Value = val

                                startX = e.X
                            End If
                        End If
                        If SBarY.Maximum > 0 Then
                            Dim rate As Single
                            ' Vertical scrolling divides the height by Maximum - LargeChange
                            ' rather than by LargeChange, so its pixels-per-unit rate differs from
                            ' the horizontal one.
                            rate = PicGraph.Height / (SBarY.Maximum - SBarY.LargeChange)
                            movey = CInt(Fix(movey / rate))
                            Dim val As Integer
                            If movey <> 0 Then
                                val = CInt(Math.Max(SBarY.Value - movey, SBarY.Minimum))
                                val = Math.Min(SBarY.Maximum - SBarY.LargeChange + 1, val)
                                SBarY.Value = val

                                startY = e.Y
                            End If
                        End If
                    Else
                        'カーソル選択の場合の移動
                        If zoomX = 0 Then
                            ' zoomX 0 maps one pixel to one record. zoomX 3 maps e.X * zoomRate
                            ' records. Any other zoom stretches StIdx..EdIdx across the width:
                            ' StIdx 100, EdIdx 500, width 800 and X 400 give 100 + 400 * 0.5 =
                            ' 300.
                            CurPos(CurGrp) = StIdx + e.X
                        ElseIf zoomX = 3 Then
                            CurPos(CurGrp) = StIdx + e.X / (1 / zoomRate)
                        Else
                            CurPos(CurGrp) = StIdx + e.X * ((EdIdx - StIdx) / PicGraph.Width)         'データ数に対応する座標位置を取得
                        End If
                        ' Clamping to 0..RecCnt-1 keeps the fDispRec lookup for the tooltip within
                        ' the array.
                        If CurPos(CurGrp) < 0 Then
                            CurPos(CurGrp) = 0
                        ElseIf CurPos(CurGrp) > RecCnt - 1 Then
                            CurPos(CurGrp) = RecCnt - 1
                        End If

                        ' TouchX2 is the drag end point; MouseUp pairs it with TouchX1 to form the
                        ' zoom range.
                        TouchX2 = CurPos(CurGrp)              'X座標のセット
                        'ピクチャボックスの描画
                        Call DispCursolData()                 'デジタル部のデータを更新
                        Call DrawPicGraph()

                        '時刻表示
                        Dim str As String
                        ' The tooltip shows the time of the record under the cursor, with
                        ' milliseconds added when reccyc is 1.
                        str = DateFmtConv(fDispRec(CurPos(CurGrp)).rectime, DateFmt, 0)   'デジタル時刻(表示エリア)
                        If fLink.reccyc = 1 Then
                            str = DateFmtAddMsec(str, fDispRec(CurPos(CurGrp)).msec)
                        End If
                        ToolTip1.SetToolTip(PicGraph, str)
                    End If
                End If
            End If
        Catch ex As Exception
            ' An exception only shows a message; the next MouseMove tries again.
            MsgBoxEx(Me, ex.Message, MsgBoxStyle.Critical, "")
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Ends the drag by clearing MouseFlg and the tooltip. Touch mode only restores the cursor. In
    ''' cursor mode, an active zoom selection spanning at least one record becomes the displayed
    ''' range.
    ''' </summary>
    Private Sub PicGraph_MouseUp(ByVal sender As Object,
                                 ByVal e As System.Windows.Forms.MouseEventArgs) Handles PicGraph.MouseUp

        MouseFlg = False
        ToolTip1.SetToolTip(PicGraph, "")

        If flgTouch Then
            '画面移動（Touchの場合）
            Try
                PicGraph.Cursor = New System.Windows.Forms.Cursor(curArrow)
            Catch ex As Exception
                MsgBoxEx(Me, ex.Message, MsgBoxStyle.Critical, "")
            End Try
        Else
            '拡大選択中であれば
            If ZoomSel = 1 Then
                If Math.Abs(TouchX2 - TouchX1) >= 1 Then
                    '拡大対象を選択した状態にする
                    StIdx = TouchX1
                    EdIdx = TouchX2
                    ' Swapping lets the drag run either way: TouchX1 400 and TouchX2 150 give
                    ' StIdx 150 and EdIdx 400.
                    If StIdx > EdIdx Then
                        Dim tmp As Integer
                        tmp = StIdx
                        StIdx = EdIdx
                        EdIdx = tmp
                    End If
                    If StIdx < 0 Then StIdx = 0
                    If EdIdx > RecCnt - 1 Then EdIdx = RecCnt - 1
                    ZoomSel = 0
                    ' zoomX 2 makes MouseMove use the range-stretch mapping. Clearing ZoomSel and
                    ' the toolbar check makes the next drag move the cursor instead of selecting.
                    zoomX = 2
                    FormMain.TsbZoomSel.Checked = False
                    ' The start index is saved before DrawPicGraph and applied to SBarX after the
                    ' redraw.
                    Dim idx As Integer = 0
                    idx = StIdx
                    Call DrawPicGraph()
                    SBarX.Value = idx
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Touch mode shows the curArrow cursor; cursor mode shows the default pointer.
    ''' </summary>
    Public Sub ChangePicCursol()
        If flgTouch Then
            PicGraph.Cursor = New System.Windows.Forms.Cursor(curArrow)
        Else
            PicGraph.Cursor = System.Windows.Forms.Cursors.Default
        End If
    End Sub

    Private Sub PicScale_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PicScale.DoubleClick
        Call SetRecordScale()
    End Sub
    '***********************************************************************
    'ScaleDlg処理
    '***********************************************************************
    Public Sub SetRecordScale()

        Dim Dlg As New DlgScale                       'ダイアログ

        Dim i, ch As Integer

        'wkLink変数の初期値
        With wkLink                                'LinkでコピーするのではなくCopyでコピー
            ' Each element is assigned on its own, so the dialog edits wkLink and fLink stays as
            ' it was unless OK is pressed.
            For ch = 0 To .ch.Length - 1
                .ch(ch) = fLink.ch(ch)
            Next
            For i = 0 To .grp.Length - 1
                For ch = 0 To .grp(i).ch.Length - 1
                    .grp(i).ch(ch) = fLink.grp(i).ch(ch)
                Next
            Next
        End With

        Dlg.gidx = CurGrp
        ' rectyp 2 records have a single group in fSubTrd; other records take the name of group
        ' CurGrp from fMainTrd.
        If fLink.rectyp = 2 Then
            Dlg.GrpScl.Text = SetByteToStr(fSubTrd.grp.grpname)
        Else
            Dlg.GrpScl.Text = SetByteToStr(fMainTrd.grp(CurGrp).grpname)
        End If
        ' On OK only the current group's channel settings are copied back. Data, scale objects,
        ' the scale strip and the graph are then rebuilt in that order.
        If Dlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            For ch = 0 To wkLink.grp(CurGrp).ch.Length - 1
                fLink.grp(CurGrp).ch(ch) = wkLink.grp(CurGrp).ch(ch)
            Next
            Call SetCmmData()
            Call SetScaleObject()
            Call DrawPicScale()
            Call DrawPicGraph()
        End If
    End Sub
    '***********************************************************************
    'SetMaxMinAveDlg処理
    '***********************************************************************
    Public Sub SetMaxMinAve()

        Dim Dlg As New DlgMaxMinAve                       'ダイアログ

        If fLink.rectyp = 2 Then
            Dlg.LblGroup.Text = SetByteToStr(fSubTrd.grp.grpname)
        Else
            Dlg.LblGroup.Text = SetByteToStr(fMainTrd.grp(CurGrp).grpname)
        End If

        Dim i, type As Integer
        ' Each group has 12 channel slots. chno is 1-based, so chno 5 gives ch 4 and the label
        ' "CH05(tag)". An unassigned slot (ch -1) or record type 0 leaves the box disabled and
        ' blank.
        For i = 0 To 11

            Dim ch As Integer = 0                                            '表示CH
            type = 0
            If fLink.rectyp = 2 Then
                ' With rectyp 2 and CurGrp beyond the last group, the slot falls back to channel
                ' 0. The type comes from fSubTrd.ch by slot number, not by channel.
                If (CurGrp > GrpCnt - 1) Then
                    ch = 0
                Else
                    ch = fSubTrd.grp.chno(i) - 1           'グループ未設定はマイナスになる
                End If
                type = fSubTrd.ch(i).rectyp
            Else
                ch = fMainTrd.grp(CurGrp).chno(i) - 1           'グループ未設定はマイナスになる
                If ch <> -1 Then
                    type = fMainTrd.ch(ch).rectyp
                End If
            End If

            If (ch = -1) Or (type = 0) Then
                Dlg.CheckCh(i).Enabled = False
                Dlg.CheckCh(i).Text = ""
            ElseIf type <> 0 Then
                Dlg.CheckCh(i).Enabled = True
                Dlg.CheckCh(i).Checked = True
                Dlg.CheckCh(i).Text = String.Format("CH{0:D2}", ch + 1) & "(" & fLink.ch(ch).tagno & ")"
            End If
        Next

        ' The dialog gets the print flag from the link settings before it is shown modally.
        Dlg.pagePrint = fLink.prt.pflg

        Dlg.ShowDialog(Me)

    End Sub

    ''' <summary>
    ''' For each of the 12 slots with MMAchkCH set and a channel whose typ is nonzero, it adds to
    ''' MMAcnt and records the channel in MMAchno. It then runs a full scan of fDispRec per
    ''' requested statistic. Only records whose rectime lies within MMAStTim..MMAEdTim, compared to
    ''' the second and inclusive at both ends, are used.
    ''' </summary>
    Public Sub CalcMaxMinAve()                       '最大最小平均

        MMAcnt = 0
        For i As Integer = 0 To 11
            If MMAchkCH(i) = 1 Then
                Dim ch As Integer = 0
                If fLink.rectyp = 2 Then
                    If (CurGrp > GrpCnt - 1) Then
                        ch = 0
                    Else
                        ch = fSubTrd.grp.chno(i) - 1           'グループ未設定はマイナスになる
                    End If
                Else
                    ch = fMainTrd.grp(CurGrp).chno(i) - 1           'グループ未設定はマイナスになる
                End If
                If ch <> -1 AndAlso fLink.ch(ch).typ <> 0 Then
                    MMAcnt += 1
                    MMAchno(i) = ch
                    If MMAchkDisp(0) = 1 Then                       '最大
                        ' The maximum starts at Short.MinValue and reads column 0; the strict <
                        ' keeps the earliest record on ties. If no record is in the window,
                        ' Short.MinValue and a default Date are formatted as they are.
                        Dim max As Short = Short.MinValue
                        Dim maxt As New Date
                        For k As Integer = 0 To fDispRec.Length - 1
                            If DateDiff(DateInterval.Second, MMAStTim, fDispRec(k).rectime) >= 0 And DateDiff(DateInterval.Second, MMAEdTim, fDispRec(k).rectime) <= 0 Then
                                If max < fDispRec(k).dat(fLink.ch(ch).ridx, 0) Then
                                    max = fDispRec(k).dat(fLink.ch(ch).ridx, 0)
                                    maxt = fDispRec(k).rectime
                                End If
                            End If
                        Next
                        MMAmaxv(i) = ChDatCnvDigi(max, fLink.ch(ch).dpt, fLink.ch(ch))
                        MMAmaxd(i) = DateFmtConv(maxt, DateFmt, 0)
                        ' DoEvents lets the UI process messages between the long scans.
                        Application.DoEvents()
                    End If
                    If MMAchkDisp(1) = 1 Then                       '最小
                        Dim min As Short = Short.MaxValue
                        Dim mint As New Date
                        For k As Integer = 0 To fDispRec.Length - 1
                            If DateDiff(DateInterval.Second, MMAStTim, fDispRec(k).rectime) >= 0 And DateDiff(DateInterval.Second, MMAEdTim, fDispRec(k).rectime) <= 0 Then
                                ' typ 1 channels take the minimum from column 1 and others from
                                ' column 0; the strict > keeps the earliest record on ties.
                                Select Case fLink.ch(ch).typ
                                    Case 1
                                        If min > fDispRec(k).dat(fLink.ch(ch).ridx, 1) Then
                                            min = fDispRec(k).dat(fLink.ch(ch).ridx, 1)
                                            mint = fDispRec(k).rectime
                                        End If
                                    Case Else
                                        If min > fDispRec(k).dat(fLink.ch(ch).ridx, 0) Then
                                            min = fDispRec(k).dat(fLink.ch(ch).ridx, 0)
                                            mint = fDispRec(k).rectime
                                        End If
                                End Select
                            End If
                        Next
                        MMAminv(i) = ChDatCnvDigi(min, fLink.ch(ch).dpt, fLink.ch(ch))
                        MMAmind(i) = DateFmtConv(mint, DateFmt, 0)
                        Application.DoEvents()
                    End If
                    If MMAchkDisp(2) = 1 Then                       '平均
                        ' The sum is a Long so adding many Short values cannot overflow. A record
                        ' counts only if its converted text parses as a number, so samples that
                        ' convert to non-numeric text are left out of both sum and count.
                        Dim cnt As Integer = 0
                        Dim ave As Long = 0
                        For k As Integer = 0 To fDispRec.Length - 1
                            If DateDiff(DateInterval.Second, MMAStTim, fDispRec(k).rectime) >= 0 And DateDiff(DateInterval.Second, MMAEdTim, fDispRec(k).rectime) <= 0 Then
                                With fLink.ch(ch)
                                    Select Case fLink.ch(ch).typ
                                        Case 1
                                            Dim tmp1 As String = ChDatCnvDigi(fDispRec(k).dat(.ridx, 0), .dpt, fLink.ch(ch))
                                            Dim tmp2 As String = ChDatCnvDigi(fDispRec(k).dat(.ridx, 1), .dpt, fLink.ch(ch))
                                            Dim ret As Double
                                            If Double.TryParse(tmp1, ret) And Double.TryParse(tmp2, ret) Then
                                                ' typ 1 averages the two columns per record: 100 and
                                                ' 105 give 102.5, which CInt rounds to even as 102.
                                                Dim avea As Double = (fDispRec(k).dat(.ridx, 0) + fDispRec(k).dat(.ridx, 1)) / 2
                                                ave += CInt(avea)
                                                cnt += 1
                                            End If
                                        Case Else
                                            Dim tmp1 As String = ChDatCnvDigi(fDispRec(k).dat(.ridx, 0), .dpt, fLink.ch(ch))
                                            Dim ret As Double
                                            If Double.TryParse(tmp1, ret) Then
                                                ave += fDispRec(k).dat(.ridx, 0)
                                                cnt += 1
                                            End If
                                    End Select
                                End With
                            End If
                        Next
                        ' The mean is rounded to Short before formatting; with no counted record
                        ' the result is an empty string.
                        If cnt <> 0 Then
                            MMAavev(i) = ChDatCnvDigi(CShort(ave / cnt), fLink.ch(ch).dpt, fLink.ch(ch))
                        Else
                            MMAavev(i) = ""
                        End If
                        Application.DoEvents()
                    End If
                End If
            End If
        Next
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Returns the unit of channel index cno; the parameter is untyped, so it is passed as Object.
    ''' </summary>
    Public Function getUnit(ByVal cno) As String
        Return fLink.ch(cno).unit
    End Function

    Public Function getTagno(ByVal cno) As String
        Return fLink.ch(cno).tagno
    End Function

    ''' <summary>
    ''' n = 0 gives the time of the first displayed record (StIdx); any other value gives the time
    ''' of the last (EdIdx).
    ''' </summary>
    Public Function getMaxMinAveStEdTime(ByVal n As Integer) As Date

        If n = 0 Then
            Return fDispRec(StIdx).rectime
        Else
            Return fDispRec(EdIdx).rectime
        End If
    End Function

    ''' <summary>
    ''' PrintPageMax starts at 1 and gains one page per MMAChkPrint flag set, giving 1 to 3 pages.
    ''' preview 1 opens DlgPreview without blocking and disables the parent form; its Closed handler
    ''' is attached. Otherwise the document prints directly.
    ''' </summary>
    Sub PrintMinMaxAve(ByVal preview As Integer)

        PrintDoc = New Drawing.Printing.PrintDocument()
        AddHandler PrintDoc.PrintPage, AddressOf PrintMinMaxAveDoc_PrintPage          '印刷処理の設定
        PrintDoc.DefaultPageSettings = PageSet

        PrintPageMax = 1
        If MMAChkPrint(0) = 1 Then PrintPageMax += 1
        If MMAChkPrint(1) = 1 Then PrintPageMax += 1
        CurrentPage = 1

        Try

            If preview = 1 Then
                Dim prevMain As FormMain = Me.ParentForm
                prevMain.previewMode = True

                '印刷オプションをDateBaseからプレビュー用テクへコピー
                wkPrintOpt = fLink.prt
                Dim dlg As New DlgPreview

                '印刷選択のタイプをセット
                dlg.PrintType = 4

                With dlg

                    .ppc.Document = PrintDoc

                    '印刷ページの範囲を設定(PrintDoucument.DefaultPageSetting時に適用される)
                    With .ppc.Document.PrinterSettings
                        ' The printable range is 1..PrintPageMax and is selected in full by
                        ' default.
                        .MinimumPage = 1
                        .MaximumPage = PrintPageMax
                        .FromPage = .MinimumPage
                        .ToPage = .MaximumPage
                    End With

                    With .ppc.Document
                        '起動したドキュメント側に設定を同期化してやらないと
                        '印刷時に１ページになってしまう
                        .DefaultPageSettings.PrinterSettings.FromPage = .PrinterSettings.FromPage
                        .DefaultPageSettings.PrinterSettings.ToPage = .PrinterSettings.ToPage
                    End With

                    .ppc.Zoom = 1.0#
                    .ppc.AutoZoom = True

                    'ページサイズの設定
                    .UpDwnPage.Maximum = PrintPageMax
                    ' The page spinner is enabled only when there is more than one page.
                    .UpDwnPage.Enabled = IIf(PrintPageMax <= 1, False, True)
                    .LblPageMax.Text = "/ " & PrintPageMax

                    AddHandler dlg.Closed, AddressOf DlgMaxMinAvePreview_Closed
                    Me.ParentForm.Enabled = False
                    .Show(Me)
                End With
            Else
                '用紙余白をコピー
                Dim Margins As Drawing.Printing.Margins = PrintDoc.DefaultPageSettings.Margins
                ' The margins are saved first because replacing DefaultPageSettings with the
                ' printer's defaults would discard them.
                PrintDoc.DefaultPageSettings = PrintDoc.PrinterSettings.DefaultPageSettings
                PrintDoc.DefaultPageSettings.Margins = Margins

                'プリンタへ出力
                PrintDoc.Print()
            End If

        Catch ex As Exception
            MsgBoxEx(Me, Err.Description, MsgBoxStyle.Critical, "")
        End Try

        PrintDoc.Dispose()
        If imgPrint IsNot Nothing Then imgPrint.Dispose()

    End Sub

    ''' <summary>
    ''' Draws one page per call. With a SomePages range, the first call jumps CurrentPage to
    ''' FromPage. Content is drawn from the margin origin, then everything outside the margin
    ''' rectangle plus one pixel is filled white.
    ''' </summary>
    Private Sub PrintMinMaxAveDoc_PrintPage(ByVal sender As Object,
                                            ByVal e As System.Drawing.Printing.PrintPageEventArgs)

        Console.WriteLine("最大・最小・平均印刷")

        If e.PageSettings.PrinterSettings.PrintRange = System.Drawing.Printing.PrintRange.SomePages Then
            '開始ページ指定　⇒　現在のページを開始ページ指定にする
            If CurrentPage = 1 Then
                CurrentPage = e.PageSettings.PrinterSettings.FromPage
            End If
        End If

        ' The page unit is set only for real printing, not for preview renders.
        If Not CType(Me.ParentForm, FormMain).previewMode Then SetPrintPageUnit(e.Graphics)
        Dim marginBounds As System.Drawing.Rectangle = e.MarginBounds

        '印刷範囲のBitmapオブジェクト作成（サイズを指定）
        imgPrint = New Bitmap(marginBounds.Width, marginBounds.Height)

        '白で塗りつぶす
        e.Graphics.DrawImage(imgPrint, 0, 0)

        Dim g As System.Drawing.Graphics

        g = e.Graphics

        g.TranslateTransform(marginBounds.Left, marginBounds.Top)

        Try
            g.TranslateTransform(e.MarginBounds.Left, e.MarginBounds.Top)

            PrintMinMaxAveImageDraw(g, e)

            ResetPrintTransform(g)

            Dim smask As System.Drawing.Region
            Dim prnP As System.Drawing.Rectangle
            prnP = e.PageBounds
            Dim graphP As System.Drawing.Rectangle
            graphP = New System.Drawing.Rectangle(e.MarginBounds.Left, e.MarginBounds.Top, imgPrint.Width + 1, imgPrint.Height + 1)

            ' The page without the graph rectangle is everything outside the margin area plus one
            ' pixel. That area is then filled white.
            smask = New System.Drawing.Region(prnP)
            smask.Exclude(graphP)

            g.FillRegion(System.Drawing.Brushes.White, smask)
        Catch ex As Exception
            MsgBoxEx(Me, ex.Message, MsgBoxStyle.Critical, "")
        End Try
        ' e.Graphics belongs to the print controller, which ends the page with it: not disposed here

        'PrintDocument.PrintPageイベントの終端
        ' HasMorePages プロパティに True を設定することで
        ' PrintDocument.PrintPage イベントが発生し
        ' PrintDocument に一枚ずつ印刷イメージが渡され印刷が行われる
        If (CType(Me.ParentForm, FormMain).previewMode OrElse CurrentPage >= PrintPageMax OrElse
            (e.PageSettings.PrinterSettings.PrintRange = System.Drawing.Printing.PrintRange.SomePages AndAlso
             e.PageSettings.PrinterSettings.ToPage <= CurrentPage)) Then

            ' Paging stops in preview mode, at the last page, or at ToPage of a SomePages range.
            ' Preview resets CurrentPage to 1 so each preview render starts again from page 1.
            ' Otherwise CurrentPage advances and another page is requested.
            e.HasMorePages = False

            If CType(Me.ParentForm, FormMain).previewMode Then
                CurrentPage = 1
            End If
        Else
            e.HasMorePages = True
            CurrentPage += 1
        End If

    End Sub

End Class
