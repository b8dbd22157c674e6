Imports System.Windows.Forms

''' <summary>
''' 使用不可にできるボタンで構成されるDataGridViewセルを表す。
''' </summary>
Public Class DataGridViewDisableButtonCell
    Inherits DataGridViewButtonCell

    ''' <summary>
    ''' False draws the button grayed out. Clicks still raise CellClick: the handler checks this
    ''' (DlgSecurityLog).
    ''' </summary>
    Public Property Enabled As Boolean = True

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>The grid copies cells from the template with Clone, so Enabled is copied too.</summary>
    Public Overrides Function Clone() As Object
        ' The base clone does not know Enabled, which is declared here, so it is copied by hand.
        Dim cell As DataGridViewDisableButtonCell = CType(MyBase.Clone(), DataGridViewDisableButtonCell)
        cell.Enabled = Me.Enabled
        Return cell
    End Function

    Protected Overrides Sub Paint(ByVal graphics As Graphics, ByVal clipBounds As Rectangle, ByVal cellBounds As Rectangle,
                                  ByVal rowIndex As Integer, ByVal elementState As DataGridViewElementStates,
                                  ByVal value As Object, ByVal formattedValue As Object, ByVal errorText As String,
                                  ByVal cellStyle As DataGridViewCellStyle, ByVal advancedBorderStyle As DataGridViewAdvancedBorderStyle,
                                  ByVal paintParts As DataGridViewPaintParts)
        ' Enabled cells are painted entirely by the base button cell; only disabled cells take the
        ' hand-drawn path below.
        If Me.Enabled Then
            MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, elementState, value, formattedValue, errorText,
                         cellStyle, advancedBorderStyle, paintParts)
            Return
        End If

        ' 使用不可: 背景と枠線の上に灰色のボタンと文字を描く
        If (paintParts And DataGridViewPaintParts.Background) = DataGridViewPaintParts.Background Then
            ' Fills with the style's BackColor even for selected cells, and only when the grid
            ' asks for the Background part.
            Using br As New SolidBrush(cellStyle.BackColor)
                graphics.FillRectangle(br, cellBounds)
            End Using
        End If
        If (paintParts And DataGridViewPaintParts.Border) = DataGridViewPaintParts.Border Then
            PaintBorder(graphics, clipBounds, cellBounds, cellStyle, advancedBorderStyle)
        End If

        ' Insets the button 2 pixels on each side: a cell 100 by 24 at (10, 5) gives a 96 by 20
        ' button at (12, 7).
        Dim btn As New Rectangle(cellBounds.X + 2, cellBounds.Y + 2, cellBounds.Width - 4, cellBounds.Height - 4)
        ' A cell 4 pixels or less wide or high leaves no room, so only background and border are
        ' drawn.
        If btn.Width > 0 AndAlso btn.Height > 0 Then
            ' Button face and text ignore paintParts and are drawn whenever the cell is disabled
            ' and large enough.
            ControlPaint.DrawButton(graphics, btn, ButtonState.Inactive)
            ' Formatted values that are not strings leave the grayed button blank.
            If TypeOf formattedValue Is String Then
                TextRenderer.DrawText(graphics, CStr(formattedValue), cellStyle.Font, btn, SystemColors.GrayText)
            End If
        End If
    End Sub

End Class
