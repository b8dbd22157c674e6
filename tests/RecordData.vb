Imports System.IO
Imports System.Runtime.InteropServices
Imports Ex.SecViewer
Imports Ex.SecViewer.FileFmtDef

''' <summary>
''' Writes small plain records as the recorder would, from the FileFmtDef layouts, so that tests
''' can open them and predict what is shown. Integers the readers swap are big-endian in the file;
''' text is code page 932.
''' Main record (WriteMain): M0001.dm, chain T0001.dmt → T0002.dmt (PerFile records each, 1 s
''' apart from Base, RecCyc 2 = 1 s), each with a .dme and a .dmc. Channels:
'''   ch1 AI dpt 0, range 0..1000   value = record index i
'''   ch2 AI dpt 1, range -100..2000 value = 10 * i + 5       (shows i + ".5")
'''   ch3 max/min dpt 0, 0..500      values 2 * i (max) and i (min)
'''   ch4 average dpt 2, 0..10000    value = 10000 - i        (shows (10000 - i) / 100)
''' Group 1 = ch1, ch2; group 2 = ch3, ch4. CmnAlm (data1) = 1 at CmnAlmIdx.
''' Sub record (WriteSub): S0001.ds, chain U0001.dst → U0002.dst, one group of ch1 (AI dpt 0,
''' value i) and ch2 (average dpt 1, value 500 - i), RecCyc 1 (100 ms): record i is Base +
''' i \ 10 s with msec i Mod 10.
''' </summary>
Public Module RecordData
    Public Const PerFile As Integer = 100
    Public ReadOnly Base As New Date(2024, 1, 2, 3, 4, 0)
    Public Const SerialNo As String = "SN0123456"
    Public Const SoftVer As String = "V1.00"
    Public ReadOnly GrpNames() As String = {"GROUP-A", "GROUP-B"}
    Public ReadOnly Tags() As String = {"TI-101", "FI-102", "PI-103", "LI-104"}
    Public ReadOnly Units() As String = {"℃", "m3/h", "kPa", "%"}
    Public ReadOnly CmnAlmIdx() As Integer = {20, 21, 22}

    ''' <summary>One event of the .dme files: record index, type (0 alarm, 1 message), number, level, status.</summary>
    Public Structure Evt
        Dim idx, typ, no, lv, sts As Integer
    End Structure
    ''' <summary>Alarm ch1 level 1 on (sts 1) at 3, message 1 at 6, alarm off at 8, message 2 at PerFile + 5.</summary>
    Public ReadOnly Events() As Evt = {
        New Evt With {.idx = 3, .typ = 0, .no = 1, .lv = 1, .sts = 1},
        New Evt With {.idx = 6, .typ = 1, .no = 1},
        New Evt With {.idx = 8, .typ = 0, .no = 1, .lv = 1, .sts = 0},
        New Evt With {.idx = PerFile + 5, .typ = 1, .no = 2}}
    ''' <summary>Texts of event messages 1 and 2 (stMainEvt.msg).</summary>
    Public ReadOnly EvtMsgs() As String = {"PUMP ""P1"" START", "PUMP STOP"}
    ''' <summary>Comments: record index, channel and text; the first in T0001.dmc, the second in T0002.dmc.</summary>
    Public ReadOnly CmtIdx() As Integer = {10, PerFile + 20}
    Public ReadOnly CmtCh() As Integer = {1, 2}
    Public ReadOnly CmtText() As String = {"FIRST COMMENT", "二番目のコメント"}

    Private ReadOnly Enc As Text.Encoding = Text.Encoding.GetEncoding(932)

    ''' <summary>Writes the main record into dir and returns the path of its .dm file.</summary>
    Public Function WriteMain(ByVal dir As String) As String
        Directory.CreateDirectory(dir)
        Dim mng As New stMainMng(0)
        mng.hed = NewHead()
        FillMng(mng.subhed, "T0001", "T0002", PerFile * 2)
        Dim dm As String = Path.Combine(dir, "M0001.dm")
        File.WriteAllBytes(dm, ToBytes(mng, 0))

        Dim trd As New stMainTrd(0)
        trd.hed = NewHead()
        For g As Integer = 0 To 1
            trd.grp(g).flg = 1
            Txt(trd.grp(g).grpname, GrpNames(g))
            trd.grp(g).chno(0) = CByte(2 * g + 1)
            trd.grp(g).chno(1) = CByte(2 * g + 2)
        Next
        Dim typ() As Byte = {2, 2, 1, 3}
        Dim dpt() As Byte = {0, 1, 0, 2}
        Dim lo() As Short = {0, -100, 0, 0}
        Dim hi() As Short = {1000, 2000, 500, 10000}
        For c As Integer = 0 To 3
            With trd.ch(c)
                .rectyp = typ(c) : .decpt = dpt(c) : .colorno = CByte(c) : .burnout = 0
                .dsprngL = lo(c) : .dsprngH = hi(c) : .recrngL = lo(c) : .recrngH = hi(c)
                Txt(.unit, Units(c)) : Txt(.tagno, Tags(c)) : Txt(.longtag, "チャンネル" & (c + 1))
            End With
        Next
        For f As Integer = 0 To 1
            Dim name As String = "T000" & (f + 1)
            Dim first As Integer = f * PerFile
            FillTrd(trd.subhed, "M0001", If(f = 0, "", "T0001"), If(f = 0, "T0002", ""), 2, 18, PerFile, first, PerFile)
            Using fs As New FileStream(Path.Combine(dir, name & ".dmt"), FileMode.Create)
                Dim hb() As Byte = ToBytes(trd, 1)
                For c As Integer = 0 To 47
                    SwapShorts(hb, &H1A2 + c * &H52, 4)
                Next
                fs.Write(hb, 0, hb.Length)
                For i As Integer = first To first + PerFile - 1
                    Dim r As New stTrdRec(0)
                    r.rectime = Stamp(Base.AddSeconds(i))
                    r.data1 = CByte(If(Array.IndexOf(CmnAlmIdx, i) >= 0, 1, 0))
                    r.dat(0) = CShort(i) : r.dat(1) = CShort(10 * i + 5)
                    r.dat(2) = CShort(2 * i) : r.dat(3) = CShort(i) : r.dat(4) = CShort(10000 - i)
                    WriteRec(fs, r, 18)
                Next
            End Using

            Dim evt As New stMainEvt(0)
            evt.hed = NewHead()
            For m As Integer = 0 To EvtMsgs.Length - 1
                Txt(evt.msg(m).s, EvtMsgs(m))
            Next
            Dim mine = Events.Where(Function(x) x.idx \ PerFile = f).ToArray()
            FillTrd(evt.subhed, "M0001", "", "", 2, 16, mine.Length, first, PerFile)
            Using fs As New FileStream(Path.Combine(dir, name & ".dme"), FileMode.Create)
                Dim hb() As Byte = ToBytes(evt, 1)
                fs.Write(hb, 0, hb.Length)
                For Each x As Evt In mine
                    Dim r As New stEvtRec(0)
                    r.rectime = Stamp(Base.AddSeconds(x.idx))
                    r.evttyp = CByte(x.typ) : r.evtno = CByte(x.no) : r.almlv = CByte(x.lv) : r.evtsts = CByte(x.sts)
                    Dim b() As Byte = ToBytes(r, -1)
                    fs.Write(b, 0, b.Length)
                Next
            End Using

            Dim cmt As New stMainCmt(0)
            cmt.hed = NewHead()
            FillTrd(cmt.subhed, "M0001", "", "", 2, 64, 1, first, PerFile)
            Using fs As New FileStream(Path.Combine(dir, name & ".dmc"), FileMode.Create)
                Dim hb() As Byte = ToBytes(cmt, 1)
                fs.Write(hb, 0, hb.Length)
                Dim r As New stCmtRec(0)
                r.rectime = Stamp(Base.AddSeconds(CmtIdx(f)))
                r.chid = CByte(CmtCh(f))
                Txt(r.msg, CmtText(f))
                Dim b() As Byte = ToBytes(r, -1)
                fs.Write(b, 0, b.Length)
            End Using
        Next
        Return dm
    End Function

    ''' <summary>Writes the sub record into dir and returns the path of its .ds file.</summary>
    Public Function WriteSub(ByVal dir As String) As String
        Directory.CreateDirectory(dir)
        Dim mng As New stSubMng(0)
        mng.hed = NewHead()
        FillMng(mng.subhed, "U0001", "U0002", PerFile * 2 \ 10)
        Dim ds As String = Path.Combine(dir, "S0001.ds")
        File.WriteAllBytes(ds, ToBytes(mng, 0))

        Dim trd As New stSubTrd(0)
        trd.hed = NewHead()
        trd.grp.flg = 1
        Txt(trd.grp.grpname, "SUB")
        trd.grp.chno(0) = 1 : trd.grp.chno(1) = 2
        trd.ch(0).rectyp = 2 : trd.ch(0).decpt = 0 : trd.ch(0).dsprngH = 200 : trd.ch(0).recrngH = 200
        trd.ch(1).rectyp = 3 : trd.ch(1).decpt = 1 : trd.ch(1).dsprngH = 1000 : trd.ch(1).recrngH = 1000
        trd.ch(1).colorno = 1
        For c As Integer = 0 To 1
            Txt(trd.ch(c).unit, Units(c)) : Txt(trd.ch(c).tagno, Tags(c))
        Next
        For f As Integer = 0 To 1
            Dim first As Integer = f * PerFile
            FillTrd(trd.subhed, "S0001", If(f = 0, "", "U0001"), If(f = 0, "U0002", ""), 1, 12, PerFile, first \ 10, PerFile \ 10)
            Using fs As New FileStream(Path.Combine(dir, "U000" & (f + 1) & ".dst"), FileMode.Create)
                Dim hb() As Byte = ToBytes(trd, 1)
                For c As Integer = 0 To 11
                    SwapShorts(hb, 228 + c * 82, 4)
                Next
                fs.Write(hb, 0, hb.Length)
                For i As Integer = first To first + PerFile - 1
                    Dim r As New stTrdRec(0)
                    r.rectime = Stamp(Base.AddSeconds(i \ 10))
                    r.data1 = CByte(i Mod 10)
                    r.dat(0) = CShort(i) : r.dat(1) = CShort(500 - i)
                    WriteRec(fs, r, 12)
                Next
            End Using
        Next
        Return ds
    End Function

    Private Function NewHead() As stHead
        Dim h As New stHead(0)
        Txt(h.serialno, SerialNo)
        Txt(h.softver, SoftVer)
        h.filever = 1
        Return h
    End Function

    Private Sub FillMng(ByRef s As stSubHedMng, ByVal top As String, ByVal last As String, ByVal secs As Integer)
        s.update = Stamp(Base) : s.runtime = Stamp(Base) : s.stoptime = Stamp(Base.AddSeconds(secs - 1))
        Txt(s.topfname, top) : Txt(s.lastfname, last)
    End Sub

    Private Sub FillTrd(ByRef s As stSubHedTrd, ByVal mng As String, ByVal prev As String, ByVal nxt As String,
                        ByVal cyc As Byte, ByVal recsize As Integer, ByVal cnt As Integer, ByVal firstSec As Integer, ByVal secs As Integer)
        s.update = Stamp(Base) : s.runtime = Stamp(Base.AddSeconds(firstSec))
        s.stoptime = Stamp(Base.AddSeconds(firstSec + secs - 1))
        Txt(s.mngfname, mng) : Txt(s.prevfname, prev) : Txt(s.nextfname, nxt)
        s.RecCyc = cyc : s.SavCyc = cyc
        s.recsize = CUInt(recsize) : s.reccnt = CUInt(cnt)
    End Sub

    ''' <summary>Writes the first size bytes of a trend record, its data words big-endian.</summary>
    Private Sub WriteRec(ByVal fs As FileStream, ByVal r As stTrdRec, ByVal size As Integer)
        Dim b() As Byte = ToBytes(r, -1)
        SwapShorts(b, 8, (size - 8) \ 2)
        fs.Write(b, 0, size)
    End Sub

    ''' <summary>
    ''' Marshals a structure; the header's three UInt32 (48..59) become big-endian when hdr >= 0,
    ''' and the trend sub-header's recsize/reccnt (176..183) too when hdr = 1.
    ''' </summary>
    Private Function ToBytes(ByVal o As Object, ByVal hdr As Integer) As Byte()
        Dim n As Integer = Marshal.SizeOf(o)
        Dim b(n - 1) As Byte
        Dim p As IntPtr = Marshal.AllocHGlobal(n)
        Try
            Marshal.StructureToPtr(o, p, False)
            Marshal.Copy(p, b, 0, n)
        Finally
            Marshal.FreeHGlobal(p)
        End Try
        If hdr >= 0 Then
            For k As Integer = 48 To 56 Step 4
                Array.Reverse(b, k, 4)
            Next
        End If
        If hdr = 1 Then
            Array.Reverse(b, 176, 4)
            Array.Reverse(b, 180, 4)
        End If
        Return b
    End Function

    Private Sub SwapShorts(ByVal b() As Byte, ByVal off As Integer, ByVal count As Integer)
        For k As Integer = 0 To count - 1
            Array.Reverse(b, off + 2 * k, 2)
        Next
    End Sub

    ''' <summary>Copies text (code page 932) into a fixed field, the rest NUL.</summary>
    Private Sub Txt(ByVal field() As Byte, ByVal s As String)
        Dim t() As Byte = Enc.GetBytes(s)
        Array.Clear(field, 0, field.Length)
        Array.Copy(t, field, Math.Min(t.Length, field.Length))
    End Sub

    Private Function Stamp(ByVal d As Date) As Byte()
        Return New Byte() {CByte(d.Year - 2000), CByte(d.Month), CByte(d.Day), CByte(d.Hour), CByte(d.Minute), CByte(d.Second)}
    End Function
End Module
