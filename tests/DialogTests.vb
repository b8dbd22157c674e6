Imports Ex.SecViewer

''' <summary>
''' The message box behind MsgBoxEx and the group scale dialog.
''' </summary>
Public Class DialogTests
    Public Sub New()
        If String.IsNullOrEmpty(PublicDefine.gCulture) Then PublicDefine.gCulture = "en-US"
    End Sub

    ''' <summary>
    ''' MsgBoxEx shows the buttons of the style and returns the result of the button clicked.
    ''' </summary>
    <Theory>
    <InlineData(MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "OK_Button", "OK_Button", DialogResult.OK)>
    <InlineData(MsgBoxStyle.Question Or MsgBoxStyle.OkCancel, "OK_Button,Cancel_Button", "Cancel_Button", DialogResult.Cancel)>
    <InlineData(MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "Yes_Button,No_Button", "Yes_Button", DialogResult.Yes)>
    <InlineData(MsgBoxStyle.YesNo, "Yes_Button,No_Button", "No_Button", DialogResult.No)>
    Public Sub MsgBoxExReturnsTheButtonClicked(style As MsgBoxStyle, shown As String, click As String, expected As DialogResult)
        Dim seen As String = Nothing
        Dim ret As DialogResult
        Using ModalHelper.Handle(Of DlgMsgBox)(
            Sub(d)
                Dim btns = d.FlowLayoutPanel1.Controls.Cast(Of Button)().Where(Function(b) b.Visible).Reverse()
                seen = String.Join(",", btns.Select(Function(b) b.Name))
                Dim target As Button = CType(d.Controls.Find(click, True)(0), Button)
                ' A hidden button cannot be clicked: close the box anyway so the test fails
                ' instead of hanging.
                If target.Visible Then target.PerformClick() Else d.DialogResult = DialogResult.Abort
            End Sub)
            ret = PublicModule.MsgBoxEx(Nothing, "line 1" & vbCrLf & "line 2", style, "title")
        End Using
        Assert.Equal(shown, seen)
        Assert.Equal(expected, ret)
    End Sub

    ''' <summary>
    ''' DlgScale writes the manual scale of a slot back to wkLink (times 10^dpt) on OK; a low
    ''' not below the high is refused with a message, and Cancel leaves wkLink as it was.
    ''' </summary>
    <Fact>
    Public Sub DlgScaleWritesBackOnOkOnly()
        Dim lk As New DispFmtDef.stLinkData(1, 1)
        lk.ch(2).typ = 2 : lk.ch(2).dpt = 1 : lk.ch(2).rngL = 0 : lk.ch(2).rngH = 1000
        lk.ch(2).unit = "degC" : lk.ch(2).tagno = "TAG3"
        lk.grp(1).ch(4).Init(3, 0, 0, 1000)
        PublicDefine.wkLink = lk

        Dim edit = Sub(d As DlgScale, lo As String, hi As String)
                       Dim row = d.DgvScl.Rows(0)
                       row.Cells(d.ColMan.Index).Value = True
                       row.Cells(d.ColLo.Index).Value = lo
                       row.Cells(d.ColHi.Index).Value = hi
                   End Sub
        ' OK with a valid range.
        Dim rows As Integer = -1
        Using ModalHelper.Handle(Of DlgScale)(Sub(d)
                                                   rows = d.DgvScl.Rows.Count
                                                   edit(d, "-5.5", "150")
                                                   d.OK_Button.PerformClick()
                                               End Sub)
            Using dlg As New DlgScale With {.gidx = 1}
                Assert.Equal(DialogResult.OK, dlg.ShowDialog())
            End Using
        End Using
        Assert.Equal(1, rows)
        With PublicDefine.wkLink.grp(1).ch(4)
            Assert.Equal(1, .man)
            Assert.Equal(-55, .mLo)
            Assert.Equal(1500, .mHi)
        End With

        ' An inverted range is refused (the message box is answered OK); a valid edit, then Cancel.
        Dim stillOpen As Boolean
        Dim msgs As List(Of String)
        Using h = ModalHelper.Handle(Of DlgScale)(Sub(d)
                                                      edit(d, "20", "10")
                                                      ' Clicked from the dialog's own loop, not
                                                      ' inside the helper's tick, so the helper
                                                      ' can answer the message box.
                                                      d.BeginInvoke(Sub()
                                                                        d.OK_Button.PerformClick()
                                                                        stillOpen = d.Visible
                                                                        edit(d, "1", "2")
                                                                        d.Cancel_Button.PerformClick()
                                                                    End Sub)
                                                  End Sub)
            Using dlg As New DlgScale With {.gidx = 1}
                Assert.Equal(DialogResult.Cancel, dlg.ShowDialog())
            End Using
            msgs = h.Messages
        End Using
        Assert.True(stillOpen)
        Assert.Single(msgs)
        With PublicDefine.wkLink.grp(1).ch(4)
            Assert.Equal(1, .man)
            Assert.Equal(-55, .mLo)
            Assert.Equal(1500, .mHi)
        End With
    End Sub
End Class
