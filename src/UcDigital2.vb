''' <summary>
''' 全チャンネル表示の1行タイル: チャンネル番号、現在値、単位
''' </summary>
Public Class UcDigital2

    ''' <summary>
    ''' Each property passes straight through to its label's Text, so reading one returns what the
    ''' label currently shows.
    ''' </summary>
    Public Property ch() As String
        Get
            Return LblCh.Text
        End Get
        Set(ByVal value As String)
            LblCh.Text = value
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
    ''' pv shows whatever text it is given; no number formatting happens here.
    ''' </summary>
    Public Property pv() As String
        Get
            Return LblPv.Text
        End Get
        Set(ByVal value As String)
            LblPv.Text = value
        End Set
    End Property
End Class
