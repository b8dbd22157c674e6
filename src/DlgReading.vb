Imports System.Threading

''' <summary>
''' 処理中ダイアログ (モードレス表示、呼び出し側が PBar・LblMsg を更新する)
''' </summary>
Public Class DlgReading
    ''' <summary>True: 中止ボタンを表示する (Show の前に設定)</summary>
    Public CancelMode As Boolean
    ''' <summary>中止ボタンが押された (呼び出し側が参照・解除する)</summary>
    Public CancelExe As Boolean

    Public Sub New()
        ' Culture is set first so InitializeComponent loads gCulture resources.
        Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(gCulture)
        InitializeComponent()
        ' Callers that set no message get "Reading data..." in the user's language.
        Dim s As String = GetXmlMsg(gCulture, "msg", 14)
        If s <> "" Then LblMsg.Text = s
    End Sub

    ''' <summary>
    ''' ダイアログがロードされる時: 中止パネルの表示と高さの調整
    ''' </summary>
    Private Sub DlgReading_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Callers may hide the bar and move the message down before Show, so the height is taken
        ' from where the message and the bar are. The stop panel (docked at the bottom) is added
        ' only in CancelMode.
        Panel1.Visible = CancelMode
        Dim h As Integer = Math.Max(LblMsg.Bottom, PBar.Bottom) + LblMsg.Top
        If CancelMode Then h += Panel1.Height
        Me.ClientSize = New Size(Me.ClientSize.Width, h)
    End Sub

    ''' <summary>
    ''' [中止]ボタンが押された時: 呼び出し側の処理ループが CancelExe を見て中止する
    ''' </summary>
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        CancelExe = True
    End Sub

    ''' <summary>
    ''' The caller disposes the dialog when its work ends; the user cannot close it meanwhile
    ''' (Alt+F4), because the work still updates it.
    ''' </summary>
    Private Sub DlgReading_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason = CloseReason.UserClosing Then e.Cancel = True
    End Sub

End Class
