' Collects channel, display-item, time-range and print choices for a max/min/average calculation
' on the active FormRecord MDI child, runs that calculation, then opens the print dialog. Load
' reads a date format code from the settings XML and seeds the controls from the record window's
' recorded start and end times and its group title. It also reads pagePrint, so a caller's value
' must be assigned before the form is shown. OK validates the choices and copies them into both
' the record window's MMA fields and a new DlgMaxMinAvePrint. It then shows a wait message while
' FormRecord.CalcMaxMinAve runs, shows the print dialog, and closes this dialog with OK only if
' that dialog returned OK.
Imports System.Xml


Public Class DlgMaxMinAve

    ''' <summary>
    ''' Filled in New by GetControlArrayByName with the name ChkCH; OK_Button reads indices 0 to 11,
    ''' so it needs at least twelve entries.
    ''' </summary>
    Public CheckCh As CheckBox()
    ''' <summary>
    ''' Full recorded range, set in Load; a custom range must lie inside it.
    ''' </summary>
    Public stTim As DateTime
    Public edTim As DateTime
    Public pagePrint As Integer
    ''' <summary>
    ''' Range chosen by the checked radio button and handed to the print dialog and record window.
    ''' </summary>
    Private desStTim As DateTime
    Private desEdTim As DateTime
    ''' <summary>
    ''' Format code passed to DateFmtConv; 0 when the settings file cannot be read.
    ''' </summary>
    Private fmt As Integer

    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(PublicDefine.gCulture)
        InitializeComponent()

        ' InitializeComponent() の呼び出しの後で初期化を追加します。
        CheckCh = GetControlArrayByName(Me, "ChkCH")
    End Sub

    Private Sub DlgMinMaxAve_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim xmlNod As XmlNode
        Dim xmlDoc As New XmlDocument

        Try
            xmlDoc.Load(PublicDefine.FXML_SETING)
            xmlNod = xmlDoc.SelectSingleNode("/data/fmt")
            ' Implicit string-to-Integer conversion; a missing node or non-numeric text throws and
            ' falls into the Catch.
            fmt = xmlNod.InnerText
        Catch ex As Exception
            fmt = 0             ' 読み込みエラーはオートとなる
        End Try

        ChkDisplay1.Checked = True
        ChkDisplay2.Checked = True
        ChkDisplay3.Checked = True
        RadioButton1.Checked = True
        ' Assumes the active MDI child is a FormRecord; index 0 is the start time and 1 is the end
        ' time.
        stTim = CType(FormMain.ActiveMdiChild, FormRecord).GetStEdTime(0)
        edTim = CType(FormMain.ActiveMdiChild, FormRecord).GetStEdTime(1)
        LblTime.Text = DateFmtConv(stTim, fmt, 0) + " - " + DateFmtConv(edTim, fmt, 0)
        DatePick1.Value = stTim
        TimePick1.Value = stTim
        DatePick2.Value = edTim
        TimePick2.Value = edTim
        ChkPrint1.Checked = True
        ChkPrint2.Checked = True
        TxtGrpTitle.Text = CType(FormMain.ActiveMdiChild, FormRecord).GetGrpTitle()
        ' 0 leaves the page option unchecked; any other value checks it.
        If pagePrint = 0 Then
            ChkPrintPage.Checked = False
        Else
            ChkPrintPage.Checked = True
        End If


    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' OKボタン処理
        Dim DlgMaxMinAveP As New DlgMaxMinAvePrint
        Dim chlist As Boolean
        Dim i As Integer
        Dim strMsg As String
        Dim startTime As DateTime
        Dim endTime As DateTime

        ' 選択されたチャネルの数を数える
        chlist = False
        ' Only the first twelve channels are tested, and the loop stops at the first checked one
        ' because only presence matters.
        For i = 0 To 11
            If CheckCh(i).Checked = True Then
                chlist = True
                Exit For
            End If
        Next
        If chlist = False Then
            strMsg = XmlModule.GetXmlMsg(PublicDefine.gCulture, "msg", 53) 'リストボックスでチャンネルが選択されていません！！

            PublicModule.MsgBoxEx(Me, strMsg, MsgBoxStyle.Exclamation, "")
            Return
        End If

        'チェックボックスの選択チェック
        If ChkDisplay1.Checked = False And ChkDisplay2.Checked = False And ChkDisplay3.Checked = False Then
            strMsg = XmlModule.GetXmlMsg(PublicDefine.gCulture, "msg", 52) '表示するデータが選択されていません！！
            PublicModule.MsgBoxEx(Me, strMsg, MsgBoxStyle.Exclamation, "")
            Return
        End If

        ' 計算範囲の取り出し
        ' 試行での計算の場合、希望の開始、終了時刻を記録のある時刻から取り出す
        ' 範囲指定の場合、開始、終了時刻、記録のない時刻の項目、
        ' 集計区分を取り出す
        ' 計算ルーチンコール
        If RadioButton1.Checked = True Then
            ' Whole recorded range. Load checks RadioButton1, so at least one branch normally
            ' applies.
            desStTim = stTim
            desEdTim = edTim
        End If
        If RadioButton2.Checked = True Then
            desStTim = CType(FormMain.ActiveMdiChild, FormRecord).getMaxMinAveStEdTime(0)
            desEdTim = CType(FormMain.ActiveMdiChild, FormRecord).getMaxMinAveStEdTime(1)
        End If
        If RadioButton3.Checked = True Then

            ' The date comes from the date picker and the time from the time picker, and
            ' milliseconds are dropped.
            startTime = New DateTime(DatePick1.Value.Year, _
                                     DatePick1.Value.Month, _
                                     DatePick1.Value.Day, _
                                     TimePick1.Value.Hour, _
                                     TimePick1.Value.Minute, _
                                     TimePick1.Value.Second)
            endTime = New DateTime(DatePick2.Value.Year, _
                                   DatePick2.Value.Month, _
                                   DatePick2.Value.Day, _
                                   TimePick2.Value.Hour, _
                                   TimePick2.Value.Minute, _
                                   TimePick2.Value.Second)

            ' 入力した時間があきらかにおかしい
            If DateDiff(DateInterval.Second, stTim, startTime) < 0 Or _
               DateDiff(DateInterval.Second, edTim, endTime) > 0 Then
                strMsg = XmlModule.GetXmlMsg(PublicDefine.gCulture, "msg", 54)
                PublicModule.MsgBoxEx(Me, strMsg, MsgBoxStyle.Exclamation, "")
                Return
            End If

            ' A start equal to the end gives 0 and is accepted.
            If DateDiff(DateInterval.Second, startTime, endTime) < 0 Then
                strMsg = XmlModule.GetXmlMsg(PublicDefine.gCulture, "msg", 54)
                PublicModule.MsgBoxEx(Me, strMsg, MsgBoxStyle.Exclamation, "")
                Return
            End If

            desStTim = startTime
            desEdTim = endTime
        End If

        DlgMaxMinAveP.stTim = desStTim
        DlgMaxMinAveP.edTim = desEdTim
        CType(FormMain.ActiveMdiChild, FormRecord).MMAStTim = desStTim
        CType(FormMain.ActiveMdiChild, FormRecord).MMAEdTim = desEdTim

        ' Appends to the print dialog's existing label text, so that text acts as a prefix.
        DlgMaxMinAveP.Label1.Text = DlgMaxMinAveP.Label1.Text + DateFmtConv(desStTim, fmt, 0) + "～" + DateFmtConv(desEdTim, fmt, 0)

        DlgMaxMinAveP.LblGroup.Text = LblGroup.Text
        'チェックボックス値を記録
        If ChkDisplay1.Checked = True Then
            ' Flags are stored as 1 or 0 in both the print dialog and the record window.
            DlgMaxMinAveP.chkDisplay(0) = 1
            CType(FormMain.ActiveMdiChild, FormRecord).MMAchkDisp(0) = 1
        Else
            DlgMaxMinAveP.chkDisplay(0) = 0
            CType(FormMain.ActiveMdiChild, FormRecord).MMAchkDisp(0) = 0
        End If

        If ChkDisplay2.Checked = True Then
            DlgMaxMinAveP.chkDisplay(1) = 1
            CType(FormMain.ActiveMdiChild, FormRecord).MMAchkDisp(1) = 1
        Else
            DlgMaxMinAveP.chkDisplay(1) = 0
            CType(FormMain.ActiveMdiChild, FormRecord).MMAchkDisp(1) = 0
        End If

        If ChkDisplay3.Checked = True Then
            DlgMaxMinAveP.chkDisplay(2) = 1
            CType(FormMain.ActiveMdiChild, FormRecord).MMAchkDisp(2) = 1
        Else
            DlgMaxMinAveP.chkDisplay(2) = 0
            CType(FormMain.ActiveMdiChild, FormRecord).MMAchkDisp(2) = 0
        End If

        'チェックボックス値を記録
        For i = 0 To CheckCh.Length - 1
            If CheckCh(i).Checked = True Then
                CType(FormMain.ActiveMdiChild, FormRecord).MMAchkCH(i) = 1
            Else
                CType(FormMain.ActiveMdiChild, FormRecord).MMAchkCH(i) = 0
            End If
        Next

        '印刷オプションの記録
        If ChkPrint1.Checked = True Then
            CType(FormMain.ActiveMdiChild, FormRecord).MMAChkPrint(0) = 1
        Else
            CType(FormMain.ActiveMdiChild, FormRecord).MMAChkPrint(0) = 0
        End If

        If ChkPrint2.Checked = True Then
            CType(FormMain.ActiveMdiChild, FormRecord).MMAChkPrint(1) = 1
        Else
            CType(FormMain.ActiveMdiChild, FormRecord).MMAChkPrint(1) = 0
        End If


        ' グループタイトルの記録
        CType(FormMain.ActiveMdiChild, FormRecord).SetGrpTitle(TxtGrpTitle.Text)
        ' Pageオプションの記録
        If ChkPrintPage.Checked Then
            pagePrint = 1
        Else
            pagePrint = 0
        End If

        CType(FormMain.ActiveMdiChild, FormRecord).setPagePrint(pagePrint)

        ' A modeless wait message with the progress bar hidden; the panel grows and the label
        ' moves down by the bar's height.
        Dim DlgForm As New DlgReading
        With DlgForm
            .Owner = Me
            .PBar.Minimum = 0
            .PBar.Value = 0
            .PBar.Visible = False
            .Panel1.Height = .Panel1.Height + .PBar.Height
            .LblMsg.Top = .LblMsg.Top + .PBar.Height
            strMsg = XmlModule.GetXmlMsg(PublicDefine.gCulture, "msg", 55) '実績値データを装置から取り込んでいます・・・

            .LblMsg.Text = strMsg
            .Show()
        End With

        ' 計算ルーチンコール
        CType(FormMain.ActiveMdiChild, FormRecord).CalcMaxMinAve()

        DlgForm.Dispose()

        ' The result is read before Dispose. On any result but OK, this dialog stays open for new
        ' choices.
        Dim dlgRes As System.Windows.Forms.DialogResult = DlgMaxMinAveP.ShowDialog(Me)
        DlgMaxMinAveP.Dispose()
        If dlgRes = Windows.Forms.DialogResult.OK Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        End If
        Return
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        ' Closes without saving any choices to the record window.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
End Class
