Imports System.Runtime.InteropServices.Marshal
Imports System.IO
Imports Microsoft.VisualBasic.FileIO
Imports Ex.SecViewer.FileFmtDef
Imports Ex.SecViewer.DispFmtDef

Partial Public Class FormRecord
    Inherits Form

    ''' <summary>
    ''' Builds fLink for a flat recording in two passes over the chain of sub trend files. The first
    ''' pass follows the file links and collects the names in .fname. The second rereads each file
    ''' and appends its records to fDispRec, with RecCnt as the running total.
    ''' </summary>
    Private Function FileReadSECS() As Integer
        Dim ii As Integer
        Dim recsiz As UInt32
        Dim fNam As String
        Dim UseChSet As Integer = 0
        Dim UseRecCnt As UInt32 = 0
        '階層順でサブトレンドデータまで読込み、正規化対象となるRecCnt数を求める。
        ReadSecuritySubManage(FilePath)
        With fLink
            .serialno = SetByteToStr(fSecSMng.hed.serialno)
            .softversion = SetByteToStr(fSecSMng.hed.softver)
            .rectyp = 2   'Trend=0,Event=1,flat=2
            .prevfname = ""
            .nextfname = SetByteToStr(fSecSMng.subhed.topfname)
            .mngfname = Path.GetFileNameWithoutExtension(FilePath)
            ' The walk stops after the file named last in fSecSMng, or at the first file
            ' ReadSubTrend cannot read. Example: top A, A links to B, B links to C, and last is C,
            ' which gives .fname A, B, C.
            Do
                fNam = fDir & .nextfname

                If ReadSubTrend(fNam) = -1 Then
                    Exit Do
                End If
                ' Channel and group setup comes from the first readable file only; .cno takes
                ' UseCh as it stands after SubChConv.
                If UseChSet = 0 Then
                    SubChConv()
                    SubGrpConv()
                    .cno = UseCh
                    UseChSet = 1
                End If
                UseRecCnt += fSubTrd.subhed.reccnt
                ' .fcnt is not reset here and the array grows with it, so .fname(.fcnt - 1) is the
                ' file just read.
                .fcnt += 1
                ReDim Preserve .fname(.fcnt - 1)
                .fname(.fcnt - 1) = .nextfname
                If .nextfname = SetByteToStr(fSecSMng.subhed.lastfname) Then
                    .nextfname = ""
                Else
                    .nextfname = SetByteToStr(fSubTrd.subhed.nextfname)
                End If
            Loop While (.nextfname <> "")
            ' Each header is read again so fSubTrd holds that file's record count and size. RecCnt
            ' must grow before ReadTrendRecord, which uses it as the new end of fDispRec.
            For ii = 0 To .fcnt - 1
                fNam = fDir & .fname(ii)
                If ReadSubTrend(fNam) = -1 Then
                    Me.Close()
                End If

                RecCnt += fSubTrd.subhed.reccnt
                recsiz = fSubTrd.subhed.recsize
                ' Kept at 0 or more so an empty first file gives no negative maximum.
                If RecCnt - 1 >= 0 Then
                    dlgRead.PBar.Maximum = RecCnt - 1
                Else
                    dlgRead.PBar.Maximum = 0
                End If
                ReadTrendRecord(fNam, recsiz)
            Next

        End With
    End Function

    ''' <summary>
    ''' Restores fLink, the display comments and the optional group and print blocks from a .dlk
    ''' text file. Fields are read in a fixed order with Input and LineInput, so this order must
    ''' match the file's. An error shows its message and leaves whatever was read so far in place.
    ''' </summary>
    Public Sub ReadLinkFile(ByVal fpath As String)
        Dim ii, jj As Integer
        Dim comma, s0, AA() As String
        Dim num As Integer
        'Instaled culture..."UK","US"->"." else ","
        s0 = ""
        ' Where the user's decimal separator is a comma, the fields of each channel's last line
        ' are split on ';' instead of ','.
        num = GetUserLCID()
        If (New Globalization.CultureInfo(num).NumberFormat.NumberDecimalSeparator = ",") Then
            comma = ";"
        Else
            comma = ","
        End If

        If Path.GetExtension(fpath) <> ".dlk" Then
            fpath = Path.ChangeExtension(fpath, ".dlk")
        End If
        Dim fn As Integer
        Try
            fn = FreeFile()
            FileOpen(fn, fpath, OpenMode.Input)
            With fLink
                s0 = LineInput(fn)
                .serialno = s0.Replace("""", "")
                s0 = LineInput(fn)
                ' '$' stands for a line break in the stored software text.
                s0 = s0.Replace("$", vbCrLf)
                .softversion = s0.Replace("""", "")
                .rectyp = LineInput(fn)
                .reccyc = LineInput(fn)
                .cno = LineInput(fn)
                ' The file needs one record per element of .ch: ten Input fields, then the rest of
                ' the line.
                For ii = 0 To .ch.Length - 1
                    With .ch(ii)
                        Input(fn, .typ)
                        Input(fn, s0)
                        .cl = ColorTranslator.FromHtml(s0)
                        Input(fn, s0)
                        .textcl = ColorTranslator.FromHtml(s0)
                        Input(fn, .dpt)
                        Input(fn, .rngL)
                        Input(fn, .rngH)
                        Input(fn, .unit)
                        Input(fn, .tagno)
                        Input(fn, .longtag)
                        Input(fn, .ridx)
                        s0 = LineInput(fn)
                        ' That line has 1, 3 or 5 fields. Example with ';': '3;-100;100;0;1' gives
                        ' cidx 3, recrngL -100, recrngH 100, burnout 0 and scaling 1; a line with
                        ' 4 fields sets only the range.
                        AA = s0.Split(comma)
                        .cidx = AA(0)
                        If AA.Length >= 3 Then
                            .recrngL = CShort(AA(1))
                            .recrngH = CShort(AA(2))
                        End If
                        If AA.Length = 5 Then
                            .burnout = AA(3)
                            .scaling = AA(4)
                        End If
                    End With
                Next

                ' WriteLine wrote these quoted; LineInput keeps the quotes
                .prevfname = LineInput(fn).Replace("""", "")
                .nextfname = LineInput(fn).Replace("""", "")
                .mngfname = LineInput(fn).Replace("""", "")
                ' With a count of 0 the array becomes empty and no names are read.
                .fcnt = LineInput(fn)
                ReDim fLink.fname(.fcnt - 1)
                For ii = 0 To .fcnt - 1
                    Input(fn, .fname(ii))
                Next ii
                Dim ncmt As Integer
                ' With a count of 0, fDispCmt keeps its earlier contents.
                ncmt = LineInput(fn)
                If ncmt > 0 Then
                    ReDim fDispCmt(ncmt - 1)
                    For ii = 0 To fDispCmt.Length - 1
                        With fDispCmt(ii)
                            .flg = 1
                            Input(fn, s0)
                            .rectime = CDate(s0)
                            Input(fn, .chid)
                            Input(fn, .dat)
                        End With
                    Next
                End If


                ' Read only when data remains, and .grpflg records whether it was. Each entry is
                ' one 'cno:man:mLo:mHi' field, e.g. '5:0:-10:90', and every channel slot of every
                ' group needs one.
                If EOF(fn) = False Then
                    For ii = 0 To .grp.Length - 1
                        For jj = 0 To .grp(ii).ch.Length - 1
                            Input(fn, s0)
                            AA = s0.Split(":")
                            With .grp(ii).ch(jj)
                                .cno = AA(0)
                                .man = AA(1)
                                .mLo = AA(2)
                                .mHi = AA(3)
                            End With
                        Next
                    Next
                    .grpflg = True
                Else
                    .grpflg = False
                End If
                'V1.5β
                If EOF(fn) = False Then
                    ' Also optional: without this block .prt is left unchanged.
                    With .prt
                        .typ = CInt(LineInput(fn))
                        .pflg = CInt(LineInput(fn))
                        .gflg = CInt(LineInput(fn))
                        s0 = LineInput(fn)
                        .title = s0.Replace("""", "")
                        s0 = LineInput(fn)
                        .x = s0.Replace("""", "")
                        s0 = LineInput(fn)
                        .y = s0.Replace("""", "")
                        .fnt = LineInput(fn)
                        .alm.onoff = LineInput(fn)
                        .alm.pos = LineInput(fn)
                        .msg.onoff = LineInput(fn)
                        .msg.pos = LineInput(fn)
                        .cmt.onoff = LineInput(fn)
                        .cmt.pos = LineInput(fn)
                    End With
                End If
            End With
        Catch exc As Exception
            MsgBoxEx(Me, exc.Message, MsgBoxStyle.Exclamation, "")
        Finally
            FileClose(fn)
        End Try

    End Sub

    ''' <summary>
    ''' Loads the .dm header into fMainMng. The first SizeOf(fMainMng) bytes are read, the three
    ''' 32-bit fields at bytes 48 to 59 pass through SwapInt32, and the buffer then goes through
    ''' unmanaged memory into the structure. Returns 0, or -1 after showing the error.
    ''' </summary>
    Private Function ReadMainManage(ByVal fpath As String) As Integer
        If Path.GetExtension(fpath) <> ".dm" Then
            fpath = Path.ChangeExtension(fpath, ".dm")
        End If
        Try
            fMainMng = New stMainMng(0)
            Dim hGlobal As IntPtr
            Dim size As UInt32 = SizeOf(fMainMng)
            Dim buf(size - 1) As Byte
            Dim fs As New System.IO.FileStream(fpath, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            ' A shorter file leaves the rest of the new buffer zero.
            fs.Read(buf, 0, size)
            fs.Close()

            SwapInt32(buf(48), buf(49), buf(50), buf(51)) 'finj_time_fmt
            SwapInt32(buf(52), buf(53), buf(54), buf(55)) 'common_almLmt_fmt
            SwapInt32(buf(56), buf(57), buf(58), buf(59)) 'sub_almLmt_fmt
            hGlobal = AllocHGlobal(SizeOf(fMainMng))
            Copy(buf, 0, hGlobal, size)
            fMainMng = PtrToStructure(hGlobal, fMainMng.GetType)
            FreeHGlobal(hGlobal)
        Catch exc As Exception
            MsgBoxEx(Me, exc.Message, MsgBoxStyle.Critical, "")
            Return -1
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Same read for the .secm header into fSecMMng. Then each sig entry's sinsts goes into SecSing
    ''' by index, so SecSing needs at least as many elements, and orgend takes the header's stop
    ''' time.
    ''' </summary>
    Private Function ReadSecurityMainManage(ByVal fpath As String) As Integer
        If Path.GetExtension(fpath) <> ".secm" Then
            fpath = Path.ChangeExtension(fpath, ".secm")
        End If
        Try
            fSecMMng = New stMainMngFDA(0)
            Dim hGlobal As IntPtr
            Dim size As UInt32 = SizeOf(fSecMMng)
            Dim buf(size - 1) As Byte
            Dim fs As New System.IO.FileStream(fpath, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            fs.Read(buf, 0, size)
            fs.Close()

            SwapInt32(buf(48), buf(49), buf(50), buf(51)) 'finj_time_fmt
            SwapInt32(buf(52), buf(53), buf(54), buf(55)) 'common_almLmt_fmt
            SwapInt32(buf(56), buf(57), buf(58), buf(59)) 'sub_almLmt_fmt
            hGlobal = AllocHGlobal(SizeOf(fSecMMng))
            Copy(buf, 0, hGlobal, size)
            fSecMMng = PtrToStructure(hGlobal, fSecMMng.GetType)
            FreeHGlobal(hGlobal)
            For ii As Integer = 0 To fSecMMng.sig.Length - 1
                SecSing(ii) = fSecMMng.sig(ii).sinsts
            Next
            orgend = ConvToDate(fSecMMng.subhed.stoptime)
        Catch exc As Exception
            MsgBoxEx(Me, exc.Message, MsgBoxStyle.Critical, "")
            Return -1
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Same read for the .dmt header into fMainTrd, with more fields swapped: two 32-bit values at
    ''' bytes 176 to 183 and four 16-bit values in each channel block.
    ''' </summary>
    Private Function ReadMainTrend(ByVal fpath As String) As Integer
        If Path.GetExtension(fpath) <> ".dmt" Then
            fpath = Path.ChangeExtension(fpath, ".dmt")
        End If
        Try
            fMainTrd = New stMainTrd(0)
            Dim hGlobal As IntPtr
            Dim size As UInt32 = SizeOf(fMainTrd)
            Dim buf(size - 1) As Byte
            Dim fs As New System.IO.FileStream(fpath, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            fs.Read(buf, 0, size)
            fs.Close()

            SwapInt32(buf(48), buf(49), buf(50), buf(51)) 'finj_time_fmt
            SwapInt32(buf(52), buf(53), buf(54), buf(55)) 'common_almLmt_fmt
            SwapInt32(buf(56), buf(57), buf(58), buf(59)) 'sub_almLmt_fmt
            SwapInt32(buf(176), buf(177), buf(178), buf(179)) 'last_rec_ofst, infform_frm_ofs
            SwapInt32(buf(180), buf(181), buf(182), buf(183))

            ' Blocks start at &H1A2 and lie &H52 bytes apart, so channel index 1 starts at 418 +
            ' 82 = 500. The last block ends at byte 4279, so a smaller structure gives -1.
            For ii As Integer = 0 To 47
                Dim idx As Integer = &H1A2 + ii * &H52
                SwapInt16(buf(idx + &H0), buf(idx + &H1)) 'recrngL
                SwapInt16(buf(idx + &H2), buf(idx + &H3)) 'recrngH
                SwapInt16(buf(idx + &H4), buf(idx + &H5)) 'scaling
                SwapInt16(buf(idx + &H6), buf(idx + &H7)) 'burnout
            Next
            hGlobal = AllocHGlobal(SizeOf(fMainTrd))
            Copy(buf, 0, hGlobal, size)
            fMainTrd = PtrToStructure(hGlobal, fMainTrd.GetType)
            FreeHGlobal(hGlobal)
        Catch exc As Exception
            MsgBoxEx(Me, exc.Message, MsgBoxStyle.Critical, "")
            Return -1
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Copies channel settings from fMainTrd for channels with a nonzero rectyp; other channels get
    ''' only typ. Used channels get consecutive ridx values, which are the rows of fDispRec data,
    ''' and UseCh ends as their count. Example: rectyp 2, 0, 1 gives ridx 0 and 1 to the first and
    ''' third channels and UseCh 2.
    ''' </summary>
    Private Sub TrdChConv()
        UseCh = 0
        With fLink
            For ii As Integer = 0 To fMainTrd.ch.Length - 1
                With fMainTrd.ch(ii)
                    fLink.ch(ii).typ = .rectyp
                    If fLink.ch(ii).typ <> 0 Then
                        fLink.ch(ii).cl = ColorTbl(.colorno).bgcl
                        fLink.ch(ii).textcl = ColorTbl(.colorno).fgcl
                        fLink.ch(ii).dpt = .decpt
                        fLink.ch(ii).rngL = .dsprngL
                        fLink.ch(ii).rngH = .dsprngH
                        fLink.ch(ii).unit = SetByteToStr(.unit)
                        fLink.ch(ii).tagno = SetByteToStr(.tagno)
                        fLink.ch(ii).longtag = SetByteToStr(.longtag)
                        fLink.ch(ii).ridx = UseCh
                        fLink.ch(ii).cidx = .colorno
                        fLink.ch(ii).recrngL = .recrngL
                        fLink.ch(ii).recrngH = .recrngH
                        fLink.ch(ii).scaling = .scaling
                        fLink.ch(ii).burnout = .burnout
                        UseCh += 1
                    End If
                End With
            Next
            fLink.reccyc = fMainTrd.subhed.RecCyc
        End With
    End Sub

    ''' <summary>
    ''' For each group whose flg is 1, every channel number from 1 to 48 whose fLink channel is in
    ''' use goes to Init with 0 and that channel's display range. Other slots are left as they were,
    ''' so TrdChConv must run first.
    ''' </summary>
    Private Sub TrdGrpConv()
        Dim gno, idx, ch As Integer
        With fLink
            For gno = 0 To fMainTrd.grp.Length - 1
                If fMainTrd.grp(gno).flg = 1 Then
                    For idx = 0 To fMainTrd.grp(gno).chno.Length - 1
                        ch = fMainTrd.grp(gno).chno(idx)
                        If 1 <= ch And ch <= 48 Then
                            With .ch(ch - 1)
                                If .typ <> 0 Then
                                    fLink.grp(gno).ch(idx).Init(ch, 0, .rngL, .rngH)
                                End If
                            End With
                        End If
                    Next
                End If
            Next
        End With

    End Sub

    ''' <summary>
    ''' Appends one trend file's records to fDispRec, from its old length up to RecCnt - 1. Records
    ''' follow a header the size of fSubTrd (flat, .dst) or fMainTrd (.dmt). Example: after 100
    ''' records, a 50-record file with RecCnt 150 fills 100 to 149. Returns 0, or -1 after showing
    ''' the error.
    ''' </summary>
    Private Function ReadTrendRecord(ByVal fpath As String, ByVal siz As UInt32) As Integer
        Dim ii, jj, atmp As Integer
        Dim loopcnt As Integer
        Dim idx As Integer 'data0.1の2等分割カウント
        Dim chCnt As Integer '12ビットデバイスチャンネル数
        Dim chNo As Integer 'ビットパターン演算用
        Dim p As IntPtr
        Dim lk As stTrdRec
        Dim buf() As Byte
        Dim rdr As System.IO.FileStream
        Dim ee As Exception
        Dim hsiz As Integer
        If fLink.rectyp = 2 Then
            If Path.GetExtension(fpath) <> ".dst" Then
                fpath = Path.ChangeExtension(fpath, ".dst")
            End If
        Else
            If Path.GetExtension(fpath) <> ".dmt" Then
                fpath = Path.ChangeExtension(fpath, ".dmt")
            End If
        End If

        Try
            ' An array that was never allocated throws on Length, which counts as 0.
            atmp = fDispRec.Length
        Catch exc As Exception
            ee = exc
            atmp = 0
        End Try
        ' Preserve keeps the records of earlier files; new entries get one row per used channel.
        ReDim Preserve fDispRec(RecCnt - 1)
        For ii = atmp To fDispRec.Length - 1
            fDispRec(ii) = New stDispRec(UseCh)
        Next

        ReDim buf(SizeOf(GetType(stTrdRec)) - 1)
        If fLink.rectyp = 2 Then
            hsiz = SizeOf(fSubTrd)
        Else
            hsiz = SizeOf(fMainTrd)
        End If
        ' The open is outside the Try, so an error opening the file reaches the caller rather than
        ' giving -1.
        rdr = New System.IO.FileStream(fpath, System.IO.FileMode.Open, System.IO.FileAccess.Read)
        rdr.Seek(hsiz, SeekOrigin.Begin)
        p = AllocHGlobal(SizeOf(GetType(stTrdRec)))
        Try
            ' Progress is set only on every loopcnt-th index, and its value counts from 0 within
            ' this file.
            loopcnt = RecCnt \ GRH_MRG
            loopcnt = Math.Max(1, loopcnt)
            If fLink.rectyp = 2 Then
                ' Each record is an 8-byte head followed by 16-bit values, so a record size of 104
                ' gives 48 values to swap.
                chCnt = (fSubTrd.subhed.recsize - 8) / 2
            Else
                chCnt = (fMainTrd.subhed.recsize - 8) / 2
            End If
            For ii = atmp To fDispRec.Length - 1
                If ii Mod loopcnt = 0 Then
                    dlgRead.PBar.Value = ii - atmp
                End If
                ' siz must not exceed buf's length, which is the size of stTrdRec.
                rdr.Read(buf, 0, siz)
                For jj = 0 To chCnt - 1
                    idx = 8 + jj * 2
                    SwapInt16(buf(idx), buf(idx + 1))
                Next
                Copy(buf, 0, p, siz)
                lk = PtrToStructure(p, lk.GetType)
                fDispRec(ii).rectime = ConvToDate(lk.rectime)

                ' Flat records carry milliseconds in data1; other records carry the common alarm
                ' and event flags in data1 and data2.
                If fLink.rectyp = 2 Then
                    fDispRec(ii).msec = lk.data1
                Else
                    fDispRec(ii).CmnAlm = lk.data1
                    fDispRec(ii).flgEvt = lk.data2
                End If
                ' chNo walks the packed values in channel order: typ 1 takes two, typ 2 and 3 take
                ' one, and other types take none. Example: types 1, 0, 2 put dat(0) and dat(1) in
                ' the first channel's ridx row and dat(2) in the third's.
                chNo = 0
                For jj = 0 To fLink.ch.Length - 1
                    With fLink.ch(jj)
                        If .typ = 1 Then    'ビットパターン(2ch)
                            fDispRec(ii).dat(.ridx, 0) = lk.dat(chNo) : chNo += 1
                            fDispRec(ii).dat(.ridx, 1) = lk.dat(chNo) : chNo += 1
                        ElseIf .typ = 2 Or .typ = 3 Then 'AI,DI
                            fDispRec(ii).dat(.ridx, 0) = lk.dat(chNo) : chNo += 1
                        End If
                    End With
                Next
            Next
        Catch exc As Exception
            MsgBoxEx(Me, exc.Message, MsgBoxStyle.Critical, "")
            Return -1
        Finally
            ' This also runs after the Return -1 in the Catch.
            rdr.Close()
            FreeHGlobal(p)
        End Try

        Return 0
    End Function

    ''' <summary>
    ''' Same read for the .ds header into fSubMng, with the same three fields swapped.
    ''' </summary>
    Private Function ReadSubManage(ByVal fpath As String) As Integer
        If Path.GetExtension(fpath) <> ".ds" Then
            fpath = Path.ChangeExtension(fpath, ".ds")
        End If
        Try
            fSubMng = New stSubMng(0)
            Dim hGlobal As IntPtr
            Dim size As UInt32 = SizeOf(fSubMng)
            Dim buf(size - 1) As Byte
            Dim fs As New System.IO.FileStream(fpath, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            fs.Read(buf, 0, size)
            fs.Close()

            SwapInt32(buf(48), buf(49), buf(50), buf(51)) 'finj_time_fmt
            SwapInt32(buf(52), buf(53), buf(54), buf(55)) 'common_almLmt_fmt
            SwapInt32(buf(56), buf(57), buf(58), buf(59)) 'sub_almLmt_fmt
            hGlobal = AllocHGlobal(SizeOf(fSubMng))
            Copy(buf, 0, hGlobal, size)
            fSubMng = PtrToStructure(hGlobal, fSubMng.GetType)
            FreeHGlobal(hGlobal)
        Catch exc As Exception
            MsgBoxEx(Me, exc.Message, MsgBoxStyle.Critical, "")
            Return -1
        End Try
        Return 0
    End Function


End Class
