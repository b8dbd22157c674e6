Imports System.Threading

''' <summary>
''' メインウィンドウ(MDI親)
''' </summary>
Public Class FormMain
    '印刷プレビュー中
    Public previewMode As Boolean = False

    ''' <summary>
    ''' The common tables and per-recorder slots are filled before InitializeComponent, so nothing
    ''' built by the designer can see them unset.
    ''' </summary>
    Public Sub New()
        '共通データの初期化(他のフォームより先に行う)
        gCulture = GetXmlSetting("/data/lang")
        ' A missing or empty lang setting falls back to en-US, so the culture, the UI culture and
        ' the table load below always get a name.
        If gCulture = "" Then gCulture = "en-US"
        ' CurrentUICulture is set before InitializeComponent so the designer's localized resources
        ' load in the chosen language. MenuLangItem_Click repeats the culture, UI culture and
        ' table steps when the user switches language.
        Thread.CurrentThread.CurrentUICulture = New Globalization.CultureInfo(gCulture)
        ReadXmlTables(gCulture)
        ' Each slot i gets its setup, a fresh trend setting and its own lock object.
        ' StartRealTimeTrend, StopRealTimeTrend and MonitorLoop all lock gLockObj(vno), so every
        ' lock must exist before a recorder starts. gTrendSet and gLockObj must be at least as
        ' long as gSetup, or this loop throws.
        For i As Integer = 0 To gSetup.Length - 1
            gSetup(i) = ReadXmlSetup(i)
            gTrendSet(i) = New stTrendSet(0)
            gLockObj(i) = New Object
        Next
        ' PageSettings throws InvalidPrinterException when no printer is installed. Catching it
        ' lets the main window open without one.
        Try
            wkPageSet = New System.Drawing.Printing.PageSettings
        Catch ex As System.Drawing.Printing.InvalidPrinterException
        End Try

        InitializeComponent()
        'Mono は空の ToolStripTextBox を最初の配置で 1 px にしてしまう(FormMain.resx の幅 40 px)
        TstZoom.Control.MinimumSize = New Size(40, 0)
    End Sub

    Private Sub FormMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '言語メニュー(メッセージファイルのある言語)
        For Each d As String In IO.Directory.GetDirectories(GetLangDir())
            ' Each subfolder's name is passed to CultureInfo, so it must be a culture name for
            ' Load to finish. Only folders in the language directory become menu entries.
            Dim cul As New Globalization.CultureInfo(IO.Path.GetFileName(d))
            ' Tag keeps the culture name that MenuLangItem_Click reads back. The entry equal to
            ' gCulture starts checked.
            Dim item As New ToolStripMenuItem(cul.NativeName) With {.Tag = cul.Name, .Checked = (cul.Name = gCulture)}
            AddHandler item.Click, AddressOf MenuLangItem_Click
            MenuLang.DropDownItems.Add(item)
        Next
        MenuDispTbar.Checked = Tsbar1.Visible
        ' Index 0 matches ZoomYTbl(0), which is full scale. This raises SelectedIndexChanged, but
        ' with no record form active that handler does nothing.
        TscZoomY.SelectedIndex = 0
        ' MenuEnabled runs here and on every child activation, so record-only commands stay
        ' disabled until a FormRecord is active.
        MenuEnabled()
    End Sub

    Private Sub FormMain_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        CheckHotKey(e.KeyData)
    End Sub

    Private Sub FormMain_MdiChildActivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MdiChildActivate
        MenuEnabled()
    End Sub

    ''' <summary>
    ''' 記録データ画面の有無でメニューを切り替える
    ''' </summary>
    Private Sub MenuEnabled()
        ' TypeOf is False both for Nothing and for a FormRTtrend child, so the record commands are
        ' disabled with no child and with a real-time trend window in front.
        Dim rec As Boolean = TypeOf ActiveMdiChild Is FormRecord
        For Each item As ToolStripItem In New ToolStripItem() {MenuFileSave, MenuFileCsv, MenuFilePrint, MenuFilePro, MenuFileInst, MenuFileMma, MenuDispInst, MenuDispEvt, MenuZoom, MenuEvtCmt, _
                                                               TsbZoomDot, TsbZoomAll, TsbZoomSel, TsbZoomMan, TstZoom, TscZoomY, TsbDispAlm, TsbDispEvt, TsbDispCmt, TsbDispHand}
            item.Enabled = rec
        Next
        ' The security items are only switched off here. When a record is active, this method
        ' leaves their state as it was.
        If Not rec Then
            MenuSec.Enabled = False
            For Each item As ToolStripItem In New ToolStripItem() {TsbSing1, TsbSing2, TsbSing3, TsbSecLog}
                item.Enabled = False
            Next
        End If
    End Sub

    ''' <summary>
    ''' アクティブな記録データ画面(無ければNothing)
    ''' </summary>
    Private Function ActiveRecord() As FormRecord
        ' TryCast gives Nothing for no child or a non-record child, and every handler below checks
        ' for that. Each ActiveRecord() call reads ActiveMdiChild again.
        Return TryCast(ActiveMdiChild, FormRecord)
    End Function

    ''' <summary>
    ''' ファイルを開いて子画面に表示する
    ''' </summary>
    Public Sub OpenFileMdiChild(ByVal path As String)
        ' FilePath is set before MdiParent and Show. UniteRecordData also goes through this method
        ' when it replaces a view with the adjacent management file.
        Dim frm As New FormRecord
        frm.FilePath = path
        frm.MdiParent = Me
        frm.Show()
    End Sub

#Region "ファイル"
    Private Sub MenuFileOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFileOpen.Click
        Dim dlg As New DlgSecurityList
        If dlg.ShowDialog(Me) = DialogResult.OK Then
            Dim frm As New FormRecord
            With frm
                ' Security mode carries the dialog's batch name, machine info, memo and user into
                ' the record form. MenuSecLog_Click later passes the same values on to
                ' DlgSecurityLog.
                .SecMode = True
                .FilePath = dlg.FilePath
                .BatchName = dlg.BatchName
                .mcninf = dlg.mcninf
                .mcnmemo = dlg.mcnmemo
                .fdaUser = dlg.fdaUser
                .MdiParent = Me
                .Show()
            End With
        End If
        ' A form shown with ShowDialog is not disposed on close, so it is disposed here.
        dlg.Dispose()
    End Sub

    Private Sub MenuFileOpenData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFileOpenData.Click
        ' The filter offers .dm, .ds, .dmt, .dst and .dlk. TrendFileRead also accepts .secm and
        ' .secs, which arrive through the security list dialog instead.
        Using dlg As New OpenFileDialog With {.Filter = "Data files (*.dm;*.ds;*.dmt;*.dst;*.dlk)|*.dm;*.ds;*.dmt;*.dst;*.dlk"}
            If dlg.ShowDialog(Me) = DialogResult.OK Then
                OpenFileMdiChild(dlg.FileName)
            End If
        End Using
    End Sub

    Private Sub MenuFileSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFileSave.Click
        If ActiveRecord() Is Nothing Then Return
        'リンクファイルはデータと同じフォルダに置く
        Using dlg As New SaveFileDialog With {.Filter = "Link files (*.dlk)|*.dlk", .InitialDirectory = IO.Path.GetDirectoryName(ActiveRecord.FilePath)}
            If dlg.ShowDialog(Me) = DialogResult.OK Then
                ActiveRecord.SaveLinkFile(dlg.FileName)
            End If
        End Using
    End Sub

    Private Sub MenuFileCsv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFileCsv.Click
        Dim frm As FormRecord = ActiveRecord()
        If frm Is Nothing Then Return
        Using dlg As New SaveFileDialog With {.Filter = "CSV files (*.csv)|*.csv"}
            If dlg.ShowDialog(Me) = DialogResult.OK Then
                frm.ConvDataToCSV(dlg.FileName, 1, 0, frm.GetStEdTime(0), frm.GetStEdTime(1))
            End If
        End Using
    End Sub

    Private Sub MenuFilePrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFilePrint.Click
        If ActiveRecord() IsNot Nothing Then ActiveRecord.PrintGraph(1)
    End Sub

    Private Sub MenuFilePro_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFilePro.Click
        Dim frm As FormRecord = ActiveRecord()
        If frm Is Nothing Then Return
        '最大・最小記録のチャンネルは日報・月報に印字しない
        Select Case frm.CheckPrintReport()
            Case 1
                ' The message is the PrintReportMaxMin text followed by report message 0. Anything
                ' but OK cancels.
                If MsgBoxEx(Me, frm.PrintReportMaxMin() & GetXmlMsg(gCulture, "report", 0), MsgBoxStyle.OkCancel Or MsgBoxStyle.Exclamation) <> DialogResult.OK Then Return
            Case 2
                MsgBoxEx(Me, frm.PrintReportMaxMin() & GetXmlMsg(gCulture, "report", 1), MsgBoxStyle.Exclamation)
                Return
        End Select
        frm.PrintReport(1)
    End Sub

    Private Sub MenuFileInst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFileInst.Click
        If ActiveRecord() IsNot Nothing Then ActiveRecord.PrintInstant(1)
    End Sub

    Private Sub MenuFileMma_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFileMma.Click
        If ActiveRecord() IsNot Nothing Then ActiveRecord.SetMaxMinAve()
    End Sub

    Private Sub MenuFileEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFileEnd.Click
        Close()
    End Sub
#End Region

#Region "表示"
    Private Sub MenuDispTbar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuDispTbar.Click
        Tsbar1.Visible = Not Tsbar1.Visible
        ' The check mark follows the toolbar's actual visibility, the same rule Load applies.
        MenuDispTbar.Checked = Tsbar1.Visible
    End Sub

    Private Sub MenuDispOpt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuDispOpt.Click
        Dim dlg As New DlgOption
        If dlg.ShowDialog(Me) = DialogResult.OK Then
            ' After OK, every open record form and real-time trend form re-applies the options.
            ' Other child types are skipped.
            For Each frm As Form In MdiChildren
                If TypeOf frm Is FormRecord Then
                    CType(frm, FormRecord).OptionSettingUpdate()
                ElseIf TypeOf frm Is FormRTtrend Then
                    CType(frm, FormRTtrend).OptionSettingUpdate()
                End If
            Next
        End If
        dlg.Dispose()
    End Sub

    Private Sub MenuDispInst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuDispInst.Click
        If ActiveRecord() IsNot Nothing Then ActiveRecord.SplitInst_VisibleChanged(Not ActiveRecord.InstVisible)
    End Sub

    Private Sub MenuDispEvt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuDispEvt.Click
        If ActiveRecord() IsNot Nothing Then ActiveRecord.SplitEvt_VisibleChanged(Not ActiveRecord.EvtVisible)
    End Sub

    Private Sub MenuDispRT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuDispRT.Click
        Dim dlg As New DlgSelect
        If dlg.ShowDialog(Me) = DialogResult.OK Then
            Dim frm As New FormRTtrend
            frm.VmNo = dlg.vno
            frm.MdiParent = Me
            frm.Show()
        End If
        dlg.Dispose()
    End Sub
#End Region

#Region "ズーム"
    ''' <summary>
    ''' Each zoom handler serves both a menu item and a toolbar button and passes modes 0 to 3 to
    ''' ChangeZoom. ZoomChecked runs even with no record open.
    ''' </summary>
    Private Sub TbarZoomDot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbarZoomDot.Click, TsbZoomDot.Click
        If ActiveRecord() IsNot Nothing Then ActiveRecord.ChangeZoom(0)
        ZoomChecked(TsbZoomDot)
    End Sub

    Private Sub TbarZoomAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbarZoomAll.Click, TsbZoomAll.Click
        If ActiveRecord() IsNot Nothing Then ActiveRecord.ChangeZoom(1)
        ZoomChecked(TsbZoomAll)
    End Sub

    Private Sub TbarZoomSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbarZoomSel.Click, TsbZoomSel.Click
        If ActiveRecord() IsNot Nothing Then ActiveRecord.ChangeZoom(2)
        ZoomChecked(TsbZoomSel)
    End Sub

    Private Sub TbarZoomMan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbarZoomMan.Click, TsbZoomMan.Click
        Dim frm As FormRecord = ActiveRecord()
        If frm Is Nothing Then Return
        frm.ChangeZoom(3)
        ' Manual mode re-applies the form's current zoomRate through ManualZoomChange and shows
        ' the returned rate with one decimal, e.g. 2 shows as "2.0".
        TstZoom.Text = Format(frm.ManualZoomChange(frm.zoomRate), "#0.0")
        ZoomChecked(TsbZoomMan)
    End Sub

    Private Sub ZoomChecked(ByVal btn As ToolStripButton)
        ' Exactly one of the four buttons ends up checked. A button outside this array would leave
        ' all four unchecked.
        For Each b As ToolStripButton In New ToolStripButton() {TsbZoomDot, TsbZoomAll, TsbZoomSel, TsbZoomMan}
            b.Checked = (b Is btn)
        Next
    End Sub

    Private Sub MenuZoomDef_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuZoomDef.Click
        Dim frm As FormRecord = ActiveRecord()
        If frm Is Nothing Then Return
        ' Default zoom also resets the vertical scale to index 0 (1.0), not just the horizontal
        ' mode.
        SetZoomY(0)
        frm.ChangeZoom(0)
        ZoomChecked(TsbZoomDot)
    End Sub

    Private Sub TstZoom_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TstZoom.KeyDown
        Dim frm As FormRecord = ActiveRecord()
        If e.KeyCode <> Keys.Enter OrElse frm Is Nothing Then Return
        Dim rate As Single
        ' Text that doesn't parse leaves the zoom as it was. Either way SuppressKeyPress keeps the
        ' Enter key from reaching the text box.
        If Single.TryParse(TstZoom.Text, rate) Then
            frm.ChangeZoom(3)
            TstZoom.Text = Format(frm.ManualZoomChange(rate), "#0.0")
            ZoomChecked(TsbZoomMan)
        End If
        e.SuppressKeyPress = True
    End Sub

    ''' <summary>
    ''' These factors line up with the TscZoomY items and TbarZoomY1 to TbarZoomY5 by index.
    ''' </summary>
    Private ReadOnly ZoomYTbl() As Single = {1.0F, 0.75F, 0.5F, 0.25F, 0.1F}

    Private Sub TbarZoomY_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbarZoomY1.Click, TbarZoomY2.Click, TbarZoomY3.Click, TbarZoomY4.Click, TbarZoomY5.Click
        ' The position of the clicked item picks the factor; for example, TbarZoomY3 gives index
        ' 2, which is 0.5.
        SetZoomY(Array.IndexOf(New ToolStripMenuItem() {TbarZoomY1, TbarZoomY2, TbarZoomY3, TbarZoomY4, TbarZoomY5}, sender))
    End Sub

    Private Sub TscZoomY_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TscZoomY.SelectedIndexChanged
        '画面切替時のコードからの変更(表示中の倍率と同じ)では再描画しない
        Dim frm As FormRecord = ActiveRecord()
        ' SetZoomY sets SelectedIndex itself, which raises this event again. Because zoomY was
        ' already set, the comparison then fails and no second redraw runs.
        If frm IsNot Nothing AndAlso TscZoomY.SelectedIndex >= 0 AndAlso frm.zoomY <> ZoomYTbl(TscZoomY.SelectedIndex) Then SetZoomY(TscZoomY.SelectedIndex)
    End Sub

    Private Sub SetZoomY(ByVal idx As Integer)
        Dim frm As FormRecord = ActiveRecord()
        ' An index of -1 (no selection or an unknown sender) is ignored.
        If frm Is Nothing OrElse idx < 0 Then Return
        ' zoomY is stored before SelectedIndex changes so the re-entrant SelectedIndexChanged sees
        ' equal values and returns. ChangeZoom then redraws once.
        frm.zoomY = ZoomYTbl(idx)
        TscZoomY.SelectedIndex = idx
        frm.ChangeZoom()
    End Sub
#End Region

#Region "イベント・コメント"
    Private Sub MenuEvtA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuEvtA.Click, TsbDispAlm.Click
        Dim frm As FormRecord = ActiveRecord()
        If frm Is Nothing Then Return
        ' These toggles also decide which marked records SearchNextPoint and SearchPrevPoint stop
        ' on, since both test dspAlm, dspEvt and dspCmt.
        frm.dspAlm = Not frm.dspAlm
        TsbDispAlm.Checked = frm.dspAlm
        frm.OptionSettingUpdate()
    End Sub

    Private Sub MenuEvtE_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuEvtE.Click, TsbDispEvt.Click
        Dim frm As FormRecord = ActiveRecord()
        If frm Is Nothing Then Return
        frm.dspEvt = Not frm.dspEvt
        TsbDispEvt.Checked = frm.dspEvt
        frm.OptionSettingUpdate()
    End Sub

    Private Sub MenuEvtC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuEvtC.Click, TsbDispCmt.Click
        Dim frm As FormRecord = ActiveRecord()
        If frm Is Nothing Then Return
        frm.dspCmt = Not frm.dspCmt
        TsbDispCmt.Checked = frm.dspCmt
        frm.OptionSettingUpdate()
    End Sub

    Private Sub TsbDispHand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TsbDispHand.Click
        Dim frm As FormRecord = ActiveRecord()
        If frm Is Nothing Then Return
        ' Touch mode is a per-form flag, and only the cursor shape is refreshed here.
        frm.flgTouch = Not frm.flgTouch
        TsbDispHand.Checked = frm.flgTouch
        frm.ChangePicCursol()
    End Sub

    Private Sub MenuCmtSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuCmtSet.Click
        If ActiveRecord() IsNot Nothing Then ActiveRecord.SetNewComment()
    End Sub

    Private Sub MenuCmtDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuCmtDel.Click
        If ActiveRecord() IsNot Nothing Then ActiveRecord.DeleteComment()
    End Sub

    Private Sub MenuSchPrev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuSchPrev.Click
        If ActiveRecord() IsNot Nothing Then ActiveRecord.SearchPrevPoint()
    End Sub

    Private Sub MenuSchNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuSchNext.Click
        If ActiveRecord() IsNot Nothing Then ActiveRecord.SearchNextPoint()
    End Sub

    Private Sub MenuUnitePrev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuUnitePrev.Click
        ' Side 0 joins the previous trend and side 1 the next. With no linked name,
        ' UniteRecordData opens the adjacent management file as a new window.
        If ActiveRecord() IsNot Nothing Then ActiveRecord.UniteRecordData(0)
    End Sub

    Private Sub MenuUniteNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuUniteNext.Click
        If ActiveRecord() IsNot Nothing Then ActiveRecord.UniteRecordData(1)
    End Sub
#End Region

#Region "セキュリティ"
    Private Sub MenuSecSin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuSecSin1.Click, MenuSecSin2.Click, MenuSecSin3.Click, TsbSing1.Click, TsbSing2.Click, TsbSing3.Click
        If ActiveRecord() Is Nothing Then Return
        ' The menu items are searched first, then the toolbar buttons, so MenuSecSin2 and TsbSing2
        ' both give index 1.
        Dim idx As Integer = Array.IndexOf(New ToolStripItem() {MenuSecSin1, MenuSecSin2, MenuSecSin3}, sender)
        If idx < 0 Then idx = Array.IndexOf(New ToolStripItem() {TsbSing1, TsbSing2, TsbSing3}, sender)
        ActiveRecord.SecuritySing(idx)
    End Sub

    Private Sub MenuSecLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuSecLog.Click, TsbSecLog.Click
        Dim frm As FormRecord = ActiveRecord()
        If frm Is Nothing Then Return
        Dim dlg As New DlgSecurityLog
        With dlg
            ' The log file is read from the same folder as the opened data file.
            .fpath = IO.Path.Combine(IO.Path.GetDirectoryName(frm.FilePath), "security_log.dat")
            .FilePath = frm.FilePath
            .BatchName = frm.BatchName
            .mcninf = frm.mcninf
            .mcnmemo = frm.mcnmemo
            .softver = frm.GetSoftVer()
            .grptitle = frm.GetGrpTitle()
            .grpnam = frm.GetGrpName()
            .ShowDialog(Me)
        End With
        dlg.Dispose()
    End Sub
#End Region

#Region "言語・ウィンドウ・ヘルプ"
    Private Sub MenuLangItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim item As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        ' The choice is saved, so the constructor picks it up at the next start.
        gCulture = CStr(item.Tag)
        SetXmlSetting("/data/lang", gCulture)
        ' Controls that already exist keep the texts they were built with. Only the UI culture and
        ' the tables change here.
        Thread.CurrentThread.CurrentUICulture = New Globalization.CultureInfo(gCulture)
        ReadXmlTables(gCulture)
        For Each it As ToolStripMenuItem In MenuLang.DropDownItems
            it.Checked = (it Is item)
        Next
    End Sub

    Private Sub MenuWinCascade_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuWinCascade.Click
        LayoutMdi(MdiLayout.Cascade)
    End Sub

    Private Sub MenuWinTile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuWinTile.Click
        LayoutMdi(MdiLayout.TileHorizontal)
    End Sub

    Private Sub MenuHelpAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuHelpAbout.Click
        MsgBoxEx(Me, My.Application.Info.ProductName & vbCrLf & GeneralTbl(3) & Space(1) & GetVersionXML(), MsgBoxStyle.Information)
    End Sub
#End Region
End Class
