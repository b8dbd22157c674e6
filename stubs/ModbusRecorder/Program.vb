' ModbusRecorder: a plain stand-in for the paperless recorder's Modbus TCP interface, so that
' ExSecViewer's real-time trend can be tried without a recorder. It is not the recorder: it holds
' only the registers the viewer reads and writes (function codes 3, 4, 6 and 16, any unit id),
' with eight channels in two groups whose live values are sine waves.
'   mono ModbusRecorder.exe [port]        (port 502 when none is given)
' Register map (words big-endian, strings two bytes per register, first character high):
'   holding 200+100c (87 registers)  channel c (0..47) settings, as ModbusTcp.stModbusDataCh
'   holding 5000+30g (30 registers)  group g (0..5), as ModbusTcp.stModbusDataGrp
'   holding 5215 = 1, 6853 = 0        sub recording allowed
'   holding 100 / 101                 write &HAA01 / &HAA00: start / stop main / sub recording
'   input 59 / 60                     main / sub recording status (1 = recording)
'   input 300+c                       decimal point of channel c
'   input 400+4c (4 registers)        unit of channel c
'   input 1000+c                      live value of channel c (raw counts)
'   input 1048+c                      status of channel c (bits 0..3 alarm 1..4, 8..12 errors)
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Module Program
    Private ReadOnly Hold(65535) As UShort
    Private ReadOnly Inp(65535) As UShort
    Private ReadOnly Lck As New Object
    Private ReadOnly T0 As DateTime = DateTime.Now
    Private Const LIVE As Integer = 1000

    Private Class ChSet
        Public Tag, Unit As String
        Public Dp, Lo, Hi, Color, RecTyp As Integer
        Public Sub New(ByVal t As String, ByVal u As String, ByVal d As Integer, ByVal l As Integer, ByVal h As Integer, ByVal c As Integer, ByVal r As Integer)
            Tag = t : Unit = u : Dp = d : Lo = l : Hi = h : Color = c : RecTyp = r
        End Sub
    End Class

    Private ReadOnly Chs() As ChSet = {
        New ChSet("TIC-101", "degC", 1, 0, 2000, 0, 1),
        New ChSet("TIC-102", "degC", 1, 0, 2000, 1, 1),
        New ChSet("PIC-201", "kPa", 2, -1000, 1000, 2, 1),
        New ChSet("FIC-301", "m3/h", 1, 0, 500, 3, 1),
        New ChSet("LIC-401", "%", 1, 0, 1000, 4, 2),
        New ChSet("AI-501", "mV", 0, -50, 50, 5, 1),
        New ChSet("AI-502", "V", 2, 0, 1000, 7, 1),
        New ChSet("HUM-601", "%RH", 1, 0, 1000, 10, 2)}

    Sub Main(ByVal args() As String)
        Dim port As Integer = If(args.Length > 0, CInt(args(0)), 502)
        For c As Integer = 0 To Chs.Length - 1
            Dim b As Integer = 200 + 100 * c
            With Chs(c)
                Hold(b + 4) = Reg(.Lo) : Hold(b + 5) = Reg(.Hi) : Hold(b + 9) = Reg(.Dp)
                PutStr(Hold, b + 10, .Unit, 4) : PutStr(Hold, b + 14, .Tag, 4)
                Hold(b + 44) = Reg(.Color) : Hold(b + 46) = Reg(.Lo) : Hold(b + 47) = Reg(.Hi)
                Hold(b + 80) = Reg(.RecTyp)
                Inp(300 + c) = Reg(.Dp) : PutStr(Inp, 400 + 4 * c, .Unit, 4)
            End With
        Next
        SetGroup(0, "Temperature", {1, 2, 0, 8})
        SetGroup(1, "Process", {3, 4, 5, 6, 7})
        Hold(5215) = 1

        Dim lsn As New TcpListener(IPAddress.Any, port)
        lsn.Start()
        Console.WriteLine("ModbusRecorder stand-in listening on port {0}", port)
        Do
            Dim cl As TcpClient = lsn.AcceptTcpClient()
            Dim th As New Thread(AddressOf Serve) With {.IsBackground = True}
            th.Start(cl)
        Loop
    End Sub

    Private Function Reg(ByVal v As Integer) As UShort
        Return CUShort(v And &HFFFF)
    End Function

    Private Sub PutStr(ByVal r() As UShort, ByVal adr As Integer, ByVal s As String, ByVal regs As Integer)
        Dim b(regs * 2 - 1) As Byte
        Encoding.ASCII.GetBytes(s, 0, Math.Min(s.Length, b.Length), b, 0)
        For i As Integer = 0 To regs - 1
            r(adr + i) = CUShort(b(2 * i) * 256 + b(2 * i + 1))
        Next
    End Sub

    Private Sub SetGroup(ByVal g As Integer, ByVal name As String, ByVal chs() As Integer)
        Dim b As Integer = 5000 + 30 * g
        PutStr(Hold, b, name, 12)
        Hold(b + 13) = 1
        For i As Integer = 0 To chs.Length - 1
            Hold(b + 18 + i) = Reg(chs(i))
        Next
    End Sub

    ''' <summary>
    ''' Live block: each used channel runs a sine wave over 80 % of its range, with its own period;
    ''' alarm 1 is on in the top quarter of the range and alarm 2 in the bottom quarter.
    ''' </summary>
    Private Sub UpdateLive()
        Dim t As Double = (DateTime.Now - T0).TotalSeconds
        For c As Integer = 0 To Chs.Length - 1
            With Chs(c)
                Dim span As Double = .Hi - .Lo
                Dim v As Integer = CInt(.Lo + span / 2 + span * 0.4 * Math.Sin(2 * Math.PI * t / (60 + 20 * c) + c))
                Inp(LIVE + c) = Reg(v)
                Inp(LIVE + 48 + c) = CUShort(If(v > .Lo + span * 0.75, 1, 0) Or If(v < .Lo + span * 0.25, 2, 0))
            End With
        Next
    End Sub

    Private Sub Serve(ByVal o As Object)
        Using cl As TcpClient = CType(o, TcpClient)
            cl.NoDelay = True
            Dim ns As NetworkStream = cl.GetStream()
            Dim hed(6) As Byte
            Try
                Do While ReadFull(ns, hed, 7)
                    Dim pdu(hed(4) * 256 + hed(5) - 2) As Byte
                    If Not ReadFull(ns, pdu, pdu.Length) Then Exit Do
                    Dim ans() As Byte
                    SyncLock Lck
                        ans = Answer(pdu)
                    End SyncLock
                    Dim frame(6 + ans.Length) As Byte
                    Array.Copy(hed, frame, 4)
                    frame(4) = CByte((ans.Length + 1) >> 8) : frame(5) = CByte((ans.Length + 1) And &HFF) : frame(6) = hed(6)
                    Array.Copy(ans, 0, frame, 7, ans.Length)
                    ns.Write(frame, 0, frame.Length)
                Loop
            Catch ex As Exception
            End Try
        End Using
    End Sub

    Private Function ReadFull(ByVal ns As NetworkStream, ByVal buf() As Byte, ByVal cnt As Integer) As Boolean
        Dim ofs As Integer = 0
        Do While ofs < cnt
            Dim n As Integer = ns.Read(buf, ofs, cnt - ofs)
            If n = 0 Then Return False
            ofs += n
        Loop
        Return True
    End Function

    ''' <summary>
    ''' The reply PDU (function code onward) for one request PDU.
    ''' </summary>
    Private Function Answer(ByVal pdu() As Byte) As Byte()
        Dim fc As Byte = pdu(0)
        If pdu.Length < 5 Then Return {CByte(fc Or &H80), 3}
        Dim adr As Integer = pdu(1) * 256 + pdu(2)
        Dim cnt As Integer = pdu(3) * 256 + pdu(4)
        Select Case fc
            Case 3, 4
                If cnt < 1 OrElse cnt > 125 Then Return {CByte(fc Or &H80), 3}
                If adr + cnt > 65536 Then Return {CByte(fc Or &H80), 2}
                If fc = 4 Then UpdateLive()
                Dim r() As UShort = If(fc = 3, Hold, Inp)
                Dim ans(1 + cnt * 2) As Byte
                ans(0) = fc : ans(1) = CByte(cnt * 2)
                For i As Integer = 0 To cnt - 1
                    ans(2 + 2 * i) = CByte(r(adr + i) >> 8) : ans(3 + 2 * i) = CByte(r(adr + i) And &HFF)
                Next
                Return ans
            Case 6
                WriteReg(adr, CUShort(cnt))
                Return pdu.Take(5).ToArray()
            Case 16
                If cnt < 1 OrElse cnt > 123 OrElse pdu.Length < 6 + cnt * 2 Then Return {CByte(fc Or &H80), 3}
                If adr + cnt > 65536 Then Return {CByte(fc Or &H80), 2}
                For i As Integer = 0 To cnt - 1
                    WriteReg(adr + i, CUShort(pdu(6 + 2 * i) * 256 + pdu(7 + 2 * i)))
                Next
                Return pdu.Take(5).ToArray()
            Case Else
                Return {CByte(fc Or &H80), 1}
        End Select
    End Function

    ''' <summary>
    ''' A holding register write; &HAA01 / &HAA00 to 100 (main) or 101 (sub) start or stop that
    ''' recording, which its status register 59 / 60 then shows.
    ''' </summary>
    Private Sub WriteReg(ByVal adr As Integer, ByVal v As UShort)
        Hold(adr) = v
        If (adr = 100 OrElse adr = 101) AndAlso (v = &HAA01 OrElse v = &HAA00) Then
            Inp(adr - 41) = CUShort(If(v = &HAA01, 1, 0))
        End If
    End Sub
End Module
