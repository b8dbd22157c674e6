' Temporary compile skeleton: the helper that writes these classes deletes this file.
Public Class DlgReportPrint
    Inherits Form
    Public GrpNam, GrpTitle As String, CmbPrinter As New ComboBox, TxtGrpTitle As New TextBox, pagePrint, rng As Integer, stTim, edTim As Date, ReportType, ReportFormat As Integer, ReportItem(2) As Integer
End Class
Public Class DlgPrintOpt
    Inherits Form
    Public PrintType As Integer
End Class
