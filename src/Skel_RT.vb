' Temporary compile skeleton: the helper that writes these classes deletes this file.
Public Class UcDigital
    Inherits UserControl
    Public ch, tagname, unit, pv As String
    Public Sub setStatus(i As Integer, v As Integer)
    End Sub
End Class
Public Class UcDigital2
    Inherits UserControl
    Public ch, unit, pv As String
End Class
Partial Class FormRTtrend
    Sub DrawGraphAvgInst(ParamArray a() As Object)
    End Sub
End Class
Partial Class FormMain
    Function StartRealTimeTrend(v As Integer) As Integer
    End Function
    Sub StopRealTimeTrend(v As Integer)
    End Sub
End Class
