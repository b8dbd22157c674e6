Imports System.IO
Imports System.Net.Sockets
Imports Ex.SecViewer

''' <summary>
''' The live trend against the recorder stand-in (stubs/ModbusRecorder, built beforehand), which
''' listens on 127.0.0.1:502 because the program always connects to port 502.
''' </summary>
Public Class RealTimeTests

    ''' <summary>
    ''' Starts the ModbusRecorder program under mono on port 502 and blocks until its first stdout
    ''' line arrives, so a test only connects once the program reports "listening"; the four "../"
    ''' climb from the test output directory to the repository's stubs folder. Each caller hands the
    ''' returned process to StopRecorder in a Finally.
    ''' </summary>
    Private Shared Function StartRecorder() As Process
        Dim exe As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory,
            "../../../../stubs/ModbusRecorder/bin/Debug/net48/ModbusRecorder.exe"))
        Assert.True(File.Exists(exe), "build stubs/ModbusRecorder first")
        ' The path is quoted so folders with spaces survive, and stdout must be redirected (which
        ' needs UseShellExecute False) for the ReadLine below to see the banner.
        Dim p As Process = Process.Start(New ProcessStartInfo("mono", """" & exe & """ 502") With {
            .UseShellExecute = False, .RedirectStandardOutput = True})
        Assert.Contains("listening", p.StandardOutput.ReadLine())
        Return p
    End Function

    ''' <summary>
    ''' Kills rather than asking the process to stop, then waits up to 5 s so the next StartRecorder
    ''' does not meet a process still holding port 502.
    ''' </summary>
    Private Shared Sub StopRecorder(ByVal p As Process)
        p.Kill()
        p.WaitForExit(5000)
    End Sub

    ''' <summary>
    ''' Keeps the WinForms message loop running while the test thread waits, so form timers and
    ''' other queued messages are handled. It stops after sec seconds, or earlier once until returns
    ''' True; until is checked every 20 ms or so, before each DoEvents.
    ''' </summary>
    Private Shared Sub Pump(ByVal sec As Double, Optional ByVal until As Func(Of Boolean) = Nothing)
        Dim tEnd As DateTime = Now.AddSeconds(sec)
        Do While Now < tEnd AndAlso (until Is Nothing OrElse Not until())
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
    End Sub

    <Fact>
    Public Sub StartShowsRecorderAndPollsUntilStop()
        Dim rec As Process = StartRecorder()
        Dim main As FormMain = Ex.SecViewer.My.MyProject.Forms.FormMain
        Dim frm As New FormRTtrend With {.VmNo = 0}
        Try
            ' Set before Start so the form reads it when polling begins.
            PublicDefine.gSetup(0).cyc = 2
            main.Show()
            frm.MdiParent = main
            frm.Show()
            frm.BtnStart.PerformClick()
            Assert.True(TrendModule.gTrendSet(0).MonFlg)
            With TrendModule.gTrendSet(0)
                Assert.Equal("TIC-101", .Ch(0).tagno)
                Assert.Equal("degC", .Ch(0).unit)
                Assert.Equal(2, .Ch(2).dpt)
                Assert.Equal("Temperature", .Grp(0).gname)
                Assert.Equal(8, .Grp(0).scl(3).ch)
            End With
            ' The first record is read on Start: the history tab has its page.
            Assert.Equal(1, TrendModule.gTrendDat(0).pos)
            frm.TabGrp.SelectedTab = frm.TpInst
            Assert.Equal("/ 1", frm.LblPage.Text)

            ' Temperature group as tiles: slot 2 is empty, so CH8 is the third tile.
            frm.TabGrp.SelectedIndex = 0
            frm.RadioDigi.PerformClick()
            ' pos counts records read (1 right after Start), so this waits up to 5 s for three
            ' records, then 1.2 s more for the tiles to redraw.
            Pump(5, Function() TrendModule.gTrendDat(0).pos >= 3)
            Pump(1.2)
            ' Empty slots make no tile: slots 0, 1 and 3 give tiles 0, 1 and 2, so index 2 is the
            ' CH8 slot checked above.
            Dim tile As UcDigital = CType(frm.PnlDigi.Controls(2), UcDigital)
            Assert.Equal("CH8", tile.ch)
            Assert.InRange(Double.Parse(tile.pv), 0.0, 100.0)

            With TrendModule.gTrendDat(0)
                ' The newest record sits at pos - 1 and must be at most 2.5 s old, so timestamps
                ' follow the current clock.
                Assert.InRange((Now - .rt.rcd(CInt(.pos - 1)).rectime).TotalSeconds, 0.0, 2.5)
                For c As Integer = 0 To 7
                    Assert.InRange(CInt(.rt.rcd(0).dat(c)), TrendModule.gTrendSet(0).Ch(c).rngL, TrendModule.gTrendSet(0).Ch(c).rngH)
                Next
                ' Records 0 and 2 must differ on channel 0, so each poll brings a fresh reply
                ' rather than a repeated one.
                Assert.NotEqual(.rt.rcd(0).dat(0), .rt.rcd(2).dat(0))
                Assert.Equal(0S, .rt.rcd(0).dat(8))
            End With

            ' The helper answers OK to the box the Stop click shows.
            Using ModalHelper.Answer(DialogResult.OK)
                frm.BtnStop.PerformClick()
            End Using
            Assert.False(TrendModule.gTrendSet(0).MonFlg)
            Assert.Null(ModbusTcp.gSocket(0))
            ' With polling stopped, pos must stay the same through 2.5 s of pumped messages.
            Dim n As Long = TrendModule.gTrendDat(0).pos
            Pump(2.5)
            Assert.Equal(n, TrendModule.gTrendDat(0).pos)
        Finally
            ' Runs even after a failed assertion, so the trend, the forms and the recorder are all
            ' stopped before the next test; the recorder is killed last.
            main.StopRealTimeTrend(0)
            frm.Close()
            main.Close()
            StopRecorder(rec)
        End Try
    End Sub

    <Fact>
    Public Sub RecordWriteSetsRecordingStatus()
        Dim rec As Process = StartRecorder()
        Dim main As FormMain = Ex.SecViewer.My.MyProject.Forms.FormMain
        Try
            ' Talks to the recorder over its own TcpClient, so only ModbusSendWordData from the
            ' form is exercised.
            Using frm As New FormRTtrend, cl As New TcpClient("127.0.0.1", 502)
                Dim ns As NetworkStream = cl.GetStream()
                Dim req As New ModbusTcp.stModbusReq
                ' ConvReqData gives a 12-byte request: a 6-byte header and the 6 body bytes
                ' counted by bcnt.
                req.hed.bcnt = 6
                req.dat.stno = 1
                req.dat.fcode = ModbusTcp.MODBUS_FCODE_RO
                req.dat.adrs = ModbusTcp.ADRS_RECSTS_MAIN
                req.dat.dcnt = 1
                ' Sends the read request and returns reply bytes 9 and 10 as one word, high byte
                ' first: bytes 0 and 1 give 1.
                Dim status As Func(Of Integer) = Function()
                                                     ns.Write(ModbusTcp.ConvReqData(req), 0, 12)
                                                     Dim b() As Byte = ModbusTcp.RcvModbusAns(ns, Nothing)
                                                     Return b(9) * 256 + b(10)
                                                 End Function
                ' ModbusSendWordData returns 0 on success. The two writes differ only in their low
                ' byte, and the status read back follows it.
                Assert.Equal(0, frm.ModbusSendWordData(ns, 1, &HAA01US, ModbusTcp.ADRS_MAIN_REC))
                Assert.Equal(1, status())
                Assert.Equal(0, frm.ModbusSendWordData(ns, 1, &HAA00US, ModbusTcp.ADRS_MAIN_REC))
                Assert.Equal(0, status())
            End Using
        Finally
            main.Close()
            StopRecorder(rec)
        End Try
    End Sub

    <Fact>
    Public Sub ReplyInTwoPiecesIsJoined()
        Dim reply() As Byte = {0, 1, 0, 0, 0, 5, 1, 4, 2, &H12, &H34}
        ' Port 0 lets the OS pick a free port; the client reads it back from LocalEndpoint.
        Dim lsn As New TcpListener(Net.IPAddress.Loopback, 0)
        lsn.Start()
        Dim srv As Threading.Tasks.Task = Threading.Tasks.Task.Run(
            Sub()
                Using s As TcpClient = lsn.AcceptTcpClient()
                    ' Turns off Nagle so the 6-byte and 5-byte writes go out as separate segments
                    ' and RcvModbusAns has to join them.
                    s.NoDelay = True
                    Dim ns As NetworkStream = s.GetStream()
                    ' Reads and discards the 12-byte request before replying.
                    ns.Read(New Byte(11) {}, 0, 12)
                    ns.Write(reply, 0, 6)
                    Threading.Thread.Sleep(1)
                    ns.Write(reply, 6, 5)
                    ' Keeps the connection open long enough for the client to read both pieces
                    ' before Using closes it.
                    Threading.Thread.Sleep(100)
                End Using
            End Sub)
        Using cl As New TcpClient("127.0.0.1", CType(lsn.LocalEndpoint, Net.IPEndPoint).Port)
            Dim ns As NetworkStream = cl.GetStream()
            ns.Write(New Byte(11) {}, 0, 12)
            ' Only the first 11 bytes are compared, so a longer returned buffer still passes.
            Assert.Equal(reply, ModbusTcp.RcvModbusAns(ns, Nothing).Take(11).ToArray())
            ' A read that throws gives no reply, which callers count as a failure.
            ns.Close()
            Assert.Null(ModbusTcp.RcvModbusAns(ns, Nothing))
        End Using
        ' Wait rethrows any exception from the server task.
        srv.Wait()
        lsn.Stop()
    End Sub

    <Fact>
    Public Sub StartWithoutRecorderFails()
        Dim main As FormMain = Ex.SecViewer.My.MyProject.Forms.FormMain
        Try
            ' Slot 1 keeps this test apart from slot 0 used above. No recorder runs here, so the
            ' connection to port 502 is refused.
            With TrendModule.gTrendSet(1)
                .Host = "127.0.0.1"
                .StNo = 1
                .CycSec = 1
            End With
            ' -1 is the failure result, and the failure must leave no monitor flag and no socket
            ' behind.
            Assert.Equal(-1, main.StartRealTimeTrend(1))
            Assert.False(TrendModule.gTrendSet(1).MonFlg)
            Assert.Null(ModbusTcp.gSocket(1))
        Finally
            main.Close()
        End Try
    End Sub
End Class
