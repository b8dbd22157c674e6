' Helpers for trend graphs. GetGridYSpan picks the step between grid values for a value range, and
' GetBaseTime truncates a time down to a calendar boundary. dInterval lists six DateInterval
' values from coarsest to finest.
Imports Microsoft.VisualBasic.DateAndTime
Imports System.Drawing.Printing

Module GraphModule
    Public dInterval() As DateInterval = {DateInterval.Year, DateInterval.Month, DateInterval.Day, _
                                        DateInterval.Hour, DateInterval.Minute, DateInterval.Second}

    ''' <summary>
    ''' When cinf.scaling shifted right by 2 is non-zero, the range is split into that value plus
    ''' one equal steps; for example, scaling 8 gives 3 steps. Otherwise the range is scaled below
    ''' 100 by powers of ten, mapped to 1, 2, 4, 5 or 10, and scaled back. For example, hi - lo =
    ''' 1500 becomes 15 with k = 100, giving 200. A negative range matches no band and returns 0.
    ''' </summary>
    Public Function GetGridYSpan(ByVal lo As Integer, ByVal hi As Integer, ByVal cinf As DispFmtDef.stDispCh) As Integer
        Dim k As Integer = 1
        Dim cnt As Integer
        Dim wrk As Integer = hi - lo

        Dim sTbl() As Integer = {0, 10, 20, 40, 60, 100}
        Dim sTim As Integer = cinf.scaling >> 2
        If (sTim > 0) Then
            Return CInt(System.Math.Round(wrk / (sTim + 1), MidpointRounding.AwayFromZero))
        End If

        While wrk >= 100
            wrk = wrk \ 10
            k = k * 10
        End While

        If ((sTbl(0) <= wrk) And (wrk < sTbl(1))) Then
            cnt = 1
        ElseIf ((sTbl(1) <= wrk) And (wrk < sTbl(2))) Then
            cnt = 2
        ElseIf ((sTbl(2) <= wrk) And (wrk < sTbl(3))) Then
            cnt = 4
        ElseIf ((sTbl(3) <= wrk) And (wrk < sTbl(4))) Then
            cnt = 5
        ElseIf ((sTbl(4) <= wrk) And (wrk < sTbl(5))) Then
            cnt = 10
        End If
        Return cnt * k
    End Function


    ''' <summary>
    ''' Minute truncates to the whole hour, like Hour, and Second truncates to the whole minute.
    ''' Intervals not listed, such as Week, return DateTime's default value.
    ''' </summary>
    Public Function GetBaseTime(ByVal interval As DateInterval, ByVal tST As DateTime) As DateTime
        Dim bTim As DateTime
        Select Case interval
            Case DateInterval.Year
                bTim = New DateTime(Year(tST), 1, 1)
            Case DateInterval.Month
                bTim = New DateTime(Year(tST), Month(tST), 1)
            Case DateInterval.Day
                bTim = New DateTime(Year(tST), Month(tST), Day(tST))
            Case DateInterval.Hour
                bTim = New DateTime(Year(tST), Month(tST), Day(tST), Hour(tST), 0, 0)
            Case DateInterval.Minute
                bTim = New DateTime(Year(tST), Month(tST), Day(tST), Hour(tST), 0, 0)
            Case DateInterval.Second
                bTim = New DateTime(Year(tST), Month(tST), Day(tST), Hour(tST), Minute(tST), 0)
        End Select
        Return bTim
    End Function



End Module
