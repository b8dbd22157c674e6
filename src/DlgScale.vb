Imports System.Threading

''' <summary>
''' グループのスケール設定ダイアログ (FormRecord.SetRecordScale)
''' PublicDefine.wkLink.grp(gidx) の各チャンネルの個別スケール (man, mLo, mHi) を編集する
''' </summary>
Public Class DlgScale
    ''' <summary>グループ番号</summary>
    Public gidx As Integer
    ''' <summary>グリッド各行のグループ内スロット番号</summary>
    Private rowSlot As New List(Of Integer)

    Public Sub New()
        ' Culture is set first so InitializeComponent loads gCulture resources.
        Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(gCulture)
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' ダイアログがロードされる時: 使用中のスロットごとに1行
    ''' </summary>
    Private Sub DlgScale_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim k As Integer
        With wkLink.grp(gidx)
            For k = 0 To .ch.Length - 1
                Dim cno As Integer = .ch(k).cno
                ' Only slots that hold a recorded channel (1-based cno, channel typ not 0).
                If cno < 1 OrElse cno > wkLink.ch.Length Then Continue For
                Dim c As DispFmtDef.stDispCh = wkLink.ch(cno - 1)
                If c.typ = 0 Then Continue For
                ' A slot without a manual scale shows the channel's range as a starting point.
                Dim man As Boolean = (.ch(k).man = 1)
                Dim lo As Integer = If(man, .ch(k).mLo, c.rngL)
                Dim hi As Integer = If(man, .ch(k).mHi, c.rngH)
                Dim r As Integer = DgvScl.Rows.Add(GeneralTbl(0) & Format(cno, "00"), c.tagno, man, FmtVal(lo, c), FmtVal(hi, c), c.unit)
                rowSlot.Add(k)
                SetRowEditable(r)
            Next
        End With
    End Sub

    ''' <summary>
    ''' Channels with burnout 129 and up keep their ranges (rngL/rngH and so mLo/mHi) as raw
    ''' counts that the scale converts with ChDatCnvDigiInt; the others keep the value times
    ''' 10^dpt. EngVal gives the value times 10^dpt for both.
    ''' </summary>
    Private Function EngVal(ByVal v As Integer, ByVal c As DispFmtDef.stDispCh) As Integer
        If c.burnout < 129 Then Return v
        Return ChDatCnvDigiInt(CShort(Math.Max(Short.MinValue, Math.Min(Short.MaxValue, v))), c.dpt, c)
    End Function

    ''' <summary>Inverse of EngVal (the stored form of a value times 10^dpt).</summary>
    Private Function RawVal(ByVal eng As Integer, ByVal c As DispFmtDef.stDispCh) As Integer
        If c.burnout < 129 Then Return eng
        Dim r As Integer = GetScaleVal(CShort(eng), c)
        ' Unsigned channels (130) keep the 16-bit pattern of a count above 32767.
        If c.burnout = 130 AndAlso r > Short.MaxValue Then r -= 65536
        Return Math.Max(Short.MinValue, Math.Min(Short.MaxValue, r))
    End Function

    ''' <summary>表示文字列 (小数点位置 dpt)</summary>
    Private Function FmtVal(ByVal v As Integer, ByVal c As DispFmtDef.stDispCh) As String
        Return (EngVal(v, c) / (10 ^ c.dpt)).ToString("F" & c.dpt)
    End Function

    ''' <summary>
    ''' Reads a cell as the value times 10^dpt. The value must fit the 16-bit range the file
    ''' stores.
    ''' </summary>
    Private Function ParseVal(ByVal cell As DataGridViewCell, ByVal c As DispFmtDef.stDispCh, ByRef eng As Integer) As Boolean
        Dim d As Decimal
        If Not Decimal.TryParse(CStr(cell.Value), d) Then Return False
        d = Math.Round(d * CDec(10 ^ c.dpt), MidpointRounding.AwayFromZero)
        If d < Short.MinValue OrElse d > Short.MaxValue Then Return False
        eng = CInt(d)
        Return True
    End Function

    ''' <summary>Low/high are editable only while the manual scale is on.</summary>
    Private Sub SetRowEditable(ByVal r As Integer)
        Dim row As DataGridViewRow = DgvScl.Rows(r)
        Dim man As Boolean = CBool(row.Cells(ColMan.Index).Value)
        For Each col As DataGridViewColumn In New DataGridViewColumn() {ColLo, ColHi}
            row.Cells(col.Index).ReadOnly = Not man
            row.Cells(col.Index).Style.ForeColor = If(man, SystemColors.WindowText, SystemColors.GrayText)
        Next
    End Sub

    Private Sub DgvScl_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DgvScl.CellContentClick
        ' The check box is committed on the click so the row switches at once.
        If e.RowIndex >= 0 AndAlso e.ColumnIndex = ColMan.Index Then
            DgvScl.CommitEdit(DataGridViewDataErrorContexts.Commit)
            SetRowEditable(e.RowIndex)
        End If
    End Sub

    ''' <summary>
    ''' [OK]ボタンが押された時: 全行を検査してから wkLink に書き戻す
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        DgvScl.EndEdit()
        Dim n As Integer = rowSlot.Count
        Dim man(n), lo(n), hi(n) As Integer
        Dim r As Integer
        With wkLink.grp(gidx)
            ' Every row is checked first, so a refused OK leaves wkLink as it was.
            For r = 0 To n - 1
                Dim row As DataGridViewRow = DgvScl.Rows(r)
                Dim c As DispFmtDef.stDispCh = wkLink.ch(.ch(rowSlot(r)).cno - 1)
                man(r) = If(CBool(row.Cells(ColMan.Index).Value), 1, 0)
                If man(r) = 1 Then
                    ' A low that is not below the high cannot be drawn (FormRecordData msg 12).
                    If Not ParseVal(row.Cells(ColLo.Index), c, lo(r)) OrElse Not ParseVal(row.Cells(ColHi.Index), c, hi(r)) OrElse lo(r) >= hi(r) Then
                        DgvScl.CurrentCell = row.Cells(ColLo.Index)
                        MsgBoxEx(Me, GetXmlMsg(gCulture, "msg", 12), MsgBoxStyle.Exclamation)
                        Exit Sub
                    End If
                    lo(r) = RawVal(lo(r), c)
                    hi(r) = RawVal(hi(r), c)
                End If
            Next
            For r = 0 To n - 1
                .ch(rowSlot(r)).man = man(r)
                If man(r) = 1 Then
                    .ch(rowSlot(r)).mLo = lo(r)
                    .ch(rowSlot(r)).mHi = hi(r)
                End If
            Next
        End With
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' [キャンセル]ボタンが押された時: wkLink は変更しない
    ''' </summary>
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
