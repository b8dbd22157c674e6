' Backs a trend-record viewer form. It loads recorded trend files of several kinds into shared
' buffers, lets the user step between flagged records, and edits or removes comments tied to
' records. TrendFileRead picks a reader by file extension. Each reader fills fLink with the chain
' of file names and accumulates RecCnt, while ReadTrendRecord, ReadMainEvent and ReadMainComment
' fill fDispRec, fEvtRec and fDispCmt. UniteRecordData extends that chain by one file before or
' after it, clears the buffers, rereads every file in fLink order and refreshes the grids.
' Navigation sets CurPos(CurGrp) and then either moves SBarX or redraws, and comment edits change
' fDispCmt in memory before DispCommentData and DrawPicGraph redraw.
Partial Public Class FormRecord
    Inherits System.Windows.Forms.Form

    'コメントデータを削除
    Private Sub DeleteCmtSub(ByVal pos As Integer, Optional ByVal cmt As String = "")
        ' Nothing can be deleted when no comments have been loaded, and the loop below would
        ' otherwise index a Nothing array.
        If fDispCmt Is Nothing Then Exit Sub
        Dim str As String
        Try
            ' pos indexes fDispRec. A comment matches the record when its rectime equals the
            ' record's and its flg is 1. Deleting sets flg to 0 instead of removing the array
            ' element, so the fDispCmt indices stored in grid row Tags keep pointing at the same
            ' comments.
            With fDispRec(pos)
                For i As Integer = 0 To fDispCmt.Length - 1
                    If fDispCmt(i).rectime = .rectime And fDispCmt(i).flg = 1 Then
                        ' flg1 stays 0 only when every extra filter passes. A value of -1 rejects
                        ' this comment, and the loop moves on to the next one.
                        Dim flg1 As Integer = 0
                        ' When reccyc is 1, records also carry milliseconds. Equal seconds are
                        ' then not enough, and msec must match too.
                        If fLink.reccyc = 1 Then
                            If fDispCmt(i).msec <> .msec Then
                                flg1 = -1
                            End If
                        End If
                        ' An empty cmt lets any comment on the record match. Otherwise the text
                        ' must compare equal with String.Compare. Example: a record has two
                        ' comments, 'A' and 'B'; with cmt 'B' the first is skipped and the second
                        ' is offered for deletion.
                        If cmt <> "" Then
                            If [String].Compare(fDispCmt(i).dat, cmt) <> 0 Then
                                flg1 = -1
                            End If
                        End If
                        If flg1 = 0 Then
                            ' Builds the record time text for the confirmation message.
                            ' Milliseconds are appended in the same reccyc 1 case that the match
                            ' above checks.
                            str = DateFmtConv(.rectime, DateFmt, 0)
                            If fLink.reccyc = 1 Then str = DateFmtAddMsec(str, .msec)
                            str = String.Format(GetXmlMsg(PublicDefine.gCulture, "msg", 5), str)
                            ' Only OK clears the record's comment flag and the comment's flg.
                            ' Cancel leaves both unchanged but still ends the search, because Exit
                            ' For follows either way.
                            If MsgBoxEx(Me, str, MsgBoxStyle.OkCancel Or MsgBoxStyle.Question, "") = Windows.Forms.DialogResult.OK Then
                                ' Clearing flgCmt removes the record from comment navigation in
                                ' SearchNextPoint and SearchPrevPoint.
                                .flgCmt = 0
                                fDispCmt(i).flg = 0
                                DispCommentData()
                                DrawPicGraph()
                            End If
                            ' Each call handles at most the first matching comment.
                            Exit For
                        End If
                    End If
                Next
            End With
        Catch ex As Exception
            MsgBoxEx(Me, ex.Message, MsgBoxStyle.Critical, "")
        End Try
    End Sub

    '次ポイントへ移動
    Public Sub SearchNextPoint()
        ' Finds the first record, scanning from index 0, whose time is later than the cursor
        ' record and which carries a flag kind that is currently shown. Times are compared with
        ' DateDiff in seconds, not by index.
        Dim ts As DateTime = fDispRec(CurPos(CurGrp)).rectime       '現在位置
        Dim td As DateTime
        For i As Integer = 0 To fDispRec.Length - 1
            With fDispRec(i)
                ' dspAlm, dspEvt and dspCmt choose which flag kinds count. With all three False,
                ' no record qualifies and the cursor stays where it is.
                If (dspAlm And .flgAlm <> 0) Or (dspEvt And .flgEvt <> 0) Or (dspCmt And .flgCmt <> 0) Then
                    td = .rectime
                    ' The first hit is the lowest index whose time lies after the cursor time.
                    ' When no record qualifies, the loop ends without calling SearchPointSub, so
                    ' nothing changes.
                    If DateDiff(DateInterval.Second, ts, td) > 0 Then
                        SearchPointSub(i)
                        Exit For
                    End If
                End If
            End With
        Next
    End Sub

    '前ポイントへ移動
    Public Sub SearchPrevPoint()
        ' Mirrors SearchNextPoint. It scans from the last record backwards and stops at the first
        ' flagged record whose time is before the cursor time.
        Dim ts As DateTime = fDispRec(CurPos(CurGrp)).rectime       '現在位置
        Dim td As DateTime
        For i As Integer = fDispRec.Length - 1 To 0 Step -1
            With fDispRec(i)
                If (dspAlm And .flgAlm <> 0) Or (dspEvt And .flgEvt <> 0) Or (dspCmt And .flgCmt <> 0) Then
                    td = .rectime
                    If DateDiff(DateInterval.Second, ts, td) < 0 Then
                        SearchPointSub(i)
                        Exit For
                    End If
                End If
            End With
        Next
    End Sub

    '指定点に移動(カーソル移動)
    '  idx: FDispRecのインデックス
    Private Sub SearchPointSub(ByVal idx As Integer)
        ' The current group's cursor moves first, so DispCursolData shows the new record before
        ' any scrolling happens.
        CurPos(CurGrp) = idx
        DispCursolData()            'カーソル位置データ(及び積算値)表示
        Try
            Dim widx As Integer         '位置インデックス
            Dim wEd As Integer          '位置インデックス
            Dim rw As Integer
            ' The visible index window and its width rw depend on zoomX. With 2 it is the current
            ' StIdx to EdIdx span. With 3, rw is the graph width scaled by zoomRate. Otherwise rw
            ' is the graph width in pixels, and the window comes from GetStartPos and GetEndPos at
            ' the scrollbar value.
            If zoomX = 2 Then
                rw = EdIdx - StIdx
                widx = StIdx
                wEd = EdIdx
            ElseIf zoomX = 3 Then
                ' Example: a width of 800 and a zoomRate of 2.5 give rw 2000. With RecCnt 1500,
                ' the cap below lowers it to 1499.
                rw = CInt(Fix(PicGraph.Width * zoomRate))
                rw = Math.Min(rw, RecCnt - 1)
                widx = StIdx
                wEd = EdIdx
            Else
                rw = PicGraph.Width
                widx = GetStartPos(rw, SBarX.Value)
                wEd = GetEndPos(widx, rw)
            End If
            ' A cursor left of the window scrolls so that it lands near the middle: start = cursor
            ' - rw \ 2, but not below SBarX.Minimum. Example: cursor 1000 and rw 400 give a start
            ' of 800.
            If CurPos(CurGrp) < widx Then
                widx = Math.Max(SBarX.Minimum, CurPos(CurGrp) - rw \ 2)
                SBarX.Value = widx
            ElseIf wEd < CurPos(CurGrp) Then
                ' Right of the window the same centring applies, capped at Maximum - LargeChange +
                ' 1. That is the highest value a WinForms scrollbar reaches through user
                ' scrolling.
                widx = Math.Min(SBarX.Maximum - SBarX.LargeChange + 1, CurPos(CurGrp) - rw \ 2)
                SBarX.Value = widx
            Else
                ' The cursor is already inside the window, so the scrollbar stays put and the
                ' graph is redrawn directly to show the new cursor position.
                DrawPicGraph()
            End If
        Catch ex As Exception
            MsgBoxEx(Me, ex.Message, MsgBoxStyle.Critical, "")
        End Try
    End Sub

    '右クリックで選択
    Private Sub DgvCmt_CellMouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DgvCmt.CellMouseDown
        If e.Button = MouseButtons.Right AndAlso e.RowIndex >= 0 Then
            ' TsmCmtDel deletes the current row's comment: make the right-clicked row current
            DgvCmt.CurrentCell = DgvCmt.Item(0, e.RowIndex)
            ' Clearing first leaves only the clicked row selected.
            DgvCmt.ClearSelection()
            DgvCmt.Rows(e.RowIndex).Selected = True
        End If
    End Sub

    '文字数制限(52バイト)
    Private Sub DgvCmt_EditingControlShowing(ByVal sender As Object, ByVal e As DataGridViewEditingControlShowingEventArgs) Handles DgvCmt.EditingControlShowing
        ' DataGridView reuses its editing controls between cells. The KeyPress handler is
        ' therefore removed first and added back only for column 2. Without the removal, every
        ' edit would attach another copy of the handler.
        If TypeOf e.Control Is DataGridViewTextBoxEditingControl Then
            Dim dgv As DataGridView = CType(sender, DataGridView)
            Dim tb As DataGridViewTextBoxEditingControl = CType(e.Control, DataGridViewTextBoxEditingControl)
            'イベントハンドラを削除
            RemoveHandler tb.KeyPress, AddressOf DgvCmt_KeyPress
            If dgv.CurrentCell.OwningColumn.Index = 2 Then
                AddHandler tb.KeyPress, AddressOf DgvCmt_KeyPress
            End If
        End If
    End Sub

    Private Sub DgvCmt_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        Dim tb As DataGridViewTextBoxEditingControl = CType(sender, DataGridViewTextBoxEditingControl)
        ' add is the LenB size of the pending character. Example: text with a LenB of 51 plus a
        ' key of size 2 gives 53, so the key is dropped.
        Dim add As Integer = LenB(CStr(e.KeyChar))
        ' The limit is 52 as measured by LenB, counting the pending key. Backspace still
        ' passes at the limit, so the text can be shortened.
        If LenB(tb.Text) + add > 52 Then
            If e.KeyChar <> ChrW(Keys.Back) Then
                e.Handled = True
            End If
        End If
    End Sub

    '編集したコメントを登録
    Private Sub DgvCmt_CellEndEdit(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles DgvCmt.CellEndEdit
        Dim dgv As DataGridView = CType(sender, DataGridView)
        ' The row's Tag holds the index in fDispCmt of the comment it lists, so two comments on
        ' one record stay apart. Only the in-memory text changes here.
        fDispCmt(CInt(dgv.CurrentRow.Tag)).dat = CStr(dgv.CurrentCell.Value)
    End Sub

    '領域リサイズ後の再描画
    Private Sub PnlGrh_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Layout and redraw run only while flg is 1, and resize events are otherwise ignored.
        ' ContainerResize runs before the draws so that they use the new PicGraph size.
        If flg = 1 Then
            ContainerResize()
            DrawPicScale()
            DrawPicGraph()
        End If
    End Sub

    '最低幅設定
    Private Sub SplitContainer4_SizeChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SplitContainer4.SizeChanged
        If flg <> 1 Then Exit Sub
        ' Keeps the left panel wide enough for the scale, the vertical scrollbar and 150 more
        ' pixels. This matches the 150-pixel floor on the graph width in ContainerResize.
        If SplitContainer4.Panel1.Width < PicScale.Width + SBarY.Width + 150 Then
            SplitContainer4.SplitterDistance = PicScale.Width + SBarY.Width + 150
        End If
    End Sub

    '領域リサイズ
    Private Sub ContainerResize()
        ' Below 963 scaled units of cursor-grid width, the cursor group box is made 101 units
        ' tall, otherwise 84. Both values pass through AutoScaleCalHeight with staticASFactor.
        If DgvCur.Width < AutoScaleCalHeight(963, staticASFactor) Then
            GrpCur.Height = AutoScaleCalHeight(101, staticASFactor)
        Else
            GrpCur.Height = AutoScaleCalHeight(84, staticASFactor)
        End If
        ' The scale panel takes the height that remains after its top offset, the cursor group and
        ' the GRH_MRG margin, so GrpCur.Height must be set first.
        PnlScale.Height = SplitContainer4.Panel1.Height - PnlScale.Top - GrpCur.Height - GRH_MRG
        PicGraph.Left = PnlScale.Left + PnlScale.Width
        ' The graph width is whatever remains to the right of the scale panel, minus 28, and never
        ' less than 150 pixels.
        PicGraph.Width = Math.Max(SplitContainer4.Panel1.Width - PicGraph.Left - 28, 150)  '縦スクロールバー分を減じる
        ' The graph height comes from PicScale's height minus the time panel, which sits below the
        ' graph.
        PicGraph.Height = PicScale.Height - PnlTime.Height
        PicIcon.Left = PicGraph.Left
        PicIcon.Width = PicGraph.Width
        PnlTime.Left = PicGraph.Left
        PnlTime.Width = PicGraph.Width
        ' The icon strip, time panel and vertical scrollbar follow the graph's left edge, width
        ' and height so that they stay aligned with it.
        SBarY.Height = PicGraph.Height
        SBarY.Left = PicGraph.Left + PicGraph.Width + 1
        PnlTime.Top = PicGraph.Top + PicGraph.Height + 1
        PnlTime.Width = PicGraph.Width
    End Sub

    'トレンドファイルの連結
    '  side: 0=前のトレンドを連結　1=次のトレンドを連結
    Public Sub UniteRecordData(ByVal side As Integer)
        Dim fname As String = ""
        Dim str As String = ""
        '連結するトレンドファイル名を取得
        If side = 0 Then
            str = fLink.prevfname
        ElseIf side = 1 Then
            str = fLink.nextfname
        End If
        ' An empty name means the header links to no neighbouring trend file in this direction.
        ' The user is then offered the neighbouring management file instead, which opens as a new
        ' child while this form closes.
        If str = "" Then
            '次の管理ファイルを読み込む
            str = GetNextMngPath(side)
            If str <> "" Then
                Dim msg As String = GetXmlMsg(gCulture, "msg", 13)
                If MsgBoxEx(Me, msg, MsgBoxStyle.OkCancel Or MsgBoxStyle.Question, "") = Windows.Forms.DialogResult.OK Then
                    'MDIクライアント上の子フォーム全破棄
                    Me.Visible = False
                    Me.Refresh()
                    FormMain.OpenFileMdiChild(str)
                    Me.Close()
                End If
            Else
                ' No neighbouring management file was found either, so a warning is shown and
                ' nothing is loaded.
                Dim msg As String = GetXmlMsg(gCulture, "msg", 7)
                MsgBoxEx(Me, msg, MsgBoxStyle.Exclamation, "")
            End If
            Exit Sub
        End If
        Dim ext As String
        ' Chains with rectyp 1 use .dmt trend files and all others use .dst. These are the same
        ' extensions TrendFileRead dispatches on.
        If fLink.rectyp = 1 Then
            ext = ".dmt"
        Else
            ext = ".dst"
        End If
        ' The linked name has no extension, so ext is appended and the file is looked for in
        ' FilePath's folder. A missing file stops the method here, before any buffer is touched.
        fname = IO.Path.GetDirectoryName(FilePath) & IO.Path.DirectorySeparatorChar & str & ext
        If IO.File.Exists(fname) = False Then
            Dim msg As String = GetXmlMsg(gCulture, "msg", 8)
            MsgBoxEx(Me, String.Format(msg, str & ext), MsgBoxStyle.Critical, "")
            Exit Sub    'ファイルが存在しない場合は終了
        End If

        'データを連結する
        With fLink
            ' fname grows by one slot. For side 0, every entry shifts up one slot so the new file
            ' sits at index 0 and previous files stay first. Example: [B, C] with A prepended
            ' becomes [A, B, C].
            .fcnt += 1
            ReDim Preserve .fname(.fcnt - 1)
            If side = 0 Then    '前の記録データを連結
                For i As Integer = .fcnt - 2 To 0 Step -1
                    .fname(i + 1) = .fname(i)
                Next
                .fname(0) = str
            ElseIf side = 1 Then    '次の記録データを連結
                .fname(.fcnt - 1) = str
            End If

            ' Cursors and RecCnt are reset and the record, event and comment buffers are erased.
            ' The whole chain is then reread from scratch rather than merged into the existing
            ' arrays.
            For i As Integer = 0 To CurPos.Length - 1
                CurPos(i) = 0
            Next
            RecCnt = 0

            Erase fDispRec
            Erase fEvtRec
            Erase fDispCmt

            Dim wfile As String
            Dim wRs As UInteger

            'プログレスバー再表示
            dlgRead = New DlgReading
            With dlgRead
                .Owner = Me
                .PBar.Minimum = 0
                .PBar.Value = 0
                .Show()
            End With

            Try
                ' Files are read in fname order, so the records end up in chain order. Only the
                ' first file's header supplies prevfname and only the last file's supplies
                ' nextfname, which lets the chain keep extending in either direction.
                For i As Integer = 0 To .fcnt - 1
                    wfile = fDir & .fname(i)

                    If .rectyp = 1 Then      'トレンド記録(メイン)

                        'トレンドデータ読み込み
                        ReadMainTrend(wfile)
                        If i = 0 Then
                            'ヘッダーに記録されている後方ファイル名はループ対応している
                            .prevfname = SetByteToStr(fMainTrd.subhed.prevfname)
                        End If
                        If i = .fcnt - 1 Then
                            'ヘッダーに記録されている前方ファイル名はループ対応している
                            .nextfname = SetByteToStr(fMainTrd.subhed.nextfname)
                        End If
                        ' RecCnt adds this file's header count before ReadTrendRecord runs, so the
                        ' bar's Maximum already covers the file's records. wRs passes the record
                        ' size to the reader.
                        RecCnt += CInt(fMainTrd.subhed.reccnt)
                        wRs = fMainTrd.subhed.recsize
                        'プログレスバー
                        dlgRead.PBar.Maximum = RecCnt - 1
                        dlgRead.Refresh()
                        'レコード読み込み
                        ReadTrendRecord(wfile, wRs)
                        'イベントデータ読み込み
                        ReadMainEvent(wfile)
                        'コメントデータ読み込み
                        ReadMainComment(wfile)

                    Else                    'トレンド記録(サブ)

                        'トレンドデータ読み込み
                        ReadSubTrend(wfile)
                        If i = 0 Then
                            'ヘッダーに記録されている後方ファイル名はループ対応している
                            .prevfname = SetByteToStr(fSubTrd.subhed.prevfname)
                        End If
                        If i = .fcnt - 1 Then
                            'ヘッダーに記録されている前方ファイル名はループ対応している
                            .nextfname = SetByteToStr(fSubTrd.subhed.nextfname)
                        End If
                        ' The sub branch reads records only; no event or comment readers are
                        ' called for it.
                        RecCnt += CInt(fSubTrd.subhed.reccnt)
                        wRs = fSubTrd.subhed.recsize
                        'プログレスバー
                        dlgRead.PBar.Maximum = RecCnt - 1
                        dlgRead.Refresh()
                        'レコード読み込み
                        ReadTrendRecord(wfile, wRs)

                    End If
                Next

            Catch ex As Exception
                ' A read error is reported, but the method still closes the dialog and rebuilds
                ' the grids from whatever was loaded.
                MsgBoxEx(Me, ex.Message, MsgBoxStyle.Critical, "")
            End Try

            ' The bar is forced to full and held for half a second before the dialog is disposed.
            dlgRead.PBar.Value = dlgRead.PBar.Maximum
            dlgRead.Refresh()
            Threading.Thread.Sleep(500)
            dlgRead.Dispose()

            '画面表示更新
            DgvInst.Rows.Clear()
            DgvAlm.Rows.Clear()
            DgvEvt.Rows.Clear()
            DgvAll.Rows.Clear()
            DgvCmt.Rows.Clear()
            DispInstData()
            DispEventData()
            DispCommentData()
            RadioGrp(CurGrp).PerformClick()
        End With
    End Sub

    '次連結／前連結トレンドの管理ファイルパスを取得
    '  side: 0=前のトレンドを連結　1=次のトレンドを連結
    Private Function GetNextMngPath(ByVal side As Integer) As String
        ' Returns an empty string when the management file cannot be read, when the record type is
        ' neither 1 nor 2, or when the built path does not exist.
        GetNextMngPath = ""
        Dim Path As String = ""

        If fLink.rectyp = 1 Then        'メイン
            '管理ファイル読み込み
            If ReadMainManage(fDir & fLink.mngfname) = 0 Then
                If side = 0 Then
                    Path = SetByteToStr(fMainMng.subhed.prevfmng)   '前の管理ファイル名
                ElseIf side = 1 Then
                    Path = SetByteToStr(fMainMng.subhed.nextfmng)   '次の管理ファイル名
                End If
                Path = fDir & Path & ".dm"
            End If

        ElseIf fLink.rectyp = 2 Then    'サブ
            '管理ファイル読み込み
            If ReadSubManage(fDir & fLink.mngfname) = 0 Then
                If side = 0 Then
                    Path = SetByteToStr(fSubMng.subhed.prevfmng)    '前の管理ファイル名
                ElseIf side = 1 Then
                    Path = SetByteToStr(fSubMng.subhed.nextfmng)    '次の管理ファイル名
                End If
                Path = fDir & Path & ".ds"
            End If

        End If

        ' Only an existing path is returned. UniteRecordData treats an empty result as having no
        ' neighbour.
        If IO.File.Exists(Path) Then
            GetNextMngPath = Path
        End If
    End Function

    'トレンドファイル読み込み
    '  戻り値 0:成功　-1:失敗
    Private Function TrendFileRead() As Integer
        '戻り値
        '   0: 取り込み成功
        '  -1: 取り込み失敗
        TrendFileRead = 0

        ' fLink starts fresh for each load, and the reader chosen below fills it with the file
        ' chain.
        fLink = New DispFmtDef.stLinkData(1, 1)

        'プログレスバー再表示
        dlgRead = New DlgReading
        With dlgRead
            .Owner = Me
            .PBar.Minimum = 0
            .PBar.Value = 0
            .Show()
            .Refresh()
        End With

        ' RecCnt starts at zero because the chain readers add each file's count to it.
        RecCnt = 0

        Try
            ' The extension decides the reader. The comparison ignores case, and any other
            ' extension returns -1.
            If FilePath.EndsWith(".dmt", StringComparison.CurrentCultureIgnoreCase) Then        'Main Trend
                TrendFileRead = FileReadDMT()
            ElseIf FilePath.EndsWith(".dst", StringComparison.CurrentCultureIgnoreCase) Then    'Sub Trend
                TrendFileRead = FileReadDST()
            ElseIf FilePath.EndsWith(".dlk", StringComparison.CurrentCultureIgnoreCase) Then     'Link
                TrendFileRead = FileReadDLK()
            ElseIf FilePath.EndsWith(".dm", StringComparison.CurrentCultureIgnoreCase) Then     'Main Management
                TrendFileRead = FileReadDM()
            ElseIf FilePath.EndsWith(".ds", StringComparison.CurrentCultureIgnoreCase) Then     'Sub Management
                TrendFileRead = FileReadDS()
            ElseIf FilePath.EndsWith(".secm", StringComparison.CurrentCultureIgnoreCase) Then    'FDA Main
                TrendFileRead = FileReadSECM()
            ElseIf FilePath.EndsWith(".secs", StringComparison.CurrentCultureIgnoreCase) Then    'FDA Sub
                TrendFileRead = FileReadSECS()
            Else
                TrendFileRead = -1
            End If
        Catch ex As Exception
            ' Any exception from a reader marks the whole load as failed.
            RecCnt = -1
            TrendFileRead = -1
        Finally
            ' Finally always closes the progress dialog. A load that produced no records counts as
            ' a failure even when the reader returned 0.
            dlgRead.PBar.Value = dlgRead.PBar.Maximum
            Threading.Thread.Sleep(500)
            dlgRead.Dispose()

            'falseならレコードが無い
            If RecCnt <= 0 Then
                TrendFileRead = -1
            End If
        End Try

    End Function

    'メイントレンドファイル読み込み
    Private Function FileReadDMT() As Integer
        ' For a single main trend file, the header is read first so that RecCnt and the record
        ' size are known. Channel and group conversion come next. fLink is then filled as a
        ' one-file chain before records, events and comments are read.
        FileReadDMT = 0

        'トレンドデータ読み込み
        ReadMainTrend(FilePath)
        RecCnt = CInt(fMainTrd.subhed.reccnt)
        Dim wRs As UInteger
        wRs = fMainTrd.subhed.recsize

        'CH変換処理
        TrdChConv()
        'グループ情報変換
        TrdGrpConv()

        'トレンドファイル群データの作成
        With fLink
            .serialno = SetByteToStr(fMainTrd.hed.serialno)
            .softversion = SetByteToStr(fMainTrd.hed.softver)
            .rectyp = 1
            .cno = UseCh
            'ヘッダーに記録されている前方ファイル名はループ対応している
            .prevfname = SetByteToStr(fMainTrd.subhed.prevfname)
            'ヘッダーに記録されている次方ファイル名はループ対応している
            .nextfname = SetByteToStr(fMainTrd.subhed.nextfname)
            .mngfname = SetByteToStr(fMainTrd.subhed.mngfname)
            .fname(0) = IO.Path.GetFileNameWithoutExtension(FilePath)
            .fcnt = 1
            ' With zero records, the bar's Maximum is clamped to 0 instead of -1.
            If RecCnt - 1 >= 0 Then
                dlgRead.PBar.Maximum = RecCnt - 1
            Else
                dlgRead.PBar.Maximum = 0
            End If
            'レコード読み込み
            ReadTrendRecord(FilePath, wRs)
            'イベントデータ読み込み
            ReadMainEvent(FilePath)
            'コメントデータ読み込み
            ReadMainComment(FilePath)
        End With

        Return FileReadDMT
    End Function

    'サブトレンドファイル読み込み
    Private Function FileReadDST() As Integer
        ' Works like FileReadDMT for a sub trend file, with rectyp 2 and no event or comment
        ' reading.
        FileReadDST = 0

        'トレンドデータ読み込み
        ReadSubTrend(FilePath)
        RecCnt = CInt(fSubTrd.subhed.reccnt)
        Dim wRs As UInteger
        wRs = fSubTrd.subhed.recsize

        'CH変換処理
        SubChConv()
        'グループ情報変換
        SubGrpConv()

        'トレンドファイル群データの作成
        With fLink
            .serialno = SetByteToStr(fSubTrd.hed.serialno)
            .softversion = SetByteToStr(fSubTrd.hed.softver)
            .rectyp = 2
            .cno = UseCh
            'ヘッダーに記録されている前方ファイル名はループ対応している
            .prevfname = SetByteToStr(fSubTrd.subhed.prevfname)
            'ヘッダーに記録されている次方ファイル名はループ対応している
            .nextfname = SetByteToStr(fSubTrd.subhed.nextfname)
            .mngfname = SetByteToStr(fSubTrd.subhed.mngfname)
            .fname(0) = IO.Path.GetFileNameWithoutExtension(FilePath)
            .fcnt = 1
            If RecCnt - 1 >= 0 Then
                dlgRead.PBar.Maximum = RecCnt - 1
            Else
                dlgRead.PBar.Maximum = 0
            End If
            'レコード読み込み
            ReadTrendRecord(FilePath, wRs)
        End With

        Return FileReadDST
    End Function

    'リンクデータファイル読み込み
    Private Function FileReadDLK() As Integer
        Dim i As Integer
        Dim wRs As UInteger
        Dim wfile As String

        FileReadDLK = 0

        'リンクデータファイル群の読み込み
        ReadLinkFile(FilePath)

        ' ReadLinkFile fills fLink, including the channel count that is copied back into UseCh.
        UseCh = fLink.cno

        If fLink.rectyp = 1 Then            'メイン

            ' Every file in the link list is read in order, and RecCnt accumulates across all of
            ' them.
            For i = 0 To fLink.fcnt - 1
                wfile = fDir & fLink.fname(i)
                'トレンドデータ読み込み
                ReadMainTrend(wfile)
                RecCnt += CInt(fMainTrd.subhed.reccnt)
                'レコード数設定
                wRs = fMainTrd.subhed.recsize
                If RecCnt - 1 >= 0 Then
                    dlgRead.PBar.Maximum = RecCnt - 1
                Else
                    dlgRead.PBar.Maximum = 0
                End If
                'レコード読み込み
                ReadTrendRecord(wfile, wRs)
                'イベントデータ読み込み
                ReadMainEvent(wfile)
            Next

            ' Scaling and burnout for each channel whose fLink type is nonzero are copied from
            ' fMainTrd as the last file in the loop left it.
            For i = 0 To fMainTrd.ch.Length - 1
                With fMainTrd.ch(i)
                    If fLink.ch(i).typ <> 0 Then
                        fLink.ch(i).scaling = .scaling
                        fLink.ch(i).burnout = .burnout
                    End If
                End With
            Next
        ElseIf fLink.rectyp = 2 Then        'サブ
            Dim cno As Integer
            'データの読み込み
            For i = 0 To fLink.fcnt - 1
                wfile = fDir & fLink.fname(i)
                'トレンドデータ読み込み
                ReadSubTrend(wfile)
                RecCnt += CInt(fSubTrd.subhed.reccnt)
                'レコード数設定
                wRs = fSubTrd.subhed.recsize
                If RecCnt - 1 >= 0 Then
                    dlgRead.PBar.Maximum = RecCnt - 1
                Else
                    dlgRead.PBar.Maximum = 0
                End If
                'レコード読み込み
                ReadTrendRecord(wfile, wRs)
            Next

            'CH変換処理
            For i = 0 To fSubTrd.grp.chno.Length - 1
                cno = fSubTrd.grp.chno(i)
                With fSubTrd.ch(i)
                    If 1 <= cno And cno <= 48 Then
                        If .rectyp <> 0 Then
                            fLink.ch(cno - 1).scaling = .scaling
                            fLink.ch(cno - 1).burnout = .burnout
                        End If
                    End If
                End With
            Next
        End If

        'グループ情報変換
        If fLink.grpflg = False Then
            ' The group conversion that matches the record type runs only while fLink.grpflg is
            ' False.
            If fLink.rectyp = 1 Then            'メイン
                TrdGrpConv()
            ElseIf fLink.rectyp = 2 Then        'サブ
                SubGrpConv()
            End If
        End If

    End Function

    'メイン管理データ読み込み
    Private Function FileReadDM() As Integer
        Dim i As Integer
        Dim wRs As UInteger
        Dim wfile As String
        Dim ichk As Integer = 0
        Dim cntF As UInteger = 0

        FileReadDM = 0

        '管理データ読み込み
        ReadMainManage(FilePath)

        'トレンドファイル群データの作成
        With fLink
            .serialno = SetByteToStr(fMainMng.hed.serialno)
            .softversion = SetByteToStr(fMainMng.hed.softver)
            .rectyp = 1
            .prevfname = ""
            ' The management header gives the first and last trend file names. The chain is walked
            ' from topfname through each trend header's nextfname until the name equals lastfname.
            .nextfname = SetByteToStr(fMainMng.subhed.topfname)
            .mngfname = IO.Path.GetFileNameWithoutExtension(FilePath)
            'トレンドデータ読み込み
            Do
                wfile = fDir & .nextfname
                ReadMainTrend(wfile)
                ' Channel and group conversion use only the first trend file's header, and ichk
                ' makes them run once.
                If ichk = 0 Then
                    'CH変換処理
                    TrdChConv()
                    'グループ情報変換
                    TrdGrpConv()
                    .cno = UseCh
                    ichk = 1
                End If
                cntF += fMainTrd.subhed.reccnt
                ' Each visited name is appended to fname, which grows by one slot each time.
                .fcnt += 1
                ReDim Preserve .fname(.fcnt - 1)
                .fname(.fcnt - 1) = .nextfname
                ' The walk ends on lastfname from the management header, not on a link in the
                ' trend header.
                If .nextfname = SetByteToStr(fMainMng.subhed.lastfname) Then
                    '最終データなら終了
                    .nextfname = ""
                Else
                    .nextfname = SetByteToStr(fMainTrd.subhed.nextfname)
                End If
            Loop Until .nextfname = ""
        End With

        ' In the second pass, each collected file is read again. This time RecCnt grows and
        ' records, events and comments are loaded in chain order.
        For i = 0 To fLink.fcnt - 1
            wfile = fDir & fLink.fname(i)
            ReadMainTrend(wfile)    'トレンドデータ読み込み
            RecCnt += CInt(fMainTrd.subhed.reccnt)
            wRs = fMainTrd.subhed.recsize
            If RecCnt - 1 >= 0 Then
                dlgRead.PBar.Maximum = RecCnt - 1
            Else
                dlgRead.PBar.Maximum = 0
            End If
            ReadTrendRecord(wfile, wRs) 'レコード読み込み
            ReadMainEvent(wfile)        'イベントデータ読み込み
            ReadMainComment(wfile)      'コメントデータ読み込み
        Next
    End Function

    'サブ管理データ読み込み
    Private Function FileReadDS() As Integer
        Dim i As Integer
        Dim wRs As UInteger
        Dim wfile As String
        Dim ichk As Integer = 0
        Dim cntF As UInteger = 0

        FileReadDS = 0

        '管理データ読み込み
        ReadSubManage(FilePath)

        'トレンドファイル群データの作成
        With fLink
            .serialno = SetByteToStr(fSubMng.hed.serialno)
            .softversion = SetByteToStr(fSubMng.hed.softver)
            .rectyp = 2
            .prevfname = ""
            ' Uses the same two-pass walk as FileReadDM over sub trend files, bounded by the sub
            ' management header's lastfname. Only records are loaded.
            .nextfname = SetByteToStr(fSubMng.subhed.topfname)
            .mngfname = IO.Path.GetFileNameWithoutExtension(FilePath)
            'トレンドデータ読み込み
            Do
                wfile = fDir & .nextfname
                ReadSubTrend(wfile)
                If ichk = 0 Then
                    'CH変換処理
                    SubChConv()
                    'グループ情報変換
                    SubGrpConv()
                    .cno = UseCh
                    ichk = 1
                End If
                cntF += fSubTrd.subhed.reccnt
                .fcnt += 1
                ReDim Preserve .fname(.fcnt - 1)
                .fname(.fcnt - 1) = .nextfname
                If .nextfname = SetByteToStr(fSubMng.subhed.lastfname) Then
                    '最終データなら終了
                    .nextfname = ""
                Else
                    .nextfname = SetByteToStr(fSubTrd.subhed.nextfname)
                End If
            Loop Until .nextfname = ""
        End With

        For i = 0 To fLink.fcnt - 1
            wfile = fDir & fLink.fname(i)
            ReadSubTrend(wfile)     'トレンドデータ読み込み
            RecCnt += CInt(fSubTrd.subhed.reccnt)
            wRs = fSubTrd.subhed.recsize
            If RecCnt - 1 >= 0 Then
                dlgRead.PBar.Maximum = RecCnt - 1
            Else
                dlgRead.PBar.Maximum = 0
            End If
            ReadTrendRecord(wfile, wRs) 'レコード読み込み
        Next
    End Function

    'SEC管理データ読み込み
    Private Function FileReadSECM() As Integer
        Dim i As Integer
        Dim wRs As UInteger
        Dim wfile As String
        Dim ichk As Integer = 0
        Dim cntF As UInteger = 0

        FileReadSECM = 0

        '管理データ読み込み
        ReadSecurityMainManage(FilePath)

        'トレンドファイル群データの作成
        With fLink
            .serialno = SetByteToStr(fSecMMng.hed.serialno)
            .softversion = SetByteToStr(fSecMMng.hed.softver)
            .rectyp = 1
            .prevfname = ""
            ' Uses the same two-pass walk as FileReadDM over main trend files, with the chain
            ' bounds taken from the fSecMMng header.
            .nextfname = SetByteToStr(fSecMMng.subhed.topfname)
            .mngfname = IO.Path.GetFileNameWithoutExtension(FilePath)
            'トレンドデータ読み込み
            Do
                wfile = fDir & .nextfname
                If ReadMainTrend(wfile) = -1 Then Close()
                If ichk = 0 Then
                    'CH変換処理
                    TrdChConv()
                    'グループ情報変換
                    TrdGrpConv()
                    .cno = UseCh
                    ichk = 1
                End If
                cntF += fMainTrd.subhed.reccnt
                .fcnt += 1
                ReDim Preserve .fname(.fcnt - 1)
                .fname(.fcnt - 1) = .nextfname
                If .nextfname = SetByteToStr(fSecMMng.subhed.lastfname) Then
                    '最終データなら終了
                    .nextfname = ""
                Else
                    .nextfname = SetByteToStr(fMainTrd.subhed.nextfname)
                End If
            Loop Until .nextfname = ""
        End With

        For i = 0 To fLink.fcnt - 1
            wfile = fDir & fLink.fname(i)
            If ReadMainTrend(wfile) = -1 Then Close()
            RecCnt += CInt(fMainTrd.subhed.reccnt)
            wRs = fMainTrd.subhed.recsize
            If RecCnt - 1 >= 0 Then
                dlgRead.PBar.Maximum = RecCnt - 1
            Else
                dlgRead.PBar.Maximum = 0
            End If
            ReadTrendRecord(wfile, wRs) 'レコード読み込み
            ReadMainEvent(wfile)        'イベントデータ読み込み
            ReadMainComment(wfile)      'コメントデータ読み込み
        Next
    End Function

End Class
