' Shows the max, min and average results of the active record window in a grid with a two-row
' merged header, and sends preview or print requests back to that window. Load builds the columns
' from the chkDisplay flags, fills both header rows from a comma-separated localized message, then
' adds one data row per checked channel slot. CellPainting merges header cells using the same
' column order as Load, so chkDisplay must be set before the dialog is shown and kept unchanged
' while it is open. Load reads the active MDI child as a FormRecord without checking its type, so
' that window must be the active child when the dialog opens.
Imports System.Globalization
Imports System.Threading
Imports System.Threading.Thread

Public Class DlgMaxMinAvePrint
    Public stTim As Date
    Public edTim As Date
    ''' <summary>
    ''' Three flags, one each for Max, Min and Ave at indices 0 to 2; only the value 1 shows a
    ''' group, and any other value hides it.
    ''' </summary>
    Public chkDisplay(2) As Integer

    Dim fmt As Integer

    Sub New()
        ' Sets the UI culture before InitializeComponent so the form's localized resources load in
        ' gCulture.
        System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(gCulture)
        InitializeComponent()

        Dim dgv As DataGridView = Me.dgvMaxMinAveList

    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub DlgMinMaxAvePrint_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' ini load
        Try
            Dim xmlDoc As New System.Xml.XmlDocument()
            ' With no resolver set, the document does not fetch external resources while loading.
            xmlDoc.XmlResolver = Nothing
            xmlDoc.Load(PublicDefine.FXML_SETING)
            Dim xmlNode As System.Xml.XmlNode = xmlDoc.SelectSingleNode("/data/fmt")
            ' A missing file, a missing node (a Nothing node throws on InnerText) or non-numeric
            ' text all fall into the Catch, which leaves fmt at 0.
            fmt = CType(xmlNode.InnerText, Integer)
        Catch ex As Exception
            fmt = 0
        End Try

        'ｸﾞﾘｯﾄﾞﾋﾞｭｰ構成
        With Me.dgvMaxMinAveList

            ' ヘッダー定義
            ' Add columns
            .Columns.Add("Ch No.", "Ch No.")
            .Columns.Add("TAG No.", "TAG No.")

            ' Column order is Ch No., TAG No., Max time and value, Min time and value, then Ave
            ' value; with all flags on that gives 7 columns, and with only Ave on it gives 3.
            If chkDisplay(0) = 1 Then           ' Max
                .Columns.Add("MaxTime", "Time")
                .Columns.Add("MaxValue", "Value")
            End If
            If chkDisplay(1) = 1 Then           ' Min
                .Columns.Add("MinTime", "Time")
                .Columns.Add("MinValue", "Value")
            End If
            If chkDisplay(2) = 1 Then           ' Ave
                .Columns.Add("AveValue", "Value")
            End If

            ' グループによる結合
            ' Add 2 rows
            .Rows.Add(2)
            ' Hide row headers
            .RowHeadersVisible = False
            ' Set background color
            .Rows(0).DefaultCellStyle.BackColor = SystemColors.Control
            .Rows(1).DefaultCellStyle.BackColor = SystemColors.Control
            ' Set alignment
            .Rows(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Rows(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            ' Prohibit user from resizing columns
            .AllowUserToResizeColumns = False
            ' Prohibit user from resizing rows
            .AllowUserToResizeRows = False

            ' Set column size
            Dim c As Integer = 0
            ' Widths are set by stepping c through the same conditional order used to add the
            ' columns, so the two blocks must change together.
            .Columns(c).Width = 105                         ' Ch No.
            c += 1
            .Columns(c).Width = 140                         ' TAG No.
            c += 1
            If chkDisplay(0) = 1 Then                       ' Max
                .Columns(c).Width = 120
                c += 1
                .Columns(c).Width = 60
                c += 1
            End If
            If chkDisplay(1) = 1 Then                       ' Min
                .Columns(c).Width = 120
                c += 1
                .Columns(c).Width = 60
                c += 1
            End If
            If chkDisplay(2) = 1 Then                       ' Ave
                .Columns(c).Width = 60
            End If

            ' Set the sort mode for all columns to NotSortable 
            Dim i As Integer
            ' Sorting is turned off so the two header rows stay at rows 0 and 1 above the data.
            For i = 0 To .Columns.Count - 1
                .Columns(i).SortMode = DataGridViewColumnSortMode.NotSortable
            Next i

            Dim msg As String = XmlModule.GetXmlMsg(gCulture, "msg", 56)

            Dim ArrayStr() As String = Nothing

            ' The message must split into at least five items: row 0 uses items 1, 2 and 3 as the
            ' Max, Min and Ave group labels, and row 1 uses item 0 for time columns and item 4 for
            ' value columns.
            ArrayStr = Split(msg, ",")

            'ヘッダー定義            
            c = 0
            ' Both header rows get the same text in the first two columns, and CellPainting merges
            ' each pair into one cell spanning both rows.
            .Item(c, 0).Value = "Ch No."
            .Item(c, 1).Value = "Ch No."
            c += 1
            .Item(c, 0).Value = "TAG No."
            .Item(c, 1).Value = "TAG No."
            c += 1
            If chkDisplay(0) = 1 Then
                .Item(c, 0).Value = ArrayStr(1)
                .Item(c, 1).Value = ArrayStr(0)
                c += 1
                .Item(c, 0).Value = ArrayStr(1)
                .Item(c, 1).Value = ArrayStr(4)
                c += 1
            End If
            If chkDisplay(1) = 1 Then
                .Item(c, 0).Value = ArrayStr(2)
                .Item(c, 1).Value = ArrayStr(0)
                c += 1
                .Item(c, 0).Value = ArrayStr(2)
                .Item(c, 1).Value = ArrayStr(4)
                c += 1
            End If
            If chkDisplay(2) = 1 Then
                .Item(c, 0).Value = ArrayStr(3)
                .Item(c, 1).Value = ArrayStr(4)
            End If

            ' add data
            .Rows.Add(CType(FormMain.ActiveMdiChild, FormRecord).MMAcnt)
            Dim col As Integer = 0
            ' Scans all 12 slots, and each slot with MMAchkCH set to 1 fills the next free row
            ' through col; for example, if only slots 0 and 3 are checked, they fill rows 2 and 3.
            For i = 0 To 11
                If CType(FormMain.ActiveMdiChild, FormRecord).MMAchkCH(i) = 1 Then
                    Dim ch As Integer = CType(FormMain.ActiveMdiChild, FormRecord).MMAchno(i)
                    c = 0
                    ' In VB, + binds tighter than &, so ch + 1 is added before the text is joined;
                    ' channel index 4 shows as "CH5(unit)".
                    .Item(c, 2 + col).Value = "CH" & ch + 1 & "(" & CType(FormMain.ActiveMdiChild, FormRecord).getUnit(ch) & ")"
                    .Item(c, 2 + col).Style.Alignment = DataGridViewContentAlignment.MiddleLeft
                    c += 1
                    .Item(c, 2 + col).Value = CType(FormMain.ActiveMdiChild, FormRecord).getTagno(ch)
                    .Item(c, 2 + col).Style.Alignment = DataGridViewContentAlignment.MiddleLeft
                    c += 1
                    If chkDisplay(0) = 1 Then
                        .Item(c, 2 + col).Value = CType(FormMain.ActiveMdiChild, FormRecord).MMAmaxd(i)
                        .Item(c, 2 + col).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                        c += 1
                        .Item(c, 2 + col).Value = CType(FormMain.ActiveMdiChild, FormRecord).MMAmaxv(i)
                        .Item(c, 2 + col).Style.Alignment = DataGridViewContentAlignment.MiddleRight
                        c += 1
                    End If
                    If chkDisplay(1) = 1 Then
                        .Item(c, 2 + col).Value = CType(FormMain.ActiveMdiChild, FormRecord).MMAmind(i)
                        .Item(c, 2 + col).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                        c += 1
                        .Item(c, 2 + col).Value = CType(FormMain.ActiveMdiChild, FormRecord).MMAminv(i)
                        .Item(c, 2 + col).Style.Alignment = DataGridViewContentAlignment.MiddleRight
                        c += 1
                    End If
                    If chkDisplay(2) = 1 Then
                        .Item(c, 2 + col).Value = CType(FormMain.ActiveMdiChild, FormRecord).MMAavev(i)
                        .Item(c, 2 + col).Style.Alignment = DataGridViewContentAlignment.MiddleRight
                    End If
                    col += 1
                End If
            Next
            ' Clearing the current cell removes the selection highlight from the first cell after
            ' the grid is filled.
            .CurrentCell = Nothing
        End With
    End Sub

    Private Sub dgvMaxMinAveList_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvMaxMinAveList.CellClick
        ' Resetting the current cell on every click and mouse-leave keeps the grid free of
        ' selection highlight, so it reads as a static report.
        dgvMaxMinAveList.CurrentCell = Nothing
    End Sub

    Private Sub dgvMaxMinAveList_CellMouseLeave(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvMaxMinAveList.CellMouseLeave
        dgvMaxMinAveList.CurrentCell = Nothing
    End Sub

    ''' <summary>
    ''' Merges Ch No. and TAG No. vertically across both header rows, and merges each Max or Min
    ''' group label across its time and value columns in row 0; Ave has a single column, so it needs
    ''' no merge.
    ''' </summary>
    Private Sub dgvMaxMinAveList_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles dgvMaxMinAveList.CellPainting

        'セルのイベント処理
        MergeCell(dgvMaxMinAveList, e, New Point(0, 0), New Point(0, 1))
        MergeCell(dgvMaxMinAveList, e, New Point(1, 0), New Point(1, 1))
        Dim c
        ' Starts at 2 because columns 0 and 1 are Ch No. and TAG No.; c then moves by two past the
        ' Max pair when that group is shown.
        c = 2                                   ' データ表示は3番目から

        If chkDisplay(0) = 1 Then
            MergeCell(dgvMaxMinAveList, e, New Point(c, 0), New Point(c + 1, 0))
            c += 2
        End If
        If chkDisplay(1) = 1 Then
            MergeCell(dgvMaxMinAveList, e, New Point(c, 0), New Point(c + 1, 0))
        End If

    End Sub

    Private Sub BtnPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnPreview.Click

        ' Unlike Load, both buttons check the active child and do nothing when it is missing or is
        ' not a FormRecord.
        If FormMain.ActiveMdiChild IsNot Nothing AndAlso TypeOf (FormMain.ActiveMdiChild) Is FormRecord Then
            CType(FormMain.ActiveMdiChild, FormRecord).PrintMinMaxAve(1)
        End If
    End Sub

    Private Sub BtnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnPrint.Click

        If FormMain.ActiveMdiChild IsNot Nothing AndAlso TypeOf (FormMain.ActiveMdiChild) Is FormRecord Then
            ' Printing clears FormMain.previewMode and passes 0, while preview passes 1 and leaves
            ' the flag unchanged.
            FormMain.previewMode = False
            CType(FormMain.ActiveMdiChild, FormRecord).PrintMinMaxAve(0)

        End If
    End Sub

End Class
