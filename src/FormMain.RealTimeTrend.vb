Imports System.Net.Sockets
Imports System.Runtime.InteropServices
Imports System.Threading

''' <summary>
''' リアルタイムトレンドのモニタ: 記録計 vno の現在値を CycSec 秒ごとに gTrendDat(vno) へ読込む
''' </summary>
Partial Public Class FormMain
    ''' <summary>
    ''' Live values: input registers ADRS_LIVE + c (channel c, 0..47, raw counts) followed by the 48
    ''' status words, read as one block with function code 4 (an assumed map, see README).
    ''' </summary>
    Private Const ADRS_LIVE As Short = 1000
    Private Const LIVE_CNT As Short = 96

    Private MonThread(7) As Thread

    ''' <summary>
    ''' Connects to gTrendSet(vno).Host, reads the first record and starts polling. Returns 0, or -1
    ''' (nothing started, socket closed) when the recorder cannot be reached or read.
    ''' </summary>
    Public Function StartRealTimeTrend(ByVal vno As Integer) As Integer
        SyncLock gLockObj(vno)
            gTrendDat(vno) = New stTrendDat(0)
            gTrendSet(vno).err = 0
            gTrendSet(vno).NextTim = Now.AddSeconds(Math.Max(1, gTrendSet(vno).CycSec))
            If PollLiveData(vno) <> 0 Then
                CloseSocket(vno)
                Return -1
            End If
            gTrendSet(vno).MonFlg = True
            MonThread(vno) = New Thread(AddressOf MonitorLoop) With {.IsBackground = True}
            MonThread(vno).Start(vno)
        End SyncLock
        Return 0
    End Function

    ''' <summary>
    ''' Ends the polling of recorder vno and closes its socket. The records stay in gTrendDat(vno).
    ''' </summary>
    Public Sub StopRealTimeTrend(ByVal vno As Integer)
        SyncLock gLockObj(vno)
            gTrendSet(vno).MonFlg = False
            MonThread(vno) = Nothing
            CloseSocket(vno)
        End SyncLock
    End Sub

    Private Sub MonitorLoop(ByVal o As Object)
        Dim vno As Integer = CInt(o)
        ' Ends after Stop, or when a later Start has its own thread.
        Do While gTrendSet(vno).MonFlg AndAlso MonThread(vno) Is Thread.CurrentThread
            Dim wait As Double = (gTrendSet(vno).NextTim - Now).TotalMilliseconds
            If wait > 0 Then
                Thread.Sleep(CInt(Math.Min(wait, 100)))
            Else
                SyncLock gLockObj(vno)
                    ' Stop may have come in while waiting for the lock.
                    If Not gTrendSet(vno).MonFlg OrElse MonThread(vno) IsNot Thread.CurrentThread Then Exit Do
                    gTrendSet(vno).NextTim = gTrendSet(vno).NextTim.AddSeconds(Math.Max(1, gTrendSet(vno).CycSec))
                    If gTrendSet(vno).NextTim < Now Then gTrendSet(vno).NextTim = Now
                    If PollLiveData(vno) = 0 Then
                        gTrendSet(vno).err = 0
                    Else
                        ' The recorder may come back: count the failure and reconnect next cycle.
                        gTrendSet(vno).err += 1
                        CloseSocket(vno)
                    End If
                End SyncLock
            End If
        Loop
    End Sub

    ''' <summary>
    ''' One FC4 read of the live block into the next record of gTrendDat(vno). Call under
    ''' gLockObj(vno). Returns 0, or -1 (no connection, an exception or a bad reply).
    ''' </summary>
    Private Function PollLiveData(ByVal vno As Integer) As Integer
        Dim req As stModbusReq
        Dim buf(Marshal.SizeOf(GetType(stModbusAns)) - 1) As Byte

        Try
            If gSocket(vno) Is Nothing OrElse Not gSocket(vno).Connected Then
                gSocket(vno) = New TcpClient(gTrendSet(vno).Host, PORT_MODBUS)
            End If
            gSocket(vno).ReceiveTimeout = TCP_TIMEOUT
            Dim ns As NetworkStream = gSocket(vno).GetStream()

            req.hed.tid = 3
            req.hed.pid = 0
            req.hed.bcnt = 6
            req.dat.stno = CByte(gTrendSet(vno).StNo)
            req.dat.fcode = MODBUS_FCODE_RO
            req.dat.adrs = ADRS_LIVE
            req.dat.dcnt = LIVE_CNT
            Dim sndbuf() As Byte = ConvReqData(req)
            ns.Write(sndbuf, 0, sndbuf.Length)

            ' Header, unit, function code and byte count (an exception reply ends there), then the
            ' data.
            If Not ReadFull(ns, buf, 0, OFF_MODBUS_HEAD) OrElse buf(7) <> MODBUS_FCODE_RO OrElse buf(8) <> LIVE_CNT * 2 _
                OrElse Not ReadFull(ns, buf, OFF_MODBUS_HEAD, buf(8)) Then Return -1
            For i As Integer = 0 To LIVE_CNT - 1
                SwapInt16(buf(OFF_MODBUS_HEAD + i * 2), buf(OFF_MODBUS_HEAD + i * 2 + 1))
            Next
            Dim ptr As IntPtr = Marshal.AllocHGlobal(buf.Length)
            Marshal.Copy(buf, 0, ptr, buf.Length)
            Dim ans As stModbusAns = CType(Marshal.PtrToStructure(ptr, GetType(stModbusAns)), stModbusAns)
            Marshal.FreeHGlobal(ptr)

            With gTrendDat(vno)
                Dim p As Integer = CInt(.pos Mod RT_MAX)
                .rt.rcd(p).rectime = Now
                For c As Integer = 0 To 47
                    .rt.rcd(p).dat(c) = ans.dat.word(c)
                    .rt.sts(c) = ans.dat.word(48 + c)
                Next
                .pos += 1
            End With
            Return 0
        Catch ex As Exception
            Return -1
        End Try
    End Function

    Private Function ReadFull(ByVal ns As NetworkStream, ByVal buf() As Byte, ByVal ofs As Integer, ByVal cnt As Integer) As Boolean
        Do While cnt > 0
            Dim n As Integer = ns.Read(buf, ofs, cnt)
            If n = 0 Then Return False
            ofs += n
            cnt -= n
        Loop
        Return True
    End Function

    Private Sub CloseSocket(ByVal vno As Integer)
        If gSocket(vno) IsNot Nothing Then
            gSocket(vno).Close()
            gSocket(vno) = Nothing
        End If
    End Sub
End Class
