' Fills the record viewer's side panels and controls, and handles their events. It shows alarm,
' event and combined event lists, the comment list and the signature list, and it builds the
' per-group channel tables that drive the scale buttons. It also pages the instantaneous-value
' grid, arranges the split-panel layouts and sets zoom. The event and comment fillers write match
' flags and row indexes back into fDispRec, fEvtRec and fDispCmt. Group tables flow in a fixed
' order: SetGrpData fills tagdat and copies it to scaledat, SetCmmData derives comscldat from
' tagdat, and SetScaleObject reads scaledat and comscldat for CurGrp.
Option Strict On
Option Explicit On
Imports System.Runtime.InteropServices


Partial Public Class FormRecord
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Walks fEvtRec once and adds one row per record to DgvAll, plus a row in DgvAlm for type 0 or
    ''' in DgvEvt for types 1 and 2. Each event is also tied to a row of fDispRec: flgAlm or flgEvt
    ''' is set on that row, and its index is stored in fEvtRec(e).ridx and in the last DgvAll cell.
    ''' </summary>
    Private Sub DispEventData()
        Dim e, i, nn, evtno, evsts, evtyp As Integer
        Dim msg As String = ""
        Dim sts As String = ""
        Dim dt As String = ""

        '対象データが無い場合処理続行不可
        If fLink.rectyp = 2 Or fEvtRec Is Nothing Then
            ' Leaving here skips the Clear calls below, so the three grids keep whatever rows they
            ' showed before.
            Exit Sub
        End If



        Me.DgvAlm.Rows.Clear()
        Me.DgvEvt.Rows.Clear()
        Me.DgvAll.Rows.Clear()
        With Me
            Try
                For e = 0 To fEvtRec.Length - 1
                    Dim del As Date = ConvToDate(fEvtRec(e).rectime)
                    dt = DateFmtConv(del, DateFmt, 0)
                    evtno = fEvtRec(e).evtno
                    evsts = fEvtRec(e).evtsts
                    evtyp = fEvtRec(e).evttyp
                    If evtyp = 1 Then
                        ' The message text comes from GetMsgStr for type 1 and from the culture
                        ' XML "evtmsg" entry for type 2. Other types get "-", and so does the type
                        ' 0 message, which is never shown.
                        msg = GetMsgStr(evtno)
                    ElseIf evtyp = 2 Then
                        msg = GetXmlMsg(gCulture, "evtmsg", evtno)
                    Else
                        msg = "-"
                    End If

                    If evtyp = 0 Then
                        ' Only alarms (type 0) have a status text. Every other type shows "-".
                        sts = GetAlmStr(evsts)
                    Else
                        sts = "-"
                    End If
                    If evtyp = 0 Then
                        Dim dgvrowAlm As New DataGridViewRow
                        dgvrowAlm.CreateCells(.DgvAlm)
                        With dgvrowAlm
                            .Cells(0).Value = dt
                            .Cells(1).Value = evtno
                            .Cells(2).Value = CInt(fEvtRec(e).almlv)
                            .Cells(3).Value = sts
                            .Height = 20    ' a whole text line must fit (Mono)
                        End With
                        .DgvAlm.Rows.Add(dgvrowAlm)
                        dgvrowAlm.Dispose()
                    End If

                    If evtyp = 1 Or evtyp = 2 Then
                        Dim dgvrowEvt As New DataGridViewRow
                        dgvrowEvt.CreateCells(.DgvEvt)
                        With dgvrowEvt
                            .Cells(0).Value = dt
                            .Cells(1).Value = EvtTable(evtyp)
                            .Cells(2).Value = msg
                            .Height = 20    ' a whole text line must fit (Mono)
                        End With
                        .DgvEvt.Rows.Add(dgvrowEvt)
                        dgvrowEvt.Dispose()
                    End If

                    Dim dgvrowAll As New DataGridViewRow
                    With dgvrowAll
                        .CreateCells(DgvAll)
                        .Cells(0).Value = dt
                        .Cells(1).Value = EvtTable(evtyp)

                        Select Case evtyp
                            Case 0
                                ' Alarm rows in the combined list show the GeneralTbl(0) prefix,
                                ' the alarm number and the status, with a space between the last
                                ' two.
                                .Cells(2).Value = GeneralTbl(0) & evtno & " " & sts
                            Case 1, 2
                                .Cells(2).Value = msg
                            Case Else
                                .Cells(2).Value = "-"
                        End Select

                        ' The search starts at i, the index matched for the previous event, and i
                        ' is never reset, so this only finds the right row when fEvtRec is in
                        ' non-decreasing time order. It stops at the first display record whose
                        ' time is at or after the event time, compared to the second. Example:
                        ' with display times 10:00:00, 10:00:01 and 10:00:02, an event at 10:00:01
                        ' gives i = 1.
                        For nn = i To fDispRec.Length - 1
                            If DateDiff(DateInterval.Second, del, fDispRec(nn).rectime) >= 0 Then
                                i = nn
                                If evtyp = 0 Then
                                    fDispRec(nn).flgAlm = 1
                                Else
                                    fDispRec(nn).flgEvt = 1
                                End If
                                Exit For
                            End If
                        Next
                        ' When no record matches, the For loop ends with nn = fDispRec.Length, so
                        ' i is clamped to the last record. Example: with three records and an
                        ' event after 10:00:02, i = 2, but neither flag is set.
                        If nn >= fDispRec.Length - 1 Then
                            i = fDispRec.Length - 1
                        End If

                        fEvtRec(e).ridx = i
                        .Cells(3).Value = i
                        .Height = 20
                    End With
                    .DgvAll.Rows.Add(dgvrowAll)
                    dgvrowAll.Dispose()
                    dgvrowAll = Nothing
                Next
            Catch ex As Exception
                MsgBoxEx(Me, ex.Message, MsgBoxStyle.Critical, "")
            End Try
        End With
    End Sub

    ''' <summary>
    ''' Lists every comment in fDispCmt whose flg is 1. Each comment is tied to the first display
    ''' record at or after its time, and that record gets flgCmt = 1. The index goes into .ridx and
    ''' the fourth cell, and the row's Tag keeps the array index of the comment.
    ''' </summary>
    Private Sub DispCommentData()
        Dim e, nn, i, mode As Integer
        Dim tbuf As String
        '対象データが無い場合処理続行不可
        If fDispCmt Is Nothing Then
            Exit Sub
        End If

        Me.DgvCmt.Rows.Clear()
        With Me
            Try
                For e = 0 To fDispCmt.Length - 1
                    If fDispCmt(e).flg = 1 Then
                        Dim dgvrowCmt As New DataGridViewRow
                        dgvrowCmt.CreateCells(.DgvCmt)
                        With fDispCmt(e)
                            tbuf = DateFmtConv(.rectime, DateFmt, 0)
                            If fLink.reccyc = 1 Then
                                ' Milliseconds are added to the shown time only when reccyc is 1.
                                ' The same condition also makes the millisecond match below apply.
                                tbuf = DateFmtAddMsec(tbuf, .msec)
                            End If
                            dgvrowCmt.Cells(0).Value = tbuf
                            dgvrowCmt.Cells(1).Value = CInt(.chid)
                            dgvrowCmt.Cells(2).Value = .dat

                            ' i is reset for each comment. A comment with no matching record shows
                            ' index 0, and its ridx is left unchanged.
                            i = 0
                            For nn = 0 To fDispRec.Length - 1
                                ' The time must be at or after the comment time to the second.
                                ' When reccyc is 1, the msec must also be equal. A record that
                                ' passes the time test but has a different msec is skipped, and
                                ' the scan goes on to later records.
                                If DateDiff(DateInterval.Second, .rectime, fDispRec(nn).rectime) >= 0 Then
                                    mode = 0
                                    If fLink.reccyc = 1 Then
                                        If .msec <> fDispRec(nn).msec Then
                                            mode = -1
                                        End If
                                    End If
                                    If mode = 0 Then
                                        i = nn
                                        fDispRec(i).flgCmt = 1
                                        .ridx = i
                                        Exit For
                                    End If
                                End If
                            Next
                            dgvrowCmt.Cells(3).Value = i
                            ' Rows with flg other than 1 are skipped, so grid row numbers and
                            ' array indexes can differ. Example: with flags 0 and 1, the single
                            ' row has Tag 1.
                            dgvrowCmt.Tag = e
                        End With
                        dgvrowCmt.Height = 20
                        ' The row starts at 20 pixels and is then rescaled by AutoScaleCalHeight
                        ' with staticASFactor, which the alarm and event rows above do not do.
                        dgvrowCmt.Height = AutoScaleCalHeight(dgvrowCmt.Height, staticASFactor)
                        .DgvCmt.Rows.Add(dgvrowCmt)
                        dgvrowCmt.Dispose()
                    End If
                Next
            Catch ex As Exception
                MsgBoxEx(Me, ex.Message, MsgBoxStyle.Critical, "")
            End Try
        End With
    End Sub

    ''' <summary>
    ''' Builds one DgvSing row per signature slot. Slots come from fSecMMng when rectyp is 1 and
    ''' from fSecSMng otherwise. The two loops are identical apart from that source.
    ''' </summary>
    Private Sub DispSingData()
        Dim m As Integer

        DgvSing.Rows.Clear()
        Try
            If fLink.rectyp = 1 Then
                For m = 0 To fSecMMng.sig.Length - 1

                    Dim rw As New DataGridViewRow
                    rw.CreateCells(DgvSing)

                    ' The first cell is the SignPrintTable(1) label followed by the 1-based slot
                    ' number, so slot m = 0 shows as "...1".
                    rw.Cells(0).Value = SignPrintTable(1) & CStr(m + 1)

                    With fSecMMng.sig(m)
                        rw.Cells(1).Value = SignStsTable(.sinsts)
                        ' A status of 0 leaves the user, option, time and message cells blank. Any
                        ' other status fills them from the byte fields.
                        If fSecMMng.sig(m).sinsts <> 0 Then
                            rw.Cells(2).Value = SetByteToStr(.user)
                            rw.Cells(3).Value = SetByteToStr(.optchar)
                            Dim do_result As Date
                            ' sintime is turned into a Date, formatted as a string and parsed
                            ' back. If TryParse fails, the time cell stays empty while the other
                            ' cells are still filled.
                            If Date.TryParse(CStr(FromUnixTime(.sintime)), do_result) = True Then
                                rw.Cells(4).Value = DateFmtConv(do_result, Me.DateFmt, 0)
                            End If
                            rw.Cells(5).Value = SetByteToStr(.msg)
                        Else
                            rw.Cells(2).Value = ""
                            rw.Cells(3).Value = ""
                            rw.Cells(4).Value = ""
                            rw.Cells(5).Value = ""
                        End If
                    End With

                    rw.Height = 20
                    rw.Height = AutoScaleCalHeight(rw.Height, staticASFactor)

                    DgvSing.Rows.Add(rw)

                    rw.Dispose()

                Next

            Else
                ' Same row layout as the rectyp 1 branch, read from fSecSMng.
                For m = 0 To fSecSMng.sig.Length - 1

                    Dim rw As New DataGridViewRow
                    rw.CreateCells(DgvSing)

                    rw.Cells(0).Value = SignPrintTable(1) & CStr(m + 1)

                    With fSecSMng.sig(m)
                        rw.Cells(1).Value = SignStsTable(.sinsts)
                        If .sinsts <> 0 Then
                            rw.Cells(2).Value = SetByteToStr(.user)
                            rw.Cells(3).Value = SetByteToStr(.optchar)
                            Dim do_result As Date
                            If Date.TryParse(CStr(FromUnixTime(.sintime)), do_result) = True Then
                                rw.Cells(4).Value = DateFmtConv(do_result, Me.DateFmt, 0)
                            End If
                            rw.Cells(5).Value = SetByteToStr(.msg)
                        Else
                            rw.Cells(2).Value = ""
                            rw.Cells(3).Value = ""
                            rw.Cells(4).Value = ""
                            rw.Cells(5).Value = ""
                        End If
                    End With

                    rw.Height = 20
                    rw.Height = AutoScaleCalHeight(rw.Height, staticASFactor)

                    DgvSing.Rows.Add(rw)

                    rw.Dispose()

                Next

            End If
        Catch ex As Exception
            MsgBoxEx(Me, ex.Message, MsgBoxStyle.Critical, "")
        End Try

    End Sub
    ''' <summary>
    ''' Builds tagdat for 6 groups of 12 slots. In each group, usable channels are packed to the
    ''' front in slot order. A channel is usable when its number is 1 to 48 and its rectyp is not 0.
    ''' The method also places and shows the group radio buttons, then copies tagdat to scaledat,
    ''' which resets any scale order chosen with BtnSclCH.
    ''' </summary>
    Private Sub SetGrpData()
        Dim i, j, n, chno, cnt As Integer
        Dim dspcnt As Integer = 0

        For i = 0 To 5
            For j = 0 To 11
                ' idx stays at slot position + 1 and is never moved by the packing below.
                ' BtnSclCH_Click depends on this when it uses idx - 1 to index tagdat.
                tagdat(i, j).idx = j + 1
                ' sts 2 marks an unused slot. Used slots get 0 under CommonScale and 1 otherwise,
                ' and SetScaleObject only counts sts 1.
                tagdat(i, j).sts = 2
                tagdat(i, j).ch = 0
                tagdat(i, j).no = -1
            Next
        Next
        Try
            For i = 0 To 5

                cnt = 0
                For j = 0 To 11
                    If fLink.rectyp = 2 Then
                        ' When rectyp is 2, only groups below GrpCnt get channels, and all of them
                        ' read the single fSubTrd.grp. Later groups keep the unused defaults.
                        If i > GrpCnt - 1 Then
                            chno = 0
                        Else
                            chno = fSubTrd.grp.chno(j)
                        End If
                    Else
                        chno = fMainTrd.grp(i).chno(j)
                    End If
                    If 1 <= chno And chno <= 48 Then
                        If fLink.rectyp = 2 Then
                            ' Under rectyp 2, the record type is read by slot position j. Under
                            ' rectyp 1, it is read by channel number.
                            n = fSubTrd.ch(j).rectyp
                        Else
                            n = fMainTrd.ch(chno - 1).rectyp
                        End If
                        If n <> 0 Then
                            tagdat(i, cnt).ch = chno
                            tagdat(i, cnt).no = fLink.grp(i).ch(j).mno
                            If CommonScale Then
                                tagdat(i, cnt).sts = 0
                            Else
                                tagdat(i, cnt).sts = 1
                            End If
                            ' cnt is the next free slot in the packed group. Example: if only
                            ' slots 3 and 7 hold usable channels, they land in slots 0 and 1.
                            cnt = cnt + 1
                        End If
                    End If
                Next
                ' Group 0's button is always shown at the left edge. Later buttons are shown only
                ' for rectyp 1 groups whose flg is 1. Each is placed one button width plus 1 pixel
                ' further right, with 2 pixels of offset. Example: if group 2 is the second shown,
                ' its Left is (Width + 1) + 2.
                If i = 0 Then
                    RadioGrp(i).Left = 0
                    RadioGrp(i).Visible = True
                    dspcnt = dspcnt + 1
                Else
                    If fLink.rectyp = 1 Then
                        If fMainTrd.grp(i).flg = 1 Then
                            RadioGrp(i).Left = (dspcnt * (RadioGrp(0).Width + 1)) + 2
                            RadioGrp(i).Visible = True
                            dspcnt = dspcnt + 1
                        End If
                    End If
                End If
            Next

        Catch ex As Exception
            MsgBoxEx(Me, ex.Message, MsgBoxStyle.Critical, "")
        End Try
        For i = 0 To 5
            For j = 0 To 11
                scaledat(i, j) = tagdat(i, j)
            Next
        Next

    End Sub
    ''' <summary>
    ''' When CommonScale is on, builds comscldat from tagdat. It keeps one entry per distinct
    ''' combination of no, display range and unit within each group, so channels that share a scale
    ''' get a single scale.
    ''' </summary>
    Private Sub SetCmmData()

        If CommonScale = True Then

            Dim i, j, n, no, k As Integer
            Dim Hi, Low As Decimal
            Dim chk As Boolean

            For i = 0 To 5
                For j = 0 To 11
                    comscldat(i, j).sts = 2
                    ' &HFF marks an empty entry. Filled entries store the zero-based channel index
                    ' in ch, unlike tagdat, which stores the 1-based number.
                    comscldat(i, j).ch = &HFF
                Next
            Next
            For i = 0 To 5
                For j = 0 To 11
                    ' Unused slots have ch 0, so no becomes -1 and the range test skips them.
                    no = tagdat(i, j).ch - 1
                    k = tagdat(i, j).idx - 1
                    If 0 <= no And no <= 48 Then
                        If 0 <= no And no <= 48 Then
                            chk = False
                            Low = GetDspRngLo(no)
                            Hi = GetDspRngHi(no, Low)
                            ' comscldat(i, j) is still empty during this scan, so in effect only
                            ' earlier slots of the same group are compared. Example: if slots 0
                            ' and 1 share no, Low, Hi and unit, only slot 0 gets sts 1.
                            For n = 0 To j
                                If comscldat(i, n).ch <> &HFF And comscldat(i, n).no = tagdat(i, j).no Then
                                    If Low = comscldat(i, n).Low And Hi = comscldat(i, n).Hi And fLink.ch(no).unit = comscldat(i, n).unit Then
                                        chk = True
                                    End If
                                End If
                                If chk Then
                                    Exit For
                                End If
                            Next
                            If chk = False Then
                                comscldat(i, j).sts = 1
                                comscldat(i, j).ch = no
                                comscldat(i, j).no = tagdat(i, j).no
                                comscldat(i, j).unit = fLink.ch(no).unit
                                comscldat(i, j).Hi = Hi
                                comscldat(i, j).Low = Low
                            End If

                        End If
                    End If
                Next
            Next
        End If

    End Sub
    ''' <summary>
    ''' Switches the current group to the button that raised the event. It checks that button and
    ''' colours it orange, clears the others, and sets CurGrp. Then it rebuilds the scale buttons,
    ''' redraws, refreshes the cursor row and the time-series grid, and shows only the DgvInst
    ''' columns of channels in the new group.
    ''' </summary>
    Private Sub RadioGrp_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)


        Dim i, j As Integer
        Dim flg As Boolean

        ' ***** グループタブ切り替え *****
        For i = 0 To Me.RadioGrp.Length - 1
            With Me.RadioGrp(i)
                If .Equals(sender) Then
                    .Checked = True
                    .BackColor = Color.Orange
                    ' CurGrp has to be set before SetScaleObject and the draw calls below, because
                    ' they all read the group tables at CurGrp.
                    CurGrp = i
                Else
                    .Checked = False
                    .BackColor = SystemColors.Control
                End If
            End With
        Next

        ' ***** スケールチャンネル設定ボタン再設定 *****
        SetScaleObject()

        Me.Refresh()
        DrawPicScale()
        DrawPicGraph()

        dgvCurRowAdd()

        ' ***** 時系列データ (Data grid) 再表示 *****
        DispCursolData()


        ' ***** 切り替えグループにチャンネルが存在するカラムはすべて表示 *****
        For i = 0 To fLink.ch.Length - 1
            With fLink.ch(i)
                If .typ <> 0 Then
                    flg = False
                    For j = 0 To 11
                        ' Compares against the 1-based channel number i + 1 stored in tagdat.
                        If tagdat(CurGrp, j).ch = i + 1 Then
                            flg = True
                        End If
                    Next
                    ' Each channel has two DgvInst columns: ridx*2+1 for its first value and, for
                    ' typ 1 only, ridx*2+2 for its second. Example: ridx 2 uses columns 5 and 6.
                    DgvInst.Columns(.ridx * 2 + 1).Visible = flg
                    If .typ = 1 Then
                        DgvInst.Columns(.ridx * 2 + 2).Visible = flg
                    End If
                End If
            End With
        Next

    End Sub

    ''' <summary>
    ''' Moves the clicked channel's scale to the front of scaledat for the current group. The
    ''' button's Tag holds the tagdat idx, so Tag - 1 is its slot. The other slots follow in their
    ''' tagdat order. Example: Tag 3 gives l = 2, so the order becomes slot 2, 0, 1, 3, ..., 11.
    ''' </summary>
    Private Sub BtnSclCH_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim i, j, l As Integer
        Dim ch As Integer

        For i = 0 To BtnSclCH.Length - 1
            If BtnSclCH(i).Equals(sender) Then
                ch = 0
                l = CInt(Val(BtnSclCH(i).Tag) - 1)
                scaledat(CurGrp, ch) = tagdat(CurGrp, l)
                ch = ch + 1
                For j = 0 To 11
                    If j <> l Then
                        scaledat(CurGrp, ch) = tagdat(CurGrp, j)
                        ch = ch + 1
                    End If
                Next
                SetScaleObject()
                DrawPicScale()
                DrawPicGraph()
                Exit For
            End If
        Next


    End Sub

    ''' <summary>
    ''' Counts the scales of the current group and shows one BtnSclCH button per scaledat entry with
    ''' sts 1, coloured and labelled from its channel. It then sizes PnlScale to hold ScaleCnt
    ''' scales of CH_WID each. Under CommonScale the scaledat entries have sts 0, so no buttons
    ''' appear and ScaleCnt comes from comscldat alone.
    ''' </summary>
    Private Sub SetScaleObject()
        Dim i, j, l As Integer

        ScaleCnt = 0
        For i = 0 To 11
            If scaledat(CurGrp, i).sts = 1 Then
                ScaleCnt += 1
            End If
            BtnSclCH(i).Visible = False
        Next
        If CommonScale Then
            For i = 0 To 11
                If comscldat(CurGrp, i).sts = 1 Then
                    ScaleCnt += 1
                End If
            Next
        End If

        Try
            j = 0
            For i = 0 To 11
                If scaledat(CurGrp, i).sts = 1 Then
                    l = CInt(scaledat(CurGrp, i).ch - 1)
                    With BtnSclCH(j)
                        .Tag = scaledat(CurGrp, i).idx
                        .Text = GeneralTbl(0) & (l + 1).ToString("00")
                        .ForeColor = fLink.ch(l).textcl
                        .BackColor = fLink.ch(l).cl
                        ToolTip1.SetToolTip(BtnSclCH(j), fLink.ch(l).tagno)
                        ' Buttons fill from right to left, so the first scaledat entry sits
                        ' rightmost. Example: with ScaleCnt 3, j = 0, 1 and 2 get Left values of
                        ' 2, 1 and 0 times CH_WID before scaling.
                        .Left = AutoScaleCalWidth(CH_WID * (ScaleCnt - j - 1), staticASFactor)
                        .Visible = True
                    End With
                    j = j + 1
                End If
            Next
        Catch ex As Exception
            MsgBoxEx(Me, ex.Message, MsgBoxStyle.Critical, "")
        End Try

        PnlScale.Width = AutoScaleCalHeight((CH_WID * ScaleCnt), staticASFactor)
        ContainerResize()
    End Sub

    ''' <summary>
    ''' Shows page SelectedIndex of fDispRec in DgvInst, starting at record SelectedIndex *
    ''' INST_MAX. Every grid row from the first one past RecCnt is hidden. The fixed loop of 1000
    ''' rows means DgvInst must hold at least 1000 rows.
    ''' </summary>
    Private Sub ComboPage_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboPage.SelectedIndexChanged
        Dim i, j, n As Integer

        Dim p0 As Integer
        Dim tbuf As String


        ' ***** ページ表示 *****
        p0 = ComboPage.SelectedIndex * INST_MAX

        DgvInst.SuspendLayout()
        Try
            ' ***** ページ内に有効なデータが無いかまたはページが終了する場合終了 *****
            For i = 0 To 999
                n = p0 + i
                ' Example: with INST_MAX 1000, RecCnt 2500 and page 2, p0 is 2000. Rows 0 to 499
                ' are filled, and rows 500 to 999 are hidden.
                If n >= RecCnt Then     '    インデックスが有効データ領域を超えたら終了
                    For j = i To 999    '    表示材料類クリア
                        DgvInst.Rows(j).Visible = False
                    Next
                    Exit For
                Else
                    tbuf = DateFmtConv(fDispRec(n).rectime, DateFmt, 0)
                    If fLink.reccyc = 1 Then
                        tbuf = DateFmtAddMsec(tbuf, fDispRec(n).msec)
                    End If
                    DgvInst.Item(0, i).Value = tbuf
                    For j = 0 To fLink.ch.Length - 1
                        With fLink.ch(j)
                            If .typ <> 0 Then
                                DgvInst.Item(.ridx * 2 + 1, i).Value = ChDatCnvDigi(fDispRec(n).dat(.ridx, 0), .dpt, fLink.ch(j))
                                If .typ = 1 Then
                                    ' Only typ 1 channels have a second value, dat(ridx, 1), which
                                    ' is written to the column after the first.
                                    DgvInst.Item(.ridx * 2 + 2, i).Value = ChDatCnvDigi(fDispRec(n).dat(.ridx, 1), .dpt, fLink.ch(j))
                                End If
                            End If
                        End With

                    Next
                    DgvInst.Rows(i).Visible = True
                End If

            Next

        Catch ex As Exception
            MsgBoxEx(Me, ex.Message, MsgBoxStyle.Critical, "")
        End Try
        ' Paired with SuspendLayout above. It is outside the Try, so it still runs after an
        ' exception.
        DgvInst.ResumeLayout()

    End Sub

    ''' <summary>
    ''' Applies one of five panel arrangements. SplitEvt is moved into SplitContainer2.Panel2 for
    ''' layouts 1 and 3 to 5, and into SplitContainer4.Panel2 for layout 2. Splitter positions are
    ''' set as fractions of the form size. Any exception, such as a splitter distance outside the
    ''' allowed range, is discarded without a message.
    ''' </summary>
    Public Sub PanelLayoutChange(ByVal no As Integer)
        Try
            Me.LayoutNo = no
            Select Case Me.LayoutNo
                Case 1
                    Me.SplitContainer4.Panel2Collapsed = True
                    Me.SplitContainer1.Panel2Collapsed = False
                    Me.SplitContainer2.Panel2.Controls.Add(Me.SplitEvt)
                    Me.SplitContainer2.Panel1Collapsed = Not Me.InstVisible
                    Me.SplitContainer2.Panel2Collapsed = Not Me.EvtVisible
                    Me.SplitContainer1.Orientation = Orientation.Horizontal
                    Me.SplitContainer2.Orientation = Orientation.Horizontal
                    ' Example: with a form height of 800, layout 1 puts the first splitter at 400
                    ' and the second at 200.
                    Me.SplitContainer1.SplitterDistance = CInt(Me.Height / 2)
                    Me.SplitContainer2.SplitterDistance = CInt(Me.Height / 4)
                Case 2
                    Me.SplitContainer2.Panel2Collapsed = True
                    ' Adding SplitEvt to this panel takes it out of SplitContainer2, so in layout
                    ' 2 the event panel sits beside the area in SplitContainer4 rather than under
                    ' the instantaneous grid.
                    Me.SplitContainer4.Panel2.Controls.Add(Me.SplitEvt)
                    Me.SplitContainer2.Panel1Collapsed = Not Me.InstVisible
                    Me.SplitContainer1.Panel2Collapsed = Not Me.InstVisible
                    Me.SplitContainer4.Panel2Collapsed = Not Me.EvtVisible
                    Me.SplitContainer4.Orientation = Orientation.Vertical

                    Me.SplitContainer1.Orientation = Orientation.Horizontal

                    Me.SplitContainer1.SplitterDistance = CInt(Me.Height * 2 / 3)
                    Me.SplitContainer4.SplitterDistance = CInt(Me.Width / 2)
                Case 3
                    Me.SplitContainer4.Panel2Collapsed = True
                    Me.SplitContainer1.Panel2Collapsed = False
                    Me.SplitContainer2.Panel2.Controls.Add(Me.SplitEvt)
                    Me.SplitContainer2.Panel1Collapsed = Not Me.InstVisible
                    Me.SplitContainer2.Panel2Collapsed = Not Me.EvtVisible

                    Me.SplitContainer1.Orientation = Orientation.Vertical
                    Me.SplitContainer2.Orientation = Orientation.Vertical

                    Me.SplitContainer1.SplitterDistance = CInt(Me.Width / 2)
                    Me.SplitContainer2.SplitterDistance = CInt(Me.Width / 4)
                Case 4
                    Me.SplitContainer4.Panel2Collapsed = True
                    Me.SplitContainer1.Panel2Collapsed = False
                    Me.SplitContainer2.Panel2.Controls.Add(Me.SplitEvt)
                    Me.SplitContainer2.Panel1Collapsed = Not Me.InstVisible
                    Me.SplitContainer2.Panel2Collapsed = Not Me.EvtVisible

                    Me.SplitContainer1.Orientation = Orientation.Horizontal
                    Me.SplitContainer2.Orientation = Orientation.Vertical

                    Me.SplitContainer1.SplitterDistance = CInt(Me.Height * 2 / 3)
                    Me.SplitContainer2.SplitterDistance = CInt(Me.Width / 2)
                Case 5
                    Me.SplitContainer4.Panel2Collapsed = True
                    Me.SplitContainer1.Panel2Collapsed = False
                    Me.SplitContainer2.Panel2.Controls.Add(Me.SplitEvt)
                    Me.SplitContainer2.Panel1Collapsed = Not Me.InstVisible
                    Me.SplitContainer2.Panel2Collapsed = Not Me.EvtVisible

                    Me.SplitContainer1.Orientation = Orientation.Vertical
                    Me.SplitContainer2.Orientation = Orientation.Horizontal

                    Me.SplitContainer1.SplitterDistance = CInt(Me.Width * 2 / 3)
                    Me.SplitContainer2.SplitterDistance = CInt(Me.Height / 2)
            End Select
            ' When both side panels are hidden, both containers that may hold them are collapsed,
            ' whatever the layout.
            If Me.InstVisible = False And Me.EvtVisible = False Then
                Me.SplitContainer4.Panel2Collapsed = True
                Me.SplitContainer1.Panel2Collapsed = True
            Else
                Me.Refresh()
            End If

        Catch ex As Exception

        End Try
    End Sub

    Private Sub BtnCloseInst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCloseInst.Click
        Me.SplitInst_VisibleChanged(False)
    End Sub
    Private Sub BtnCloseEvt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCloseEvt.Click
        Me.SplitEvt_VisibleChanged(False)
    End Sub

    ''' <summary>
    ''' Records whether the instantaneous panel is shown and collapses the panels to match LayoutNo.
    ''' In layouts 1 and 3 to 5, both side panels share SplitContainer1.Panel2 through
    ''' SplitContainer2, so that area collapses only when both are hidden. In layout 2, the panel
    ''' alone owns SplitContainer1.Panel2.
    ''' </summary>
    Public Sub SplitInst_VisibleChanged(ByVal bval As Boolean)
        Me.InstVisible = bval
        Select Case Me.LayoutNo
            Case 1, 3, 4, 5
                If Me.InstVisible = False And Me.EvtVisible = False Then
                    Me.SplitContainer1.Panel2Collapsed = True
                Else
                    If Me.InstVisible = True Or Me.EvtVisible = True Then
                        Me.SplitContainer1.Panel2Collapsed = False
                        Me.SplitContainer2.Panel1Collapsed = Not Me.InstVisible
                        Me.SplitContainer2.Panel2Collapsed = Not Me.EvtVisible
                    End If
                End If
            Case 2
                Me.SplitContainer1.Panel2Collapsed = Not Me.InstVisible
        End Select


    End Sub
    ''' <summary>
    ''' Same as SplitInst_VisibleChanged, but for the event panel. In layout 2, this panel lives in
    ''' SplitContainer4.Panel2.
    ''' </summary>
    Public Sub SplitEvt_VisibleChanged(ByVal bval As Boolean)
        Me.EvtVisible = bval
        Select Case Me.LayoutNo
            Case 1, 3, 4, 5
                If Me.InstVisible = False And Me.EvtVisible = False Then
                    Me.SplitContainer1.Panel2Collapsed = True
                Else
                    If Me.InstVisible = True Or Me.EvtVisible = True Then
                        Me.SplitContainer1.Panel2Collapsed = False
                        Me.SplitContainer2.Panel1Collapsed = Not Me.InstVisible
                        Me.SplitContainer2.Panel2Collapsed = Not Me.EvtVisible
                    End If
                End If
            Case 2
                Me.SplitContainer4.Panel2Collapsed = Not Me.EvtVisible
        End Select

    End Sub

    Private Sub SBarX_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SBarX.ValueChanged
        DrawPicScale()
        DrawPicGraph()
    End Sub

    Private Sub SBarY_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SBarY.ValueChanged
        DrawPicScale()
        DrawPicGraph()
    End Sub

    ''' <summary>
    ''' Sets the zoom mode. xno 0, 1 and 3 become zoomX with ZoomSel 0. xno 2 clears the touch
    ''' points, selects ZoomSel 1 and unchecks the main form's hand button. The default -1 leaves
    ''' the horizontal zoom alone and resets the vertical scroll bar to match zoomY. Every call ends
    ''' with a redraw.
    ''' </summary>
    Public Sub ChangeZoom(Optional ByVal xno As Integer = -1)
        Dim yno As Integer
        Select Case xno
            Case 0
                Me.zoomX = xno
                Me.ZoomSel = 0

            Case 1
                Me.zoomX = xno
                Me.ZoomSel = 0

            Case 2
                Me.TouchX1 = 0
                Me.TouchX2 = 0
                Me.ZoomSel = 1
                Me.flgTouch = False
                My.Forms.FormMain.TsbDispHand.Checked = Me.flgTouch


            Case 3
                Me.zoomX = xno
                Me.ZoomSel = 0
        End Select

        If xno = -1 Then
            ' zoomY 0.1, 0.25, 0.5 and 0.75 give SBarY maxima of 18, 15, 10 and 5. Any other zoomY
            ' leaves yno at 0, so the scroll bar gets no range.
            Select Case Me.zoomY
                Case Is = 0.1F
                    yno = 18
                Case 0.25
                    yno = 5 * 3
                Case 0.5
                    yno = 5 * 2
                Case 0.75
                    yno = 5
                Case Else
            End Select
            Me.SBarY.Value = 0
            Me.SBarY.Maximum = yno
        End If


        Me.DrawPicScale()
        Me.DrawPicGraph()

    End Sub

    ''' <summary>
    ''' Clamps the requested rate to the range 0.1 through records per graph pixel, truncated to one
    ''' decimal. It stores the result in zoomRate, redraws the graph and returns the rate it
    ''' applied.
    ''' </summary>
    Public Function ManualZoomChange(ByVal rate As Single) As Single
        Dim max As Single

        ' Example: with RecCnt 5000 and a width of 1000, max is 5.0, so a request of 7 becomes
        ' 5.0. With RecCnt 50, 0.05 truncates to 0.0.
        max = CSng(Fix(CSng(Me.RecCnt / Me.PicGraph.Width) * 10.0)) / 10
        max = CSng(Format(max, "#0.0"))

        ' Max runs last, so the rate stays at least 0.1 also when the record is shorter than a
        ' tenth of the graph width.
        rate = System.Math.Min(max, rate)
        rate = CSng(System.Math.Max(0.1, rate))
        Me.zoomRate = rate

        Me.DrawPicGraph()

        Return Me.zoomRate
    End Function
End Class
