Imports Ex.SecViewer.DispFmtDef
Imports Ex.SecViewer.FileFmtDef

''' <summary>
''' パブリック定数宣言モジュール
''' </summary>
Module PublicDefine
#Region "Constants"
    ' 変換テーブル
    Public gCulture As String
    ''' <summary>
    ''' Fixed at 50 entries, indices 0 to 49, in both language tables.
    ''' </summary>
    Public JapaneseTbl(0 To 49) As String
    Public EnglishTbl(0 To 49) As String
    ''' <summary>
    ''' GetTabName uses index 1 as the prefix for unnamed tabs, and MsgBoxEx uses index 4 as the
    ''' default title.
    ''' </summary>
    Public GeneralTbl() As String = {"No channel assigned", "Rev-", "Rev+", "Rev±", "Secondary Display", "Primary Display", "Setup", "Set"}
    ''' <summary>
    ''' The index is the number of decimal places, 0 to 6; for example FMT_DP(2) is "0.00".
    ''' </summary>
    Public FMT_DP() As String = _
        {"0", "0.0", "0.00", "0.000", "0.0000", "0.00000", "0.000000"}
#End Region
#Region "Enumerations"
    ' Digital値から位置に変換するためのテーブル
    Public ValTable() As Integer
    Public ValTableTitle() As String
    Public ValTableInfo() As stDigiCh
    '連続フレーム(CSV書き込み用)
    Public ContFrmFile(,) As Byte
    '時刻表示フォーマット
    Public TimeFmtStr As String
    '特異コード
    Public ChErrTable() As String
    '時刻テーブル
    Public FMT_DATE() As String
    Public FMT_TIME As String
#End Region
End Module
