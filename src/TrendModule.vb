''' <summary>
''' Keeps eight slots each of trend settings, trend data and gLockObj objects as module-level
''' arrays. An stTrendSet built with New gets 48 channel entries and 6 initialized groups. An
''' stTrendDat gets a real-time buffer of RT_MAX rows, 86,400, one per second of a day.
''' </summary>
Module TrendModule
    Public Const RT_MAX As Integer = 24 * 3600           'リアルトレンドファイル行数

    Public Structure stTrendSet
        Dim MonFlg As Boolean
        Dim CycSec As Integer
        Dim StNo As Integer
        Dim Host As String
        Dim NextTim As DateTime
        Dim err As Integer
        Dim Ch() As DispFmtDef.stDispCh
        Dim Grp() As DispFmtDef.stGrpData
        Public Sub New(ByVal n As Integer)
            ReDim Ch(47)
            ReDim Grp(5)
            For i As Integer = 0 To 5
                Grp(i) = New DispFmtDef.stGrpData(0)
            Next
        End Sub
    End Structure
    Public gTrendSet(7) As stTrendSet


    Public Structure stTrendDat
        Dim pos As Long
        Dim rt As DispFmtDef.stRealTime
        Public Sub New(ByVal n As Integer)
            rt = New DispFmtDef.stRealTime(RT_MAX)
        End Sub
    End Structure
    Public gTrendDat(7) As stTrendDat

    Public gLockObj(7) As Object
End Module
