' An options dialog that edits eight connection setups and a few display settings, all stored in
' one XML settings file. Load reads every setup with ReadXmlSetup into both gSetup and the working
' array wkSetup, then fills the shared controls from the XML and draws a colour preview. One panel
' of controls serves all tabs: switching tabs saves the controls into wkSetup(NowTab) before
' showing the next slot. OK captures the visible tab, copies wkSetup into gSetup and writes
' everything back to the file, while Cancel closes without writing.
Option Strict On

Imports System.ComponentModel
Imports System.Threading
Imports System.Globalization
Imports System.Xml
Imports System.Security.AccessControl
Imports System.Security.Principal

Public Class DlgOption

    ''' <summary>
    ''' Upper bound for the station number spinner, so the valid station range is 0 to 247.
    ''' </summary>
    Private Const STNO_MAX As Integer = 247
    ''' <summary>
    ''' Working copies for slots 0 to 7, edited through the tabs and copied into gSetup only when OK
    ''' is pressed.
    ''' </summary>
    Private wkSetup(7) As stSetup
    ''' <summary>
    ''' Index of the tab whose values the shared controls currently hold, so a tab change knows
    ''' which slot to save before loading the next one.
    ''' </summary>
    Private NowTab As Integer
    Private RadioDate() As RadioButton
    Private TextHost() As TextBox
    Private RadioUser() As RadioButton

    ''' <summary>
    ''' 初期処理
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

        ' The UI culture is set before InitializeComponent so that the form's resources load in
        ' the configured gCulture.
        Thread.CurrentThread.CurrentUICulture = New CultureInfo(gCulture)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' フォーム読込時の処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub DlgOption_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        '配列ラジオボタンのインスタンス作成
        TextHost = CType(GetControlArrayByName(Me, "TextHost"), TextBox())
        ' The RadioDate and RadioUser indexes match the numbers stored in the fmt and fda_user
        ' nodes.
        RadioDate = CType(GetControlArrayByName(Me, "RadioDate"), RadioButton())
        RadioUser = CType(GetControlArrayByName(Me, "RadioUser"), RadioButton())

        'IPアドレステキストボックスイベントの追加
        For i As Integer = 0 To TextHost.Length - 1
            ' The four address boxes share one key filter and one range check.
            AddHandler TextHost(i).KeyPress, AddressOf IP_KeyPress
            AddHandler TextHost(i).LostFocus, AddressOf IP_LostFocus
        Next

        'モニタ中は再設定不可にする
        If gTrendSet(TabComm.SelectedIndex).MonFlg Then
            ' Connection settings for the selected slot are locked while its monitor flag is set.
            GrpRT.Enabled = False
        Else
            GrpRT.Enabled = True
        End If

        ' Starts at the first tab, which is the one DispXmlSetting shows through
        ' TabComm.SelectedIndex.
        NowTab = 0
        UpdStation.Maximum = STNO_MAX
        UpdStation.Minimum = 0

        '接続設定情報Xml読込み
        For i As Integer = 0 To gSetup.Length - 1
            ' The loop runs over gSetup.Length, and wkSetup holds eight entries, so gSetup must
            ' not be longer than eight.
            gSetup(i) = ReadXmlSetup(i)
            wkSetup(i) = gSetup(i)
        Next

        'DISP set
        Call DispXmlSetting()

        'PREVIEW DISP set
        DrawPreview()

        '通信設定タブの削除
        TabControl1.TabPages.RemoveAt(1)

    End Sub

    ''' <summary>
    ''' Labels the tabs and shows the selected slot, then loads the display settings. On any failure
    ''' it shows the error and applies default values.
    ''' </summary>
    Private Sub DispXmlSetting()

        '通信設定タブの表示
        For i As Integer = 0 To 7
            ' Assumes TabComm has at least eight pages.
            TabComm.TabPages(i).Text = GetTabName(i)
        Next

        '初期表示
        Call DispOptData(TabComm.SelectedIndex)

        Dim mXDoc As New XmlDocument
        ' With no resolver, loading does not fetch external entities or DTDs.
        mXDoc.XmlResolver = Nothing

        Try
            '既存設定ファイルの読み込み
            mXDoc.Load(FXML_SETING)

            '背景色
            Dim mNode As XmlNode = mXDoc.SelectSingleNode("/data/bgcolor")
            ' FromHtml accepts the "#RRGGBB" or named-colour text that ToHtml writes on OK.
            BtnBG.BackColor = ColorTranslator.FromHtml(mNode.InnerText)

            'グリッド
            mNode = mXDoc.SelectSingleNode("/data/gridcolor")
            BtnGrid.BackColor = ColorTranslator.FromHtml(mNode.InnerText)

            '時刻表示形式
            mNode = mXDoc.SelectSingleNode("/data/fmt")
            ' The stored number is used directly as a RadioDate index, so a value outside the
            ' array throws and the catch block applies the defaults.
            Dim wk As Integer = CInt(mNode.InnerText)
            RadioDate(wk).Checked = True

            'ファイル転送フォルダ
            mNode = mXDoc.SelectSingleNode("/data/fda_dir")
            TextSecFolder.Text = mNode.InnerText

            'ファイル転送ユーザー
            mNode = mXDoc.SelectSingleNode("/data/fda_user")
            wk = CInt(mNode.InnerText)
            RadioUser(wk).Checked = True

            '縮尺表示のデフォルト
            mNode = mXDoc.SelectSingleNode("/data/com_scale")
            wk = CInt(mNode.InnerText)
            ' Zero clears the box and any other number checks it, while OK writes only 1 or 0.
            If wk = 0 Then
                CheckScale.Checked = False
            Else
                CheckScale.Checked = True
            End If

        Catch ex As Exception

            ' A missing node (Nothing.InnerText) or bad text ends up here. Values read before the
            ' failure are overwritten by these defaults, and the scale box keeps its designer
            ' state.
            MsgBoxEx(Me, ex.Message, MsgBoxStyle.Critical, "")

            'キャッチ時に規定値を設定
            BtnBG.BackColor = Color.White
            BtnGrid.BackColor = Color.Silver
            RadioDate(0).Checked = True
            ' The default transfer folder is "Secdat" under the user's Personal (Documents)
            ' folder.
            TextSecFolder.Text = IO.Path.Combine(System.Environment.GetFolderPath(System.Environment.SpecialFolder.Personal), "Secdat")
            RadioUser(0).Checked = True
        End Try

    End Sub

    ''' <summary>
    ''' OKボタンクリック時の処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click

        '表示設定の読み込み
        Dim mXDoc As New XmlDocument
        Dim i As Integer
        Dim wk As String

        mXDoc.XmlResolver = Nothing

        '前空間に書き込み
        Call GetOptData(TabComm.SelectedIndex)

        ' The GetOptData call above captures the visible tab, whose edits are otherwise saved only
        ' on a tab change. Every working slot then replaces the global one.
        For i = 0 To gSetup.Length - 1
            gSetup(i) = wkSetup(i)
        Next

        Try
            '作成したファイルをFullControl
            Dim wID As String = Environment.UserDomainName & "\" & Environment.UserName
            AddFileSecurity(FXML_SETING, wID, FileSystemRights.FullControl, AccessControlType.Allow)

            '既存設定ファイルの読み込み
            mXDoc.Load(FXML_SETING)

            '背景色色
            Dim mNode As XmlNode = mXDoc.SelectSingleNode("/data/bgcolor")
            mNode.InnerText = ColorTranslator.ToHtml(BtnBG.BackColor)

            'グリッド色
            mNode = mXDoc.SelectSingleNode("/data/gridcolor")
            mNode.InnerText = ColorTranslator.ToHtml(BtnGrid.BackColor)

            '時刻形式
            mNode = mXDoc.SelectSingleNode("/data/fmt")
            ' Stores the index of the first checked button. If none is checked, the node keeps its
            ' previous text.
            For i = 0 To RadioDate.Length - 1
                If RadioDate(i).Checked = True Then
                    mNode.InnerText = CStr(i)
                    Exit For
                End If
            Next

            'ファイル転送フォルダ
            mNode = mXDoc.SelectSingleNode("/data/fda_dir")
            mNode.InnerText = TextSecFolder.Text

            'ファイル転送ユーザー
            mNode = mXDoc.SelectSingleNode("/data/fda_user")
            For i = 0 To RadioUser.Length - 1
                If RadioUser(i).Checked = True Then
                    mNode.InnerText = CStr(i)
                    Exit For
                End If
            Next

            '縮尺表示のデフォルト
            mNode = mXDoc.SelectSingleNode("/data/com_scale")
            ' Written as 1 or 0, which matches the zero test used when the file is read.
            If CheckScale.Checked = True Then
                mNode.InnerText = CStr(1)
            Else
                mNode.InnerText = CStr(0)
            End If

            ' Each slot's vm element is matched by its no attribute, so for ix=3 the cyc path is
            ' /data/vm[@no='3']/cyc. A missing element throws before Save. Note that ftpurl is
            ' stored in the "ip" node.
            For ix As Integer = 0 To gSetup.Length - 1
                With gSetup(ix)
                    'vname
                    wk = String.Format("/data/vm[@no='{0}']/{1}", ix.ToString, "name")
                    mNode = mXDoc.SelectSingleNode(wk)
                    mNode.InnerText = .vname
                    'cyc
                    wk = String.Format("/data/vm[@no='{0}']/{1}", ix.ToString, "cyc")
                    mNode = mXDoc.SelectSingleNode(wk)
                    mNode.InnerText = CStr(.cyc)
                    'stno
                    wk = String.Format("/data/vm[@no='{0}']/{1}", ix.ToString, "stno")
                    mNode = mXDoc.SelectSingleNode(wk)
                    mNode.InnerText = CStr(.stno)
                    'host
                    wk = String.Format("/data/vm[@no='{0}']/{1}", ix.ToString, "host")
                    mNode = mXDoc.SelectSingleNode(wk)
                    mNode.InnerText = .host
                    'ftpurl
                    wk = String.Format("/data/vm[@no='{0}']/{1}", ix.ToString, "ip")
                    mNode = mXDoc.SelectSingleNode(wk)
                    mNode.InnerText = .ftpurl
                    'user
                    wk = String.Format("/data/vm[@no='{0}']/{1}", ix.ToString, "user")
                    mNode = mXDoc.SelectSingleNode(wk)
                    mNode.InnerText = .user
                    'pass
                    wk = String.Format("/data/vm[@no='{0}']/{1}", ix.ToString, "pass")
                    mNode = mXDoc.SelectSingleNode(wk)
                    mNode.InnerText = .pass
                End With
            Next

            ' The file is saved only after every node is updated, so an exception above leaves the
            ' file on disk unchanged.
            mXDoc.Save(FXML_SETING)
        Catch ex As Exception
            ' The dialog stays open with no DialogResult set, so the caller sees no OK.
            MsgBoxEx(Me, ex.Message, MsgBoxStyle.Critical, "")
            Exit Sub
        End Try

        DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    ''' <summary>
    ''' キャンセルボタンクリック時の処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click

        ' Nothing is written to the file. Changes already copied into gSetup during Load remain.
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()

    End Sub

    ''' <summary>
    ''' 背景色ボタンクリック時の処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BtnBG_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnBG.Click

        '色選択ダイアログの表示
        Dim col As New ColorDialog()

        ' The picker opens on the current colour, and the preview is redrawn whether or not the
        ' user confirms.
        col.Color = BtnBG.BackColor

        'ダイアログを表示する
        If col.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            'OKボタンがクリックされたとき、選択された色で背景色を変える
            BtnBG.BackColor = col.Color

        End If

        'プレビュー表示更新
        DrawPreview()

    End Sub

    ''' <summary>
    ''' グリッドボタンクリック時の処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BtnGrid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnGrid.Click

        '色選択ダイアログの表示
        Dim col As New ColorDialog()

        ' Same flow as the background button, but for the grid line colour.
        col.Color = BtnGrid.BackColor

        'ダイアログを表示する
        If col.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            'OKボタンがクリックされたとき、選択された色で背景色を変える
            BtnGrid.BackColor = col.Color

        End If

        'プレビュー表示更新
        DrawPreview()

    End Sub

    ''' <summary>
    ''' プレビューの表示
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DrawPreview()

        Dim g As Graphics
        Dim Pen As Pen = New Pen(Color.Black)
        Dim pic2 As PictureBox = PicPreview

        ' The picture box gets a fresh bitmap filled only with grid lines, and the box's BackColor
        ' shows through as the background.
        PicPreview.SuspendLayout()

        '背景色
        PicPreview.BackColor = BtnBG.BackColor
        ' The new bitmap is assigned before the old one is disposed, so the box never points at a
        ' disposed image.
        Dim oldImage As Image = pic2.Image
        pic2.Image = New Bitmap(pic2.Width, pic2.Height)
        If oldImage IsNot Nothing Then oldImage.Dispose()
        g = Graphics.FromImage(pic2.Image)

        Try

            'ペンの色を設定する
            Pen.Color = BtnGrid.BackColor

            '縦方向
            For i As Integer = 1 To 4
                ' The four lines split the height into five bands; for a height of 200, y is 40,
                ' 80, 120 and 160.
                Dim y As Single = CSng(pic2.Height / 5 * i)
                g.DrawLine(Pen, 0, y, pic2.Width, y)
            Next i
            '横方向
            For i As Integer = 1 To 2
                ' The two lines split the width into three columns; for a width of 300, x is 100
                ' and 200.
                Dim x As Single = CSng(pic2.Width / 3 * i)
                g.DrawLine(Pen, x, 0, x, pic2.Height)
            Next i

        Catch ex As Exception
            MsgBoxEx(Me, ex.Message, MsgBoxStyle.Critical, "")
        End Try

        PicPreview.ResumeLayout()

        '後始末をする
        pic2 = Nothing
        ' The pen and graphics are disposed here, while the bitmap stays owned by the picture box
        ' until the next redraw replaces it.
        Pen.Dispose()
        g.Dispose()

    End Sub

    ''' <summary>
    ''' IPテキストボックス編集中イベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub IP_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)

        '数値及び "." 及び backspace　以外のキーが押されたら何もしない
        If ("0"c > e.KeyChar Or e.KeyChar > "9"c) And e.KeyChar <> ControlChars.Back And e.KeyChar <> "."c Then
            ' Enter moves focus to the next control by sending Tab, and every other key outside
            ' digits, dot and backspace is swallowed.
            If e.KeyChar = ControlChars.Cr Then
                System.Windows.Forms.SendKeys.Send("{TAB}")
            Else
                e.Handled = True
            End If

        End If

    End Sub

    ''' <summary>
    ''' IPテキストボックスの編集終了イベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub IP_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Only the TextHost boxes are wired to this handler, so the cast holds.
        Dim wk As TextBox = CType(sender, TextBox)

        ' Non-numeric text, including an empty box, is left as it is.
        If IsNumeric(wk.Text) = False Then
            Exit Sub
        End If

        ' An out-of-range octet such as "300" is reset to "0", while "12" is kept.
        If (Val(wk.Text) < 0 Or Val(wk.Text) > 255) Then
            wk.Text = "0"   '変な値だったら初期値に戻す
        End If

    End Sub

    ''' <summary>
    ''' KeyPressイベント（FTPアドレス）
    ''' バイト数がMaxLengthを超えて入力できないようにする
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub TextFtp_KeyPress( _
        ByVal sender As System.Object, _
        ByVal e As System.Windows.Forms.KeyPressEventArgs) _
    Handles TextFtp.KeyPress

        ' The key is rejected when LenB of the current text plus LenB of the key exceeds
        ' MaxLength. Selected text that the key would replace is not subtracted.
        Dim intLen As Integer = LenB(CStr(e.KeyChar))
        If LenB(TextFtp.Text) + intLen > TextFtp.MaxLength Then
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Applies the same length limit as the FTP box to the connection name.
    ''' </summary>
    Private Sub TextName_KeyPress( _
        ByVal sender As System.Object, _
        ByVal e As System.Windows.Forms.KeyPressEventArgs) _
    Handles TextName.KeyPress

        Dim intLen As Integer = LenB(CStr(e.KeyChar))
        If LenB(TextName.Text) + intLen > TextName.MaxLength Then
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' KeyPressイベント（ユーザー）
    ''' 英数字と "." 以外が入力できないようにする
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub TextUser_KeyPress(ByVal sender As Object, _
        ByVal e As System.Windows.Forms.KeyPressEventArgs) _
    Handles TextUser.KeyPress

        ' Char.IsLetterOrDigit also admits non-ASCII letters and digits, so the filter is wider
        ' than plain ASCII alphanumerics.
        If Char.IsLetterOrDigit(e.KeyChar) = False And e.KeyChar <> ControlChars.Back And _
            e.KeyChar <> "."c Then
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' KeyPressイベント（パスワード）
    ''' 英数字と "." 以外が入力できないようにする
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub TextPass_KeyPress( _
    ByVal sender As System.Object, _
    ByVal e As System.Windows.Forms.KeyPressEventArgs) _
Handles TextPass.KeyPress

        ' Uses the same character filter as the user box.
        If Char.IsLetterOrDigit(e.KeyChar) = False And e.KeyChar <> ControlChars.Back And _
            e.KeyChar <> "."c Then
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    '''　画面への表示
    ''' </summary>
    ''' <param name="vno"></param>
    ''' <remarks></remarks>
    Private Sub DispOptData(ByVal vno As Integer)

        ' Loads slot vno into the shared controls, the reverse of GetOptData.
        With wkSetup(vno)
            '画面に設定
            TextName.Text = .vname
            ComboCyc.Text = .cyc.ToString
            ' A station number outside 0 to 247 makes NumericUpDown throw here.
            UpdStation.Value = CDec(.stno)

            ' Assumes host has at least four dot-separated parts, one for each address box;
            ' GetOptData rebuilds it the same way.
            Dim wkIP() As String = Split(.host, ".")
            For i As Integer = 0 To 3
                TextHost(i).Text = wkIP(i)
            Next
            TextFtp.Text = .ftpurl
            TextUser.Text = .user
            TextPass.Text = .pass
        End With

    End Sub

    ''' <summary>
    ''' 画面の取得
    ''' </summary>
    ''' <param name="vno"></param>
    ''' <remarks></remarks>
    Private Sub GetOptData(ByVal vno As Integer)
        '画面の値をデータに格納する

        With wkSetup(vno)
            .vname = TextName.Text
            ' A cycle text that is not a whole number makes CInt throw, and the tab change or OK
            ' handler that called this does not catch it.
            .cyc = CInt(ComboCyc.Text)
            .stno = CInt(UpdStation.Value)
            .host = TextHost(0).Text & "." & TextHost(1).Text & "." & TextHost(2).Text & "." & TextHost(3).Text
            .ftpurl = TextFtp.Text
            .user = TextUser.Text
            .pass = TextPass.Text
        End With

    End Sub

    ''' <summary>
    ''' 通信設定タブ選択インデックスの保存と画面の反映
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub TabComm_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabComm.SelectedIndexChanged

        Call GetOptData(NowTab)
        NowTab = TabComm.SelectedIndex
        ' The old slot is saved before NowTab changes; reversing these steps would store the old
        ' tab's edits into the new slot. The shared PnlBack panel is then moved onto the selected
        ' page.
        Call DispOptData(NowTab)

        '選択中のタブに貼り付け
        Me.TabComm.SelectedTab.Controls.Add(PnlBack)

        'モニタ中は再設定不可にする
        If gTrendSet(NowTab).MonFlg Then
            GrpRT.Enabled = False
        Else
            GrpRT.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' フォルダ選択ダイアログの表示
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BtnFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnFolder.Click

        'FolderBrowserDialogクラスのインスタンスを作成
        Dim fbd As New FolderBrowserDialog()

        'ダイアログの説明文を設定
        fbd.Description = GetXmlMsg(gCulture, "msg", 40)

        ' The browser is rooted at the Desktop and preselects the current folder text.
        fbd.RootFolder = System.Environment.SpecialFolder.Desktop

        '最初に選択するフォルダを設定
        fbd.SelectedPath = TextSecFolder.Text

        'ダイアログボックスを表示する
        If fbd.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
            'OKボタンがクリックされたとき、選択されたフォルダを取得
            TextSecFolder.Text = fbd.SelectedPath
        End If

        ' The dialog is disposed whether or not a folder was chosen.
        fbd.Dispose()

    End Sub

End Class
