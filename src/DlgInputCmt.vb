Imports System.Threading

''' <summary>
''' コメント入力ダイアログ (FormRecord.SetNewComment)
''' </summary>
Public Class DlgInputCmt
    ''' <summary>コメント欄のバイト数 (ファイル上 52 バイト)</summary>
    Private Const CMT_BYTES As Integer = 52

    Public Sub New()
        ' Culture is set first so InitializeComponent loads gCulture resources.
        Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(gCulture)
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The comment is stored in 52 bytes of the file's code page (LenB), so typed or pasted text
    ''' beyond that is cut from the end.
    ''' </summary>
    Private Sub TextCmt_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextCmt.TextChanged
        Dim s As String = TextCmt.Text
        If LenB(s) <= CMT_BYTES Then Exit Sub
        Do While LenB(s) > CMT_BYTES
            s = s.Substring(0, s.Length - 1)
        Loop
        Dim pos As Integer = TextCmt.SelectionStart
        TextCmt.Text = s
        TextCmt.SelectionStart = Math.Min(pos, s.Length)
    End Sub

    ''' <summary>
    ''' [OK]ボタンが押された時
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' [キャンセル]ボタンが押された時
    ''' </summary>
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
