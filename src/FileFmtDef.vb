' Defines the byte-exact binary layouts of the program's data files: a common header, one
' subheader per file type, and fixed-count arrays of group, channel, message, signature, CRC and
' user blocks. Each file-level structure combines a stHead, a subheader and typed arrays. Its
' New(n) builds the header and subheader with New(0) and fills every element slot of its arrays.
' Sequential layout with Pack:=1 removes padding, so each offset is the plain sum of the sizes of
' the fields before it. MarshalAs SizeConst fixes the inline array lengths for Marshal, and
' VBFixedArray gives the same bounds for VB file I/O. A few structures without layout attributes
' hold Strings and serve as in-memory list rows rather than file images.
Imports System.Runtime.InteropServices

Module FileFmtDef
    ''' <summary>
    ''' Length in bytes of every 6-byte time field (update, runtime, stoptime, rectime). Changing it
    ''' moves the offsets of all later fields in every structure that holds one.
    ''' </summary>
    Public Const SIZ_TIM As Integer = 6
    ''' <summary>
    ''' 32 bytes, used for the file-name fields and also for softver and pass. The VBFixedArray
    ''' bounds use SIZ_FNAME - 1 because a VB bound is an upper index: 32 - 1 = 31 gives 32
    ''' elements.
    ''' </summary>
    Public Const SIZ_FNAME As Integer = &H20

    ''' <summary>
    ''' Header shared by every file image: 16 + 32 + 4 + 4 + 4 = 60 bytes. Dim inside a Structure
    ''' declares a Public field, so callers can set each field directly.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure stHead
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16), VBFixedArray(15)> _
        Dim serialno() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=SIZ_FNAME), VBFixedArray(SIZ_FNAME - 1)> _
        Dim softver() As Byte
        Dim filever As UInt32
        Dim filetyp As UInt32
        Dim subsize As UInt32

        ''' <summary>
        ''' The Integer argument is never read. A VB structure cannot declare a parameterless Sub
        ''' New, so the argument only gives a constructor that can ReDim the arrays to 16 and 32
        ''' elements, matching SizeConst.
        ''' </summary>
        Public Sub New(ByVal n As Integer)
            ReDim serialno(15)
            ReDim softver(SIZ_FNAME - 1)
        End Sub
    End Structure

    ''' <summary>
    ''' Subheader of the four manager images (stMainMng, stMainMngFDA, stSubMng, stSubMngFDA): 6 +
    ''' 32 + 32 + 6 + 6 + 32 + 32 + 1 + 1 = 148 bytes.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure stSubHedMng
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=SIZ_TIM), VBFixedArray(SIZ_TIM - 1)> _
        Dim update() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=SIZ_FNAME), VBFixedArray(SIZ_FNAME - 1)> _
        Dim prevfmng() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=SIZ_FNAME), VBFixedArray(SIZ_FNAME - 1)> _
        Dim nextfmng() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=SIZ_TIM), VBFixedArray(SIZ_TIM - 1)> _
        Dim runtime() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=SIZ_TIM), VBFixedArray(SIZ_TIM - 1)> _
        Dim stoptime() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=SIZ_FNAME), VBFixedArray(SIZ_FNAME - 1)> _
        Dim topfname() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=SIZ_FNAME), VBFixedArray(SIZ_FNAME - 1)> _
        Dim lastfname() As Byte
        Dim reccntinp As Byte
        Dim reccntcal As Byte

        ''' <summary>
        ''' Sizes all seven arrays to their SizeConst lengths. The managed array lengths then match
        ''' the fixed field widths the marshaler and VB file I/O expect.
        ''' </summary>
        Public Sub New(ByVal n As Integer)
            ReDim update(SIZ_TIM - 1)
            ReDim prevfmng(SIZ_FNAME - 1)
            ReDim nextfmng(SIZ_FNAME - 1)
            ReDim runtime(SIZ_TIM - 1)
            ReDim stoptime(SIZ_TIM - 1)
            ReDim topfname(SIZ_FNAME - 1)
            ReDim lastfname(SIZ_FNAME - 1)
        End Sub
    End Structure

    ''' <summary>
    ''' Subheader used by stMainTrd, stSubTrd, stMainEvt and stMainCmt: 3 * 6 + 3 * 32 + 1 + 1 + 4 +
    ''' 4 = 124 bytes. With no padding, recsize sits at offset 116 and reccnt at 120.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure stSubHedTrd
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=SIZ_TIM), VBFixedArray(SIZ_TIM - 1)> _
        Dim update() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=SIZ_TIM), VBFixedArray(SIZ_TIM - 1)> _
        Dim runtime() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=SIZ_TIM), VBFixedArray(SIZ_TIM - 1)> _
        Dim stoptime() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=SIZ_FNAME), VBFixedArray(SIZ_FNAME - 1)> _
        Dim mngfname() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=SIZ_FNAME), VBFixedArray(SIZ_FNAME - 1)> _
        Dim prevfname() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=SIZ_FNAME), VBFixedArray(SIZ_FNAME - 1)> _
        Dim nextfname() As Byte
        Dim RecCyc As Byte
        Dim SavCyc As Byte
        Dim recsize As UInt32
        Dim reccnt As UInt32

        Public Sub New(ByVal n As Integer)
            ReDim update(SIZ_TIM - 1)
            ReDim runtime(SIZ_TIM - 1)
            ReDim stoptime(SIZ_TIM - 1)
            ReDim mngfname(SIZ_FNAME - 1)
            ReDim prevfname(SIZ_FNAME - 1)
            ReDim nextfname(SIZ_FNAME - 1)
        End Sub
    End Structure

    ''' <summary>
    ''' 6 + 2 + 4 + 4 + 6 + 6 = 28 bytes. The two rsv bytes keep recsize at offset 8; without them
    ''' recsize, reccnt, runtime and stoptime would all move two bytes earlier.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
Public Structure stSubHedSec
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=SIZ_TIM), VBFixedArray(SIZ_TIM - 1)> _
        Dim update() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2), VBFixedArray(1)> _
        Dim rsv() As Byte
        Dim recsize As UInt32
        Dim reccnt As UInt32
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=SIZ_TIM), VBFixedArray(SIZ_TIM - 1)> _
        Dim runtime() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=SIZ_TIM), VBFixedArray(SIZ_TIM - 1)> _
        Dim stoptime() As Byte

        Public Sub New(ByVal n As Integer)
            ReDim update(SIZ_TIM - 1)
            ReDim rsv(1)
            ReDim runtime(SIZ_TIM - 1)
            ReDim stoptime(SIZ_TIM - 1)
        End Sub
    End Structure

    ''' <summary>
    ''' 12 + 24 + 1 + 1 = 38 bytes per group. stMainTrd holds six of these and stSubTrd holds one.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure stTrdGrpFmt
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=&HC), VBFixedArray(11)> _
        Dim chno() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=&H18), VBFixedArray(23)> _
         Dim grpname() As Byte
        Dim tag As Byte
        Dim flg As Byte

        Public Sub New(ByVal n As Integer)
            ReDim chno(11)
            ReDim grpname(23)
        End Sub
    End Structure

    ''' <summary>
    ''' Six single-byte fields (6), four Int16 range bounds (8), then unit 8, tagno 8 and longtag
    ''' &amp;H34 = 52, totalling 82 bytes. The range fields are signed, so they span -32768 to
    ''' 32767.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure stTrdChFmt
        Dim rngcode As Byte
        Dim rectyp As Byte
        Dim burnout As Byte
        Dim scaling As Byte
        Dim colorno As Byte
        Dim decpt As Byte
        Dim recrngL As Int16
        Dim recrngH As Int16
        Dim dsprngL As Int16
        Dim dsprngH As Int16
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8), VBFixedArray(7)> _
        Dim unit() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8), VBFixedArray(7)> _
        Dim tagno() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=&H34), VBFixedArray(&H34 - 1)> _
        Dim longtag() As Byte

        Public Sub New(ByVal n As Integer)
            ReDim unit(7)
            ReDim tagno(7)
            ReDim longtag(&H34 - 1)
        End Sub
    End Structure

    ''' <summary>
    ''' 6-byte time, two single bytes, then &amp;H8 * &amp;HC = 96 Int16 values: 6 + 1 + 1 + 96 * 2
    ''' = 200 bytes. The VBFixedArray bound (96 - 1) and the ReDim must stay equal to that SizeConst
    ''' product.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure stTrdRec
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=SIZ_TIM), VBFixedArray(SIZ_TIM - 1)> _
        Dim rectime() As Byte
        Dim data1 As Byte
        Dim data2 As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=&H8 * &HC), VBFixedArray(96 - 1)> _
        Dim dat() As Int16
        Public Sub New(ByVal n As Integer)
            ReDim rectime(SIZ_TIM - 1)
            ReDim dat(96 - 1)
        End Sub
    End Structure

    ''' <summary>
    ''' A single 16-byte field. stMainEvt holds 20 of these, 320 bytes.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure stEvtMsg
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=&H10), VBFixedArray(15)> _
        Dim s() As Byte
        Public Sub New(ByVal n As Integer)
            ReDim s(15)
        End Sub
    End Structure

    ''' <summary>
    ''' 6 + 4 * 1 + 2 + 4 = 16 bytes. The two rsv bytes put the Int32 ridx at offset 12.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure stEvtRec
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=&H6), VBFixedArray(5)> _
        Dim rectime() As Byte
        Dim evttyp As Byte
        Dim evtno As Byte
        Dim almlv As Byte
        Dim evtsts As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=&H2), VBFixedArray(1)> _
        Dim rsv() As Byte

        Dim ridx As Int32

        Public Sub New(ByVal n As Integer)
            ReDim rectime(SIZ_TIM - 1)
            ReDim rsv(1)
        End Sub
    End Structure

    ''' <summary>
    ''' 6 + 1 + 1 + 4 + 52 = 64 bytes. msg is 4 * 13 = 52 bytes, and its SizeConst, VBFixedArray
    ''' bound and ReDim all repeat that product.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure stCmtRec
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=SIZ_TIM), VBFixedArray(SIZ_TIM - 1)> _
        Dim rectime() As Byte
        Dim chid As Byte
        Dim cmttyp As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4), VBFixedArray(3)> _
        Dim rsv() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=(4 * 13)), VBFixedArray((4 * 13) - 1)> _
        Dim msg() As Byte

        Public Sub New(ByVal n As Integer)
            ReDim rectime(SIZ_TIM - 1)
            ReDim rsv(3)
            ReDim msg((4 * 13) - 1)
        End Sub
    End Structure

    ''' <summary>
    ''' 6 + 1 + 1 + 24 * 2 = 56 bytes. SizeConst (12 * 2) and the bound &amp;HC * 2 - 1 = 23 both
    ''' describe 24 Int16 values.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure stSubRec
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=SIZ_TIM), VBFixedArray(SIZ_TIM - 1)> _
        Dim rectime() As Byte
        Dim msec As Byte
        Dim rsv As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=(12 * 2)), VBFixedArray(&HC * 2 - 1)> _
        Dim dat() As Int16

        Public Sub New(ByVal n As Integer)
            ' The literal 5 matches SIZ_TIM - 1 only while SIZ_TIM is 6; the other structures
            ' derive this bound from the constant.
            ReDim rectime(5)
            ReDim dat(&HC * 2 - 1)
        End Sub
    End Structure

    ''' <summary>
    ''' 4 + 4 + 16 + 16 + 52 = 92 bytes per block. The msg bound &amp;H33 = 51 gives &amp;H34 = 52
    ''' elements, matching SizeConst.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
        Public Structure stMngSinFmt
        Dim sinsts As Int32
        Dim sintime As Int32
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=(16 * 1)), VBFixedArray(15)> _
        Dim user() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=(16 * 1)), VBFixedArray(15)> _
        Dim optchar() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=(&H34 * 1)), VBFixedArray(&H33)> _
        Dim msg() As Byte
        Public Sub New(ByVal n As Integer)
            ReDim user(15)
            ReDim optchar(15)
            ReDim msg(&H33)
        End Sub
    End Structure

    ''' <summary>
    ''' 50 Int32 values in dmtcrc plus dmcrc: 50 * 4 + 4 = 204 bytes.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure stMngCrcFmt
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=(50 * 1)), VBFixedArray(49)> _
        Dim dmtcrc() As Int32
        Dim dmcrc As Int32
        Public Sub New(ByVal n As Integer)
            ReDim dmtcrc(49)
        End Sub
    End Structure

    ''' <summary>
    ''' Holds its time as a 4-byte UInt32 instead of the 6-byte arrays used elsewhere: 4 + 16 + 52 =
    ''' 72 bytes.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure stSecRec
        Dim rectime As UInt32
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16), VBFixedArray(15)> _
        Dim user() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=52), VBFixedArray(51)> _
        Dim msg() As Byte
        Public Sub New(ByVal n As Integer)
            ReDim user(15)
            ReDim msg(51)
        End Sub
    End Structure

    ''' <summary>
    ''' 16 + 32 + 16 + 4 * 4 + 100 = 180 bytes. pass has SizeConst &amp;H20 but bound SIZ_FNAME - 1;
    ''' both give 32 bytes and must stay equal.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure stUsrInf
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=&H10), VBFixedArray(15)> _
        Dim user() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=&H20), VBFixedArray(SIZ_FNAME - 1)> _
        Dim pass() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=&H10), VBFixedArray(15)> _
        Dim optchar() As Byte
        Dim usrlevel As UInt32
        Dim ngcnt As UInt32
        Dim passchg As Int32
        Dim loginng As Int32
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=100), VBFixedArray(99)> _
        Dim perm() As Byte

        Public Sub New(ByVal n As Integer)
            ReDim user(15)
            ReDim pass(SIZ_FNAME - 1)
            ReDim optchar(15)
            ReDim perm(99)
        End Sub
    End Structure

    '----------------------------------------------------------
    '  ファイルタイプ：マネージャ
    '----------------------------------------------------------
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure stMainMng
        ''' <summary>
        ''' Manager main image: 60 + 148 + 48 * 2 = 304 bytes.
        ''' </summary>
        Dim hed As stHead
        Dim subhed As stSubHedMng
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=48), VBFixedArray(47)> _
        Dim dat() As stMngTrdFmt
        ''' <summary>
        ''' stMngTrdFmt has no arrays and no constructor, so New stMngTrdFmt yields a zeroed 2-byte
        ''' element. The loop fills all 48 slots.
        ''' </summary>
        Sub New(ByVal n As Integer)
            hed = New stHead(0)
            subhed = New stSubHedMng(0)
            ReDim dat(47)
            For i As Integer = 0 To dat.Length - 1
                dat(i) = New stMngTrdFmt
            Next
        End Sub
    End Structure
    ''' <summary>
    ''' Its first 304 bytes lay out exactly like stMainMng. Three stMngSinFmt blocks (3 * 92 = 276)
    ''' and one stMngCrcFmt (204) follow, giving 784 bytes.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure stMainMngFDA
        Dim hed As stHead
        Dim subhed As stSubHedMng
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=48), VBFixedArray(47)> _
        Dim dat() As stMngTrdFmt

        ''' <summary>
        ''' SizeConst (2 + 1) and bound 2 both give three entries, indices 0 to 2.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=(2 + 1)), VBFixedArray(2)> _
        Dim sig() As stMngSinFmt
        Dim crc As stMngCrcFmt
        Sub New(ByVal n As Integer)
            hed = New stHead(0)
            subhed = New stSubHedMng(0)
            ReDim dat(47)
            For i As Integer = 0 To dat.Length - 1
                dat(i) = New stMngTrdFmt
            Next
            ' Each signature block is built through New(0), so its user, optchar and msg arrays
            ' get their 16, 16 and 52 bytes.
            ReDim sig(2)
            For i As Integer = 0 To sig.Length - 1
                sig(i) = New stMngSinFmt(0)
            Next
            crc = New stMngCrcFmt(0)
        End Sub
    End Structure

    '----------------------------------------------------------
    '  ファイルタイプ：トレンド
    '----------------------------------------------------------
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure stMainTrd
        ''' <summary>
        ''' Trend main image: 60 + 124 + 6 * 38 + 48 * 82 = 4348 bytes.
        ''' </summary>
        Dim hed As stHead
        Dim subhed As stSubHedTrd
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6), VBFixedArray(5)> _
        Dim grp() As stTrdGrpFmt
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=48), VBFixedArray(47)> _
        Dim ch() As stTrdChFmt
        ''' <summary>
        ''' Builds 6 groups and 48 channels through New(0), so every nested array has its declared
        ''' length before the image is written or marshaled.
        ''' </summary>
        Sub New(ByVal n As Integer)
            hed = New stHead(0)
            subhed = New stSubHedTrd(0)
            ReDim grp(5)
            For i As Integer = 0 To grp.Length - 1
                grp(i) = New stTrdGrpFmt(0)
            Next
            ReDim ch(47)
            For i As Integer = 0 To ch.Length - 1
                ch(i) = New stTrdChFmt(0)
            Next
        End Sub
    End Structure

    '----------------------------------------------------------
    '  ファイルタイプ：イベント
    '----------------------------------------------------------
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure stMainEvt
        ''' <summary>
        ''' Event image using the same subheader as trend files: 60 + 124 + 20 * 16 = 504 bytes.
        ''' </summary>
        Dim hed As stHead
        Dim subhed As stSubHedTrd
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20), VBFixedArray(19)> _
        Dim msg() As stEvtMsg
        Sub New(ByVal n As Integer)
            hed = New stHead(0)
            subhed = New stSubHedTrd(0)
            ReDim msg(19)
            For i As Integer = 0 To msg.Length - 1
                msg(i) = New stEvtMsg(0)
            Next
        End Sub
    End Structure

    '----------------------------------------------------------
    '  ファイルタイプ：コメント
    '----------------------------------------------------------
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure stMainCmt
        ''' <summary>
        ''' Only header and subheader, 60 + 124 = 184 bytes.
        ''' </summary>
        Dim hed As stHead
        Dim subhed As stSubHedTrd
        Sub New(ByVal n As Integer)
            hed = New stHead(0)
            subhed = New stSubHedTrd(0)
        End Sub
    End Structure

    '----------------------------------------------------------
    '  ファイルタイプ：マネージャサブファイル
    '----------------------------------------------------------
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure stSubMng
        ''' <summary>
        ''' Same layout as stMainMng except that dat has 12 elements: 60 + 148 + 12 * 2 = 232 bytes.
        ''' </summary>
        Dim hed As stHead
        Dim subhed As stSubHedMng
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12 * 1), VBFixedArray(11)> _
        Dim dat() As stMngTrdFmt

        Sub New(ByVal n As Integer)
            hed = New stHead(0)
            subhed = New stSubHedMng(0)
            ReDim dat(11)
            For i As Integer = 0 To dat.Length - 1
                dat(i) = New stMngTrdFmt
            Next
        End Sub
    End Structure
    '----------------------------------------------------------
    '  ファイルタイプ：マネージャサブファイルDA
    '----------------------------------------------------------
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
   Public Structure stSubMngFDA
        ''' <summary>
        ''' stSubMng's 232 bytes followed by three signature blocks (276) and the CRC block (204),
        ''' 712 bytes.
        ''' </summary>
        Dim hed As stHead
        Dim subhed As stSubHedMng
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12 * 1), VBFixedArray(11)> _
        Dim dat() As stMngTrdFmt

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=(2 + 1)), VBFixedArray(2)> _
        Dim sig() As stMngSinFmt
        Dim crc As stMngCrcFmt

        Sub New(ByVal n As Integer)
            hed = New stHead(0)
            subhed = New stSubHedMng(0)
            ReDim dat(11)
            For i As Integer = 0 To dat.Length - 1
                dat(i) = New stMngTrdFmt
            Next
            ReDim sig(2)
            For i As Integer = 0 To sig.Length - 1
                sig(i) = New stMngSinFmt(0)
            Next
            crc = New stMngCrcFmt(0)
        End Sub
    End Structure
    '----------------------------------------------------------
    '  ファイルタイプ：トレンドサブファイル
    '----------------------------------------------------------
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure stSubTrd
        ''' <summary>
        ''' Holds a single stTrdGrpFmt rather than an array, then 12 channels: 60 + 124 + 38 + 12 *
        ''' 82 = 1206 bytes.
        ''' </summary>
        Dim hed As stHead
        Dim subhed As stSubHedTrd
        Dim grp As stTrdGrpFmt
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12), VBFixedArray(11)> _
        Dim ch() As stTrdChFmt
        Sub New(ByVal n As Integer)
            hed = New stHead(0)
            subhed = New stSubHedTrd(0)
            grp = New stTrdGrpFmt(0)
            ReDim ch(11)
            For i As Integer = 0 To ch.Length - 1
                ch(i) = New stTrdChFmt(0)
            Next
        End Sub
    End Structure


    '----------------------------------------------------------
    '  セキュリティログ用フォーマット
    '----------------------------------------------------------
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure stSubHedSecLog
        ''' <summary>
        ''' 6 + 2 + 4 + 4 + 4 + 4 = 24 bytes. As in stSubHedSec, the two rsv bytes keep size at
        ''' offset 8.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=SIZ_TIM), VBFixedArray(SIZ_TIM - 1)> _
        Dim update() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2), VBFixedArray(1)> _
        Dim rsv() As Byte
        Dim size As UInt32
        Dim rcnt As UInt32
        Dim sidx As Int32
        Dim eidx As Int32
        Sub New(ByVal n As Integer)
            ReDim update(SIZ_TIM - 1)
            ReDim rsv(1)
        End Sub
    End Structure
    ''' <summary>
    ''' 60 + 24 + 1000 * 72 + 4 = 72088 bytes. crc is the last four bytes, after all 1000 records.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure stSecLog
        Dim hed As stHead
        Dim subhed As stSubHedSecLog
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1000), VBFixedArray(999)> _
        Dim dat() As stSecRec
        Dim crc As Int32
        Sub New(ByVal n As Integer)
            hed = New stHead(0)
            subhed = New stSubHedSecLog(0)
            ReDim dat(999)
            For i As Integer = 0 To dat.Length - 1
                dat(i) = New stSecRec
            Next
        End Sub
    End Structure
    ''' <summary>
    ''' Has no StructLayout and holds Strings, which have no fixed byte width. It is an in-memory
    ''' row built from a file's contents, not a file image.
    ''' </summary>
    Public Structure stSecList
        Dim crcsts As Int32     'CRC CHECK SUM RESULT
        Dim mcninf As String    'MACHINE INFO
        Dim rectyp As Int32     'STARTREC TYPE
        Dim batinf As String    'BATCH INFO
        Dim recstr As String    'STARTREC
        Dim recend As String    'ENDREC
        Dim orgend As String    'ORGFILE ENDREC
        Dim siginf() As stSigInf       'SIGNATURE INFO(0:creator 1:verifier 2:approver)
        Dim secnam As String    'List Table item name str

        ''' <summary>
        ''' Creates three stSigInf entries at indices 0 to 2. Their String fields stay Nothing until
        ''' assigned.
        ''' </summary>
        Sub New(ByVal n As Integer)
            ReDim siginf(2)
            For i As Integer = 0 To siginf.Length - 1
                siginf(i) = New stSigInf
            Next
        End Sub
    End Structure
    ''' <summary>
    ''' In-memory row of three Strings. Its New(n) allocates nothing, so all three fields stay
    ''' Nothing until set.
    ''' </summary>
    Public Structure stRecList
        Dim name As String
        Dim memo As String
        Dim dir As String
        Sub New(ByVal n As Integer)
        End Sub
    End Structure

    ''' <summary>
    ''' 20 * 180 + 4 = 3604 bytes, with crc directly after the twentieth entry.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure stUsrFile
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20), VBFixedArray(19)> _
        Dim dat() As stUsrInf
        Dim crc As UInt32
        Sub New(ByVal n As Integer)

            ReDim dat(19)
            For i As Integer = 0 To dat.Length - 1
                dat(i) = New stUsrInf
            Next
        End Sub
    End Structure

    ''' <summary>
    ''' The 2-byte element of the dat arrays in the manager images. VB lets a module use a type
    ''' declared further down.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure stMngTrdFmt
        Dim chno As Byte
        Dim rectyp As Byte
    End Structure

    ''' <summary>
    ''' Plain String record with no layout attribute. stSecList holds three of them.
    ''' </summary>
    Public Structure stSigInf
        Dim user As String      'USER NAME
        Dim sts As String       'SIGNATURE STATUS
        Dim time As String      'DIGITAL DATE&TIME
    End Structure

End Module
