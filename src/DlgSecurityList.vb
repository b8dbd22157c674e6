' Lists the .secm/.secs records of one recorder in a grid. The user can filter them, edit their
' batch text, merge new recorder folders into the local data folder, import or export that folder,
' and open a record after CRC and login checks. Load reads the settings XML into fdaDirectory,
' fdaUser, SecVis and DateFmt; RecListRead then fills RecList, dgvInitialize builds grid columns 0
' to 16, and AddRecInf fills the recorder combo. Picking a recorder reads its SecList.mng into
' SecList, and AddDgvRow rebuilds the rows through chkFilter, storing each row's SecList index in
' hidden column 0 so later handlers can map rows back to records. ExSecRenewal scans EXSEC_
' folders, reads their binary headers into the shared fSecMng/fSubMng buffers, merges the results
' into the recorder's SecList.mng and copies the files under fdaDirectory. When a record is
' opened, its path, batch text and device fields are placed in the public fields before the dialog
' closes with OK.
Imports System.Runtime.InteropServices
Imports System.IO


Public Class DlgSecurityList
    ''' <summary>
    ''' The record grid is added to PnlList at run time by dgvSecList_Initialize. Its column indices
    ''' 0 to 16 are fixed by SecList_Initialize and used by number throughout the class.
    ''' </summary>
    Public dgvSecList As New ClsDgvEx     '印字リスト
    Private dgvText As DataGridViewTextBoxEditingControl = Nothing      'データグリッドのテキストコントロール(カスタマイズ用)

    ' 定数
    Private Const COL_HED_HI As Integer = 45        ' ヘッダーの標準の高さ
    Private Const ROW_HI As Integer = 21            ' 行の高さ
    Private Const SBAR_HI As Integer = 17           ' 行の高さ

    'セルの位置(DataGridViewContentAlignment)
    Private Const dgaL As DataGridViewContentAlignment = DataGridViewContentAlignment.MiddleLeft    '左寄せ・中央
    Private Const dgaR As DataGridViewContentAlignment = DataGridViewContentAlignment.MiddleRight   '右寄せ・中央
    Private Const dgaC As DataGridViewContentAlignment = DataGridViewContentAlignment.MiddleCenter  '中央・中央

    ''' <summary>
    ''' These are the dialog's output. SecmDisplay_Button_Click sets FilePath, BatchName, mcninf and
    ''' mcnmemo from the chosen record only after a successful login, just before closing with
    ''' DialogResult.OK, so a caller should read them only on that result.
    ''' </summary>
    Public FilePath As String          'Secmファイルパス
    Public BatchName As String          'バッチ情報（スタート処理に渡す）
    ''' <summary>
    ''' Read from /data/fda_user in Load, set to 0 on any settings error, and passed unchanged to
    ''' DlgLogin.
    ''' </summary>
    Public fdaUser As Integer           'ログインOFFの設定値 0:なし、１：あり

    Public mcninf As String             '機器情報
    Public mcnmemo As String            '機器名称

    ''' <summary>
    ''' Holds the records of the recorder selected in ComboRecoder, as read from its SecList.mng. A
    ''' grid row's column 0 holds the index into this array, so the array must not be reloaded while
    ''' rows are being edited.
    ''' </summary>
    Private SecList() As stSecList      'ラインデータ一覧
    ''' <summary>
    ''' Holds the known recorders from RecList.mng. Its order matches ComboRecoder's items, so
    ''' ComboRecoder.SelectedIndex is used directly as an index here.
    ''' </summary>
    Private RecList() As stRecList      'レコーダー一覧
    ''' <summary>
    ''' Scratch buffers filled by ReadSecmTrend, ReadMainTrend, ReadSecsTrend and ReadSubTrend. Each
    ''' read replaces the previous contents, so ExSecRenewal uses the fields it needs right after
    ''' each call.
    ''' </summary>
    Private fSecMng As stMainMngFDA     'ExSecファイルのFDA主管理部
    Private fSecTrd As stMainTrd        'ExSecファイルのFDAデータ部
    Private fSubMng As stSubMngFDA      'ExSecファイルのFDA付加管理部
    Private fSubTrd As stSubTrd         'ExSecファイルのFDA付加データ部

    ''' <summary>
    ''' Reset to a new value before each user.dat check in ExSecRenewal; the check itself works on a
    ''' raw byte array.
    ''' </summary>
    Private fUsrInf As stUsrFile        'ExSecファイルのFDAユーザーファイル

    ''' <summary>
    ''' Index into FMT_DATE taken from /data/fmt; it stays 0 if the settings file cannot be read.
    ''' Values 2 and 3 also switch the date/time columns to en-US formatting.
    ''' </summary>
    Private DateFmt As Integer
    ''' <summary>
    ''' Progress dialog shared by Export_Button_Click and ExSecRenewal; each run creates a new one
    ''' and disposes it when done.
    ''' </summary>
    Private dlgRead As DlgReading
    ''' <summary>
    ''' True while batch text is being edited. BatchInfEdt_Button_Click toggles it, and
    ''' BatchInfReg_Button_Click clears it after saving.
    ''' </summary>
    Private editFlag As Boolean = False     '情報編集中フラグ

    ''' <summary>
    ''' Scale of the current display against 96 DPI, captured once in Load and passed to the column
    ''' and header size helpers.
    ''' </summary>
    Private staticASFactor As SizeF

    Public Sub New()
        ' The UI culture is set before InitializeComponent so that the designer's localized
        ' resources are loaded for gCulture.
        Threading.Thread.CurrentThread.CurrentUICulture = New Globalization.CultureInfo(gCulture)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
    End Sub

    ''' <summary>
    ''' Load order matters. The settings must be read before RecListRead, which uses fdaDirectory,
    ''' and before the grid is built, which uses DateFmt and staticASFactor. The columns must exist
    ''' before dgvCellVisible runs.
    ''' </summary>
    Private Sub DlgSecurityList_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The register and edit buttons stay disabled until a recorder is picked and its list
            ' is shown; AddDgvRow then enables editing.
            BatchInfReg_Button.Enabled = False     'スタートボタンをブロック
            BatchInfEdt_Button.Enabled = False

            'カレントディレクトリにある設定ファイルを読込
            Try
                Dim xmlDoc As New System.Xml.XmlDocument
                ' Reads the settings XML named by FXML_SETING. A missing file, a missing node
                ' (SelectSingleNode returns Nothing) or a non-numeric value raises an exception
                ' that falls to the defaults in the Catch.
                xmlDoc.Load(FXML_SETING)

                Dim xmlNode As System.Xml.XmlNode

                'fda設定フォルダの読込
                xmlNode = xmlDoc.SelectSingleNode("/data/fda_dir")
                fdaDirectory = xmlNode.InnerText

                'ログインユーザー設定の読み込み 0:なし、1:ログインアカウント表示あり
                xmlNode = xmlDoc.SelectSingleNode("/data/fda_user")
                fdaUser = CInt(xmlNode.InnerText)

                '閲覧メニューの読込
                xmlNode = xmlDoc.SelectSingleNode("/data/fda_opt")
                ' fda_opt is a comma-separated list of visibility flags. Entry k controls grid
                ' column k + 2, and "0" hides it (see dgvCellVisible).
                SecVis = Split(xmlNode.InnerText, ",")

                xmlNode = xmlDoc.SelectSingleNode("/data/fmt")              'データ出力の時間フォーマットを読み込み
                DateFmt = CInt(xmlNode.InnerText)
            Catch ex As Exception
                ' Defaults on any settings error: the data folder is Secdat under the user's
                ' documents folder, no account display, and all 14 optional columns visible.
                ' DateFmt is not reset here and keeps its current value.
                fdaDirectory = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "Secdat")
                fdaUser = 0
                ' ReDim SecVis(13) gives 14 entries, one for each of grid columns 2 to 15.
                ReDim SecVis(13)                                            '表示項目全項目表示
                For i As Integer = 0 To SecVis.Length - 1
                    SecVis(i) = "1"
                Next

            End Try

            'Windows7用　DPIカスタマイズ　変数初期化
            Me.AutoScaleDimensions = New SizeF(96.0!, 96.0!)
            ' Setting the design scale to 96 DPI for a moment makes AutoScaleFactor equal to the
            ' current DPI divided by 96, for example 1.25 at 120 DPI. The factor is kept and the
            ' real dimensions are restored on the next line.
            staticASFactor = AutoScaleFactor
            Me.AutoScaleDimensions = CurrentAutoScaleDimensions

            ' RecList must be loaded before AddRecInf fills the combo from it. SecList stays empty
            ' until a recorder is chosen.
            RecListRead()
            dgvInitialize()     'データグリッドの初期化
            AddRecInf()         'レコーダー項目を追加
            dgvCellVisible()

            ' Index 0 of the signature filter adds no signature condition in chkFilter.
            ComboSingSts.Items.AddRange(FilterSignTable)
            TextBatchInf.Text = ""
            ' These defaults are also restored by FilterClear_Button_Click. They span a wide range
            ' so that chkFilter hides nothing by date at first.
            dtpPriodStart.Value = "2000/1/1"
            dtpPriodEnd.Value = "2099/12/31"
            ComboSingSts.SelectedIndex = 0

            '2016/11/30 DP-586対応
            'ウィンドウ高さ=画面高さ　の場合
            '署名ステータスのテキストボックスが隠れてしまいサイズ変更ができなくなるため
            '画面サイズ大の際は小サイズに縮小
            If Screen.PrimaryScreen.Bounds.Height < Me.Height Then
                ' A form taller than the primary screen is cut to the screen height so that the
                ' controls below the list stay reachable.
                Me.Height = Screen.PrimaryScreen.Bounds.Height
            End If
            'スコープリストの高さを可変にする（デザイナでanchor=top,right,bottom,leftに変更）
            PnlList.Height = Me.Height - PnlList.Location.Y - 120
            ' The list panel takes the form height minus its top offset and 120 pixels, and the
            ' two button panels are placed 10 pixels below it. DlgSecurityList_SizeChanged repeats
            ' the same sums.
            TableLayoutPanel3.Location = New System.Drawing.Point(TableLayoutPanel3.Location.X, PnlList.Location.Y + PnlList.Height + 10)
            TableLayoutPanel5.Location = New System.Drawing.Point(Me.Width - TableLayoutPanel5.Width - 32, PnlList.Location.Y + PnlList.Height + 10)

        Catch ex As Exception
            ' Any other load failure only shows its message; the form stays open.
            MsgBoxEx(Me, ex.Message, MsgBoxStyle.Critical, "")
        End Try
    End Sub


    'データグリッドの設定
    Private Sub dgvInitialize()
        ' Only one grid exists, and this wrapper builds it.
        dgvSecList_Initialize()
    End Sub

    'レコーダー一覧のデータグリッド設定
    Private Sub dgvSecList_Initialize()
        dgvSecList.Name = "dgvSecList"                                  'データグリッドにコントロール名を付与
        ' Columns and styles are created first, because the read-only flags and headers below
        ' refer to them by index.
        SecList_Initialize(dgvSecList)

        ' Every shown column except 4 (batch text) is read-only. Column 4 becomes editable only in
        ' edit mode, through BatchInfEdt_Button_Click.
        dgvSecList.Columns(0).ReadOnly = True       'シーケンス番号の読み取り専用
        dgvSecList.Columns(2).ReadOnly = True       '機器名称の読み取り専用
        dgvSecList.Columns(3).ReadOnly = True       'パターンの読み取り専用
        dgvSecList.Columns(4).ReadOnly = True       'バッチの読み取り専用
        dgvSecList.Columns(5).ReadOnly = True       '測定開始時間の読み取り専用
        dgvSecList.Columns(6).ReadOnly = True       '測定終了時間の読み取り専用
        dgvSecList.Columns(7).ReadOnly = True       '署名者①の読み取り専用
        dgvSecList.Columns(8).ReadOnly = True       '署名者①のステータスの読み取り専用
        dgvSecList.Columns(9).ReadOnly = True       '署名者①の時間の読み取り専用
        dgvSecList.Columns(10).ReadOnly = True       '署名者②の読み取り専用
        dgvSecList.Columns(11).ReadOnly = True       '署名者②のステータスの読み取り専用
        dgvSecList.Columns(12).ReadOnly = True       '署名者②の時間の読み取り専用
        dgvSecList.Columns(13).ReadOnly = True       '署名者③の読み取り専用
        dgvSecList.Columns(14).ReadOnly = True       '署名者③のステータスの読み取り専用
        dgvSecList.Columns(15).ReadOnly = True       '署名者③の時間の読み取り専用

        ' The header text for column n comes from SignTable(n - 1), covering columns 2 to 15.
        ' Columns 0, 1 and 16 are hidden and keep an empty header.
        dgvSecList.Columns(2).HeaderText = SignTable(1)        '機器名称のヘッダー文字列をセット
        dgvSecList.Columns(3).HeaderText = SignTable(2)        'パターンのヘッダー文字列をセット
        dgvSecList.Columns(4).HeaderText = SignTable(3)        'バッチのヘッダー文字列をセット
        dgvSecList.Columns(5).HeaderText = SignTable(4)  '測定開始時間のヘッダー文字列をセット
        dgvSecList.Columns(6).HeaderText = SignTable(5)  '測定終了時間のヘッダー文字列をセット
        dgvSecList.Columns(7).HeaderText = SignTable(6)           '署名者①のヘッダー文字列をセット
        dgvSecList.Columns(8).HeaderText = SignTable(7)    '署名者①のステータスのヘッダー文字列をセット
        dgvSecList.Columns(9).HeaderText = SignTable(8)       '署名者①の時間のヘッダー文字列をセット
        dgvSecList.Columns(10).HeaderText = SignTable(9)           '署名者②のヘッダー文字列をセット
        dgvSecList.Columns(11).HeaderText = SignTable(10)    '署名者②のステータスのヘッダー文字列をセット
        dgvSecList.Columns(12).HeaderText = SignTable(11)       '署名者②の時間のヘッダー文字列をセット
        dgvSecList.Columns(13).HeaderText = SignTable(12)          '署名者③のヘッダー文字列をセット
        dgvSecList.Columns(14).HeaderText = SignTable(13)    '署名者③のステータスのヘッダー文字列をセット
        dgvSecList.Columns(15).HeaderText = SignTable(14)       '署名者③の時間のヘッダー文字列をセット

        With dgvSecList
            .Height = 316                       'GridViewの高さ
            ' Dock Fill makes the panel's size decide the grid's size.
            .Dock = DockStyle.Fill                   'パネルに合わせる
            Me.PnlList.Controls.Add(dgvSecList)

            'カスタマイズイベント追加
            AddHandler .EditingControlShowing, AddressOf dgvSecList_EditingControlShowing    '文字数制限用のテキストクラスコントロール
            ' These handlers are added once, since this method is reached only from Load.
            AddHandler .CellMouseDown, AddressOf dgvSecList_CellMouseDown
            AddHandler .ColumnHeaderMouseClick, AddressOf dgvSecList_ColumnHeaderMouseClick
        End With
    End Sub

    'データグリッドマウスでのクリックイベント
    Private Sub dgvSecList_CellMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs)
        ' A right click on a data cell clears the selection and selects the row under the mouse.
        ' Clicks on the column header row (RowIndex -1) are ignored.
        If e.Button = MouseButtons.Right Then           '右クリックの場合
            If (e.RowIndex <> -1) AndAlso (e.RowIndex <= dgvSecList.Rows.Count) Then      'マウス位置を選択行に追加
                dgvSecList.ClearSelection()
                dgvSecList.Rows(e.RowIndex).Selected = True
            End If
        End If
    End Sub


    'テキストボックスコントロール表示時
    Private Sub dgvSecList_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs)

        '対象のテキストボックスクラスを展開し、キー押下イベント追加（2016/06/19）
        If TypeOf e.Control Is DataGridViewTextBoxEditingControl Then      'コントロールの型が一致した場合
            Dim dgvimp As DataGridView = CType(sender, DataGridView)        'インプットクラスを親に指定

            Dim tb As DataGridViewTextBoxEditingControl = _
                CType(e.Control, DataGridViewTextBoxEditingControl)     'インプットクラスにコントロールを追加

            'バイト数文字列制限を行うイベントを追加
            'イベントの重複追加を避けるため、イベント処理を一旦削除して再度入力
            RemoveHandler tb.KeyPress, AddressOf dgvSecList_KeyPress
            ' The grid reuses its editing control for each edit, so the handler is removed before
            ' it is added again. Without the removal, each edit would add one more KeyPress
            ' handler and the byte check would run several times per key.
            AddHandler tb.KeyPress, AddressOf dgvSecList_KeyPress

        End If
    End Sub

    ''' <summary>
    ''' Limits the text typed into a cell to 64 bytes as counted by LenB; backspace (Chr(8)) and "."
    ''' are always accepted. In practice this applies to column 4, the only column made editable.
    ''' </summary>
    Private Sub dgvSecList_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)

        '入力バイト数が64超過であれば、入力を受け付けない

        Dim tb As DataGridViewTextBoxEditingControl = _
            CType(sender, DataGridViewTextBoxEditingControl)        '送り主のコントロールをテキスト
        ' For example, a cell holding 63 bytes accepts a character that LenB counts as 1 byte
        ' (total 64) but rejects one counted as 2 bytes (total 65).
        Dim insLen As Integer = LenB(e.KeyChar)                                 '入力文字列をバイト数に直す
        'テキストのバイト数＋入力バイト数が64より大きければ
        If (LenB(tb.Text) + insLen) > 64 And e.KeyChar <> Chr(8) And e.KeyChar <> "." Then
            e.Handled = True                                         'キー押下を処理済みにする＝受け付けない
        End If

    End Sub

    ''' <summary>
    ''' Columns 9, 12 and 15 hold the signature times and use programmatic sorting; every other
    ''' column sorts automatically. This handler keeps at most one sort arrow among those three
    ''' columns and sorts a clicked time column itself.
    ''' </summary>
    Private Sub dgvSecList_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs)

        'クリックされたDataGridViewColumnを取得　
        Dim dgv As DataGridView = CType(sender, DataGridView)

        Dim col As DataGridViewColumn = dgv.Columns(e.ColumnIndex)

        '他の列のソート操作を解除する
        For i As Integer = 0 To 2
            ' i = 0, 1, 2 gives columns 9, 12 and 15. The arrow is cleared on each of them except
            ' the one clicked.
            If (i * 3 + 9) <> e.ColumnIndex Then
                dgv.Columns(i * 3 + 9).HeaderCell.SortGlyphDirection = SortOrder.None
            End If
        Next

        ' For an automatic column the grid sorts on its own; here only the arrows cleared above
        ' are handled.
        If col.SortMode = DataGridViewColumnSortMode.Automatic Then
            Return
        Else
            Dim dir As System.ComponentModel.ListSortDirection = System.ComponentModel.ListSortDirection.Ascending
            ' The new direction is the opposite of the grid's current SortOrder. After an
            ' ascending sort of any column, clicking a time column sorts it descending; in every
            ' other state it sorts ascending.
            dir = CType(IIf(dgv.SortOrder = SortOrder.Ascending, System.ComponentModel.ListSortDirection.Descending, System.ComponentModel.ListSortDirection.Ascending), System.ComponentModel.ListSortDirection)
            SortSingTime(dgv, e.ColumnIndex, dir)
            Return
        End If
    End Sub


    ''' <summary>
    ''' Sorts a signature-time column whose cells may hold a Date or empty text. Empty cells get a
    ''' placeholder date during the sort so that every compared value is a date, and are turned back
    ''' into empty text afterwards. The column's display format is then set again from DateFmt.
    ''' </summary>
    Private Sub SortSingTime(ByVal dgv As DataGridView, ByVal columnIndex As Integer, ByVal sortDirection As System.ComponentModel.ListSortDirection)

        '2016/11/30 ソート・表示の障害起因として空の場合の処理
        '1970/1/1を挿入する
        For i As Integer = 0 To dgv.Rows.Count - 1
            ' Empty cells take the placeholder date so that Sort compares Date values only.
            If dgv.Item(columnIndex, i).Value.ToString = "" Then
                dgv.Item(columnIndex, i).Value = CDate("1970/1/1")
            End If
        Next


        Dim col As DataGridViewColumn = dgv.Columns(columnIndex)
        ' Sort sets the grid's SortOrder, which the next header click reads to choose its
        ' direction.
        dgv.Sort(col, sortDirection)        'ソート実行

        '2016/11/30　内部的に1970/1/1が入っている空行の
        '表示文字を抑止する
        dgv.Columns(columnIndex).DefaultCellStyle.Format = ""
        ' With the format cleared, each cell whose value parses to the placeholder date is emptied
        ' again. It then shows nothing but keeps the position the sort gave it.
        For i As Integer = 0 To dgv.Rows.Count - 1
            Dim d As Date
            If Date.TryParse(dgv.Item(columnIndex, i).Value, d) Then
                If Date.Compare(d, CDate("1970/1/1")) = 0 Then
                    dgv.Item(columnIndex, i).Value = ""
                End If
            End If
        Next


        '2016/11/28
        ' 表示フォーマットを設定する
        Dim fm As String
        ' This is the same format string SecList_Initialize builds: FMT_DATE(DateFmt), a space,
        ' then FMT_TIME. DateFmt 2 or 3 also needs the en-US provider.
        fm = FMT_DATE(DateFmt) & " " & FMT_TIME
        dgv.Columns(columnIndex).DefaultCellStyle.Format = fm
        If DateFmt = 2 Or DateFmt = 3 Then
            dgv.Columns(columnIndex).DefaultCellStyle.FormatProvider = New System.Globalization.CultureInfo("en-US")
        End If


        Dim sd As SortOrder
        sd = CType(IIf(sortDirection = System.ComponentModel.ListSortDirection.Ascending, SortOrder.Ascending, SortOrder.Descending), SortOrder)
        ' The header arrow is set to the direction used for the sort.
        col.HeaderCell.SortGlyphDirection = sd       'ソート方向を表示
    End Sub


    ''' <summary>
    ''' Sets the grid's behaviour and creates its columns in a fixed order, which every other method
    ''' relies on when it addresses columns by index. It also fixes which columns sort automatically
    ''' and how the date/time columns are formatted, so DateFmt and staticASFactor must already be
    ''' set.
    ''' </summary>
    Private Sub SecList_Initialize(ByVal dgvex As DataGridView)
        With dgvex
            .AllowUserToAddRows = False                 ' 行追加を無効化
            .AllowUserToDeleteRows = False              ' 行削除を無効化
            .AllowUserToOrderColumns = False            ' 列の入れ替え無効
            .AllowUserToResizeColumns = False           ' 列幅の変更不可
            .AllowUserToResizeRows = False              ' 行高さの変更不可
            .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            ' The header height and row-header width are the 96-DPI values 45 and 30, scaled by
            ' staticASFactor through the helper functions.
            .ColumnHeadersHeight = AutoScaleCalHeight(COL_HED_HI, staticASFactor) '' 列幅ヘッダーの高さを設定
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing '列幅ヘッダーの高さ変更禁止
            .RowHeadersVisible = True                   ' 行ヘッダー表示あり
            .RowHeadersWidth = AutoScaleCalWidth(30, staticASFactor)             ' 行ヘッダ(No.)幅
            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing ' 行ヘッダー幅変更不可

            With .RowHeadersDefaultCellStyle
                .Alignment = dgaC                               ' 行ヘッダのStyle
            End With

            ' RowHeaderSelect is replaced by FullRowSelect further down. MultiSelect off keeps a
            ' single selected row.
            .SelectionMode = DataGridViewSelectionMode.RowHeaderSelect           '行ヘッダーをクリックで行選択
            .Size = New System.Drawing.Size(510, 300)
            .MultiSelect = False                        '複数行選択不可
            .AutoGenerateColumns = False

            '左上のセルの設定
            .TopLeftHeaderCell.Value = ""
            .TopLeftHeaderCell.Style.Alignment = dgaC


            'データグリッドの列を生成
            DlgAddTextBoxColumn(dgvex, "", dgaR, Me, staticASFactor, 0)            'シーケンス番号 0
            ' Column map: 0 is the SecList index, 1 the CRC status, 2 device info, 3 record type,
            ' 4 batch text, and 5 and 6 the measurement start and end. Columns 7 to 15 are three
            ' groups of three signature cells, and 16 is the record file path. Columns 0, 1 and 16
            ' get width 0 and are also hidden by dgvCellVisible.
            DlgAddTextBoxColumn(dgvex, "", dgaL, Me, staticASFactor, 0)   'CRCステータス 1

            DlgAddTextBoxColumn(dgvex, "", dgaC, Me, staticASFactor, 80)          '機器情報 2
            DlgAddTextBoxColumn(dgvex, "", dgaC, Me, staticASFactor, 80)          'レコードタイプ 3

            DlgAddTextBoxColumn(dgvex, "", dgaC, Me, staticASFactor, 160)                         'バッチ情報 4
            DlgAddTextBoxColumn(dgvex, "", dgaC, Me, staticASFactor, 140)                         '測定開始時間 5
            DlgAddTextBoxColumn(dgvex, "", dgaC, Me, staticASFactor, 140)                         '測定終了時間 6
            DlgAddTextBoxColumn(dgvex, "", dgaC, Me, staticASFactor, 80)                 '署名者１１ 7
            DlgAddTextBoxColumn(dgvex, "", dgaC, Me, staticASFactor, 120)                   '署名者第１２ 8
            DlgAddTextBoxColumn(dgvex, "", dgaC, Me, staticASFactor, 140)                       '署名者第１３ 9
            DlgAddTextBoxColumn(dgvex, "", dgaC, Me, staticASFactor, 80)                   '署名者２１ 10
            DlgAddTextBoxColumn(dgvex, "", dgaC, Me, staticASFactor, 120)                   '署名者第２２ 11
            DlgAddTextBoxColumn(dgvex, "", dgaC, Me, staticASFactor, 140)                       '署名者第２３ 12
            DlgAddTextBoxColumn(dgvex, "", dgaC, Me, staticASFactor, 80)                   '署名者３１ 13
            DlgAddTextBoxColumn(dgvex, "", dgaC, Me, staticASFactor, 120)                   '署名者第３２ 14
            DlgAddTextBoxColumn(dgvex, "", dgaC, Me, staticASFactor, 140)                       '署名者第３３ 15
            DlgAddTextBoxColumn(dgvex, "", dgaL, Me, staticASFactor, 0)            'ファイルパス 16

            'ソートモードを設定
            For Each hd As DataGridViewColumn In dgvex.Columns
                ' All columns first sort automatically; the three signature-time columns are
                ' switched to programmatic just below.
                hd.SortMode = DataGridViewColumnSortMode.Automatic
            Next

            dgvex.SelectionMode = DataGridViewSelectionMode.FullRowSelect

            For i As Integer = 0 To 2
                ' Columns 9, 12 and 15 are sorted by SortSingTime instead, because their cells mix
                ' Date values and empty text.
                dgvex.Columns(i * 3 + 9).SortMode = DataGridViewColumnSortMode.Programmatic             '署名時刻のみプログラムでソート動作管理
            Next

            '署名時刻表示のフォーマットを決定
            Dim FmtStr As String = FMT_DATE(DateFmt) & " " & FMT_TIME
            ' The same format string is applied to columns 5, 6, 9, 12 and 15. SortSingTime sets
            ' it again after each sort of a time column.
            dgvex.Columns(5).DefaultCellStyle.Format = FmtStr
            dgvex.Columns(6).DefaultCellStyle.Format = FmtStr
            For i As Integer = 0 To 2
                dgvex.Columns(i * 3 + 9).DefaultCellStyle.Format = FmtStr
            Next

            ' For DateFmt 2 and 3, these columns are formatted with the en-US culture instead of
            ' the current one.
            If DateFmt = 2 Or DateFmt = 3 Then
                dgvex.Columns(5).DefaultCellStyle.FormatProvider = New System.Globalization.CultureInfo("en-US")
                dgvex.Columns(6).DefaultCellStyle.FormatProvider = New System.Globalization.CultureInfo("en-US")
                For i As Integer = 0 To 2
                    dgvex.Columns(i * 3 + 9).DefaultCellStyle.FormatProvider = New System.Globalization.CultureInfo("en-US")
                Next
            End If

        End With
    End Sub


    '読み込んだ情報をdgvに表示
    Private Sub AddDgvRow()
        ' Rebuilds the rows from SecList. It first removes every row, then, if a recorder is
        ' selected, adds one row per record that passes chkFilter and sorts by start time, newest
        ' first. Removing index 0 Count times empties the grid because each removal shifts the
        ' remaining rows up.
        If dgvSecList.Rows.Count > 0 Then                                       'すでにデータが表示されていれば
            For i As Integer = 0 To dgvSecList.Rows.Count - 1
                dgvSecList.Rows.RemoveAt(0)
            Next
        End If

        ' With no recorder selected, the grid stays empty and the edit button keeps its state.
        If ComboRecoder.SelectedIndex <> -1 Then                '選択レコーダーが初期でなければ
            BatchInfEdt_Button.Enabled = True                   '編集開始ボタンのブロックを解除
            For i As Integer = 0 To SecList.Length - 1
                ' chkFilter returns -1 for records hidden by the batch, date or signature filter;
                ' hidden records keep their SecList entry.
                If chkFilter(i) <> -1 Then

                    Dim row As New DataGridViewRow()
                    row.CreateCells(dgvSecList)
                    ' The row header is GeneralTbl(0) plus the 1-based record number with at least
                    ' two digits: index 4 gives "05", and index 120 gives "121".
                    row.HeaderCell.Value = GeneralTbl(0) & Format(i + 1, "00")         '行タイトル（ラインデータNo.）
                    row.Height = ROW_HI                                         '行の高さを設定
                    ' Column 0 keeps the SecList index i. After filtering and sorting, this lets
                    ' BatchInfReg_Button_Click, BatchInfEdt_Button_Click and
                    ' SecmDisplay_Button_Click find the record behind any row.
                    row.Cells(0).Value = i                                      'シーケンス番号 0
                    row.Cells(1).Value = SecList(i).crcsts                      'CRCステータス 1
                    row.Cells(2).Value = SecList(i).mcninf                      '機器情報 2
                    ' rectyp is used as an index into SignRecTable. ExSecRenewal stores 0 for
                    ' .secm records and 1 for .secs records.
                    row.Cells(3).Value = SignRecTable(SecList(i).rectyp)        'signtableからレコードタイプIDを変換 3

                    row.Cells(4).Value = SecList(i).batinf                      'バッチ情報 4
                    Dim d As Date
                    ' Start and end are stored as text. Text that does not parse as a date leaves
                    ' the cell empty instead of raising an error.
                    If Date.TryParse(SecList(i).recstr, d) Then                 '測定開始時刻 5
                        row.Cells(5).Value = d
                    Else
                        row.Cells(5).Value = ""
                    End If
                    If Date.TryParse(SecList(i).recend, d) Then                 '測定終了時刻 6
                        row.Cells(6).Value = d
                    Else
                        row.Cells(6).Value = ""
                    End If

                    ' Signature g (0-based) fills column 7 + 3g with its status text from
                    ' SignStsTable, 8 + 3g with the user and 9 + 3g with the time; for g = 1 that
                    ' is columns 10, 11 and 12. Status 0 shows only its status text, with user and
                    ' time empty. A nonzero status whose time does not parse leaves the time cell
                    ' unset.
                    For cn0 As Integer = 0 To SecList(i).siginf.Length - 1      '署名ループ
                        '該当行の署名者を成形
                        '署名情報のステータス=0(記録のみ)は表示しない
                        row.Cells(cn0 * 3 + 7).Value = SignStsTable(SecList(i).siginf(cn0).sts)  '署名ステータス 7
                        If SecList(i).siginf(cn0).sts <> 0 Then
                            row.Cells(cn0 * 3 + 8).Value = SecList(i).siginf(cn0).user          '署名者 8
                            If Date.TryParse(SecList(i).siginf(cn0).time, d) Then           '署名者の時間 9
                                row.Cells(cn0 * 3 + 9).Value = d
                            End If
                        Else
                            row.Cells(cn0 * 3 + 8).Value = ""                                   '署名情報なし
                            row.Cells(cn0 * 3 + 9).Value = ""
                        End If

                    Next
                    ' Column 16 keeps the record's file path and is hidden.
                    row.Cells(16).Value = SecList(i).secnam                     'ラインデータリストのファイルパス

                    '行ごとに背景色を変化
                    Dim cellcolor As Color
                    ' The whole row takes one background colour, chosen from the CRC status and
                    ' stop time (see SetCellBackColor).
                    cellcolor = SetCellBackColor(SecList(i))
                    row.DefaultCellStyle.BackColor = cellcolor

                    dgvSecList.Rows.Add(row)            'add the row into the grid
                    row.Dispose()                       'dispose of the row now that it has been added to the grid
                End If          'If chkFilter(i) <> -1 Then
            Next

            ' Rows are added with no sort active, so after every rebuild the list is sorted by
            ' measurement start, newest first.
            dgvSecList.Sort(dgvSecList.Columns(5), System.ComponentModel.ListSortDirection.Descending)  'ソート機能のイベントが生成されていないため実行
        End If          'If ComboRecoder.SelectedIndex <> -1 Then

    End Sub


    '該当の行の背景色について色を返す
    '戻り値：背景色
    '引数：sl 該当するsecListのオブジェクト
    Private Function SetCellBackColor(ByVal sl As stSecList) As Color
        ' Returns the row colour: gray for CRC status 1 or 2. Otherwise, when IsNoStopTime reports
        ' true for orgend, it is yellow if any signature has a nonzero status and lawn green if
        ' none has; every other case stays white. For example, crcsts 0, IsNoStopTime true and
        ' statuses 0, 2, 0 give yellow.
        Dim cellColor As Color = Color.White           '背景色

        Select Case sl.crcsts
            Case 1              '１ User not
                cellColor = Color.Gray                          '背景色をグレーに
            Case 2              '1 and 2
                cellColor = Color.Gray                          '背景色をグレーに
        End Select

        If cellColor = Color.White Then     'CRCチェックからの条件判別がor付近された場合
            If IsNoStopTime(sl.orgend) Then                           'データがエラーであれば
                Dim cnt As Integer = 0
                ' cnt works as a flag: it becomes 1 as soon as any signature status is nonzero.
                For i As Integer = 0 To sl.siginf.Length - 1            '署名作業が行われているか確認
                    If sl.siginf(i).sts <> 0 Then
                        cnt = 1
                    End If
                Next
                If cnt = 1 Then
                    cellColor = Color.Yellow                        '署名作業が行われているものは濃黄色のマーキング
                Else
                    cellColor = Color.LawnGreen                     '署名作業が行われていないものは薄緑色のマーキング
                End If
            End If
        End If
        Return cellColor
    End Function

    ''' <summary>
    ''' Returns 0 if record idx passes all filters and -1 if not. The conditions are checked in
    ''' order (every batch keyword, start date, end date, then signature status), and the first
    ''' failure returns -1.
    ''' </summary>
    Private Function chkFilter(ByVal idx As Integer) As Integer
        'フィルタ表示条件を満たしているか  満たしていれば０、満たしていなければ-1
        'データグリッド表示の利便性で追加したフィルタリング機能
        'SecListに全リストの情報が含まれているため、条件に当てはまるものを無視する

        'バッチ情報
        '2016/11/30
        'Split関数では２つ以上の空白区切りに対応する問題あり
        '文字列で記入された検索キーワードを分解して
        '順に検索対象に忘ればとが旨を含んでいれば合致とする
        '条件を増やせるようにする
        'キーワードが複数あるとき ANDはすべてのキーワード条件を満たす。　日付入力～は最低２つの検索指定を行うため
        'IndexOf() メソッドで個別キーワードを含んでいるか確認

        If TextBatchInf.Text <> "" Then
            '２つ以上の空白をSplit関数で読み込むと空白をデータに含んでしまうため、空文字は無視する
            For Each ts As String In Split(TextBatchInf.Text, Space(1))
                ' Keywords are split on single spaces, and empty pieces are skipped: "A  B" yields
                ' "A", "", "B", of which only "A" and "B" are checked. Each must occur in batinf
                ' (case-sensitive IndexOf), so "A B" matches "lot A-B" but not "lot A".
                If ts <> "" Then
                    If SecList(idx).batinf.IndexOf(ts) = -1 Then
                        Return -1
                    End If
                End If
            Next
        End If

        '測定開始時間
        If DateDiff(DateInterval.Second, dtpPriodStart.Value.Date, CDate(SecList(idx).recstr)) < 0 Then
            ' A record that starts before the first chosen day is hidden. recstr has to convert
            ' with CDate.
            Return -1
        End If

        '測定終了時間
        If DateDiff(DateInterval.Second, DateAdd(DateInterval.Day, 1, dtpPriodEnd.Value.Date), CDate(SecList(idx).recend)) >= 0 Then
            ' The limit is the midnight after the end date: a record ending 23:59:59 on the end
            ' date is shown; one ending at that midnight or later is hidden.
            Return -1
        End If

        ' SelectedIndex 0 adds no condition. Index 1 keeps records whose three statuses are all 0;
        ' 2, 3 and 4 keep records whose first, second or third status is 0; 5 keeps records in
        ' which no status is 0. These cases read siginf 0 to 2, so each record must carry three
        ' signature entries.
        Select Case ComboSingSts.SelectedIndex
            Case 1          'Unsigned
                If SecList(idx).siginf(0).sts <> 0 Or SecList(idx).siginf(1).sts <> 0 Or SecList(idx).siginf(2).sts <> 0 Then      '全員が未署名であるという条件に合致でなければ表示
                    Return -1
                End If
            Case 2          'Signed 1st
                If SecList(idx).siginf(0).sts <> 0 Then                                                                           '1人目が未署名であるという条件に合致でなければ表示      
                    Return -1
                End If
            Case 3          'Signed 2nd
                If SecList(idx).siginf(1).sts <> 0 Then                                                                           '2人目が未署名であるという条件に合致でなければ表示      
                    Return -1
                End If
            Case 4          'Signed 3rd
                If SecList(idx).siginf(2).sts <> 0 Then                                                                           '3人目が未署名であるという条件に合致でなければ表示      
                    Return -1
                End If
            Case 5          'All signed
                If SecList(idx).siginf(0).sts = 0 Or SecList(idx).siginf(1).sts = 0 Or SecList(idx).siginf(2).sts = 0 Then      '誰か１人でも未署名の場合、非表示
                    Return -1
                End If
        End Select

        ' Reached only when every active filter is satisfied.
        Return 0
    End Function

    ''' <summary>
    ''' Applies column visibility. Columns 0, 1 and 16 are always hidden. Column k from 2 up to
    ''' SecVis.Length + 1 is hidden when SecVis(k - 2) is "0" and shown otherwise; with the 14
    ''' default entries this covers columns 2 to 15.
    ''' </summary>
    Private Sub dgvCellVisible()
        '各列の可視設定（2016/09/02）
        dgvSecList.Columns(0).Visible = False       'シーケンス番号　非表示
        dgvSecList.Columns(1).Visible = False       'CRC番号 非表示
        For i As Integer = 2 To SecVis.Length + 1
            If SecVis(i - 2) = "0" Then
                dgvSecList.Columns(i).Visible = False
            Else
                dgvSecList.Columns(i).Visible = True
            End If
        Next
        dgvSecList.Columns(16).Visible = False       'ファイルパス　非表示
    End Sub

    'レコーダー情報を読み込む
    Private Sub AddRecInf()
        ' Fills the recorder combo from RecList in order, so item i belongs to RecList(i). Each
        ' item is the name, a comma, two spaces and the memo, e.g. "R01,  Line A".
        ' ComboRecoder_SelectedIndexChanged ignores index -1 while the combo has no selection.
        ComboRecoder.Items.Clear()
        If RecList IsNot Nothing Then
            For i As Integer = 0 To RecList.Length - 1
                '認識名と機器名称を二つブランクを挟んで、結合
                Dim citem As String = RecList(i).name & "," & Space(2) & RecList(i).memo

                '読み込んだ共通情報を追加
                ComboRecoder.Items.Add(citem)
            Next
        End If

    End Sub

    'データグリッドに表示する項目を選択
    Private Sub DisplayItemSelect_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DisplayItemSelect_Button.Click
        ' DlgSecItemSel is shown modally; on OK the column visibility is reapplied from SecVis.
        ' The dialog is disposed in both cases.
        Dim dsI As New DlgSecItemSel
        If dsI.ShowDialog() = DialogResult.OK Then
            '閲覧メニューの読込
            dgvCellVisible()
        End If
        dsI.Dispose()
    End Sub

    'バッチ情報を登録
    Private Sub BatchInfReg_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BatchInfReg_Button.Click
        ' Saves edited batch text. After confirmation, column 4 of every displayed row is written
        ' to the SecList entry named by its column 0, the whole SecList is saved to the selected
        ' recorder's SecList.mng, and edit mode ends. Records hidden by the filter keep their
        ' stored batch text.
        Dim msg As String = GetXmlMsg(gCulture, "msg", 21)
        If MsgBoxEx(Me, msg, MsgBoxStyle.OkCancel + MsgBoxStyle.Question, "") = Windows.Forms.DialogResult.OK Then
            dgvSecList.SelectionMode = DataGridViewSelectionMode.FullRowSelect          '行選択に切り替える
            For i As Integer = 0 To dgvSecList.Rows.Count - 1
                Dim idx As Integer = dgvSecList(0, i).Value
                ' An emptied cell can hold Nothing, which is stored as an empty string.
                If dgvSecList(4, i).Value IsNot Nothing Then
                    SecList(idx).batinf = dgvSecList(4, i).Value
                Else
                    SecList(idx).batinf = ""
                End If
            Next
            Dim fpath As String = System.IO.Path.Combine(RecList(ComboRecoder.SelectedIndex).dir, "SecList.mng")
            ' SecListWrite also rebuilds the grid through AddDgvRow, so the rows shown afterwards
            ' come from the saved SecList.
            SecListWrite(fpath, SecList)
            BatchInfReg_Button.Enabled = False      '戻るボタンをブロックする
            editFlag = False
            ButtonEnabled(True)                     '該当のボタンを操作可能にする
            Dim aq As String = GetXmlMsg(gCulture, "exsec_batch_editcancel", 0)
            Dim cmdStr As String() = Split(aq, ",")
            ' The "exsec_batch_editcancel" message holds two comma-separated labels: item 0 is
            ' used outside edit mode and item 1 while editing.
            BatchInfEdt_Button.Text = cmdStr(0)
            dgvSecList.Columns(4).ReadOnly = True
        End If
    End Sub

    'ファイル読込から起動
    Private Sub RecFileRead_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RecFileRead_Button.Click

        'dongle接続されているか確認（java版と仕様異なる）
        If CheckDongle(Me) <> 0 Then
            Exit Sub
        End If

        ' Merges recorder folders from a chosen location into fdaDirectory; the method stops
        ' earlier when CheckDongle returns nonzero. The folder dialog starts at the last chosen
        ' folder, or at the desktop if there is none.
        Dim fdlg As New FolderBrowserDialog()
        fdlg.Description = GetXmlMsg(gCulture, "msg", 22)
        fdlg.RootFolder = Environment.SpecialFolder.Desktop

        If SecSelectDirectory <> "" Then
            fdlg.SelectedPath = SecSelectDirectory                          'デフォルトのフォルダに以前選択したフォルダを適応
        Else
            fdlg.SelectedPath = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)              '以前選択したフォルダがない場合はデスクトップを指定
        End If

        fdlg.ShowNewFolderButton = False                                    '新規フォルダボタンを押下不能にする

        If fdlg.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
            ' The choice is kept in SecSelectDirectory so the next run starts there.
            SecSelectDirectory = fdlg.SelectedPath              '選択したフォルダパスを一時保のため不揮発性エリアに格納
            Dim msg As String = GetXmlMsg(gCulture, "msg", 23)      'Ex.sec管理にデータを取り込みます
            If MsgBoxEx(Me, msg, MsgBoxStyle.OkCancel + MsgBoxStyle.Question, "") = Windows.Forms.DialogResult.OK Then
                ' CheckDmtDelete decides whether ExSecRenewal deletes the copied source folders.
                ' It is cleared after each run, so deletion must be chosen again every time.
                ExSecRenewal(fdlg.SelectedPath, CheckDmtDelete.Checked)
                CheckDmtDelete.Checked = False
                ' The merged SecList.mng of the selected recorder is read again into SecList and the grid.
                ComboRecoder_SelectedIndexChanged(ComboRecoder, EventArgs.Empty)

            End If
        End If
        fdlg.Dispose()

    End Sub

    ''' <summary>
    ''' Opens the current record. It is refused when its stored CRC status (column 1) is nonzero,
    ''' when CheckCRC fails on its file, or when CheckUserFileCRC fails on the user.dat in its
    ''' folder. Otherwise it asks for a login and, on OK, passes the record back through the public
    ''' fields and closes.
    ''' </summary>
    Private Sub SecmDisplay_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SecmDisplay_Button.Click

        '選択行の固有情報を参照表示
        If dgvSecList.CurrentRow Is Nothing Then    '行選択がされていない場合は処理しない
            ' Both checks are needed because CurrentRow is Nothing when the grid is empty.
            Exit Sub
        End If
        If dgvSecList.CurrentRow.Index = -1 Then    '行選択がされていない場合は処理しない
            Exit Sub
        End If

        'dongle接続されているか確認（java版と仕様異なる）
        If CheckDongle(Me) <> 0 Then
            Exit Sub
        End If

        'secファイルが選択されている場合
        If CInt(dgvSecList.Item(1, dgvSecList.CurrentRow.Index).Value) <> 0 Then      'crc列の値が0でなければcrcエラー
            'msgBox表示 CRCが異常なデータは表示できません。
            Dim msg As String = GetXmlMsg(gCulture, "exsec_crcerror", 0)
            MsgBoxEx(Me, msg, MsgBoxStyle.Critical, "")
            Exit Sub
        End If

        ' CheckCRC runs before the login window is shown. A failure marks the record with status 1
        ' and saves SecList.mng at once, so the row turns gray and is refused at the column 1
        ' check from then on.
        If CheckCRC(SecList(CInt(dgvSecList.Item(0, dgvSecList.CurrentRow.Index).Value)).secnam, Me) = -1 Then       'secsとsecm間のcrcチェックを行う（Application.DoEvents で処理待機時間があるため表示前）
            'msgBox表示 CRCが異常なデータは表示できません。
            Dim msg As String = GetXmlMsg(gCulture, "exsec_crcerror", 0)
            MsgBoxEx(Me, msg, MsgBoxStyle.Critical, "")
            SecList(CInt(dgvSecList.Item(0, dgvSecList.CurrentRow.Index).Value)).crcsts = 1    'crcウォーニングを表示
            Dim fpath As String = System.IO.Path.Combine(RecList(ComboRecoder.SelectedIndex).dir, "SecList.mng")       'データグリッドの情報を現在のセキュリティリスト管理ファイル（SecList.mng)と設定下ルレコーダーフォルダを結合し、取得
            SecListWrite(fpath, SecList)          'セキュリティリスト管理ファイルの書き込み
            Exit Sub
        End If

        'ユーザーパスワード入力ウィンドウを生成
        Dim sc As Integer = CInt(dgvSecList.Item(0, dgvSecList.CurrentRow.Index).Value)
        '【暫定】user.datのCRC計算を行う
        If CheckUserFileCRC(System.IO.Path.Combine(Path.GetDirectoryName(SecList(sc).secnam), "user.dat"), Me) = -1 Then
            ' The user.dat next to the record file is checked before any login is asked; a failure
            ' stops here.
            Dim msg As String = GetXmlMsg(gCulture, "exsec_usercrc", 0)  'CRCが異常なユーザーリストです
            MsgBoxEx(Me, msg, MsgBoxStyle.Critical, "")
            Exit Sub
        End If


        ' The login dialog gets the same user.dat path and the account display setting, and its
        ' result decides whether the record is returned.
        Dim dlg As New DlgLogin
        dlg.fpath = System.IO.Path.Combine(Path.GetDirectoryName(SecList(sc).secnam), "user.dat")       'ユーザーファイルのパスを設定
        dlg.fdaUser = fdaUser               '設定ファイルのアカウント表示設定
        Dim ret As System.Windows.Forms.DialogResult = dlg.ShowDialog()     '入力ウィンドウを表示
        dlg.Dispose()

        If ret = System.Windows.Forms.DialogResult.OK Then
            FilePath = SecList(sc).secnam
            BatchName = SecList(sc).batinf
            mcninf = SecList(sc).mcninf         '機器情報
            mcnmemo = RecList(ComboRecoder.SelectedIndex).memo         '機器名称
            'この時点では実行中であるこの画面を閉じる
            Me.DialogResult = Windows.Forms.DialogResult.OK
            ' Closing with OK hands control back to the code that showed this dialog, which can
            ' then read the public fields.
            Me.Close()
        End If

    End Sub

    'インポート
    Private Sub Import_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Import_Button.Click
        ' Imports data from another folder. ExSecRenewal first merges its EXSEC_ folders into
        ' fdaDirectory without deleting anything. ExSecImport then copies the folder's RecList.mng
        ' and carries over batch texts, which can thus reach records the merge has just added.
        Dim fdlg As New FolderBrowserDialog()
        fdlg.Description = GetXmlMsg(gCulture, "msg", 25)      'フォルダを選択してください
        fdlg.RootFolder = Environment.SpecialFolder.Desktop
        fdlg.ShowNewFolderButton = False                                    '新規フォルダボタンを押下不能にする

        If fdlg.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
            Dim msg As String = GetXmlMsg(gCulture, "msg", 26)      'Ex.sec管理にデータを取り込みます
            If MsgBoxEx(Me, msg, MsgBoxStyle.OkCancel + MsgBoxStyle.Question, "") = Windows.Forms.DialogResult.OK Then      ' 読み込んだ情報を上書きします　キャンセル→null
                ExSecRenewal(fdlg.SelectedPath, False)      '外部リストをSecリストに反映
                ExSecImport(fdlg.SelectedPath)      '外部リストをSecリストにコピー
                ' The merged SecList.mng of the selected recorder is read again into SecList and the grid.
                ComboRecoder_SelectedIndexChanged(ComboRecoder, EventArgs.Empty)
            End If
        End If
        fdlg.Dispose()
    End Sub

    'エクスポート
    Private Sub Export_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Export_Button.Click
        ' Copies every file under fdaDirectory into the chosen folder, keeping the relative
        ' layout. A first pass only counts .secm, .secs and user.dat files in EXSEC_ folders to
        ' size the progress bar; the copy pass advances the bar for each copied file whose path
        ' contains one of those names.
        Dim fdlg As New FolderBrowserDialog()
        fdlg.Description = GetXmlMsg(gCulture, "msg", 27)      'フォルダを選択してください
        fdlg.RootFolder = Environment.SpecialFolder.Desktop
        fdlg.ShowNewFolderButton = False                                    '新規フォルダボタンを押下不能にする

        If fdlg.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
            Dim msg As String = GetXmlMsg(gCulture, "msg", 28)
            If MsgBoxEx(Me, msg, MsgBoxStyle.OkCancel + MsgBoxStyle.Question, "") = Windows.Forms.DialogResult.OK Then
                '読込中ファイル抽出ダイアログ
                msg = GetXmlMsg(gCulture, "msg", 37)
                Dim fcou As Integer = 0                '読込んだ個数を記録
                Dim i As Integer = 0
                ' GetDirectories returns only the direct subfolders of fdaDirectory, while
                ' allfiles takes every file at any depth, including files outside EXSEC_ folders.
                Dim secdirs() As String = Directory.GetDirectories(fdaDirectory)              '全てのフォルダパスを格納
                Dim allfiles() As String = Directory.GetFiles(fdaDirectory, "*", SearchOption.AllDirectories)               '全てのファイルパスを格納
                For Each Folders As String In secdirs
                    '全てのファイルパスを格納
                    Dim tmpfiles() As String = Directory.GetFiles(Folders, "*", SearchOption.AllDirectories)
                    For Each Files As String In tmpfiles
                        '抽出したフォルダパスに"EXSEC_"が含まれていれば
                        If (0 <= Folders.IndexOf("EXSEC_")) Then
                            ' A folder counts only when no backslash follows the first "EXSEC_" in
                            ' its path, that is, when the marker is in the last segment.
                            ' root\EXSEC_R01 qualifies, while a root path that itself contains
                            ' "EXSEC_" makes every folder fail this test.
                            If Folders.IndexOf("\", Folders.IndexOf("EXSEC_")) = -1 Then        '該当文字列より後方のリストにパスを含まなければ
                                '抽出したファイルパスに".secm"が含まれていれば、secmファイル発見の信号を出す
                                If (0 <= Files.IndexOf(".secm")) Or (0 <= Files.IndexOf(".secs")) Or (0 <= Files.IndexOf("user.dat")) Then

                                    ' Names are matched by substring, so any path containing
                                    ' ".secm", ".secs" or "user.dat" is counted.
                                    i += 1
                                End If
                            End If

                        End If
                    Next
                Next

                '読込中進捗バー表示
                dlgRead = New DlgReading()
                With dlgRead
                    .Owner = Me
                    .PBar.Minimum = 0           'プログレスバー初期化
                    .PBar.Value = 0
                    .LblMsg.Text = msg
                    .Show()
                    .Refresh()

                    '読込中メッセージ表示
                    .Cancel_Button.Text = GetXmlMsg(gCulture, "exsec_process_interruption_button", 0)
                    ' The label shows fcou + 1 and i + 1: with 3 counted files and none copied, it
                    ' ends in "(1/4)".
                    dlgRead.LblMsg.Text = msg & Space(1) & "(" & fcou + 1 & "/" & i + 1 & ")"      '読込中・・・（0/4414)
                    ' The bar runs from 0 to the number of counted files.
                    dlgRead.PBar.Maximum = i        'バーの最大値を再設定
                    Application.DoEvents()
                    Try
                        For Each fnam As String In allfiles
                            ' The destination path replaces fdaDirectory in the source path with
                            ' the chosen folder. With fdaDirectory "D:\Secdat" and target
                            ' "E:\Out", "D:\Secdat\EXSEC_R01\a.secm" becomes
                            ' "E:\Out\EXSEC_R01\a.secm".
                            Dim wdst As String = fnam.Replace(fdaDirectory, fdlg.SelectedPath)       'フォルダ名の置換
                            If Not System.IO.Directory.Exists(System.IO.Path.GetDirectoryName(wdst)) Then
                                System.IO.Directory.CreateDirectory(System.IO.Path.GetDirectoryName(wdst))
                                ' A newly created destination folder takes the attributes of its
                                ' source folder.
                                If System.IO.Directory.Exists(System.IO.Path.GetDirectoryName(fnam)) Then
                                    System.IO.File.SetAttributes(System.IO.Path.GetDirectoryName(wdst), System.IO.File.GetAttributes(System.IO.Path.GetDirectoryName(fnam)))
                                End If
                            End If
                            ' Existing files in the target are overwritten.
                            System.IO.File.Copy(fnam, wdst, True)
                            If (0 <= fnam.IndexOf(".secm")) Or (0 <= fnam.IndexOf(".secs")) Or (0 <= fnam.IndexOf("user.dat")) Then  '数え上げたfileの個数を表示
                                fcou += 1
                            End If

                            'ダイアログ更新
                            dlgRead.LblMsg.Text = msg & Space(1) & "(" & fcou + 1 & "/" & i + 1 & ")"      '読込中・・・（0/4414)
                            dlgRead.PBar.Value = fcou

                            Application.DoEvents()
                        Next
                    Catch fe As Exception
                        ' The first failure ends the copy. Files already copied stay in the
                        ' target, and Finally closes the progress dialog.
                        MsgBox(fe.Message, MsgBoxStyle.Critical)        '例外時ダイアログ表示
                    Finally
                        dlgRead.Dispose()           '読込中ダイアログ閉じる 例外処理return時は実行
                    End Try
                End With

            End If
        End If
        fdlg.Dispose()

    End Sub


    ''' <summary>
    ''' Reads the header of a .secm file into fSecMng. It reads the first SizeOf(stMainMngFDA)
    ''' bytes, passes the listed multi-byte fields through SwapInt32 in place, copies the bytes to
    ''' unmanaged memory and marshals them into the structure. It returns 0 on success; on any
    ''' exception it shows the message and returns -1, leaving fSecMng at the freshly reset value.
    ''' </summary>
    Private Function ReadSecmTrend(ByVal fpath As String) As Integer

        Try
            fSecMng = New stMainMngFDA(0)

            Dim gchAlloc As IntPtr                              'ポインタ
            Dim dataSize As UInteger = Marshal.SizeOf(GetType(stMainMngFDA))
            Dim rData(dataSize - 1) As Byte                

            Dim fm As New FileStream(fpath, FileMode.Open, FileAccess.Read)
            ' A file shorter than the structure fills only part of rData; the rest stays zero.
            fm.Read(rData, 0, dataSize)     '読込
            fm.Close()

            '配列とFileStream入れ替え　#3
            SwapInt32(rData(48), rData(49), rData(50), rData(51))    'orgインフォメーション読み取り開始時間
            ' Offsets 48, 52 and 56 are three 4-byte fields; the other three readers convert the
            ' same offsets.
            SwapInt32(rData(52), rData(53), rData(54), rData(55))       'orgインフォメーション読み取り終了時間
            SwapInt32(rData(56), rData(57), rData(58), rData(59))       'trendファイルサイズ

            For i As Integer = 0 To 49              'CRC
                ' These are 50 CRC values of 4 bytes each, from offset 580 up to 779; i = 49
                ' covers bytes 776 to 779. ExSecRenewal compares them, one per file, with the .dmt
                ' chain of the record.
                SwapInt32(rData(i * 4 + 580), rData(i * 4 + 581), rData(i * 4 + 582), rData(i * 4 + 583))
            Next

            ' This 4-byte field follows directly after the CRC table.
            SwapInt32(rData(780), rData(781), rData(782), rData(783))   'CRUCIBLEタイプID

            '処理後配列をポインタに変換
            gchAlloc = Marshal.AllocHGlobal(Marshal.SizeOf(GetType(stMainMngFDA)))
            Marshal.Copy(rData, 0, gchAlloc, dataSize)
            ' PtrToStructure builds fSecMng from the converted bytes, and the unmanaged block is
            ' freed right after.
            fSecMng = Marshal.PtrToStructure(gchAlloc, GetType(stMainMngFDA))
            Marshal.FreeHGlobal(gchAlloc)

        Catch ex As Exception
            MsgBoxEx(Me, ex.Message, MsgBoxStyle.Critical, "")
            Return -1
        End Try

        Return 0
    End Function

    ''' <summary>
    ''' Reads a .dmt trend header into fSecTrd with the same steps, after replacing any other
    ''' extension of fpath with .dmt. ExSecRenewal uses it to get the name of the next .dmt file in
    ''' a chain.
    ''' </summary>
    Private Function ReadMainTrend(ByVal fpath As String) As Integer
        If Path.GetExtension(fpath) <> ".dmt" Then
            fpath = Path.ChangeExtension(fpath, ".dmt")
        End If

        Try
            fSecTrd = New stMainTrd(0)

            Dim gchAlloc As IntPtr                              'ポインタ
            Dim dataSize As UInteger = Marshal.SizeOf(GetType(stMainTrd))
            Dim rData(dataSize - 1) As Byte                 'パスの文字列を読込、書き込み用のバイト型を定義

            Dim fm As New FileStream(fpath, FileMode.Open, FileAccess.Read)
            fm.Read(rData, 0, dataSize)     '読込
            fm.Close()

            'Int32に当てはまる列
            SwapInt32(rData(48), rData(49), rData(50), rData(51))       'orgインフォメーション読み取り開始時間
            SwapInt32(rData(52), rData(53), rData(54), rData(55))       'orgインフォメーション読み取り終了時間
            SwapInt32(rData(56), rData(57), rData(58), rData(59))       'trendファイルサイズ

            ' Offsets 176 and 180 are two more 4-byte fields of the trend header.
            SwapInt32(rData(176), rData(177), rData(178), rData(179))   '測定開始時間
            SwapInt32(rData(180), rData(181), rData(182), rData(183))   '測定終了時間

            ' There are 48 blocks of 82 bytes starting at offset 418, and in each the first four
            ' 2-byte values go through SwapInt16. Block i starts at 418 + 82 * i, e.g. 500 for i =
            ' 1 and 4272 for i = 47.
            For i As Integer = 0 To 47
                '2バイトごとに交換　y軸最大値（250)、y軸最大値（251)
                SwapInt16(rData(i * 82 + 418 + 0), rData(i * 82 + 418 + 1))
                SwapInt16(rData(i * 82 + 418 + 2), rData(i * 82 + 418 + 3))
                SwapInt16(rData(i * 82 + 418 + 4), rData(i * 82 + 418 + 5))
                SwapInt16(rData(i * 82 + 418 + 6), rData(i * 82 + 418 + 7))

            Next

            '処理後配列をポインタに変換
            gchAlloc = Marshal.AllocHGlobal(Marshal.SizeOf(GetType(stMainTrd)))
            Marshal.Copy(rData, 0, gchAlloc, dataSize)
            fSecTrd = Marshal.PtrToStructure(gchAlloc, GetType(stMainTrd))
            Marshal.FreeHGlobal(gchAlloc)

        Catch ex As Exception
            MsgBoxEx(Me, ex.Message, MsgBoxStyle.Critical, "")
            Return -1
        End Try

        Return 0
    End Function

    ''' <summary>
    ''' Reads a .secs header into fSubMng in the same way as ReadSecmTrend, with its own CRC table
    ''' offsets.
    ''' </summary>
    Private Function ReadSecsTrend(ByVal fpath As String) As Integer

        Try
            fSubMng = New stSubMngFDA(0)

            Dim gchAlloc As IntPtr                              'ポインタ
            Dim dataSize As UInteger = Marshal.SizeOf(GetType(stSubMngFDA))
            Dim rData(dataSize - 1) As Byte                 'パスの文字列を読込、書き込み用のバイト型を定義

            Dim fm As New FileStream(fpath, FileMode.Open, FileAccess.Read)
            fm.Read(rData, 0, dataSize)     '読込
            fm.Close()

            '配列とFileStream入れ替え　#3
            SwapInt32(rData(48), rData(49), rData(50), rData(51))    'orgインフォメーション読み取り開始時間
            SwapInt32(rData(52), rData(53), rData(54), rData(55))       'orgインフォメーション読み取り終了時間
            SwapInt32(rData(56), rData(57), rData(58), rData(59))       'trendファイルサイズ

            For i As Integer = 0 To 49              'CRC
                ' These are 50 CRC values from offset 508 to 707, followed by the 4-byte field at
                ' 708.
                SwapInt32(rData(i * 4 + 508), rData(i * 4 + 509), rData(i * 4 + 510), rData(i * 4 + 511))
            Next

            SwapInt32(rData(708), rData(709), rData(710), rData(711))   'CRUCIBLEタイプID

            '処理後配列をポインタに変換
            gchAlloc = Marshal.AllocHGlobal(Marshal.SizeOf(GetType(stSubMngFDA)))
            Marshal.Copy(rData, 0, gchAlloc, dataSize)
            fSubMng = Marshal.PtrToStructure(gchAlloc, GetType(stSubMngFDA))
            Marshal.FreeHGlobal(gchAlloc)

        Catch ex As Exception
            MsgBoxEx(Me, ex.Message, MsgBoxStyle.Critical, "")
            Return -1
        End Try

        Return 0
    End Function

    ''' <summary>
    ''' Reads a .dst trend header into fSubTrd after forcing the .dst extension, with the same steps
    ''' as ReadMainTrend but 12 blocks. It has no exception handler, so a missing or unreadable file
    ''' raises to the caller; in ExSecRenewal that is the outer Catch, which ends the whole run.
    ''' </summary>
    Private Function ReadSubTrend(ByVal fpath As String) As Integer
        If Path.GetExtension(fpath) <> ".dst" Then
            fpath = Path.ChangeExtension(fpath, ".dst")
        End If

        fSubTrd = New stSubTrd(0)

        Dim gchAlloc As IntPtr                              'ポインタ
        Dim dataSize As UInteger = Marshal.SizeOf(GetType(stSubTrd))
        Dim rData(dataSize - 1) As Byte                 'パスの文字列を読込、書き込み用のバイト型を定義

        Dim fm As New FileStream(fpath, FileMode.Open, FileAccess.Read)
        fm.Read(rData, 0, dataSize)     '読込
        fm.Close()

        'Int32に当てはまる列
        SwapInt32(rData(48), rData(49), rData(50), rData(51))       'orgインフォメーション読み取り開始時間
        SwapInt32(rData(52), rData(53), rData(54), rData(55))       'orgインフォメーション読み取り終了時間
        SwapInt32(rData(56), rData(57), rData(58), rData(59))       'trendファイルサイズ

        SwapInt32(rData(176), rData(177), rData(178), rData(179))   '測定開始時間
        SwapInt32(rData(180), rData(181), rData(182), rData(183))   '測定終了時間

        ' Block i starts at 228 + 82 * i, so the last one (i = 11) starts at 1130.
        For i As Integer = 0 To 11
            '2バイトごとに交換　y軸最大値（250)、y軸最大値（251)
            SwapInt16(rData(i * 82 + 228 + 0), rData(i * 82 + 228 + 1))     'y軸最大値
            SwapInt16(rData(i * 82 + 228 + 2), rData(i * 82 + 228 + 3))     'y軸最小値
            SwapInt16(rData(i * 82 + 228 + 4), rData(i * 82 + 228 + 5))
            SwapInt16(rData(i * 82 + 228 + 6), rData(i * 82 + 228 + 7))

        Next

        '処理後配列をポインタに変換
        gchAlloc = Marshal.AllocHGlobal(Marshal.SizeOf(GetType(stSubTrd)))
        Marshal.Copy(rData, 0, gchAlloc, dataSize)
        fSubTrd = Marshal.PtrToStructure(gchAlloc, GetType(stSubTrd))
        Marshal.FreeHGlobal(gchAlloc)

        Return 0

    End Function

    ''' <summary>
    ''' Merges every EXSEC_ subfolder of folder into fdaDirectory. For each one it finds or adds the
    ''' RecList entry, loads that recorder's SecList.mng, and walks all files in name order, adding
    ''' new .secm/.secs records after checking their trend chains or refreshing known ones. It then
    ''' marks records whose user.dat fails its CRC, copies new record folders and the prm folder,
    ''' optionally deletes the sources, and writes the merged list.
    ''' </summary>
    Private Sub ExSecRenewal(ByVal folder As String, ByVal filedelete As Boolean)
        Dim ftot As Integer = 0                '処理総数を記録
        Dim fcou As Integer = 0                '読込んだ個数を記録

        Dim secdirs() As String = Directory.GetDirectories(folder)              '全てのフォルダパスを格納
        ' Sorting fixes the folder order by name, whatever order the file system returns.
        Array.Sort(secdirs)         'Windows(NTFS)と同じ名前順(Monoでは順不同)

        '読込中進捗バー表示
        dlgRead = New DlgReading()
        With dlgRead
          Try
            ' CancelMode gives the progress dialog a cancel button whose press sets CancelExe. The
            ' file loop checks it only when the folder changes.
            .CancelMode = True
            .Owner = Me
            .PBar.Minimum = 0           'プログレスバー初期化
            .PBar.Value = 0
            .Show()
            .Refresh()

            .Cancel_Button.Text = GetXmlMsg(gCulture, "exsec_process_interruption_button", 0)
            Dim msg As String = GetXmlMsg(gCulture, "msg", 38)
            For Each Folders As String In secdirs
                '全てのファイルパスを格納
                Dim tmpfiles() As String = Directory.GetFiles(Folders, "*", SearchOption.AllDirectories)
                For Each Files As String In tmpfiles
                    '抽出したフォルダパスに"EXSEC_"が含まれていれば
                    If (0 <= Folders.IndexOf("EXSEC_")) Then
                        ' This uses the same test as the export count: only folders with "EXSEC_"
                        ' in their last segment, and files whose path contains .secm, .secs or
                        ' user.dat.
                        If Folders.IndexOf(Path.DirectorySeparatorChar, Folders.IndexOf("EXSEC_")) = -1 Then        '該当文字列より後方のリストにパスを含まなければ
                            '抽出したファイルパスに".secm"が含まれていれば、secmファイル発見の信号を出す
                            If (0 <= Files.IndexOf(".secm")) Or (0 <= Files.IndexOf(".secs")) Or (0 <= Files.IndexOf("user.dat")) Then
                                ftot += 1
                            End If
                        End If
                    End If
                Next

            Next

            '対象ファイルが0であればここで反転
            If ftot <= 0 Then
                ' With nothing to merge, a message is shown and the run ends; the Finally block
                ' below still runs.
                msg = GetXmlMsg(gCulture, "msg", 41)
                MsgBoxEx(Me, msg, MsgBoxStyle.Exclamation, "")
                dlgRead.Dispose()
                Exit Sub
            End If

            '読込中メッセージ表示
            dlgRead.LblMsg.Text = msg & Space(1) & "(" & fcou + 1 & "/" & ftot + 1 & ")"      '読込中・・・（0/4414)
            ' The bar runs from 0 to ftot and is moved to fcou after each file.
            dlgRead.PBar.Maximum = ftot        'バーの最大値を再設定
            Application.DoEvents()

            ' The second pass over the same sorted folders does the merge.
            For Each Folders As String In secdirs
                Console.WriteLine(Folders)
                '抽出したフォルダパスに"EXSEC_"が含まれていれば
                If (0 <= Folders.IndexOf("EXSEC_")) Then
                    If Folders.IndexOf(Path.DirectorySeparatorChar, Folders.IndexOf("EXSEC_")) = -1 Then        '該当文字列より後方のリストにパスを含まなければ
                        Dim ridx As Integer = -1
                        ' The recorder name is the text after "EXSEC_": folder "EXSEC_R01" gives
                        ' "R01", matched exactly against RecList names.
                        Dim ecf As String = Folders.Substring(Folders.IndexOf("EXSEC_") + 6)
                        If RecList IsNot Nothing Then
                            For i As Integer = 0 To RecList.Length - 1
                                If RecList(i).name = ecf Then
                                    ridx = i
                                    Exit For
                                End If
                            Next
                        End If
                        ' An unknown name gets a new RecList entry with an empty memo and the
                        ' folder fdaDirectory\EXSEC_<name>. RecListWrite saves the list at once
                        ' and refills the combo.
                        If ridx = -1 Then
                            '該当のフォルダ名がなければ
                            Dim rcnt As Integer
                            If RecList IsNot Nothing Then
                                rcnt = RecList.Length
                            Else
                                rcnt = 0
                            End If
                            ReDim Preserve RecList(rcnt)
                            RecList(rcnt) = New stRecList(0)
                            RecList(rcnt).name = ecf
                            RecList(rcnt).memo = ""
                            RecList(rcnt).dir = System.IO.Path.Combine(fdaDirectory, Folders.Substring(Folders.IndexOf("EXSEC_")))
                            RecListWrite()
                            ridx = rcnt
                        End If

                        '読込時点
                        Dim fpath As String = System.IO.Path.Combine(RecList(ridx).dir, "SecList.mng")

                        '設定ファイルが存在する場合は読込
                        Dim ammSecList() As stSecList = Nothing                 '管理リストに使用
                        ' The recorder's current SecList.mng, if any, is the base that this
                        ' folder's records are merged into; with no file, the list starts as
                        ' Nothing.
                        If System.IO.File.Exists(fpath) Then
                            Dim f As Integer = FreeFile()
                            FileOpen(f, fpath, OpenMode.Input)
                            Try
                                ReadFDAManageFileSub(f, ammSecList)
                            Finally
                                FileClose(f)
                            End Try
                        Else
                            '設定ファイルが存在しない場合は初期化
                            ammSecList = Nothing
                        End If

                        ' Collects the folders that contain a newly added .secm or .secs record;
                        ' after the file loop, each is copied whole into fdaDirectory.
                        Dim fSubSeclist As New List(Of String)                  'DST/DMTが変化するフォルダ
                        ' Collects the destination folders whose user.dat failed its CRC. Their
                        ' records are marked after the file loop, once every record of the folder
                        ' is in ammSecList.
                        Dim badUserDirs As New List(Of String)                  'user.datのCRCが異常なフォルダ(集約先)
                        'フォルダ内のファイルを検出
                        Dim folderFiles() As String = Directory.GetFiles(Folders, "*", SearchOption.AllDirectories)
                        ' Name order keeps the files of one record folder together, which the
                        ' folder-change test for cancelling relies on.
                        Array.Sort(folderFiles)     '名前順(記録の並び)
                        Dim foldercur As String = ""
                        Dim folderpre As String = ""
                        For Each Files As String In folderFiles

                            'フォルダパスでprectが変わったときだけユーザーにメッセージ
                            Console.WriteLine(Files)
                            foldercur = Path.GetDirectoryName(Files)

                            ' A pending cancel is acted on only when this file's folder differs
                            ' from the previous file's. Yes stops the file loop and then the whole
                            ' run; No clears the request and continues.
                            If dlgRead.CancelExe And foldercur <> folderpre Then
                                '中止メッセージ表示
                                msg = GetXmlMsg(gCulture, "msg", 39)      '新規フォルダの探索を中止しますか？
                                If MsgBoxEx(Me, msg, MsgBoxStyle.Question + MsgBoxStyle.YesNo, "") = Windows.Forms.DialogResult.Yes Then
                                    Exit For
                                Else
                                    '中止解除
                                    dlgRead.CancelExe = False
                                    dlgRead.LblMsg.Text = msg & Space(1) & "(" & fcou + 1 & "/" & ftot + 1 & ")"
                                End If
                            End If
                            folderpre = foldercur

                            ' A file counts as .secm when its path contains that text. It is
                            ' matched against the list by file name only, ignoring folders, and if
                            ' several entries share the name, the last one wins.
                            If 0 <= Files.IndexOf(".secm") Then             'secmファイルが含まれていれば
                                Console.WriteLine("secmファイルopen")
                                '読込結果の管理リストから該当項目を検索し、番号を取得
                                Dim fSidx As Integer = 0
                                Dim fSnum As Integer = 0
                                If ammSecList IsNot Nothing Then
                                    For i As Integer = 0 To ammSecList.Length - 1         '管理リストより１つずつ該当リストを検索
                                        If Path.GetFileName(ammSecList(i).secnam) = Path.GetFileName(Files) Then        'フォルダのフルパス部分を除去してパス比較
                                            fSidx = -1
                                            fSnum = i
                                        End If
                                    Next
                                End If

                                '管理リストにない項目であれば新規追加
                                If Not fSidx = -1 Then
                                    ' For a new record, its folder is queued for copying, its
                                    ' header is read and its CRC is checked. seccsr becomes 1 when
                                    ' CheckCRC fails on the .secm itself and 2 when only a .dmt
                                    ' file mismatches; 1 is never replaced by 2.
                                    Dim seccsr As Integer = 0
                                    If Not fSubSeclist.Contains(Path.GetDirectoryName(Files)) Then        'フォルダパスに変化があればシーケンシャルナンバーが増えている
                                        fSubSeclist.Add(Path.GetDirectoryName(Files))                       '親フォルダパスを格納
                                    End If

                                    '親secmファイルの読込
                                    If ReadSecmTrend(Files) <> 0 Then   '読込結果が失敗であればレコード追加は無効
                                        ' An unreadable header skips the rest of this file's
                                        ' handling, including the progress count.
                                        Continue For
                                    End If

                                    'secmファイルのCRCチェック
                                    If CheckCRC(Files, Me) = -1 Then             'crc比較してNGならcrcsts = 1
                                        seccsr = 1
                                    End If

                                    'Secsファイル格納フォルダとsecmファイルが合致するまで無効
                                    Dim mainExist As Boolean = True

                                    Dim seccsrCnt As Integer = 0           'secmCRCステータスをファイルごとにカウント
                                    ' The .dmt chain starts at topfname and ends at lastfname,
                                    ' both taken from the header and resolved in the .secm's
                                    ' folder.
                                    Dim firstTrd As String = System.IO.Path.Combine(Path.GetDirectoryName(Files), SetByteToStr(fSecMng.subhed.topfname) & ".dmt")        'データ先頭のDMTパスを設定
                                    Dim latestTrd As String = System.IO.Path.Combine(Path.GetDirectoryName(Files), SetByteToStr(fSecMng.subhed.lastfname) & ".dmt")      'データ末端のDMTパスを設定
                                    ' Walks the chain, checking the k-th .dmt file against
                                    ' dmtcrc(k). With chain A, B, C: A is checked against entry 0
                                    ' and read to find B, then B against entry 1 and read to find
                                    ' C; C equals lastfname, so it is checked against entry 2 and
                                    ' the loop ends. Without reaching the end, the loop stops
                                    ' after 50 files, one per CRC entry.
                                    While mainExist                                                                                                                      'パスを遡っていき、該当するURIがあればデータを一覧に追加
                                        If latestTrd = firstTrd Then    'データ末端に到着したとき
                                            mainExist = False
                                        End If

                                        Dim crc As UShort = getFileCRC(firstTrd, Me)                                            'DMTファイルからCRC番号を逆算
                                        If System.Convert.ToUInt16(fSecMng.crc.dmtcrc(seccsrCnt)) <> crc Then                             '計算したCRC番号を事前に読み込んだDMT内対応CRC番号と比較し、異なったらメッセージを追加
                                            Console.WriteLine("CRC check NG file=" + firstTrd)
                                            If seccsr = 0 Then          'まだseccsrが設定されていなければ
                                                seccsr = 2
                                            End If

                                        End If

                                        If mainExist = True Then      '次のを参照
                                            seccsrCnt += 1
                                            ' The return value of ReadMainTrend is not checked. If
                                            ' the read fails, fSecTrd is the freshly reset
                                            ' structure and the next name comes from it; the
                                            ' 50-file limit still ends the loop.
                                            ReadMainTrend(firstTrd)
                                            firstTrd = System.IO.Path.Combine(Path.GetDirectoryName(Files), SetByteToStr(fSecTrd.subhed.nextfname) & ".dmt")       '次のDMTファイルパス指定
                                        End If

                                        If seccsrCnt >= 50 Then
                                            Exit While
                                        End If
                                    End While

                                    '新規のアイテムを用意し、情報書き込み
                                    Dim aAmmsc As Integer = 0          'Ex.sec管理リストの要素数がカウント
                                    If ammSecList IsNot Nothing Then
                                        aAmmsc = ammSecList.Length
                                    End If

                                    ' The new record is appended at the end of ammSecList, and
                                    ' ReDim Preserve keeps the existing entries.
                                    ReDim Preserve ammSecList(aAmmsc)
                                    ammSecList(aAmmsc) = New stSecList(0)
                                    ' batinf starts empty; ExSecImport or the batch editor can
                                    ' fill it later.
                                    ammSecList(aAmmsc).crcsts = seccsr
                                    ammSecList(aAmmsc).mcninf = SetByteToStr(fSecMng.hed.serialno)      '(0～29)_機器シリアルNo.
                                    ammSecList(aAmmsc).rectyp = 0                                       '記録タイプであるためSECm
                                    ammSecList(aAmmsc).batinf = ""                                      'バッチ情報はコメント文で初期化の表記

                                    ' Start and end come from the header's runtime and update
                                    ' fields via ConvToDate.
                                    ammSecList(aAmmsc).recstr = ConvToDate(fSecMng.subhed.runtime)      '最新記録開始時刻
                                    ammSecList(aAmmsc).recend = ConvToDate(fSecMng.subhed.update)       '最新記録終了時刻

                                    Dim orgends As String = ConvToDate(fSecMng.subhed.stoptime)         '才例外終了時刻を示す文字列
                                    Dim checkTime As New Date(0)                                        '0時0分0秒時刻
                                    ' orgend is set only when the stop-time text differs from the
                                    ' text of a zero Date, so records without a stop time keep the
                                    ' default orgend, which SetCellBackColor later tests.
                                    If orgends <> checkTime.ToString Then                               '中断がある場合はコメント表記
                                        ammSecList(aAmmsc).orgend = orgends
                                    End If

                                    ' Each signature slot keeps user and optchar joined by one
                                    ' space, the status as text, and the time converted from Unix
                                    ' time.
                                    For i As Integer = 0 To ammSecList(aAmmsc).siginf.Length - 1    'ユーザーごと署名配列
                                        '署名情報を順に読み込み
                                        ammSecList(aAmmsc).siginf(i).user = SetByteToStr(fSecMng.sig(i).user) & Space(1) & SetByteToStr(fSecMng.sig(i).optchar)
                                        ammSecList(aAmmsc).siginf(i).sts = fSecMng.sig(i).sinsts.ToString       'タイプ文字列をint型からstring型にキャストし格納
                                        ammSecList(aAmmsc).siginf(i).time = FromUnixTime(fSecMng.sig(i).sintime).ToString       'UNIX時間から日付時刻型へ変換
                                    Next

                                    ' The record's path is where its file will be after copying,
                                    ' with folder replaced by fdaDirectory. For example, folder
                                    ' "D:\In" and file "D:\In\EXSEC_R01\0003\a.secm" give
                                    ' fdaDirectory\EXSEC_R01\0003\a.secm.
                                    Dim folder1 As String = System.IO.Path.Combine(fdaDirectory, convertAbsolutePathToRelativePath(folder, System.IO.Path.GetDirectoryName(Files)))
                                    ammSecList(aAmmsc).secnam = System.IO.Path.Combine(folder1, System.IO.Path.GetFileName(Files))  '該当するsecmファイル名

                                Else    'secmファイルのデータを更新する項目
                                    'フォルダ内のファイルをコピー
                                    '同名のファイルが存在するときに、比較してコピー
                                    Dim dfiles() As String = Directory.GetFiles(System.IO.Path.GetDirectoryName(Files))            '変更先のフォルダ内ファイルすべて
                                    ' For a known record, the other files of this folder are
                                    ' copied into the stored record's folder, skipping .secm and
                                    ' .secs files. A file is copied when it is missing there or
                                    ' when the source was written later: target 10:00:00 and
                                    ' source 10:00:05 differ by 5 s, so it is copied, while equal
                                    ' or older sources are skipped.
                                    Dim dsafe As String = System.IO.Path.GetDirectoryName(ammSecList(fSnum).secnam)                       'シーケンスの進んでいないフォルダ
                                    For Each dtxt As String In dfiles
                                        Dim dttmp As String = Path.Combine(dsafe, System.IO.Path.GetFileName(dtxt))
                                        If dtxt.IndexOf(".secm") = -1 And dtxt.IndexOf(".secs") = -1 Then
                                            Dim cup As Integer = 1                      'コピー命令
                                            If System.IO.File.Exists(dttmp) = True Then
                                                If DateDiff(DateInterval.Second, System.IO.File.GetLastWriteTime(dttmp), System.IO.File.GetLastWriteTime(dtxt)) <= 0 Then
                                                    cup = 0         'コピー先の方が更新時刻が新しかった場合はコピー先が新しいと解釈
                                                End If
                                            End If
                                            If cup = 1 Then         'コピー命令あればここでコピー
                                                System.IO.File.Copy(dtxt, dttmp, True)
                                            End If
                                        End If
                                    Next

                                    ' The new header is read next; a failure leaves the stored
                                    ' record unchanged.
                                    If ReadSecmTrend(Files) <> 0 Then   '読込結果が失敗であればレコードの時刻統一はなし
                                        Continue For
                                    End If

                                    '今回読み込み行うmainの位置と管理リストの位置が同じであればスキップ
                                    If Not DateTime.Compare(ammSecList(fSnum).recend, ConvToDate(fSecMng.subhed.update)) = 0 Then
                                        '該当行（レコード）のendtimeが現secmファイルと異なっていれば更新

                                        '各ヘッドに書かれている測定終了時刻が異なればコピー
                                        'Admin権限・Master権限の場合いには、末尾の読み込みを行う（essが予期しない動作をしないため）
                                        '再現ファイルを見つけたとき再現途中で終了されたデータの場合⇒測定続行
                                        '通常動作ではEss上に反映させるため、コピー後Admin・Master動作ならデータの差分挿入・End取り込み⇒シーケンスコピー
                                        Dim undoneMeasure As Integer = 0
                                        ' If the stored end time differs from the header's update
                                        ' time, the record is refreshed. When any stored status is
                                        ' not "0", the user is asked first with message 44, [0]
                                        ' replaced by the file name. Cancel leaves the record as
                                        ' it was, but the files copied just above stay copied.
                                        For si As Integer = 0 To ammSecList(fSnum).siginf.Length - 1
                                            If ammSecList(fSnum).siginf(si).sts <> "0" Then
                                                undoneMeasure = 1
                                                Exit For
                                            End If
                                        Next

                                        If undoneMeasure = 1 Then   '再現未了のものが見つかったとき
                                            Dim fcopysub As String
                                            fcopysub = XmlModule.GetXmlMsg(gCulture, "msg", 44)
                                            fcopysub = fcopysub.Replace("[0]", Path.GetFileName(Files))  '　一致しないファイル名をコメント内に表示

                                            If MsgBoxEx(Me, fcopysub, MsgBoxStyle.OkCancel + MsgBoxStyle.Question, "") <> Windows.Forms.DialogResult.OK Then        '　OKであれば以降ファイル変更・ステータス変更実行
                                                Continue For
                                            End If
                                        End If

                                        '既存ファイルにコピー
                                        System.IO.File.Copy(Files, ammSecList(fSnum).secnam, True)
                                        ' Only the .secm file, end time, stop time and signatures
                                        ' are replaced; crcsts, recstr and batinf keep their
                                        ' stored values.
                                        ammSecList(fSnum).recend = ConvToDate(fSecMng.subhed.update)       '最新記録終了時刻

                                        Dim orgends As String = ConvToDate(fSecMng.subhed.stoptime)         '才例外終了時刻を示す文字列
                                        Dim checkTime As New Date(0)                                        '0時0分0秒時刻
                                        If orgends <> checkTime.ToString Then                               '中断がある場合はコメント表記
                                            ammSecList(fSnum).orgend = orgends
                                        End If

                                        For i As Integer = 0 To ammSecList(fSnum).siginf.Length - 1    'ユーザーごと署名配列
                                            '署名情報を順に読み込み
                                            ammSecList(fSnum).siginf(i).user = SetByteToStr(fSecMng.sig(i).user) & Space(1) & SetByteToStr(fSecMng.sig(i).optchar)
                                            ammSecList(fSnum).siginf(i).sts = fSecMng.sig(i).sinsts.ToString       'タイプ文字列をint型からstring型にキャストし格納
                                            ammSecList(fSnum).siginf(i).time = FromUnixTime(fSecMng.sig(i).sintime).ToString       'UNIX時間から日付時刻型へ変換
                                        Next
                                    End If
                                End If

                                ' Counted for the progress bar; the Continue For paths above skip
                                ' this count.
                                fcou += 1
                                'ダイアログ更新
                                Application.DoEvents()
                            End If
                            '- - - - - - - - - - - - - - - - - - - - -

                            If 0 <= Files.IndexOf(".secs") Then   'secsファイルが含まれていれば

                                ' This .secs branch mirrors the .secm branch: ReadSecsTrend fills
                                ' fSubMng, the chain is of .dst files read with ReadSubTrend, and
                                ' new records get rectyp 1.
                                Console.WriteLine("secsファイルopen")
                                '読込結果の管理リストから該当項目を検索し、番号を取得
                                Dim fSidx As Integer = 0
                                Dim fSnum As Integer = 0
                                If ammSecList IsNot Nothing Then
                                    For i As Integer = 0 To ammSecList.Length - 1         '管理リストより１つずつ該当リストを検索
                                        If Path.GetFileName(ammSecList(i).secnam) = Path.GetFileName(Files) Then        'フォルダのフルパス部分を除去してパス比較
                                            fSidx = -1
                                            fSnum = i
                                        End If
                                    Next
                                End If

                                '管理リストにない項目であれば新規追加
                                If Not fSidx = -1 Then
                                    Dim seccsr As Integer = 0
                                    If Not fSubSeclist.Contains(Path.GetDirectoryName(Files)) Then        'フォルダパスに変化があればシーケンシャルナンバーが増えている
                                        fSubSeclist.Add(Path.GetDirectoryName(Files))                       '親フォルダパスを格納
                                    End If

                                    '親secsファイルの読込
                                    If ReadSecsTrend(Files) <> 0 Then   '読込結果が失敗であればレコード追加は無効
                                        Continue For
                                    End If

                                    'secsファイルのCRCチェック
                                    If CheckCRC(Files, Me) = -1 Then             'crc比較してNGならcrcsts = 1
                                        seccsr = 1
                                    End If

                                    'Secsファイル格納フォルダとsecmファイルが合致するまで無効
                                    Dim mainExist As Boolean = True

                                    Dim seccsrCnt As Integer = 0           'secmCRCステータスをファイルごとにカウント
                                    Dim firstTrd As String = System.IO.Path.Combine(Path.GetDirectoryName(Files), SetByteToStr(fSubMng.subhed.topfname) & ".dst")        'データ先頭のDSTパスを設定
                                    Dim latestTrd As String = System.IO.Path.Combine(Path.GetDirectoryName(Files), SetByteToStr(fSubMng.subhed.lastfname) & ".dst")      'データ末端のDSTパスを設定
                                    While mainExist                                                                                                                      'パスを遡っていき、該当するURIがあればデータを一覧に追加
                                        If latestTrd = firstTrd Then    'データ末端に到着したとき
                                            mainExist = False
                                        End If

                                        Dim crc As UShort = getFileCRC(firstTrd, Me)                                            'DSTファイルからCRC番号を逆算
                                        If System.Convert.ToUInt16(fSubMng.crc.dmtcrc(seccsrCnt)) <> crc Then                             '計算したCRC番号を事前に読み込んだDST内対応CRC番号と比較し、異なったらメッセージを追加
                                            If seccsr = 0 Then      'まだseccsrが設定されていなければ
                                                seccsr = 2
                                            End If
                                            Console.WriteLine("CRC check NG file=" + firstTrd)
                                        End If

                                        If mainExist = True Then      '次のを参照
                                            seccsrCnt += 1
                                            ' A failure inside ReadSubTrend is not caught here and
                                            ' ends the whole merge in the outer Catch.
                                            ReadSubTrend(firstTrd)
                                            firstTrd = System.IO.Path.Combine(Path.GetDirectoryName(Files), SetByteToStr(fSubTrd.subhed.nextfname) & ".dst")       '次のDSTファイルパス指定
                                        End If

                                        If seccsrCnt >= 50 Then
                                            Exit While
                                        End If
                                    End While

                                    '新規のアイテムを用意し、情報書き込み
                                    Dim aAmmsc As Integer = 0          'Ex.sec管理リストの要素数がカウント
                                    If ammSecList IsNot Nothing Then
                                        aAmmsc = ammSecList.Length
                                    End If

                                    ReDim Preserve ammSecList(aAmmsc)
                                    ammSecList(aAmmsc) = New stSecList(0)
                                    ammSecList(aAmmsc).crcsts = seccsr
                                    ammSecList(aAmmsc).mcninf = SetByteToStr(fSubMng.hed.serialno)      '(0～29)_機器シリアルNo.
                                    ammSecList(aAmmsc).rectyp = 1                                       '記録タイプであるためSECs
                                    ammSecList(aAmmsc).batinf = ""                                      'バッチ情報はコメント文で初期化の表記

                                    ammSecList(aAmmsc).recstr = ConvToDate(fSubMng.subhed.runtime)      '最新記録開始時刻
                                    ammSecList(aAmmsc).recend = ConvToDate(fSubMng.subhed.update)       '最新記録終了時刻

                                    Dim orgends As String = ConvToDate(fSubMng.subhed.stoptime)         '才例外終了時刻を示す文字列
                                    Dim checkTime As New Date(0)                                        '0時0分0秒時刻
                                    If orgends <> checkTime.ToString Then                               '中断がある場合はコメント表記
                                        ammSecList(aAmmsc).orgend = orgends
                                    End If

                                    For i As Integer = 0 To ammSecList(aAmmsc).siginf.Length - 1    'ユーザーごと署名配列
                                        '署名情報を順に読み込み
                                        ammSecList(aAmmsc).siginf(i).user = SetByteToStr(fSubMng.sig(i).user) & Space(1) & SetByteToStr(fSubMng.sig(i).optchar)
                                        ammSecList(aAmmsc).siginf(i).sts = fSubMng.sig(i).sinsts.ToString       'タイプ文字列をint型からstring型にキャストし格納
                                        ammSecList(aAmmsc).siginf(i).time = FromUnixTime(fSubMng.sig(i).sintime).ToString       'UNIX時間から日付時刻型へ変換
                                    Next

                                    Dim folder1 As String = System.IO.Path.Combine(fdaDirectory, convertAbsolutePathToRelativePath(folder, System.IO.Path.GetDirectoryName(Files)))
                                    ammSecList(aAmmsc).secnam = System.IO.Path.Combine(folder1, System.IO.Path.GetFileName(Files))  '該当するsecsファイル名
                                Else  'secsファイルのデータを更新する項目

                                    'ファイルを追加していき、既存ファイルとの日付比較が0以下のとき
                                    '新しいファイルで上書き
                                    '排他制御の必要あり
                                    'PCが更新をしていたときの完全防備
                                    'ファイルコピー
                                    Dim dfiles() As String = Directory.GetFiles(System.IO.Path.GetDirectoryName(Files))            '変更先のフォルダ内ファイルすべて
                                    ' Uses the same copy rule as the .secm branch: only missing or
                                    ' newer files, and never .secm or .secs.
                                    Dim dsafe As String = System.IO.Path.GetDirectoryName(ammSecList(fSnum).secnam)                       'シーケンスの進んでいないフォルダ
                                    For Each dtxt As String In dfiles
                                        Dim dttmp As String = Path.Combine(dsafe, System.IO.Path.GetFileName(dtxt))
                                        If dtxt.IndexOf(".secm") = -1 And dtxt.IndexOf(".secs") = -1 Then
                                            Dim cup As Integer = 1                      'コピー命令
                                            If System.IO.File.Exists(dttmp) = True Then
                                                If DateDiff(DateInterval.Second, System.IO.File.GetLastWriteTime(dttmp), System.IO.File.GetLastWriteTime(dtxt)) <= 0 Then
                                                    cup = 0         'コピー先の方が更新時刻が新しかった場合はコピー先が新しいと解釈
                                                End If
                                            End If
                                            If cup = 1 Then         'コピー命令あればここでコピー
                                                System.IO.File.Copy(dtxt, dttmp, True)
                                            End If
                                        End If
                                    Next

                                    If ReadSecsTrend(Files) <> 0 Then   '読込結果が失敗であればレコードの時刻統一はなし
                                        Continue For
                                    End If

                                    '今回読み込み行うmainの位置と管理リストの位置が同じであればスキップ
                                    If Not DateTime.Compare(ammSecList(fSnum).recend, ConvToDate(fSubMng.subhed.update)) = 0 Then

                                        '該当行（レコード）のendtimeが現secsファイルと異なっていれば更新

                                        '各ヘッドに書かれている測定終了時刻が異なればコピー
                                        'Admin権限・Master権限の場合いには、末尾の読み込みを行う（essが予期しない動作をしないため）
                                        '再現ファイルを見つけたとき再現途中で終了されたデータの場合⇒測定続行
                                        '通常動作ではEss上に反映させるため、コピー後Admin・Master動作ならデータの差分挿入・End取り込み⇒シーケンスコピー
                                        Dim undoneMeasure As Integer = 0
                                        For si As Integer = 0 To ammSecList(fSnum).siginf.Length - 1
                                            If ammSecList(fSnum).siginf(si).sts <> "0" Then
                                                undoneMeasure = 1
                                                Exit For
                                            End If
                                        Next

                                        If undoneMeasure = 1 Then   '再現未了のものが見つかったとき
                                            Dim fcopysub As String
                                            fcopysub = XmlModule.GetXmlMsg(gCulture, "msg", 44)
                                            fcopysub = fcopysub.Replace("[0]", Path.GetFileName(Files))  '　一致しないファイル名をコメント内に表示

                                            If MsgBoxEx(Me, fcopysub, MsgBoxStyle.OkCancel + MsgBoxStyle.Question, "") <> Windows.Forms.DialogResult.OK Then        '　OKであれば以降ファイル変更・ステータス変更実行
                                                Continue For
                                            End If
                                        End If

                                        '既存ファイルにコピー
                                        System.IO.File.Copy(Files, ammSecList(fSnum).secnam, True)
                                        ammSecList(fSnum).recend = ConvToDate(fSubMng.subhed.update)       '最新記録終了時刻

                                        Dim orgends As String = ConvToDate(fSubMng.subhed.stoptime)         '才例外終了時刻を示す文字列
                                        Dim checkTime As New Date(0)                                        '0時0分0秒時刻
                                        If orgends <> checkTime.ToString Then                               '中断がある場合はコメント表記
                                            ammSecList(fSnum).orgend = orgends
                                        End If

                                        For i As Integer = 0 To ammSecList(fSnum).siginf.Length - 1    'ユーザーごと署名配列
                                            '署名情報を順に読み込み
                                            ammSecList(fSnum).siginf(i).user = SetByteToStr(fSubMng.sig(i).user) & Space(1) & SetByteToStr(fSubMng.sig(i).optchar)
                                            ammSecList(fSnum).siginf(i).sts = fSubMng.sig(i).sinsts.ToString       'タイプ文字列をint型からstring型にキャストし格納
                                            ammSecList(fSnum).siginf(i).time = FromUnixTime(fSubMng.sig(i).sintime).ToString       'UNIX時間から日付時刻型へ変換
                                        Next
                                    End If
                                End If

                                fcou += 1
                                'ダイアログ更新
                                Application.DoEvents()
                            End If

                            'user.datがあれば
                            If (0 <= Files.IndexOf("user.dat")) Then
                                Console.WriteLine(Files)
                                ' Checks user.dat by reading a structure-sized block and inverting
                                ' every byte with Xor &HFF. The CRC is computed over all but the
                                ' last 4 bytes and compared with the value built from the last 2
                                ' bytes; for a 100-byte block, bytes 0 to 95 are checked against
                                ' bytes 98 and 99. A mismatch queues the record folder for
                                ' marking.
                                fUsrInf = New stUsrFile(0)
                                Try         '例外時にはMsgBoxを開くとともに画面を閉じる

                                    Dim dataSize As UInteger = Marshal.SizeOf(GetType(stUsrFile))
                                    Dim rData(dataSize - 1) As Byte                 'パスの文字列を読込、書き込み用のバイト型を定義
                                    Dim crcUser As UInt16
                                    Dim fm As New FileStream(Files, FileMode.Open, FileAccess.Read)
                                    fm.Read(rData, 0, dataSize)     '読込
                                    fm.Close()

                                    '0～データサイズいっぱいまで反転（Sum8,Sum16以外はbit反転）
                                    For i As Integer = 0 To dataSize - 1
                                        rData(i) = rData(i) Xor &HFF
                                    Next

                                    Dim crc As UInt16
                                    crc = CalcCrcValue(rData, 0, rData.Length - 4)  '自身をCRC計算値
                                    'データ末尾に格納されたCRC値と計算したCRC値を比較する
                                    crcUser = ConvByteToUInt16(rData(rData.Length - 2), rData(rData.Length - 1))
                                    'IIfによる精査に変更(2016/12/13)
                                    Dim icrc As Integer = IIf(crc = crcUser, 0, -1)
                                    If icrc = -1 Then
                                        ' The records of this folder (under fdaDirectory) are marked
                                        ' after the file loop, as their .secm/.secs may come later.
                                        badUserDirs.Add(System.IO.Path.Combine(fdaDirectory, convertAbsolutePathToRelativePath(folder, Path.GetDirectoryName(Files))))
                                    End If

                                Catch ex As Exception
                                    MsgBoxEx(Me, ex.Message, MsgBoxStyle.Critical, "")      'ex error

                                    ' A read failure shows the error and asks the form to close;
                                    ' the file loop itself goes on.
                                    Me.Close()
                                End Try

                                fcou += 1
                                'ダイアログ更新
                                Application.DoEvents()
                            End If

                            ' While a cancel request is pending, the label and bar are left as
                            ' they are.
                            If Not dlgRead.CancelExe Then
                                'dialogのリフレッシュ
                                dlgRead.LblMsg.Text = msg & Space(1) & "(" & fcou + 1 & "/" & ftot + 1 & ")"
                                dlgRead.PBar.Value = fcou
                            End If
                            Application.DoEvents()

                        Next

                        ' A confirmed cancel also ends the folder loop, so this folder's list,
                        ' copies and deletions are skipped, along with every later folder.
                        If dlgRead.CancelExe Then   '処理中に中止押されていれば親ループも中止
                            Exit For
                        End If
                        ' user.datのCRC異常: そのフォルダの記録でstatusがデフォルトのものを２(user info error)に
                        If ammSecList IsNot Nothing Then
                            For Each bad As String In badUserDirs
                                For i As Integer = 0 To ammSecList.Length - 1
                                    ' A record is marked 2 when its path starts with a failing
                                    ' folder and its status is still 0, so status 1 from a failed
                                    ' CheckCRC is kept. The folder path ends with a separator, so
                                    ' ...\0001\ does not match records in ...\00010\.
                                    If ammSecList(i).secnam.IndexOf(bad) = 0 AndAlso ammSecList(i).crcsts = 0 Then
                                        ammSecList(i).crcsts = 2
                                    End If
                                Next
                            Next
                        End If
                        '以降ループ内　同系統フォルダで処理完結するファイル（現在のフォルダ以降をコピー、当フォルダ内のStsファイルを書き換え）
                        '親フォルダパスがSubSequencialリストにあれば処理を行う
                        For i As Integer = 0 To fSubSeclist.Count - 1
                            '該当Exsecフォルダパスと異なるフォルダパスからフォルダ名を抽出
                            Dim ctarget As String = fSubSeclist.Item(i)
                            'ctargetはfilesと同様のエリアに存在しているため数文字～余分なパス
                            'fnamesはSubfolderと同様のエリアに存在しているため数文字～余分な文字列がついていない
                            Dim fnames As String = System.IO.Path.Combine(fdaDirectory, convertAbsolutePathToRelativePath(folder, ctarget))
                            '訂正（taget,fnamesのフォルダパス部分を既存リストから引いたものにする）
                            CopyDirectory(ctarget, fnames, False)     'フォルダコピー（ここではフルパスが使われる）
                            ' Each folder with new records is copied whole to its place under
                            ' fdaDirectory, with the same mapping as the record paths. The source
                            ' folder is deleted afterwards only when filedelete is True.
                            If filedelete Then              'ダイアログにて指定されたファイル削除が行われる
                                Directory.Delete(ctarget, True)
                            End If
                        Next

                        'このExec以下のフォルダ列内secmファイルをすべて発見した後に確定
                        If System.IO.Directory.Exists(System.IO.Path.GetDirectoryName(fpath)) Then      'secListフォルダが存在する場合
                            ' The merged list is written only if the recorder's folder exists
                            ' under fdaDirectory. SecListWrite skips a Nothing list, and it
                            ' refreshes the grid from SecList, not from ammSecList.
                            SecListWrite(fpath, ammSecList)              'ライン一覧リストを書き込み
                        End If

                        ' The recorder folder's prm subfolder is copied to the matching place
                        ' under fdaDirectory and, with filedelete, removed at the source.
                        Dim folder2 As String = System.IO.Path.Combine(Folders, "prm") '該当フォルダのprmフォルダ
                        Dim folder3 As String = System.IO.Path.Combine(fdaDirectory, convertAbsolutePathToRelativePath(folder, Folders))
                        folder3 = System.IO.Path.Combine(folder3, "prm")    'データ集約先のprmフォルダ
                        CopyDirectory(folder2, folder3, False)     'フォルダコピー（ここではフルパスが使われる）
                        If filedelete Then              'ダイアログにて指定されたファイル削除が行われる
                            If Directory.Exists(folder2) Then
                                Directory.Delete(folder2, True)
                            End If
                        End If

                        Application.DoEvents()

                    End If      'If Folders.IndexOf("\", ...) = -1 Then
                End If      'If Folders.IndexOf("EXSEC_") <> -1 Then

                Application.DoEvents()
            Next

            '処理終了時のブロックが出やすいと連絡を受けて（2016/10/12修正）
            '処理完了時に確認のmsgが残り、OK後に次の処理へ移行するようにしておく
            .PBar.Value = .PBar.Maximum
            .Refresh()

            Application.DoEvents()

            ' The full bar stays visible for half a second before the dialog is closed.
            Threading.Thread.Sleep(500)

            dlgRead.Dispose()           '予期しないエラーfinally実行漏れの逆検知
          Catch ex As Exception
            ' An unexpected error stops the merge at that point and shows its message; lists
            ' already written stay written.
            MsgBoxEx(Me, ex.Message, MsgBoxStyle.Critical, "")
          Finally
            dlgRead.Dispose()
          End Try
        End With

    End Sub

    'フォルダのコピー　参照isListの初回開始置き
    Private Sub ExSecImport(ByVal folder As String)

        'RecList.mngが存在する場合
        Dim frec As String = System.IO.Path.Combine(folder, "RecList.mng")
        ' The imported folder's RecList.mng replaces the local one, so recorders added by the
        ' preceding ExSecRenewal remain only if the imported list has them. Then, for each EXSEC_
        ' folder, batch texts from its SecList.mng are copied into the local SecList.mng.
        If System.IO.File.Exists(frec) Then
            ' The local path is frec with the source folder replaced by fdaDirectory.
            Dim frectmp As String = frec.Replace(folder, fdaDirectory)       'フォルダ名の置換
            System.IO.File.Copy(frec, frectmp, True)
            ' The combo and grid are refreshed from the new recorder list.
            RecListRead()
            AddRecInf()         'レコーダー項目を追加

            AddDgvRow()         'ライン一覧リストを再度書き込み
        End If

        Dim sfolders() As String = Directory.GetDirectories(folder)             '全てのフォルダパスを格納
        For Each sfolder As String In sfolders
            Dim sfiles() As String = Directory.GetFiles(sfolder, "*", SearchOption.AllDirectories)
            Dim sfpath As String = System.IO.Path.Combine(sfolder, "SecList.mng")
            ' Unlike ExSecRenewal, this handles any subfolder whose path contains "EXSEC_". Its
            ' local counterpart is fdaDirectory plus the path from "EXSEC_" on, e.g.
            ' "...\EXSEC_R01" maps to fdaDirectory\EXSEC_R01\SecList.mng.
            If sfolder.IndexOf("EXSEC_") <> -1 Then

                Dim rfpath = System.IO.Path.Combine(fdaDirectory, sfolder.Substring(sfolder.IndexOf("EXSEC_")))
                rfpath = System.IO.Path.Combine(rfpath, "SecList.mng")


                '設定ファイルが存在する場合は読込
                Dim rSecList() As stSecList = Nothing                 'ユーザー側
                Dim dSecList() As stSecList = Nothing                 'フォルダ側
                ' rSecList comes from the imported folder and dSecList from the local list;
                ' nothing changes unless both exist.
                If System.IO.File.Exists(sfpath) Then
                    Dim f As Integer = FreeFile()
                    FileOpen(f, sfpath, OpenMode.Input)
                    Try
                        ReadFDAManageFileSub(f, rSecList)

                    Finally
                        FileClose(f)
                    End Try
                Else
                    '設定ファイルが存在しない場合は初期化
                    rSecList = Nothing
                End If

                If Not rSecList Is Nothing Then
                    '現在の内部情報と照らし合わせ、batinfが異なればバッチ情報の書き換え
                    If System.IO.File.Exists(rfpath) Then
                        Dim f As Integer = FreeFile()
                        FileOpen(f, rfpath, OpenMode.Input)
                        Try
                            ReadFDAManageFileSub(f, dSecList)
                        Finally
                            FileClose(f)
                        End Try
                    Else
                        dSecList = Nothing
                    End If

                    If dSecList IsNot Nothing Then
                        For i As Integer = 0 To dSecList.Length - 1
                            For j As Integer = 0 To rSecList.Length - 1
                                ' Records are matched by file name only. Each local record takes
                                ' the batch text of the first imported record with the same name,
                                ' and unmatched local records keep theirs.
                                If Path.GetFileName(dSecList(i).secnam) = Path.GetFileName(rSecList(j).secnam) Then
                                    dSecList(i).batinf = rSecList(j).batinf     'バッチ情報が異なれば
                                    Exit For
                                End If
                            Next
                        Next

                        ' The local list is rewritten even when no batch text changed, and
                        ' SecListWrite also rebuilds the grid.
                        SecListWrite(rfpath, dSecList)              'ライン一覧リストを書き込み
                    End If

                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns folder2 relative to folder1 by way of URIs. The added backslash marks both as
    ''' folders, so the result also ends with a separator: "D:\In" and "D:\In\EXSEC_R01\0002" give
    ''' "EXSEC_R01\0002\". A folder2 outside folder1 gives a path starting with "..".
    ''' </summary>
    Private Function convertAbsolutePathToRelativePath(ByVal folder1, ByVal folder2) As String
        Dim uri1 = New Uri(folder1 + "\")
        Dim uri2 = New Uri(folder2 + "\")
        Return uri1.MakeRelativeUri(uri2).ToString().Replace("/"c, Path.DirectorySeparatorChar)
    End Function

    'ExSecリスト書き込み
    'seclistをファイルパスに書き込む
    Private Sub SecListWrite(ByVal fpath As String, ByRef seclst() As stSecList)
        ' Writes seclst to fpath through WriteFDAManageFileSub, replacing the file, then rebuilds
        ' the grid from SecList with AddDgvRow. A Nothing list writes nothing and skips the
        ' refresh. Errors are shown, not raised.
        Try
            '引数seclistは空ではないか
            If seclst Is Nothing Then
                Exit Sub
            End If

            Dim f As Integer = FreeFile()

            FileOpen(f, fpath, OpenMode.Output)
            Try
                WriteFDAManageFileSub(f, seclst)
            Finally
                FileClose(f)
            End Try

            AddDgvRow()         'ライン一覧リストを再度書き込み

        Catch ex As Exception
            MsgBoxEx(Me, ex.Message, MsgBoxStyle.Critical, "")

        End Try
    End Sub

    'レコーダー情報調整へ移動
    Private Sub RecoderSetting_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RecoderSetting_Button.Click
        ' The recorder settings dialog is modal; on OK, the recorder list, combo and grid are
        ' reloaded from disk.
        Dim rrs As New DlgRecoderResistor
        If rrs.ShowDialog() = DialogResult.OK Then          '調整を反映した場合上書き
            ' AddDgvRow refills rows only while ComboRecoder has a selection.
            RecListRead()
            AddRecInf()                     'コンボボックスの内容書き換え
            AddDgvRow()                     'Ex.sec管理リスト表示書き換え
        End If

        rrs.Dispose()
    End Sub

    '選択したレコーダーの項目へ
    Private Sub ComboRecoder_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboRecoder.SelectedIndexChanged
        '項目クリア時など選択なしの場合は処理しない
        If ComboRecoder.SelectedIndex = -1 Then
            ' Index -1 occurs, for example, while the items are cleared, and nothing is loaded
            ' then.
            Exit Sub
        End If

        'インデックス番号と一致するレコーダーの設定ファイル内secmリストを表示
        Dim fpath As String = System.IO.Path.Combine(RecList(ComboRecoder.SelectedIndex).dir, "SecList.mng")       'データグリッドの情報を現在のセキュリティリスト管理ファイル（SecList.mng)と設定下ルレコーダーフォルダを結合し、取得
        ' Loads the selected recorder's SecList.mng into SecList and shows it. Without the file,
        ' the grid is emptied but SecList keeps its previous contents. This handler is also called
        ' directly after a merge or import to show the new data.
        If Not System.IO.File.Exists(fpath) Then      'secListファイルが存在するか確認
            '空リストのdgvを隠す
            If dgvSecList.Rows.Count > 0 Then                                       'すでにデータが表示されていれば
                For i As Integer = 0 To dgvSecList.Rows.Count - 1
                    dgvSecList.Rows.RemoveAt(0)
                Next
            End If
            Exit Sub
        Else        '存在するならば読込
            Dim f As Integer = FreeFile()
            FileOpen(f, fpath, OpenMode.Input)
            Try
                ReadFDAManageFileSub(f, SecList)
            Finally
                FileClose(f)
            End Try

            ' The current cell is cleared before the rows are rebuilt.
            dgvSecList.CurrentCell = Nothing                   '選択しているセルを解除
            AddDgvRow()         'ライン一覧リストに表示
            dgvCellVisible()    '列の可視化処理

        End If
    End Sub

    'レコーダーファイルを読み込む
    Private Sub RecListRead()
        ' Loads RecList from RecList.mng in fdaDirectory. A missing data folder is created only if
        ' the user agrees; otherwise the form closes. A missing RecList.mng is first created by
        ' RecListWrite from the current RecList.
        Try
            Dim fpath As String = System.IO.Path.Combine(fdaDirectory, "RecList.mng")

            If Not System.IO.Directory.Exists(fdaDirectory) Then
                '読込ディレクトリが存在しない場合メッセージを表示し、Execを抜ける
                Dim mstr As String = GetXmlMsg(gCulture, "msg", 43)
                mstr = mstr.Replace("[dir]", fdaDirectory)
                If MsgBoxEx(Me, mstr, MsgBoxStyle.Question + MsgBoxStyle.YesNo, "") <> DialogResult.Yes Then
                    Me.Close()
                    Exit Sub
                Else
                    System.IO.Directory.CreateDirectory(fdaDirectory)
                End If

            End If

            If Not System.IO.File.Exists(fpath) Then
                '設定ファイルが存在しない場合は作成
                RecListWrite()
            End If

            Dim f As Integer = FreeFile()
            FileOpen(f, fpath, OpenMode.Input)
            Try
                ReadFDARecoderFileSub(f, RecList)
            Finally
                FileClose(f)
            End Try

        Catch ex As Exception
            MsgBoxEx(Me, ex.Message, MsgBoxStyle.Critical, "")

        End Try

    End Sub

    ''' <summary>
    ''' Writes RecList to RecList.mng in fdaDirectory, creating the folder when needed, then refills
    ''' the combo. Errors are shown, not raised.
    ''' </summary>
    Private Sub RecListWrite()
        Try
            If Not System.IO.Directory.Exists(fdaDirectory) Then
                '読込ディレクトリが存在しない場合は作成
                System.IO.Directory.CreateDirectory(fdaDirectory)
            End If

            Dim fpath As String = System.IO.Path.Combine(fdaDirectory, "RecList.mng")

            Dim f As Integer = FreeFile()
            FileOpen(f, fpath, OpenMode.Output)
            Try
                WriteFDAManageFileSub(f, RecList)
            Finally
                FileClose(f)
            End Try
            AddRecInf()
        Catch ex As Exception
            MsgBoxEx(Me, ex.Message, MsgBoxStyle.Critical, "")

        End Try
    End Sub


    'バッチ編集・編集する前の状態に
    Private Sub BatchInfEdt_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BatchInfEdt_Button.Click
        ' Toggles batch edit mode. Entering switches the grid to cell selection, enables the save
        ' button, disables the controls in ButtonEnabled and makes column 4 editable. Leaving
        ' without saving restores each row's column 4 from SecList through its column 0 index,
        ' discarding the edits.
        If editFlag = False Then           '初期行ステータスであれば
            '該当コンボプルダウンから行選択、バッチ情報编集可能
            dgvSecList.SelectionMode = DataGridViewSelectionMode.CellSelect          'セル選択に切り替える
            BatchInfReg_Button.Enabled = True      '戻るボタンをブロックを解除

            editFlag = True                     '行編集中
            ' Disabling these controls keeps the rows and SecList from being reloaded while edits
            ' are pending, since saving maps rows back by their stored index.
            ButtonEnabled(False)                '該当のボタンを操作不能にする

            Dim aq As String = GetXmlMsg(gCulture, "exsec_batch_editcancel", 0)
            Dim cmdStr As String() = Split(aq, ",")
            BatchInfEdt_Button.Text = cmdStr(1)
            dgvSecList.Columns(4).ReadOnly = False
        Else                                '編集中ステータスであれば
            '行選択せずにボタンを押下、行表示のみ
            dgvSecList.SelectionMode = DataGridViewSelectionMode.FullRowSelect          '行選択に切り替えると表示＋選択解除
            BatchInfReg_Button.Enabled = False      '戻るボタンをブロック
            editFlag = False                '行編集終了
            ButtonEnabled(True)                 '該当のボタンを操作可能にする

            Dim aq As String = GetXmlMsg(gCulture, "exsec_batch_editcancel", 0)
            Dim cmdStr As String() = Split(aq, ",")
            BatchInfEdt_Button.Text = cmdStr(0)
            For i As Integer = 0 To dgvSecList.Rows.Count - 1
                Dim idx As Integer = dgvSecList(0, i).Value     '行のシーケンサー
                dgvSecList(4, i).Value = SecList(idx).batinf    '書き込み前の状態に再表示
            Next
            dgvSecList.Columns(4).ReadOnly = True
        End If
    End Sub

    'ボタンの押下可不可
    Private Sub ButtonEnabled(ByVal enabled As Boolean)
        ' Enables or disables, as one set, the controls that load, import, export or select data;
        ' used when edit mode begins and ends.
        RecFileRead_Button.Enabled = enabled
        CheckDmtDelete.Enabled = enabled
        ComboRecoder.Enabled = enabled
        RecoderSetting_Button.Enabled = enabled
        DisplayItemSelect_Button.Enabled = enabled
        GroupBox1.Enabled = enabled
        SecmDisplay_Button.Enabled = enabled
        Import_Button.Enabled = enabled
        Export_Button.Enabled = enabled
    End Sub

    'フィルタリングのクリア（「条件クリア」ボタンが押下されたとき）
    Private Sub FilterClear_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FilterClear_Button.Click
        ' Restores the filter inputs to the defaults set in Load. The grid keeps its rows until
        ' FilterAccept_Button_Click runs AddDgvRow.
        TextBatchInf.Text = ""
        dtpPriodStart.Value = "2000/1/1"
        dtpPriodEnd.Value = "2099/12/31"
        ComboSingSts.SelectedIndex = 0
    End Sub

    '左下「条件適応」ボタンが押下されたとき
    Private Sub FilterAccept_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FilterAccept_Button.Click
        ' Rebuilding the rows applies the current filter inputs through chkFilter.
        AddDgvRow()      '項目をdgvに追加する
    End Sub

    Private Sub DlgSecurityList_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        ''2016/11/30　Windows7 800x600環境考慮　サイズ対応について
        ''クライアントサイズが変更されたときにイベント再描画
        ''トレンドリストの高さをフォームの高さに対応させる
        'グレーの部分をPnlListのAnchorTop,Bottom,Left,Rigthに指定することでフォーム高さに対応
        PnlList.Height = Me.Height - PnlList.Location.Y - 120
        ' For example, form height 700 and panel top 150 give a list height of 430, with the
        ' button panels at 590. The right panel's left edge sits 32 pixels plus its own width from
        ' the form's right edge.
        TableLayoutPanel3.Location = New System.Drawing.Point(TableLayoutPanel3.Location.X, PnlList.Location.Y + PnlList.Height + 10)
        TableLayoutPanel5.Location = New System.Drawing.Point(Me.Width - TableLayoutPanel5.Width - 32, PnlList.Location.Y + PnlList.Height + 10)
    End Sub

End Class
