' Prepares the record-viewing form when it loads, and reports a failed trend-file read by leaving
' flg at 0 so that Shown closes the form. Load reads the option XML and then the trend file. On
' success it resets the view state, rescales the grid columns by the DPI factor and builds the
' scale and group buttons and the instantaneous-value columns. It then fills the event, comment
' and instantaneous grids behind a progress dialog and clicks the first group button to draw the
' graph. flg turns 1 only at the very end, so Activated ignores every activation until then and
' afterwards copies the zoom and display state onto the main form's toolbar.
Imports System.IO
Imports System.Xml
Imports System.ComponentModel

Partial Public Class FormRecord
    Inherits System.Windows.Forms.Form

#Region "定数宣言"
    ''  デジタルグラフ表示定数

    ''色の定義
    Private COLOR_A As Color = ColorTranslator.FromHtml("#FFFF8080")
    Private COLOR_M As Color = Color.SeaGreen
    Private COLOR_C As Color = Color.Gold
    Private COLOR_CP As Color = Color.Cyan
    Private COLOR_AZ As Color = Color.DeepPink

    Private FONT_SZ() As Single = {6.0F, 6.75F, 8.25F, 9.0F, 9.75F, 11.25F, 12.0F}
#End Region

#Region "共通変数宣言"
    ''ファイルパス
    ''バッチ名
    ''レイアウトNo

    ''  表示モード
    '' 表示項目
    Public CurPos() As Integer = New Integer(5) {}  ''カーソル位置
    ''' <summary>
    ''' When True, the batch name is appended to the title, the Sing tab page is kept, DispSingData
    ''' runs, and the first checkbox column of each slot in DgvCur becomes two-state.
    ''' </summary>
    Public SecMode As Boolean = False   ''セキュリティデータ有
    Public SecSing() As Integer = New Integer(2) {}
    Public ReportItem() As Integer = New Integer(2) {}   ''印字データの種類
    Public MaxMinAveItem() As Integer = New Integer(2) {}   ''確認印字表示時の印字データの種類 0:最大, 1:最小, 2:Ave
    ''' <summary>
    ''' New Integer(11) gives twelve elements, indexes 0 to 11, one for each of the twelve channel
    ''' slots of a group.
    ''' </summary>
    Public MaxMinAveCH() As Integer = New Integer(11) {}    ''確認印字データの表示時の最大最小平均チャネル数

    '' Form変数
    ''-------トレンドグラフ表示----
    '''''グラフ表示倍率計算
    Private ScaleCnt As Integer = 0         ''グラフ表示倍率計算数
#End Region

#Region "構造体定義"
    ''表示設定ファイル
    Private tagdat(5, 11) As DispFmtDef.stTagData
    ''' <summary>
    ''' Same shape as tagdat: first index is the group, 0 to 5, matching the largest GrpCnt of 6;
    ''' second index is the slot, 0 to 11.
    ''' </summary>
    Private scaledat(5, 11) As DispFmtDef.stTagData
    Private comscldat(5, 11) As DispFmtDef.stComSclData

#End Region
    ''設定・オプション・ダイアログ
    'ポップアップカーソル表示のフラグ
    'Optionファイルから読み込むParamter
    ''印刷に関連するデータ
    Private PageSet As New Printing.PageSettings
    ''' <summary>
    ''' 48 entries, the same count as the channels dgvInstAddColumn walks through.
    ''' </summary>
    Private RectGuide() As RectangleF = New RectangleF(47) {}

    ''瞬時値表示
    ''印字

    ''倍率変更ch、群切替ボタン

    '' 確認印字データの表示の最大・最小・平均比較用
    Public MMAchkDisp() As Integer = New Integer(2) {}
    ''' <summary>
    ''' Each of these arrays has twelve entries, one per channel slot, the same size as MaxMinAveCH.
    ''' </summary>
    Public MMAchkCH() As Integer = New Integer(11) {}
    Public MMAchno() As Integer = New Integer(11) {}
    Public MMAChkPrint() As Integer = New Integer(1) {}
    Public MMAmaxv() As String = New String(11) {}
    Public MMAmaxd() As String = New String(11) {}
    Public MMAminv() As String = New String(11) {}
    Public MMAmind() As String = New String(11) {}
    Public MMAavev() As String = New String(11) {}

#Region "トレンドグラフ表示"


#End Region

    ''' <summary>
    ''' The UI culture is set before InitializeComponent so that localized resources loaded there
    ''' come from gCulture.
    ''' </summary>
    Public Sub New()
        System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(gCulture)
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Every early exit leaves flg at 0, so cleanup of a failed load happens in Shown, not here.
    ''' </summary>
    Private Sub FormRecord_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim x, y, cnt, ptr As Integer
        Dim dspStr As String
        Dim msgStr As String
        Dim strDate As String
        Dim strTime As String
        Dim fileName As String
        ' 0 means initialization is unfinished; Activated returns at once and Shown closes the
        ' form while it stays 0.
        flg = 0

        ''オプション情報読込
        ReadXmlSetting()

        ' Only the file name goes into the title, e.g. a path ending in "\run1.dat" adds "
        ' run1.dat", with BatchName after it in SecMode.
        fileName = System.IO.Path.GetFileName(FilePath)
        If SecMode Then
            Text = Text + " " + fileName + Space(1) + BatchName
        Else
            Text = Text + " " + fileName
        End If

        fDir = GetDir(FilePath)

        ''読み込み失敗
        If (TrendFileRead() = -1) Then
            ' With zero records read one message is shown; any other read failure shows the other.
            If (RecCnt = 0) Then
                dspStr = GetXmlMsg(gCulture, "msg", 20)
                MsgBoxEx(Me, dspStr, MsgBoxStyle.Critical, "")
            Else
                msgStr = GetXmlMsg(gCulture, "msg", 6)
                MsgBoxEx(Me, msgStr, MsgBoxStyle.Critical, "")
            End If
            ' OnClosed only raises the Closed event and does not close the form; the actual Close
            ' happens in Shown because flg is still 0.
            OnClosed(e)
            Return
        End If

        ' The layout is fixed regardless of any saved setting.
        LayoutNo = 4 ' 常に4(1段6mon４ch表示)
        CurGrp = 0
        For x = 0 To CurPos.Length - 1
            CurPos(x) = 0
        Next
        ' These defaults match Activated: zoomX 0 checks TsbZoomDot and zoomY 1.0 selects TscZoomY
        ' index 0.
        zoomX = 0
        zoomY = 1.0F
        ZoomSel = 0
        zoomRate = 1.0F
        dspAlm = True
        dspEvt = True
        dspCmt = True
        MouseFlg = False
        InstVisible = True
        EvtVisible = True
        flgTouch = False
        PicGraph.BackColor = OPT_BG_CL
        ' The cursor files are looked for next to the executable, not in the data directory.
        curArrow = Path.Combine(Application.StartupPath, "harrow.cur")
        curMove = Path.Combine(Application.StartupPath, "hmove.cur")

        ''レイアウト設定
        PanelLayoutChange(LayoutNo)
        ''瞬時値クローズボタン位置指定
        BtnCloseInst.Location = New Point(SplitInst.Width - BtnCloseInst.Width - 3, BtnCloseInst.Location.Y)
        ''イベントクローズボタン位置指定
        BtnCloseEvt.Location = New Point(SplitEvt.Width - BtnCloseEvt.Width - 3, BtnCloseEvt.Location.Y)
        ''倍率計算
        Me.AutoScaleDimensions = New SizeF(96.0F, 96.0F)
        ' With AutoScaleDimensions set to 96 DPI, AutoScaleFactor becomes current DPI divided by
        ' 96, e.g. 144 DPI gives 1.5; restoring the current dimensions afterwards brings the
        ' factor back to 1 so the form itself is not scaled again.
        staticASFactor = Me.AutoScaleFactor
        Me.AutoScaleDimensions = Me.CurrentAutoScaleDimensions

        ''フォーム内のDGVをスケーリング
        ''  DGV項目の大きさ
        With DgvCur
            ' Designer widths are taken as 96-DPI values and each one is passed with the factor to
            ' AutoScaleCalWidth.
            For y = 0 To .ColumnCount - 1
                .Columns(y).Width = AutoScaleCalWidth(.Columns(y).Width, staticASFactor)
            Next
        End With

        With DgvInst 'DGV項目の大きさ
            For x = 0 To .ColumnCount - 1
                .Columns(x).Width = AutoScaleCalWidth(.Columns(x).Width, staticASFactor)
            Next
        End With
        ' Only DgvInst gets its header height scaled, because its headers hold several lines of
        ' text built in dgvInstAddColumn.
        DgvInst.ColumnHeadersHeight = AutoScaleCalHeight(DgvInst.ColumnHeadersHeight, staticASFactor)

        ''アラーム
        With DgvAlm
            For x = 0 To .ColumnCount - 1
                .Columns(x).Width = AutoScaleCalWidth(.Columns(x).Width, staticASFactor)
            Next
        End With
        ''イベント
        With DgvEvt
            For x = 0 To .ColumnCount - 1
                .Columns(x).Width = AutoScaleCalWidth(.Columns(x).Width, staticASFactor)
            Next
        End With
        ''すべて
        With DgvAll
            For x = 0 To .ColumnCount - 1
                .Columns(x).Width = AutoScaleCalWidth(.Columns(x).Width, staticASFactor)
            Next
        End With
        ''コメント
        With DgvCmt
            For x = 0 To .ColumnCount - 1
                .Columns(x).Width = AutoScaleCalWidth(.Columns(x).Width, staticASFactor)
            Next
        End With
        '' Securityモードデータ
        With DgvSing
            For x = 0 To .ColumnCount - 1
                .Columns(x).Width = AutoScaleCalWidth(.Columns(x).Width, staticASFactor)
            Next
        End With

        ''メニュー選択初期状態
        With FormMain
            ' The main form's toolbar is synced to the defaults just set; Activated keeps it in
            ' sync later.
            .TsbDispAlm.Checked = dspAlm
            .TsbDispEvt.Checked = dspEvt
            .TsbDispCmt.Checked = dspCmt
        End With

        ' GrpCnt must be set before CreateButton, which sizes RadioGrp from it; the removed pages
        ' hold no data for this record type.
        If (fLink.rectyp = 2) Then '' ヒストリカルトレンドの時は表示群は１つ
            GrpCnt = 1
            TabEvt.TabPages.Remove(TPageAlm)
            TabEvt.TabPages.Remove(TPageEvt)
            TabEvt.TabPages.Remove(TPageAll)
        Else
            GrpCnt = 6
        End If
        ' Without security data the Sing page is removed, matching the skipped DispSingData call
        ' below.
        If Not SecMode Then
            TabEvt.TabPages.Remove(TPageSing)
        End If
        PnlGrh = SplitContainer4.Panel1
        ' The resize handler is attached only now, after the layout change and DGV scaling above.
        AddHandler PnlGrh.Resize, AddressOf PnlGrh_Resize

        ''倍率計算の為の基本値(倍率1)をセットする DPI対応
        SplitContainer8.SplitterDistance = AutoScaleCalHeight(SplitContainer8.SplitterDistance, staticASFactor)
        secLog = New FileFmtDef.stSecLog(0)

        ' The progress bar runs from 0 up to GRH_MRG; steps 1 to 9 are set in order, then it jumps
        ' to Maximum.
        dlgRead = New DlgReading
        With dlgRead
            .Owner = Me
            .PBar.Maximum = GRH_MRG
            .PBar.Minimum = 0
            .PBar.Value = 0
            .LblMsg.Text = GetXmlMsg(gCulture, "msg", 14)
            .Show()
            .Refresh()

            ' The order matters: CreateButton needs GrpCnt and staticASFactor, and
            ' dgvInstAddColumn must run before DispInstData because rows there are created from
            ' DgvInst's columns.
            CreateButton()
            .PBar.Value = 1
            ''DGV瞬時値の項目を作成する
            dgvInstAddColumn()
            .PBar.Value = 2
            SetGrpData()
            SetCmmData()
            .PBar.Value = 3
            DispEventData()
            .PBar.Value = 4
            DispCommentData()
            .PBar.Value = 5
            DispInstData()
            .PBar.Value = 6
            If SecMode Then DispSingData()
            ' Main records show page 2 (all events); rectyp 2 keeps no such page and shows the
            ' comment page. -1 first, so that Mono shows it also when it already holds index 0.
            If fLink.rectyp = 2 Then
                TabEvt.SelectedIndex = -1
                TabEvt.SelectedTab = TPageCmt
            Else
                TabEvt.SelectedIndex = 2 '' 最初はコメントタブに見せる
            End If
            .PBar.Value = 7
            ''便宜上、Button初期押下でグラフ描画する
            RadioGrp(0).PerformClick()
            .PBar.Value = 8
            ''最小サイズを設定
            SplitContainer4.MinimumSize = New Size(600, 300)

            .PBar.Value = 9
            .PBar.Value = .PBar.Maximum
            ' The short pause lets the full progress bar be seen before the dialog is disposed.
            System.Threading.Thread.Sleep(100)
            .Dispose()
        End With
        flg = 1     ''初期処理が終了し正常

    End Sub
    ''' <summary>
    ''' Mirrors this form's zoom and display flags onto the shared toolbar of FormMain, so switching
    ''' between record windows shows each window's own state.
    ''' </summary>
    Private Sub FormRecord_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Activated

        Dim fMain As FormMain
        ''Evtメニュー時にZoomToolBarの有無により画面サイズが大きく変る為
        ''ダイアログでないウィンドウが一度は使用された(画面表示有)時

        If flg <> 1 Then Return  ''初期処理未完時 無視する
        fMain = FormMain

        ' The zoom and display buttons are synced only while the toolbar is visible;
        ' SecurityToolEnabled runs in either case.
        If (fMain.Tsbar1.Visible) Then

            ' ZoomSel 1 overrides zoomX. Otherwise zoomX 0, 1 and 3 each check one button, 2
            ' clears all four, and any other value leaves them unchanged.
            If (ZoomSel = 1) Then
                fMain.TsbZoomDot.Checked = False
                fMain.TsbZoomAll.Checked = False
                fMain.TsbZoomSel.Checked = True
                fMain.TsbZoomMan.Checked = False
            Else
                Select Case zoomX
                    Case 0
                        fMain.TsbZoomDot.Checked = True
                        fMain.TsbZoomAll.Checked = False
                        fMain.TsbZoomSel.Checked = False
                        fMain.TsbZoomMan.Checked = False
                    Case 1
                        fMain.TsbZoomDot.Checked = False
                        fMain.TsbZoomAll.Checked = True
                        fMain.TsbZoomSel.Checked = False
                        fMain.TsbZoomMan.Checked = False
                    Case 2
                        fMain.TsbZoomDot.Checked = False
                        fMain.TsbZoomAll.Checked = False
                        fMain.TsbZoomSel.Checked = False
                        fMain.TsbZoomMan.Checked = False
                    Case 3
                        fMain.TsbZoomDot.Checked = False
                        fMain.TsbZoomAll.Checked = False
                        fMain.TsbZoomSel.Checked = False
                        fMain.TsbZoomMan.Checked = True
                End Select
            End If
            ' The rate is shown with one decimal, e.g. 2 becomes "2.0" and 0.5 becomes "0.5".
            fMain.TstZoom.Text = Format(zoomRate, "#0.0")
            ' The cases match only when zoomY holds exactly one of these five literals; any other
            ' value leaves the combo selection as it was.
            Select Case zoomY
                Case 0.1F
                    fMain.TscZoomY.SelectedIndex = 4
                Case 0.25F
                    fMain.TscZoomY.SelectedIndex = 3
                Case 0.5F
                    fMain.TscZoomY.SelectedIndex = 2
                Case 0.75F
                    fMain.TscZoomY.SelectedIndex = 1
                Case 1.0F
                    fMain.TscZoomY.SelectedIndex = 0
            End Select
            fMain.TsbDispAlm.Checked = dspAlm
            fMain.TsbDispEvt.Checked = dspEvt
            fMain.TsbDispCmt.Checked = dspCmt
            fMain.TsbDispHand.Checked = flgTouch
        End If

        SecurityToolEnabled()

    End Sub

    ''' <summary>
    ''' Shown follows the first Activated, which returned early because flg was still 0.
    ''' </summary>
    Private Sub FormRecord_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        ''閉じる処理　Shownイベントは、Activateイベントの後に呼び出される
        ''Shownイベントの中でCloseイベントが発生すると、Activateイベントは発生しない
        If (flg = 0) Then
            ' A load that failed or stopped early is closed here.
            Me.Close()
            Return
        End If
        ''通常Activedシュミレーション
        OnActivated(e)

    End Sub

    ''オプションファイル読み込み
    Public Sub ReadXmlSetting()
        ' Four values are read from /data. A missing node leaves SelectSingleNode returning
        ' Nothing, so InnerText throws and the Catch shows the message and resets colors and
        ' DateFmt. Values assigned before the failure, and CommonScale, keep what they already
        ' hold.
        Dim xmlDoc As XmlDocument

        xmlDoc = New XmlDocument
        Try
            xmlDoc.Load(FXML_SETING)
            Dim xmlNode As XmlNode

            xmlNode = xmlDoc.SelectSingleNode("/data/bgcolor")
            OPT_BG_CL = ColorTranslator.FromHtml(xmlNode.InnerText)

            '' grid color
            xmlNode = xmlDoc.SelectSingleNode("/data/gridcolor")
            OPT_GRID_CL = ColorTranslator.FromHtml(xmlNode.InnerText)
            xmlNode = xmlDoc.SelectSingleNode("/data/fmt")
            ' CInt throws on non-numeric text, which also lands in the Catch.
            DateFmt = CInt(xmlNode.InnerText)
            xmlNode = xmlDoc.SelectSingleNode("/data/com_scale")
            ' Only 0 turns the common scale off; any other integer, e.g. 2, turns it on.
            If CInt(xmlNode.InnerText) = 0 Then
                CommonScale = False
            Else
                CommonScale = True
            End If
        Catch exp As Exception
            MsgBoxEx(Me, exp.Message, MsgBoxStyle.Critical, "")
            OPT_BG_CL = Color.White
            OPT_GRID_CL = Color.Silver
            DateFmt = 0
        End Try
    End Sub
    ''' <summary>
    ''' Builds twelve hidden scale buttons on the graph panel and GrpCnt hidden group buttons on the
    ''' upper panel. Each group button is wired through its Click event, so PerformClick in Load
    ''' runs RadioGrp_CheckedChanged.
    ''' </summary>
    Private Sub CreateButton()
        ''倍率変更 押下ボタンの作成
        ReDim BtnSclCH(11)
        Dim ch As Integer
        Dim btn As Button
        For ch = 0 To BtnSclCH.Length - 1
            BtnSclCH(ch) = New Button
            btn = BtnSclCH(ch)
            btn.BackColor = SystemColors.Control
            btn.Text = ""
            btn.Size = New Size(AutoScaleCalWidth(CH_WID, staticASFactor), AutoScaleCalHeight(CH_HI, staticASFactor))
            btn.Location = New Point(0, 1)
            btn.Visible = False
        Next
        ' All scale buttons start hidden at the same spot (0, 1) and are placed and shown
        ' elsewhere.
        SplitContainer4.Panel1.Controls.AddRange(BtnSclCH)


        ReDim RadioGrp(GrpCnt - 1)

        For ch = 0 To BtnSclCH.Length - 1
            AddHandler BtnSclCH(ch).Click, AddressOf BtnSclCH_Click
        Next

        ''群切り替えのボタン
        For ch = 0 To RadioGrp.Length - 1
            RadioGrp(ch) = New RadioButton
            With RadioGrp(ch)
                .Appearance = Appearance.Button
                .FlatStyle = FlatStyle.Popup
                .TextAlign = ContentAlignment.MiddleCenter
                .BackColor = SystemColors.Control
                .FlatAppearance.CheckedBackColor = Color.LightSalmon
                .UseVisualStyleBackColor = False
                ' For rectyp 2 the single button takes its name from fSubTrd; otherwise each
                ' button uses its own group entry in fMainTrd.
                If (fLink.rectyp = 2) Then
                    .Text = SetByteToStr(fSubTrd.grp.grpname)
                Else
                    .Text = SetByteToStr(fMainTrd.grp(ch).grpname)
                End If
                ToolTip1.SetToolTip(RadioGrp(ch), .Text)

                ' Buttons sit in one row, each one pixel apart: with a scaled width of 120, x is
                ' 2, 123, 244 and so on.
                .Size = New Size(AutoScaleCalWidth(CH_WID + 50, staticASFactor), AutoScaleCalHeight(22, staticASFactor))
                .Location = New Point(ch * (.Width + 1) + 2, 2)
                .Enabled = True
                .Visible = False
            End With
        Next
        SplitContainer8.Panel1.Controls.AddRange(RadioGrp)
        For ch = 0 To RadioGrp.Length - 1
            AddHandler RadioGrp(ch).Click, AddressOf RadioGrp_CheckedChanged
        Next
    End Sub

    ''' <summary>
    ''' Walks channels 0 to 47. Type 1 adds two visible 70-wide columns, and types 2 and 3 each add
    ''' one visible 70-wide column plus one hidden 100-wide column with an empty header. Any other
    ''' type adds none, so the column count depends on fLink.ch. Headers read, e.g. for i = 4,
    ''' GeneralTbl(0) followed by "5", then the unit in brackets on the next line, then the type's
    ''' label.
    ''' </summary>
    Private Sub dgvInstAddColumn()
        Dim TmpString, TmpString2 As String
        Dim cnt As Integer = 0
        TmpString = ""
        TmpString2 = ""
        For i As Integer = 0 To 47
            With fLink.ch(i)
                '' 共通チャネル設定部分　No. + Number + [単位]
                TmpString = GeneralTbl(0) + (i + 1).ToString() + vbCrLf + "[" + .unit + "]"

                Select Case .typ
                    Case 1
                        TmpString2 = TmpString + vbCrLf + PublicDefine.RecTable(0)

                        AddTextBoxColumn(DgvInst, TmpString2, staticASFactor, 70)
                        cnt += 1
                        TmpString2 = TmpString + vbCrLf + PublicDefine.RecTable(1)

                        AddTextBoxColumn(DgvInst, TmpString2, staticASFactor, 70)
                        cnt += 1
                    Case 2
                        TmpString2 = TmpString + vbCrLf + PublicDefine.RecTable(2)
                        AddTextBoxColumn(DgvInst, TmpString2, staticASFactor, 70)
                        cnt += 1
                        TmpString2 = ""
                        AddTextBoxColumn(DgvInst, TmpString2, staticASFactor, 100, False)
                        cnt += 1
                    Case 3
                        TmpString2 = TmpString + vbCrLf + PublicDefine.RecTable(3)
                        AddTextBoxColumn(DgvInst, TmpString2, staticASFactor, 70)
                        cnt += 1
                        ''イベントの場合
                        TmpString2 = ""
                        AddTextBoxColumn(DgvInst, TmpString2, staticASFactor, 100, False)
                        cnt += 1
                End Select
            End With

        Next


    End Sub

    ''' <summary>
    ''' Adds a read-only, unsortable, fixed-width text column whose width is scaled by the given
    ''' factor; bval False hides it.
    ''' </summary>
    Private Sub AddTextBoxColumn(ByVal dgv As DataGridView, ByVal title As String, ByVal sASFactor As SizeF, _
                                 Optional ByVal wid As Integer = 100, Optional ByVal bval As Boolean = True)
        Dim colm As New DataGridViewTextBoxColumn

        colm.HeaderText = title
        colm.ReadOnly = True
        colm.Frozen = False
        With colm
            .DefaultCellStyle.BackColor = Color.White
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Resizable = DataGridViewTriState.False
            .SortMode = DataGridViewColumnSortMode.NotSortable
            .HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Width = AutoScaleCalWidth(wid, sASFactor)
            .Visible = bval
        End With

        dgv.Columns.Add(colm)
    End Sub

    ''Secモードでの現在値行の追加
    Private Sub dgvCurRowAdd()

        ' Empties DgvCur and rebuilds three rows of four slots, twelve channel slots in all, from
        ' tagdat for the current group. Each slot uses three cells: a check, the tag number and an
        ' empty value. The slot index is row * 4 + column, e.g. row 1, column 2 is slot 6 and uses
        ' cells 6, 7 and 8.
        Dim CellText As String
        Dim rec As DataGridViewRow
        Dim ch, column, row, rowcnt, flgcnt As Integer
        Dim tmpChk As DataGridViewCheckBoxColumn
        Dim tagPoint As DispFmtDef.stTagData
        Dim tbl As DispFmtDef.stDispCh

        ' Removing index 0 Count times empties the grid whatever its size.
        If (DgvCur.Rows.Count > 0) Then
            rowcnt = DgvCur.Rows.Count - 1
            For row = 0 To rowcnt
                DgvCur.Rows.RemoveAt(0)
            Next
        End If
        If SecMode Then
            For column = 0 To 3
                ' The check cells sit at columns 0, 3, 6 and 9, the first cell of each slot.
                tmpChk = DirectCast(DgvCur.Columns(column * 3), DataGridViewCheckBoxColumn)
                tmpChk.ThreeState = False
                tmpChk.FalseValue = 0
            Next
        End If
        Try


            ch = 0
            For row = 0 To 2

                rec = New DataGridViewRow

                rec.CreateCells(DgvCur)
                For column = 0 To 3

                    tagPoint = tagdat(CurGrp, ch)

                    ' tagPoint.ch is 1-based, with 0 meaning the slot is empty; an empty slot gets
                    ' a read-only unchecked cell in control color.
                    If (tagPoint.ch <> 0) Then
                        tbl = fLink.ch(tagPoint.ch - 1)
                        rec.Cells((column * 3) + 0).Value = tagPoint.sts
                        rec.Cells((column * 3) + 0).Style.BackColor = tbl.cl
                        rec.Cells((column * 3) + 0).ReadOnly = False

                        rec.Cells((column * 3) + 1).Value = tbl.tagno
                        rec.Cells((column * 3) + 1).Style.BackColor = tbl.cl
                        rec.Cells((column * 3) + 1).Style.ForeColor = tbl.textcl

                        rec.Cells((column * 3) + 2).Value = ""

                    Else
                        rec.Cells((column * 3) + 0).Value = False
                        rec.Cells((column * 3) + 0).Style.BackColor = SystemColors.Control
                        rec.Cells((column * 3) + 0).ReadOnly = True

                        rec.Cells((column * 3) + 1).Value = ""
                        rec.Cells((column * 3) + 1).Style.BackColor = SystemColors.Control
                        rec.Cells((column * 3) + 1).Style.ForeColor = Color.Black

                        rec.Cells((column * 3) + 2).Value = ""
                    End If
                    ch = ch + 1
                Next
                ' 21 pixels is the 96-DPI base height before scaling.
                rec.Height = 21
                rec.Height = AutoScaleCalHeight(rec.Height, staticASFactor)

                DgvCur.Rows.Add(rec)
                rec.Dispose()
            Next
        Catch exp As Exception
            MsgBoxEx(Me, exp.Message, MsgBoxStyle.Critical, "")
        End Try

    End Sub

#Region "瞬時値　イベント等の表示"
    ''実体。Separateのバグ対応
    Private Sub DispInstData()
        ' Adds INST_MAX hidden rows to DgvInst and sets the page count and page combo from RecCnt.
        Dim i As Integer
        Dim pgcnt As Integer
        Dim rec As DataGridViewRow
        With DgvInst
            ' Layout is suspended so the grid does not re-lay out after each of the INST_MAX row
            ' adds.
            .SuspendLayout()
            For i = 0 To INST_MAX - 1

                rec = New DataGridViewRow
                rec.CreateCells(DgvInst)
                ' 20, not 16: under Mono a cell shows no text unless its whole line fits.
                rec.Height = 20
                rec.Height = AutoScaleCalHeight(rec.Height, staticASFactor)
                .Rows.Add(rec)
                ' Rows start hidden.
                .Rows(i).Visible = False
                rec.Dispose()
            Next
            .ResumeLayout()
        End With

        ' The page count rounds up, e.g. RecCnt 250 with INST_MAX 100 gives 2 full pages plus 1
        ' for the remaining 50, so 3.
        pgcnt = RecCnt \ INST_MAX
        If RecCnt Mod INST_MAX <> 0 Then
            pgcnt += 1
        End If
        LblPage.Text = String.Format("/ {0}", pgcnt)

        ComboPage.Items.Clear()
        ' With no records the label reads "/ 0" and the combo stays empty with nothing selected.
        If pgcnt > 0 Then
            For i = 1 To pgcnt
                ComboPage.Items.Add(i)
            Next
            ComboPage.SelectedIndex = 0
        End If
    End Sub

#End Region


End Class
