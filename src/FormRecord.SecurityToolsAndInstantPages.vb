' Updates the parent FormMain's signature menu items and toolbar buttons from the form's signing
' state, adds per-channel value columns to an instant-value grid, and works out how many printed
' pages an instant-value report needs. The signing routine reads SecMode and the three-element
' SecSing array. It picks the signature record by fLink.rectyp. The grid routine walks the current
' group's twelve channel slots through fLink.ch. The page count combines checkInstColumn,
' columnNum, checkInstFontSize and the records in fDispRec.
Option Explicit On

Imports System.Data.OleDb

Partial Public Class FormRecord
    Inherits System.Windows.Forms.Form

    Private Structure stIconInf
        Dim idx As Integer
        Dim x As Single
        Dim y As Single
        Dim w As Single
        Dim h As Single
        Dim buf As String
    End Structure

    ''' <summary>
    ''' Every control is reached through CType(Me.ParentForm, FormMain), so the form must be hosted
    ''' in a FormMain before this runs; with no parent the member access throws. The three signature
    ''' slots follow one pattern. SecSing(i) = 0 means not yet signed, so the menu item and toolbar
    ''' button stay usable and the caption is just SignPrintTable(1) plus the slot number. Any other
    ''' value disables both and appends SignStsTable(SecSing(i)) and the signing time, so SecSing
    ''' values must be valid indexes into SignStsTable.
    ''' </summary>
    Public Sub SecurityToolEnabled()

        If (SecMode) Then
            CType(Me.ParentForm, FormMain).MenuSec.Enabled = True
            'SignNo1
            If (SecSing(0) = 0) Then    'まだ署名されていない
                CType(Me.ParentForm, FormMain).MenuSecSin1.Enabled = True
                CType(Me.ParentForm, FormMain).TsbSing1.Enabled = True
                CType(Me.ParentForm, FormMain).MenuSecSin1.Text = PublicDefine.SignPrintTable(1) & "1"
            Else
                CType(Me.ParentForm, FormMain).MenuSecSin1.Enabled = False
                CType(Me.ParentForm, FormMain).TsbSing1.Enabled = False
                ' The signing time is kept as Unix seconds. rectyp 1 takes it from fSecMMng and
                ' any other rectyp from fSecSMng. FromUnixTime and DateFmtConv then turn it into
                ' the DateFmt display format.
                Dim uTim As Long
                If (fLink.rectyp = 1) Then
                    uTim = fSecMMng.sig(0).sintime
                Else
                    uTim = fSecSMng.sig(0).sintime
                End If
                Dim dDt As DateTime = PublicModule.FromUnixTime(uTim)
                CType(Me.ParentForm, FormMain).MenuSecSin1.Text = PublicDefine.SignPrintTable(1) & "1" _
                                                                & Space(1) & PublicDefine.SignStsTable(SecSing(0)) _
                                                                & Space(1) & PublicModule.DateFmtConv(dDt, DateFmt, 0)
            End If
            'SignNo2
            If (SecSing(1) = 0) Then    'まだ署名されていない
                CType(Me.ParentForm, FormMain).MenuSecSin2.Enabled = True
                CType(Me.ParentForm, FormMain).TsbSing2.Enabled = True
                CType(Me.ParentForm, FormMain).MenuSecSin2.Text = PublicDefine.SignPrintTable(1) & "2"
            Else
                CType(Me.ParentForm, FormMain).MenuSecSin2.Enabled = False
                CType(Me.ParentForm, FormMain).TsbSing2.Enabled = False
                Dim uTim As Long
                If (fLink.rectyp = 1) Then
                    uTim = fSecMMng.sig(1).sintime
                Else
                    uTim = fSecSMng.sig(1).sintime
                End If
                Dim dDt As DateTime = PublicModule.FromUnixTime(uTim)
                CType(Me.ParentForm, FormMain).MenuSecSin2.Text = PublicDefine.SignPrintTable(1) & "2" _
                                                                & Space(1) & PublicDefine.SignStsTable(SecSing(1)) _
                                                                & Space(1) & PublicModule.DateFmtConv(dDt, DateFmt, 0)
            End If
            If (SecSing(2) = 0) Then    'まだ署名されていない
                CType(Me.ParentForm, FormMain).MenuSecSin3.Enabled = True
                CType(Me.ParentForm, FormMain).TsbSing3.Enabled = True
                CType(Me.ParentForm, FormMain).MenuSecSin3.Text = PublicDefine.SignPrintTable(1) & "3"
            Else
                CType(Me.ParentForm, FormMain).MenuSecSin3.Enabled = False
                CType(Me.ParentForm, FormMain).TsbSing3.Enabled = False
                Dim uTim As Long
                If (fLink.rectyp = 1) Then
                    uTim = fSecMMng.sig(2).sintime
                Else
                    uTim = fSecSMng.sig(2).sintime
                End If
                Dim dDt As DateTime = PublicModule.FromUnixTime(uTim)
                CType(Me.ParentForm, FormMain).MenuSecSin3.Text = PublicDefine.SignPrintTable(1) & "3" _
                                                                & Space(1) & PublicDefine.SignStsTable(SecSing(2)) _
                                                                & Space(1) & PublicModule.DateFmtConv(dDt, DateFmt, 0)
            End If
            '署名ログ
            CType(Me.ParentForm, FormMain).MenuSecLog.Enabled = True
            CType(Me.ParentForm, FormMain).TsbSecLog.Enabled = True
        Else
            'LCS
            CType(Me.ParentForm, FormMain).MenuSec.Enabled = False
            ' With SecMode off every signing control and the signature log are disabled regardless
            ' of SecSing, and the captions are left unchanged.
            CType(Me.ParentForm, FormMain).MenuSecSin1.Enabled = False
            CType(Me.ParentForm, FormMain).MenuSecSin2.Enabled = False
            CType(Me.ParentForm, FormMain).MenuSecSin3.Enabled = False
            CType(Me.ParentForm, FormMain).TsbSing1.Enabled = False
            CType(Me.ParentForm, FormMain).TsbSing2.Enabled = False
            CType(Me.ParentForm, FormMain).TsbSing3.Enabled = False
            '署名ログ
            CType(Me.ParentForm, FormMain).MenuSecLog.Enabled = False
            CType(Me.ParentForm, FormMain).TsbSecLog.Enabled = False
        End If


    End Sub


    ''' <summary>
    ''' Adds one text column per used channel of the current group, in group-slot order, up to
    ''' twelve. Channel numbers in the group tables are 1-based with 0 for an empty slot, so
    ''' subtracting 1 gives the fLink.ch index, or -1 to skip. Example: a slot holding 5 yields chno
    ''' 4, so fLink.ch(4) is read and the header becomes GeneralTbl(0) &amp; "5" above the label for
    ''' its typ.
    ''' </summary>
    Public Sub dgvInstValueAdd(ByRef dgv As DataGridView)
        Const CH_OF_NONE As Integer = -1
        Dim i, chno As Integer
        Dim sbuf, sHead As String
        sbuf = ""
        sHead = ""
        'Grp構成ch増加（含むOFFなし）
        For i = 0 To 11
            ' For rectyp 2 the channel list comes from the single fSubTrd.grp. A CurGrp past
            ' GrpCnt - 1 is the placeholder group, so every slot becomes CH_OF_NONE and no column
            ' is added. Other rectyp values index fMainTrd.grp by CurGrp directly, so CurGrp must
            ' be in range there.
            If (fLink.rectyp = 2) Then
                If (CurGrp > GrpCnt - 1) Then                           'DUMMY_GRP
                    chno = CH_OF_NONE
                Else
                    chno = fSubTrd.grp.chno(i) - 1
                End If
            Else
                chno = fMainTrd.grp(CurGrp).chno(i) - 1
            End If
            If (chno <> -1) Then
                With fLink.ch(chno)
                    sHead = PublicDefine.GeneralTbl(0) & (chno + 1).ToString
                    ' Only typ 1 to 3 produce a column, using RecTable2(typ - 1) as the second
                    ' header line; any other typ adds no column for that channel.
                    Select Case .typ
                        Case 1                               'RECからのmode設定
                            sbuf = sHead & vbCrLf & PublicDefine.RecTable2(0)
                            AddTextBoxColumn(dgv, sbuf, staticASFactor, 45, True)
                        Case 2
                            sbuf = sHead & vbCrLf & PublicDefine.RecTable2(1)
                            AddTextBoxColumn(dgv, sbuf, staticASFactor, 45, True)
                        Case 3
                            sbuf = sHead & vbCrLf & PublicDefine.RecTable2(2)
                            AddTextBoxColumn(dgv, sbuf, staticASFactor, 45, True)
                    End Select
                End With
            End If
        Next
    End Sub


    ''' <summary>
    ''' Returns horizontal pages times vertical pages. c is the column count from checkInstColumn
    ''' split into pages of columnNum, rounded up. y is the in-range record count split into pages
    ''' of rowNum rows. The printable area is the working page settings' paper size minus margins,
    ''' with width and height swapped in landscape.
    ''' </summary>
    Public Function checkInstPages(ByVal pd As System.Drawing.Printing.PrintDocument, ByVal st As DateTime, ByVal ed As DateTime) As Integer
        Dim c As Integer = CInt(System.Math.Ceiling(checkInstColumn() / columnNum))
        Dim y As Integer = 1
        Dim rowNum As Integer = 0

        Dim pageWidth As Integer
        Dim pageHeight As Integer
        If (pd.DefaultPageSettings.Landscape) Then
            pageWidth = PublicDefine.wkPageSet.PaperSize.Height - PublicDefine.wkPageSet.Margins.Left - PublicDefine.wkPageSet.Margins.Right
            pageHeight = PublicDefine.wkPageSet.PaperSize.Width - PublicDefine.wkPageSet.Margins.Top - PublicDefine.wkPageSet.Margins.Bottom
        Else
            pageWidth = PublicDefine.wkPageSet.PaperSize.Width - PublicDefine.wkPageSet.Margins.Left - PublicDefine.wkPageSet.Margins.Right
            pageHeight = PublicDefine.wkPageSet.PaperSize.Height - PublicDefine.wkPageSet.Margins.Top - PublicDefine.wkPageSet.Margins.Bottom
        End If
        Dim fontSize As Integer  'NSD-A特有の処理（Viewer側）
        Dim wkInt As Integer
        ' Only the font size is used here; the other output is discarded.
        checkInstFontSize(pageWidth, pageHeight, pd.DefaultPageSettings.Landscape, wkInt, fontSize)
        'ヘッダー（日時、機種名、号機名、SN、記録名）の表示
        Dim wkHeight As Integer
        ' wkHeight is the lowest Y a row may reach; rows start below a heading band of 88 + 3 *
        ' fontSize.
        wkHeight = pageHeight - 152
        Dim pageBottom As Integer = pageHeight - wkHeight                 'ページ下部Y座標
        Dim tabSt As Integer = 88 + fontSize * 3           '「No./Time/」部の開始座標

        ' Counts the rows that fit, one fontSize step at a time, but never more rows than fDispRec
        ' has records. Example: pageHeight 1000 and fontSize 20 give wkHeight 848 and a start of
        ' 148. Rows are added while the next one ends at or above 848, so 35 fit when at least 35
        ' records exist.
        For rlp As Integer = 0 To fDispRec.Length - 1
            If (tabSt + fontSize) > wkHeight Then
                Exit For
            End If
            tabSt += fontSize
            rowNum = rowNum + 1
        Next
        '全ての必要行数記録数をカウント（In期間内）
        Dim ss As Integer = 0
        Dim dDt As DateTime
        ' A record counts when rectime is neither before st nor after ed. Both ends are inclusive,
        ' and the comparison is in whole seconds. Example: 80 such records with 35 rows per page
        ' give y = 3, and with c = 2 the result is 6.
        For rlp As Integer = 0 To fDispRec.Length - 1
            dDt = fDispRec(rlp).rectime
            If (DateDiff(DateInterval.Second, st, dDt) >= 0 And (DateDiff(DateInterval.Second, dDt, ed) >= 0)) Then '期間内データ
                ss = ss + 1
            End If
        Next
        ' rowNum is 0 when there are no records or no row fits; y then stays 1.
        If rowNum > 0 Then y = CInt(System.Math.Ceiling(ss / rowNum))

        ' When rows fit but no record falls in the period, y becomes 0 and so does the result.
        Return c * y

    End Function

End Class
