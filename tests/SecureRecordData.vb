Imports System.IO
Imports System.Runtime.InteropServices
Imports Ex.SecViewer
Imports Ex.SecViewer.FileFmtDef

''' <summary>
''' Writes a recorder's media folder as the record manager (DlgSecurityList) takes it in, from the
''' FileFmtDef layouts and with the CRCs of CrcModule:
''' root\EXSEC_R1\&lt;seq&gt;\ with M&lt;seq&gt;.secm (stMainMngFDA: serial, start/update time, no stop
''' time, no signatures, dmtcrc of each trend file), its chain T&lt;seq&gt;_1.dmt → T&lt;seq&gt;_2.dmt
''' (stMainTrd headers, no records), user.dat (one user, stUsrFile, XOR 0xFF) and
''' security_log.dat (stSecLog, one entry). Integers the readers swap are big-endian; text is ASCII.
''' With records, the chain is instead RecordData.WriteMain's T0001.dmt → T0002.dmt (with records,
''' .dme and .dmc), so that a FormRecord can open the record. user.dat also holds Guest (level 1
''' without the signing permission).
''' </summary>
Public Module SecureRecordData
    Public Const Recorder As String = "R1"
    Public Const SerialNo As String = "SN-SEC-01"
    Public Const User As String = "admin"
    Public Const Pass As String = "pass1"
    Public Const Guest As String = "guest"
    Public Const GuestPass As String = "pass2"
    Public ReadOnly RunTime As New Date(2024, 3, 4, 5, 6, 7)
    Public ReadOnly UpdTime As New Date(2024, 3, 4, 6, 0, 0)

    ''' <summary>Writes sequence folder seq under root and returns the path of its .secm.</summary>
    Public Function WriteMedia(ByVal root As String, ByVal seq As String, Optional ByVal records As Boolean = False) As String
        Dim dir As String = Path.Combine(Path.Combine(root, "EXSEC_" & Recorder), seq)
        Directory.CreateDirectory(dir)
        Dim secm As String = "M" & seq
        Dim dmt() As String = {"T" & seq & "_1", "T" & seq & "_2"}
        If records Then
            File.Delete(RecordData.WriteMain(dir))
            dmt = {"T0001", "T0002"}
        End If

        Dim mng As New stMainMngFDA(0)
        mng.hed = NewHead()
        For n As Integer = 0 To dmt.Length - 1
            If records Then
                Dim rb() As Byte = File.ReadAllBytes(Path.Combine(dir, dmt(n) & ".dmt"))
                mng.crc.dmtcrc(n) = CrcModule.CalcCrcValue(rb, 0, rb.Length)
                Continue For
            End If
            Dim trd As New stMainTrd(0)
            trd.hed = NewHead()
            Tim(trd.subhed.runtime, RunTime)
            Txt(trd.subhed.mngfname, secm)
            If n > 0 Then Txt(trd.subhed.prevfname, dmt(n - 1))
            If n < dmt.Length - 1 Then Txt(trd.subhed.nextfname, dmt(n + 1))
            Dim b() As Byte = ToBytes(trd)
            Swap32(b, 48, 52, 56, 176, 180)
            File.WriteAllBytes(Path.Combine(dir, dmt(n) & ".dmt"), b)
            mng.crc.dmtcrc(n) = CrcModule.CalcCrcValue(b, 0, b.Length)
        Next

        Tim(mng.subhed.update, UpdTime)
        Tim(mng.subhed.runtime, RunTime)
        Txt(mng.subhed.topfname, dmt(0))
        Txt(mng.subhed.lastfname, dmt(dmt.Length - 1))
        Dim m() As Byte = ToBytes(mng)
        Swap32(m, 48, 52, 56, 780)
        For i As Integer = 0 To 49
            Swap32(m, 580 + 4 * i)
        Next
        ' As FormRecord's writer: CRC of all but the last two bytes, high byte first at the end.
        Dim c() As Byte = CrcModule.COnvUInt16ToByte(CrcModule.CalcCrcValue(m, 0, m.Length - 2))
        m(m.Length - 1) = c(0)
        m(m.Length - 2) = c(1)
        Dim secmPath As String = Path.Combine(dir, secm & ".secm")
        File.WriteAllBytes(secmPath, m)

        WriteUser(Path.Combine(dir, "user.dat"))
        WriteSecLog(Path.Combine(dir, "security_log.dat"))
        Return secmPath
    End Function

    ''' <summary>user.dat with User/Pass in slot 0 (level 0) and Guest/GuestPass in slot 1 (level 1,
    ''' no permissions); CRC over all but the last four bytes.</summary>
    Public Sub WriteUser(ByVal fpath As String)
        Dim usr As New stUsrFile(0)
        For i As Integer = 0 To usr.dat.Length - 1
            usr.dat(i) = New stUsrInf(0)
        Next
        Txt(usr.dat(0).user, User)
        Txt(usr.dat(0).pass, Pass)
        Txt(usr.dat(1).user, Guest)
        Txt(usr.dat(1).pass, GuestPass)
        usr.dat(1).usrlevel = &H1000000UI   ' 1, big-endian
        Dim b() As Byte = ToBytes(usr)
        Dim crc As UShort = CrcModule.CalcCrcValue(b, 0, b.Length - 4)
        b(b.Length - 2) = CByte(crc >> 8)
        b(b.Length - 1) = CByte(crc And &HFF)
        For i As Integer = 0 To b.Length - 1
            b(i) = b(i) Xor &HFF
        Next
        File.WriteAllBytes(fpath, b)
    End Sub

    ''' <summary>security_log.dat with one entry (User, "LOGIN" at RunTime), or one per message of
    ''' msgs (entry i at RunTime + i days, the last the newest); its CRC field (read by nothing) is
    ''' filled like the .secm's.</summary>
    Public Sub WriteSecLog(ByVal fpath As String, ByVal ParamArray msgs() As String)
        If msgs.Length = 0 Then msgs = {"LOGIN"}
        Dim lg As New stSecLog(0)
        lg.hed = NewHead()
        For i As Integer = 0 To lg.dat.Length - 1
            lg.dat(i) = New stSecRec(0)
        Next
        lg.subhed.rcnt = CUInt(msgs.Length)
        lg.subhed.eidx = msgs.Length - 1
        For i As Integer = 0 To msgs.Length - 1
            lg.dat(i).rectime = CUInt(PublicModule.ToUnixTime(RunTime.AddDays(i)))
            Txt(lg.dat(i).user, User)
            Txt(lg.dat(i).msg, msgs(i))
        Next
        Dim b() As Byte = ToBytes(lg)
        Swap32(b, 72, 76, 80)
        For i As Integer = 0 To lg.dat.Length - 1
            Swap32(b, 84 + 72 * i)
        Next
        Dim c() As Byte = CrcModule.COnvUInt16ToByte(CrcModule.CalcCrcValue(b, 0, b.Length - 2))
        b(b.Length - 1) = c(0)
        b(b.Length - 2) = c(1)
        File.WriteAllBytes(fpath, b)
    End Sub

    ''' <summary>Inverts one bit of a file (a damaged file).</summary>
    Public Sub Damage(ByVal fpath As String, ByVal offset As Integer)
        Dim b() As Byte = File.ReadAllBytes(fpath)
        b(offset) = b(offset) Xor 1
        File.WriteAllBytes(fpath, b)
    End Sub

    Private Function NewHead() As stHead
        Dim h As New stHead(0)
        Txt(h.serialno, SerialNo)
        Txt(h.softver, "V1.00")
        Return h
    End Function

    Private Sub Txt(ByVal field() As Byte, ByVal s As String)
        Text.Encoding.ASCII.GetBytes(s, 0, s.Length, field, 0)
    End Sub

    ''' <summary>Time stamp: year - 2000, month, day, hour, minute, second.</summary>
    Private Sub Tim(ByVal field() As Byte, ByVal d As Date)
        Dim v() As Integer = {d.Year - 2000, d.Month, d.Day, d.Hour, d.Minute, d.Second}
        For i As Integer = 0 To 5
            field(i) = CByte(v(i))
        Next
    End Sub

    Private Sub Swap32(ByVal b() As Byte, ByVal ParamArray offsets() As Integer)
        For Each o As Integer In offsets
            Array.Reverse(b, o, 4)
        Next
    End Sub

    Private Function ToBytes(ByVal value As Object) As Byte()
        Dim size As Integer = Marshal.SizeOf(value.GetType())
        Dim b(size - 1) As Byte
        Dim p As IntPtr = Marshal.AllocHGlobal(size)
        Try
            Marshal.StructureToPtr(value, p, False)
            Marshal.Copy(p, b, 0, size)
        Finally
            Marshal.FreeHGlobal(p)
        End Try
        Return b
    End Function
End Module
