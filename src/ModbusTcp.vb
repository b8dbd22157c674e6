' Defines the packed Modbus TCP frames used with the eight TcpClient slots in gSocket, plus
' helpers for sending and receiving them. Every frame is a six-byte header followed by station
' number, function code and payload, so Marshal.SizeOf gives the exact frame length. A read
' request is built as stModbusReq and converted to bytes by ConvReqData. RcvModbusAns collects a
' reply from a NetworkStream into a buffer sized for the largest read answer. GetModbusErrStr
' turns an error code into display text.
Imports System.Net.Sockets
Imports System.IO
Imports System.Runtime.InteropServices

Module ModbusTcp
    'ModBus　概要
    '   センサNoは続きだが、各々１記録器に対する処理になるため、１CHで構成している
    '   読出しは、能率を考慮し、１度に必要データを全て取得する(123Byte)
    '   また、完全に読込めていることを確認するため、BCntを見る(BCnt+9までOK)
    Public gSocket(7) As TcpClient

    Public Const TCP_TIMEOUT = 5000
    ''' <summary>
    ''' Milliseconds RcvModbusAns sleeps after each read, giving the rest of a reply time to arrive
    ''' before DataAvailable is checked.
    ''' </summary>
    Public Const COMM_WAIT_TIME = 5
    ''' <summary>
    ''' Byte offset of the first data word in a read reply: six header bytes, plus station number,
    ''' function code and byte count.
    ''' </summary>
    Public Const OFF_MODBUS_HEAD = 9
    ''' <summary>
    ''' Also the length of stModbusDataAns.word, so a full read answer holds 123 Shorts, or 246
    ''' bytes.
    ''' </summary>
    Public Const READ_BYTE_MAX = 123     'Modbusの読込範囲はこの定数単位

    ''' <summary>
    ''' Standard Modbus TCP port.
    ''' </summary>
    Public Const PORT_MODBUS = 502
    Public Const MODBUS_FCODE_RO As Byte = 4            'Read Input Register
    Public Const MODBUS_FCODE_RW_R As Byte = 3          'Read Holding register
    Public Const MODBUS_FCODE_RW_WM As Byte = 16        '複数レジスタ書込み
    Public Const MODBUS_FCODE_RW_WS As Byte = 6         '1レジスタ書込み

    Public Const ADRS_RECSTS_MAIN As Short = 59                   'M-Trend RAM Address
    Public Const ADRS_RECSTS_SUB As Short = 60                    'Sub-Trend RAM Address
    Public Const ADRS_MAIN_REC As Short = 100
    Public Const ADRS_SUB_REC As Short = 101
    Public Const ADRS_SUBREC_TMG As Short = 5215                  'SubTrendのレコーディング間隔
    Public Const ADRS_SYS_FNCKEY As Short = 6853

    ''' <summary>
    ''' pack:=1 removes padding so the marshalled size and field offsets match the frame bytes;
    ''' every structure below relies on this.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, pack:=1)> _
    Public Structure stModbusHead
        Dim tid As Short                              '0002 Transaction ID
        Dim pid As Short                              '0000 PID=0
        Dim bcnt As Short                             '000x Byte count(Unit ID-end)
    End Structure

    ''' <summary>
    ''' A complete FC3/FC4 read request of 12 bytes: header, station number, function code, start
    ''' address and register count.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, pack:=1)> _
    Public Structure stModbusReq                           'send Data Format(FC3/4)
        Dim hed As stModbusHead
        Dim dat As stModbusDataReq
    End Structure

    <StructLayout(LayoutKind.Sequential, pack:=1)> _
    Public Structure stModbusDataReq                        'Data Format(FC3/4)
        Dim stno As Byte
        Dim fcode As Byte
        Dim adrs As Short
        Dim dcnt As Short                                 'BitCnt for fcode2  Word Cnt for Fcode3/4
    End Structure

    ''' <summary>
    ''' A one-register FC16 write of 15 bytes. After the address come the register count, the byte
    ''' count of the data and the value itself; for one register the standard counts are 1 and 2.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, pack:=1)> _
    Public Structure stModbusReqSingle                           'send Data Format(FC16, 1 register)
        Dim hed As stModbusHead
        Dim dat As stModbusDataReqSingle
    End Structure

    <StructLayout(LayoutKind.Sequential, pack:=1)> _
    Public Structure stModbusDataReqSingle
        Dim stno As Byte
        Dim fcode As Byte
        Dim adrs As Short
        Dim wcnt As Short                                 'Word Cnt for Fcode16 only
        Dim bcnt As Byte                                  'Byte Cnt for Fcode16 only
        Dim word As UInt16
    End Structure

    <StructLayout(LayoutKind.Sequential, pack:=1)> _
    Public Structure stModbusAns                           'Receive Data Format
        Dim hed As stModbusHead
        Dim dat As stModbusDataAns                            'bit Read data is Byte**
        ''' <summary>
        ''' The argument is ignored, since a VB structure constructor must take a parameter; the
        ''' call exists to allocate the nested word array through stModbusDataAns.New.
        ''' </summary>
        Public Sub New(ByVal n As Integer)
            dat = New stModbusDataAns(0)
        End Sub
    End Structure

    ''' <summary>
    ''' Covers the first nine bytes of a write reply: header, station number, function code and one
    ''' further byte read as ecode.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, pack:=1)> _
    Public Structure stModbusWriteAns                           'Receive errCode
        Dim hed As stModbusHead
        Dim dat As stModbusDataWriteAns
    End Structure

    <StructLayout(LayoutKind.Sequential, pack:=1)> _
    Public Structure stModbusDataAns                      'Receive Read Data
        Dim stno As Byte
        Dim fcode As Byte
        Dim dcnt As Byte                                 'word 2byte *word count  bit 1byte *byte count
        ''' <summary>
        ''' dcnt counts bytes, so only the first dcnt \ 2 entries hold data; for example, dcnt 20
        ''' means 10 registers.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=READ_BYTE_MAX)> _
        <VBFixedArray(122)> _
        Dim word() As Short
        Public Sub New(ByVal n As Integer)
            ReDim word(READ_BYTE_MAX - 1)
        End Sub
    End Structure

    <StructLayout(LayoutKind.Sequential, pack:=1)> _
    Public Structure stModbusDataWriteAns                      'Receive Write Data
        Dim stno As Byte
        Dim fcode As Byte
        Dim ecode As Byte
    End Structure

    ''' <summary>
    ''' An 11-byte answer carrying one 16-bit value in word.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, pack:=1)> _
    Public Structure stModbusAnsWord                           'Receive Data Format(bitData(FC2,1))
        Dim hed As stModbusHead
        Dim dat As stModbusDataAnsWord
    End Structure

    <StructLayout(LayoutKind.Sequential, pack:=1)> _
    Public Structure stModbusDataAnsWord                     'Receive Read Data
        Dim stno As Byte
        Dim fcode As Byte
        Dim bcnt As Byte
        Dim word As UInt16
    End Structure

    <StructLayout(LayoutKind.Sequential, pack:=1)> _
    Public Structure stModbusAnsCh                           'Receive Data Format(チャンネルデータ取得用)
        Dim hed As stModbusHead
        Dim dat As stModbusDataAnsCh
        Public Sub New(ByVal n As Integer)
            dat = New stModbusDataAnsCh(0)
        End Sub
    End Structure

    <StructLayout(LayoutKind.Sequential, pack:=1)> _
    Public Structure stModbusDataAnsCh                       'Reveive Format(チャンネルデータ読出し)
        Dim stno As Byte
        Dim fcode As Byte
        Dim dcnt As Byte
        Dim ch As stModbusDataCh
        Public Sub New(ByVal n As Integer)
            ch = New stModbusDataCh(0)
        End Sub
    End Structure

    ''' <summary>
    ''' Fields follow register order: one Short per register, with byte arrays taking two bytes per
    ''' register, so a reply can be copied straight into the structure.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, pack:=1)> _
    Public Structure stModbusDataCh                       'Reveive Format(チャンネルデータ読出し)
        Dim rcode As Short                     '100
        Dim bout As Short                      '101 無通電出力
        Dim rjc As Short                       '102 RJC
        Dim rjcch As Short                     '103 RJC Ch

        Dim rngL As Short                      '104 レンジ範囲-覧
        Dim rngH As Short                      '105 レンジ範囲-覧
        Dim scl As Short                       '106 スケール範囲-覧
        Dim srngL As Short                     '107 スケール範囲-覧
        Dim srngH As Short                     '108 スケール範囲-覧
        Dim dpt As Short                       '109 小数点位置

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
        <VBFixedArray(7)> _
        Dim unit() As Byte                     '110 単位

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
        <VBFixedArray(7)> _
        Dim tagname() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=52)> _
        <VBFixedArray(51)> _
        Dim dtag() As Byte                     '134 DIGICH_Tag(8個）
        Dim dcol As Short                      '138 表示色

        Dim msr As Short                       '139 メッセージ
        Dim mrngL As Short                     '140 メッセージ範囲L
        Dim mrngH As Short                     '141 メッセージ範囲H

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=32)> _
        <VBFixedArray(31)> _
        Dim fname() As Byte                    '142 FileName

        Dim lcnt As Short                      '158 Alarm

        Dim almact1 As Short                   '159
        Dim almdo1 As Short
        Dim almpv1 As Short

        Dim almact2 As Short                   '162
        Dim almdo2 As Short
        Dim almpv2 As Short

        Dim almact3 As Short                   '165
        Dim almdo3 As Short
        Dim almpv3 As Short

        Dim almact4 As Short                   '168
        Dim almdo4 As Short
        Dim almpv4 As Short

        Dim hys As Short                       '171 Hys
        Dim delay As Short                     '172 Delay
        Dim filter As Short                    '173 Filter
        Dim rectyp As Short                    '174 Trend Rec(1=M,2=S,3=OFF)
        Dim ofst As Short                      '175 Offset
        Dim gain As Short                      '176 Gain
        Dim scaleno As Short                   '177 SCALE NO
        Dim extmode As Short                   '178 Extended mode
        Dim erngL As Short                     '179 独立目盛下位
        Dim erngH As Short                     '180 独立目盛上位
        ''' <summary>
        ''' Sizes every byte array to its SizeConst so the structure has the fixed lengths its
        ''' marshalling layout declares.
        ''' </summary>
        Public Sub New(ByVal n As Integer)
            ReDim unit(7)
            ReDim tagname(7)
            ReDim unit(7)
            ReDim dtag(51)
            ReDim fname(31)
        End Sub
    End Structure

    <StructLayout(LayoutKind.Sequential, pack:=1)> _
    Public Structure stModbusAnsGrp                           'Receive Data Format(グループデータ取得用)
        Dim hed As stModbusHead
        Dim dat As stModbusDataAnsGrp
        Public Sub New(ByVal n As Integer)
            dat = New stModbusDataAnsGrp(0)
        End Sub
    End Structure

    <StructLayout(LayoutKind.Sequential, pack:=1)> _
    Public Structure stModbusDataAnsGrp                                   'Reveive Format(グループデータ読出し)
        Dim stno As Byte
        Dim fcode As Byte
        Dim dcnt As Byte
        Dim grp As stModbusDataGrp
        Public Sub New(ByVal n As Integer)
            grp = New stModbusDataGrp(0)
        End Sub
    End Structure

    ''' <summary>
    ''' A 24-byte name, six setting words and twelve channel numbers; New sizes gname and ch to
    ''' those counts.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, pack:=1)> _
    Public Structure stModbusDataGrp                       'Reveive Format(グループデータ読出し)
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)> _
        <VBFixedArray(23)> _
        Dim gname() As Byte

        Dim tagset As Short
        Dim dflg As Short
        Dim hrz As Short
        Dim vtc As Short
        Dim bar As Short
        Dim digi As Short

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> _
        <VBFixedArray(11)> _
        Dim ch() As Short
        Public Sub New(ByVal n As Integer)
            ReDim gname(23)
            ReDim ch(11)
        End Sub
    End Structure


    ''' <summary>
    ''' Reads a reply from ns, repeating while more data is already waiting. A read of zero bytes
    ''' means the peer closed the connection, so a message is shown on frm and reading stops.
    ''' The value returned is the 255-byte buffer sized to stModbusAns, or Nothing when reading
    ''' throws.
    ''' </summary>
    Public Function RcvModbusAns(ByVal ns As NetworkStream, ByVal frm As Form) As Byte()
        Dim tl As Integer = 0
        Dim sl As Integer
        Dim ms As New MemoryStream
        ' The buffer is the size of a full read answer, so one call can hold a 123-register reply.
        Dim buf(Marshal.SizeOf(GetType(stModbusAns)) - 1) As Byte

        Try
            ' The first Read blocks until bytes arrive. Later passes continue only while more
            ' bytes are already waiting and room is left. The room check also keeps the count
            ' passed to Read above zero, so a zero return always means a closed connection.
            Do
                sl = ns.Read(buf, tl, buf.Length - tl)  '受信データを読込む
                If (sl = 0) Then                        '切断（サーバ切断）された場合
                    Dim msg As String = XmlModule.GetXmlMsg(PublicDefine.gCulture, "msg", &HB)
                    MsgBoxEx(frm, msg, MsgBoxStyle.Exclamation, "")
                    Exit Do
                End If
                ms.Write(buf, tl, sl)                   '受信データを追加
                tl = tl + sl
                System.Threading.Thread.Sleep(COMM_WAIT_TIME)
            Loop While ns.DataAvailable AndAlso tl < buf.Length

        Catch ex As Exception
            buf = Nothing
        Finally
            ms.Close()                                  '閉じる
        End Try
        ' Bytes past what arrived stay zero, and the caller gets no length, so the header byte
        ' count must be used to tell how much is valid.
        Return buf
    End Function

    ''' <summary>
    ''' Marshals req into 12 bytes and passes the two bytes of each 16-bit field to SwapInt16;
    ''' station number and function code at offsets 6 and 7 are single bytes and are left alone.
    ''' Modbus TCP sends 16-bit fields high byte first. For example, adrs 100 (0x0064) sits in
    ''' memory as 64 00 on a little-endian machine but must go out as 00 64.
    ''' </summary>
    Public Function ConvReqData(ByVal req As stModbusReq) As Byte()
        Dim HEADER_SIZE As UInt32 = CUInt(Marshal.SizeOf(GetType(stModbusReq)))
        Const OFS_TID = 0
        Const OFS_PID = 2
        Const OFS_BCNT = 4
        Const OFS_ADRS = 8
        Const OFS_DCNT = 10
        Dim buf(HEADER_SIZE - 1) As Byte
        ' StructureToPtr writes only to native memory, so the structure goes through an unmanaged
        ' block that is freed right after the copy.
        Dim wp As IntPtr = Marshal.AllocHGlobal(Marshal.SizeOf(GetType(stModbusReq)))
        Marshal.StructureToPtr(req, wp, True)
        Marshal.Copy(wp, buf, 0, CInt(HEADER_SIZE))
        Marshal.FreeHGlobal(wp)

        SwapInt16(buf(OFS_TID), buf(OFS_TID + 1))
        SwapInt16(buf(OFS_PID), buf(OFS_PID + 1))
        SwapInt16(buf(OFS_BCNT), buf(OFS_BCNT + 1))
        SwapInt16(buf(OFS_ADRS), buf(OFS_ADRS + 1))
        SwapInt16(buf(OFS_DCNT), buf(OFS_DCNT + 1))
        Return buf
    End Function


    ''' <summary>
    ''' Codes 1, 2, 3, 0x10 and 0x11 get localized text from the moderr section under the same key.
    ''' Any other code is shown in hex; for example, 4 gives "Modbus Error:0x4".
    ''' </summary>
    Public Function GetModbusErrStr(ByVal code As Integer) As String
        Select Case code
            Case &H1
                Return XmlModule.GetXmlMsg(PublicDefine.gCulture, "moderr", &H1)
            Case &H2
                Return XmlModule.GetXmlMsg(PublicDefine.gCulture, "moderr", &H2)
            Case &H3
                Return XmlModule.GetXmlMsg(PublicDefine.gCulture, "moderr", &H3)
            Case &H10
                Return XmlModule.GetXmlMsg(PublicDefine.gCulture, "moderr", &H10)
            Case &H11
                Return XmlModule.GetXmlMsg(PublicDefine.gCulture, "moderr", &H11)
            Case Else
                Return "Modbus Error:0x" & Hex(code)
        End Select
    End Function

End Module
