' Prints the record graph, either straight to a printer through a PrintDialog or through a
' modeless preview dialog, and handles the preview dialogs' Closed events for several print kinds.
' PrintGraph builds a fresh PrintDocument, works out the page count from the record span shown on
' screen, saves StIdx/EdIdx in bakStIdx/bakEdIdx and sets CurrentPage to 1. PrintDoc_PrintPage
' then moves StIdx/EdIdx to each page's record window, draws the page through PrintImageDraw and
' DrawPicGraphForPrint, and puts the saved window back on the last page. Each Closed handler
' copies the print options and page settings back from the PublicDefine work copies and calls its
' print routine again: OK reopens the preview and Yes prints directly. Event, message and comment
' labels are placed with CheckRectPos against a list of label rectangles already drawn on the
' page.
Imports System.IO
Imports Ex.Agscpu01.Define

Partial Public Class FormRecord
    Inherits Form

#Region "Field"

#End Region

    '****************************************
    '   PrintGraph
    '　グラフの印刷
    '   [引　数]　int preview：印刷方法(0:直接印刷、1:印刷プレビュー)
    '   [戻り値]　なし
    '****************************************
    Public Sub PrintGraph(ByVal preview As Integer)
        Dim rtn As DialogResult
        Dim s1 As String

        ' A new document is made on every call and disposed at the end of this method, so the
        ' PrintPage handler is attached to each new instance.
        PrintDoc = New Printing.PrintDocument
        AddHandler PrintDoc.PrintPage, AddressOf PrintDoc_PrintPage
        ' Clone gives the document its own copy of PageSet, so setting Landscape below does not
        ' change PageSet itself.
        PrintDoc.DefaultPageSettings = PageSet.Clone()
        PrintDoc.DefaultPageSettings.Landscape = True
        ' StandardPrintController prints without the page-progress window that the default
        ' controller shows.
        PrintDoc.PrintController = New Printing.StandardPrintController

        '　単ページ出力(表示内容に合わせて１ページのみにする)
        If fLink.prt.typ = 1 Then
            ' Single-page output (typ = 1) prints only what is on screen, so PrintDoc_PrintPage
            ' leaves StIdx/EdIdx as they are.
            PrintPageMax = 1
        Else
            ' Each page covers the record span shown on screen (EdIdx - StIdx), and neighbouring
            ' pages share their boundary record, so n pages reach record n * span. Example: 200
            ' records (0 to 199) with a 100-record view give 199 \ 100 = 1 page, plus one more for
            ' the remainder.
            PrintPageMax = (RecCnt - 1) \ (EdIdx - StIdx)
            'ﾚｺｰﾄﾞを１ページに印字できないとき
            If ((RecCnt - 1) Mod (EdIdx - StIdx)) > 0 Then PrintPageMax += 1
            ' For multi-page output the document takes the printer's own default page settings and
            ' keeps only the margins taken from PageSet, so the Landscape value set above holds
            ' only for single-page output.
            With PrintDoc
                Dim w As Printing.Margins = .DefaultPageSettings.Margins
                .DefaultPageSettings = .PrinterSettings.DefaultPageSettings
                .DefaultPageSettings.Margins = w
            End With
        End If
        ' PrintDoc_PrintPage overwrites StIdx/EdIdx for each page and restores them from these two
        ' copies, so they must be saved before any page is produced.
        CurrentPage = 1
        bakStIdx = StIdx
        bakEdIdx = EdIdx

        Try
            If preview = 1 Then
                ' While previewMode is True, PrintDoc_PrintPage skips SetPrintPageUnit and ends
                ' the document after one page.
                DirectCast(ParentForm, FormMain).previewMode = True

                '   印刷ﾌﾟﾚﾋﾞｭｰ
                PublicDefine.wkPrintOpt = fLink.prt
                Dim dlg As New DlgPreview
                ' The range covers every page from 1 to PrintPageMax on both the document's
                ' PrinterSettings and its DefaultPageSettings.PrinterSettings.
                With dlg.ppc
                    .Document = PrintDoc
                    With .Document.PrinterSettings
                        .MinimumPage = 1
                        .MaximumPage = PrintPageMax
                        .FromPage = .MinimumPage
                        .ToPage = .MaximumPage
                    End With
                    With .Document
                        .DefaultPageSettings.PrinterSettings.FromPage = .PrinterSettings.FromPage
                        .DefaultPageSettings.PrinterSettings.ToPage = .PrinterSettings.ToPage
                    End With
                    .Zoom = 1.0#
                    .AutoZoom = True    ' 追加
                End With
                ' The page selector is bounded by PrintPageMax and is disabled for single-page
                ' output, where only one page exists.
                dlg.UpDwnPage.Maximum = PrintPageMax
                dlg.UpDwnPage.Enabled = IIf(fLink.prt.typ = 1, False, True)
                dlg.LblPageMax.Text = "/ " & PrintPageMax
                AddHandler dlg.Closed, AddressOf DlgPreview_Closed
                ' The parent form stays disabled while the modeless preview is open, and every
                ' Closed handler below enables it again.
                ParentForm.Enabled = False
                ' Show does not block, so PrintGraph goes straight on to its cleanup; whatever
                ' follows the preview is handled in DlgPreview_Closed.
                dlg.Show(Me)

            Else
                '   印刷
                Dim dlg As New PrintDialog
                With dlg
                    .Document = PrintDoc
                    .UseEXDialog = True
                    .AllowSelection = False
                    If fLink.prt.typ = 1 Then
                        .AllowSomePages = False
                    Else
                        .AllowSomePages = True
                        With .PrinterSettings
                            .MinimumPage = 1
                            .MaximumPage = PrintPageMax
                            .FromPage = .MinimumPage
                            .ToPage = .MaximumPage
                        End With
                    End If
                End With
                ' Cancelling leaves through Exit Try, which still reaches the disposal of PrintDoc
                ' and imgPrint after the Try block.
                rtn = dlg.ShowDialog
                If rtn <> DialogResult.OK Then Exit Try
                ' The printer and options chosen in the dialog replace the document's settings
                ' before any page is produced.
                PrintDoc.DefaultPageSettings.PrinterSettings = dlg.PrinterSettings
                With dlg.PrinterSettings
                    If .PrintRange = Printing.PrintRange.SomePages Then
                        ' A range is rejected when both bounds are below 1, when both are above
                        ' PrintPageMax, or when it is reversed. With PrintPageMax = 3, the range 4
                        ' to 5 is rejected, while 2 to 5 passes and is cut off in
                        ' PrintDoc_PrintPage once CurrentPage reaches PrintPageMax.
                        If (.FromPage < 1 And .ToPage < 1) Or
                           (PrintPageMax < .FromPage And PrintPageMax < .ToPage) Or
                           (.FromPage > .ToPage) Then
                            s1 = GetXmlMsg(gCulture, "msg", 18)
                            MsgBoxEx(Me, s1, MsgBoxStyle.Exclamation, "")
                            Exit Try
                        End If
                    End If
                    s1 = GetXmlMsg(gCulture, "msg", 47)
                    ' "[0]" in the confirmation text becomes the number of pages in the range, for
                    ' example 2 for pages 2 to 3.
                    s1 = s1.Replace("[0]", CStr(.ToPage - .FromPage + 1))
                    rtn = MsgBoxEx(Me, s1, MsgBoxStyle.Question Or MsgBoxStyle.OkCancel, "")
                    If rtn <> DialogResult.OK Then Exit Try
                    ' Print raises PrintPage once for each page until HasMorePages is False.
                    PrintDoc.Print()
                End With
            End If
        Catch ex As Exception
            ' Any failure while setting up or printing is reported in a message box, after which
            ' the cleanup below still runs.
            MsgBoxEx(Me, Err.Description, vbCritical + vbOKOnly, "")
        End Try
        PrintDoc.Dispose()
        ' imgPrint is created anew for each page in PrintDoc_PrintPage, so only the last page's
        ' bitmap is left to dispose here.
        If imgPrint Is Nothing = False Then
            imgPrint.Dispose()
        End If
    End Sub

    '****************************************
    '   DlgPreview_Closed
    '　グラフ印刷ダイアログボックス終了処理
    '   [引　数]　なし
    '   [戻り値]　なし
    '****************************************
    Private Sub DlgPreview_Closed(ByVal sender As Object, ByVal e As EventArgs)
        ' Closing the preview ends preview mode and restores the options and page settings the
        ' dialog kept in PublicDefine. OK calls PrintGraph(1), which opens the preview again, and
        ' Yes calls PrintGraph(0), which prints without preview.
        ParentForm.Enabled = True
        CType(Me.ParentForm, FormMain).previewMode = False
        fLink.prt = PublicDefine.wkPrintOpt
        PageSet = PublicDefine.wkPageSet
        Select Case DirectCast(sender, DlgPreview).DialogResult
            Case DialogResult.OK            ' 印刷実行
                PrintGraph(1)
            Case DialogResult.Yes           ' 直接印刷(プレビュー無し)
                PrintGraph(0)
        End Select
    End Sub

    '****************************************
    '   DlgInstPreview_Closed
    '　瞬時値印刷ダイアログボックス終了処理
    '   [引　数]　なし
    '   [戻り値]　なし
    '****************************************
    Private Sub DlgInstPreview_Closed(ByVal sender As Object, ByVal e As EventArgs)
        ' This handler does the same for the instant-value preview, passing False as
        ' PrintInstant's second argument.
        ParentForm.Enabled = True
        CType(Me.ParentForm, FormMain).previewMode = False
        fLink.prt = PublicDefine.wkPrintOpt
        PageSet = PublicDefine.wkPageSet
        Select Case DirectCast(sender, DlgPreview).DialogResult
            Case DialogResult.OK            ' 印刷実行
                PrintInstant(1, False)
            Case DialogResult.Yes           ' 直接印刷(プレビュー無し)
                PrintInstant(0, False)
        End Select
    End Sub

#Region "演算レポート"
    '****************************************
    '   DlgReportPreview_Closed
    '　演算レポート印刷ダイアログボックス終了処理
    '   [引　数]　なし
    '   [戻り値]　なし
    '****************************************
    Private Sub DlgReportPreview_Closed(ByVal sender As Object, ByVal e As EventArgs)
        ' This handler does the same for the calculation report preview, passing False as
        ' PrintReport's second argument.
        ParentForm.Enabled = True
        CType(Me.ParentForm, FormMain).previewMode = False
        fLink.prt = PublicDefine.wkPrintOpt
        PageSet = PublicDefine.wkPageSet
        Select Case DirectCast(sender, DlgPreview).DialogResult
            Case DialogResult.OK            ' 印刷実行
                PrintReport(1, False)
            Case DialogResult.Yes           ' 直接印刷(プレビュー無し)
                PrintReport(0, False)
        End Select
    End Sub
#End Region

#Region "最大値・最小値・平均値リスト"
    '****************************************
    '   DlgMaxMinAvePreview_Closed
    '　最大・最小値リスト終了処理
    '   [引　数]　なし
    '   [戻り値]　なし
    '****************************************
    Private Sub DlgMaxMinAvePreview_Closed(ByVal sender As Object, ByVal e As EventArgs)
        ' This handler does the same for the maximum/minimum/average list, and PrintMinMaxAve
        ' takes only the preview flag.
        ParentForm.Enabled = True
        CType(Me.ParentForm, FormMain).previewMode = False
        fLink.prt = PublicDefine.wkPrintOpt
        PageSet = PublicDefine.wkPageSet
        Select Case DirectCast(sender, DlgPreview).DialogResult
            Case DialogResult.OK            ' 印刷実行
                PrintMinMaxAve(1)
            Case DialogResult.Yes           ' 直接印刷(プレビュー無し)
                PrintMinMaxAve(0)
        End Select
    End Sub
#End Region

#Region "黒板記録"
    '****************************************
    '   DlgSecLogPreview_Closed
    '　保安検査印刷ダイアログボックス終了処理
    '   [引　数]　なし
    '   [戻り値]　なし
    '****************************************
    Private Sub DlgSecLogPreview_Closed(ByVal sender As Object, ByVal e As EventArgs)
        ' Unlike the other handlers, this one passes True as the second argument to PrintSecLog.
        ParentForm.Enabled = True
        CType(Me.ParentForm, FormMain).previewMode = False
        fLink.prt = PublicDefine.wkPrintOpt
        PageSet = PublicDefine.wkPageSet
        Select Case DirectCast(sender, DlgPreview).DialogResult
            Case DialogResult.OK            ' 印刷実行
                PrintSecLog(1, True)
            Case DialogResult.Yes           ' 直接印刷(プレビュー無し)
                PrintSecLog(0, True)
        End Select
    End Sub
#End Region

    ' ページごとに呼ばれます
    Private Sub PrintDoc_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)

        ' 印刷開始ページ番号を設定する
        If fLink.prt.typ = 0 Then
            ' When printing a page range, the first callback jumps CurrentPage from 1 to FromPage.
            ' Later callbacks skip this because CurrentPage has already moved on, except when
            ' FromPage is 1, where nothing changes.
            If e.PageSettings.PrinterSettings.PrintRange = Printing.PrintRange.SomePages Then
                If CurrentPage = 1 Then
                    CurrentPage = e.PageSettings.PrinterSettings.FromPage
                End If
            End If
        End If

        ' SetPrintPageUnit is applied only when printing to a real printer, never to the preview
        ' surface.
        If Not DirectCast(ParentForm, FormMain).previewMode Then SetPrintPageUnit(e.Graphics)
        ' イメージの設定
        imgPrint = New Bitmap(e.MarginBounds.Width, e.MarginBounds.Height)
        ' imgPrint sets the size of the printable area that PrintImageDraw lays out on and that
        ' the white mask below leaves uncovered.
        e.Graphics.DrawImage(imgPrint, e.MarginBounds.Left, e.MarginBounds.Top)  'ビットマップの大きさで出力する
        Dim g As Graphics

        Try
            g = e.Graphics
            If fLink.prt.typ = 0 Then
                ' Each page shows one screen span of records, with the last page cut at the final
                ' record. With a span of 100 and RecCnt = 250, page 3 covers StIdx 200 to EdIdx
                ' 249.
                StIdx = (CurrentPage - 1) * (bakEdIdx - bakStIdx)
                EdIdx = Math.Min(CurrentPage * (bakEdIdx - bakStIdx), RecCnt - 1)
            End If

            ' Drawing starts at the top-left corner of the margins, and the transform is reset
            ' afterwards so the white mask uses plain page coordinates.
            g.TranslateTransform(e.MarginBounds.Left, e.MarginBounds.Top)
            PrintImageDraw(g, e.MarginBounds.Left, e.MarginBounds.Top)
            ResetPrintTransform(g)

            ' イメージの外側を白く塗る
            Dim pageArea As Rectangle = e.PageBounds
            ' Excluding the image leaves only the page outside it, so anything drawn past the
            ' margins is painted over. The +1 keeps the frame line drawn at G_WD + 1.
            Dim imageArea As New Rectangle(e.MarginBounds.Left, e.MarginBounds.Top, imgPrint.Width + 1, imgPrint.Height + 1)
            Dim r As Region = New Region(pageArea)
            r.Exclude(imageArea)
            g.FillRegion(Brushes.White, r)
        Catch ex As Exception
            MsgBoxEx(Me, ex.Message, MsgBoxStyle.Critical, "")
        End Try
        ' e.Graphics belongs to the print controller, which ends the page with it: not disposed here

        ' 印刷するページ数
        If fLink.prt.typ = 0 Then
            ' The document ends after one page in preview, after PrintPageMax, or once ToPage of a
            ' page range has been printed. The saved view window is then restored, and in preview
            ' CurrentPage goes back to 1 so the next render starts from the first page.
            If DirectCast(ParentForm, FormMain).previewMode Or CurrentPage >= PrintPageMax Or
               (e.PageSettings.PrinterSettings.PrintRange = Printing.PrintRange.SomePages AndAlso e.PageSettings.PrinterSettings.ToPage <= CurrentPage) Then
                e.HasMorePages = False
                StIdx = bakStIdx
                EdIdx = bakEdIdx
                If DirectCast(ParentForm, FormMain).previewMode = True Then CurrentPage = 1
            Else
                ' CurrentPage advances here, and the next callback uses it to work out the
                ' following page's record window.
                e.HasMorePages = True
                CurrentPage += 1
            End If
        Else
            ' Single-page output never changes StIdx/EdIdx, so nothing needs to be restored.
            e.HasMorePages = False
        End If
    End Sub

    '****************************************
    '   PrintImageDraw
    '　グラフの印刷処理
    '   [引　数]　Graphics g：描画先
    '　　　　　　int dx, dy：描画オフセット
    '   [戻り値]　なし
    '****************************************
    Private Sub PrintImageDraw(ByRef g As Graphics, ByVal dx As Integer, ByVal dy As Integer)
        Dim i, j, wp, hp As Integer
        Dim s As String
        Dim fnt As New Font("ＭＳ ゴシック", 9)
        Dim strHead() As String
        Dim dspstr1, dspstr2, dspstr3, dspstr4 As String
        Dim fname As String

        ' 軸ラベルの印字領域確保
        wp = imgPrint.Width - (ScaleCnt * CH_WID + 20)
        ' When per-trace labels are printed (gflg = 1), one more CH_WID is taken from the graph
        ' width to make room for them.
        If fLink.prt.gflg = 1 Then wp -= CH_WID
        ' j is the graph's left edge, placed to the right of ScaleCnt scale columns plus 20 units.
        j = ScaleCnt * CH_WID + 20

        ' hp is the top of the graph. When any event, message or comment text is placed above the
        ' graph, hp grows by three text lines of the chosen font size minus 12.
        hp = 105
        With fLink.prt
            If (.alm.onoff = 1 And .alm.pos = 1) Or (.msg.onoff = 1 And .msg.pos = 1) Or (.cmt.onoff = 1 And .cmt.pos = 1) Then
                ' 上部イベント表示（2行分追加）
                Dim fnt2 As New Font("ＭＳ ゴシック", FONT_SZ(.fnt))
                hp = CInt(hp + (g.MeasureString("X", fnt2).Height * 3 - 12))
                fnt2.Dispose()
            End If
        End With

        ' The graph height is whatever remains after hp and the 210 units kept for the lower area.
        ' With an image height of 700 and hp = 105, the height is 385.
        i = imgPrint.Height - (hp + 20 + 20 + 140 + 30)
        ' Moving to the vertical middle of the graph plus half the label's width, then rotating by
        ' -90, makes the Y-axis title read upward and centred on the graph.
        g.TranslateTransform(0, hp + i / 2 + g.MeasureString(fLink.prt.y, fnt).Width / 2)
        g.RotateTransform(-90)
        g.DrawString(fLink.prt.y, fnt, Brushes.Black, 0, 0)
        ResetPrintTransform(g)

        g.TranslateTransform(dx, dy)
        ' The graph and its scale share the same top (hp) and height (i), so the grid lines match
        ' the scale ticks.
        DrawPicGraphForPrint(g, j, hp, wp - 1, i)
        DrawPicScaleForPrint(g, 20, hp, i)

        ' The bottom 152 units of the image hold the cursor value block.
        hp = imgPrint.Height - 152
        i = imgPrint.Height - hp
        DrawPicCursolForPrint(g, hp, i, imgPrint.Width)

        ' len has five elements, but the fifth stays 0, so it never changes len.Max.
        Dim len(4) As Integer
        s = GetXmlMsg(gCulture, "printhead2", 0)
        ' The printhead2 text must hold at least four comma-separated headings; with fewer, the
        ' indexing below throws and the page's error message is shown.
        strHead = Split(s, ",")
        dspstr1 = strHead(0) & mcninf & "," & mcnmemo
        dspstr2 = strHead(1)
        dspstr2 += fLink.softversion
        ' Line breaks in the software version are replaced with spaces so the whole heading stays
        ' on one printed row.
        dspstr2 = dspstr2.Replace(vbCrLf, Space(1))
        dspstr3 = strHead(2)
        dspstr3 = dspstr3 & PublicDefine.GeneralTbl(3) & Space(1) & GetVersionXML()
        dspstr4 = strHead(3)
        dspstr4 = dspstr4 & DateFmtConv(Now, DateFmt, 0)
        len(0) = CInt(g.MeasureString(dspstr1, fnt).Width)
        len(1) = CInt(g.MeasureString(dspstr2, fnt).Width)
        len(2) = CInt(g.MeasureString(dspstr3, fnt).Width)
        len(3) = CInt(g.MeasureString(dspstr4, fnt).Width)
        ' The four heading rows are right-aligned as a block, starting at the image width minus
        ' the widest row, 20 units apart.
        j = imgPrint.Width - len.Max
        g.DrawString(dspstr1, fnt, Brushes.Black, j, 0 * 20)
        g.DrawString(dspstr2, fnt, Brushes.Black, j, 1 * 20)
        g.DrawString(dspstr3, fnt, Brushes.Black, j, 2 * 20)
        g.DrawString(dspstr4, fnt, Brushes.Black, j, 3 * 20)
        ' The left column holds the title, file name and group name in rows 1 to 3, matching the
        ' 20-unit rows of the right-hand block.
        g.DrawString(fLink.prt.title, fnt, Brushes.Black, 0, (0 + 1) * 20)
        If fLink.prt.pflg = 1 Then
            ' The page number, for example "( 2/ 5 )", is centred 20 units above the bottom of the
            ' image.
            s = String.Format("( {0}/ {1} )", CurrentPage, PrintPageMax)
            j = CInt((imgPrint.Width - g.MeasureString(s, fnt).Width) / 2)
            hp = 20
            i = imgPrint.Height - hp
            g.DrawString(s, fnt, Brushes.Black, j, i)
        End If
        If SecMode = True Then
            fname = Path.GetFileName(FilePath) & Space(1) & BatchName
        Else
            fname = Path.GetFileName(FilePath)
        End If
        g.DrawString(fname, fnt, Brushes.Black, 0, (1 + 1) * 20)
        fnt = New Font("ＭＳ ゴシック", 9, FontStyle.Underline)
        g.DrawString(RadioGrp(CurGrp).Text, fnt, Brushes.Black, 0, (2 + 1) * 20)
        fnt = New Font("ＭＳ ゴシック", 9, FontStyle.Regular)
        ' The X-axis title sits just above the 152-unit lower block, with its right end wp/2 left
        ' of the image's right edge.
        hp = imgPrint.Height - 152 - CInt(g.MeasureString(fLink.prt.x, fnt).Height)
        j = CInt(imgPrint.Width - (wp / 2) - CInt(g.MeasureString(fLink.prt.x, fnt).Width))
        g.DrawString(fLink.prt.x, fnt, Brushes.Black, j, hp)
        fnt.Dispose()

    End Sub


    '****************************************
    '   DrawPicGraphForPrint
    ' 　グラフの描画（印刷用）
    '   [引　数]　Graphics g    　：
    '　　　　　　int OFF_X 　：開始位置
    '　　　　　　int OFF_Y　 ：
    '　　　　　　int G_WD 　 ：グラフ全体の幅
    '　　　　　　int G_HI　  ：グラフ全体の高さ
    '   [戻り値]　なし
    '****************************************
    Private Sub DrawPicGraphForPrint(ByRef g As Graphics, ByVal OFF_X As Integer, ByVal OFF_Y As Integer,
                                     ByVal G_WD As Integer, ByVal G_HI As Integer)
        Dim i, j, k, RecNum, ch As Integer
        Dim s As String
        Dim p, py, r As Single
        Dim pen As New Pen(Color.Black)
        Dim brs As New SolidBrush(OPT_BG_CL)
        Dim fnt1 As New Font("ＭＳ ゴシック", 9)
        Dim fnt2 As New Font("ＭＳ ゴシック", 9, FontStyle.Bold)
        Dim fnt3 As New Font("ＭＳ ゴシック", FONT_SZ(fLink.prt.fnt))

        ' RecNum is the number of records across the graph width: the screen graph width (one
        ' record per pixel) for zoomX 0, the current index span for 1, the scroll bar's
        ' LargeChange for 2, and width times zoomRate, capped at RecCnt - 1, for 3. r = G_WD /
        ' RecNum, so with G_WD = 800 and RecNum = 100, record i is drawn at OFF_X + (i - StIdx) *
        ' 8.
        If zoomX = 0 Then
            RecNum = PicGraph.Width
        ElseIf zoomX = 1 Then
            RecNum = EdIdx - StIdx
        ElseIf zoomX = 2 Then
            RecNum = SBarX.LargeChange
        ElseIf zoomX = 3 Then
            RecNum = CInt(Fix(PicGraph.Width * zoomRate))
            RecNum = Math.Min(RecNum, RecCnt - 1)
        End If

        ' 画面表示範囲の１レコードのドット幅
        r = CSng(G_WD) / RecNum

        ' グラフ描画領域塗りつぶし
        g.FillRectangle(brs, OFF_X, OFF_Y, G_WD, G_HI)
        ' グラフ領域枠
        g.DrawRectangle(Pens.Black, OFF_X, OFF_Y, G_WD + 1, G_HI)

        ' スケール目盛設定（縦１列目の全てのトレースに対して設定されたCHのスケールを背景表示）
        Dim blnSclFlg As Boolean = False
        ' The first slot with its own scale (sts = 1) decides the background grid, and no further
        ' slots are checked.
        For k = 0 To 11
            ' 単独スケール設定が優先して表示
            If scaledat(CurGrp, k).sts = 1 Then
                ' scaledat stores channel numbers one higher than the channel index, so 1 is
                ' subtracted, whereas comscldat's ch is used unchanged below.
                ch = scaledat(CurGrp, k).ch - 1
                j = GetScaleLo(ch)                                   ' スケール目盛下限値設定
                ' The upper scale limit is worked out from the lower limit just obtained, so the
                ' lower limit must be computed first.
                i = GetScaleHi(ch, j)                                ' スケール目盛上限値設定

                DrawGridY(g, ch, j, i, G_HI, G_WD, OFF_X, OFF_Y)

                blnSclFlg = True
                Exit For
            End If
        Next

        If blnSclFlg = False Then
            ' Otherwise every slot with a common scale draws a grid, using the channel of that
            ' common scale.
            For k = 0 To 11
                ' Without an individual scale, every slot with a common scale draws its grid using
                ' the range limits of its own channel.
                If comscldat(CurGrp, k).sts = 1 Then
                    ch = comscldat(CurGrp, k).ch
                    Dim RangeLo, RangeHi As Decimal
                    RangeLo = CDec(GetRangeLo(ch))                   ' レンジ下限値設定
                    RangeHi = CDec(GetRangeHi(ch, CInt(RangeLo)))    ' レンジ上限値設定

                    DrawGridY(g, ch, CInt(RangeLo), CInt(RangeHi), G_HI, G_WD, OFF_X, OFF_Y)
                End If
            Next
        End If

        ' RectGuideの初期化
        For i = 0 To RectGuide.Length - 1
            ' Every entry of RectGuide is reset before the traces are drawn, and the label loop
            ' below reads RectGuide(ch) for each channel.
            RectGuide(i) = New RectangleF
        Next

        ' グループ中最大１２トレース（12CH）出力
        For k = 0 To 11
            ' Only slots with sts 0 or 1 are drawn, and a channel number of 0 gives ch = -1, which
            ' marks an empty slot.
            If scaledat(CurGrp, k).sts = 1 Or scaledat(CurGrp, k).sts = 0 Then

                ch = scaledat(CurGrp, k).ch - 1
                If ch >= 0 Then
                    '   CH画面情報より収録形式を取得
                    If fLink.ch(ch).typ = 1 Then            ' 収録形式 = 指定サイクル/最大・最小
                        DrawGraphMaxMin(g, ch, StIdx, EdIdx, RecNum, G_HI, G_WD, r, fLink.prt.gflg, OFF_X, OFF_Y) ' 最大・最小記録データグラフ描画
                    Else
                        DrawGraphAvgInst(g, ch, StIdx, EdIdx, RecNum, G_HI, G_WD, r, fLink.prt.gflg, OFF_X, OFF_Y) ' 平均・瞬時記録データグラフ描画
                    End If
                End If
            End If
        Next

        ' 軸ラベル
        If fLink.prt.gflg = 1 Then

            ' 他のグループとラベルのY座標を設定
            AdjustRectGuide(OFF_Y - g.MeasureString("X", fnt1).Height / 2, OFF_Y + G_HI - g.MeasureString("X", fnt1).Height / 2)

            ' 軸毎ラベル
            For k = 0 To 11
                ' The labels are placed after AdjustRectGuide, which is given limits half a text
                ' line above the graph's top and half a line above its bottom.
                If scaledat(CurGrp, k).sts = 1 Or scaledat(CurGrp, k).sts = 0 Then

                    ch = scaledat(CurGrp, k).ch - 1
                    If ch >= 0 Then
                        g.DrawString(fLink.ch(ch).tagno, fnt1, Brushes.Black, RectGuide(ch).X, RectGuide(ch).Y)
                    End If
                End If
            Next
        End If

        ' グラフ領域外の白塗（上下）
        g.FillRectangle(Brushes.White, OFF_X, 0, G_WD, OFF_Y - 1)
        ' These white fills cover anything the traces drew above or below the graph area.
        g.FillRectangle(Brushes.White, OFF_X, OFF_Y + G_HI + 1, G_WD, G_HI)

        ' 時刻軸
        DrawGraphTimeForPrint(g, StIdx, EdIdx, RecNum, G_HI, G_WD, r, OFF_X, OFF_Y)

        ' 警報ゾーン
        DrawGraphAlmZone(g, StIdx, EdIdx, RecNum, G_HI, G_WD, r, OFF_X, OFF_Y - 2)

        ' カーソル
        If SecMode = False Then
            ' The cursor is drawn only when its record is in this page's window, as a line plus a
            ' 12-unit inverted triangle centred on it, above the event markers.
            If CurPos(CurGrp) >= StIdx And CurPos(CurGrp) <= EdIdx Then
                pen.Color = COLOR_CP
                p = OFF_X + ((CurPos(CurGrp) - StIdx) * r)
                g.DrawLine(pen, p, OFF_Y, p, OFF_Y + G_HI)
                p -= 6
                py = OFF_Y - 12 - 12 - 1
                ' 逆三角形描画
                Dim poly(2) As PointF
                poly(0) = New PointF(p, py)
                poly(1) = New PointF(p + 12, py)
                poly(2) = New PointF(p + 6, py + 12 - 2)
                g.FillPolygon(Brushes.Aqua, poly)
                g.DrawPolygon(Pens.Navy, poly)
            End If
        End If

        ' RectEvt collects every label rectangle placed on this page, across alarms, messages and
        ' comments, so later labels move clear of earlier ones.
        Dim RectEvt As New ArrayList()  '重ならないドットの座標を格納するのに使う
        ' イベント（警報・リレー・デジタル）記録/メッセージ
        If dspEvt = True And Not fEvtRec Is Nothing Then
            For k = 0 To fEvtRec.Length - 1
                ' evttyp 0 is an alarm; any other value is drawn as a message and passed on to
                ' GetEvtForPrint.
                If fEvtRec(k).evttyp = 0 Then

                    If dspAlm = True Then
                        i = fEvtRec(k).ridx
                        If i >= StIdx And i <= EdIdx Then
                            pen.Color = COLOR_A
                            p = OFF_X + ((i - StIdx) * r)
                            g.DrawLine(pen, p, OFF_Y, p, OFF_Y + G_HI)
                            p -= 6
                            py = OFF_Y - 12 - 2
                            ' 赤丸描画
                            g.FillEllipse(Brushes.Red, p, py, 12, 12)
                            'Aの描画
                            g.DrawString("A", fnt2, Brushes.White, p + 1, py)
                            If fLink.prt.alm.onoff = 1 Then   ' 警報イベント表示
                                s = GetEvtForPrint(0, k)

                                If fLink.prt.alm.pos = 1 Then   ' 上部
                                    ' Above the graph, the text is raised by the font size plus 4
                                    ' from the marker's top; below, it starts just inside the
                                    ' graph's top edge.
                                    py = py - FONT_SZ(fLink.prt.fnt) - 4
                                Else    ' 下部
                                    py = OFF_Y + 1
                                End If

                                Dim rectstr As New RectangleF(p + 6, py, g.MeasureString(s, fnt3).Width, g.MeasureString(s, fnt3).Height)
                                ' A label that would run past the graph's right edge is moved left
                                ' so it ends on that edge, then checked for overlap again from its
                                ' original height.
                                rectstr = CheckRectPos(RectEvt, rectstr, fLink.prt.alm.pos)
                                If (rectstr.X + g.MeasureString(s, fnt3).Width) > OFF_X + G_WD Then
                                    rectstr.X = OFF_X + G_WD - g.MeasureString(s, fnt3).Width
                                    rectstr.Y = py
                                    rectstr = CheckRectPos(RectEvt, rectstr, fLink.prt.alm.pos)
                                End If
                                RectEvt.Add(rectstr)

                                g.DrawString(s, fnt3, Brushes.Black, rectstr.X, rectstr.Y)
                            End If
                        End If
                    End If

                Else

                    If dspEvt = True Then
                        i = fEvtRec(k).ridx
                        If i >= StIdx And i <= EdIdx Then   ' メッセージ表示
                            pen.Color = COLOR_M
                            p = OFF_X + ((i - StIdx) * r)
                            g.DrawLine(pen, p, OFF_Y, p, OFF_Y + G_HI)

                            p -= 6
                            py = OFF_Y - 12 - 2
                            ' 緑丸描画
                            g.FillEllipse(Brushes.Green, p, py, 12, 12)
                            'Mの描画
                            g.DrawString("M", fnt2, Brushes.White, p + 1, py)

                            If fLink.prt.msg.onoff = 1 Then
                                s = GetEvtForPrint(fEvtRec(k).evttyp, k)

                                If fLink.prt.msg.pos = 1 Then   ' 上部
                                    py = py - FONT_SZ(fLink.prt.fnt) - 4
                                Else    ' 下部
                                    py = OFF_Y + 1
                                End If

                                Dim rectstr As New RectangleF(p + 6, py, g.MeasureString(s, fnt3).Width, g.MeasureString(s, fnt3).Height)
                                rectstr = CheckRectPos(RectEvt, rectstr, fLink.prt.msg.pos)
                                If (rectstr.X + g.MeasureString(s, fnt3).Width) > OFF_X + G_WD Then
                                    rectstr.X = OFF_X + G_WD - g.MeasureString(s, fnt3).Width
                                    rectstr.Y = py
                                    rectstr = CheckRectPos(RectEvt, rectstr, fLink.prt.msg.pos)
                                End If
                                RectEvt.Add(rectstr)

                                g.DrawString(s, fnt3, Brushes.Black, rectstr.X, rectstr.Y)
                            End If
                        End If
                    End If

                End If
            Next
        End If

        ' ｺﾒﾝﾄ
        If dspCmt = True And Not fDispCmt Is Nothing Then
            ' Only comment markers use the pen from here on, so its colour is set once before the
            ' loop.
            pen.Color = COLOR_C
            For k = 0 To fDispCmt.Length - 1
                ' Only comments whose flg is 1 are marked.
                If fDispCmt(k).flg = 1 Then
                    i = fDispCmt(k).ridx
                    If i >= StIdx And i <= EdIdx Then
                        p = OFF_X + ((i - StIdx) * r)
                        g.DrawLine(pen, p, OFF_Y, p, OFF_Y + G_HI)

                        p -= 6
                        py = OFF_Y - 12 - 2
                        ' 金丸描画
                        g.FillEllipse(Brushes.Gold, p, py, 12, 12)
                        'Cの描画
                        g.DrawString("C", fnt2, Brushes.White, p + 1, py)

                        If fLink.prt.cmt.onoff = 1 Then
                            s = GetCmtForPrint(k)

                            If fLink.prt.cmt.pos = 1 Then   ' 上部
                                py = py - FONT_SZ(fLink.prt.fnt) - 4
                            Else    ' 下部
                                py = OFF_Y + 1
                            End If

                            Dim rectstr As New RectangleF(p + 6, py, g.MeasureString(s, fnt3).Width, g.MeasureString(s, fnt3).Height)
                            rectstr = CheckRectPos(RectEvt, rectstr, fLink.prt.cmt.pos)
                            If (rectstr.X + g.MeasureString(s, fnt3).Width) > OFF_X + G_WD Then
                                ' For comments only X is moved; the Y chosen by CheckRectPos is
                                ' kept and not checked again.
                                rectstr.X = OFF_X + G_WD - g.MeasureString(s, fnt3).Width
                            End If
                            RectEvt.Add(rectstr)

                            g.DrawString(s, fnt3, Brushes.Black, rectstr.X, rectstr.Y)
                        End If
                    End If
                End If
            Next
        End If

        ' The drawing objects are created for each page, so they are released at the end of each
        ' call.
        pen.Dispose()
        brs.Dispose()
        fnt1.Dispose()
        fnt2.Dispose()
        fnt3.Dispose()
    End Sub

    ''' <summary>
    ''' Builds an event's print text as its time followed by the alarm number and status (typ 0),
    ''' the touch message (typ 1) or the XML event message (typ 2). Any other typ gives an empty
    ''' string, and any failure gives "ERROR".
    ''' </summary>
    Private Function GetEvtForPrint(ByVal typ As Integer, ByVal idx As Integer) As String
        Dim s1 As String = ""
        Dim s2 As String = ""
        Dim s3 As String = ""
        Dim s4 As String = ""
        Dim i As Integer

        Try
            With fEvtRec(idx)
                ' The event's record time is converted with ConvToDate before formatting, whereas
                ' comment times are formatted directly.
                s4 = Format(ConvToDate(.rectime), FMT_TIME)

                i = .evtno
                If typ = 0 Then ' 警報
                    s3 = GetAlmStr(.evtsts)
                    s1 = s4 & " " & GeneralTbl(0) & i & " " & s3
                ElseIf typ = 1 Then ' ﾀｯﾁﾒｯｾｰｼﾞ
                    s2 = GetMsgStr(i)
                    s1 = s4 & " " & s2
                ElseIf typ = 2 Then ' ﾒｯｾｰｼﾞ
                    s2 = GetXmlMsg(gCulture, "evtmsg", i)
                    s1 = s4 & " " & s2
                End If
            End With
        Catch ex As Exception
            s1 = "ERROR"
        End Try
        Return s1
    End Function

    ''' <summary>
    ''' Builds a comment's print text as its time followed by its text, adding milliseconds when
    ''' fLink.reccyc is 1, and gives "ERROR" on any failure.
    ''' </summary>
    Private Function GetCmtForPrint(ByVal idx As Integer) As String
        Dim s1 As String = ""
        Dim s4 As String = ""

        Try
            With fDispCmt(idx)
                s4 = Format(.rectime, FMT_TIME)
                If fLink.reccyc = 1 Then
                    s4 = DateFmtAddMsec(s4, .msec)
                End If
                s1 = s4 & " " & .dat
            End With
        Catch ex As Exception
            s1 = "ERROR"
        End Try
        Return s1
    End Function

    ''' <summary>
    ''' Moves a label rectangle away from overlaps by its own height, up for pos 1 and down
    ''' otherwise, at most twice. With height 12 starting at y = 50, pos 1 and two collisions, the
    ''' result is y = 26, returned without a further check. An empty list returns the rectangle
    ''' unchanged, and an exception returns the original rectangle.
    ''' </summary>
    Private Function CheckRectPos(ByVal alst As ArrayList, ByVal rect As RectangleF, ByVal pos As Integer) As RectangleF
        Dim stRect As New RectangleF
        Dim flg As Boolean
        Dim i As Integer

        stRect = rect

        Try
            For i = 0 To 1
                For Each item As Object In alst
                    Dim tmp As RectangleF = CType(item, RectangleF)
                    ' A single overlap with any rectangle already placed is enough to shift the
                    ' label; only the inner loop is left here.
                    If stRect.IntersectsWith(tmp) Then
                        flg = True
                        Exit For
                    Else
                        flg = False
                    End If
                Next
                If flg = False Then
                    Exit For
                Else
                    If pos = 1 Then
                        stRect.Y -= rect.Height
                    Else
                        stRect.Y += rect.Height
                    End If
                End If
            Next
        Catch ex As Exception
            stRect = rect
        End Try

        Return stRect

    End Function

End Class
