' Reads the binary files of a recording (.secs, .dst, .dme, .dmc) into fixed-layout structures,
' converts sub-trend channel data into the fLink tables, saves fLink as a text link file, and
' drives the CSV export. Each header is read the same way: a buffer the marshalled size of the
' structure is filled from the file, selected multi-byte fields are passed to SwapInt16/SwapInt32,
' and the bytes are copied through unmanaged memory into the structure. Event and comment reads
' take their record count from the header just read and append to fEvtRec or fDispCmt, capped by
' LimitRecordCount. SubChConv must run before SubGrpConv, because SubGrpConv only places channels
' whose fLink type SubChConv has set.
Imports System.IO
Imports System.Runtime.InteropServices

Partial Public Class FormRecord
    Inherits System.Windows.Forms.Form

    ' セキュリティサブファイル管理ファイルデータRead
    Private Function ReadSecuritySubManage(ByVal fpath As String) As Integer

        ' The comparison is case-sensitive, so any other extension, including ".SECS", is replaced
        ' and the caller may pass the path of any sibling file.
        If Path.GetExtension(fpath) <> ".secs" Then
            fpath = Path.ChangeExtension(fpath, ".secs")
        End If

        ' ファイルRead
        Try
            ' Reset first, so a failure before the marshal step leaves an empty header rather than
            ' one from an earlier file.
            fSecSMng = New FileFmtDef.stSubMngFDA(0)

            ' The buffer is exactly the marshalled structure size; if the file is shorter, the
            ' bytes Read does not fill stay zero.
            Dim strsz As UInteger = Marshal.SizeOf(GetType(FileFmtDef.stSubMngFDA))
            Dim rbuf(CInt(strsz) - 1) As Byte
            Dim f As FileStream = New FileStream(fpath, FileMode.Open, FileAccess.Read)
            f.Read(rbuf, 0, CInt(strsz))
            f.Close()
            ' PtrToStructure copies bytes as they are, so these three 32-bit header fields at
            ' offsets 48 to 59 go through SwapInt32 while still raw bytes.
            SwapInt32(rbuf(48), rbuf(49), rbuf(50), rbuf(51))   ' filePtr
            SwapInt32(rbuf(52), rbuf(53), rbuf(54), rbuf(55))   ' multiSegNo
            SwapInt32(rbuf(56), rbuf(57), rbuf(58), rbuf(59))   ' multiFileNo
            ' One unmanaged block of the structure's size holds the swapped bytes for the
            ' conversion and is freed right after.
            Dim uPtr As IntPtr = Marshal.AllocHGlobal(Marshal.SizeOf(GetType(FileFmtDef.stSubMngFDA)))
            Marshal.Copy(rbuf, 0, uPtr, CInt(strsz))
            Me.fSecSMng = CType(Marshal.PtrToStructure(uPtr, GetType(FileFmtDef.stSubMngFDA)), FileFmtDef.stSubMngFDA)
            Marshal.FreeHGlobal(uPtr)
            ' Index i of sig maps to the same index of SecSing; if SecSing is shorter, the
            ' exception is caught below and -1 is returned.
            For i As Integer = 0 To Me.fSecSMng.sig.Length - 1
                Me.SecSing(i) = Me.fSecSMng.sig(i).sinsts
            Next
            orgend = ConvToDate(fSecSMng.subhed.stoptime)

        Catch ex As Exception
            MsgBoxEx(Me, ex.Message, MsgBoxStyle.Critical)
            Return -1
        End Try

        Return 0

    End Function

    ' サブトレンドデータRead
    Private Function ReadSubTrend(ByVal fpath As String) As Integer

        ' Unlike the other readers this one has no Try, so a missing or unreadable file raises its
        ' exception to the caller.
        If Path.GetExtension(fpath) <> ".dst" Then
            fpath = Path.ChangeExtension(fpath, ".dst")
        End If

        ' ファイルRead
        fSubTrd = New FileFmtDef.stSubTrd(0)

        Dim strsz As UInteger = CType(Marshal.SizeOf(GetType(FileFmtDef.stSubTrd)), UInteger)
        Dim rbuf(CInt(strsz) - 1) As Byte
        Dim f As FileStream = New FileStream(fpath, FileMode.Open, FileAccess.Read)
        f.Read(rbuf, 0, CInt(strsz))
        f.Close()
        SwapInt32(rbuf(48), rbuf(49), rbuf(50), rbuf(51))   ' filePtr
        SwapInt32(rbuf(52), rbuf(53), rbuf(54), rbuf(55))   ' multiSegNo
        SwapInt32(rbuf(56), rbuf(57), rbuf(58), rbuf(59))   ' multiFileNo
        'adrPtr
        SwapInt32(rbuf(176), rbuf(177), rbuf(178), rbuf(179))
        SwapInt32(rbuf(180), rbuf(181), rbuf(182), rbuf(183))
        '--- 異常データ時の対応  2016/10/31 (検査指摘）↓↓↓
        For i As Integer = 0 To 11
            ' Twelve 82-byte blocks start at offset 228; block i begins at 228 + 82 * i, e.g. i =
            ' 1 gives 310 and i = 11 gives 1130, and the first four 16-bit values of each are
            ' swapped.
            Dim pos As Integer = 228 + (i * 82)
            SwapInt16(rbuf(pos + 0), rbuf(pos + 1))     ' minval
            SwapInt16(rbuf(pos + 2), rbuf(pos + 3))     ' maxval
            SwapInt16(rbuf(pos + 4), rbuf(pos + 5))     ' olddays
            SwapInt16(rbuf(pos + 6), rbuf(pos + 7))
        Next
        '--- 異常データ時の対応  2016/10/31 (検査指摘）↑↑↑

        Dim uPtr As IntPtr = Marshal.AllocHGlobal(Marshal.SizeOf(GetType(FileFmtDef.stSubTrd)))
        Marshal.Copy(rbuf, 0, uPtr, CInt(strsz))
        Me.fSubTrd = CType(Marshal.PtrToStructure(uPtr, GetType(FileFmtDef.stSubTrd)), FileFmtDef.stSubTrd)
        Marshal.FreeHGlobal(uPtr)

        Return 0

    End Function

    ' サブトレンドデータ記録チャンネルコンバート
    Private Sub SubChConv()

        Dim i As Integer
        Dim j As Integer

        ' UseCh counts recorded channels and becomes each channel's ridx, a compact index in chno
        ' order: with chno {3, 0, 7} and both 3 and 7 in use, channel 3 gets ridx 0, channel 7
        ' gets ridx 1, and the 0 entry is skipped.
        Me.UseCh = 0

        ' fSubTrd.ch(i) is read at the same position as grp.chno(i), so ch must have at least as
        ' many entries as chno.
        For i = 0 To Me.fSubTrd.grp.chno.Length - 1
            j = Me.fSubTrd.grp.chno(i)
            With Me.fSubTrd.ch(i)
                ' チャンネルデータをコンバート
                If 1 <= j And j <= 48 And .rectyp <> Chattr_Status.ST_NON Then
                    fLink.ch(j - 1).typ = .rectyp
                    ' colorno selects one ColorTbl entry that supplies both background and text
                    ' colour.
                    fLink.ch(j - 1).cl = PublicDefine.ColorTbl(CInt(.colorno)).bgcl
                    fLink.ch(j - 1).textcl = PublicDefine.ColorTbl(CInt(.colorno)).fgcl
                    fLink.ch(j - 1).dpt = CShort(.decpt)
                    fLink.ch(j - 1).rngL = .dsprngL
                    fLink.ch(j - 1).rngH = .dsprngH
                    fLink.ch(j - 1).unit = SetByteToStr(.unit)
                    fLink.ch(j - 1).tagno = SetByteToStr(.tagno)
                    fLink.ch(j - 1).longtag = SetByteToStr(.longtag)
                    fLink.ch(j - 1).ridx = CShort(Me.UseCh)
                    fLink.ch(j - 1).cidx = .colorno
                    fLink.ch(j - 1).recrngL = .recrngL
                    fLink.ch(j - 1).recrngH = .recrngH
                    fLink.ch(j - 1).scaling = .scaling
                    fLink.ch(j - 1).burnout = .burnout
                    Me.UseCh += 1
                End If
            End With
        Next

        ' The record cycle is copied even when no channel was converted.
        fLink.reccyc = Me.fSubTrd.subhed.RecCyc

    End Sub

    ' サブトレンドデータグループチャンネルコンバート
    Private Sub SubGrpConv()

        Dim i As Integer
        Dim j As Integer

        ' Slot i of group 0 takes channel j with its display range; slots whose number is out of
        ' range or whose channel type is ST_NON keep their previous contents.
        For i = 0 To Me.fSubTrd.grp.chno.Length - 1
            j = Me.fSubTrd.grp.chno(i)
            If 1 <= j And j <= 48 Then
                With fLink.ch(j - 1)
                    If .typ <> Chattr_Status.ST_NON Then
                        fLink.grp(0).ch(i).Init(CShort(j), GrpItem_Type.GI_NORMAL, .rngL, .rngH)
                    End If
                End With
            End If
        Next

    End Sub

    ' イベント登録ファイルデータRead
    Private Function ReadMainEvent(ByVal fpath As String) As Integer

        If Path.GetExtension(fpath) <> ".dme" Then
            fpath = Path.ChangeExtension(fpath, ".dme")
        End If
        Dim strsz As UInteger

        ' ファイルRead
        Try
            ' Reset before reading so a failed read does not leave the previous file's header.
            Me.fMainEvt = New FileFmtDef.stMainEvt(0)

            ' ファイルRead
            strsz = CType(Marshal.SizeOf(GetType(FileFmtDef.stMainEvt)), UInteger)
            Dim rbuf(CInt(strsz) - 1) As Byte
            Dim f As FileStream = New FileStream(fpath, FileMode.Open, FileAccess.Read)
            f.Read(rbuf, 0, CInt(strsz))
            f.Close()
            SwapInt32(rbuf(48), rbuf(49), rbuf(50), rbuf(51))   ' filePtr
            SwapInt32(rbuf(52), rbuf(53), rbuf(54), rbuf(55))   ' multiSegNo
            SwapInt32(rbuf(56), rbuf(57), rbuf(58), rbuf(59))   ' multiFileNo
            'adrPtr
            SwapInt32(rbuf(176), rbuf(177), rbuf(178), rbuf(179))
            SwapInt32(rbuf(180), rbuf(181), rbuf(182), rbuf(183))
            Dim uPtr As IntPtr = Marshal.AllocHGlobal(Marshal.SizeOf(GetType(FileFmtDef.stMainEvt)))
            Marshal.Copy(rbuf, 0, uPtr, CInt(strsz))
            Me.fMainEvt = CType(Marshal.PtrToStructure(uPtr, GetType(FileFmtDef.stMainEvt)), FileFmtDef.stMainEvt)
            Marshal.FreeHGlobal(uPtr)
        Catch ex As Exception
            MsgBoxEx(Me, ex.Message, MsgBoxStyle.Critical)
            Return -1
        End Try

        ' イベントデータRead
        ReadEventRecord(fpath, Me.fMainEvt.subhed.reccnt)

        ' 0 is returned whenever the header was read; ReadEventRecord reports its own read errors
        ' in a message box.
        Return 0

    End Function

    ' イベントレコードRead
    Private Function ReadEventRecord(ByVal fpath As String, ByVal cnt As UInteger) As Integer

        If Path.GetExtension(fpath) <> ".dme" Then
            fpath = Path.ChangeExtension(fpath, ".dme")
        End If
        Dim i As Integer
        Dim reclen As Integer
        Dim readlen As Integer
        Dim elosize As Integer

        Dim orglen As Integer
        ' Length on an array that is Nothing throws, which is taken as zero, so the first call
        ' starts empty and later calls append after the existing records.
        Try
            orglen = Me.fEvtRec.Length
        Catch ex As Exception
            orglen = 0
        End Try
        ' Records follow a header of the stMainEvt size, so elosize is both the header length and
        ' the seek offset of the first record.
        reclen = Marshal.SizeOf(GetType(FileFmtDef.stEvtRec))
        elosize = Marshal.SizeOf(GetType(FileFmtDef.stMainEvt))

        ' ファイルRead
        Dim f As FileStream = New FileStream(fpath, FileMode.Open, FileAccess.Read)

        ' The header's count is capped by what the file holds, so a damaged count cannot grow the
        ' array past the data.
        cnt = LimitRecordCount(f, elosize, reclen, orglen, cnt)
        ' Preserve keeps earlier records; with orglen 0 and cnt 0 this gives an empty array.
        ReDim Preserve Me.fEvtRec(orglen + CInt(cnt) - 1)
        ' New slots are initialised so they hold defined values even if the read below fails.
        For i = orglen To Me.fEvtRec.Length - 1
            Me.fEvtRec(i) = New FileFmtDef.stEvtRec(0)
        Next
        readlen = reclen * CInt(cnt)
        Dim rbuf(readlen - 1) As Byte

        ' One record-sized unmanaged block is reused for each record in turn.
        Dim uPtr As IntPtr = Marshal.AllocHGlobal(reclen)

        ' 最初のレコードへシーク
        f.Seek(CType(elosize, UInteger), SeekOrigin.Begin)

        ' A read failure is shown but 0 is still returned and the array keeps its new length;
        ' failures to open the file above are not caught and reach the caller.
        Try

            ' レコードRead
            f.Read(rbuf, 0, readlen)
            For i = orglen To Me.fEvtRec.Length - 1
                ' バッファからレコードデータへ工程コンバート
                Marshal.Copy(rbuf, (i - orglen) * reclen, uPtr, reclen)
                Me.fEvtRec(i) = CType(Marshal.PtrToStructure(uPtr, GetType(FileFmtDef.stEvtRec)), FileFmtDef.stEvtRec)
                ' Operation events numbered above 20 are reclassified as alarm events as they are
                ' loaded.
                If Me.fEvtRec(i).evttyp = eEvtTyp.EVT_OPR And Me.fEvtRec(i).evtno > 20 Then
                    Me.fEvtRec(i).evttyp = eEvtTyp.EVT_ALM
                End If
            Next

        Catch ex As Exception
            MsgBoxEx(Me, ex.Message, MsgBoxStyle.Critical)
        Finally
            f.Close()
        End Try

        Marshal.FreeHGlobal(uPtr)
        Return 0

    End Function

    ' コメント登録ファイルデータRead
    Private Function ReadMainComment(ByVal fpath As String) As Integer

        If Path.GetExtension(fpath) <> ".dmc" Then
            fpath = Path.ChangeExtension(fpath, ".dmc")
        End If
        Dim strsz As UInteger
        ' A missing comment file returns -1 quietly, without the message box used for other
        ' failures.
        If Dir(fpath) = "" Then Return -1

        ' ファイルRead
        Try
            Me.fMainCmt = New FileFmtDef.stMainCmt(0)

            ' ファイルRead
            strsz = CType(Marshal.SizeOf(GetType(FileFmtDef.stMainCmt)), UInteger)
            Dim rbuf(CInt(strsz) - 1) As Byte
            Dim f As FileStream = New FileStream(fpath, FileMode.Open, FileAccess.Read)
            f.Read(rbuf, 0, CInt(strsz))
            f.Close()
            SwapInt32(rbuf(48), rbuf(49), rbuf(50), rbuf(51))   ' filePtr
            SwapInt32(rbuf(52), rbuf(53), rbuf(54), rbuf(55))   ' multiSegNo
            SwapInt32(rbuf(56), rbuf(57), rbuf(58), rbuf(59))   ' multiFileNo
            'adrPtr
            SwapInt32(rbuf(176), rbuf(177), rbuf(178), rbuf(179))
            SwapInt32(rbuf(180), rbuf(181), rbuf(182), rbuf(183))
            Dim uPtr As IntPtr = Marshal.AllocHGlobal(Marshal.SizeOf(GetType(FileFmtDef.stMainCmt)))
            Marshal.Copy(rbuf, 0, uPtr, CInt(strsz))
            Me.fMainCmt = CType(Marshal.PtrToStructure(uPtr, GetType(FileFmtDef.stMainCmt)), FileFmtDef.stMainCmt)
            Marshal.FreeHGlobal(uPtr)
        Catch ex As Exception
            MsgBoxEx(Me, ex.Message, MsgBoxStyle.Critical)
            Return -1
        End Try

        ' コメントデータRead
        ReadCommentRecord(fpath, Me.fMainCmt.subhed.reccnt)

        Return 0

    End Function

    ' コメントレコードRead
    Private Function ReadCommentRecord(ByVal fpath As String, ByVal cnt As UInteger) As Integer

        If Path.GetExtension(fpath) <> ".dmc" Then
            fpath = Path.ChangeExtension(fpath, ".dmc")
        End If
        Dim i As Integer
        Dim reclen As Integer
        Dim readlen As Integer
        Dim elosize As Integer

        Dim cmtrec As FileFmtDef.stCmtRec
        ' As with the event records, Nothing counts as zero so later files append after earlier
        ' comments.
        Dim orglen As Integer
        Try
            orglen = Me.fDispCmt.Length
        Catch ex As Exception
            orglen = 0
        End Try
        reclen = Marshal.SizeOf(GetType(FileFmtDef.stCmtRec))
        elosize = Marshal.SizeOf(GetType(FileFmtDef.stMainCmt))

        ' ファイルRead
        Dim f As FileStream = New FileStream(fpath, FileMode.Open, FileAccess.Read)

        cnt = LimitRecordCount(f, elosize, reclen, orglen, cnt)
        ' New slots are not initialised here; each one is filled in the loop below unless the read
        ' fails.
        ReDim Preserve Me.fDispCmt(orglen + CInt(cnt) - 1)
        readlen = reclen * CInt(cnt)
        Dim rbuf(readlen - 1) As Byte

        Dim uPtr As IntPtr = Marshal.AllocHGlobal(reclen)

        ' 最初のレコードへシーク
        f.Seek(CType(elosize, UInteger), SeekOrigin.Begin)

        Try

            ' レコードRead
            f.Read(rbuf, 0, readlen)
            For i = orglen To CInt(orglen + cnt) - 1
                ' バッファからレコードデータへ工程コンバート
                Marshal.Copy(rbuf, (i - orglen) * reclen, uPtr, reclen)
                cmtrec = CType(Marshal.PtrToStructure(uPtr, GetType(FileFmtDef.stCmtRec)), FileFmtDef.stCmtRec)
                ' Only chid, dat, rectime and flg are set; flg = 1 marks the entry as a comment
                ' that SaveLinkFile writes out.
                With Me.fDispCmt(i)
                    .chid = cmtrec.chid
                    .dat = SetByteToStr(cmtrec.msg)
                    .rectime = ConvToDate(cmtrec.rectime)
                    .flg = 1
                End With
            Next

        Catch ex As Exception
            MsgBoxEx(Me, ex.Message, MsgBoxStyle.Critical)
        Finally
            f.Close()
        End Try

        Marshal.FreeHGlobal(uPtr)
        Return 0

    End Function

    ' ファイルに格納されているレコード数を上限とする
    Private Shared Function LimitRecordCount(ByVal f As FileStream, ByVal hdrsize As Integer, ByVal reclen As Integer, ByVal orglen As Integer, ByVal cnt As UInteger) As UInteger
        ' Records that fit after the header, e.g. length 1000, header 200, record 64 gives 800 \
        ' 64 = 12; a file shorter than its header gives 0.
        Dim maxcnt As Long = Math.Max(0L, (f.Length - hdrsize) \ reclen)
        ' Also caps the count so callers' reclen * cnt and orglen + cnt stay within Integer range.
        maxcnt = Math.Min(maxcnt, CLng((Integer.MaxValue - orglen) \ reclen))
        ' A larger requested count is cut to the cap, e.g. 20 against 12 gives 12; otherwise the
        ' header's count is kept.
        If cnt > maxcnt Then Return CUInt(maxcnt)
        Return cnt
    End Function

    ' リンク ファイル
    Public Sub SaveLinkFile(ByVal fpath As String)

        ' ファイルオープン
        Dim fileNo As Integer
        Try
            fileNo = FreeFile()
            ' Output mode creates or overwrites the file; Write and WriteLine emit comma-separated
            ' values with strings in quotes.
            FileOpen(fileNo, fpath, OpenMode.Output)

            ' シリアルNo
            With Me.fLink
                WriteLine(fileNo, .serialno)

                ' ソフト バージョン
                Dim tmp As String
                ' Line breaks in the version text become "$" so the value stays on one line.
                tmp = .softversion.Replace(vbCrLf, "$")
                WriteLine(fileNo, tmp)

                WriteLine(fileNo, .rectyp)

                ' 記録周期
                WriteLine(fileNo, .reccyc)

                ' チャンネル数
                WriteLine(fileNo, .cno)

                ' On-Lineチャンネルデータ
                For i As Integer = 0 To .ch.Length - 1
                    With .ch(i)
                        ' Each channel takes two lines, the first ending with ridx and the second
                        ' with scaling; a reader must expect that split.
                        Write(fileNo, .typ)
                        ' Colours are written as "#" plus the ARGB value in hex, e.g. opaque red
                        ' gives "#FFFF0000".
                        Write(fileNo, "#" & Hex(.cl.ToArgb))
                        Write(fileNo, "#" & Hex(.textcl.ToArgb))
                        Write(fileNo, .dpt)
                        Write(fileNo, .rngL)
                        Write(fileNo, .rngH)
                        Write(fileNo, .unit)
                        Write(fileNo, .tagno)
                        Write(fileNo, .longtag)
                        WriteLine(fileNo, .ridx)
                        Write(fileNo, .cidx)
                        Write(fileNo, .recrngL)
                        Write(fileNo, .recrngH)
                        Write(fileNo, .burnout)
                        WriteLine(fileNo, .scaling)
                    End With
                Next

                ' 前 ファイル名
                WriteLine(fileNo, .prevfname)

                ' 次 ファイル名
                WriteLine(fileNo, .nextfname)

                ' 管理 ファイル名
                WriteLine(fileNo, .mngfname)

                ' サブ ファイル数
                WriteLine(fileNo, .fcnt)

                ' サブ ファイル名
                For i As Integer = 0 To .fname.Length - 1
                    WriteLine(fileNo, .fname(i))
                Next

                ' コメント
                Dim n As Integer = 0
                ' Flagged comments are counted first so the count line can precede them and tell a
                ' reader how many lines follow.
                If Not fDispCmt Is Nothing Then
                    For i As Integer = 0 To fDispCmt.Length - 1
                        If fDispCmt(i).flg = 1 Then
                            n += 1
                        End If
                    Next
                End If
                WriteLine(fileNo, n)
                If n > 0 Then
                    For i As Integer = 0 To fDispCmt.Length - 1
                        With Me.fDispCmt(i)
                            If .flg = 1 Then
                                ' One comment per line: record time, channel id, text.
                                Write(fileNo, .rectime)
                                Write(fileNo, .chid)
                                WriteLine(fileNo, .dat)
                            End If
                        End With
                    Next
                End If

                ' Each group is one line of "cno:man:mLo:mHi" entries, e.g. "3:0:0:100"; the last
                ' entry ends the line, and a group with no channels writes nothing.
                For i As Integer = 0 To .grp.Length - 1
                    ' グループデータ
                    Dim j As Integer
                    Dim s As String
                    With .grp(i)
                        For j = 0 To .ch.Length - 1
                            With .ch(j)
                                ' チャンネル番号
                                s = .cno.ToString & ":" & .man.ToString & ":" & .mLo.ToString & ":" & .mHi.ToString
                                If j = Me.fLink.grp(i).ch.Length - 1 Then
                                    WriteLine(fileNo, s)
                                Else
                                    Write(fileNo, s)
                                End If
                            End With
                        Next
                    End With
                Next

                ' Print settings follow, one value per line.
                With .prt
                    WriteLine(fileNo, .typ)
                    WriteLine(fileNo, .pflg)
                    WriteLine(fileNo, .gflg)
                    WriteLine(fileNo, .title)
                    WriteLine(fileNo, .x)
                    WriteLine(fileNo, .y)
                    WriteLine(fileNo, .fnt)
                    WriteLine(fileNo, .alm.onoff)
                    WriteLine(fileNo, .alm.pos)
                    WriteLine(fileNo, .msg.onoff)
                    WriteLine(fileNo, .msg.pos)
                    WriteLine(fileNo, .cmt.onoff)
                    WriteLine(fileNo, .cmt.pos)
                End With
            End With

        Catch ex As Exception
            ' The file is still closed in Finally, but FilePath, the title and fDir change only
            ' after a save that completes.
            MsgBoxEx(Me, ex.Message, MsgBoxStyle.Exclamation)
            Return
        Finally
            FileClose(fileNo)
        End Try
        Me.FilePath = fpath
        ' The window title becomes the link label followed by the saved path.
        Me.Text = GeneralTbl(CInt(eGeneral.LINK)) + " " + Me.FilePath
        Me.fDir = GetDir(Me.FilePath)

    End Sub

    ' CSVファイル出力
    Public Sub ConvDataToCSV(ByVal fpath As String, ByVal hed As Integer, ByVal rng As Integer, ByVal sttim As Date, ByVal edtim As Date)

        ' A new progress dialog is shown for the export and disposed at the end, after any error.
        Me.dlgRead = New DlgReading
        Dim fn As String
        Dim cnt As Integer
        Dim stcnt As Integer
        Try

            ' プログレス設定
            Me.dlgRead.Owner = Me
            Me.dlgRead.PBar.Maximum = 100
            Me.dlgRead.PBar.Value = 0
            Me.dlgRead.LblMsg.Text = GetXmlMsg(gCulture, "csv", 1) ' CSVデータを作成しています。
            Me.dlgRead.Show()
            Me.Refresh()

            ' データ選択チェック
            If rng = 1 Then
                ' 期間 選択
                For i As Integer = 0 To Me.fDispRec.Length - 1
                    ' With rng = 1 only records whose time lies between sttim and edtim inclusive,
                    ' to the second, are counted; otherwise every record is.
                    If (DateDiff(DateInterval.Second, sttim, fDispRec(i).rectime) >= 0 And _
                        DateDiff(DateInterval.Second, fDispRec(i).rectime, edtim) >= 0) Then
                        cnt += 1
                    End If
                Next
            Else
                ' 全て
                cnt = fDispRec.Length
            End If
            ' The progress maximum is the record count scaled by GRH_MRG / 8, rounded by CInt.
            cnt = CInt(cnt * GRH_MRG / 8)
            Me.dlgRead.PBar.Maximum = cnt
            ' File_Trd recordings use the _dm* suffixes and others the _ds* suffixes for each of
            ' the output files.
            If Me.fLink.rectyp = stDataRecType.eFilTyp.File_Trd Then
                fn = CsvSuffixPath(fpath, "_dmt")
            Else
                fn = CsvSuffixPath(fpath, "_dst")
            End If
            ' Each later export runs only while the previous one returned 0, so a nonzero result
            ' stops the chain.
            stcnt = Me.OutputTrendCSV(fn, hed, rng, sttim, edtim)
            If stcnt = 0 Then
                If Me.fLink.rectyp = stDataRecType.eFilTyp.File_Trd Then
                    fn = CsvSuffixPath(fpath, "_dme")
                Else
                    fn = CsvSuffixPath(fpath, "_dse")
                End If
                stcnt = Me.OutputEventCSV(fn, sttim, edtim, rng)
                ' Progress moves to 90, 95 and 100 percent of the maximum as the event, comment
                ' and sing outputs finish.
                Me.dlgRead.PBar.Value = CInt(Me.dlgRead.PBar.Maximum * 0.9)
                Me.dlgRead.Refresh()
            End If
            If stcnt = 0 Then
                If Me.fLink.rectyp = stDataRecType.eFilTyp.File_Trd Then
                    fn = CsvSuffixPath(fpath, "_dmc")
                Else
                    fn = CsvSuffixPath(fpath, "_dsc")
                End If
                stcnt = Me.OutputCommentCSV(fn, sttim, edtim, rng)
                Me.dlgRead.PBar.Value = CInt(Me.dlgRead.PBar.Maximum * 0.95)
                Me.dlgRead.Refresh()
            End If
            ' The sing output is written only in SecMode.
            If SecMode AndAlso stcnt = 0 Then
                If Me.fLink.rectyp = stDataRecType.eFilTyp.File_Trd Then
                    fn = CsvSuffixPath(fpath, "_dms")
                Else
                    fn = CsvSuffixPath(fpath, "_dss")
                End If
                stcnt = Me.OutputSingCSV(fn)
                Me.dlgRead.PBar.Value = Me.dlgRead.PBar.Maximum
                Me.dlgRead.Refresh()
            End If
        Catch ex As Exception
            MsgBoxEx(Me, ex.Message, MsgBoxStyle.Critical)
        End Try
        ' The half-second pause keeps the finished dialog visible before it is disposed.
        Threading.Thread.Sleep(500)
        Me.dlgRead.Dispose()

    End Sub

    ' CSVファイル名にサフィックスを付加
    Private Shared Function CsvSuffixPath(ByVal fpath As String, ByVal sfx As String) As String
        ' The check ignores case; a path not ending in ".csv" is returned unchanged, so every
        ' export would target that same path.
        If String.Compare(Path.GetExtension(fpath), ".csv", StringComparison.OrdinalIgnoreCase) <> 0 Then Return fpath
        ' The suffix goes before the four-character extension, e.g. "run.csv" with "_dmt" gives
        ' "run_dmt.csv".
        Return fpath.Substring(0, fpath.Length - 4) & sfx & fpath.Substring(fpath.Length - 4)
    End Function

End Class
