' Loads a security log file into a grid of events, newest first, and prints or previews that grid
' as a paged report. On load the form reads the date format from the settings XML. It then reads
' the file at fpath into an FileFmtDef.stSecLog structure, after passing selected four-byte groups
' through SwapInt32, and builds and fills the grid from it. Each row's button opens a parameter
' file whose name comes from the row's bracketed number and date, and the button is disabled when
' that file does not exist. Printing walks the grid rows page by page: listIdx and currentPage
' carry the position between PrintPage calls, and PrintLog resets them before each run.
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Globalization
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.Windows.Forms
Imports System.Xml

Public Class DlgSecurityLog

    '** DataGridView control parameter
    Private Const COL_HED_HI As Integer = 25 'Column Header Height
    Private Const ROW_HI As Integer = 25 'Row Height
    Private Const SBAR_HI As Integer = 17  'Scroll Bar Height
    Private Const pageline As Integer = 45  'Max Export Line by Page

    Private Const DISPLAY_PARAMETER As Integer = 3
    Private Const dgaL As DataGridViewContentAlignment = DataGridViewContentAlignment.MiddleLeft
    Private Const dgaR As DataGridViewContentAlignment = DataGridViewContentAlignment.MiddleRight
    Private Const dgaC As DataGridViewContentAlignment = DataGridViewContentAlignment.MiddleCenter

    '** folder path
    Public fpath As String

    '** member variabl declaration
    Private secLog As FileFmtDef.stSecLog
    ''' <summary>
    ''' Grid built in code during Load rather than by the designer. Its column 3 cells are cast to
    ''' DataGridViewDisableButtonCell wherever their enabled state is read or set, so that column
    ''' must hold cells of that type.
    ''' </summary>
    Private dgvLogList As New ClsDgvEx

    ''' <summary>
    ''' Index into the date formats, read from the settings XML, and 0 if reading fails. It formats
    ''' row dates in AddDgvRow and parses them back in SetParameterFile, so both must see the same
    ''' value.
    ''' </summary>
    Private DateFmt As Integer
    Private PrintDoc As PrintDocument
    ''' <summary>
    ''' Page settings handed to each new PrintDocument; replaced by wkPageSet whenever the preview
    ''' form closes.
    ''' </summary>
    Private PageSet As New PageSettings

    '** Print Action
    Public FilePath As String
    ''' <summary>
    ''' Set by the caller before printing; these values, and FilePath above, are used only in the
    ''' report header drawn by PrintDoc_PrintPage.
    ''' </summary>
    Public BatchName As String
    Public mcninf As String
    Public mcnmemo As String
    Public softver As String
    Public grptitle As String
    Public grpnam As String

    ''' <summary>
    ''' Index of the first grid row to draw on the next page; it is advanced by the number of rows
    ''' drawn on each page.
    ''' </summary>
    Private listIdx As Integer
    ''' <summary>
    ''' Zero-based number of the page being drawn; the footer shows it plus one.
    ''' </summary>
    Private currentPage As Integer
    ''' <summary>
    ''' Number of page breaks counted by SecLogPage, so the report has printPage + 1 pages.
    ''' </summary>
    Private printPage As Integer

    ''' <summary>
    ''' Kept so PrintDoc_PrintPage can adjust the preview's page spinner; it stays Nothing until the
    ''' first preview is opened.
    ''' </summary>
    Private frmPreview As DlgPreview

    ''' <summary>
    ''' Ratio of the current screen dpi to 96, captured in Load and used to size the grid. It must
    ''' be set before the grid is built.
    ''' </summary>
    Private staticASFactor As SizeF

#Region "Initialize Form"
    '----------------------------------------------------------------------------
    '   Constructor
    '----------------------------------------------------------------------------
    Public Sub New()
        ' Set before InitializeComponent so that localized form resources load in the culture
        ' named by gCulture.
        Thread.CurrentThread.CurrentUICulture = New CultureInfo(gCulture)
        ' このメソッド呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
    End Sub


    ''' <summary>
    ''' Order matters here: the scale factor is captured before the grid is built, and the grid is
    ''' filled only after the file is read, so AddDgvRow sees the loaded structure.
    ''' </summary>
    Private Sub DlgSecurityLog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Gives dat its slot array before ReadSecurityLogging sizes its loop on it. If reading
        ' fails, this instance stays and the grid gets its columns but no rows.
        secLog = New FileFmtDef.stSecLog(0)
        Try
            '----------------------------------------------------------------------------
            '   Display Date Format read from XMLfile and set DateFMT
            '----------------------------------------------------------------------------
            AutoScaleDimensions = New SizeF(96, 96)
            staticASFactor = AutoScaleFactor
            AutoScaleDimensions = CurrentAutoScaleDimensions

            Dim mDocXML As XmlDocument = New XmlDocument
            mDocXML.Load(FXML_SETING)
            Dim fmtNode As XmlNode = mDocXML.SelectSingleNode("/data/fmt")
            ' InnerText is converted to Integer implicitly. A missing file, a missing node or a
            ' non-number ends the Try and leaves DateFmt at 0; the scale factor has already been
            ' captured by then.
            DateFmt = fmtNode.InnerText
        Catch exc As Exception
        End Try

        '----------------------------------------------------------------------------
        '   ブラウズファイルのパスから該当セキュリティログファイルの読み込み読み込み
        '----------------------------------------------------------------------------
        Dim readResult As Integer = ReadSecurityLogging(fpath)

        '----------------------------------------------------------------------------
        '   セキュリティログリストのイベントログ表示
        '----------------------------------------------------------------------------
        If readResult = 0 Then
            ' Only a good read adds rows. On failure the grid is still created and placed, so the
            ' form shows empty columns.
            dgvInitialize()
        Else
            Call dgvLogList_Initialize()
        End If

        ' Panel height is the form height less 144 design pixels scaled by staticASFactor, for
        ' example 216 pixels at a factor of 1.5.
        PnlList.Height = Me.Height - DlgAutoScaleCalHeight(144, Me, staticASFactor)

    End Sub

    Private Sub dgvInitialize()
        Call dgvLogList_Initialize()
        Call AddDgvRow()
    End Sub

    ''' <summary>
    ''' Meant to run once: each call adds columns, adds the grid to PnlList and attaches another
    ''' CellClick handler.
    ''' </summary>
    Private Sub dgvLogList_Initialize()
        dgvLogList.Name = "dgvLogList"
        Call SecList_Initialize(dgvLogList)

        '--- Column size define ---
        dgvLogList.Columns(0).ReadOnly = True
        dgvLogList.Columns(1).ReadOnly = True
        dgvLogList.Columns(2).ReadOnly = True

        dgvLogList.Columns(0).HeaderText = SecLogTable(0)
        dgvLogList.Columns(1).HeaderText = SecLogTable(1)
        dgvLogList.Columns(2).HeaderText = SecLogTable(2)

        With dgvLogList
            ' Dock Fill makes the grid take the panel's size, so this Height and the Size set in
            ' SecList_Initialize are overridden once the grid is docked.
            .Height = 344
            .Dock = DockStyle.Fill
            PnlList.Controls.Add(dgvLogList)

            AddHandler .CellClick, AddressOf Me.dgvLogList_CellClick
        End With

    End Sub

    ''' <summary>
    ''' Sets a fixed layout with single-row header selection, then adds four columns in this order:
    ''' date, user, description, and a button column at index 3 that the rest of the form refers to
    ''' by number.
    ''' </summary>
    Private Sub SecList_Initialize(ByVal dgvex As ClsDgvEx)
        dgvex.AllowUserToAddRows = False
        dgvex.AllowUserToDeleteRows = False
        dgvex.AllowUserToOrderColumns = False
        dgvex.AllowUserToResizeColumns = False
        dgvex.AllowUserToResizeRows = False
        dgvex.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        ' Header height and row-header width are scaled through staticASFactor, while row height
        ' (ROW_HI in AddDgvRow) is not.
        dgvex.ColumnHeadersHeight = AutoScaleCalHeight(COL_HED_HI, staticASFactor)
        dgvex.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        dgvex.RowHeadersVisible = True
        dgvex.RowHeadersWidth = AutoScaleCalWidth(30, staticASFactor)  'row No 表示用
        dgvex.RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing  'RowHeaders 変更を禁止
        With dgvex
            .RowHeadersDefaultCellStyle.Alignment = dgaC

            .SelectionMode = DataGridViewSelectionMode.RowHeaderSelect  '行ヘッダクリックで行単位の選択を可能にする
            .Size = New Size(510, 300)
            .MultiSelect = False  '複数行選択時の情報出力に使用
            .AutoGenerateColumns = False  '列を自動生成させない

            .TopLeftHeaderCell.Value = ""
            .TopLeftHeaderCell.Style.Alignment = dgaC
        End With
        ' The widths 140, 120, 450 and 120 are passed together with staticASFactor for each
        ' column.
        DlgAddTextBoxColumn(dgvex, "", dgaC, Me, staticASFactor, 140)
        DlgAddTextBoxColumn(dgvex, "", dgaC, Me, staticASFactor, 120)
        DlgAddTextBoxColumn(dgvex, "", dgaL, Me, staticASFactor, 450)

        DlgAddButtonColumn(dgvex, "", dgaC, Me, staticASFactor, 120)

    End Sub

    ''' <summary>
    ''' Rows are added newest first: from slot eidx down to 0, then, only when rcnt equals the slot
    ''' count (every slot used), from the last slot down to eidx + 1. For example, with 5 slots,
    ''' eidx 2 and rcnt 5, slots 2, 1, 0, 4, 3 become rows 0 to 4, labelled [002], [001], [000],
    ''' [999], [998].
    ''' </summary>
    Private Sub AddDgvRow()
        Dim i As Integer
        Dim errcode As String

        '把握している行数を取得する
        If dgvLogList.Rows.Count > 0 Then
            ' Count is read once when the loop starts and index 0 is removed each time, so every
            ' existing row is removed.
            For i = 0 To dgvLogList.Rows.Count - 1
                dgvLogList.Rows.RemoveAt(0)
            Next
        End If

        ' errIdx is the number shown in brackets. It starts at eidx, drops by one per row and
        ' wraps from -1 to 999, and SetParameterFile reads it back from the cell text.
        Dim errIdx As Integer = secLog.subhed.eidx
        ' The button caption is looked up once and shared by all rows.
        errcode = GetXmlMsg(gCulture, "seclog_button", 0)
        '追加する行数を取得
        For i = secLog.subhed.eidx To 0 Step -1
            '追加する行の新しいインスタンスを生成する
            Dim dgr As DataGridViewRow = New DataGridViewRow()
            'DataGridView のセル (行、列)を作成する
            dgr.CreateCells(dgvLogList)
            'HeaderCell に値を設定する
            dgr.HeaderCell.Value = GeneralTbl(0) + Format(i + 1, "00")
            ' The header label is GeneralTbl(0) followed by the slot number plus one in two
            ' digits; for example, slot 4 gives "05".
            dgr.Height = ROW_HI

            'Date
            Dim dt As Date = FromUnixTime(secLog.dat(i).rectime)
            ' SetParameterFile parses this text back with the pattern for the same DateFmt, so the
            ' two must agree.
            dgr.Cells(0).Value = DateFmtConv(dt, DateFmt, 0)
            'User Name
            dgr.Cells(1).Value = SetByteToStr(secLog.dat(i).user)
            'Event descriotion + Error message
            dgr.Cells(2).Value = "[" & errIdx.ToString("000") & "]" & Space(1) & SetByteToStr(secLog.dat(i).msg)
            dgr.Cells(3).Value = errcode

            '現在の行 (dgr) を、DataGridView の行コレクションに追加する
            dgvLogList.Rows.Add(dgr)
            '追加された行のリソースを解放する
            dgr.Dispose()

            'パラメータファイル存在チェック
            Dim fname As String = SetParameterFile(dgvLogList.RowCount - 1)
            ' The row just added is the last one, so RowCount - 1 is its index. Its button stays
            ' enabled only when the parameter file for its number and date exists.
            If IsParameterFile(fpath, fname) = False Then
                DirectCast(dgvLogList.Rows(dgvLogList.RowCount - 1).Cells(3), DataGridViewDisableButtonCell).Enabled = False
            End If

            errIdx -= 1
            ' The three-digit label wraps from 0 to 999 instead of going negative.
            If errIdx < 0 Then errIdx = 999

        Next
        '全てのログ情報
        If secLog.subhed.rcnt = secLog.dat.Length Then
            ' This loop runs only when the log has wrapped, and it continues the same numbering
            ' and checks for the older slots above eidx.
            For i = secLog.dat.Length - 1 To secLog.subhed.eidx + 1 Step -1
                '追加する行の新しいインスタンスを生成する
                Dim dgr As DataGridViewRow = New DataGridViewRow()
                'DataGridView のセル (行、列)を作成する
                dgr.CreateCells(dgvLogList)
                'HeaderCell に値を設定する
                dgr.HeaderCell.Value = GeneralTbl(0) + Format(i + 1, "00")
                dgr.Height = ROW_HI

                'Date
                Dim dt As Date = FromUnixTime(secLog.dat(i).rectime)
                dgr.Cells(0).Value = DateFmtConv(dt, DateFmt, 0)
                'User Name
                dgr.Cells(1).Value = SetByteToStr(secLog.dat(i).user)
                'Event descriotion + Error message
                dgr.Cells(2).Value = "[" & errIdx.ToString("000") & "]" & Space(1) & SetByteToStr(secLog.dat(i).msg)
                dgr.Cells(3).Value = errcode

                '現在の行 (dgr) を、DataGridView の行コレクションに追加する
                dgvLogList.Rows.Add(dgr)
                '追加された行のリソースを解放する
                dgr.Dispose()

                'パラメータファイル存在チェック
                Dim fname As String = SetParameterFile(dgvLogList.RowCount - 1)
                If IsParameterFile(fpath, fname) = False Then
                    DirectCast(dgvLogList.Rows(dgvLogList.RowCount - 1).Cells(3), DataGridViewDisableButtonCell).Enabled = False
                End If

                errIdx -= 1
                If errIdx < 0 Then errIdx = 999

            Next
        End If
    End Sub

    ''' <summary>
    ''' Reads as many bytes as the marshalled size of stSecLog, passes chosen four-byte groups
    ''' through SwapInt32, then copies the buffer to unmanaged memory and marshals it into secLog.
    ''' Returns 0 on success, or -1 after showing the error.
    ''' </summary>
    Private Function ReadSecurityLogging(ByVal fpath As String) As Integer
        Try
            Dim ptstr As IntPtr
            Dim siz As UInt32 = System.Runtime.InteropServices.Marshal.SizeOf(GetType(FileFmtDef.stSecLog))
            ' An upper bound of siz - 1 gives exactly siz bytes.
            Dim buf(siz - 1) As Byte

            Dim fs As New FileStream( _
                fpath, FileMode.Open, FileAccess.Read)

            fs.Read(buf, 0, siz)
            fs.Close()

            ' Bytes 72 to 83 hold three four-byte header values, each passed through SwapInt32
            ' before marshalling.
            SwapInt32(buf(72), buf(73), buf(74), buf(75))
            SwapInt32(buf(76), buf(77), buf(78), buf(79))
            SwapInt32(buf(80), buf(81), buf(82), buf(83))

            ' The loop count comes from the instance created in Load, not from the file. Record i
            ' starts at byte 84 + 72 * i, and only its first four bytes are passed through
            ' SwapInt32; for example, record 2 covers bytes 228 to 231.
            For i As Integer = 0 To secLog.dat.Length - 1
                Dim idx As Integer = (72 * i) + 84
                SwapInt32(buf(idx), buf(idx + 1), buf(idx + 2), buf(idx + 3))
            Next

            ptstr = System.Runtime.InteropServices.Marshal.AllocHGlobal( _
                System.Runtime.InteropServices.Marshal.SizeOf( _
                GetType(FileFmtDef.stSecLog)))
            ' The structure is built from the unmanaged copy, and that memory is freed right after
            ' marshalling.
            System.Runtime.InteropServices.Marshal.Copy(buf, 0, ptstr, siz)

            secLog = CType(System.Runtime.InteropServices.Marshal.PtrToStructure( _
                ptstr, GetType(FileFmtDef.stSecLog)), FileFmtDef.stSecLog)
            System.Runtime.InteropServices.Marshal.FreeHGlobal(ptstr)

        Catch exc As Exception
            ' Any exception, including a missing file, shows its message. secLog is replaced only
            ' in the final marshalling step, so otherwise it keeps the instance from Load.
            MsgBoxEx(Me, exc.Message, MsgBoxStyle.Critical, "")

            Return -1
        End Try

        Return 0
    End Function


#End Region

#Region "Form UI Action"
    Private Sub SecLogClose_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SecLogClose_Button.Click
        '----------------------------------------------------------------------------
        '   Close button Click Proc
        '----------------------------------------------------------------------------
        Me.DialogResult = Windows.Forms.DialogResult.OK
        ' The dialog result is set to OK before closing, so a caller using ShowDialog sees OK.
        Me.Close()
    End Sub

    Private Sub Preview_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Preview_Button.Click
        '----------------------------------------------------------------------------
        '   Preview button Click Proc
        '----------------------------------------------------------------------------
        PrintLog(1)
    End Sub

    Private Sub Print_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Print_Button.Click
        '----------------------------------------------------------------------------
        '   Print button Click Proc
        '----------------------------------------------------------------------------
        PrintLog(0)
    End Sub


    ''' <summary>
    ''' Reacts only to clicks in column 3 of a real row (RowIndex is -1 for the header) whose button
    ''' is enabled. It rebuilds the file name from that row and opens the file.
    ''' </summary>
    Public Sub dgvLogList_CellClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
        If e.ColumnIndex <> 3 Then Exit Sub
        If e.RowIndex < 0 Then Exit Sub
        If DirectCast(dgvLogList.Rows(e.RowIndex).Cells(e.ColumnIndex), DataGridViewDisableButtonCell).Enabled = False Then Exit Sub

        Dim parafn As String = SetParameterFile(e.RowIndex)
        If Environment.OSVersion.Platform = PlatformID.Unix Then
            ' Mono's shell execute does not hand a document to the desktop's opener (it throws
            ' "Access denied"), so the opener, xdg-open, is started directly.
            System.Diagnostics.Process.Start(New ProcessStartInfo("xdg-open", """" & GetParameterFile(fpath, parafn) & """") With {.UseShellExecute = False})
        Else
            ' The path is passed to the shell, which opens the file with the program associated
            ' with its extension.
            System.Diagnostics.Process.Start(GetParameterFile(fpath, parafn))
        End If
    End Sub

#End Region

#Region "Print Action"
    ''' <summary>
    ''' When preview is 1, the document opens in DlgPreview; any other value shows PrintDialog and
    ''' prints. A new PrintDocument and reset listIdx and currentPage make each call start from the
    ''' first row.
    ''' </summary>
    Private Sub PrintLog(ByVal preview As Integer)
        PrintDoc = New PrintDocument
        AddHandler PrintDoc.PrintPage, AddressOf Me.PrintDoc_PrintPage
        '印刷対象のログリストのレコード位置,  view されるページ数を初期化する
        listIdx = 0
        currentPage = 0

        PrintDoc.DefaultPageSettings = PageSet
        '用紙を指定 //'用紙向きの設定(横:True 縦:False)
        PrintDoc.DefaultPageSettings.Landscape = False
        '標準コントローラ
        PrintDoc.PrintController = New StandardPrintController
        Try
            If preview = 1 Then
                'プレビュー時はリスト数からページ数、文字数を取得する
                printPage = SecLogPage(PrintDoc)

                ' printPage is computed first so that the page spinner and the total label can be
                ' sized before the preview draws its pages.
                frmPreview = New DlgPreview
                With frmPreview
                    .PrintType = 1
                    .ppc.Document = PrintDoc
                    With .ppc.Document.PrinterSettings
                        ' The printer page range is fixed at 1 to 1; the page count shown in the
                        ' preview is set separately from printPage.
                        .MinimumPage = 1
                        .MaximumPage = 1
                        .FromPage = .MinimumPage
                        .ToPage = .MaximumPage
                    End With
                    With .ppc.Document
                        .DefaultPageSettings.PrinterSettings.FromPage = .PrinterSettings.FromPage
                        .DefaultPageSettings.PrinterSettings.ToPage = .PrinterSettings.ToPage
                    End With
                    .ppc.Zoom = 1.0
                    .ppc.AutoZoom = True
                    ' printPage counts page breaks, so the total is printPage + 1; with no breaks
                    ' the label reads "/ 1".
                    .UpDwnPage.Maximum = printPage + 1
                    .UpDwnPage.Enabled = True
                    .LblPageMax.Text = "/ " & (printPage + 1)
                    ' Closing the preview decides the next step in DlgPreview_Closed.
                    AddHandler frmPreview.Closed, AddressOf Me.DlgPreview_Closed
                    .Show(Me)
                End With
            Else
                '印刷ダイアログ
                Dim dialog As PrintDialog = New PrintDialog()
                dialog.Document = PrintDoc
                dialog.UseEXDialog = True
                ' Selection and page-range printing are disabled, so the whole list is printed
                ' starting from listIdx 0.
                dialog.AllowSelection = False
                dialog.AllowSomePages = False
                If dialog.ShowDialog() = DialogResult.OK Then
                    'プリントする
                    PrintDoc.DefaultPageSettings.PrinterSettings = dialog.PrinterSettings
                    PrintDoc.Print()
                End If
            End If
        Catch exc As Exception
            MsgBoxEx(Me, Err.Description, MsgBoxStyle.Critical, "")
        End Try
    End Sub

    '印刷ページ総数をシミュレートする
    Private Function SecLogPage(ByVal pd As PrintDocument)
        ' Counts page breaks using the same layout arithmetic as PrintDoc_PrintPage but without
        ' drawing. Paper size and margins come from wkPageSet; only the orientation comes from pd.
        Dim lineCnt As Integer = 0
        Dim pageCnt As Integer = 0
        Dim printLimit As Integer

        Dim OneLine As Integer = 20  '印刷するデータの１行の高さ
        Dim y As Integer             '開始座標 Y

        If pd.DefaultPageSettings.Landscape Then
            ' In landscape the paper width acts as the page height.
            printLimit = wkPageSet.PaperSize.Width - wkPageSet.Margins.Top - wkPageSet.Margins.Bottom - OneLine - 5
        Else
            printLimit = wkPageSet.PaperSize.Height - wkPageSet.Margins.Top - wkPageSet.Margins.Bottom - OneLine - 5
        End If

        ' 98 is where the title line starts and one more line covers the table header, so the
        ' first row lands at y 138.
        y = 98
        y += OneLine

        For sidx As Integer = 0 To dgvLogList.Rows.Count - 1
            lineCnt += 1
            y += OneLine
            ' Example: paper height 1169 with margins of 100 gives a limit of 944. Row k sits at
            ' 118 + 20k and breaks when 138 + 20k > 944, so 40 rows fit on the first page. The row
            ' that breaks starts the next page at 138.
            If y + OneLine > printLimit Then
                pageCnt += 1
                y = 98
                y += OneLine * 2
            End If

        Next

        ' With no As clause the function returns Object; the value is a count of breaks, so the
        ' number of pages is one more.
        Return pageCnt

    End Function

    '現在のページ数を確認し、プレビューのページ制御を行う
    Private Sub DlgPreview_Closed(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Copies the settings from wkPageSet before any rerun, so the next PrintLog uses them. OK
        ' reopens the preview, Yes prints, and any other result does nothing more.
        PageSet = wkPageSet

        Select Case CType(sender, DlgPreview).DialogResult
            Case Windows.Forms.DialogResult.OK
                PrintLog(1)
            Case Windows.Forms.DialogResult.Yes
                PrintLog(0)
        End Select
    End Sub

    '------------------------------------------------------------------
    ' Simulate printing 印刷のイベントをシミュレートする
    ' Draw rectangles on the page.  ページにrect(四角)を描く
    '------------------------------------------------------------------
    Private Sub PrintDoc_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        '総ページ数を取得
        printPage = SecLogPage(PrintDoc)
        ' Page units are set up through SetPrintPageUnit only when the print controller is not a
        ' preview controller.
        If Not CType(sender, Printing.PrintDocument).PrintController.IsPreview Then SetPrintPageUnit(e.Graphics)

        Dim rect As Rectangle = e.MarginBounds
        Dim bmp As New Bitmap(rect.Width, rect.Height)
        e.Graphics.DrawImage(bmp, 0, 0)
        bmp.Dispose()

        Dim g As Graphics = e.Graphics
        ' After this translation, every coordinate below is relative to the top-left corner of the
        ' margin bounds; ResetTransform at the end undoes it.
        g.TranslateTransform(rect.Left, rect.Top)

        ' Descriptions use the 9.25-point font, other table text uses the 11-point font, and
        ' header lines use the 9-point font.
        Dim printFont As Font = New System.Drawing.Font("ＭＳ ゴシック", 9.25, FontStyle.Regular, GraphicsUnit.Point)
        Dim tmpFont As Font = New System.Drawing.Font("ＭＳ ゴシック", 11, FontStyle.Regular, GraphicsUnit.Point)
        Dim hdfont As Font = New System.Drawing.Font("ＭＳ ゴシック", 9)

        Dim i As Integer
        Dim tmpIdx As Integer = 0

        Dim strFrm As New StringFormat
        strFrm.Trimming = StringTrimming.EllipsisCharacter

        Try
            Dim dat As String
            Dim info As String
            Dim ver As String
            Dim prgver As String
            Dim dateStr As String

            Dim widths(4) As Integer
            Dim hx, hy As Integer
            Dim hwidth As Integer

            ' The message is split on commas and must yield at least four parts, used as labels
            ' for the machine info, version, program version and print date lines.
            Dim msgStr As String = GetXmlMsg(gCulture, "printhead2", 0)
            Dim sp() As String = Split(msgStr, ",")

            info = sp(0) + mcninf + "," + mcnmemo

            ver = sp(1)
            ver += softver
            ' Line breaks in softver become spaces so that the version fits on one header line.
            ver = ver.Replace(vbCrLf, Space(1))
            prgver = sp(2)
            prgver = prgver + GeneralTbl(3) + Space(1) + GetVersionXML()
            dateStr = sp(3)
            dateStr += DateFmtConv(Now, DateFmt, 0)

            '--- underline position calcurate ---
            widths(0) = g.MeasureString(info, hdfont).Width
            widths(1) = g.MeasureString(ver, hdfont).Width
            widths(2) = g.MeasureString(prgver, hdfont).Width
            widths(3) = g.MeasureString(dateStr, hdfont).Width

            ' hx is the margin width minus the widest of the four strings, so the block ends at
            ' the right margin; for example, a width of 650 and a widest string of 200 give hx
            ' 450. The unused fifth entry stays 0 and does not change Max.
            hwidth = e.MarginBounds.Right - e.MarginBounds.X - widths.Max
            hx = hwidth
            hy = 0
            g.DrawString(info, hdfont, Brushes.Black, hx, hy)
            hy += 20
            g.DrawString(ver, hdfont, Brushes.Black, hx, hy)
            hy += 20
            g.DrawString(prgver, hdfont, Brushes.Black, hx, hy)
            hy += 20
            g.DrawString(dateStr, hdfont, Brushes.Black, hx, hy)

            ' The left-hand header lines go at y 20, 40 and 60, beside the right-hand block at 0
            ' to 60.
            hx = 0
            hy = 20
            g.DrawString(grptitle, hdfont, Brushes.Black, hx, hy)
            hy += 20

            dat = System.IO.Path.GetFileName(FilePath)
            dat = dat + Space(1) + BatchName
            g.DrawString(dat, hdfont, Brushes.Black, hx, hy)
            hy += 20

            ' The plain header font is disposed before it is replaced with an underlined one; the
            ' replacement is disposed at the end of the method.
            hdfont.Dispose()
            hdfont = New System.Drawing.Font("ＭＳ ゴシック", 9, System.Drawing.FontStyle.Underline)
            g.DrawString(grpnam, hdfont, Brushes.Black, hx, hy)

            '--- Output Check point setting ---
            Dim Onepxl As Integer = 20  '印刷するデータの１行の高さ
            Dim rectLast As Integer     '枠ボックスの最後の時の高さ
            Dim along As Integer        '各項目幅
            Dim x As Integer            '開始座標 X
            Dim y As Integer            '開始座標 Y

            ' The frame runs from y 89 down to 25 above the margin bottom, leaving room for the
            ' page number footer.
            g.DrawRectangle(Pens.Black, 0, 89, e.MarginBounds.Width - 5, e.MarginBounds.Height - Onepxl - 89 - 5)

            '--- Header Print ---
            dat = Text
            ' The form's caption is centered as the report title at y 98.
            x = (e.MarginBounds.Width - g.MeasureString(dat, tmpFont).Width) / 2
            y = 98
            g.DrawString(dat, tmpFont, Brushes.Black, x, y)
            y += Onepxl

            '--- Message Table Header ---
            dat = SecLogTable(0)
            ' The columns span x 10 to 185, 185 to 310, and 310 to the margin width less 15, which
            ' keeps them inside the frame.
            along = 10
            x = along + ((175 - g.MeasureString(dat, tmpFont).Width) / 2)
            g.DrawString(dat, tmpFont, Brushes.Black, x, y)
            g.DrawRectangle(Pens.Black, along, y - 3, 175, Onepxl)

            dat = SecLogTable(1)
            along = along + 175
            x = along + ((125 - g.MeasureString(dat, tmpFont).Width) / 2)
            g.DrawString(dat, tmpFont, Brushes.Black, x, y)
            g.DrawRectangle(Pens.Black, along, y - 3, 125, Onepxl)

            dat = SecLogTable(2)
            along = along + 125
            rectLast = e.MarginBounds.Width - (along + 10 + 5)
            x = along + ((rectLast - g.MeasureString(dat, tmpFont).Width) / 2)
            g.DrawString(dat, tmpFont, Brushes.Black, x, y)
            g.DrawRectangle(Pens.Black, along, y - 3, rectLast, Onepxl)

            ' Drawing resumes at listIdx, the first row not yet printed.
            For i = listIdx To dgvLogList.Rows.Count - 1
                y += Onepxl
                ' This is the same fit test as in SecLogPage, so the page count there matches the
                ' pages drawn here.
                If y + Onepxl > e.MarginBounds.Height - Onepxl - 5 Then
                    '残りの幅が１行以下の時はページブレイク
                    Exit For
                End If

                '--- Date ---
                dat = dgvLogList.Item(0, i).Value
                along = 10
                x = along + ((175 - g.MeasureString(dat, tmpFont).Width) / 2)
                g.DrawString(dat, tmpFont, Brushes.Black, x, y)
                g.DrawRectangle(Pens.Black, along, y - 3, 175, Onepxl)

                '--- User Name ---
                dat = dgvLogList.Item(1, i).Value
                along = along + 175
                x = along + ((125 - g.MeasureString(dat, tmpFont).Width) / 2)
                g.DrawString(dat, tmpFont, Brushes.Black, x, y)
                g.DrawRectangle(Pens.Black, along, y - 3, 125, Onepxl)

                '--- description ---
                dat = dgvLogList.Item(2, i).Value
                along = along + 125
                ' Descriptions are left-aligned in the smaller font, while the date and user are
                ' centered.
                x = along
                g.DrawString(dat, printFont, Brushes.Black, x, y)
                rectLast = e.MarginBounds.Width - (along + 10 + 5)
                g.DrawRectangle(Pens.Black, along, y - 3, rectLast, Onepxl)

                ' Counts the rows drawn on this page, which is the amount listIdx advances by.
                tmpIdx += 1

            Next

            ' The footer shows this page and the total, both one-based, for example "2 / 3".
            dat = (currentPage + 1) & " / " & (printPage + 1)
            y = e.MarginBounds.Height - Onepxl
            x = (e.MarginBounds.Width - g.MeasureString(dat, tmpFont).Width) / 2
            g.DrawString(dat, tmpFont, Brushes.Black, x, y)
            If Not frmPreview Is Nothing Then
                ' After the last page has been drawn, the spinner's maximum equals the number of
                ' pages drawn.
                frmPreview.UpDwnPage.Maximum = currentPage + 1
            End If

            ' A VB For loop that runs to its end leaves i at Rows.Count, so i < Count means Exit
            ' For cut the page short. Row i, which was not drawn, starts the next page because
            ' listIdx + tmpIdx equals i.
            If i < dgvLogList.Rows.Count Then
                currentPage += 1
                listIdx += tmpIdx
                ' There are more pages.  
                e.HasMorePages = True
            Else
                ' No more pages.  
                e.HasMorePages = False
            End If

        Catch exc As Exception
            MsgBoxEx(Me, Err.Description, MsgBoxStyle.Critical, "")
        End Try

        ' The fonts are disposed outside the Try, so they are released even after an error.
        printFont.Dispose()
        tmpFont.Dispose()
        hdfont.Dispose()
        g.ResetTransform()
    End Sub
#End Region

#Region "Local Function"

    ''' <summary>
    ''' Builds a name of the form "NNN_yyMMdd" from row ridx: characters 1 to 3 of the description
    ''' (the digits inside "[NNN]") and the row's date parsed back to yyMMdd. For example, "[002]
    ''' ..." gives "002_" followed by that day's digits.
    ''' </summary>
    Private Function SetParameterFile(ByVal ridx As Integer) As String
        Dim ecode As String = dgvLogList.Rows(ridx).Cells(2).Value.ToString.Substring(1, 3)

        ' Parsing uses the invariant culture, and the cell text must match FMT_DATE(DateFmt) + " "
        ' + FMT_TIME exactly, or ParseExact throws.
        Dim dt As DateTime = DateTime.ParseExact( _
                                dgvLogList.Rows(ridx).Cells(0).Value, FMT_DATE(DateFmt) + " " + FMT_TIME, _
                                                                  DateTimeFormatInfo.InvariantInfo, _
                                                                  DateTimeStyles.None)
        Dim datestr As String = dt.ToString("yyMMdd")   '読み込んだデータの時刻を文字列へ変換

        Return ecode + "_" + datestr

    End Function

    Private Function IsParameterFile(ByVal dirPath As String, ByVal fileName As String) As Boolean
        ' The path is cut to the folder above the log's folder. Example: "C:\a\log\sec.bin" gives
        ' "C:\a", and the file checked is "C:\a\prm\002_YYMMDD.dps". Path functions, not a search
        ' for "\", so that "/" paths (Mono) work too.
        Dim dir As String = IO.Path.GetDirectoryName(IO.Path.GetDirectoryName(dirPath))
        Return IO.File.Exists(IO.Path.ChangeExtension(IO.Path.Combine( _
                            IO.Path.Combine(dir, "prm"), fileName), "dps"))

    End Function

    ''' <summary>
    ''' Builds the same path that IsParameterFile checks, but without testing whether the file
    ''' exists; the two must stay in step.
    ''' </summary>
    Private Function GetParameterFile(ByVal dirPath As String, ByVal fileName As String) As String
        Dim dir As String = IO.Path.GetDirectoryName(IO.Path.GetDirectoryName(dirPath))

        Return IO.Path.ChangeExtension(IO.Path.Combine( _
                            IO.Path.Combine(dir, "prm"), fileName), "dps")
    End Function

    Private Sub DlgSecurityLog_SizeChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.SizeChanged
        ' Keeps the list panel's height tracking the form's height, 144 pixels shorter.
        PnlList.Height = Me.Height - 144

    End Sub
#End Region

End Class
