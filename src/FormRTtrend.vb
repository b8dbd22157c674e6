' Shows a live trend of one networked recorder, chosen by VmNo, and lets the user start or stop
' monitoring and the device's main and sub recording. GetVMData reads channel, decimal-point, unit
' and group settings over Modbus TCP into gTrendSet. Samples are read from gTrendDat, used as a
' ring of 86400 slots whose pos counts records written, so pos Mod 86400 - 1 is the newest slot.
' Timer1 redraws the view that is showing on each tick: the graph with scale columns and cursor
' grid, the per-group digital tiles, or the all-channel tiles. Timer2 polls recording status, and
' the history tab pages through the ring INST_MAX rows at a time. Every network exchange takes
' gLockObj(VmNo) and shares gSocket(VmNo), and each group's scale order is kept in scaledat so a
' clicked scale can move to the front without changing gTrendSet.
Imports System.Math
Imports System.Net.Sockets
Imports System.Threading
Imports System.Runtime.InteropServices
Public Class FormRTtrend

    Private Const CH_HI As Integer = 27
    ''' <summary>
    ''' Width of a scale button and of one scale column in PicScale. SetScaleObject and DrawPicScale
    ''' both step by this value, so button j has the same horizontal offset as scale column j.
    ''' </summary>
    Private Const CH_WID As Integer = 60
    ''' <summary>
    ''' Blank margin in pixels above and below the plot area. Grid, scale and trace all map the
    ''' range onto Height - 20 pixels, starting GRH_MRG above the bottom. DrawPicGraph also divides
    ''' by it to set the horizontal scroll step.
    ''' </summary>
    Private Const GRH_MRG As Integer = 10
    ''' <summary>
    ''' Rows per page on the history tab. dgvInstAddColumn creates exactly this many hidden rows,
    ''' and ComboPage_SelectedIndexChanged fills at most this many.
    ''' </summary>
    Private Const INST_MAX As Integer = 1000

    Private Const VAL_REC As UShort = &HAA01
    Private Const VAL_STOP As UShort = &HAA00

    Public zoomX As Single
    ''' <summary>
    ''' Fraction of a channel's full range that the vertical axis shows. At 1 the range functions
    ''' return rngL..rngH whatever the vertical scroll position.
    ''' </summary>
    Public zoomY As Single
    ''' <summary>
    ''' Index of the device this form shows. It selects the entries of gSetup, gTrendSet, gTrendDat,
    ''' gSocket and gLockObj used throughout, so it must be set before the form loads.
    ''' </summary>
    Public VmNo As Integer

    ''' <summary>
    ''' Stays 0 until FormRTtrend_Load has finished. The resize handlers and DgvCur_CellValueChanged
    ''' do nothing while it is 0, so events raised while controls are being built do not touch
    ''' arrays that are not yet filled.
    ''' </summary>
    Private flg As Integer = 0
    ''' <summary>
    ''' Date style code passed to every DateFmtConv call. It is read from the settings file and is 0
    ''' when that setting is missing or not a number.
    ''' </summary>
    Private DateFmt As Integer
    ''' <summary>
    ''' Number of scales in the current group whose sts is 1, recounted by SetScaleObject.
    ''' DrawPicScale draws nothing when it is 0 and uses it to place each column counted from the
    ''' right.
    ''' </summary>
    Private ScaleCnt As Integer = 0
    Private GrpCnt As Integer
    ''' <summary>
    ''' Group shown on the graph and digital views, 0 to 5. TabGrp_SelectedIndexChanged sets it from
    ''' the position of the selected page in Tp.
    ''' </summary>
    Private CurGrp As Integer
    ''' <summary>
    ''' For each group (first index 0-5) and scale slot (0-11), a copy of gTrendSet's scale entry.
    ''' SetGrpData and GetGrpInfo copy the entries in slot order. BtnSclCH_Click rewrites the row
    ''' for CurGrp so the chosen scale comes first, and that order decides which scale sits
    ''' rightmost, which channel sets the grid and the order in which traces are drawn.
    ''' </summary>
    Private scaledat(5, 11) As DispFmtDef.stTagData
    ''' <summary>
    ''' Number of records in the visible time window, set by ComboSpan_SelectedIndexChanged from the
    ''' chosen span and the sampling cycle.
    ''' </summary>
    Private dspCnt As Integer
    Private RecCnt As Integer
    ''' <summary>
    ''' Counts channel settings that GetChInfo has read successfully.
    ''' </summary>
    Private UseCh As Integer

    Private MouseFlg As Boolean

    ''' <summary>
    ''' Last values DispRecBtn read for the device's main and sub recording status. A value of 1
    ''' means recording and makes DrawRecSts blink that lamp.
    ''' </summary>
    Private StsRecMain As UShort
    Private StsRecSub As UShort

    ''' <summary>
    ''' Plot background colour, taken from the settings file. It is white when the setting is
    ''' missing or cannot be parsed.
    ''' </summary>
    Private OPT_BG_CL As Color
    ''' <summary>
    ''' Grid line colour used by DrawGridY and DrawGraphTime, taken from the settings file. It is
    ''' silver when the setting is missing or cannot be parsed.
    ''' </summary>
    Private OPT_GRID_CL As Color


    ''' <summary>
    ''' Twelve scale buttons, one for each visible scale of the current group. Each button's Tag
    ''' holds the scale's idx so BtnSclCH_Click can find the slot.
    ''' </summary>
    Private BtnSclCH() As Button
    ''' <summary>
    ''' Twelve digital tiles for the current group's channels. SetDigitalObject labels them and
    ''' DispDigital fills them, both in slot order.
    ''' </summary>
    Private UcDigi() As UcDigital
    ''' <summary>
    ''' Forty-eight tiles for the all-channel tab, one for each recorded channel in channel order.
    ''' </summary>
    Private UcDigiAll() As UcDigital2
    ''' <summary>
    ''' Tab pages for groups 0-5, indexed by group number. SetGrpData adds a page to TabGrp only
    ''' when its group is enabled.
    ''' </summary>
    Private Tp() As TabPage
    '-------------------------------------------------------------------------------
    '　コンストラクタ
    '-------------------------------------------------------------------------------
    Public Sub New()
        ' Set before InitializeComponent so that the localised resources loaded by the designer
        ' code come from gCulture.
        System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(gCulture)
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
    End Sub
    '-------------------------------------------------------------------------------
    '　フォームブラシュ処理
    '-------------------------------------------------------------------------------
    Private Sub FormRTtrend_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Activated
    End Sub
    '-------------------------------------------------------------------------------
    '　フォームロード処理
    '-------------------------------------------------------------------------------
    Private Sub FormRTtrend_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sText As String

        ' Colours and date format must be read before the background colour is applied below.
        Call ReadXmlCommon()

        sText = GetTabName(VmNo)
        Me.Text = String.Format("{0} - {1}", Me.Text, sText)

        '表示グループ(タブ)の初期化
        CurGrp = 0

        '拡大率
        zoomX = 1
        zoomY = 1
        MouseFlg = False

        PicGraph.BackColor = OPT_BG_CL

        ' The tab pages must be collected before SetGrpData can add them. CreateButton builds the
        ' dynamic controls that the later view setup fills.
        Tp = GetControlArrayByName(Me, "Tp")
        Call CreateButton()

        '周期表示
        sText = GetXmlMsg(gCulture, "trd", 1)
        ' The status strip shows the sampling cycle of this device's setup.
        TslCyc.Text = String.Format(sText, gSetup(VmNo).cyc)

        ' The span choices arrive as one comma-separated localised message. If the list cannot be
        ' filled, the error is ignored.
        Dim cno() As String = Split(GetXmlMsg(gCulture, "trd", 5), ",")
        Try
            ComboSpan.Items.Clear()
            ComboSpan.Items.AddRange(cno)
        Catch ex As Exception
        End Try
        cno = Nothing
        ' Setting the index raises ComboSpan_SelectedIndexChanged, which computes dspCnt before
        ' anything is drawn.
        ComboSpan.SelectedIndex = 1

        ' When monitoring is already on for this device, the tabs, the history grid and the
        ' refresh timer are set up here; otherwise BtnStart_Click does it.
        If gTrendSet(VmNo).MonFlg Then
            Call SetGrpData()
            Call dgvInstAddColumn()
            Timer1.Enabled = True
        End If

        ' Clicking the Graph option builds the current view through RadioGraph_CheckedChanged,
        ' which needs the tab pages added above.
        RadioGraph.PerformClick()

        If gTrendSet(VmNo).MonFlg Then
            BtnStart.Enabled = False
            BtnStop.Enabled = True
        Else
            BtnStart.Enabled = True
            BtnStop.Enabled = False
        End If

        ' Reads the recording state once now; Timer2 keeps it current afterwards.
        Call DispRecBtn()
        Timer2.Enabled = True

        ' Only from this point on do resize and check-box events run their handlers.
        flg = 1

    End Sub
    '-------------------------------------------------------------------------------
    '　初期データ読込処理
    '-------------------------------------------------------------------------------
    Private Sub ReadXmlCommon()
        Dim xmlOpt As New Xml.XmlDocument
        Dim elm As Xml.XmlNode

        ' External resources referenced from the settings file are not resolved while loading.
        xmlOpt.XmlResolver = Nothing
        ' Load is outside the Try blocks, so a missing or malformed settings file throws to the
        ' caller. Only a missing or unparsable node falls back to its default.
        xmlOpt.Load(FXML_SETING)

        ' SelectSingleNode returns Nothing for a missing node. The exception that follows, or a
        ' colour that FromHtml cannot parse, selects the default in the Catch.
        Try
            elm = xmlOpt.SelectSingleNode("/data/bgcolor")
            OPT_BG_CL = ColorTranslator.FromHtml(elm.InnerText)
        Catch ex As Exception
            OPT_BG_CL = Color.White
        End Try

        Try
            elm = xmlOpt.SelectSingleNode("/data/gridcolor")
            OPT_GRID_CL = ColorTranslator.FromHtml(elm.InnerText)
        Catch ex As Exception
            OPT_GRID_CL = Color.Silver
        End Try
        Try
            elm = xmlOpt.SelectSingleNode("/data/fmt")
            ' InnerText is converted to an Integer implicitly; text that is not a number raises an
            ' exception and gives 0.
            DateFmt = elm.InnerText
        Catch ex As Exception
            DateFmt = 0
        End Try
    End Sub
    '-------------------------------------------------------------------------------
    '　ボタン作成処理
    '-------------------------------------------------------------------------------
    Private Sub CreateButton()
        Dim i As Integer

        ' Indexes 0 to 11 give one button for each of the twelve scale slots a group can have.
        ' SetScaleObject places and shows them.
        ReDim BtnSclCH(11)

        For i = 0 To BtnSclCH.Length - 1
            BtnSclCH(i) = New System.Windows.Forms.Button
            With BtnSclCH(i)
                .BackColor = SystemColors.Control
                .Text = ""
                .Size = New Size(CH_WID, CH_HI)
                .Location = New Point(0, 1)
                .Visible = False
            End With
        Next

        ' The buttons live in PnlGraph, so they move with the graph panel when it is re-parented
        ' to another tab page.
        PnlGraph.Controls.AddRange(BtnSclCH)

        For i = 0 To BtnSclCH.Length - 1
            ' All twelve buttons share one handler, which tells them apart by comparing sender.
            AddHandler BtnSclCH(i).Click, AddressOf BtnSclCH_Click
        Next

        '数値表示
        ReDim UcDigi(11)

        ' Twelve digital tiles, one per scale slot. SetTileDigital sets their positions and
        ' SetDigitalObject decides which are visible.
        For i = 0 To UcDigi.Length - 1
            UcDigi(i) = New UcDigital
            With UcDigi(i)
                .Size = New Size(240, 140)
                .Location = New Point(0, 0)
                .Visible = True
            End With
        Next
        PnlDigi.Controls.AddRange(UcDigi)

        '全表示
        ReDim UcDigiAll(47)

        ' Forty-eight all-channel tiles, one per possible channel. They stay hidden until
        ' TabGrp_SelectedIndexChanged assigns them a channel.
        For i = 0 To UcDigiAll.Length - 1
            UcDigiAll(i) = New UcDigital2
            With UcDigiAll(i)
                .Size = New Size(240, 44)
                .Location = New Point(0, 0)
                .Visible = False
            End With
        Next
        PnlDigiAll.Controls.AddRange(UcDigiAll)

    End Sub
    '-------------------------------------------------------------------------------
    '　カーソルDGVに行を追加
    '-------------------------------------------------------------------------------
    Private Sub dgvCurRowAdd()
        Dim col As Integer
        Dim row As Integer
        Dim rdat As DataGridViewRow
        Dim ch As Integer
        Dim i As Integer

        ' Rebuilds the cursor grid from gTrendSet rather than scaledat, so it shows scales in slot
        ' order. The grid has three rows of four slots, with slot i = row * 4 + col. Each slot
        ' uses column col*3 for the check box, col*3+1 for the tag and col*3+2 for the value that
        ' DispCursolData fills.
        DgvCur.Rows.Clear()

        Try
            i = 0
            For row = 0 To 2
                rdat = New DataGridViewRow()
                rdat.CreateCells(DgvCur)

                For col = 0 To 3
                    ' ch is 1-based and 0 marks an empty slot. An empty slot gets a blank,
                    ' read-only check cell so it cannot be ticked.
                    ch = gTrendSet(VmNo).Grp(CurGrp).scl(i).ch
                    If ch <> 0 Then
                        With gTrendSet(VmNo)
                            ' The check box shows the slot's sts and can be edited;
                            ' DgvCur_CellValueChanged writes edits back to gTrendSet.
                            rdat.Cells(col * 3 + 0).Value = .Grp(CurGrp).scl(i).sts
                            rdat.Cells(col * 3 + 0).Style.BackColor = .Ch(ch - 1).cl
                        End With
                        rdat.Cells(col * 3 + 0).ReadOnly = False

                        rdat.Cells(col * 3 + 1).Value = gTrendSet(VmNo).Ch(ch - 1).tagno
                        rdat.Cells(col * 3 + 1).Style.BackColor = gTrendSet(VmNo).Ch(ch - 1).cl
                        rdat.Cells(col * 3 + 1).Style.ForeColor = gTrendSet(VmNo).Ch(ch - 1).textcl

                        rdat.Cells(col * 3 + 2).Value = ""
                    Else
                        rdat.Cells(col * 3 + 0).Value = False
                        rdat.Cells(col * 3 + 0).Style.BackColor = SystemColors.Control
                        rdat.Cells(col * 3 + 0).ReadOnly = True

                        rdat.Cells(col * 3 + 1).Value = ""
                        rdat.Cells(col * 3 + 1).Style.BackColor = SystemColors.Control
                        rdat.Cells(col * 3 + 1).Style.ForeColor = Color.Black
                        rdat.Cells(col * 3 + 2).Value = ""
                    End If
                    i += 1
                Next
                rdat.Height = 20
                DgvCur.Rows.Add(rdat)
                rdat.Dispose()
            Next

        Catch ex As Exception
            PublicModule.MsgBoxEx(Me, ex.Message, MsgBoxStyle.Critical, "")
        End Try
    End Sub
    '-------------------------------------------------------------------------------
    '　DGVに列(テキストボックス)を追加する
    '-------------------------------------------------------------------------------
    Private Sub AddTextBoxColumn(ByVal dgv As DataGridView, ByVal title As String, Optional ByVal wid As Integer = 100, Optional ByVal bval As Boolean = True)
        '列を追加する
        Dim Col1 As New DataGridViewTextBoxColumn()
        ' Builds a read-only, fixed-width, unsortable text column with centred header and cells,
        ' and appends it to dgv. bval only controls whether the column is visible.
        Col1.HeaderText = title
        Col1.ReadOnly = True
        Col1.Frozen = False
        With Col1
            .DefaultCellStyle.BackColor = Color.White
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Resizable = DataGridViewTriState.False
            .SortMode = DataGridViewColumnSortMode.NotSortable
            .HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Width = wid
            .Visible = bval
        End With
        dgv.Columns.Add(Col1)
    End Sub
    '-------------------------------------------------------------------------------
    '　スケールボタン、パネルの設定
    '-------------------------------------------------------------------------------
    Private Sub SetScaleObject()
        Dim i As Integer
        Dim j As Integer
        Dim ch As Integer

        Try
            ' The first pass counts visible scales (sts 1) and hides every button, so buttons left
            ' over from a group with more scales do not stay on screen.
            ScaleCnt = 0
            For i = 0 To 11
                If (scaledat(CurGrp, i).sts = 1) Then ScaleCnt += 1
                BtnSclCH(i).Visible = False
            Next

            j = 0
            ' The second pass gives the j-th visible scale to button j and places it from the
            ' right. With three visible scales, j = 0 goes to Left 120, j = 1 to 60 and j = 2 to
            ' 0, so the first visible entry in scaledat sits next to the graph.
            For i = 0 To 11
                If scaledat(CurGrp, i).sts = 1 Then
                    ch = scaledat(CurGrp, i).ch - 1
                    With BtnSclCH(j)
                        ' Tag carries the scale number idx (1-12), which BtnSclCH_Click converts
                        ' back to a slot index.
                        .Tag = scaledat(CurGrp, i).idx
                        .Text = GeneralTbl(0) & (ch + 1).ToString("00")
                        .ForeColor = gTrendSet(VmNo).Ch(ch).textcl
                        .BackColor = gTrendSet(VmNo).Ch(ch).cl
                        ToolTip1.SetToolTip(BtnSclCH(j), gTrendSet(VmNo).Ch(ch).tagno)
                        .Left = CH_WID * (ScaleCnt - j - 1)
                        .Visible = True
                    End With
                    j += 1
                End If
            Next

            ' The scale panel is exactly one column wide per visible scale. ContainerResize then
            ' moves the graph so it starts right of the panel.
            PnlScale.Width = CH_WID * ScaleCnt
            Call ContainerResize()

        Catch ex As Exception
            PublicModule.MsgBoxEx(Me, ex.Message, MsgBoxStyle.Critical, "")
        End Try
    End Sub
    '-------------------------------------------------------------------------------
    '　数値表示パネルの設定
    '-------------------------------------------------------------------------------
    Private Sub SetDigitalObject()
        Dim i As Integer
        Dim j As Integer
        Dim ch As Integer
        Dim cnt As Integer = 0

        Try
            ' Reads gTrendSet's slot order rather than scaledat, so tiles keep slot order after
            ' scales are reordered. Every tile is hidden first. Then the j-th filled slot (ch > 0)
            ' labels tile j, which is the same index DispDigital later writes that channel's value
            ' to.
            cnt = 0
            For i = 0 To 11
                If gTrendSet(VmNo).Grp(CurGrp).scl(i).ch > 0 Then
                    cnt += 1
                End If
                UcDigi(i).Visible = False
            Next

            j = 0
            For i = 0 To 11
                ch = gTrendSet(VmNo).Grp(CurGrp).scl(i).ch
                If ch > 0 Then
                    With UcDigi(j)
                        .ch = String.Format("{0}{1}", GeneralTbl(5), ch)
                        .tagname = gTrendSet(VmNo).Ch(ch - 1).tagno
                        .unit = gTrendSet(VmNo).Ch(ch - 1).unit
                        .Visible = True
                        j += 1
                    End With
                End If
            Next

        Catch ex As Exception
            PublicModule.MsgBoxEx(Me, ex.Message, MsgBoxStyle.Critical, "")
        End Try
    End Sub
    '-------------------------------------------------------------------------------
    '　履歴データを表示するDGVの初期設定
    '-------------------------------------------------------------------------------
    Private Sub dgvInstAddColumn()
        Dim i As Integer
        Dim cnt As Integer = 0
        Dim tag As String = ""

        ' Removes every column except the first, which holds the record time, and every row.
        ' Calling this again after a restart therefore rebuilds the grid for the newly read
        ' channels.
        For i = DgvInst.Columns.Count - 1 To 1 Step -1
            DgvInst.Columns.RemoveAt(i)
        Next
        For i = DgvInst.Rows.Count - 1 To 0 Step -1
            DgvInst.Rows.RemoveAt(i)
        Next

        ' Adds one column for each channel whose typ is non-zero, in channel order, captioned with
        ' the channel number and its unit on two lines. ComboPage_SelectedIndexChanged fills the
        ' columns in the same order.
        For i = 0 To 47
            With gTrendSet(VmNo).Ch(i)
                If .typ <> 0 Then
                    tag = GeneralTbl(0) & (i + 1).ToString & vbNewLine & "[" & .unit & "]"
                    Call AddTextBoxColumn(DgvInst, tag, 70, True)
                    cnt += 1
                End If
            End With
        Next

        With DgvInst
            ' INST_MAX empty rows are created once, with layout suspended, and kept hidden. Paging
            ' only rewrites cell values and toggles Visible.
            .SuspendLayout()
            Dim rdat As DataGridViewRow
            For i = 0 To INST_MAX - 1
                rdat = New DataGridViewRow()
                rdat.CreateCells(DgvInst)
                rdat.Height = 20
                .Rows.Add(rdat)
                .Rows(i).Visible = False
                rdat.Dispose()
            Next
            .ResumeLayout()
        End With

    End Sub
    '-------------------------------------------------------------------------------
    '　タブに表示するグループの設定
    '-------------------------------------------------------------------------------
    Private Sub SetGrpData()
        Dim i As Integer
        Dim j As Integer

        ' Clears all pages, then adds the pages of groups whose flg is 1 in group order. The
        ' digital and history pages are added after them, so here they always come last.
        TabGrp.TabPages.Clear()

        For i = 0 To 5
            With gTrendSet(VmNo).Grp(i)
                If .flg = 1 Then
                    Tp(i).Text = .gname
                    TabGrp.TabPages.Add(Tp(i))
                End If
                ' Copies every group's scales, enabled or not, into scaledat in slot order, which
                ' discards any reordering done with the scale buttons.
                For j = 0 To 11
                    scaledat(i, j) = .scl(j)
                Next
            End With
        Next

        TabGrp.TabPages.Add(TpDigital)
        TabGrp.TabPages.Add(TpInst)

    End Sub
    '-------------------------------------------------------------------------------
    '　コンテナサイズ変更処理
    '-------------------------------------------------------------------------------
    Private Sub ContainerResize()
        Try
            ' A DgvCur narrower than 883 pixels gets a taller cursor box (98 instead of 81). Every
            ' height below is derived from this value, so it must be set first.
            If DgvCur.Width < 883 Then
                GrpCur.Height = 98
            Else
                GrpCur.Height = 81
            End If

            ' The scale panel fills the space from its own top down to the cursor box, less the
            ' margin.
            PnlScale.Height = PnlGraph.Height - PnlScale.Top - GrpCur.Height - GRH_MRG
            '描画パネル
            PicGraph.Left = PnlScale.Left + PnlScale.Width
            ' The plot starts right of the scale panel and leaves 28 pixels on the right, where
            ' SBarY is placed just after it. Its height is PicScale's height less the time strip,
            ' so the scale image, which is drawn using PicGraph.Height, lines up with the plot.
            PicGraph.Width = PnlGraph.Width - PicGraph.Left - 28
            PicGraph.Height = PicScale.Height - PnlTime.Height

            ' The icon strip and the time strip share the plot's left edge and width, so time
            ' labels sit under their grid lines.
            PicIcon.Left = PicGraph.Left
            PicIcon.Width = PicGraph.Width

            PnlTime.Left = PicGraph.Left
            PnlTime.Width = PicGraph.Width

            SBarY.Height = PicGraph.Height
            SBarY.Left = PicGraph.Left + PicGraph.Width + 1

            '表示パネル
            PnlTime.Top = PicGraph.Top + PicGraph.Height + 1
            PnlTime.Width = PicGraph.Width
        Catch ex As Exception
            PublicModule.MsgBoxEx(Me, ex.Message, MsgBoxStyle.Critical, "")
        End Try
    End Sub
    '-------------------------------------------------------------------------------
    '　描画パネルのリサイズイベント
    '-------------------------------------------------------------------------------
    Private Sub PnlGraph_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PnlGraph.Resize
        ' Ignored until loading has finished. The panel is redrawn only while monitoring is on,
        ' because drawing reads the ring data.
        If flg = 1 Then
            Call ContainerResize()
            If gTrendSet(VmNo).MonFlg Then
                Call DrawPicScale()
                Call DrawPicGraph()
            End If
        End If
    End Sub
    '-------------------------------------------------------------------------------
    '　全表示パネルのリサイズイベント
    '-------------------------------------------------------------------------------
    Private Sub PnlDigiAll_SizeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PnlDigiAll.SizeChanged
        If flg = 1 Then
            With PnlDigiAll
                .SuspendLayout()
                Dim idx As Integer = 0
                Dim w As Integer = UcDigiAll(0).Width
                Dim h As Integer = UcDigiAll(0).Height
                ' Lays tiles out row by row, in as many columns as the panel width holds (at least
                ' one), with a one-pixel gap. For example, width 500 and tile width 240 give 2
                ' columns, so tile 3 goes to Left 241 and Top 45 (tile height 44 plus one gap).
                ' Hidden tiles take positions too.
                Dim col As Integer = .Width \ w
                Dim row As Integer
                If col < 1 Then
                    col = 1
                End If
                row = UcDigiAll.Length \ col
                If (UcDigiAll.Length Mod col) <> 0 Then
                    row += 1
                End If

                For Each dp As UcDigital2 In UcDigiAll
                    dp.Left = ((idx Mod col) * w) + (idx Mod col)
                    dp.Top = ((idx \ col) * h) + (idx \ col)
                    idx += 1
                Next
                .ResumeLayout()
            End With
        End If
    End Sub
    '-------------------------------------------------------------------------------
    '　数値表示パネルのリサイズイベント
    '-------------------------------------------------------------------------------
    Private Sub PnlDigi_SizeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PnlDigi.SizeChanged
        Call SetTileDigital()
    End Sub
    Private Sub SetTileDigital()
        ' Uses the same grid layout as PnlDigiAll_SizeChanged for the twelve group tiles. Width
        ' 500 gives 2 columns of 240 by 140, so tile 3 lands at Left 241, Top 141. The tiles
        ' SetDigitalObject shows are contiguous from index 0, so they fill the grid from the top
        ' left.
        If flg = 1 Then
            Dim idx As Integer = 0
            Dim w As Integer = UcDigi(0).Width
            Dim h As Integer = UcDigi(0).Height
            Dim col As Integer = PnlDigi.Width \ w
            Dim row As Integer
            If col < 1 Then
                col = 1
            End If
            row = UcDigi.Length \ col
            If (UcDigi.Length Mod col) <> 0 Then
                row += 1
            End If

            PnlDigi.SuspendLayout()
            For Each dp As UcDigital In UcDigi
                dp.Left = ((idx Mod col) * w) + (idx Mod col)
                dp.Top = ((idx \ col) * h) + (idx \ col)
                idx += 1
            Next
            PnlDigi.ResumeLayout()
        End If
    End Sub
    '-------------------------------------------------------------------------------
    '　ヘッダエリアと目盛りエリアの描画処理
    '-------------------------------------------------------------------------------
    Private Sub DrawPicScale()
        Dim i As Integer
        Dim cno As Integer
        Dim hno As Integer
        Dim si As Integer = 0
        Dim ch As Integer
        Dim lxrng As Single, lyrng As Single
        Dim strDat As String
        Dim gly As Single, glysp As Integer, glx As Single
        Dim y As Integer
        Dim hltmp As Single
        Dim w As Single
        Dim pHT As Single

        ' Draws one column per visible scale into a new bitmap for PicScale. Columns run right to
        ' left in scaledat order: scale si occupies x from (ScaleCnt - 1 - si) * CH_WID, and its
        ' axis line is 5 pixels left of the column's right edge.
        Dim pn As Pen = New Pen(Color.Black)
        Dim fnt As Font = New Font("ＭＳ ゴシック", 9)

        ' With no visible scale the previous image is left unchanged.
        If ScaleCnt = 0 Then
            fnt.Dispose()
            pn.Dispose()
            Exit Sub
        End If

        With PicScale
            .SuspendLayout()
            .Image = New Bitmap(.Width, .Height)
            Dim g As Graphics = Graphics.FromImage(.Image)

            Try
                For i = 0 To 11
                    If (scaledat(CurGrp, i).sts = 1) Then
                        ch = scaledat(CurGrp, i).ch - 1

                        With gTrendSet(VmNo).Ch(ch)
                            pn.Color = .cl

                            ' For example, with three visible scales si = 0 draws its axis at x =
                            ' 175 and its labels from x = 121.
                            lxrng = (ScaleCnt - si) * CH_WID - 5
                            glx = lxrng
                            gly = GRH_MRG
                            ' pHT starts at the bottom of the plot area and then follows the last
                            ' labelled height, so each tick label is checked against the one drawn
                            ' below it.
                            pHT = PicGraph.Height - GRH_MRG

                            g.DrawLine(pn, lxrng, gly, glx, pHT)
                            lxrng = glx - 11

                            ' Unlike GetRangeLo and GetRangeHi, GetScaleLo and GetScaleHi convert
                            ' the range of channels whose burnout is 129 or more, so label values
                            ' follow that conversion. The label text comes from ChDatCnv with the
                            ' channel's decimal position.
                            cno = GetScaleLo(ch)
                            strDat = Trim(ChDatCnv(cno, .dpt))
                            g.DrawLine(pn, lxrng, pHT, glx, pHT)
                            g.DrawString(strDat.PadLeft(6), fnt, Brushes.Black, (ScaleCnt - 1 - si) * CH_WID + 1, pHT - 5)

                            lxrng = glx - 11
                            hno = GetScaleHi(ch, cno)
                            strDat = Trim(ChDatCnv(hno, .dpt))
                            g.DrawLine(pn, lxrng, gly, glx, gly)
                            g.DrawString(strDat.PadLeft(6), fnt, Brushes.Black, (ScaleCnt - 1 - si) * CH_WID + 1, gly - 5)

                            w = (PicGraph.Height - 20) / (hno - cno)
                            hltmp = PicGraph.Height - GRH_MRG

                            ' The first tick is the next multiple of the grid step above Lo,
                            ' worked out exactly as in DrawGridY. Ticks stop before Hi, whose
                            ' label is drawn separately at the top.
                            glysp = GetGridYSpan(cno, hno, gTrendSet(VmNo).Ch(ch))
                            y = cno \ glysp
                            If cno < 0 Then
                                y = y * glysp
                            Else
                                y = (y + 1) * glysp
                            End If
                            lxrng = glx - 7
                            Do Until y >= hno
                                lyrng = hltmp - (y - cno) * w
                                strDat = Trim(ChDatCnv(y, .dpt))
                                g.DrawLine(pn, lxrng, lyrng, glx, lyrng)
                                ' A tick gets a label only if it is more than 13 pixels below the
                                ' top label and more than 13 pixels above the last label drawn.
                                ' For example, with the top at 10 and the previous label at y =
                                ' 300, a tick at y = 290 gets its line but no text, because 295 is
                                ' not below 292.
                                If gly + 5 + 3 < lyrng - 5 And lyrng + 5 < pHT - 5 - 3 Then
                                    g.DrawString(strDat.PadLeft(6), fnt, Brushes.Black, (ScaleCnt - 1 - si) * CH_WID + 1, lyrng - 5)
                                    pHT = lyrng
                                End If
                                y += glysp
                            Loop

                            ' The unit, in brackets, is roughly centred under its column on the
                            ' basis of 9 pixels per character. "[mV]" has 4 characters, which
                            ' gives an offset of (60 - 36) / 2 = 12.
                            strDat = "[" & .unit & "]"
                            lxrng = (ScaleCnt - 1 - si) * CH_WID + ((CH_WID - strDat.Length * 9) / 2)
                            gly = PicGraph.Height
                            g.DrawString(strDat, fnt, Brushes.Black, lxrng, gly)

                        End With
                        si += 1
                    End If

                Next

            Catch ex As Exception
                PublicModule.MsgBoxEx(Me, ex.Message, MsgBoxStyle.Critical, "")
            End Try
            g.Dispose()
            pn.Dispose()

            .ResumeLayout()
        End With
    End Sub
    '-------------------------------------------------------------------------------
    '　トレンドグラフの描画処理
    '-------------------------------------------------------------------------------
    Private Sub DrawPicGraph()

        Dim i As Integer
        Dim ch As Integer
        Dim g As Graphics
        Dim g2 As Graphics
        Dim g3 As Graphics
        Dim spos As Long
        Dim epos As Long

        With PicGraph
            .SuspendLayout()
            With PicIcon
                .SuspendLayout()
            End With
            With PicTime
                .SuspendLayout()
            End With

            ' Fresh bitmaps for the plot, the icon strip and the time strip are made on every
            ' call, sized to their boxes, so a resize takes effect on the next draw.
            .Image = New Bitmap(.Width, .Height)
            g = Graphics.FromImage(.Image)
            PicIcon.Image = New Bitmap(PicIcon.Width, PicIcon.Height)
            g2 = Graphics.FromImage(PicIcon.Image)
            PicTime.Image = New Bitmap(PicTime.Width, PicTime.Height)
            g3 = Graphics.FromImage(PicTime.Image)

            ' spos is the newest slot shown (right edge) and epos the oldest (left edge); both are
            ' moved back by the horizontal scroll position.
            spos = GetStartPos(dspCnt)
            epos = GetEndPos(spos, dspCnt)
            Try
                ' When more records exist than fit the window (counting at most 86400), the scroll
                ' bar covers the surplus. For example, 5000 records and a 900-record window give
                ' bdat 4100 and a step of 410, so Maximum becomes 4509. Because a scroll bar's
                ' value reaches at most Maximum - LargeChange + 1, the furthest scroll is exactly
                ' 4100 records back.
                If Min(gTrendDat(VmNo).pos, 86400) > dspCnt Then
                    Dim bdat As Integer
                    bdat = Min(gTrendDat(VmNo).pos, 86400) - dspCnt
                    Dim tacnt As Integer = Max(1, bdat \ GRH_MRG)
                    SBarX.Maximum = bdat + tacnt - 1
                    SBarX.LargeChange = tacnt       ' 何秒分スクロールさせるか。
                Else
                    ' When everything fits on screen the bar has no range, and GetStartPos then
                    ' ignores its value.
                    SBarX.Maximum = 0
                End If
                ' Horizontal grid lines follow only the first visible scale in scaledat, which is
                ' why clicking a scale button changes the grid.
                For i = 0 To 11
                    If scaledat(CurGrp, i).sts = 1 Then
                        ch = scaledat(CurGrp, i).ch - 1

                        Dim cno As Integer
                        cno = GetRangeLo(ch)
                        Call DrawGridY(g, ch, cno, GetRangeHi(ch, cno))
                        Exit For
                    End If
                Next

                ' The time axis is drawn before the traces, so its grid lines lie beneath them.
                Call DrawGraphTime(g, g3, spos, epos, dspCnt)

                ' Traces are drawn for slots whose sts is 0 or 1, in scaledat order, so later
                ' traces cover earlier ones. Empty slots have ch 0, which reaches DrawGraphAvgInst
                ' as cno -1 and is rejected there.
                For i = 0 To 11
                    With scaledat(CurGrp, i)
                        If .sts = 1 Or .sts = 0 Then
                            Call DrawGraphAvgInst(g, .ch - 1, dspCnt, spos)
                        End If
                    End With
                Next

            Catch
            End Try
            With PicTime
                .ResumeLayout()
            End With
            With PicIcon
                .ResumeLayout()
            End With
            .ResumeLayout()
            ' Refresh repaints the boxes now instead of waiting for the next paint message.
            PicTime.Refresh()
            PicIcon.Refresh()
            PicGraph.Refresh()
            GrpCur.Refresh()
            g.Dispose()
        End With
        g2.Dispose()
        g3.Dispose()
    End Sub
    '-------------------------------------------------------------------------------
    '　時間軸の描画処理
    '-------------------------------------------------------------------------------
    Private Sub DrawGraphTime(ByVal g As Graphics, ByVal gtime As Graphics, ByVal st As Integer, ByVal ed As Integer, ByVal dcnt As Integer)
        Dim i As Integer
        Dim j As Integer
        Dim sttime As Date
        Dim edtime As Date
        Dim mtime As Date
        Dim ttime As Date

        Dim tps As Single
        Dim xx As Integer
        Dim st_x As Integer

        Dim lstp As Integer

        Dim sval As Long
        Dim strTmp As String

        Dim pn As Pen = New Pen(OPT_GRID_CL)
        Dim fnt As Font = New Font("ＭＳ ゴシック", 9)

        Try
            ' w is the pixel width of a date label. It serves both as a label width and as the
            ' unit of spacing between tick labels.
            Dim sizeFnt As SizeF = g.MeasureString("XXXX/XX/XX", fnt)
            Dim w As Integer = CInt(sizeFnt.Width)

            ' st is the newest slot and ed the oldest, so sttime is the time at the right edge and
            ' edtime the time at the left edge.
            With gTrendDat(VmNo)
                sttime = .rt.rcd(st).rectime
                edtime = .rt.rcd(ed).rectime
            End With
            '軸の描画
            If dcnt > gTrendDat(VmNo).pos Then
                ' With fewer records than the window holds, data fills only the right part of the
                ' plot, and a vertical line marks where it begins. For example, width 800, a
                ' 900-record window and 451 records give st_x = 800 * (1 - 450 / 899), about 400.
                st_x = CInt(PicGraph.Width * (1 - (Min(gTrendDat(VmNo).pos, CLng(gTrendDat(VmNo).rt.rcd.Length)) - 1) / (dcnt - 1)))
                g.DrawLine(pn, st_x, 0, st_x, PicGraph.Height)
            Else
                st_x = 0
            End If
            'タイムスケール
            With gtime
                ' The newest time and date are right-aligned on two lines. The oldest are drawn at
                ' st_x only when they end at least one label width short of the right-hand pair.
                strTmp = Format(sttime, FMT_TIME)
                sizeFnt = g.MeasureString(strTmp, fnt)
                .DrawString(strTmp, fnt, Brushes.Black, PicTime.Width - CInt(sizeFnt.Width), 1)
                strTmp = DateFmtConv(sttime, DateFmt, 1)
                sizeFnt = g.MeasureString(strTmp, fnt)
                .DrawString(strTmp, fnt, Brushes.Black, PicTime.Width - CInt(sizeFnt.Width), 15)
                If st_x + w < PicTime.Width - w Then
                    .DrawString(Format(edtime, FMT_TIME), fnt, Brushes.Black, st_x, 1)
                    .DrawString(DateFmtConv(edtime, DateFmt, 1), fnt, Brushes.Black, st_x, 15)
                End If
            End With

            ' lstp is the data width in pixels, and xx is how many labels of w + 80 pixels fit in
            ' it. When not even one fits, no intermediate ticks are drawn.
            lstp = PicGraph.Width - st_x
            xx = lstp \ (w + 80)

            If xx > 0 Then
                ' Each unit of dInterval is tried in turn. The first unit for which the span
                ' divided by xx is at least 1 becomes the tick step; a 30-minute span with xx = 5
                ' gives 6 in minutes before TimeSpanChange adjusts it. The Exit For that ends the
                ' ticks also leaves this outer loop, so ticks of only one unit are drawn.
                For i = 0 To dInterval.Length - 1
                    sval = DateDiff(dInterval(i), edtime, sttime)
                    sval = sval \ xx

                    If sval > 0 Then
                        j = 0
                        ttime = GetBaseTime(dInterval(i), edtime)
                        If dInterval(i) = DateInterval.Minute Then
                            sval = TimeSpanChange(sval)
                        ElseIf dInterval(i) = DateInterval.Second Then
                            sval = TimeSpanChange(sval)
                        End If

                        Do While True
                            j += 1
                            ' Tick j lies j steps after the base time that GetBaseTime derives
                            ' from the oldest time. Its x is st_x plus the same fraction of lstp
                            ' that its time is of the span from oldest to newest.
                            mtime = DateAdd(dInterval(i), j * sval, ttime)
                            tps = DateDiff(DateInterval.Second, edtime, mtime) / DateDiff(DateInterval.Second, edtime, sttime)
                            tps = st_x + (tps * lstp)

                            ' Ticks before the start of the data are skipped, and the first tick
                            ' past the right edge ends all tick drawing.
                            If tps > st_x Then
                                If tps < PicGraph.Width Then
                                    g.DrawLine(pn, tps, 0, tps, PicGraph.Height)
                                    tps = tps - w / 2
                                    ' Labels are centred on their line and drawn only when they
                                    ' stay w + 40 pixels clear of the labels at both ends.
                                    If w + 40 + st_x < tps And tps + w < PicGraph.Width - (w + 40) Then
                                        gtime.DrawString(Format(mtime, FMT_TIME), fnt, Brushes.Black, tps, 1)
                                        gtime.DrawString(DateFmtConv(mtime, DateFmt, 1), fnt, Brushes.Black, tps, 15)
                                    End If
                                Else
                                    Exit For
                                End If
                            End If
                        Loop
                    End If
                Next
            End If
        Catch ex As Exception
        Finally
            ' Any error ends the axis drawing without a message; the Finally still releases the
            ' pen and the font.
            pn.Dispose()
            fnt.Dispose()
        End Try
    End Sub
    '-------------------------------------------------------------------------------
    '　Y軸の目盛りを描画
    '-------------------------------------------------------------------------------
    Private Sub DrawGridY(ByVal g As Graphics, ByVal cno As Integer, ByVal iLo As Integer, ByVal iHi As Integer)
        Dim gly As Single
        Dim yy As Integer, w As Single, hltmp As Single
        Dim glysp As Integer, pn As Pen

        ' Draws horizontal grid lines across the whole plot for the range iLo..iHi of channel cno.
        ' The range is spread over Height - 20 pixels, with iLo GRH_MRG pixels above the bottom.
        pn = New Pen(OPT_GRID_CL)
        With PicGraph
            w = (.Height - 20) / (iHi - iLo)
            hltmp = .Height - GRH_MRG
            ' The step comes from GetGridYSpan, and the first line is the next multiple of it
            ' above iLo: iLo = 40 with step 20 gives 60, leaving 40 to the bottom border. For a
            ' negative iLo, integer division truncates toward zero, so iLo = -50 gives -2 * 20 =
            ' -40, which is again the first multiple above iLo.
            glysp = GetGridYSpan(iLo, iHi, gTrendSet(VmNo).Ch(cno))
            yy = iLo \ glysp
            If iLo < 0 Then
                yy = yy * glysp
            Else
                yy = (yy + 1) * glysp
            End If

            Do Until yy >= iHi
                gly = hltmp - (yy - iLo) * w
                g.DrawLine(pn, 0, gly, .Width, gly)
                yy += glysp

            Loop
            ' The top and bottom borders are drawn regardless of the step, at the margin and at
            ' the height of iLo.
            g.DrawLine(pn, 0, GRH_MRG, .Width, GRH_MRG)
            g.DrawLine(pn, 0, hltmp, .Width, hltmp)
        End With
        pn.Dispose()
    End Sub
    '-------------------------------------------------------------------------------
    '　トレンド(平均・瞬時)の描画処理
    '-------------------------------------------------------------------------------
    Private Sub DrawGraphAvgInst(ByVal g As Graphics, ByVal cno As Integer, ByVal dcnt As Integer, ByVal st As Long)
        ' st is the newest slot in the window, drawn at the right edge; each older record lies
        ' K2 px further left, as in DrawGraphTime. When several records share a pixel column, the
        ' column gets one stroke from their lowest to their highest value.
        If cno < 0 OrElse dcnt < 2 OrElse gTrendDat(VmNo).pos = 0 Then Exit Sub
        ' Uses the same zoomed range as the grid. An empty or inverted range draws nothing.
        Dim lo As Integer = GetRangeLo(cno)
        Dim hi As Integer = GetRangeHi(cno, lo)
        If lo >= hi Then Exit Sub

        ' GetStartPos returns -1 when pos is a multiple of 86400 and the view is not scrolled;
        ' adding RT_MAX turns that into the last slot.
        If st < 0 Then st += RT_MAX
        ' Sets how many records to draw: the window size, limited to those that exist. Before the
        ' ring wraps only slots 0..st hold data, so st = 99 with a 900-record window draws 100
        ' records.
        Dim cnt As Long = Min(dcnt, If(gTrendDat(VmNo).pos > RT_MAX, RT_MAX, st + 1))
        Dim gw As Integer = PicGraph.Width - 1
        ' K2 is the horizontal distance between consecutive records. A 900-record window on an
        ' 800-pixel plot (gw 799) gives 799 / 899, about 0.89 pixels.
        Dim K2 As Single = CSng(gw / (dcnt - 1))
        Dim Wk As Single = CSng((PicGraph.Height - 20) / (hi - lo))
        Dim ydiv As Single = PicGraph.Height - GRH_MRG
        ' dots is how many consecutive records share one pixel column and are merged. A
        ' 43200-record window with gw 799 gives Fix(43199 / 799) = 54; windows with fewer records
        ' than pixels give 1.
        Dim dots As Integer = Max(1, CInt(Fix((dcnt - 1) / Max(gw, 1))))
        Dim PbX, PpY As Single
        Dim k As Long = 0
        Dim pn As New Pen(gTrendSet(VmNo).Ch(cno).cl)

        With gTrendDat(VmNo).rt
            Do While k < cnt
                ' Slots are read backwards from st, wrapping through RT_MAX, so the newest record
                ' is k = 0 and is drawn at x = gw.
                Dim m1 As Short = .rcd((st - k + RT_MAX) Mod RT_MAX).dat(cno)
                Dim m2 As Short = m1
                Dim n As Integer = 1
                Do While n < dots AndAlso k + n < cnt
                    Dim v As Short = .rcd((st - k - n + RT_MAX) Mod RT_MAX).dat(cno)
                    m1 = Min(m1, v)
                    m2 = Max(m2, v)
                    n += 1
                Loop
                Dim x As Single = gw - k * K2
                ' y1 is the column's lowest value and y2 its highest; a smaller y is higher on
                ' screen. The line from the previous column ends at this column's highest point,
                ' and the next line starts from this column's lowest point.
                Dim y1 As Single = ydiv - (m1 - lo) * Wk
                Dim y2 As Single = ydiv - (m2 - lo) * Wk
                If k > 0 Then g.DrawLine(pn, PbX, PpY, x, y2)
                If m1 <> m2 Then g.DrawLine(pn, x, y2, x, y1)
                PbX = x
                PpY = y1
                ' k advances by the number of records merged, which is less than dots only at the
                ' oldest end.
                k += n
            Loop
        End With
        pn.Dispose()
    End Sub
    '-------------------------------------------------------------------------------
    '　開始位置を計算
    '-------------------------------------------------------------------------------
    Private Function GetStartPos(ByVal dcnt As Integer) As Long
        Dim ret As Long

        ' The newest slot is pos Mod 86400 - 1, and scrolling moves it back by SBarX.Value,
        ' wrapping below 0. Pos 5000 with value 100 gives 4899; pos 86500 with value 200 gives 99
        ' - 200 = -101, which wraps to 86299. When the bar has no range the result can be -1,
        ' which the callers correct.
        ret = gTrendDat(VmNo).pos Mod 86400 - 1
        If SBarX.Maximum > 0 Then
            ret -= SBarX.Value
            If ret < 0 Then
                ret = 86400 + ret
            End If
        End If

        Return ret
    End Function
    '-------------------------------------------------------------------------------
    '　終了位置を計算
    '-------------------------------------------------------------------------------
    Private Function GetEndPos(ByVal pos As Long, ByVal dcnt As Integer) As Long
        Dim ret As Long
        ' Returns the oldest slot of a dcnt-record window that ends at pos. A negative result
        ' wraps to the end of the ring once more records exist than the window holds; otherwise it
        ' is clamped to slot 0. Pos 4899 and dcnt 900 give 3999. Pos 99 and dcnt 900 give -801,
        ' which becomes 85599 if more than 900 records exist, and 0 if not.
        ret = pos - (dcnt - 1)
        If ret < 0 Then
            If gTrendDat(VmNo).pos > dcnt Then
                ret = 86400 + ret
            Else
                ret = 0
            End If
        End If
        Return ret
    End Function
    '-------------------------------------------------------------------------------
    '　最小値、最大値を取得
    '-------------------------------------------------------------------------------
    Private Function GetRangeLo(ByVal cno As Integer) As Integer
        Dim ret As Integer
        With gTrendSet(VmNo).Ch(cno)
            ' Without a vertical scroll range the axis starts at rngL. Otherwise the hidden part
            ' of the range, (rngH - rngL) * (1 - zoomY), is spread over the scroll positions, and
            ' Value = Maximum shows the bottom. For rngL 0, rngH 1000, zoomY 0.5 and Maximum 10,
            ' Value 10 gives 0 and Value 0 gives 500.
            If SBarY.Maximum = 0 Then
                ret = .rngL
            Else
                ret = CInt(.rngL + (.rngH - .rngL) * (1 - zoomY) / SBarY.Maximum * (SBarY.Maximum - SBarY.Value))
            End If
        End With

        Return ret
    End Function
    '-------------------------------------------------------------------------------
    '　最大値を算出
    '-------------------------------------------------------------------------------
    Private Function GetRangeHi(ByVal cno As Integer, ByVal Lo As Integer) As Integer
        Dim ret As Integer
        With gTrendSet(VmNo).Ch(cno)
            ' Hi is Lo plus the zoomed span; in the example above, a Lo of 0 gives 500 and a Lo of
            ' 500 gives 1000.
            ret = CInt(Lo + (.rngH - .rngL) * zoomY)
        End With
        Return ret
    End Function
    '-------------------------------------------------------------------------------
    '　スケール最小値を取得
    '-------------------------------------------------------------------------------
    Private Function GetScaleLo(ByVal cno As Integer) As Integer
        Dim ret As Integer
        With gTrendSet(VmNo).Ch(cno)
            ' Below burnout 129 this works like GetRangeLo. From 129 up, which GetChInfo sets for
            ' a non-zero extmode along with a stored range of ±30000, both range ends are first
            ' converted by ChDatCnvDigiInt. The labels then show converted values while the trace
            ' keeps using the stored range.
            If SBarY.Maximum = 0 Then
                If .burnout < 129 Then
                    ret = .rngL
                Else
                    ret = ChDatCnvDigiInt(.rngL, .dpt, gTrendSet(VmNo).Ch(cno))
                End If
            Else
                If .burnout < 129 Then
                    ret = CInt(.rngL + (.rngH - .rngL) * (1 - zoomY) / SBarY.Maximum * (SBarY.Maximum - SBarY.Value))
                Else
                    Dim ly As Integer
                    Dim hy As Integer
                    ly = ChDatCnvDigiInt(.rngL, .dpt, gTrendSet(VmNo).Ch(cno))
                    hy = ChDatCnvDigiInt(.rngH, .dpt, gTrendSet(VmNo).Ch(cno))
                    ret = CInt(ly + (hy - ly) * (1 - zoomY) / SBarY.Maximum * (SBarY.Maximum - SBarY.Value))
                End If
            End If
        End With
        Return ret
    End Function
    '-------------------------------------------------------------------------------
    '　スケール最大値を取得
    '-------------------------------------------------------------------------------
    Private Function GetScaleHi(ByVal cno As Integer, ByVal Lo As Integer) As Integer
        Dim ret As Integer
        With gTrendSet(VmNo).Ch(cno)
            ' Adds the zoomed span in the same units GetScaleLo used: the stored span below
            ' burnout 129, and the converted span from 129 up.
            If .burnout < 129 Then
                ret = CInt(Lo + (.rngH - .rngL) * zoomY)
            Else
                Dim ly As Integer
                Dim hy As Integer
                ly = ChDatCnvDigiInt(.rngL, .dpt, gTrendSet(VmNo).Ch(cno))
                hy = ChDatCnvDigiInt(.rngH, .dpt, gTrendSet(VmNo).Ch(cno))
                ret = CInt(Lo + (hy - ly) * zoomY)
            End If
        End With
        Return ret
    End Function
    '-------------------------------------------------------------------------------
    '　カーソルデータ表示
    '-------------------------------------------------------------------------------
    Private Sub DispCursolData(ByVal pos As Integer)
        Dim i As Integer = 0
        Dim ch As Integer

        ' The ring is read only while monitoring. pos is the slot whose time heads the box and
        ' whose values fill the value column.
        If gTrendSet(VmNo).MonFlg = False Then Exit Sub

        Try
            ' Callers pass pos Mod 86400 - 1, which is -1 when pos is a multiple of 86400; that
            ' maps to the last slot, 86399.
            If pos < 0 Then
                pos = 86400 + pos
            End If

            GrpCur.Text = DateFmtConv(gTrendDat(VmNo).rt.rcd(pos).rectime, DateFmt, 0)
            ' Walks the same three-by-four layout as dgvCurRowAdd, with slot i = row * 4 + col, in
            ' gTrendSet slot order.
            For row = 0 To 2
                For col = 0 To 3
                    Dim sData As String = ""
                    ch = gTrendSet(VmNo).Grp(CurGrp).scl(i).ch - 1
                    If ch >= 0 Then
                        ' When the channel's status in gTrendDat gives error text, that text is
                        ' shown instead of the value. Only without errors is the value shown, with
                        ' its decimal position and unit.
                        sData = GetChErrStr(gTrendDat(VmNo).rt.sts(ch))
                        If sData = "" Then  'エラーなし時
                            sData = ChDatCnvDigi(gTrendDat(VmNo).rt.rcd(pos).dat(ch), gTrendSet(VmNo).Ch(ch).dpt, gTrendSet(VmNo).Ch(ch))
                            sData &= " " & "[" & gTrendSet(VmNo).Ch(ch).unit & "]"
                        End If
                    Else
                        sData = ""
                    End If
                    DgvCur(col * 3 + 2, row).Value = sData
                    i += 1
                Next
            Next
        Catch ex As Exception
            PublicModule.MsgBoxEx(Me, ex.Message, MsgBoxStyle.Critical, "")
        End Try

    End Sub
    '-------------------------------------------------------------------------------
    '　オプション設定変更処理
    '-------------------------------------------------------------------------------
    Public Sub OptionSettingUpdate()
        ' Reloads the colours and date format. The background is applied at once; the grid colour
        ' and the date format take effect on the next redraw.
        Call ReadXmlCommon()
        PicGraph.BackColor = OPT_BG_CL

    End Sub
    '-------------------------------------------------------------------------------
    '　DGVのセルの値を変えた時に発生するイベント
    '-------------------------------------------------------------------------------
    Private Sub DgvCur_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DgvCur.CellValueChanged

        Dim dgv As DataGridView = DirectCast(sender, DataGridView)
        If flg = 1 Then
            ' Only changes in a check-box column (every third column) made after loading are acted
            ' on.
            If e.ColumnIndex Mod 3 = 0 Then
                If dgv.Columns(e.ColumnIndex).CellType.Name = "DataGridViewCheckBoxCell" Then
                    With gTrendSet(VmNo).Grp(CurGrp)
                        ' Reads all twelve check boxes back into sts, slot j * 4 + i coming from
                        ' row j and column i * 3. The group's scaledat row is then reset to slot
                        ' order.
                        For j = 0 To 2
                            For i = 0 To 3
                                .scl(j * 4 + i).sts = CInt(dgv.Item(i * 3, j).Value)
                            Next
                        Next
                    End With

                    For i = 0 To 11
                        scaledat(CurGrp, i) = gTrendSet(VmNo).Grp(CurGrp).scl(i)
                    Next
                    ' Runs the first scale button's handler in code, which reorders the scales and
                    ' redraws with the new visible set, keeping that button's scale at the front.
                    BtnSclCH_Click(BtnSclCH(0), Nothing)
                End If
            End If
        End If

    End Sub
    Private Sub DgvCur_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DgvCur.CurrentCellDirtyStateChanged
        ' A check-box edit is committed at once, so CellValueChanged fires on the click instead of
        ' when the cell loses focus.
        If DgvCur.CurrentCellAddress.X Mod 3 = 0 AndAlso DgvCur.IsCurrentCellDirty Then
            DgvCur.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub
    '-------------------------------------------------------------------------------
    '　Startボタンを押した時に発生するイベント
    '-------------------------------------------------------------------------------
    Private Sub BtnStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnStart.Click

        Dim sText As String

        ' Takes the station number, host and cycle from this device's current setup.
        With gTrendSet(VmNo)
            .StNo = gSetup(VmNo).stno
            .Host = gSetup(VmNo).host
            .CycSec = gSetup(VmNo).cyc
        End With

        '周期表示
        sText = GetXmlMsg(gCulture, "trd", 1)
        TslCyc.Text = String.Format(sText, gTrendSet(VmNo).CycSec)

        ' Recomputes dspCnt in case the cycle has changed.
        Call ComboSpan_SelectedIndexChanged(Nothing, Nothing)

        'IPアドレスからGパラ,負荷とパネル情報,トレンド設定の読込み
        If GetVMData(gSetup(VmNo).host, 502, gSetup(VmNo).stno) = 0 Then

            ' Reached only when GetVMData has read every channel, decimal point, unit and group
            ' setting over the standard Modbus TCP port 502. The tabs and history columns are then
            ' rebuilt from those settings.
            Call SetGrpData()
            Call dgvInstAddColumn()
            ' The window switches to monitoring only when FormMain's StartRealTimeTrend does not
            ' return -1. The selected tab is then rebuilt by calling its handler directly.
            If CType(Me.ParentForm, FormMain).StartRealTimeTrend(VmNo) <> -1 Then
                Call TabGrp_SelectedIndexChanged(Nothing, Nothing)
                BtnStart.Enabled = False
                BtnStop.Enabled = True
                Timer1.Enabled = True
            End If
        End If

    End Sub
    '-------------------------------------------------------------------------------
    '　Stopボタンを押した時に発生するイベント
    '-------------------------------------------------------------------------------
    Private Sub BtnStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnStop.Click
        Dim sText As String
        Dim rslt As DialogResult

        sText = GetXmlMsg(gCulture, "msg", 4)
        ' Monitoring stops only after the user confirms.
        rslt = PublicModule.MsgBoxEx(Me, sText, MsgBoxStyle.OkCancel Or MsgBoxStyle.Question, "")
        If rslt = Windows.Forms.DialogResult.OK Then
            CType(Me.ParentForm, FormMain).StopRealTimeTrend(VmNo)
            BtnStart.Enabled = True
            BtnStop.Enabled = False
            Timer1.Enabled = False

            PicRecMain.Visible = False
            PicRecSub.Visible = False

            ' Hides whichever view is showing on the current tab. The tab and option handlers keep
            ' the other views hidden while monitoring is off.
            If TabGrp.SelectedTab Is TpDigital Then
                GrpDigiAll.Visible = False
            ElseIf TabGrp.SelectedTab Is TpInst Then
                SplitInst.Visible = False
            Else
                If RadioGraph.Checked Then
                    PnlGraph.Visible = False
                Else
                    GrpDigi.Visible = False
                End If
            End If
        End If
    End Sub
    '-------------------------------------------------------------------------------
    '　Graphラジオボタンのオンオフ処理
    '-------------------------------------------------------------------------------
    Private Sub RadioGraph_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioGraph.CheckedChanged
        If RadioGraph.Checked Then
            ' On the all-channel tab the Graph option only sets visibility; the graph panel is not
            ' moved there.
            If TabGrp.SelectedTab Is TpDigital Then 'タブがデジタルの場合
                If gTrendSet(VmNo).MonFlg Then
                    PnlGraph.Visible = True
                Else
                    PnlGraph.Visible = False
                End If
                GrpDigi.Visible = False
            Else    '数字以外の場合
                If gTrendSet(VmNo).MonFlg Then
                    ' Rebuilds the scale buttons, scale, plot and cursor grid for CurGrp, then
                    ' shows the newest record in the cursor box.
                    Call SetScaleObject()
                    Call DrawPicScale()
                    Call DrawPicGraph()
                    Call dgvCurRowAdd()
                    Call DispCursolData(gTrendDat(VmNo).pos Mod 86400 - 1)
                    PnlGraph.Visible = True
                Else
                    PnlGraph.Visible = False
                End If
                ' One PnlGraph serves every group tab; adding it to the selected page moves it
                ' from its previous parent.
                TabGrp.SelectedTab.Controls.Add(PnlGraph)
                GrpDigi.Visible = False
            End If
            ' The checked option is marked by its colour.
            RadioGraph.BackColor = Color.Cyan
        Else
            RadioGraph.BackColor = Color.WhiteSmoke
        End If
    End Sub
    '-------------------------------------------------------------------------------
    '　Digitalラジオボタンのオンオフ処理
    '-------------------------------------------------------------------------------
    Private Sub RadioDigi_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioDigi.CheckedChanged

        If RadioDigi.Checked Then
            If TabGrp.SelectedTab Is TpDigital Then   'タブがデジタルの場合
                If gTrendSet(VmNo).MonFlg Then
                    GrpDigi.Visible = True
                Else
                    GrpDigi.Visible = False
                End If
                PnlGraph.Visible = False
            Else
                ' Labels and lays out the tiles for CurGrp before the shared GrpDigi box is moved
                ' onto the selected page.
                Call SetDigitalObject()
                Call SetTileDigital()
                If gTrendSet(VmNo).MonFlg Then
                    GrpDigi.Visible = True
                Else
                    GrpDigi.Visible = False
                End If
                TabGrp.SelectedTab.Controls.Add(GrpDigi)
                PnlGraph.Visible = False
            End If
            RadioDigi.BackColor = Color.Cyan
        Else
            RadioDigi.BackColor = Color.WhiteSmoke
        End If
    End Sub
    '-------------------------------------------------------------------------------
    '　タブを押した時に発生するイベント
    '-------------------------------------------------------------------------------
    Private Sub TabGrp_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabGrp.SelectedIndexChanged
        Dim i As Integer
        Dim j As Integer

        ' Clearing the pages in SetGrpData raises this event with no selection, and nothing is
        ' done then.
        If TabGrp.SelectedTab Is Nothing Then Exit Sub

        If TabGrp.SelectedTab Is TpDigital Then   '全表示タブに来た時の処理
            If gTrendSet(VmNo).MonFlg Then
                GrpDigiAll.Visible = True
                j = 0
                ' Assigns tiles to the channels whose typ is non-zero, in channel order, which is
                ' the order DispDigitalAll writes values in, then lays them out.
                For i = 0 To 47
                    If gTrendSet(VmNo).Ch(i).typ <> 0 Then
                        With UcDigiAll(j)
                            .ch = String.Format("{0}{1}", GeneralTbl(5), (i + 1))
                            .unit = gTrendSet(VmNo).Ch(i).unit
                            .Visible = True
                        End With
                        j += 1
                    End If
                Next
                Call PnlDigiAll_SizeChanged(Nothing, Nothing)
            Else
                GrpDigiAll.Visible = False
            End If

        ElseIf TabGrp.SelectedTab Is TpInst Then    '履歴データ表示タブに来た時の処理
            If gTrendSet(VmNo).MonFlg Then
                SplitInst.Visible = True
                ' Loads the first history page by running the Update button's handler.
                BtnUpdate.PerformClick()
            Else
                SplitInst.Visible = False
            End If
        Else
            ' The selected page's index in Tp is the group number. The digital and history pages
            ' are not in Tp, so CurGrp is left unchanged for them.
            For i = 0 To Tp.Length - 1          '数字及びグラフを表示するタブに来た時の処理
                If Tp(i).Equals(TabGrp.SelectedTab) Then
                    CurGrp = i
                End If
            Next

            If RadioGraph.Checked Then
                If gTrendSet(VmNo).MonFlg Then
                    Call SetScaleObject()
                    Call DrawPicScale()
                    Call DrawPicGraph()
                    Call dgvCurRowAdd()
                    Call DispCursolData(gTrendDat(VmNo).pos Mod 86400 - 1)
                    PnlGraph.Visible = True
                Else
                    PnlGraph.Visible = False
                End If
                TabGrp.SelectedTab.Controls.Add(PnlGraph)
            Else
                Call SetDigitalObject()
                Call SetTileDigital()
                If gTrendSet(VmNo).MonFlg Then
                    GrpDigi.Visible = True
                Else
                    GrpDigi.Visible = False
                End If
                TabGrp.SelectedTab.Controls.Add(GrpDigi)
            End If
        End If

    End Sub
    '-------------------------------------------------------------------------------
    '　スケールボタンを押した時に発生するイベント
    '-------------------------------------------------------------------------------
    Private Sub BtnSclCH_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim i As Integer
        Dim ichk As Integer
        Dim ich As Integer
        For i = 0 To BtnSclCH.Length - 1
            If BtnSclCH(i).Equals(sender) Then
                ichk = 0
                ' Tag holds the scale's 1-based idx, so ich is its slot. The group's scaledat row
                ' becomes that slot first, followed by the other eleven slots in slot order from
                ' gTrendSet. Clicking the scale of slot 3 gives the order 3, 0, 1, 2, 4, ..., 11.
                ' The redraw then puts that scale rightmost and lets it set the grid.
                ich = Val(BtnSclCH(i).Tag) - 1
                scaledat(CurGrp, ichk) = gTrendSet(VmNo).Grp(CurGrp).scl(ich)
                ichk += 1
                For j = 0 To 11
                    If j <> ich Then
                        scaledat(CurGrp, ichk) = gTrendSet(VmNo).Grp(CurGrp).scl(j)
                        ichk += 1
                    End If
                Next
                Call SetScaleObject()
                Call DrawPicScale()
                Call DrawPicGraph()
                Exit For
            End If
        Next
    End Sub
    '-------------------------------------------------------------------------------
    '　表示間隔コンボボックス処理
    '-------------------------------------------------------------------------------
    Private Sub ComboSpan_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboSpan.SelectedIndexChanged
        Dim intvl As Integer = gSetup(VmNo).cyc
        ' dspCnt is the span value divided by the sampling cycle gSetup(VmNo).cyc, truncated.
        ' Index 1 with a cycle of 2 gives Fix(1800 / 2) = 900 records. Nothing is redrawn here;
        ' the next draw uses the new count.
        Select Case ComboSpan.SelectedIndex
            Case 0
                dspCnt = CInt(Fix(600 / intvl))
            Case 1
                dspCnt = CInt(Fix(1800 / intvl))
            Case 2
                dspCnt = CInt(Fix(3600 / intvl))
            Case 3
                dspCnt = CInt(Fix(10800 / intvl))
            Case 4
                dspCnt = CInt(Fix(21600 / intvl))
            Case 5
                dspCnt = CInt(Fix(43200 / intvl))
            Case 6
                dspCnt = CInt(Fix(86400 / intvl))
        End Select
    End Sub
    '-------------------------------------------------------------------------------
    '　横スクロールのバー変化によるイベント
    '-------------------------------------------------------------------------------
    Private Sub SBarX_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SBarX.ValueChanged
        ' Scrolling redraws the plot at once. The cursor box keeps showing the newest record, not
        ' the scrolled position.
        Call DrawPicGraph()
        Call DispCursolData(gTrendDat(VmNo).pos Mod 86400 - 1)
    End Sub
    '-------------------------------------------------------------------------------
    '　Updateボタンを押した時に発生するイベント
    '-------------------------------------------------------------------------------
    Private Sub BtnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnUpdate.Click

        Dim sCnt As Long
        Dim pCnt As Integer
        Dim i As Integer

        ' Pages hold INST_MAX records, rounded up, over at most 86400 records; e.g. pos 2500 gives
        ' 3 pages.
        sCnt = Min(gTrendDat(VmNo).pos, 86400)
        pCnt = sCnt \ INST_MAX
        If (sCnt Mod INST_MAX) <> 0 Then
            pCnt = pCnt + 1
        End If

        ' The page count is shown beside the selector, and selecting index 0 loads the first page.
        LblPage.Text = String.Format("/ {0}", pCnt)
        ComboPage.Items.Clear()
        ' With no records no page is listed, and the grid rows stay as they were.
        If pCnt > 0 Then
            For i = 1 To pCnt
                ComboPage.Items.Add(i)
            Next
            ComboPage.SelectedIndex = 0
            Call ComboPage_SelectedIndexChanged(Nothing, Nothing)
        End If

    End Sub
    '-------------------------------------------------------------------------------
    '　ページ数をコンボボックスのインデックスイベント
    '-------------------------------------------------------------------------------
    Private Sub ComboPage_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboPage.SelectedIndexChanged
        Dim sno As Long
        Dim row As Integer
        Dim cno As Integer
        Dim lstpos As Long
        Dim lpos As Long

        ' Page n starts n * INST_MAX slots after the oldest record. Before the ring wraps the
        ' oldest record is in slot 0; once pos exceeds 86400 it is in slot pos Mod 86400. For
        ' example, pos 90000 puts the oldest at 3600, so page 2 starts at slot 5600.
        sno = INST_MAX * ComboPage.SelectedIndex
        If gTrendDat(VmNo).pos > 86400 Then
            sno += gTrendDat(VmNo).pos Mod 86400
        End If
        If sno > 86400 Then
            sno = sno Mod 86400
        End If

        ' lpos is the newest slot. The page stops right after it, so rows never run on past the
        ' newest record into older ones.
        lpos = gTrendDat(VmNo).pos Mod 86400 - 1

        If lpos < 0 Then
            lpos = 86399
        End If
        DgvInst.SuspendLayout()
        For rcd = 0 To INST_MAX - 1
            lstpos = sno + rcd

            ' Slot numbers wrap past the end of the ring.
            If lstpos >= 86400 Then lstpos -= 86400
            ' A slot whose time is still the default Date has never been written, so it and every
            ' row after it are hidden.
            If gTrendDat(VmNo).rt.rcd(lstpos).rectime.ToBinary = 0 Then
                For row = rcd To INST_MAX - 1
                    DgvInst.Rows(row).Visible = False
                Next
                Exit For
            Else
                cno = 0
                DgvInst.Item(0, rcd).Value = DateFmtConv(gTrendDat(VmNo).rt.rcd(lstpos).rectime, DateFmt, 0)
                ' Only channels with non-zero typ fill columns, in channel order, matching the
                ' columns dgvInstAddColumn created; column 0 holds the time.
                For col = 0 To gTrendSet(VmNo).Ch.Length - 1
                    With gTrendSet(VmNo).Ch(col)
                        If .typ <> 0 Then
                            DgvInst.Item(cno + 1, rcd).Value = ChDatCnvDigi(gTrendDat(VmNo).rt.rcd(lstpos).dat(col), .dpt, gTrendSet(VmNo).Ch(col))
                            cno += 1
                        End If
                    End With
                Next
                DgvInst.Rows(rcd).Visible = True
                If lstpos = lpos Then
                    For row = rcd + 1 To INST_MAX - 1
                        DgvInst.Rows(row).Visible = False
                    Next
                    Exit For
                End If
            End If
        Next
        DgvInst.ResumeLayout()

    End Sub
    '-------------------------------------------------------------------------------
    '　メイン記録ボタンを押した時に発生するイベント
    '-------------------------------------------------------------------------------
    Private Sub BtnMainRec_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnMainRec.Click
        Dim Res As Integer
        Dim i As UInt16
        Dim St As String
        Dim rslt As DialogResult

        ' Reads the same status word that DispRecBtn stores in StsRecMain. A result of -1 means
        ' the read failed or monitoring is off, and nothing else is done.
        Res = GetVmSts(gSetup(VmNo).host, 502, gSetup(VmNo).stno, &H4, &H3B, i)
        If Res <> -1 Then
            ' When recording is already on, the user is told and the buttons are refreshed from
            ' the device.
            If i = &H1 Then     '記録中の時
                St = GetXmlMsg(gCulture, "trd", 6)
                PublicModule.MsgBoxEx(Me, St, MsgBoxStyle.Exclamation, "")
                Call DispRecBtn()
            Else
                St = GetXmlMsg(gCulture, "trd", 7)
                rslt = PublicModule.MsgBoxEx(Me, St, MsgBoxStyle.OkCancel Or MsgBoxStyle.Question, "")
                If rslt = Windows.Forms.DialogResult.OK Then
                    ' After confirmation, writes one word to the device. Any non-zero result,
                    ' including -1 from a failed exchange, is reported through GetModbusErrStr.
                    Res = SetRcdOnOff(gSetup(VmNo).host, 502, gSetup(VmNo).stno, &HAA01, &H64)
                    If Res Then
                        St = GetModbusErrStr(Res)
                        PublicModule.MsgBoxEx(Me, St, MsgBoxStyle.Exclamation, "")
                    End If
                End If
            End If
        End If
    End Sub
    '-------------------------------------------------------------------------------
    '　メイン記録停止ボタンを押した時に発生するイベント
    '-------------------------------------------------------------------------------
    Private Sub BtnMainStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnMainStop.Click
        Dim Res As Integer
        Dim St As String
        Dim rslt As DialogResult

        St = GetXmlMsg(gCulture, "trd", 8)
        rslt = PublicModule.MsgBoxEx(Me, St, MsgBoxStyle.OkCancel Or MsgBoxStyle.Question, "")
        If rslt = Windows.Forms.DialogResult.OK Then
            ' Writes the stop value to the same address BtnMainRec_Click writes the start value
            ' to. This is done after confirmation, without reading the status first.
            Res = SetRcdOnOff(gSetup(VmNo).host, 502, gSetup(VmNo).stno, &HAA00, &H64)
            If Res Then
                St = GetModbusErrStr(Res)
                PublicModule.MsgBoxEx(Me, St, MsgBoxStyle.Exclamation, "")
            End If
        End If
    End Sub
    '-------------------------------------------------------------------------------
    '　サブ記録ボタンを押した時に発生するイベント
    '-------------------------------------------------------------------------------
    Private Sub BtnSubRec_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSubRec.Click
        Dim res As Integer
        Dim i As UInt16
        Dim St As String
        Dim rslt As DialogResult

        ' Sub recording starts only after four reads pass in turn. Its own status must not be 1,
        ' the word at &H145F must be 1, the word at &H1AC5 must be 0, and the main recording
        ' status must not be 0. Any of the last three checks failing shows the same message, and a
        ' read returning -1 ends the handler with no further prompt.
        res = GetVmSts(gSetup(VmNo).host, 502, gSetup(VmNo).stno, &H4, &H3C, i)
        If res <> -1 Then
            If i = &H1 Then     '記録中の時
                St = GetXmlMsg(gCulture, "trd", 9)
                PublicModule.MsgBoxEx(Me, St, MsgBoxStyle.Exclamation, "")
                Call DispRecBtn()

            Else    'メイン記録と同期してるかどうか確認
                res = GetVmSts(gSetup(VmNo).host, 502, gSetup(VmNo).stno, &H3, &H145F, i)
                If res <> -1 Then
                    If i <> &H1 Then
                        St = GetXmlMsg(gCulture, "trd", 12)
                        PublicModule.MsgBoxEx(Me, St, MsgBoxStyle.Exclamation, "")
                        Exit Sub
                    Else
                        res = GetVmSts(gSetup(VmNo).host, 502, gSetup(VmNo).stno, &H3, &H1AC5, i)
                        If res <> -1 Then
                            If i Then   'サブ記録が許可されていない時
                                St = GetXmlMsg(gCulture, "trd", 12)
                                PublicModule.MsgBoxEx(Me, St, MsgBoxStyle.Exclamation, "")
                                Exit Sub
                            Else
                                res = GetVmSts(gSetup(VmNo).host, 502, gSetup(VmNo).stno, &H4, &H3B, i)
                                If res <> -1 Then
                                    If i = &H0 Then     'メイン記録が記録中でない時
                                        St = GetXmlMsg(gCulture, "trd", 12)
                                        PublicModule.MsgBoxEx(Me, St, MsgBoxStyle.Exclamation, "")
                                        Exit Sub
                                    Else
                                        St = GetXmlMsg(gCulture, "trd", 10)
                                        rslt = PublicModule.MsgBoxEx(Me, St, MsgBoxStyle.OkCancel Or MsgBoxStyle.Question, "")
                                        If rslt = Windows.Forms.DialogResult.OK Then
                                            ' Writes the same start value the main record button
                                            ' uses, to the sub address &H65.
                                            res = SetRcdOnOff(gSetup(VmNo).host, 502, gSetup(VmNo).stno, &HAA01, &H65)
                                            If res Then
                                                St = GetModbusErrStr(res)
                                                PublicModule.MsgBoxEx(Me, St, MsgBoxStyle.Exclamation, "")
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub
    '-------------------------------------------------------------------------------
    '　サブ記録停止ボタンを押した時に発生するイベント
    '-------------------------------------------------------------------------------
    Private Sub BtnSubStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSubStop.Click
        Dim res As Integer
        Dim St As String
        Dim rslt As DialogResult

        St = GetXmlMsg(gCulture, "trd", 11)
        rslt = PublicModule.MsgBoxEx(Me, St, MsgBoxStyle.OkCancel Or MsgBoxStyle.Question, "")
        If rslt = Windows.Forms.DialogResult.OK Then
            ' Writes the stop value to the sub address after confirmation; any non-zero result is
            ' reported.
            res = SetRcdOnOff(gSetup(VmNo).host, 502, gSetup(VmNo).stno, &HAA00, &H65)
            If res Then
                St = GetModbusErrStr(res)
                PublicModule.MsgBoxEx(Me, St, MsgBoxStyle.Exclamation, "")
            End If
        End If
    End Sub
    '-------------------------------------------------------------------------------
    '　運転状態の切り替わったときに発生するイベント
    '-------------------------------------------------------------------------------
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Dim str As String
        Dim pos As Integer
        ' Monitoring has ended: the lamps are hidden, the buttons reset and this timer stops
        ' itself.
        If (gTrendSet(VmNo).MonFlg) = 0 Then
            PicRecMain.Visible = False
            PicRecSub.Visible = False
            BtnStart.Enabled = True
            BtnStop.Enabled = False
            Timer1.Enabled = False
            Exit Sub
        End If
        Try
            ' Switches the status label between green and transparent on every tick.
            TslSts.ForeColor = CType(IIf(TslSts.ForeColor = Color.Transparent, Color.Green, Color.Transparent), Color)

            With gTrendDat(VmNo)
                ' The newest slot, clamped to 0 so the index is never -1.
                pos = .pos Mod 86400 - 1
                pos = Max(pos, 0)
                str = GetXmlMsg(gCulture, "trd", 2)
                TslTime.Text = String.Format(str, DateFmtConv(.rt.rcd(pos).rectime, DateFmt, 0))

                str = GetXmlMsg(gCulture, "trd", 3)
                ' Shows the total number of records received, not limited to the ring size.
                TslCnt.Text = String.Format(str, .pos)

                ' Only the visible view is refreshed. The history tab is left for its Update
                ' button.
                If TabGrp.SelectedTab Is TpDigital Then
                    Call DispDigitalAll()
                ElseIf TabGrp.SelectedTab Is TpInst Then
                Else
                    If RadioGraph.Checked Then
                        Call DrawPicGraph()
                        ' The cursor box shows the newest record; DispCursolData turns -1 into the
                        ' last slot.
                        Call DispCursolData(gTrendDat(VmNo).pos Mod gTrendDat(VmNo).rt.rcd.Length - 1)
                    Else
                        Call DispDigital()
                    End If
                End If
            End With

            ' Redrawing the lamps on every tick is what makes them blink.
            Call DrawRecSts()

        Catch ex As Exception
            PublicModule.MsgBoxEx(Me, ex.Message, MsgBoxStyle.Critical, "")
        End Try
    End Sub
    '-------------------------------------------------------------------------------
    '　記録状態のアイコンユーザー制御を表示
    '-------------------------------------------------------------------------------
    Private Sub DrawRecSts()
        ' Keeps its value across calls and flips after each call, so a recording lamp alternates
        ' between red and white on every tick.
        Static LampAlert As Integer = 0
        Dim sCol As Drawing.Color
        Dim gCol As Drawing.Color
        Dim g As Graphics
        Dim rectMain As RectangleF
        Dim rectSub As RectangleF

        PicRecMain.Visible = True
        PicRecSub.Visible = True

        Try
            With PicRecMain
                .SuspendLayout()
                .Image = New Bitmap(.Width, .Height)
                g = Graphics.FromImage(.Image)

                ' While monitoring is off each box gets an empty bitmap.
                If gTrendSet(VmNo).MonFlg Then
                    ' StsRecMain comes from the last DispRecBtn poll; a device that is not
                    ' recording shows steady green.
                    If StsRecMain = 1 Then  '記録中
                        If LampAlert = 1 Then        '***記録中は点滅させる！**
                            sCol = Color.Red
                            gCol = Color.Maroon
                        Else
                            sCol = Color.White
                            gCol = Color.Gray
                        End If
                    Else    '非記録中
                        sCol = Color.Lime
                        gCol = Color.Green
                    End If
                    ' The lamp is a circle sized from the box width, 2 pixels smaller so the
                    ' outline stays inside.
                    rectMain = New RectangleF(0, 0, g.VisibleClipBounds.Width - 2, g.VisibleClipBounds.Width - 2)
                    g.FillEllipse(New SolidBrush(sCol), rectMain)
                    g.DrawEllipse(New Pen(gCol), rectMain)
                End If
                .ResumeLayout()
            End With

            With PicRecSub
                .SuspendLayout()
                .Image = New Bitmap(.Width, .Height)
                g = Graphics.FromImage(.Image)

                If gTrendSet(VmNo).MonFlg Then
                    If StsRecSub = 1 Then
                        If LampAlert = 1 Then
                            sCol = Color.Red
                            gCol = Color.Maroon
                        Else
                            sCol = Color.White
                            gCol = Color.Gray
                        End If
                    Else
                        sCol = Color.Lime
                        gCol = Color.Green
                    End If
                    rectSub = New RectangleF(0, 0, g.VisibleClipBounds.Width - 2, g.VisibleClipBounds.Width - 2)
                    g.FillEllipse(New SolidBrush(sCol), rectSub)
                    g.DrawEllipse(New Pen(gCol), rectSub)
                End If
                .ResumeLayout()
            End With
            g.Dispose()
        Catch ex As Exception
            PublicModule.MsgBoxEx(Me, ex.Message, MsgBoxStyle.Critical, "")
        End Try
        LampAlert = 1 - LampAlert
    End Sub
    '-------------------------------------------------------------------------------
    '　数値表示の処理
    '-------------------------------------------------------------------------------
    Private Sub DispDigital()
        Dim i As Integer
        Dim ch As Integer
        Dim idx As Integer = 0
        Dim str As String
        Dim pos As Integer

        ' The newest slot, clamped to 0 as in Timer1_Tick.
        pos = gTrendDat(VmNo).pos Mod 86400 - 1
        pos = Max(pos, 0)
        Try
            With gTrendDat(VmNo).rt
                str = GetXmlMsg(gCulture, "trd", 2)
                GrpDigi.Text = String.Format(str, DateFmtConv(.rcd(pos).rectime, DateFmt, 0))

                ' Walks gTrendSet's slots in order and skips empty ones, so tile idx is the tile
                ' SetDigitalObject labelled for the same channel.
                For col = 0 To 11
                    ch = gTrendSet(VmNo).Grp(CurGrp).scl(col).ch - 1
                    If ch >= 0 Then
                        ' A channel whose typ is 0 shows no value. Otherwise error text from the
                        ' status replaces the value.
                        If gTrendSet(VmNo).Ch(ch).typ = 0 Then  '収録なし
                            str = ""
                        Else
                            str = GetChErrStr(.sts(ch))
                            If str = "" Then  'エラーなし時
                                str = ChDatCnvDigi(.rcd(pos).dat(ch), gTrendSet(VmNo).Ch(ch).dpt, gTrendSet(VmNo).Ch(ch))
                            End If
                        End If
                        UcDigi(idx).pv = str
                        ' The tile's indicators 0-3 follow status bits 0-3, as reported by
                        ' IntBitChk.
                        For i = 0 To 3
                            UcDigi(idx).setStatus(i, IntBitChk(.sts(ch), i))
                        Next
                        idx += 1
                    End If
                Next
            End With
        Catch ex As Exception
            PublicModule.MsgBoxEx(Me, ex.Message, MsgBoxStyle.Critical, "")
        End Try
    End Sub
    Private Sub DispDigitalAll()
        Dim i As Integer
        Dim idx As Integer = 0
        Dim str As String
        Dim pos As Integer

        pos = gTrendDat(VmNo).pos Mod 86400 - 1
        pos = Max(pos, 0)
        Try
            With gTrendDat(VmNo).rt
                str = GetXmlMsg(gCulture, "trd", 2)
                GrpDigiAll.Text = String.Format(str, DateFmtConv(.rcd(pos).rectime, DateFmt, 0))

                ' Tile idx is the idx-th channel with non-zero typ, the same order
                ' TabGrp_SelectedIndexChanged used to label the tiles.
                For i = 0 To 47
                    If gTrendSet(VmNo).Ch(i).typ <> 0 Then
                        str = GetChErrStr(.sts(i))
                        If str = "" Then  'エラーなし時
                            str = ChDatCnvDigi(.rcd(pos).dat(i), gTrendSet(VmNo).Ch(i).dpt, gTrendSet(VmNo).Ch(i))
                        End If
                        UcDigiAll(idx).pv = str
                        idx += 1
                    End If
                Next
            End With
        Catch ex As Exception
            PublicModule.MsgBoxEx(Me, ex.Message, MsgBoxStyle.Critical, "")
        End Try
    End Sub
    '-------------------------------------------------------------------------------
    '　通信して初期データを設定する
    '-------------------------------------------------------------------------------
    Private Function GetVMData(ByVal host As String, ByVal port As Integer, ByVal stno As Integer) As Integer
        Dim i As Integer
        Dim ret As Integer = 0
        Dim ns As NetworkStream = Nothing

        'イベント複数発生対策
        SyncLock gLockObj(VmNo)
            ' This device's lock is held for the whole exchange. GetVmSts and SetRcdOnOff take the
            ' same lock, so requests and replies on the shared socket never interleave.
            Try
                ' Reuses the device's connection, opening a new one when there is none or it has
                ' dropped.
                If gSocket(VmNo) Is Nothing Then
                    gSocket(VmNo) = New TcpClient(host, port)
                ElseIf gSocket(VmNo).Connected = False Then
                    gSocket(VmNo) = New TcpClient(host, port)
                End If
                ns = gSocket(VmNo).GetStream()

                ' Reads in a fixed order: 48 channel blocks, the decimal points, the units, then 6
                ' groups. The first read that returns -1 skips the rest.
                For i = 0 To 47 'チャンネルデータ取得
                    ret = GetChInfo(stno, i, ns)
                    If ret = -1 Then
                        GoTo EndFunc
                    End If
                Next

                ret = GetDpInfo(stno, ns)    '小数点位置取得
                If ret = -1 Then
                    GoTo EndFunc
                End If

                ret = GetUnitInfo(stno, ns) '単位取得
                If ret = -1 Then
                    GoTo EndFunc
                End If

                For i = 0 To 5  'グループ設定値取得
                    ret = GetGrpInfo(stno, i, ns)
                    If ret = -1 Then
                        GoTo EndFunc
                    End If
                Next
            Catch ex As Exception
                PublicModule.MsgBoxEx(Me, ex.Message, MsgBoxStyle.Exclamation, "")
                ret = -1
            End Try
EndFunc:
            ' After a failure with monitoring off, the stream and connection are closed and
            ' cleared so the next call reconnects. With monitoring on, the connection is left
            ' open.
            If gTrendSet(VmNo).MonFlg = 0 Then
                If ret = -1 Then
                    If ns IsNot Nothing Then
                        ns.Close()
                    End If
                    If gSocket(VmNo) IsNot Nothing Then
                        gSocket(VmNo).Close()
                        gSocket(VmNo) = Nothing
                    End If
                End If
            End If
        End SyncLock

        Return ret
    End Function
    '-------------------------------------------------------------------------------
    '　Ch設定値を取得し、取得したCh設定値をグローバル変数に代入
    '-------------------------------------------------------------------------------
    Private Function GetChInfo(ByVal stno As Integer, ByVal chno As Integer, ByVal ns As NetworkStream) As Integer
        Dim i As Integer
        Dim ret As Integer = 0
        Dim isize As Integer
        Dim ptr As IntPtr
        Dim req As ModbusTcp.stModbusReq
        Dim ans As New ModbusTcp.stModbusAnsCh(0)

        Try
            ' Builds a Modbus TCP read: transaction id 1, protocol id 0, and length 6 for the
            ' unit, function code, address and count. It uses function 3 and reads 87 registers
            ' from 200 + chno * 100, so channel 0 starts at 200 and channel 5 at 700.
            req.hed.tid = 1
            req.hed.pid = 0
            req.hed.bcnt = 6
            req.dat.stno = CByte(stno)
            req.dat.fcode = &H3
            req.dat.adrs = 200 + chno * 100
            req.dat.dcnt = &H57
            Dim sndbuf() As Byte = ConvReqData(req)
            ns.Write(sndbuf, 0, sndbuf.Length)
            ' In the reply, bytes 0-5 are the header, byte 6 the unit, byte 7 the function code
            ' and byte 8 the byte count; the data starts at byte 9.
            Dim rcdbuf() As Byte = RcvModbusAns(ns, Me)

            ' Modbus sends 16-bit fields high byte first. Each field the structure reads as a
            ' 16-bit value has its two bytes swapped before marshalling; the other bytes stay in
            ' wire order.
            SwapInt16(rcdbuf(0), rcdbuf(1))             'tid
            SwapInt16(rcdbuf(2), rcdbuf(3))             'pid
            SwapInt16(rcdbuf(4), rcdbuf(5))             'bcnt
            i = CInt(rcdbuf(8) / 2)                    'cnt
            SwapInt16(rcdbuf(27), rcdbuf(28))           'a_max
            SwapInt16(rcdbuf(97), rcdbuf(98))           'e_rngL
            SwapInt16(rcdbuf(101), rcdbuf(102))         'e_rngH
            SwapInt16(rcdbuf(103), rcdbuf(104))         's_rngL
            SwapInt16(rcdbuf(169), rcdbuf(170))         'scaling
            SwapInt16(rcdbuf(17), rcdbuf(18))           'm_rngL
            SwapInt16(rcdbuf(19), rcdbuf(20))           'm_rngH
            SwapInt16(rcdbuf(137), rcdbuf(138))         'b_color
            SwapInt16(rcdbuf(177), rcdbuf(178))         'nov_1
            SwapInt16(rcdbuf(179), rcdbuf(180))         'nov_2
            SwapInt16(rcdbuf(181), rcdbuf(182))         'nov_3

            isize = rcdbuf.Length
            ' The whole reply is copied into unmanaged memory and read back as stModbusAnsCh, and
            ' the memory is freed right after.
            ptr = Marshal.AllocHGlobal(isize)
            Marshal.Copy(rcdbuf, 0, ptr, isize)
            ans = CType(Marshal.PtrToStructure(ptr, GetType(ModbusTcp.stModbusAnsCh)), ModbusTcp.stModbusAnsCh)
            Marshal.FreeHGlobal(ptr)
            With gTrendSet(VmNo).Ch(chno)
                .typ = ans.dat.ch.rectyp                                '収録フラグ
                ' The colour index in the reply selects the background and text colours from
                ' ColorTbl.
                .cl = ColorTbl(ans.dat.ch.dcol).bgcl                    '背景色
                .textcl = ColorTbl(ans.dat.ch.dcol).fgcl                'フォント色
                .dpt = ans.dat.ch.dpt                                   '小数点位置

                ' With extmode 0 the channel's own range is used. Otherwise the stored range is
                ' fixed at -30000..30000 and burnout becomes &H80 + extmode, which is at least 129
                ' for any extmode from 1 up, so GetScaleLo and GetScaleHi convert the scale
                ' labels. In that case scaling holds lcnt times 4.
                If ans.dat.ch.extmode = 0 Then
                    .rngL = ans.dat.ch.mrngL                            '最小値
                    .rngH = ans.dat.ch.mrngH                            '最大値
                Else
                    .rngL = -30000
                    .rngH = 30000
                    .burnout = CShort(&H80 + ans.dat.ch.extmode)        'バーンアウト
                    .recrngL = ans.dat.ch.erngL                         '振切最小値
                    .recrngH = ans.dat.ch.erngH                         '振切最大値
                    .scaling = CShort(ans.dat.ch.lcnt << 2)
                End If

                .unit = SetByteToStr(ans.dat.ch.unit)
                .tagno = SetByteToStr(ans.dat.ch.tagname)
                .longtag = SetByteToStr(ans.dat.ch.dtag)
            End With
            UseCh += 1

        Catch ex As Exception
            PublicModule.MsgBoxEx(Me, ex.Message, MsgBoxStyle.Exclamation, "")
            ret = -1
        Finally
            ' The stream is flushed whether or not the read succeeded.
            ns.Flush()
        End Try
        Return ret
    End Function
    '-------------------------------------------------------------------------------
    '　ドットポジション設定を取得し、取得したポジション設定をグローバル変数に代入
    '-------------------------------------------------------------------------------
    Private Function GetDpInfo(ByVal stno As Integer, ByVal ns As NetworkStream) As Integer

        Dim cno As Integer
        Dim ret As Integer = 0
        Dim req As ModbusTcp.stModbusReq
        Dim ans As New ModbusTcp.stModbusAnsCh(0)
        Dim i As Integer

        Try
            ' Reads 48 registers at &H12C with function 4.
            req.hed.tid = 5
            req.hed.pid = 0
            req.hed.bcnt = 6
            req.dat.stno = CByte(stno)
            req.dat.fcode = &H4
            req.dat.adrs = &H12C
            req.dat.dcnt = &H30
            Dim sndbuf() As Byte = ConvReqData(req)
            ns.Write(sndbuf, 0, sndbuf.Length)
            Dim rcdbuf() As Byte = RcvModbusAns(ns, Me)

            SwapInt16(rcdbuf(0), rcdbuf(1))             'tid
            SwapInt16(rcdbuf(2), rcdbuf(3))             'pid
            SwapInt16(rcdbuf(4), rcdbuf(5))             'bcnt
            cno = CInt(rcdbuf(8) / 2)
            ' Each register's low byte, the second byte on the wire, is one channel's decimal
            ' position, so channel i comes from byte 10 + i * 2. Only as many channels as the
            ' reply's byte count covers are set.
            For i = 0 To cno - 1
                gTrendSet(VmNo).Ch(i).dpt = rcdbuf(i * 2 + 1 + 9)               '小数点位置
            Next

        Catch ex As Exception
            PublicModule.MsgBoxEx(Me, ex.Message, MsgBoxStyle.Exclamation, "")
            ret = -1
        Finally
            ns.Flush()
        End Try
        Return ret
    End Function
    '-------------------------------------------------------------------------------
    '　単位を取得し、取得した単位をグローバル変数に代入
    '-------------------------------------------------------------------------------
    Private Function GetUnitInfo(ByVal stno As Integer, ByVal ns As NetworkStream) As Integer
        Dim j As Integer
        Dim k As Integer
        Dim ret As Integer = 0
        Dim req As ModbusTcp.stModbusReq
        Dim ans As New ModbusTcp.stModbusAnsCh(0)

        Try
            ' Makes two function-4 reads of 96 registers each, at &H190 and at &H190 + &H60. Every
            ' 8 data bytes are one channel's unit text, so each read covers 24 channels: read j
            ' fills channels j * 24 to j * 24 + 23.
            For j = 0 To 1
                req.hed.tid = 5
                req.hed.pid = 0
                req.hed.bcnt = 6
                req.dat.stno = CByte(stno)
                req.dat.fcode = &H4
                req.dat.adrs = &H190 + (j * &H60)
                req.dat.dcnt = &H60
                Dim sndbuf() As Byte = ConvReqData(req)
                ns.Write(sndbuf, 0, sndbuf.Length)
                Dim rcdbuf() As Byte = RcvModbusAns(ns, Me)

                SwapInt16(rcdbuf(0), rcdbuf(1))             'tid
                SwapInt16(rcdbuf(2), rcdbuf(3))             'pid
                SwapInt16(rcdbuf(4), rcdbuf(5))             'bcnt
                k = CInt(rcdbuf(8) / 2)                    'cnt

                For i = 0 To 23
                    ' Takes reply bytes 9 + i * 8 to 16 + i * 8 as the unit text of one channel.
                    Dim utmp() As Byte = {rcdbuf(i * 8 + 9 + 0), rcdbuf(i * 8 + 9 + 1), rcdbuf(i * 8 + 9 + 2), rcdbuf(i * 8 + 9 + 3), rcdbuf(i * 8 + 9 + 4), rcdbuf(i * 8 + 9 + 5), rcdbuf(i * 8 + 9 + 6), rcdbuf(i * 8 + 9 + 7)}
                    gTrendSet(VmNo).Ch(j * 24 + i).unit = SetByteToStr(utmp)
                Next
            Next

        Catch ex As Exception
            PublicModule.MsgBoxEx(Me, ex.Message, MsgBoxStyle.Exclamation, "")
            ret = -1
        Finally
            ns.Flush()
        End Try
        Return ret
    End Function
    '-------------------------------------------------------------------------------
    '　グループ設定値を取得し、取得したグループ設定をグローバル変数に代入
    '-------------------------------------------------------------------------------
    Private Function GetGrpInfo(ByVal stno As Integer, ByVal grpno As Integer, ByVal ns As NetworkStream) As Integer
        Dim i As Integer
        Dim ret As Integer = 0
        Dim isize As Integer
        Dim ptr As IntPtr
        Dim req As ModbusTcp.stModbusReq
        Dim ans As New ModbusTcp.stModbusAnsGrp(0)
        Dim gt As Integer

        Try
            ' Reads 30 registers per group from &H1388 + grpno * 30, so group 2 starts at &H13C4.
            req.hed.tid = 2
            req.hed.pid = 0
            req.hed.bcnt = 6
            req.dat.stno = CByte(stno)
            req.dat.fcode = &H3
            req.dat.adrs = &H1388 + (grpno * &H1E)
            req.dat.dcnt = &H1E
            Dim sndbuf() As Byte = ConvReqData(req)
            ns.Write(sndbuf, 0, sndbuf.Length)
            Dim rcdbuf() As Byte = RcvModbusAns(ns, Me)

            SwapInt16(rcdbuf(0), rcdbuf(1))             'tid
            SwapInt16(rcdbuf(2), rcdbuf(3))             'pid
            SwapInt16(rcdbuf(4), rcdbuf(5))             'bcnt
            ' The byte pair 35-36 holds the group's enable flag, and the byte pairs from 45 onward
            ' hold the twelve slot channel numbers; all are swapped so the structure reads them as
            ' 16-bit values.
            SwapInt16(rcdbuf(35), rcdbuf(36))           'dflg

            For i = 0 To 11
                SwapInt16(rcdbuf(i * 2 + 36 + 9), rcdbuf(i * 2 + 37 + 9))
            Next

            isize = rcdbuf.Length
            ptr = Marshal.AllocHGlobal(isize)
            Marshal.Copy(rcdbuf, 0, ptr, isize)
            ans = CType(Marshal.PtrToStructure(ptr, GetType(ModbusTcp.stModbusAnsGrp)), ModbusTcp.stModbusAnsGrp)
            Marshal.FreeHGlobal(ptr)


            ' An enabled group takes its name and one channel per slot, and a channel number
            ' outside 1-48 marks the slot empty (ch 0, sts 2). A disabled group gets no name and
            ' every slot empty. Either way each slot is copied into scaledat, which resets that
            ' group's order.
            If ans.dat.grp.dflg = 1 Then        'チェック状態によって処理を変える
                With gTrendSet(VmNo).Grp(grpno)
                    .flg = ans.dat.grp.dflg
                    .gname = SetByteToStr(ans.dat.grp.gname)    'グループ名
                    For i = 0 To 11
                        .scl(i).idx = i + 1                     'スケール番号

                        gt = ans.dat.grp.ch(i)
                        If 1 <= gt And gt <= 48 Then
                            .scl(i).ch = gt                     'スケール表示 0=しない 1-48=表示
                            .scl(i).sts = 1                     '1= 表示      2= なし
                        Else
                            .scl(i).ch = 0
                            .scl(i).sts = 2
                        End If
                        scaledat(grpno, i) = .scl(i)
                    Next
                End With
            Else
                With gTrendSet(VmNo).Grp(grpno)
                    .flg = ans.dat.grp.dflg
                    .gname = ""
                    For i = 0 To 11
                        .scl(i).idx = i + 1
                        .scl(i).ch = 0
                        .scl(i).sts = 2
                        scaledat(grpno, i) = .scl(i)
                    Next
                End With
            End If

        Catch ex As Exception
            PublicModule.MsgBoxEx(Me, ex.Message, MsgBoxStyle.Exclamation, "")
            ret = -1
        Finally
            ns.Flush()
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Reads one status word into sts under the device lock, reusing or reopening the shared
    ''' connection. Returns 0 on success and -1 on any failure.
    ''' </summary>
    Private Function GetVmSts(ByVal host As String, ByVal port As Integer, ByVal stno As Integer, ByVal fcode As Byte, ByVal adrs As Short, ByRef sts As UShort) As Integer
        Dim ret As Integer = 0
        Dim ns As NetworkStream

        Thread.Sleep(10)

        'イベント複数発生対策
        SyncLock gLockObj(VmNo)

            ' Returns -1 without any network traffic when monitoring is off; the lock is released
            ' on return.
            If gTrendSet(VmNo).MonFlg = 0 Then
                Return -1
            End If

            Try
                If gSocket(VmNo) Is Nothing Then
                    gSocket(VmNo) = New TcpClient(host, port)
                ElseIf gSocket(VmNo).Connected = False Then
                    gSocket(VmNo) = New TcpClient(host, port)
                End If
                ns = gSocket(VmNo).GetStream()

                ' Reads one word with the given function code and address into sts.
                ret = ModbusGetWordData(ns, stno, fcode, adrs, sts)       '記録中？

            Catch ex As Exception
                PublicModule.MsgBoxEx(Me, ex.Message, MsgBoxStyle.Exclamation, "")
                ret = -1
            Finally
                ' If monitoring is off once the read is over, the connection is closed and
                ' cleared.
                If gTrendSet(VmNo).MonFlg = 0 Then
                    If gSocket(VmNo) IsNot Nothing Then
                        gSocket(VmNo).Close()
                        gSocket(VmNo) = Nothing
                    End If
                End If
            End Try

        End SyncLock

        Return ret
    End Function

    ''' <summary>
    ''' Writes the word sts to register adrs under the device lock. Returns 0 on success, a Modbus
    ''' exception code from the device, or -1 on failure.
    ''' </summary>
    Private Function SetRcdOnOff(ByVal host As String, ByVal port As Integer, ByVal stno As Integer, ByVal sts As UShort, ByVal adrs As UShort) As Integer

        Dim ret As Integer = 0
        Dim ns As NetworkStream

        'イベント複数発生対策
        SyncLock gLockObj(VmNo)
            ' Unlike GetVmSts, this connects even when monitoring is off, and the Finally then
            ' closes that connection again.
            Try
                If gSocket(VmNo) Is Nothing Then
                    gSocket(VmNo) = New TcpClient(host, port)
                ElseIf gSocket(VmNo).Connected = False Then
                    gSocket(VmNo) = New TcpClient(host, port)
                End If
                ns = gSocket(VmNo).GetStream()

                ret = ModbusSendWordData(ns, stno, sts, CShort(adrs)) '記録開始

            Catch ex As Exception
                PublicModule.MsgBoxEx(Me, ex.Message, MsgBoxStyle.Exclamation, "")
                ret = -1
            Finally
                If gTrendSet(VmNo).MonFlg = 0 Then
                    If gSocket(VmNo) IsNot Nothing Then
                        gSocket(VmNo).Close()
                        gSocket(VmNo) = Nothing
                    End If
                End If
            End Try
        End SyncLock

        Return ret
    End Function

    ''' <summary>
    ''' Sends a single-register read with the given function code and address and returns the reply
    ''' word in wd. Returns 0 or -1.
    ''' </summary>
    Private Function ModbusGetWordData(ByVal ns As NetworkStream, ByVal stno As Integer, ByVal fcode As Byte, ByVal adrs As Short, ByRef wd As UShort) As Integer
        Dim ret As Integer = 0
        Dim isize As Integer
        Dim ptr As IntPtr
        Dim req As ModbusTcp.stModbusReq
        Dim ans As ModbusTcp.stModbusAnsWord

        Thread.Sleep(5)
        Try
            req.hed.tid = 1
            req.hed.pid = 0
            req.hed.bcnt = 6
            req.dat.stno = CByte(stno)
            req.dat.fcode = fcode
            req.dat.adrs = adrs
            req.dat.dcnt = 1
            Dim sndbuf() As Byte = ConvReqData(req)
            ns.Write(sndbuf, 0, sndbuf.Length)


            Dim rcdbuf() As Byte = RcvModbusAns(ns, Me)
            ' When RcvModbusAns returns no reply, the result is -1 and wd is left unchanged.
            If rcdbuf IsNot Nothing Then
                SwapInt16(rcdbuf(0), rcdbuf(1))             'tid
                SwapInt16(rcdbuf(2), rcdbuf(3))             'pid
                SwapInt16(rcdbuf(4), rcdbuf(5))             'bcnt
                ' The reply's data word is in bytes 9-10.
                SwapInt16(rcdbuf(9), rcdbuf(10))           'word

                isize = rcdbuf.Length
                ptr = Marshal.AllocHGlobal(isize)
                Marshal.Copy(rcdbuf, 0, ptr, isize)
                ans = CType(Marshal.PtrToStructure(ptr, GetType(ModbusTcp.stModbusAnsWord)), ModbusTcp.stModbusAnsWord)
                Marshal.FreeHGlobal(ptr)

                wd = ans.dat.word
            Else
                ret = -1
            End If


        Catch ex As Exception
            PublicModule.MsgBoxEx(Me, ex.Message, MsgBoxStyle.Exclamation, "")
            ret = -1
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Writes one word to one register and checks the reply. Returns 0 on success, the device's
    ''' exception code, or -1 on failure.
    ''' </summary>
    Public Function ModbusSendWordData(ByVal ns As NetworkStream, ByVal stno As Integer, ByVal dat As UShort, ByVal adrs As Short) As Integer
        Dim ret As Integer = 0
        Dim req As ModbusTcp.stModbusReqSingle
        Dim ptr As IntPtr

        Thread.Sleep(5)
        Try
            With req.hed
                .tid = 1
                .pid = 0
                ' Length 9 covers the unit, function code, address, register count, byte count and
                ' the one data word.
                .bcnt = 9
            End With

            With req.dat
                .stno = CByte(stno)
                .fcode = MODBUS_FCODE_RW_WM
                .adrs = adrs
                .wcnt = 1
                ' One register gives a byte count of 2.
                .bcnt = CByte(.wcnt * 2)
                .word = dat
            End With

            'データを生成、実行
            Dim cmd_size As UInt32 = CUInt(Marshal.SizeOf(GetType(ModbusTcp.stModbusReqSingle)))
            Dim cmd_array(cmd_size - 1) As Byte
            ptr = Marshal.AllocHGlobal(Marshal.SizeOf(GetType(ModbusTcp.stModbusReqSingle)))
            Marshal.StructureToPtr(req, ptr, True)
            Marshal.Copy(ptr, cmd_array, 0, CInt(cmd_size))
            Marshal.FreeHGlobal(ptr)

            ' Swaps the 16-bit fields into wire order: the header at 0-5, the address at 8-9, the
            ' register count at 10-11 and the data word at 13-14. The unit, function code and byte
            ' count at 6, 7 and 12 are single bytes.
            SwapInt16(cmd_array(0), cmd_array(1))
            SwapInt16(cmd_array(2), cmd_array(3))
            SwapInt16(cmd_array(4), cmd_array(5))
            SwapInt16(cmd_array(8), cmd_array(9))
            SwapInt16(cmd_array(10), cmd_array(11))
            SwapInt16(cmd_array(13), cmd_array(14))


            ns.Write(cmd_array, 0, cmd_array.Length)


            Dim rcdbuf() As Byte = RcvModbusAns(ns, Me)
            If rcdbuf IsNot Nothing Then
                SwapInt16(rcdbuf(0), rcdbuf(1))             'tid
                SwapInt16(rcdbuf(2), rcdbuf(3))             'pid
                SwapInt16(rcdbuf(4), rcdbuf(5))             'bcnt

                Dim i_ptr As IntPtr
                Dim i_ans As ModbusTcp.stModbusWriteAns

                i_ptr = Marshal.AllocHGlobal(rcdbuf.Length)
                Marshal.Copy(rcdbuf, 0, i_ptr, rcdbuf.Length)
                i_ans = CType(Marshal.PtrToStructure(i_ptr, GetType(ModbusTcp.stModbusWriteAns)), ModbusTcp.stModbusWriteAns)
                Marshal.FreeHGlobal(i_ptr)

                ' A Modbus exception reply carries a different function code, and byte 8 then
                ' holds the exception code, which is returned for GetModbusErrStr. A matching code
                ' means success and returns 0.
                If i_ans.dat.fcode = req.dat.fcode Then  '送信データとレスポンスのファンクションコードが一致してた時にOK
                    ret = 0
                Else
                    ret = rcdbuf(8)
                End If
            Else
                ret = -1
            End If

        Catch ex As Exception
            PublicModule.MsgBoxEx(Me, ex.Message, MsgBoxStyle.Exclamation, "")
            ret = -1
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Turns a channel status into error text; an empty string means no error.
    ''' </summary>
    Private Function GetChErrStr(ByVal sts As Short) As String
        Dim i As Integer
        Dim msg As String = ""

        ' The lowest of bits 8-11 that IntBitChk reports set picks one of ChErrTable(0..3). Bit 12
        ' adds ChErrTable(4), after a slash and a line break if text is already there. With bits 9
        ' and 12 set the result is ChErrTable(1), "/", CrLf and ChErrTable(4).
        For i = 8 To 11
            If IntBitChk(sts, i) Then
                msg = ChErrTable(i - 8)
                Exit For
            End If
        Next

        If IntBitChk(sts, 12) Then        '上下限異常
            If msg <> "" Then       '何かのエラーがある時
                msg &= "/" & vbCrLf
            End If
            msg &= ChErrTable(4)
        End If
        Return msg
    End Function
    '-------------------------------------------------------------------------------
    '　記録状態のボタンユーザー制御を表示
    '-------------------------------------------------------------------------------
    Private Sub DispRecBtn()

        ' Enables the start or stop button of each recording from the device's status, where 1
        ' means recording. A failed read disables both buttons of that pair, and with monitoring
        ' off all four buttons are disabled.
        If gTrendSet(VmNo).MonFlg Then
            ' These reads also update StsRecMain and StsRecSub, which DrawRecSts uses for the
            ' lamps.
            If GetVmSts(gSetup(VmNo).host, 502, gSetup(VmNo).stno, &H4, &H3B, StsRecMain) = 0 Then
                If StsRecMain = 1 Then  '記録中
                    BtnMainRec.Enabled = False
                    BtnMainStop.Enabled = True
                Else    '非記録中
                    BtnMainRec.Enabled = True
                    BtnMainStop.Enabled = False
                End If
            Else
                BtnMainRec.Enabled = False
                BtnMainStop.Enabled = False
            End If

            If GetVmSts(gSetup(VmNo).host, 502, gSetup(VmNo).stno, &H4, &H3C, StsRecSub) = 0 Then
                If StsRecSub = 1 Then   '記録中
                    BtnSubRec.Enabled = False
                    BtnSubStop.Enabled = True
                Else    '非記録中
                    BtnSubRec.Enabled = True
                    BtnSubStop.Enabled = False
                End If
            Else
                BtnSubRec.Enabled = False
                BtnSubStop.Enabled = False
            End If
        Else
            BtnMainRec.Enabled = False
            BtnMainStop.Enabled = False
            BtnSubRec.Enabled = False
            BtnSubStop.Enabled = False
        End If


    End Sub
    '-------------------------------------------------------------------------------
    '　サブ記録ボタンユーザー制御を表示
    '-------------------------------------------------------------------------------
    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        ' Polls the recording status on every tick, which makes two network reads while monitoring
        ' is on.
        Call DispRecBtn()
    End Sub
    '-------------------------------------------------------------------------------
    '　Ch情報設定
    '-------------------------------------------------------------------------------
    Private Sub DummyDataSet()
        Dim chdat As FileFmtDef.stMainTrd
        Dim i As Integer
        Dim j As Integer
        Dim ch As Integer

        ' Builds a fixed configuration of six channels and six groups in a local stMainTrd instead
        ' of reading it from the device.
        chdat = New FileFmtDef.stMainTrd(0)

        With chdat.grp(0)
            .chno(0) = 1
            .chno(1) = 2
            .chno(2) = 3
            .chno(3) = 4
            .chno(4) = 5
            .chno(5) = 6

            SetStrToByte(.grpname, "Grp-0001")
            .tag = 1
        End With

        With chdat.grp(1)
            .chno(0) = 2
            .chno(1) = 3

            SetStrToByte(.grpname, "Grp-0002")
            .tag = 0
        End With

        With chdat.grp(2)
            .chno(0) = 2
            .chno(1) = 3
            .chno(2) = 6

            SetStrToByte(.grpname, "Grp-0003")
            .tag = 0
        End With

        With chdat.grp(3)
            .chno(0) = 1
            .chno(1) = 3
            .chno(2) = 5

            SetStrToByte(.grpname, "Grp-0004")
            .tag = 0
        End With

        With chdat.grp(4)
            .chno(0) = 1
            .chno(1) = 3
            .chno(2) = 5
            .chno(3) = 6

            SetStrToByte(.grpname, "Grp-0005")
            .tag = 0
        End With

        With chdat.grp(5)
            .chno(0) = 4
            .chno(1) = 5
            .chno(2) = 6

            SetStrToByte(.grpname, "Grp-0006")
            .tag = 0
        End With

        With chdat.ch(0)    'mV
            .rngcode = 0
            .rectyp = 1
            .colorno = 0
            .decpt = 1
            .recrngL = -100
            .recrngH = 100
            .dsprngL = -50
            .dsprngH = 50
            SetStrToByte(.unit, "mV")
            SetStrToByte(.tagno, "mV")
        End With

        With chdat.ch(1)    'mA
            .rngcode = 7
            .rectyp = 2
            .colorno = 1
            .decpt = 1
            .recrngL = 40
            .recrngH = 200
            .dsprngL = 40
            .dsprngH = 200
            SetStrToByte(.unit, "A")
            SetStrToByte(.tagno, "mA")
        End With

        With chdat.ch(2)    'R2
            .rngcode = 9
            .rectyp = 3
            .colorno = 2
            .decpt = 1
            .recrngL = 0
            .recrngH = 12000
            .dsprngL = 0
            .dsprngH = 12000
            SetStrToByte(.unit, "C")
            SetStrToByte(.tagno, "R2")
        End With

        With chdat.ch(3)    'PR4020
            .rngcode = 25
            .rectyp = 1
            .colorno = 3
            .decpt = 1
            .recrngL = 0
            .recrngH = 18800
            .dsprngL = 0
            .dsprngH = 14000
            SetStrToByte(.unit, "C")
            SetStrToByte(.tagno, "PR4020")
        End With

        With chdat.ch(4)    'E2
            .rngcode = 16
            .rectyp = 2
            .colorno = 4
            .decpt = 1
            .recrngL = -2000
            .recrngH = 3000
            .dsprngL = -1000
            .dsprngH = 1000
            SetStrToByte(.unit, "C")
            SetStrToByte(.tagno, "E2")
        End With

        With chdat.ch(5)    'Pt100-2
            .rngcode = 33
            .rectyp = 1
            .colorno = 5
            .decpt = 1
            .recrngL = -2000
            .recrngH = 6000
            .dsprngL = -2000
            .dsprngH = 4000
            SetStrToByte(.unit, "C")
            SetStrToByte(.tagno, "Pt100-2")
        End With

        '***Ch
        UseCh = 0
        ' Copies each channel whose rectyp is non-zero into gTrendSet and numbers those channels
        ' in order through ridx.
        For j = 0 To chdat.ch.Length - 1
            With chdat.ch(j)
                gTrendSet(VmNo).Ch(j).typ = .rectyp
                If gTrendSet(VmNo).Ch(j).typ <> 0 Then
                    gTrendSet(VmNo).Ch(j).cl = ColorTbl(.colorno).bgcl
                    gTrendSet(VmNo).Ch(j).textcl = ColorTbl(.colorno).fgcl
                    gTrendSet(VmNo).Ch(j).dpt = .decpt
                    gTrendSet(VmNo).Ch(j).rngL = .dsprngL
                    gTrendSet(VmNo).Ch(j).rngH = .dsprngH
                    gTrendSet(VmNo).Ch(j).unit = SetByteToStr(.unit)
                    gTrendSet(VmNo).Ch(j).tagno = SetByteToStr(.tagno)
                    gTrendSet(VmNo).Ch(j).longtag = SetByteToStr(.longtag)
                    gTrendSet(VmNo).Ch(j).ridx = UseCh
                    UseCh += 1
                End If
            End With
        Next

        '***GrpData情報
        For i = 0 To 5
            ' Each group tab starts disabled and is enabled once any slot holds a channel in 1-48.
            ' Group names become G-1 to G-6, and scaledat is reset to slot order.
            TabGrp.TabPages(i).Enabled = False
            With gTrendSet(VmNo).Grp(i)
                .gname = String.Format("G-{0}", i + 1)
                For j = 0 To 11
                    .scl(j).idx = j + 1
                    ch = chdat.grp(i).chno(j)
                    If 1 <= ch And ch <= 48 Then
                        .scl(j).ch = ch
                        .scl(j).sts = 1
                        .flg = 1
                        TabGrp.TabPages(i).Enabled = True
                    Else
                        .scl(j).ch = 0
                        .scl(j).sts = 2
                    End If
                    scaledat(i, j) = .scl(j)
                Next
            End With
        Next
    End Sub
End Class
