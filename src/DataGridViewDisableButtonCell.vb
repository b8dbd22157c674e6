Imports System.Windows.Forms

''' <summary>
''' 使用不可にできるボタンで構成されるDataGridViewセルを表す。
''' </summary>
Public Class DataGridViewDisableButtonCell
    Inherits DataGridViewButtonCell

    ''' <summary>
    ''' Adds no state or behaviour beyond DataGridViewButtonCell; construction only forwards to it.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

End Class
