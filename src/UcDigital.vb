''' <summary>
''' 数値表示タイル(グループの1チャンネル): チャンネル番号、タグ、現在値、単位と警報1～4のランプ
''' </summary>
Public Class UcDigital

    ''' <summary>
    ''' Each property passes straight through to its label's Text, so the tile keeps no separate
    ''' copy of what it shows.
    ''' </summary>
    Public Property ch() As String
        Get
            Return LblCh.Text
        End Get
        Set(ByVal value As String)
            LblCh.Text = value
        End Set
    End Property

    Public Property tagname() As String
        Get
            Return LblTag.Text
        End Get
        Set(ByVal value As String)
            LblTag.Text = value
        End Set
    End Property

    Public Property unit() As String
        Get
            Return LblUnit.Text
        End Get
        Set(ByVal value As String)
            LblUnit.Text = value
        End Set
    End Property

    ''' <summary>
    ''' 表示する現在値(変換済みの文字列、またはエラー文字列)
    ''' </summary>
    Public Property pv() As String
        Get
            Return LblPv.Text
        End Get
        Set(ByVal value As String)
            LblPv.Text = value
        End Set
    End Property

    ''' <summary>
    ''' 警報ランプ i (0～3 = 警報1～4) を v が 0 以外なら点灯、0 なら消灯
    ''' </summary>
    Public Sub setStatus(ByVal i As Integer, ByVal v As Integer)
        ' The four lamps are put in alarm order on each call and i picks one of them. An i outside
        ' 0 to 3 throws IndexOutOfRangeException before any lamp changes.
        Dim lamp As Label = New Label() {LblAlm1, LblAlm2, LblAlm3, LblAlm4}(i)
        If v <> 0 Then
            lamp.BackColor = Color.Red
            lamp.ForeColor = Color.White
        Else
            ' Off is shown as a grey pair, not as the control's default colours.
            lamp.BackColor = Color.Gainsboro
            lamp.ForeColor = Color.DarkGray
        End If
    End Sub
End Class
