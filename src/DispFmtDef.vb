''' <summary>
''' 表示用データ構造体定義モジュール
''' </summary>
Module DispFmtDef
    ''' <summary>
    ''' 表示チャンネル設定
    ''' </summary>
    Public Structure stDispCh
        ''' <summary>
        ''' DlgScale lists only channels whose typ is not 0; a channel with typ 0 gets no row there.
        ''' </summary>
        Dim typ As Integer          '収録形式 0:なし 1:最大・最小 2,3:瞬時・平均
        Dim cl As Color             '表示色
        Dim textcl As Color         '文字色
        Dim cidx As Integer         'カラーNo.
        ''' <summary>
        ''' Ranges and values hold the reading times 10^dpt; with dpt 2, 12345 is shown by DlgScale
        ''' as 123.45.
        ''' </summary>
        Dim dpt As Integer          '小数点位置
        ''' <summary>
        ''' For burnout below 129 this is the value times 10^dpt; DlgScale shows it as the starting
        ''' scale of a slot without a manual scale.
        ''' </summary>
        Dim rngL As Integer         '表示レンジ下限
        Dim rngH As Integer         '表示レンジ上限
        Dim recrngL As Short        '記録レンジ下限
        Dim recrngH As Short        '記録レンジ上限
        Dim scaling As Integer
        ''' <summary>
        ''' DlgScale takes 129 and above to mean the ranges are raw counts it converts with
        ''' ChDatCnvDigiInt, and 130 to mean an unsigned count kept as its 16-bit pattern, so 40000
        ''' is stored as -25536.
        ''' </summary>
        Dim burnout As Integer
        Dim unit As String
        Dim tagno As String
        Dim longtag As String
        Dim ridx As Integer         '表示データの列番号
    End Structure

    ''' <summary>
    ''' グループ内チャンネル設定
    ''' </summary>
    Public Structure stGrpItem
        ''' <summary>
        ''' A 1-based index into stLinkData.ch, so channel 3 is ch(2); DlgScale skips values below 1
        ''' or past the end of ch.
        ''' </summary>
        Dim cno As Integer          'チャンネルNo.(1～48、0:なし)
        ''' <summary>
        ''' DlgScale writes mLo and mHi only while man is 1; turning it off keeps the last limits in
        ''' place.
        ''' </summary>
        Dim man As Integer          '1:個別スケール
        ''' <summary>
        ''' Same form as the channel's rngL/rngH, held within the Short range by DlgScale.
        ''' </summary>
        Dim mLo As Integer
        Dim mHi As Integer
        Dim mno As Integer          'スケールNo.
        ''' <summary>
        ''' Sets channel, scale kind and limits together; mno keeps its value.
        ''' </summary>
        Public Sub Init(ByVal no As Integer, ByVal typ As GrpItem_Type, ByVal lo As Integer, ByVal hi As Integer)
            cno = no
            man = typ
            mLo = lo
            mHi = hi
        End Sub
    End Structure

    Public Structure stDispGrp
        Dim ch() As stGrpItem
    End Structure

    ''' <summary>
    ''' 印字オプションの記号設定
    ''' </summary>
    Public Structure stPrtMark
        ''' <summary>
        ''' DlgPrintOpt shows onoff 1 as printing the mark; pos 1 puts it above the graph, and any
        ''' other pos is shown as 0, the top edge inside the graph.
        ''' </summary>
        Dim onoff As Integer
        Dim pos As Integer
    End Structure

    ''' <summary>
    ''' 印字オプション
    ''' </summary>
    Public Structure stPrintOpt
        Dim typ As Integer          '0:全範囲 1:表示範囲
        ''' <summary>
        ''' 1 prints page numbers; DlgPrintOpt saves it only for the graph and the max/min/average
        ''' print.
        ''' </summary>
        Dim pflg As Integer
        Dim gflg As Integer
        Dim fnt As Integer          'FONT_SZの番号
        Dim title As String
        Dim x As String
        Dim y As String
        Dim alm As stPrtMark
        Dim msg As stPrtMark
        Dim cmt As stPrtMark
    End Structure

    ''' <summary>
    ''' リンクデータ(.dlk)
    ''' </summary>
    Public Structure stLinkData
        Dim serialno As String
        Dim softversion As String
        Dim rectyp As Integer       '1:メイン 2:サブ
        Dim reccyc As Integer
        Dim cno As Integer
        Dim ch() As stDispCh
        Dim prevfname As String
        Dim nextfname As String
        Dim mngfname As String
        Dim fcnt As Integer
        Dim fname() As String
        Dim grpflg As Boolean
        Dim grp() As stDispGrp
        Dim prt As stPrintOpt
        ''' <summary>
        ''' This constructor allocates the arrays: 48 channels, nfile file names and 6 groups of 12
        ''' slots each; a value made without it leaves them Nothing.
        ''' </summary>
        Public Sub New(ByVal nfile As Integer, ByVal n As Integer)
            ReDim ch(47)
            ReDim fname(nfile - 1)
            ReDim grp(5)
            For i As Integer = 0 To 5
                ReDim grp(i).ch(11)
            Next
            serialno = "" : softversion = "" : prevfname = "" : nextfname = "" : mngfname = ""
            prt.title = "" : prt.x = "" : prt.y = ""
        End Sub
    End Structure

    ''' <summary>
    ''' 表示レコード
    ''' </summary>
    Public Structure stDispRec
        Dim rectime As Date
        Dim msec As Byte
        Dim CmnAlm As Integer
        Dim flgAlm As Integer
        Dim flgEvt As Integer
        Dim flgCmt As Integer
        Dim dat(,) As Short
        Public Sub New(ByVal UseCh As Integer)
            ' One row per channel in use and two columns per channel, so UseCh 4 gives dat(3, 1).
            ReDim dat(UseCh - 1, 1)
        End Sub
    End Structure

    ''' <summary>
    ''' 表示コメント
    ''' </summary>
    Public Structure stDispCmt
        Dim flg As Integer          '1:有効
        Dim rectime As Date
        Dim msec As Byte
        Dim chid As Short
        Dim dat As String
        Dim ridx As Integer
    End Structure

    ''' <summary>
    ''' スケール・タグ表示
    ''' </summary>
    Public Structure stTagData
        Dim idx As Integer
        Dim ch As Integer
        Dim sts As Integer          '0:共通 1:表示 2:なし
        Dim no As Integer
    End Structure

    ''' <summary>
    ''' 共通スケール
    ''' </summary>
    Public Structure stComSclData
        Dim ch As Integer
        Dim sts As Integer
        Dim no As Integer
        Dim unit As String
        Dim Low As Decimal
        Dim Hi As Decimal
    End Structure

    ''' <summary>
    ''' リアルタイムトレンドのグループ
    ''' </summary>
    Public Structure stGrpData
        Dim flg As Integer
        Dim gname As String
        Dim scl() As stTagData
        Public Sub New(ByVal n As Integer)
            ' Twelve scale/tag entries, matching the twelve slots of a display group.
            ReDim scl(11)
            gname = ""
        End Sub
    End Structure

    Public Structure stRealTimeRec
        Dim rectime As Date
        Dim dat() As Short
    End Structure

    ''' <summary>
    ''' リアルタイムトレンドデータ(n行)
    ''' </summary>
    Public Structure stRealTime
        Dim rcd() As stRealTimeRec
        Dim sts() As Short
        Public Sub New(ByVal n As Integer)
            ReDim rcd(n - 1)
            For i As Integer = 0 To n - 1
                ' Each of the n rows holds one value for each of 48 channels, and sts gets 48
                ' entries as well.
                ReDim rcd(i).dat(47)
            Next
            ReDim sts(47)
        End Sub
    End Structure

    Public Structure stDigiCh
        Dim ch As Integer
    End Structure

    ''' <summary>
    ''' 記録計接続設定
    ''' </summary>
    Public Structure stSetup
        Dim vname As String
        Dim host As String
        Dim ftpurl As String
        Dim user As String
        Dim pass As String
        Dim cyc As Integer
        Dim stno As Integer
    End Structure
End Module
