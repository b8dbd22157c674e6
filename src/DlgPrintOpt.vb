''' <summary>
''' 印刷オプション(印刷プレビューの「オプション」ボタン)。PublicDefine.wkPrintOpt を編集し、
''' OK で DialogResult.OK を返す(呼出し元が fLink.prt へ戻してプレビューし直す)。
''' PrintType は DlgPreview と同じ: 0 グラフ 1 セキュリティログ 2 瞬時値 3 演算レポート
''' 4 最大・最小・平均。グラフ以外の印刷が使うのはタイトル(4 はページ番号も)だけなので、
''' それ以外の項目は隠して値もそのまま残す。
''' </summary>
Public Class DlgPrintOpt

    ''' <summary>
    ''' Set before ShowDialog; Load hides the graph panel for any value but 0, and OK saves the
    ''' graph fields only for 0.
    ''' </summary>
    Public PrintType As Integer = 0

    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(PublicDefine.gCulture)
        InitializeComponent()

    End Sub

    Private Sub DlgPrintOpt_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        With PublicDefine.wkPrintOpt
            TxtTitle.Text = .title
            ChkPage.Checked = (.pflg = 1)
            ' typ 0:全範囲(画面の表示幅ごとに改ページ) 1:表示範囲のみ1ページ
            RadDisp.Checked = (.typ = 1)
            RadAll.Checked = (.typ <> 1)
            ChkTag.Checked = (.gflg = 1)
            TxtX.Text = .x
            TxtY.Text = .y
            ' fnt は FormRecord の FONT_SZ(7サイズ)の番号。CmbFnt の項目は同じ順
            CmbFnt.SelectedIndex = Math.Max(0, Math.Min(.fnt, CmbFnt.Items.Count - 1))
            ShowMark(.alm, ChkAlm, CmbAlmPos)
            ShowMark(.msg, ChkMsg, CmbMsgPos)
            ShowMark(.cmt, ChkCmt, CmbCmtPos)
        End With

        If PrintType <> 0 Then
            ChkPage.Visible = (PrintType = 4)
            PnlGraph.Visible = False
            ' The form shrinks by the hidden panel's height so no empty gap stays.
            Me.ClientSize = New Size(Me.ClientSize.Width, Me.ClientSize.Height - PnlGraph.Height)
        End If
    End Sub

    ''' <summary>
    ''' 警報/メッセージ/コメント文字列の印字: onoff 1 で印字、pos 0 グラフ内上端 1 グラフの上
    ''' (CmbXxxPos の項目番号 = pos)。
    ''' </summary>
    Private Shared Sub ShowMark(ByVal m As stPrtMark, ByVal chk As CheckBox, ByVal cmb As ComboBox)
        chk.Checked = (m.onoff = 1)
        cmb.SelectedIndex = If(m.pos = 1, 1, 0)
        cmb.Enabled = chk.Checked
    End Sub

    Private Shared Function GetMark(ByVal chk As CheckBox, ByVal cmb As ComboBox) As stPrtMark
        Dim m As stPrtMark
        m.onoff = If(chk.Checked, 1, 0)
        ' An unselected combo would give -1; ShowMark always selects 0 or 1.
        m.pos = cmb.SelectedIndex
        Return m
    End Function

    ''' <summary>
    ''' One handler serves all three boxes, so it refreshes every combo.
    ''' </summary>
    Private Sub ChkMark_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ChkAlm.CheckedChanged, ChkMsg.CheckedChanged, ChkCmt.CheckedChanged
        CmbAlmPos.Enabled = ChkAlm.Checked
        CmbMsgPos.Enabled = ChkMsg.Checked
        CmbCmtPos.Enabled = ChkCmt.Checked
    End Sub

    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OK_Button.Click
        ' stPrintOpt is a structure, so p is a copy; wkPrintOpt changes only at the assignment
        ' below, and Cancel leaves it as it was.
        Dim p As stPrintOpt = PublicDefine.wkPrintOpt
        p.title = TxtTitle.Text
        ' Fields whose controls were hidden are not read, so they keep their stored values.
        If PrintType = 0 Or PrintType = 4 Then
            p.pflg = If(ChkPage.Checked, 1, 0)
        End If
        If PrintType = 0 Then
            p.typ = If(RadDisp.Checked, 1, 0)
            p.gflg = If(ChkTag.Checked, 1, 0)
            p.x = TxtX.Text
            p.y = TxtY.Text
            p.fnt = CmbFnt.SelectedIndex
            p.alm = GetMark(ChkAlm, CmbAlmPos)
            p.msg = GetMark(ChkMsg, CmbMsgPos)
            p.cmt = GetMark(ChkCmt, CmbCmtPos)
        End If
        PublicDefine.wkPrintOpt = p
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

End Class
