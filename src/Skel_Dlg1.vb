' Temporary compile skeleton: the helper that writes these classes deletes this file.
Public Class DlgReading
    Inherits Form
    Public PBar As New ProgressBar, LblMsg As New Label, Panel1 As New Panel, Cancel_Button As New Button, CancelMode As Boolean, CancelExe As Boolean
End Class
Public Class DlgScale
    Inherits Form
    Public gidx As Integer, GrpScl As New GroupBox
End Class
Public Class DlgInputCmt
    Inherits Form
    Public LblTime As New Label, ComboCh As New ComboBox, TextCmt As New TextBox
End Class
Public Class DlgMsgBox
    Inherits Form
    Public LblMsg As New Label, mbStyle As MsgBoxStyle, ttl As String
End Class
