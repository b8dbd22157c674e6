' A dialog that reads a list of records from RecList.mng in fdaDirectory, shows each as a grid row
' of name, memo and dir, lets the user change only the memo, and writes the whole list back when
' OK is pressed. The Load handler fills the RecList array, builds the grid, then adds one row per
' record. CellEndEdit copies each finished memo edit back into RecList, and OK_Button_Click writes
' that array to the file. The scale factor is captured at load before the grid is built, because
' the grid's header and column sizes depend on it.
Option Strict On

Public Class DlgRecoderResistor

    ' フォーム
    Private Const COL_HED_HI As Integer = 40  ' カラムヘッダー行
    Private Const ROW_HI As Integer = 21      ' 高さ通常行
    Private Const SBAR_HI As Integer = 17     ' スクロールバー幅
    ' テキストボックスセル書式
    Private Const dgaL As DataGridViewContentAlignment = DataGridViewContentAlignment.MiddleLeft
    Private Const dgaR As DataGridViewContentAlignment = DataGridViewContentAlignment.MiddleRight
    Private Const dgaC As DataGridViewContentAlignment = DataGridViewContentAlignment.MiddleCenter

    ''
    '' 一覧表
    '' 
    Public dgvRecList As New ClsDgvEx

    ''' <summary>
    ''' Filled from the file at load. Row i of the grid shows RecList(i), and memo edits are written
    ''' straight back into the matching element.
    ''' </summary>
    Private RecList() As stRecList

    ''' <summary>
    ''' Scale factor relative to a 96-DPI design. It is set in the Load handler and must be ready
    ''' before RecList_Initialize sizes the headers and columns.
    ''' </summary>
    Private staticASFactor As SizeF

    Public Sub New()
        ' Set before InitializeComponent so that the form's resources load in the gCulture UI
        ' culture.
        System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(gCulture)
        InitializeComponent()
    End Sub

    ''ダイアログ開き時
    Private Sub DlgRecoderResistor_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Setting 96×96 for a moment makes AutoScaleFactor report the current screen against
            ' 96 DPI. The current dimensions are then put back so the form itself is not rescaled.
            Me.AutoScaleDimensions = New System.Drawing.SizeF(96, 96)
            staticASFactor = Me.AutoScaleFactor
            Me.AutoScaleDimensions = Me.CurrentAutoScaleDimensions
            Dim strPath As String = System.IO.Path.Combine(fdaDirectory, "RecList.mng")
            Dim iFileNo As Integer = FreeFile()
            FileOpen(iFileNo, strPath, OpenMode.Input)
            Try
                ReadFDARecoderFileSub(iFileNo, RecList)
            Finally
                FileClose(iFileNo)
            End Try
            dgvInitialize()
            AddDgvRow()
        Catch ex As System.Exception
            MsgBoxEx(Me, ex.Message, MsgBoxStyle.Critical, "")
            ' If reading or building fails, OK is turned off, so the dialog cannot overwrite
            ' RecList.mng with a list that was never loaded.
            OK_Button.Enabled = False
        End Try
    End Sub

    Private Sub dgvInitialize()
        dgvRecList_Initialize()
    End Sub

    Private Sub dgvRecList_Initialize()
        dgvRecList.Name = "dgvRecList"
        RecList_Initialize(dgvRecList)
        ' Columns 0 and 2 are read-only, so column 1 (memo) is the only cell that can be edited
        ' and the only one CellEndEdit has to handle.
        dgvRecList.Columns(0).ReadOnly = True
        dgvRecList.Columns(2).ReadOnly = True
        dgvRecList.Columns(0).HeaderText = RecListTable(0)
        dgvRecList.Columns(1).HeaderText = RecListTable(1)
        dgvRecList.Columns(2).HeaderText = RecListTable(2)
        With dgvRecList
            .Height = 311
            .Dock = DockStyle.Top
            PnlList.Controls.Add(dgvRecList)

            AddHandler Me.dgvRecList.EditingControlShowing, AddressOf Me.dgvRecList_EditingControlShowing
            AddHandler Me.dgvRecList.CellEndEdit, AddressOf Me.dgvRecList_CellEndEdit
            AddHandler Me.dgvRecList.CellMouseDown, AddressOf Me.dgvRecList_CellMouseDown

        End With
    End Sub

    ''' <summary>
    ''' A right click on a data row selects that one row. Header clicks have row index -1 and are
    ''' skipped.
    ''' </summary>
    Private Sub dgvRecList_CellMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs)
        If e.Button = Windows.Forms.MouseButtons.Right Then
            If e.RowIndex <> -1 AndAlso e.RowIndex <= dgvRecList.Rows.Count Then
                dgvRecList.ClearSelection()
                dgvRecList.Rows(e.RowIndex).Selected = True
            End If
        End If
    End Sub

    Private Sub dgvRecList_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs)
        If TypeOf e.Control Is DataGridViewTextBoxEditingControl Then
            Dim dgv As DataGridView = CType(sender, DataGridView)
            Dim tb As DataGridViewTextBoxEditingControl = CType(e.Control, DataGridViewTextBoxEditingControl)
            ' The editing control can be reused between edits. Removing the handler before adding
            ' it keeps KeyPress from being wired twice.
            RemoveHandler tb.KeyPress, AddressOf dgvRecList_KeyPress
            AddHandler tb.KeyPress, AddressOf dgvRecList_KeyPress
        End If
    End Sub

    Private Sub dgvRecList_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)

        Dim dgt As DataGridViewTextBoxEditingControl = CType(sender, DataGridViewTextBoxEditingControl)
        Dim iLen As Integer = LenB(CStr(e.KeyChar))

        Dim iTextLen As Integer = LenB(dgt.Text)
        ' A key is refused when the LenB total would go above 24. For example, text of 23 plus a
        ' key of 1 gives 24 and is accepted, while a key of 2 gives 25 and is refused. Backspace
        ' and '.' are always accepted.
        If iTextLen + iLen > 24 And e.KeyChar <> ControlChars.Back And e.KeyChar <> "."c Then
            e.Handled = True
        End If

    End Sub

    Private Sub dgvRecList_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        Dim dgv As DataGridView = CType(sender, DataGridView)
        ' The row index is used as the RecList index. This holds because rows are added in array
        ' order and users cannot add or delete rows.
        Dim id As Integer = dgv.CurrentRow.Index
        If Not dgv.CurrentCell.Value Is Nothing Then
            ' An empty cell gives Nothing, which is stored as an empty memo rather than left as
            ' Nothing.
            RecList(id).memo = CStr(dgv.CurrentCell.Value)
        Else
            RecList(id).memo = ""
        End If
    End Sub

    Private Sub RecList_Initialize(ByVal dgvex As DataGridView)
        dgvex.AllowUserToAddRows = False
        dgvex.AllowUserToDeleteRows = False
        dgvex.AllowUserToOrderColumns = False
        dgvex.AllowUserToResizeColumns = False
        dgvex.AllowUserToResizeRows = False
        dgvex.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText

        '列ヘッダーの設定
        dgvex.ColumnHeadersHeight = AutoScaleCalHeight(COL_HED_HI, staticASFactor)
        dgvex.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        '行ヘッダーの設定
        dgvex.RowHeadersVisible = True
        dgvex.RowHeadersWidth = AutoScaleCalWidth(30, staticASFactor)
        dgvex.RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
        With dgvex
            '行ヘッダーの中央寄せ
            .RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            'セル単位での選択
            .SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
            .Size = New Size(510, 300)
            .MultiSelect = False
            .AutoGenerateColumns = False
            .TopLeftHeaderCell.Value = ""
            .TopLeftHeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter

            ' The three columns are name (centred), memo and dir. Their order must match the cell
            ' indexes used in AddDgvRow and the read-only settings.
            DlgAddTextBoxColumn(CType(dgvex, ClsDgvEx), "", dgaC, Me, staticASFactor, 120)

            DlgAddTextBoxColumn(CType(dgvex, ClsDgvEx), "", dgaL, Me, staticASFactor, 240)

            DlgAddTextBoxColumn(CType(dgvex, ClsDgvEx), "", dgaL, Me, staticASFactor, 480)

        End With
    End Sub

    Private Sub AddDgvRow()
        Dim iCnt As Integer
        For iCnt = 0 To RecList.Length - 1
            Dim dgvRow As New System.Windows.Forms.DataGridViewRow
            dgvRow.CreateCells(dgvRecList)
            ' The header text is GeneralTbl(0) followed by a 1-based number padded to two digits.
            ' For example, iCnt 2 gives "03", while the 100th row gives "100".
            dgvRow.HeaderCell.Value = GeneralTbl(0) & Format(iCnt + 1, "00")
            dgvRow.Height = ROW_HI
            dgvRow.Cells(0).Value = RecList(iCnt).name
            dgvRow.Cells(1).Value = RecList(iCnt).memo
            dgvRow.Cells(2).Value = RecList(iCnt).dir
            dgvRecList.Rows.Add(dgvRow)
            dgvRow.Dispose()
        Next
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Try
            Dim strPath As String = System.IO.Path.Combine(fdaDirectory, "RecList.mng")
            Dim iFileNo As Integer = FreeFile()
            ' Output mode replaces the file, and the whole RecList, with its edited memos, is
            ' written back.
            FileOpen(iFileNo, strPath, OpenMode.Output)
            Try
                WriteFDAManageFileSub(iFileNo, RecList)
            Finally
                FileClose(iFileNo)
            End Try
        Catch ex As System.Exception
            MsgBoxEx(Me, ex.Message, MsgBoxStyle.Critical, "")
            ' On a write error the dialog stays open with no DialogResult, so the user can retry
            ' or cancel.
            Return
        End Try
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        ' Memo edits already copied into RecList are dropped, because nothing is written to the
        ' file on this path.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
