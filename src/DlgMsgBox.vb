Imports System.Threading

''' <summary>
''' MsgBox の代替 (PublicModule.MsgBoxEx から表示される)
''' </summary>
Public Class DlgMsgBox
    ''' <summary>ボタンとアイコンの指定 (MsgBoxStyle)</summary>
    Public mbStyle As MsgBoxStyle
    ''' <summary>タイトル</summary>
    Public ttl As String
    ''' <summary>最小の幅 (タイトルが読める程度)</summary>
    Private Const MIN_WIDTH As Integer = 240

    Public Sub New()
        ' Culture is set first so InitializeComponent loads gCulture resources.
        Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(gCulture)
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' ダイアログがロードされる時: ボタン・アイコン・大きさを mbStyle とメッセージに合わせる
    ''' </summary>
    Private Sub DlgMsgBox_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = ttl

        ' Each button carries its own DialogResult, so the one pressed is what ShowDialog
        ' returns. Button sets other than YesNo and OkCancel fall back to OK alone.
        Dim btns As MsgBoxStyle = mbStyle And CType(&H7, MsgBoxStyle)
        Dim yesNo As Boolean = (btns = MsgBoxStyle.YesNo)
        Dim okCancel As Boolean = (btns = MsgBoxStyle.OkCancel)
        OK_Button.Visible = Not yesNo
        Cancel_Button.Visible = okCancel
        Yes_Button.Visible = yesNo
        No_Button.Visible = yesNo
        If yesNo Then
            Me.AcceptButton = Yes_Button
            Me.CancelButton = No_Button
        Else
            Me.AcceptButton = OK_Button
            Me.CancelButton = If(okCancel, Cancel_Button, OK_Button)
        End If
        Dim nbtn As Integer = If(yesNo OrElse okCancel, 2, 1)

        'アイコン
        Dim ico As Icon = Nothing
        Select Case mbStyle And CType(&H70, MsgBoxStyle)
            Case MsgBoxStyle.Critical : ico = SystemIcons.Hand
            Case MsgBoxStyle.Question : ico = SystemIcons.Question
            Case MsgBoxStyle.Exclamation : ico = SystemIcons.Exclamation
            Case MsgBoxStyle.Information : ico = SystemIcons.Information
        End Select
        If ico Is Nothing Then
            PicIcon.Visible = False
            LblMsg.Left = PicIcon.Left
        Else
            PicIcon.Image = ico.ToBitmap()
        End If

        ' The message is measured up to LblMsg's MaximumSize width, so a long message wraps and
        ' each line adds height. The box is then fitted around the icon, the message and the
        ' buttons; a single line is centred on the icon.
        LblMsg.Size = TextRenderer.MeasureText(LblMsg.Text, LblMsg.Font, New Size(LblMsg.MaximumSize.Width, 0), TextFormatFlags.WordBreak)
        Dim h As Integer = Math.Max(LblMsg.Height, If(ico Is Nothing, 0, PicIcon.Height))
        LblMsg.Top = PicIcon.Top + (h - LblMsg.Height) \ 2
        Dim btnW As Integer = nbtn * (OK_Button.Width + OK_Button.Margin.Horizontal) + FlowLayoutPanel1.Padding.Horizontal
        Dim w As Integer = Math.Max(LblMsg.Right + PicIcon.Left, btnW)
        Me.ClientSize = New Size(Math.Max(w, MIN_WIDTH), PicIcon.Top * 2 + h + FlowLayoutPanel1.Height)
    End Sub

End Class
