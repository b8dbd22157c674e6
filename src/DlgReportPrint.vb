Imports System.Drawing.Printing

''' <summary>
''' 日報・月報(演算レポート)の印刷設定。FormRecord.PrintReport が ShowDialog(Me) で開くので
''' Owner はその FormRecord。OK で下のフィールドに結果を返し、余白は PublicDefine.wkPageSet に残す。
''' </summary>
Public Class DlgReportPrint

    Public GrpNam As String                 ' グループ名(表示のみ)
    Public GrpTitle As String               ' タイトルの初期値(結果は TxtGrpTitle.Text)
    Public pagePrint As Integer             ' 1:ページ番号を印字
    Public rng As Integer                   ' 0:記録全体 1:指定期間
    Public stTim As Date                    ' 印刷期間(rng=0 でも記録の開始・終了が入る)
    Public edTim As Date
    Public ReportType As Integer            ' 0:日報(1日1ページ) 1:月報(1月1ページ)
    Public ReportFormat As Integer          ' 月報の区切り 0:毎月1日から 1:開始日の日から
    Public ReportItem(2) As Integer         ' 1:印字 (0)最大・最小 (1)平均 (2)瞬時
    Private recStTim, recEdTim As Date      ' 記録の開始・終了
    Private pageSet As PageSettings         ' 余白を変えたときだけ(OKで wkPageSet へ)

    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(PublicDefine.gCulture)
        InitializeComponent()

    End Sub

    Private Sub DlgReportPrint_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' Shown from a record window inside FormMain, the owner is FormMain (the top-level form):
        ' the record is then its active child.
        Dim rec As FormRecord = TryCast(Me.Owner, FormRecord)
        ' Me.Owner must be set, so the dialog has to be opened with ShowDialog(owner); when that
        ' owner is not a FormRecord, its active MDI child is used as the record.
        If rec Is Nothing Then rec = CType(Me.Owner.ActiveMdiChild, FormRecord)
        ' Filled from FormRecord.GetStEdTime; GetReportData checks the chosen period against these
        ' two times.
        recStTim = rec.GetStEdTime(0)
        recEdTim = rec.GetStEdTime(1)
        ' Date display format number read from the settings and handed to DateFmtConv for the
        ' record period label.
        Dim fmt As Integer = CInt(Val(GetXmlSetting("/data/fmt")))

        LblGroup.Text = GrpNam
        TxtGrpTitle.Text = GrpTitle
        LblTime.Text = DateFmtConv(recStTim, fmt) & " - " & DateFmtConv(recEdTim, fmt)
        ' The date and time pickers all start from the full record times; PickTime later takes
        ' only the date from one picker and only the time from the other.
        DatePick1.Value = recStTim
        TimePick1.Value = recStTim
        DatePick2.Value = recEdTim
        TimePick2.Value = recEdTim
        ' 初期値を入れた後に付ける(日時を変えたら指定期間にする)
        For Each p As DateTimePicker In New DateTimePicker() {DatePick1, TimePick1, DatePick2, TimePick2}
            AddHandler p.ValueChanged, AddressOf Pick_ValueChanged
        Next

        For Each s As String In PrinterSettings.InstalledPrinters
            CmbPrinter.Items.Add(s)
        Next
        ' A new PrinterSettings names the default printer, which is shown as the starting choice.
        CmbPrinter.Text = New PrinterSettings().PrinterName     ' 既定のプリンタ
        ' Index 0 is the split starting on the 1st of each month (ReportFormat 0).
        CmbFormat.SelectedIndex = 0
    End Sub

    Private Sub Pick_ValueChanged(ByVal sender As Object, ByVal e As EventArgs)
        RadRange.Checked = True
    End Sub

    Private Sub RadMonthly_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadMonthly.CheckedChanged
        CmbFormat.Enabled = RadMonthly.Checked
    End Sub

    Private Sub ChkItem_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ChkMaxMin.CheckedChanged, ChkAve.CheckedChanged, ChkInst.CheckedChanged
        ' 項目が一つも無いと列数0で何も印刷できない
        OK_Button.Enabled = ChkMaxMin.Checked Or ChkAve.Checked Or ChkInst.Checked
    End Sub

    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OK_Button.Click
        ' A refused period leaves the dialog open with nothing stored in the fields.
        If GetReportData() <> 0 Then Exit Sub
        ' pageSet is set only after an OK in the margin dialog, so untouched margins leave
        ' wkPageSet as it was.
        If pageSet IsNot Nothing Then wkPageSet = pageSet
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' 画面の選択をフィールドへ移す。指定期間が記録の外、または終了が開始以前なら
    ''' メッセージを出して -1(日報は0ページ、月報は GetElapsedMonths が例外になるため)。
    ''' </summary>
    Private Function GetReportData() As Integer
        If RadRange.Checked Then
            Dim st As Date = PickTime(DatePick1, TimePick1)
            Dim ed As Date = PickTime(DatePick2, TimePick2)
            ' Example: with a record starting at 08:00:00, a chosen start of 07:59:59 gives a
            ' positive first difference and is refused; a start or end equal to the record bounds
            ' passes.
            If DateDiff(DateInterval.Second, st, recStTim) > 0 Or DateDiff(DateInterval.Second, recEdTim, ed) > 0 Then
                MsgBoxEx(Me, GetXmlMsg(gCulture, "csv", 6), MsgBoxStyle.Exclamation, "")
                Return -1
            End If
            ' An end equal to the start is refused as well as an earlier one.
            If DateDiff(DateInterval.Second, st, ed) <= 0 Then
                MsgBoxEx(Me, GetXmlMsg(gCulture, "csv", 7), MsgBoxStyle.Exclamation, "")
                Return -1
            End If
            rng = 1
            stTim = st
            edTim = ed
        Else
            rng = 0
            stTim = recStTim
            edTim = recEdTim
        End If
        ReportType = If(RadMonthly.Checked, 1, 0)
        ' An index of -1 (nothing chosen) becomes 0.
        ReportFormat = Math.Max(CmbFormat.SelectedIndex, 0)
        ReportItem(0) = If(ChkMaxMin.Checked, 1, 0)
        ReportItem(1) = If(ChkAve.Checked, 1, 0)
        ReportItem(2) = If(ChkInst.Checked, 1, 0)
        pagePrint = If(ChkPrintPage.Checked, 1, 0)
        Return 0
    End Function

    ''' <summary>日付は日付欄から、時刻は時刻欄から(ミリ秒は捨てる)。</summary>
    Private Shared Function PickTime(ByVal d As DateTimePicker, ByVal t As DateTimePicker) As Date
        ' A time of 14:30:15.500 in the time picker yields 14:30:15 on the date picker's date.
        Return d.Value.Date.Add(New TimeSpan(t.Value.Hour, t.Value.Minute, t.Value.Second))
    End Function

    Private Sub BtnMargin_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnMargin.Click
        ' 余白の設定。キャンセルや例外のときは何も変えない
        Using dlg As New PageSetupDialog
            Try
                ' Margins already changed in this dialog take precedence over wkPageSet; a clone
                ' is edited, so a cancelled margin dialog changes neither.
                Dim ps As PageSettings = If(pageSet, wkPageSet)
                dlg.PageSettings = If(ps Is Nothing, New PageSettings, CType(ps.Clone(), PageSettings))
                dlg.PrinterSettings = New PrinterSettings
                ' Margins are in hundredths of an inch, so the minimum is 0.1 inch on each side;
                ' EnableMetric lets the dialog show them in millimetres.
                dlg.MinMargins = New Margins(10, 10, 10, 10)
                ' Only the margins can be changed here; paper, orientation and printer are not
                ' offered.
                dlg.AllowPaper = False
                dlg.AllowOrientation = False
                dlg.AllowPrinter = False
                dlg.ShowHelp = False
                dlg.EnableMetric = True
                If dlg.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                    pageSet = dlg.PageSettings
                End If
            Catch ex As Exception
                MsgBoxEx(Me, ex.Message, MsgBoxStyle.Critical, "")
            End Try
        End Using
    End Sub

End Class
