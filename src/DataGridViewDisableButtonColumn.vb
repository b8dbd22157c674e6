''' <summary>
''' A button column whose cells (DataGridViewDisableButtonCell) can be disabled one by one.
''' </summary>
Public Class DataGridViewDisableButtonColumn
    Inherits DataGridViewButtonColumn

    Public Sub New()
        Me.CellTemplate = New DataGridViewDisableButtonCell()
    End Sub
End Class
