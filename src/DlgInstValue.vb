' A print-settings dialog for the instant-value printout of the active FormRecord window:
' title-page flag, column count, margins, printer and print period. On load it reads the page
' flag, margins and date format from the settings XML, falling back to fixed defaults if any read
' throws, then takes the group title and start/end times from the active FormRecord. Nearly every
' control change calls setPages, which builds a throwaway PrintDocument for the chosen printer and
' asks the FormRecord for a page count. OK, Preview and the save button first run GetOptData, and
' OK and Preview then run GetPrintData, to copy control values into the public fields. bakstTim
' and bakedTim hold the loaded period, which any custom period must stay inside.
Imports System.Xml
Imports System.Drawing.Printing

Public Class DlgInstValue

    ''' <summary>
    ''' Load uses this both as the starting value and as the upper bound of NudColumn.
    ''' </summary>
    Public columnMax As Integer                     ' カラム数の最大値
    Public GrpNam As String                         ' グループ名
    Public GrpTitle As String
    ''' <summary>
    ''' 0 or 1, mirroring ChkPrintPage; saved to inst_page by BtnAccept_Click.
    ''' </summary>
    Public pagePrint As Integer                     ' 1 title出力
    Public columnNum As Integer                     ' 出力カラム数
    Public spaceMargins As Margins                  ' 余白
    ''' <summary>
    ''' Set by GetPrintData: 0 when RadioButton3 is checked, 1 after a custom period from the
    ''' pickers passes its checks.
    ''' </summary>
    Public rng As Integer                           ' 0 既定の印刷期間 1 印刷期間
    Public stTim As DateTime                        ' 開始時刻
    Public edTim As DateTime                        ' 終了時刻
    Public DateFmt As Integer                       ' 日付書式
    ''' <summary>
    ''' Copies of the period loaded from FormRecord; setPages restores them when the default period
    ''' is chosen, and both checks reject custom periods outside them.
    ''' </summary>
    Public bakstTim As DateTime
    Public bakedTim As DateTime
    ''' <summary>
    ''' Action code passed to SHInvokePrinterCommand to open the selected printer's document
    ''' defaults.
    ''' </summary>
    Const PRINTACTION_DOCUMENTDEFAULTS As Integer = 6
    ''' <summary>
    ''' Recreated and disposed on each setPages call that gets past its column check.
    ''' </summary>
    Private pd As PrintDocument                     ' フォームにドックされたPrintDocument
    ''' <summary>
    ''' Ratio of the current DPI to 96, captured at load (for example 1.25 at 120 DPI).
    ''' </summary>
    Private staticASFactor As SizeF                 ' フォントサイズの倍率

    '------------------------------------------------------------------
    '　DLL
    '------------------------------------------------------------------
    Declare Function SHInvokePrinterCommand Lib "shell32.dll" _
       Alias "SHInvokePrinterCommand" _
       (ByVal hwnd As IntPtr, ByVal uAction As Integer, _
       ByVal lpBuf1 As String, ByVal lpBuf2 As String, _
       ByVal fModal As Integer) As Integer
    '------------------------------------------------------------------
    '　初期表示処理
    '------------------------------------------------------------------
    Private Sub DlgInstValue_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Temporarily claiming a 96 DPI design base makes AutoScaleFactor report current/96;
            ' the next line restores the real dimensions so the form itself is not rescaled.
            Me.AutoScaleDimensions = New SizeF(96.0!, 96.0!)
            staticASFactor = Me.AutoScaleFactor()
            Me.AutoScaleDimensions = Me.CurrentAutoScaleDimensions()
            Dim xmlSetting As New XmlDocument()
            ' With no resolver, the load does not fetch external DTDs or entities.
            xmlSetting.XmlResolver = Nothing
            xmlSetting.Load(FXML_SETING)

            Dim objNode As XmlNode
            objNode = xmlSetting.SelectSingleNode("/data/inst_page")
            ' A missing node leaves objNode as Nothing, so InnerText throws and the Catch applies
            ' the defaults.
            Me.pagePrint = CInt(objNode.InnerText)
            objNode = xmlSetting.SelectSingleNode("/data/inst_margin")
            ' The margin text is left,right,top,bottom in hundredths of an inch, the order
            ' BtnAccept_Click writes it; "100,100,80,80" gives Left 100, Right 100, Top 80, Bottom
            ' 80.
            Dim marg() As String = Split(objNode.InnerText, ",")
            Me.spaceMargins = New Margins(CInt(marg(0)), CInt(marg(1)), CInt(marg(2)), CInt(marg(3)))
            objNode = xmlSetting.SelectSingleNode("/data/fmt")
            Me.DateFmt = CInt(objNode.InnerText)
        Catch ex As Exception

            ' One failure resets all these values, even those already read successfully; columnNum
            ' gets a value only on this path.
            Me.pagePrint = 1
            Me.columnNum = 12
            Me.spaceMargins = New Margins(100, 100, 100, 100)
            Me.DateFmt = 0
        End Try
        '------------------------------------------------------------------
        '　プリンタ定義情報取得
        '------------------------------------------------------------------
        Call SetPrinterInfo()                       ' コンボボックスにプリンタ名をセットする
        '------------------------------------------------------------------
        '　設定値画面表示
        '------------------------------------------------------------------
        LblGroup.Text = GrpNam
        ' Any nonzero stored value counts as checked.
        If Me.pagePrint = 0 Then
            ChkPrintPage.Checked = False
        Else
            ChkPrintPage.Checked = True
        End If
        Call DisplayPrinterInfo()                   ' 用紙の種類と向きを表示
        ' CType throws if the active MDI child is not a FormRecord.
        TxtGrpTitle.Text = CType(FormMain.ActiveMdiChild, FormRecord).GetGrpTitle()
        stTim = CType(FormMain.ActiveMdiChild, FormRecord).GetStEdTime(0)
        edTim = CType(FormMain.ActiveMdiChild, FormRecord).GetStEdTime(1)
        ' Kept unchanged for the life of the dialog as the allowed period bounds.
        bakstTim = stTim
        bakedTim = edTim
        LblTime.Text = DateFmtConv(stTim, Me.DateFmt, 0) & " - " & DateFmtConv(edTim, Me.DateFmt, 0)
        DatePick1.Value = stTim
        TimePick1.Value = stTim
        DatePick2.Value = edTim
        TimePick2.Value = edTim
        ' Handlers are attached only after the pickers are filled, so the initial assignments do
        ' not switch to RadioButton4 or call setPages.
        AddHandler DatePick1.ValueChanged, New EventHandler(AddressOf DatePick1_ValueChanged)
        AddHandler TimePick1.ValueChanged, New EventHandler(AddressOf TimePick1_ValueChanged)
        AddHandler DatePick2.ValueChanged, New EventHandler(AddressOf DatePick2_ValueChanged)
        AddHandler TimePick2.ValueChanged, New EventHandler(AddressOf TimePick2_ValueChanged)
        NudColumn.Value = Me.columnMax
        NudColumn.Maximum = Me.columnMax
        NudColumn.Minimum = 1
        ' FormRecord fills DgvInstHead; shrinking it to the header height plus 2 pixels leaves
        ' only the header row visible.
        CType(FormMain.ActiveMdiChild, FormRecord).dgvInstValueAdd(DgvInstHead)
        DgvInstHead.Height = DgvInstHead.ColumnHeadersHeight + 2
        '総印刷ページ数を表示
        setPages()
    End Sub

    '------------------------------------------------------------------
    '　ＯＫボタン押下
    '------------------------------------------------------------------
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        '----------------------------------
        '　設定値を取得する
        '----------------------------------
        GetOptData()
        ' A rejected custom period returns -1, and the dialog stays open after its warning.
        If GetPrintData() = 0 Then
            ' Me.Owner must be a FormMain here, or CType throws.
            CType(Me.Owner, FormMain).previewMode = False
            '----------------------------------
            '　OK返却
            '----------------------------------
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub
    '------------------------------------------------------------------
    '　キャンセルボタン押下
    '------------------------------------------------------------------
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    '------------------------------------------------------------------
    '　プレビューボタン押下
    '------------------------------------------------------------------
    Private Sub BtnPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnPreview.Click
        '----------------------------------
        '　設定値を取得する
        '----------------------------------

        GetOptData()
        ' Preview pushes every setting to the FormRecord and calls PrintInstant(1, False); the
        ' dialog stays open so settings can be changed and previewed again.
        If GetPrintData() = 0 Then
            If FormMain.ActiveMdiChild IsNot Nothing Then
                If TypeOf (FormMain.ActiveMdiChild) Is FormRecord Then
                    CType(FormMain.ActiveMdiChild, FormRecord).InstPrinter = CmbPrinter.Text
                    CType(FormMain.ActiveMdiChild, FormRecord).SetGrpTitle(TxtGrpTitle.Text)
                    ' The selected printer is written into wkPageSet before it is handed to
                    ' FormRecord, so the preview lays out for that printer.
                    wkPageSet.PrinterSettings.PrinterName = CmbPrinter.Text
                    CType(FormMain.ActiveMdiChild, FormRecord).SetPageSetting(wkPageSet)
                    CType(FormMain.ActiveMdiChild, FormRecord).pagePrint = pagePrint
                    CType(FormMain.ActiveMdiChild, FormRecord).columnNum = columnNum

                    CType(FormMain.ActiveMdiChild, FormRecord).PrintRenge = rng
                    CType(FormMain.ActiveMdiChild, FormRecord).PrintstTim = stTim
                    CType(FormMain.ActiveMdiChild, FormRecord).PrintedTim = edTim
                    CType(FormMain.ActiveMdiChild, FormRecord).PrintInstant(1, False)
                End If
            End If
        End If
    End Sub
    '------------------------------------------------------------------
    '　印刷設定を更新するボタン押下
    '------------------------------------------------------------------
    Private Sub BtnAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAccept.Click
        ' Only pagePrint and margins are persisted; column count, period and date format are not
        ' written.
        Dim xmlDoc As XmlDocument
        Dim xmlSetingNd As XmlNode
        xmlDoc = New XmlDocument()
        xmlDoc.XmlResolver = Nothing
        '----------------------------------
        '　設定値を取得する
        '----------------------------------
        GetOptData()
        Try
            ' The current user is granted full control of the settings file before the load and
            ' save.
            Dim g_name As String = Environment.UserDomainName() & "\" & Environment.UserName
            AddFileSecurity(FXML_SETING, g_name, System.Security.AccessControl.FileSystemRights.FullControl, System.Security.AccessControl.AccessControlType.Allow)
            xmlDoc.Load(FXML_SETING)
            xmlSetingNd = xmlDoc.SelectSingleNode("/data/inst_page")
            xmlSetingNd.InnerText = CStr(Me.pagePrint)
            xmlSetingNd = xmlDoc.SelectSingleNode("/data/inst_margin")
            ' Same left,right,top,bottom order that Load splits back into a Margins.
            Dim prt_margin As String = CStr(spaceMargins.Left) & "," & CStr(spaceMargins.Right) & "," & CStr(spaceMargins.Top) & "," & CStr(spaceMargins.Bottom)
            xmlSetingNd.InnerText = prt_margin
            xmlDoc.Save(FXML_SETING)
        Catch ex As Exception
            ' Any failure, including one before Save, is shown and ends the handler.
            MsgBoxEx(Me, ex.Message, MsgBoxStyle.Critical, "")
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Copies the checkbox and column count into the fields and also pushes the edited group title
    ''' to FormRecord straight away.
    ''' </summary>
    Private Sub GetOptData()
        If ChkPrintPage.Checked = True Then
            Me.pagePrint = 1
        Else
            Me.pagePrint = 0
        End If
        CType(FormMain.ActiveMdiChild, FormRecord).SetGrpTitle(TxtGrpTitle.Text)
        Me.columnNum = Convert.ToInt32(NudColumn.Value)
    End Sub

    ''' <summary>
    ''' Returns 0 on success and -1 after a warning for an invalid custom period; if neither radio
    ''' button is checked, rng is left as it was and 0 is returned.
    ''' </summary>
    Private Function GetPrintData() As Integer
        If RadioButton3.Checked = True Then             ' 既定の印刷期間
            rng = 0
        ElseIf RadioButton4.Checked = True Then         ' 印刷期間
            ' Each bound takes its date from a DatePick and its time of day from the matching
            ' TimePick, with seconds kept.
            Dim wkStTime As New DateTime(Year(DatePick1.Value), Month(DatePick1.Value), Microsoft.VisualBasic.Day(DatePick1.Value), Hour(TimePick1.Value), Minute(TimePick1.Value), Second(TimePick1.Value))
            Dim wkEdTime As New DateTime(Year(DatePick2.Value), Month(DatePick2.Value), Microsoft.VisualBasic.Day(DatePick2.Value), Hour(TimePick2.Value), Minute(TimePick2.Value), Second(TimePick2.Value))
            Dim sMsg As String
            ' DateDiff(Second, a, b) is b minus a, so a start one second before bakstTim gives 1
            ' and is rejected, as is an end later than bakedTim.
            If DateDiff(DateInterval.Second, wkStTime, bakstTim) > 0 Or DateDiff(DateInterval.Second, bakedTim, wkEdTime) > 0 Then
                sMsg = GetXmlMsg(gCulture, "csv", 6)
                MsgBoxEx(Me, sMsg, MsgBoxStyle.Exclamation, "")
                Return -1
            End If
            ' The end must be strictly later than the start; equal times give 0 and are rejected.
            If DateDiff(DateInterval.Second, wkStTime, wkEdTime) <= 0 Then
                sMsg = GetXmlMsg(gCulture, "csv", 7)
                MsgBoxEx(Me, sMsg, MsgBoxStyle.Exclamation, "")
                Return -1
            End If
            ' stTim and edTim are committed only after both checks pass.
            stTim = wkStTime
            edTim = wkEdTime
            rng = 1
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Opens a margins-only page setup based on wkPageSet; on OK both wkPageSet and spaceMargins
    ''' take the result and the page count is recomputed.
    ''' </summary>
    Private Sub BtnMargin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnMargin.Click
        Dim myPageSetup As New PageSetupDialog
        Dim pd As New PrintDocument
        With myPageSetup
            .Document = pd
            .PageSettings = wkPageSet
            ' Seeds the dialog with the current margins instead of those already in wkPageSet.
            .PageSettings.Margins = spaceMargins
            .PrinterSettings = New PrinterSettings
            ' PageSetupDialog margins are in hundredths of an inch, so 10 is a tenth of an inch.
            .MinMargins = New Margins(10, 10, 10, 10)
            .AllowPaper = False
            .AllowOrientation = False
            .AllowMargins = True
            .AllowPrinter = False
            .ShowHelp = False
            .ShowNetwork = True
            ' Lets the dialog show millimetres where the system uses metric, while the values stay
            ' in hundredths of an inch.
            .EnableMetric = True
            Try
                If .ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    wkPageSet = .PageSettings
                    spaceMargins = .PageSettings.Margins
                    setPages()
                End If
            Catch ex As Exception
                MsgBoxEx(Me, ex.Message, MsgBoxStyle.Critical, "")
            Finally
                ' The dialog is disposed whether ShowDialog succeeds, is cancelled or throws.
                .Dispose()
            End Try
        End With
    End Sub

    ''' <summary>
    ''' Fills the combo with installed printers, then selects the printer a new PrintDocument starts
    ''' with, the system default.
    ''' </summary>
    Private Sub SetPrinterInfo()
        For Each str As String In PrinterSettings.InstalledPrinters
            CmbPrinter.Items.Add(str)               ' コンボボックスにプリンタ名を追加
        Next
        ' 現在のプリンタをデフォルトにする
        Dim printDoc As New PrintDocument()
        Dim printerDefault As String = printDoc.PrinterSettings.PrinterName()
        CmbPrinter.Text = printerDefault
    End Sub

    Private Sub BtnPrinter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnPrinter.Click
        Dim pName As String = CmbPrinter.Text
        Dim RetVal As Long
        ' Opens the driver's defaults dialog modally (last argument 1); afterwards the labels and
        ' page count are re-read to reflect any change.
        RetVal = SHInvokePrinterCommand(Me.Handle, PRINTACTION_DOCUMENTDEFAULTS, pName, "", 1)
        DisplayPrinterInfo()                                            ' プリンタ情報と、ページ数を表示する
        setPages()
    End Sub

    Private Sub DisplayPrinterInfo()
        ' Setting PrinterName makes DefaultPageSettings report that printer's own paper and
        ' orientation.
        Dim PrintDef As New PrinterSettings()
        ' The message must hold at least two comma-separated parts: index 0 portrait, index 1
        ' landscape.
        Dim msgStrings() As String = Split(GetXmlMsg(gCulture, "InstPrt_landscape", 0), ",")
        PrintDef.PrinterName = CmbPrinter.Text                                      ' 選択されているプリンタ名を指定する
        If PrintDef.DefaultPageSettings.Landscape Then                              ' defaultPrinterKindの横向き/縦で判定
            LblPrintLandscape.Text = msgStrings(1)                                  ' 横
        Else
            LblPrintLandscape.Text = msgStrings(0)                                  ' 縦
        End If
        LblPrintPaperSize.Text = PrintDef.DefaultPageSettings.PaperSize.PaperName
    End Sub

    Private Sub CmbPrinter_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmbPrinter.SelectedIndexChanged
        DisplayPrinterInfo()                                                        ' プリンタ情報を表示する
        setPages()
    End Sub

    Private Sub setPages()
        ' Skipped when the column count is 0.
        If NudColumn.Value <> 0 Then
            pd = New PrintDocument()
            ' Keeps the shared wkPageSet in step with the current margins and printer so a later
            ' preview or print matches the count shown.
            wkPageSet.Margins = spaceMargins
            wkPageSet.PrinterSettings.PrinterName = CmbPrinter.Text
            ' The column count goes to FormRecord before checkInstPages because the page count
            ' depends on it.
            CType(FormMain.ActiveMdiChild, FormRecord).columnNum = Convert.ToInt32(NudColumn.Value)
            pd.PrinterSettings.PrinterName = CmbPrinter.Text
            '↑設定した名前のプリンタのPrinterSettingsが設定される
            '.PrinterSettingsのプロパティを変更するとPageSettingsプロパティにも結果が反映される
            pd.DefaultPageSettings.PrinterSettings = pd.PrinterSettings
            Dim restTim As DateTime
            Dim resedTim As DateTime
            If RadioButton3.Checked = True Then             ' 既定の印刷期間
                stTim = bakstTim
                edTim = bakedTim
            Else
                restTim = New DateTime(Year(DatePick1.Value), Month(DatePick1.Value), Microsoft.VisualBasic.Day(DatePick1.Value), Hour(TimePick1.Value), Minute(TimePick1.Value), Second(TimePick1.Value))
                resedTim = New DateTime(Year(DatePick2.Value), Month(DatePick2.Value), Microsoft.VisualBasic.Day(DatePick2.Value), Hour(TimePick2.Value), Minute(TimePick2.Value), Second(TimePick2.Value))
                ' Same bounds and order checks as GetPrintData, but silent: an invalid period
                ' simply leaves the previous page count on the label.
                If DateDiff(DateInterval.Second, restTim, bakstTim) > 0 Or DateDiff(DateInterval.Second, bakedTim, resedTim) > 0 Then
                    pd.Dispose()
                    Exit Sub
                End If
                If DateDiff(DateInterval.Second, restTim, resedTim) <= 0 Then
                    pd.Dispose()
                    Exit Sub
                End If
                ' stTim and edTim change here as the pickers change, before OK or Preview.
                stTim = restTim
                edTim = resedTim
            End If
            Dim pageCnt As Integer
            ' FormRecord computes the count from the document's printer settings and the chosen
            ' period.
            pageCnt = CType(FormMain.ActiveMdiChild, FormRecord).checkInstPages(pd, stTim, edTim)
            pd.Dispose()
            ' The count is followed by a space and the unit text from SeetTable(0).
            LblPrintPages.Text = pageCnt.ToString() & Space(1) & PublicDefine.SeetTable(0)
        End If
    End Sub

    Private Sub NudColumn_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NudColumn.ValueChanged
        setPages()
    End Sub

    ''' <summary>
    ''' Switching between the two radio buttons fires both CheckedChanged handlers, so setPages runs
    ''' twice.
    ''' </summary>
    Private Sub RadioButton3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton3.CheckedChanged
        setPages()
    End Sub

    Private Sub RadioButton4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton4.CheckedChanged
        setPages()
    End Sub

    Private Sub DatePick1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Editing any picker selects the custom period; if RadioButton4 was not already checked,
        ' its handler also runs setPages first.
        RadioButton4.Checked = True
        setPages()
    End Sub
    Private Sub TimePick1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        RadioButton4.Checked = True
        setPages()
    End Sub
    Private Sub DatePick2_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        RadioButton4.Checked = True
        setPages()
    End Sub
    Private Sub TimePick2_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        RadioButton4.Checked = True
        setPages()
    End Sub
End Class
