' Prints the security log kept in security_log.dat beside the data file, newest entry first. It
' also records an electronic signature in the in-memory security management structure, the
' SecList.mng list and the .secm or .secs file. PrintSecLog loads the log into secLog, sets
' SecLogStIdx, SecLogEdIdx and CurrentPage, and passes a PrintDocument to a preview dialog or
' print dialog. PrintSecLogDoc_PrintPage then draws one page per call and carries the next start
' index forward in those fields, while SecLogPage supplies the page total for the footer. Integer
' fields in the binary files are stored in reversed byte order, so they are swapped around every
' marshalling step. SecuritySing chains a login dialog, a signing dialog and confirmations before
' anything is written, and smaller helpers turn status bits, message numbers and channel values
' into text.
Imports System.IO
Imports System.Globalization

Partial Public Class FormRecord
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Counts the report columns for the current group's 12 channel slots. Each slot whose channel
    ''' typ is neither 0 nor 1 adds 2 when ReportItem(0) is 1, and 1 each for ReportItem(1) and
    ''' ReportItem(2). For example, three such channels with all three items set give 3 × 4 = 12.
    ''' </summary>
    Private Function checkReportColumn(ByVal col As Integer) As Integer
        Dim nchno As Integer
        Dim acols As Integer

        acols = 0
        For j As Integer = 0 To 11
            If fLink.rectyp = 2 Then
                ' Record type 2 has one group (GrpCnt); a group beyond it takes channel 1, as in
                ' CalcMaxMinAve.
                If CurGrp > GrpCnt - 1 Then
                    nchno = 0
                Else
                    nchno = fSubTrd.grp.chno(j) - 1
                End If
            Else
                nchno = fMainTrd.grp(CurGrp).chno(j) - 1
            End If

            ' A chno of 0 marks an empty slot; after the minus one it is -1 and adds no columns.
            If nchno <> -1 Then
                ' Channels that are not recorded (typ 0) get no report columns, as in the drawing.
                If fLink.ch(nchno).typ <> 0 And fLink.ch(nchno).typ <> 1 Then
                    'チェックされているアイテムにより項目数をカウント
                    If ReportItem(0) = 1 Then
                        acols = acols + 2
                    End If
                    If ReportItem(1) = 1 Then
                        acols = acols + 1
                    End If
                    If ReportItem(2) = 1 Then
                        acols = acols + 1
                    End If
                End If
            End If
        Next
        Return (acols)
    End Function

#Region "印刷処理"
    ''' <summary>
    ''' Reads the log, resets the page walk to start at the newest entry, then either opens a
    ''' modeless preview with a page spinner (preview = 1) or shows the print dialog and prints.
    ''' </summary>
    Public Sub PrintSecLog(ByVal preview As Integer, Optional ByVal dinstFlag As Boolean = True)

        ' A fresh PrintDocument is created on each call, so the PrintPage handler is attached to
        ' it only once.
        PrintDoc = New System.Drawing.Printing.PrintDocument

        AddHandler PrintDoc.PrintPage, AddressOf PrintSecLogDoc_PrintPage

        ' ReadSecurityLogging has already shown the error when it returns -1, so this call just
        ' stops.
        If ReadSecurityLogging(Path.GetDirectoryName(FilePath) & "\security_log.dat") = -1 Then Exit Sub
        ' The walk runs backwards from the newest entry eidx. SecLogEdIdx 0 is the lower bound
        ' until a wrap moves it to sidx, and CurrentPage numbers the footer.
        SecLogStIdx = secLog.subhed.eidx
        SecLogEdIdx = 0
        CurrentPage = 0

        'PrintDocに設定
        PrintDoc.DefaultPageSettings = PageSet
        ' The column widths in the page handler are laid out for portrait.
        PrintDoc.DefaultPageSettings.Landscape = False

        ' StandardPrintController prints without the status dialog that the default controller
        ' shows.
        PrintDoc.PrintController = New Printing.StandardPrintController

        Try
            If preview = 1 Then
                CType(Me.ParentForm, FormMain).previewMode = True
                ' SecLogPage returns the number of page breaks, which is the zero-based index of
                ' the last page, hence the +1 for the spinner and label.
                PrintPageMax = SecLogPage(PrintDoc)

                Dim dialog As New DlgPreview
                dialog.PrintType = 1

                With dialog
                    .ppc.Document = PrintDoc

                    '印刷ページ制限
                    With .ppc.Document.PrinterSettings
                        .MinimumPage = 1
                        .MaximumPage = 1
                        .FromPage = .MinimumPage
                        .ToPage = .MaximumPage
                    End With
                    With .ppc.Document
                        .DefaultPageSettings.PrinterSettings.FromPage = .PrinterSettings.FromPage
                        .DefaultPageSettings.PrinterSettings.ToPage = .PrinterSettings.ToPage
                    End With

                    .ppc.Zoom = 1 'ズーム倍率 自動ズーム機能
                    .ppc.AutoZoom = True

                    .UpDwnPage.Maximum = PrintPageMax + 1 'ページアップダウン
                    .UpDwnPage.Enabled = True
                    .LblPageMax.Text = "/ " & CStr(PrintPageMax + 1)

                    'Closedイベントハンドラを追加
                    AddHandler dialog.Closed, AddressOf DlgSecLogPreview_Closed
                    ' The preview uses Show, not ShowDialog, so it stays modeless and PrintSecLog
                    ' returns at once while pages are still drawn from the shared fields set
                    ' above.
                    .Show(Me)
                End With
            Else
                Dim PrintDialog1 As New PrintDialog
                PrintDialog1.Document = PrintDoc

                PrintDialog1.UseEXDialog = True
                PrintDialog1.AllowSelection = False
                PrintDialog1.AllowSomePages = False
                If PrintDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    'OKボタンがクリックされた時、印刷を実行する
                    PrintDoc.DefaultPageSettings.PrinterSettings = PrintDialog1.PrinterSettings
                    PrintDoc.Print()
                End If
            End If

        Catch ex As Exception
            MsgBoxEx(Me, Err.Description, MsgBoxStyle.Critical, "")
        End Try

    End Sub

    '改ページの判定
    Private Sub PrintSecLogDoc_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' Recomputed on every page so the footer total follows the current wkPageSet.
        PrintPageMax = SecLogPage(PrintDoc)
        If Not CType(sender, Printing.PrintDocument).PrintController.IsPreview Then SetPrintPageUnit(e.Graphics)
        'Graphicsオブジェクトを作成する
        Dim drawingArea As Rectangle = e.MarginBounds
        Dim drawImage As New Bitmap(drawingArea.Width, drawingArea.Height)
        e.Graphics.DrawImage(drawImage, 0, 0)

        Dim g As Graphics = e.Graphics
        ' From here on, every coordinate is relative to the top-left of the margin box, so
        ' MarginBounds.Height acts as the bottom limit.
        g.TranslateTransform(drawingArea.Left, drawingArea.Top)

        'レポートのタイトル印刷
        Dim fnt As New Font(
            "ＭＳ ゴシック", 9.25F, FontStyle.Regular, GraphicsUnit.Point)

        'FontとFontStyleを指定してFontオブジェクトを作成する
        Dim fnt2 As New Font(
            "ＭＳ ゴシック", 11F, FontStyle.Regular, GraphicsUnit.Point)
        Dim fnt4 As New System.Drawing.Font("ＭＳ ゴシック", 9)

        '印刷する文字列
        Dim s As String
        Dim i As Integer
        Dim posX As Integer
        Dim posY As Integer
        Dim sf1 As New System.Drawing.StringFormat()
        sf1.Trimming = StringTrimming.EllipsisCharacter

        Try
            'ヘッダーの印刷
            Dim Msgs() As String
            ' printhead2 is a comma-separated list whose first four fields label the four
            ' right-hand header lines. With fewer fields, an exception is thrown and ends in the
            ' message box below.
            s = GetXmlMsg(gCulture, "printhead2", 0)
            Msgs = Split(s, ",")
            Dim Dsts(4) As Integer
            Dim s1 As String = Msgs(0) & mcninf & "," & mcnmemo
            Dim s2 As String = Msgs(1)
            s2 = s2 & fLink.softversion
            s2 = s2.Replace(vbCrLf, Space(1))
            Dim s3 As String = Msgs(2)
            s3 = s3 & GeneralTbl(3) & Space(1) & XmlModule.GetVersionXML()
            Dim s4 As String = Msgs(3)
            s4 = s4 & DateFmtConv(Now, DateFmt, 0)

            Dsts(0) = g.MeasureString(s1, fnt4).Width
            Dsts(1) = g.MeasureString(s2, fnt4).Width
            Dsts(2) = g.MeasureString(s3, fnt4).Width
            Dsts(3) = g.MeasureString(s4, fnt4).Width
            ' Right-aligns the four lines as one block: they share the X that puts the widest line
            ' against the right margin. For example, a 700-wide area and a widest line of 250 give
            ' X 450.
            posX = e.MarginBounds.Right - e.MarginBounds.X - CInt(Dsts.Max)
            g.DrawString(s1, fnt4, System.Drawing.Brushes.Black, posX, 0)
            g.DrawString(s2, fnt4, System.Drawing.Brushes.Black, posX, 20)
            g.DrawString(s3, fnt4, System.Drawing.Brushes.Black, posX, 40)
            g.DrawString(s4, fnt4, System.Drawing.Brushes.Black, posX, 60)
            g.DrawString(fLink.prt.title, fnt4, System.Drawing.Brushes.Black, 0, 20)
            Dim s5 As String = Path.GetFileName(FilePath) & Space(1) & BatchName
            g.DrawString(s5, fnt4, System.Drawing.Brushes.Black, 0, 40)
            Dim fnt5 As New System.Drawing.Font("ＭＳ ゴシック", 9, FontStyle.Underline)
            g.DrawString(RadioGrp(CurGrp).Text, fnt5, System.Drawing.Brushes.Black, 0, 60)

            ' The outer frame runs from y 89 down to 25 short of the bottom, leaving the last 20
            ' units for the page-number footer.
            g.DrawRectangle(
                System.Drawing.Pens.Black,
                0,
                89,
                e.MarginBounds.Width - 5,
                e.MarginBounds.Height - 20 - 89 - 5)

            'セキュリティーログの印刷
            'タイトルの表示
            s = GetXmlMsg(gCulture, "seclog_title", 0)
            posX = (e.MarginBounds.Width - g.MeasureString(s, fnt2).Width) / 2
            posY = 98
            g.DrawString(s, fnt2, System.Drawing.Brushes.Black, posX, posY)

            '枠ヘッダー
            posY = posY + 20
            s = SecLogTable(0)
            ' Columns are 175 wide for the time, 125 for the user, and the remainder (Sizw) for
            ' the message. Each cell's text is centred by halving its spare width.
            posX = GRH_MRG + (175 - g.MeasureString(s, fnt2).Width) / 2
            g.DrawString(s, fnt2, System.Drawing.Brushes.Black, posX, posY)
            g.DrawRectangle(System.Drawing.Pens.Black, GRH_MRG, posY - 3, 175, 20)

            s = SecLogTable(1)
            posX = GRH_MRG + 175 + (125 - g.MeasureString(s, fnt2).Width) / 2
            g.DrawString(s, fnt2, System.Drawing.Brushes.Black, posX, posY)
            g.DrawRectangle(System.Drawing.Pens.Black, GRH_MRG + 175, posY - 3, 125, 20)

            s = SecLogTable(2)
            Dim Sizw As Integer = e.MarginBounds.Width - (GRH_MRG + 175 + 125 + GRH_MRG + 5)
            posX = GRH_MRG + 175 + 125 + (Sizw - g.MeasureString(s, fnt2).Width) / 2
            g.DrawString(s, fnt2, System.Drawing.Brushes.Black, posX, posY)
            g.DrawRectangle(System.Drawing.Pens.Black, GRH_MRG + 175 + 125, posY - 3, Sizw, 20)

            ' These copies are taken at loop entry, so the For end bound stays eddx for the whole
            ' loop even if SecLogEdIdx changes inside it.
            Dim stdx As Integer = SecLogStIdx
            Dim eddx As Integer = SecLogEdIdx
            ' Walks the ring buffer from newest to oldest, one 20-unit row per entry.
            For i = stdx To eddx Step -1
                'ヘッダーの印刷
                posY = posY + 20
                ' Stops before any row whose bottom would cross into the footer zone; i then still
                ' holds the unprinted index that the next page starts from.
                If posY + 20 > e.MarginBounds.Height - 20 - 5 Then
                    Exit For
                End If

                Dim dt As DateTime = FromUnixTime(secLog.dat(i).rectime)
                s = DateFmtConv(dt, DateFmt, 0)
                posX = GRH_MRG + (175 - g.MeasureString(s, fnt2).Width) / 2
                g.DrawString(s, fnt2, System.Drawing.Brushes.Black, posX, posY)
                g.DrawRectangle(System.Drawing.Pens.Black, GRH_MRG, posY - 3, 175, 20)
                s = SetByteToStr(secLog.dat(i).user)
                posX = GRH_MRG + 175 + (125 - g.MeasureString(s, fnt2).Width) / 2
                g.DrawString(s, fnt2, System.Drawing.Brushes.Black, posX, posY)
                g.DrawRectangle(System.Drawing.Pens.Black, GRH_MRG + 175, posY - 3, 125, 20)
                ' The buffer index is shown with three digits (entry 7 as [007]), and the message
                ' is left-aligned in the smaller font rather than centred.
                s = "[" & i.ToString("000") & "]" & Space(1) & SetByteToStr(secLog.dat(i).msg)
                posX = GRH_MRG + 175 + 125
                posX = posX + 0
                g.DrawString(s, fnt, System.Drawing.Brushes.Black, posX, posY)

                Sizw = e.MarginBounds.Width - (GRH_MRG + 175 + 125 + GRH_MRG + 5)
                g.DrawRectangle(System.Drawing.Pens.Black, GRH_MRG + 175 + 125, posY - 3, Sizw, 20)

                ' When slot 0 is reached and the buffer is full (rcnt equals the array length),
                ' the walk wraps. i becomes rcnt, so Next lands on rcnt-1, the last slot, and
                ' SecLogEdIdx becomes sidx, the bound later pages use. For example, with 100 slots
                ' and eidx 5 the order is 5 down to 0, then 99, 98 and onwards.
                If i = 0 AndAlso secLog.subhed.rcnt = secLog.dat.Length Then
                    SecLogStIdx = secLog.subhed.rcnt
                    i = SecLogStIdx
                    SecLogEdIdx = secLog.subhed.sidx
                End If
            Next

            'フッター
            s = CStr(CurrentPage + 1) & " / " & CStr(PrintPageMax + 1)
            posY = e.MarginBounds.Height - 20
            posX = (e.MarginBounds.Width - g.MeasureString(s, fnt2).Width) / 2
            g.DrawString(s, fnt2, System.Drawing.Brushes.Black, posX, posY)

            If DlgPreview.IsDisposed = False Then
                DlgPreview.UpDwnPage.Maximum = CurrentPage + 1 'ページアップダウン
            End If

            ' After a page break, i is the first unprinted index; after a loop that ran out, it is
            ' one below eddx, for example -1 when the walk ended at 0. Printing ends when i + 1
            ' equals sidx; otherwise the next page starts at i.
            If i + 1 <> secLog.subhed.sidx Then
                CurrentPage += 1  ''改ページ
                SecLogStIdx = i
                e.HasMorePages = True
            Else
                e.HasMorePages = False
            End If
        Catch ex As Exception
            MsgBoxEx(Me, Err.Description, MsgBoxStyle.Critical, "")
        End Try

        'Graphicsオブジェクトを元に戻す
        g.ResetTransform()
    End Sub

    ''' <summary>
    ''' Simulates the row layout to count page breaks over rcnt records. It uses wkPageSet rather
    ''' than pd's own page size, and the paper width as the height in landscape. With prtbtm 944, 40
    ''' records fit (prttop 918); the 41st gives 938, and 938 + 20 &gt; 944 counts one break.
    ''' </summary>
    Private Function SecLogPage(ByVal pd As System.Drawing.Printing.PrintDocument)

        Dim pageCount As Integer = 0        'レポートのページ数
        Dim recpos As Integer = 0           '印字座標

        Dim prttop As Integer
        Dim prtbtm As Integer
        If pd.DefaultPageSettings.Landscape Then
            prtbtm = PublicDefine.wkPageSet.PaperSize.Width - PublicDefine.wkPageSet.Margins.Top - PublicDefine.wkPageSet.Margins.Bottom - 20 - 5

        Else
            ' Usable bottom is the paper height minus both margins minus the 25-unit footer zone
            ' that the page handler also keeps free.
            prtbtm = PublicDefine.wkPageSet.PaperSize.Height - PublicDefine.wkPageSet.Margins.Top - PublicDefine.wkPageSet.Margins.Bottom - 20 - 5

        End If

        'ヘッダ部登録
        prttop = 98
        ' 118 is the first data row's top on the printed page: the title at 98 plus the 20-unit
        ' header row.
        prttop = prttop + 20

        'データ部登録

        For j As Integer = 0 To secLog.subhed.rcnt - 1
            recpos = recpos + 1
            prttop = prttop + 20
            If prttop + 20 > prtbtm Then
                pageCount = pageCount + 1
                prttop = 98
                prttop = prttop + 40
            End If
        Next

        Return (pageCount)
    End Function
#End Region

#Region "セキュリティーログの制御処理"
    ''' <summary>
    ''' Loads security_log.dat into secLog by reading one stSecLog-sized block, reversing the byte
    ''' order of its integer fields, and marshalling the bytes into the structure. Returns 0 on
    ''' success, or -1 after showing the exception message, for example when the file is missing.
    ''' </summary>
    Private Function ReadSecurityLogging(ByVal fpath As String) As Integer

        Try
            'ユーザーファイル用のサイズを取得
            Dim sizfile As UInteger = Runtime.InteropServices.Marshal.SizeOf(GetType(FileFmtDef.stSecLog))

            Dim vbuf(0 To sizfile - 1) As Byte

            Dim fs As New System.IO.FileStream(fpath,
                                               System.IO.FileMode.Open, System.IO.FileAccess.Read)
            fs.Read(vbuf, 0, sizfile)
            'ストリームを閉じる
            fs.Close()

            ' Header integers sit at offsets 72 to 83; their bytes are reversed before marshalling
            ' so the structure gets the in-memory order.
            SwapInt32(vbuf(72), vbuf(73), vbuf(74), vbuf(75)) 'sidx
            SwapInt32(vbuf(76), vbuf(77), vbuf(78), vbuf(79)) 'eidx
            SwapInt32(vbuf(80), vbuf(81), vbuf(82), vbuf(83)) 'rcnt
            ' Records start at offset 84 and are 72 bytes each, with rectime in their first four
            ' bytes. The record count comes from the secLog already held, so secLog.dat must
            ' already have its full length before the first read.
            For ii As Integer = 0 To secLog.dat.Length - 1
                Dim offset As Integer = 72 * ii + 84
                SwapInt32(vbuf(offset), vbuf(offset + 1), vbuf(offset + 2), vbuf(offset + 3)) '.rectime
            Next

            ' PtrToStructure needs a pointer, so the buffer is copied to unmanaged memory,
            ' converted, and the memory freed right after.
            Dim hWnd As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(
                Runtime.InteropServices.Marshal.SizeOf(GetType(FileFmtDef.stSecLog)))
            Runtime.InteropServices.Marshal.Copy(vbuf, 0, hWnd, sizfile)
            secLog = Runtime.InteropServices.Marshal.PtrToStructure(
                hWnd, GetType(FileFmtDef.stSecLog))
            Runtime.InteropServices.Marshal.FreeHGlobal(hWnd)

        Catch ex As Exception
            MsgBoxEx(Me, ex.Message, MsgBoxStyle.Critical, "")
            Return (-1)
        End Try

        Return (0)
    End Function
#End Region

#Region "セキュリティーログヘッダーのアイテム文字列取得"

    ''' <summary>
    ''' Maps a single alarm bit to its AlmTable text: 1, 2, 4, 8, 16 and 32 map to entries 0 to 5,
    ''' and 0 maps to entry 6. Combined bits such as 3 give an empty string.
    ''' </summary>
    Private Function GetAlmStr(ByVal sts As Integer) As String
        Select Case sts
            Case 0
                Return (PublicDefine.AlmTable(6))
            Case 1
                Return (PublicDefine.AlmTable(0))
            Case 2
                Return (PublicDefine.AlmTable(1))
            Case 4
                Return (PublicDefine.AlmTable(2))
            Case 8
                Return (PublicDefine.AlmTable(3))
            Case 16
                Return (PublicDefine.AlmTable(4))
            Case 32
                Return (PublicDefine.AlmTable(5))
            Case Else
                Return ("")
        End Select
    End Function

    Private Function GetMsgStr(ByVal no As Integer) As String
        ' Message numbers 1 to 20 (&H14) are a 1-based index into fMainEvt.msg; any other number
        ' gives an empty string.
        If &H1 <= no And no <= &H14 Then
            Return (SetByteToStr(fMainEvt.msg(no - 1).s))
        Else
            Return ("")
        End If
    End Function

    Public Function GetSerialNo() As String
        Return (fLink.serialno)
    End Function

    Public Function GetSoftwareVersion() As String
        Return (fLink.softversion)
    End Function

    Public Function GetCycStr() As String
        ' reccyc is a 1-based index into CycTable; 0 or a value past the table gives an empty
        ' string.
        If 1 <= fLink.reccyc And fLink.reccyc <= PublicDefine.CycTable.Length Then
            Return (PublicDefine.CycTable(fLink.reccyc - 1))
        Else
            Return ("")
        End If

    End Function
#End Region

#Region "CSV用"
    ''' <summary>
    ''' Reads csv message 11 as a comma list. Type 1 joins fields 0 and 1 with a slash, and types 2
    ''' and 3 take fields 2 and 3. Any other number, or a list too short for the index, gives an
    ''' empty string.
    ''' </summary>
    Private Function GetRecTypStr(ByVal no As Integer) As String
        Dim str As String

        Try
            str = GetXmlMsg(PublicDefine.gCulture, "csv", 11)
            Dim msgs As String() = Split(str, ",")
            Select Case no
                Case 1
                    str = msgs(0) & "/" & msgs(1)
                Case 2
                    str = msgs(2)
                Case 3
                    str = msgs(3)
                Case Else
                    Return ("")
            End Select
        Catch ex As Exception
            str = ""
        End Try

        Return (str)
    End Function

    ''' <summary>
    ''' Returns field no of csv message 11; an index past the list throws inside the Try and yields
    ''' an empty string.
    ''' </summary>
    Private Function GetRecTbl(ByVal no As Integer) As String
        Dim str As String
        Try
            str = GetXmlMsg(PublicDefine.gCulture, "csv", 11)
            Dim msgs As String() = Split(str, ",")
            str = msgs(no)
        Catch ex As Exception
            str = ""
        End Try

        Return (str)
    End Function

    ''' <summary>
    ''' Works like GetRecTbl but reads csv message 12.
    ''' </summary>
    Private Function GetEvtCSV(ByVal no As Integer) As String
        Dim str As String
        Try
            str = GetXmlMsg(gCulture, "csv", 12)
            Dim msgs As String() = Split(str, ",")
            str = msgs(no)
        Catch ex As Exception
            str = ""
        End Try

        Return (str)
    End Function

    ''' <summary>
    ''' Formats a raw channel value for CSV, padded left to 8 characters. Channels with burnout
    ''' below 129 are divided by 10^dp and formatted with FMT_DP(dp) in the user's locale, so dat
    ''' 1234 with dp 2 gives 12.34. All other channels go to ChDatCnvDigi.
    ''' </summary>
    Public Function ChDatCnvCSV(ByVal dat As Short, ByVal dp As Integer, ByVal cno As Integer) As String
        Dim fni = New CultureInfo(GetUserLCID()).NumberFormat
        If fLink.ch(cno).burnout < 129 Then
            Return ((dat / (10 ^ dp)).ToString(FMT_DP(dp), fni).PadLeft(8))
        Else
            Return (ChDatCnvDigi(dat, dp, fLink.ch(cno)).PadLeft(8))
        End If
    End Function

    ''' <summary>
    ''' Uses the same bit mapping as GetAlmStr, but the texts come from csv message 13, with field 6
    ''' for status 0.
    ''' </summary>
    Private Function GetAlmCSV(ByVal sts As Integer) As String
        Dim str As String

        Try
            str = GetXmlMsg(PublicDefine.gCulture, "csv", 13)
            Dim msgs As String() = Split(str, ",")
            Select Case sts
                Case 0
                    str = msgs(6)
                Case 1
                    str = msgs(0)
                Case 2
                    str = msgs(1)
                Case 4
                    str = msgs(2)
                Case 8
                    str = msgs(3)
                Case 16
                    str = msgs(4)
                Case 32
                    str = msgs(5)
                Case Else
                    Return ("")
            End Select
        Catch ex As Exception
            str = ""
        End Try

        Return (str)
    End Function
#End Region

#Region "セキュリティー署名"
    '-----------------------------------------------------------------------
    '	管理属性、署名状況の設定処理
    '	[入 力] index : 署名インデックス
    '	[出 力] なし
    '	[戻 値] なし
    '-----------------------------------------------------------------------
    Public Sub SecuritySing(ByVal index As Integer)

        ' ログオンユーザー認証
        Dim dialog As New DlgLogin

        ' user.dat is looked up in the same folder as the data file.
        dialog.fpath = Path.Combine(Path.GetDirectoryName(FilePath), "user.dat")
        dialog.chkperm = True ' インデックス0の場合は認証済み時に有効
        dialog.fdaUser = fdaUser
        Dim result As DialogResult = dialog.ShowDialog()
        Dim user As String
        Dim opt As String
        If result = System.Windows.Forms.DialogResult.OK Then
            user = dialog.user   ' ログオンユーザー名の取得
            opt = dialog.opt
            dialog.Dispose()

            If result = System.Windows.Forms.DialogResult.OK Then
                ' 認証結果がOKであればセキュリティーの編集画面を表示
                Dim dialog2 As New DlgSecuritySingSetting

                dialog2.user = user
                dialog2.opt = opt
                result = dialog2.ShowDialog()

                Dim sts As Integer
                Dim msg As String

                If result = Windows.Forms.DialogResult.OK Then
                    sts = dialog2.sts ' ダイアログで選択された署名状態      
                    msg = dialog2.msg ' ダイアログで入力された備考        
                    dialog2.Dispose()

                    ' Message 29 asks for confirmation. When orgend has no stop time, message 45
                    ' is a second confirmation, and cancelling either one leaves everything
                    ' unchanged.
                    Dim msgExc As String = GetXmlMsg(PublicDefine.gCulture, "msg", 29)
                    If MsgBoxEx(Me, msgExc, MsgBoxStyle.Question + MsgBoxStyle.OkCancel, "") = Windows.Forms.DialogResult.OK Then
                        Dim rslt = True
                        If IsNoStopTime(orgend) Then   '終わり時刻が無指定の場合
                            msgExc = GetXmlMsg(PublicDefine.gCulture, "msg", 45)
                            If MsgBoxEx(Me, msgExc, MsgBoxStyle.Question + MsgBoxStyle.OkCancel, "") <> Windows.Forms.DialogResult.OK Then
                                rslt = False
                            End If
                        End If
                        If rslt Then
                            ' One Unix timestamp is shared by the management structure and
                            ' SecList.mng, so both record the same signing time.
                            Dim ttTime As Long = ToUnixTime(Now)

                            ' Record type 1 signs the main management structure, written as .secm;
                            ' any other type signs the sub structure, written as .secs. index
                            ' selects the signature slot.
                            If fLink.rectyp = 1 Then
                                fSecMMng.sig(index).sinsts = sts            ' 固定長配列への実体アクセス必要
                                SetStrToByte(fSecMMng.sig(index).user, user)
                                SetStrToByte(fSecMMng.sig(index).optchar, opt)
                                fSecMMng.sig(index).sintime = ttTime
                                SetStrToByte(fSecMMng.sig(index).msg, msg)
                            Else
                                fSecSMng.sig(index).sinsts = sts            ' 固定長配列への実体アクセス必要
                                SetStrToByte(fSecSMng.sig(index).user, user)
                                SetStrToByte(fSecSMng.sig(index).optchar, opt)
                                fSecSMng.sig(index).sintime = ttTime
                                SetStrToByte(fSecSMng.sig(index).msg, msg)
                            End If

                            Dim work As Integer
                            Dim dirPathSecList As String

                            'SecList.mngのパス
                            work = FilePath.IndexOf(Path.DirectorySeparatorChar, FilePath.IndexOf(Path.DirectorySeparatorChar, FilePath.IndexOf("EXSEC_")))
                            dirPathSecList = Path.Combine(FilePath.Substring(0, work), "SecList.mng")

                            Dim FDset As FileFmtDef.stSecList() = Nothing

                            'SecList.mngの読み込み
                            If File.Exists(dirPathSecList) Then
                                Dim FileNo = FreeFile()
                                FileOpen(FileNo, dirPathSecList, OpenMode.Input)
                                Try
                                    ReadFDAManageFileSub(FileNo, FDset)
                                Finally
                                    FileClose(FileNo)
                                End Try
                            End If

                            If FDset IsNot Nothing = True Then
                                For ii As Integer = 0 To FDset.Length - 1
                                    ' Matching compares the whole FilePath string, and only the
                                    ' first matching entry is changed.
                                    If FDset(ii).secnam = FilePath Then
                                        ' ファイルパスが一致したので、署名情報を変更する。
                                        FDset(ii).siginf(index).sts = CStr(sts)
                                        ' The list stores user and option in one field separated
                                        ' by a space, and the time as the DateTime's default
                                        ' string form.
                                        FDset(ii).siginf(index).user = user & Space(1) & opt
                                        FDset(ii).siginf(index).time = CStr(FromUnixTime(ttTime))
                                        Exit For
                                    End If
                                Next

                                If System.IO.Directory.Exists(Path.GetDirectoryName(dirPathSecList)) Then

                                    Try
                                        If FDset Is Nothing Then
                                            Exit Sub
                                        End If

                                        Dim fno = FreeFile()
                                        ' OpenMode.Output recreates the file, so the whole list is
                                        ' written back even when no entry matched.
                                        FileOpen(fno, dirPathSecList, OpenMode.Output)
                                        Try
                                            WriteFDAManageFileSub(fno, FDset)
                                        Finally
                                            FileClose(fno)
                                        End Try

                                    Catch ex As Exception
                                        MsgBoxEx(Me, ex.Message, MsgBoxStyle.Critical, "")
                                    End Try
                                End If
                            End If

                            ' The management file and the on-screen signing state are updated
                            ' whether or not SecList.mng was found or rewritten.
                            If fLink.rectyp = 1 Then
                                WriteSecurityMainManage(FilePath)
                            Else
                                WriteSecuritySubManage(FilePath)
                            End If
                            SecSing(index) = sts
                            SecurityToolEnabled()
                            DispSingData()
                        End If

                    End If

                End If

            End If
        End If

    End Sub

    '-----------------------------------------------------------------------
    '	Securityファイル書き込み
    '	[入 力] fpath : セキュリティーのパス(ファイル名付き)
    '	[出 力] なし
    '	[戻 値] 0：正常終了、-1：エラー
    '-----------------------------------------------------------------------
    Private Function WriteSecurityMainManage(ByVal fpath As String) As Integer
        'ファイル名が異なる?
        If System.IO.Path.GetExtension(fpath) <> ".secm" Then
            ' Forces the .secm extension so the data file path can be passed in as it is.
            fpath = System.IO.Path.ChangeExtension(fpath, ".secm")
        End If

        Try
            'Securityログファイル用のサイズを取得
            Dim sizfile As UInteger = Runtime.InteropServices.Marshal.SizeOf(GetType(FileFmtDef.stMainMngFDA))
            Dim vbuf(0 To sizfile - 1) As Byte

            Dim hWnd As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(
                Runtime.InteropServices.Marshal.SizeOf(GetType(FileFmtDef.stMainMngFDA)))
            ' Marshals fSecMMng into a byte image of stMainMngFDA size.
            Runtime.InteropServices.Marshal.StructureToPtr(fSecMMng, hWnd, True)
            Runtime.InteropServices.Marshal.Copy(hWnd, vbuf, 0, sizfile)

            ' sidx, eidx and rcnt at offsets 48 to 59 are byte-reversed for the file before the
            ' CRC is taken, so the CRC covers the bytes as stored.
            SwapInt32(vbuf(48), vbuf(49), vbuf(50), vbuf(51)) 'sidx
            SwapInt32(vbuf(52), vbuf(53), vbuf(54), vbuf(55)) 'eidx
            SwapInt32(vbuf(56), vbuf(57), vbuf(58), vbuf(59)) 'rcnt

            'CRC取得
            Dim vbytCRC = COnvUInt16ToByte(CrcModule.CalcCrcValue(vbuf, 0, vbuf.Length - 2))
            vbuf(sizfile - 1) = vbytCRC(0)
            vbuf(sizfile - 2) = vbytCRC(1)

            Runtime.InteropServices.Marshal.FreeHGlobal(hWnd)

            ' FileMode.Open requires the file to exist and overwrites its first sizfile bytes
            ' without truncating. A failure shows a message and returns -1.
            Dim fs As New IO.FileStream(fpath,
                                               FileMode.Open, FileAccess.Write)
            'バイト型配列からファイルへ書き込む
            fs.Write(vbuf, 0, sizfile)
            'ストリームを閉じる
            fs.Close()

        Catch ex As Exception
            MsgBoxEx(Me, ex.Message, MsgBoxStyle.Exclamation, "")
            Return (-1)
        End Try

        Return (0)
    End Function

    '-----------------------------------------------------------------------
    '	Securityファイル書き込み
    '	[入 力] fpath : Securityのパス(ファイル名付き)
    '	[出 力] なし
    '	[戻 値] 0：正常終了、-1：エラー
    '-----------------------------------------------------------------------
    Private Function WriteSecuritySubManage(ByVal fpath As String) As Integer
        'ファイル名が異なる?
        If System.IO.Path.GetExtension(fpath) <> ".secs" Then
            ' Follows the same steps as WriteSecurityMainManage, but with fSecSMng, stSubMngFDA
            ' and the .secs extension; the swapped offsets are also 48 to 59.
            fpath = System.IO.Path.ChangeExtension(fpath, ".secs")
        End If

        Try
            'Securityログファイル用のサイズを取得
            Dim sizfile As UInteger = Runtime.InteropServices.Marshal.SizeOf(GetType(FileFmtDef.stSubMngFDA))
            Dim vbuf(0 To sizfile - 1) As Byte

            Dim hWnd As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(
                Runtime.InteropServices.Marshal.SizeOf(GetType(FileFmtDef.stSubMngFDA)))
            Runtime.InteropServices.Marshal.StructureToPtr(fSecSMng, hWnd, True)
            Runtime.InteropServices.Marshal.Copy(hWnd, vbuf, 0, sizfile)

            SwapInt32(vbuf(48), vbuf(49), vbuf(50), vbuf(51)) 'sidx
            SwapInt32(vbuf(52), vbuf(53), vbuf(54), vbuf(55)) 'eidx
            SwapInt32(vbuf(56), vbuf(57), vbuf(58), vbuf(59)) 'rcnt

            'CRC取得
            Dim vbytCRC = COnvUInt16ToByte(CrcModule.CalcCrcValue(vbuf, 0, vbuf.Length - 2))
            vbuf(sizfile - 1) = vbytCRC(0)
            vbuf(sizfile - 2) = vbytCRC(1)

            Runtime.InteropServices.Marshal.FreeHGlobal(hWnd)

            Dim fs As New IO.FileStream(fpath,
                                               FileMode.Open, FileAccess.Write)
            'バイト型配列からファイルへ書き込む
            fs.Write(vbuf, 0, sizfile)
            'ストリームを閉じる
            fs.Close()

        Catch ex As Exception
            MsgBoxEx(Me, ex.Message, MsgBoxStyle.Exclamation, "")
            Return (-1)
        End Try

        Return (0)
    End Function
#End Region

End Class
