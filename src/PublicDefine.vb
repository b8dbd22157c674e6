' Shared global state for the viewer: display text tables loaded from message files, number and
' date format strings, the settings file path, eight per-view setups, and print and scale settings
' passed between forms, plus small enums and structures. Most arrays get no contents here. They
' stay Nothing until loaded, so PublicModule's formatters that index ChErrTable, FMT_DATE or
' GeneralTbl need them filled first.
Imports Ex.SecViewer.DispFmtDef
Imports Ex.SecViewer.FileFmtDef

''' <summary>
''' パブリック定数宣言モジュール
''' </summary>
Module PublicDefine
#Region "Constants"
    ' 変換テーブル
    Public gCulture As String
    Public JapaneseTbl(0 To 49) As String
    Public EnglishTbl(0 To 49) As String
    ''' <summary>
    ''' GeneralTbl(1) prefixes the tab name of an unnamed view in GetTabName, and GeneralTbl(4) is
    ''' the default dialog title in MsgBoxEx.
    ''' </summary>
    Public GeneralTbl() As String = {"No channel assigned", "Rev-", "Rev+", "Rev±", "Secondary Display", "Primary Display", "Setup", "Set"}
    ''' <summary>
    ''' Indexed by decimal places 0 to 6 in ChDatCnv, so FMT_DP(2) is "0.00".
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
    '表示テーブル(メッセージファイルから読込)
    Public SignTable() As String
    Public SignStsTable() As String
    Public SignPrintTable() As String
    Public SignRecTable() As String
    Public FilterSignTable() As String
    Public SecLogTable() As String
    Public RecListTable() As String
    Public RecTable() As String
    Public RecTable2() As String
    Public EvtTable() As String
    Public AlmTable() As String
    Public CycTable() As String
    Public SeetTable() As String
    Public ColorTbl() As stColorTbl
    '設定ファイル
    Public FXML_SETING As String = System.IO.Path.Combine(My.Application.Info.DirectoryPath, "setting.xml")
    ''' <summary>
    ''' Eight entries, 0 to 7, which GetTabName scans in full.
    ''' </summary>
    Public gSetup(7) As stSetup
    Public fdaDirectory As String = ""
    Public SecVis() As String
    Public SecSelectDirectory As String = ""
    '印刷・スケール設定の受け渡し
    Public wkPageSet As System.Drawing.Printing.PageSettings
    Public wkPrintOpt As stPrintOpt
    Public wkLink As New stLinkData(1, 1)

    Public Structure stColorTbl
        Dim bgcl As Color
        Dim fgcl As Color
        Dim cname As String
    End Structure

    Public Enum Chattr_Status
        ST_NON = 0
    End Enum
    Public Enum GrpItem_Type
        GI_NORMAL = 0
    End Enum
    Public Enum eEvtTyp
        EVT_ALM = 0
        EVT_OPR = 2
    End Enum
    Public Enum eGeneral
        LINK = 2
    End Enum
    Public Structure stDataRecType
        Public Enum eFilTyp
            File_Trd = 1
        End Enum
        Dim typ As eFilTyp
    End Structure
#End Region
End Module
