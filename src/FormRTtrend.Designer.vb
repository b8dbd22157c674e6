<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormRTtrend
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormRTtrend))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.SplitBase = New System.Windows.Forms.SplitContainer()
        Me.PicRecSub = New System.Windows.Forms.PictureBox()
        Me.PicRecMain = New System.Windows.Forms.PictureBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.BtnSubRec = New System.Windows.Forms.Button()
        Me.BtnSubStop = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.BtnMainRec = New System.Windows.Forms.Button()
        Me.BtnMainStop = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ComboSpan = New System.Windows.Forms.ComboBox()
        Me.RadioDigi = New System.Windows.Forms.RadioButton()
        Me.RadioGraph = New System.Windows.Forms.RadioButton()
        Me.BtnStart = New System.Windows.Forms.Button()
        Me.BtnStop = New System.Windows.Forms.Button()
        Me.TabGrp = New System.Windows.Forms.TabControl()
        Me.Tp1 = New System.Windows.Forms.TabPage()
        Me.PnlGraph = New System.Windows.Forms.Panel()
        Me.PicIcon = New System.Windows.Forms.PictureBox()
        Me.GrpCur = New System.Windows.Forms.GroupBox()
        Me.DgvCur = New System.Windows.Forms.DataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.Column7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.Column8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column5 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.Column9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column13 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.Column18 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column19 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SBarY = New System.Windows.Forms.VScrollBar()
        Me.PnlTime = New System.Windows.Forms.Panel()
        Me.PicTime = New System.Windows.Forms.PictureBox()
        Me.SBarX = New System.Windows.Forms.HScrollBar()
        Me.PnlScale = New System.Windows.Forms.Panel()
        Me.PicScale = New System.Windows.Forms.PictureBox()
        Me.PicGraph = New System.Windows.Forms.PictureBox()
        Me.Tp2 = New System.Windows.Forms.TabPage()
        Me.GrpDigi = New System.Windows.Forms.GroupBox()
        Me.PnlDigi = New System.Windows.Forms.Panel()
        Me.Tp3 = New System.Windows.Forms.TabPage()
        Me.Tp4 = New System.Windows.Forms.TabPage()
        Me.Tp5 = New System.Windows.Forms.TabPage()
        Me.Tp6 = New System.Windows.Forms.TabPage()
        Me.TpDigital = New System.Windows.Forms.TabPage()
        Me.GrpDigiAll = New System.Windows.Forms.GroupBox()
        Me.PnlDigiAll = New System.Windows.Forms.Panel()
        Me.TpInst = New System.Windows.Forms.TabPage()
        Me.SplitInst = New System.Windows.Forms.SplitContainer()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ComboPage = New System.Windows.Forms.ComboBox()
        Me.BtnUpdate = New System.Windows.Forms.Button()
        Me.LblPage = New System.Windows.Forms.Label()
        Me.DgvInst = New System.Windows.Forms.DataGridView()
        Me.ColumnTime = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.TslSts = New System.Windows.Forms.ToolStripStatusLabel()
        Me.TslCyc = New System.Windows.Forms.ToolStripStatusLabel()
        Me.TslTime = New System.Windows.Forms.ToolStripStatusLabel()
        Me.TslCnt = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.SplitBase.Panel1.SuspendLayout()
        Me.SplitBase.Panel2.SuspendLayout()
        Me.SplitBase.SuspendLayout()
        CType(Me.PicRecSub, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicRecMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabGrp.SuspendLayout()
        Me.Tp1.SuspendLayout()
        Me.PnlGraph.SuspendLayout()
        CType(Me.PicIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GrpCur.SuspendLayout()
        CType(Me.DgvCur, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PnlTime.SuspendLayout()
        CType(Me.PicTime, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PnlScale.SuspendLayout()
        CType(Me.PicScale, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicGraph, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Tp2.SuspendLayout()
        Me.GrpDigi.SuspendLayout()
        Me.TpDigital.SuspendLayout()
        Me.GrpDigiAll.SuspendLayout()
        Me.TpInst.SuspendLayout()
        Me.SplitInst.Panel1.SuspendLayout()
        Me.SplitInst.Panel2.SuspendLayout()
        Me.SplitInst.SuspendLayout()
        CType(Me.DgvInst, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitBase
        '
        resources.ApplyResources(Me.SplitBase, "SplitBase")
        Me.SplitBase.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitBase.Name = "SplitBase"
        '
        'SplitBase.Panel1
        '
        resources.ApplyResources(Me.SplitBase.Panel1, "SplitBase.Panel1")
        Me.SplitBase.Panel1.BackColor = System.Drawing.Color.PaleTurquoise
        Me.SplitBase.Panel1.Controls.Add(Me.PicRecSub)
        Me.SplitBase.Panel1.Controls.Add(Me.PicRecMain)
        Me.SplitBase.Panel1.Controls.Add(Me.Label5)
        Me.SplitBase.Panel1.Controls.Add(Me.BtnSubRec)
        Me.SplitBase.Panel1.Controls.Add(Me.BtnSubStop)
        Me.SplitBase.Panel1.Controls.Add(Me.Label4)
        Me.SplitBase.Panel1.Controls.Add(Me.BtnMainRec)
        Me.SplitBase.Panel1.Controls.Add(Me.BtnMainStop)
        Me.SplitBase.Panel1.Controls.Add(Me.Label3)
        Me.SplitBase.Panel1.Controls.Add(Me.Label1)
        Me.SplitBase.Panel1.Controls.Add(Me.ComboSpan)
        Me.SplitBase.Panel1.Controls.Add(Me.RadioDigi)
        Me.SplitBase.Panel1.Controls.Add(Me.RadioGraph)
        Me.SplitBase.Panel1.Controls.Add(Me.BtnStart)
        Me.SplitBase.Panel1.Controls.Add(Me.BtnStop)
        Me.ToolTip1.SetToolTip(Me.SplitBase.Panel1, resources.GetString("SplitBase.Panel1.ToolTip"))
        '
        'SplitBase.Panel2
        '
        resources.ApplyResources(Me.SplitBase.Panel2, "SplitBase.Panel2")
        Me.SplitBase.Panel2.Controls.Add(Me.TabGrp)
        Me.ToolTip1.SetToolTip(Me.SplitBase.Panel2, resources.GetString("SplitBase.Panel2.ToolTip"))
        Me.ToolTip1.SetToolTip(Me.SplitBase, resources.GetString("SplitBase.ToolTip"))
        '
        'PicRecSub
        '
        resources.ApplyResources(Me.PicRecSub, "PicRecSub")
        Me.PicRecSub.Name = "PicRecSub"
        Me.PicRecSub.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PicRecSub, resources.GetString("PicRecSub.ToolTip"))
        '
        'PicRecMain
        '
        resources.ApplyResources(Me.PicRecMain, "PicRecMain")
        Me.PicRecMain.Name = "PicRecMain"
        Me.PicRecMain.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PicRecMain, resources.GetString("PicRecMain.ToolTip"))
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Name = "Label5"
        Me.ToolTip1.SetToolTip(Me.Label5, resources.GetString("Label5.ToolTip"))
        '
        'BtnSubRec
        '
        resources.ApplyResources(Me.BtnSubRec, "BtnSubRec")
        Me.BtnSubRec.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BtnSubRec.Name = "BtnSubRec"
        Me.ToolTip1.SetToolTip(Me.BtnSubRec, resources.GetString("BtnSubRec.ToolTip"))
        Me.BtnSubRec.UseVisualStyleBackColor = True
        '
        'BtnSubStop
        '
        resources.ApplyResources(Me.BtnSubStop, "BtnSubStop")
        Me.BtnSubStop.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BtnSubStop.Name = "BtnSubStop"
        Me.ToolTip1.SetToolTip(Me.BtnSubStop, resources.GetString("BtnSubStop.ToolTip"))
        Me.BtnSubStop.UseVisualStyleBackColor = True
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Name = "Label4"
        Me.ToolTip1.SetToolTip(Me.Label4, resources.GetString("Label4.ToolTip"))
        '
        'BtnMainRec
        '
        resources.ApplyResources(Me.BtnMainRec, "BtnMainRec")
        Me.BtnMainRec.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.BtnMainRec.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BtnMainRec.Name = "BtnMainRec"
        Me.ToolTip1.SetToolTip(Me.BtnMainRec, resources.GetString("BtnMainRec.ToolTip"))
        Me.BtnMainRec.UseVisualStyleBackColor = True
        '
        'BtnMainStop
        '
        resources.ApplyResources(Me.BtnMainStop, "BtnMainStop")
        Me.BtnMainStop.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BtnMainStop.Name = "BtnMainStop"
        Me.ToolTip1.SetToolTip(Me.BtnMainStop, resources.GetString("BtnMainStop.ToolTip"))
        Me.BtnMainStop.UseVisualStyleBackColor = True
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Name = "Label3"
        Me.ToolTip1.SetToolTip(Me.Label3, resources.GetString("Label3.ToolTip"))
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Name = "Label1"
        Me.ToolTip1.SetToolTip(Me.Label1, resources.GetString("Label1.ToolTip"))
        '
        'ComboSpan
        '
        resources.ApplyResources(Me.ComboSpan, "ComboSpan")
        Me.ComboSpan.DisplayMember = "600"
        Me.ComboSpan.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboSpan.FormattingEnabled = True
        Me.ComboSpan.Name = "ComboSpan"
        Me.ToolTip1.SetToolTip(Me.ComboSpan, resources.GetString("ComboSpan.ToolTip"))
        '
        'RadioDigi
        '
        resources.ApplyResources(Me.RadioDigi, "RadioDigi")
        Me.RadioDigi.BackColor = System.Drawing.Color.WhiteSmoke
        Me.RadioDigi.Name = "RadioDigi"
        Me.ToolTip1.SetToolTip(Me.RadioDigi, resources.GetString("RadioDigi.ToolTip"))
        Me.RadioDigi.UseVisualStyleBackColor = False
        '
        'RadioGraph
        '
        resources.ApplyResources(Me.RadioGraph, "RadioGraph")
        Me.RadioGraph.BackColor = System.Drawing.Color.WhiteSmoke
        Me.RadioGraph.Name = "RadioGraph"
        Me.ToolTip1.SetToolTip(Me.RadioGraph, resources.GetString("RadioGraph.ToolTip"))
        Me.RadioGraph.UseVisualStyleBackColor = False
        '
        'BtnStart
        '
        resources.ApplyResources(Me.BtnStart, "BtnStart")
        Me.BtnStart.Name = "BtnStart"
        Me.ToolTip1.SetToolTip(Me.BtnStart, resources.GetString("BtnStart.ToolTip"))
        Me.BtnStart.UseVisualStyleBackColor = True
        '
        'BtnStop
        '
        resources.ApplyResources(Me.BtnStop, "BtnStop")
        Me.BtnStop.Name = "BtnStop"
        Me.ToolTip1.SetToolTip(Me.BtnStop, resources.GetString("BtnStop.ToolTip"))
        Me.BtnStop.UseVisualStyleBackColor = True
        '
        'TabGrp
        '
        resources.ApplyResources(Me.TabGrp, "TabGrp")
        Me.TabGrp.Controls.Add(Me.Tp1)
        Me.TabGrp.Controls.Add(Me.Tp2)
        Me.TabGrp.Controls.Add(Me.Tp3)
        Me.TabGrp.Controls.Add(Me.Tp4)
        Me.TabGrp.Controls.Add(Me.Tp5)
        Me.TabGrp.Controls.Add(Me.Tp6)
        Me.TabGrp.Controls.Add(Me.TpDigital)
        Me.TabGrp.Controls.Add(Me.TpInst)
        Me.TabGrp.HotTrack = True
        Me.TabGrp.Name = "TabGrp"
        Me.TabGrp.SelectedIndex = 0
        Me.ToolTip1.SetToolTip(Me.TabGrp, resources.GetString("TabGrp.ToolTip"))
        '
        'Tp1
        '
        resources.ApplyResources(Me.Tp1, "Tp1")
        Me.Tp1.BackColor = System.Drawing.Color.Transparent
        Me.Tp1.Controls.Add(Me.PnlGraph)
        Me.Tp1.Name = "Tp1"
        Me.ToolTip1.SetToolTip(Me.Tp1, resources.GetString("Tp1.ToolTip"))
        Me.Tp1.UseVisualStyleBackColor = True
        '
        'PnlGraph
        '
        resources.ApplyResources(Me.PnlGraph, "PnlGraph")
        Me.PnlGraph.BackColor = System.Drawing.SystemColors.Control
        Me.PnlGraph.Controls.Add(Me.PicIcon)
        Me.PnlGraph.Controls.Add(Me.GrpCur)
        Me.PnlGraph.Controls.Add(Me.SBarY)
        Me.PnlGraph.Controls.Add(Me.PnlTime)
        Me.PnlGraph.Controls.Add(Me.PnlScale)
        Me.PnlGraph.Controls.Add(Me.PicGraph)
        Me.PnlGraph.Name = "PnlGraph"
        Me.ToolTip1.SetToolTip(Me.PnlGraph, resources.GetString("PnlGraph.ToolTip"))
        '
        'PicIcon
        '
        resources.ApplyResources(Me.PicIcon, "PicIcon")
        Me.PicIcon.Name = "PicIcon"
        Me.PicIcon.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PicIcon, resources.GetString("PicIcon.ToolTip"))
        '
        'GrpCur
        '
        resources.ApplyResources(Me.GrpCur, "GrpCur")
        Me.GrpCur.Controls.Add(Me.DgvCur)
        Me.GrpCur.Name = "GrpCur"
        Me.GrpCur.TabStop = False
        Me.ToolTip1.SetToolTip(Me.GrpCur, resources.GetString("GrpCur.ToolTip"))
        '
        'DgvCur
        '
        resources.ApplyResources(Me.DgvCur, "DgvCur")
        Me.DgvCur.AllowUserToAddRows = False
        Me.DgvCur.AllowUserToDeleteRows = False
        Me.DgvCur.AllowUserToResizeColumns = False
        Me.DgvCur.AllowUserToResizeRows = False
        Me.DgvCur.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.Disable
        Me.DgvCur.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DgvCur.ColumnHeadersVisible = False
        Me.DgvCur.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column7, Me.Column2, Me.Column3, Me.Column8, Me.Column4, Me.Column5, Me.Column9, Me.Column6, Me.Column13, Me.Column18, Me.Column19})
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DgvCur.DefaultCellStyle = DataGridViewCellStyle1
        Me.DgvCur.MultiSelect = False
        Me.DgvCur.Name = "DgvCur"
        Me.DgvCur.RowHeadersVisible = False
        Me.DgvCur.RowTemplate.Height = 21
        Me.DgvCur.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.ToolTip1.SetToolTip(Me.DgvCur, resources.GetString("DgvCur.ToolTip"))
        '
        'Column1
        '
        Me.Column1.FalseValue = "0"
        resources.ApplyResources(Me.Column1, "Column1")
        Me.Column1.IndeterminateValue = "2"
        Me.Column1.Name = "Column1"
        Me.Column1.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column1.ThreeState = True
        Me.Column1.TrueValue = "1"
        '
        'Column7
        '
        resources.ApplyResources(Me.Column7, "Column7")
        Me.Column7.Name = "Column7"
        Me.Column7.ReadOnly = True
        Me.Column7.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column7.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Column2
        '
        Me.Column2.DividerWidth = 2
        resources.ApplyResources(Me.Column2, "Column2")
        Me.Column2.Name = "Column2"
        Me.Column2.ReadOnly = True
        Me.Column2.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Column3
        '
        Me.Column3.FalseValue = "0"
        resources.ApplyResources(Me.Column3, "Column3")
        Me.Column3.IndeterminateValue = "2"
        Me.Column3.Name = "Column3"
        Me.Column3.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column3.ThreeState = True
        Me.Column3.TrueValue = "1"
        '
        'Column8
        '
        resources.ApplyResources(Me.Column8, "Column8")
        Me.Column8.Name = "Column8"
        Me.Column8.ReadOnly = True
        Me.Column8.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column8.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Column4
        '
        Me.Column4.DividerWidth = 2
        resources.ApplyResources(Me.Column4, "Column4")
        Me.Column4.Name = "Column4"
        Me.Column4.ReadOnly = True
        Me.Column4.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column4.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Column5
        '
        Me.Column5.FalseValue = "0"
        resources.ApplyResources(Me.Column5, "Column5")
        Me.Column5.IndeterminateValue = "2"
        Me.Column5.Name = "Column5"
        Me.Column5.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column5.ThreeState = True
        Me.Column5.TrueValue = "1"
        '
        'Column9
        '
        resources.ApplyResources(Me.Column9, "Column9")
        Me.Column9.Name = "Column9"
        Me.Column9.ReadOnly = True
        Me.Column9.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column9.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Column6
        '
        Me.Column6.DividerWidth = 2
        resources.ApplyResources(Me.Column6, "Column6")
        Me.Column6.Name = "Column6"
        Me.Column6.ReadOnly = True
        Me.Column6.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column6.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Column13
        '
        Me.Column13.FalseValue = "0"
        resources.ApplyResources(Me.Column13, "Column13")
        Me.Column13.IndeterminateValue = "2"
        Me.Column13.Name = "Column13"
        Me.Column13.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column13.ThreeState = True
        Me.Column13.TrueValue = "1"
        '
        'Column18
        '
        resources.ApplyResources(Me.Column18, "Column18")
        Me.Column18.Name = "Column18"
        Me.Column18.ReadOnly = True
        Me.Column18.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column18.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Column19
        '
        resources.ApplyResources(Me.Column19, "Column19")
        Me.Column19.Name = "Column19"
        Me.Column19.ReadOnly = True
        Me.Column19.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column19.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'SBarY
        '
        resources.ApplyResources(Me.SBarY, "SBarY")
        Me.SBarY.LargeChange = 1
        Me.SBarY.Maximum = 0
        Me.SBarY.Name = "SBarY"
        Me.ToolTip1.SetToolTip(Me.SBarY, resources.GetString("SBarY.ToolTip"))
        '
        'PnlTime
        '
        resources.ApplyResources(Me.PnlTime, "PnlTime")
        Me.PnlTime.Controls.Add(Me.PicTime)
        Me.PnlTime.Controls.Add(Me.SBarX)
        Me.PnlTime.Name = "PnlTime"
        Me.ToolTip1.SetToolTip(Me.PnlTime, resources.GetString("PnlTime.ToolTip"))
        '
        'PicTime
        '
        resources.ApplyResources(Me.PicTime, "PicTime")
        Me.PicTime.Name = "PicTime"
        Me.PicTime.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PicTime, resources.GetString("PicTime.ToolTip"))
        '
        'SBarX
        '
        resources.ApplyResources(Me.SBarX, "SBarX")
        Me.SBarX.LargeChange = 1
        Me.SBarX.Maximum = 0
        Me.SBarX.Name = "SBarX"
        Me.ToolTip1.SetToolTip(Me.SBarX, resources.GetString("SBarX.ToolTip"))
        '
        'PnlScale
        '
        resources.ApplyResources(Me.PnlScale, "PnlScale")
        Me.PnlScale.Controls.Add(Me.PicScale)
        Me.PnlScale.Name = "PnlScale"
        Me.ToolTip1.SetToolTip(Me.PnlScale, resources.GetString("PnlScale.ToolTip"))
        '
        'PicScale
        '
        resources.ApplyResources(Me.PicScale, "PicScale")
        Me.PicScale.BackColor = System.Drawing.SystemColors.Control
        Me.PicScale.Name = "PicScale"
        Me.PicScale.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PicScale, resources.GetString("PicScale.ToolTip"))
        '
        'PicGraph
        '
        resources.ApplyResources(Me.PicGraph, "PicGraph")
        Me.PicGraph.BackColor = System.Drawing.Color.White
        Me.PicGraph.Name = "PicGraph"
        Me.PicGraph.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PicGraph, resources.GetString("PicGraph.ToolTip"))
        '
        'Tp2
        '
        resources.ApplyResources(Me.Tp2, "Tp2")
        Me.Tp2.BackColor = System.Drawing.Color.Transparent
        Me.Tp2.Controls.Add(Me.GrpDigi)
        Me.Tp2.Name = "Tp2"
        Me.ToolTip1.SetToolTip(Me.Tp2, resources.GetString("Tp2.ToolTip"))
        Me.Tp2.UseVisualStyleBackColor = True
        '
        'GrpDigi
        '
        resources.ApplyResources(Me.GrpDigi, "GrpDigi")
        Me.GrpDigi.BackColor = System.Drawing.SystemColors.Control
        Me.GrpDigi.Controls.Add(Me.PnlDigi)
        Me.GrpDigi.Name = "GrpDigi"
        Me.GrpDigi.TabStop = False
        Me.ToolTip1.SetToolTip(Me.GrpDigi, resources.GetString("GrpDigi.ToolTip"))
        '
        'PnlDigi
        '
        resources.ApplyResources(Me.PnlDigi, "PnlDigi")
        Me.PnlDigi.BackColor = System.Drawing.SystemColors.Control
        Me.PnlDigi.Name = "PnlDigi"
        Me.ToolTip1.SetToolTip(Me.PnlDigi, resources.GetString("PnlDigi.ToolTip"))
        '
        'Tp3
        '
        resources.ApplyResources(Me.Tp3, "Tp3")
        Me.Tp3.BackColor = System.Drawing.Color.Transparent
        Me.Tp3.Name = "Tp3"
        Me.ToolTip1.SetToolTip(Me.Tp3, resources.GetString("Tp3.ToolTip"))
        Me.Tp3.UseVisualStyleBackColor = True
        '
        'Tp4
        '
        resources.ApplyResources(Me.Tp4, "Tp4")
        Me.Tp4.BackColor = System.Drawing.Color.Transparent
        Me.Tp4.Name = "Tp4"
        Me.ToolTip1.SetToolTip(Me.Tp4, resources.GetString("Tp4.ToolTip"))
        Me.Tp4.UseVisualStyleBackColor = True
        '
        'Tp5
        '
        resources.ApplyResources(Me.Tp5, "Tp5")
        Me.Tp5.BackColor = System.Drawing.Color.Transparent
        Me.Tp5.Name = "Tp5"
        Me.ToolTip1.SetToolTip(Me.Tp5, resources.GetString("Tp5.ToolTip"))
        Me.Tp5.UseVisualStyleBackColor = True
        '
        'Tp6
        '
        resources.ApplyResources(Me.Tp6, "Tp6")
        Me.Tp6.BackColor = System.Drawing.Color.Transparent
        Me.Tp6.Name = "Tp6"
        Me.ToolTip1.SetToolTip(Me.Tp6, resources.GetString("Tp6.ToolTip"))
        Me.Tp6.UseVisualStyleBackColor = True
        '
        'TpDigital
        '
        resources.ApplyResources(Me.TpDigital, "TpDigital")
        Me.TpDigital.BackColor = System.Drawing.Color.Transparent
        Me.TpDigital.Controls.Add(Me.GrpDigiAll)
        Me.TpDigital.Name = "TpDigital"
        Me.ToolTip1.SetToolTip(Me.TpDigital, resources.GetString("TpDigital.ToolTip"))
        Me.TpDigital.UseVisualStyleBackColor = True
        '
        'GrpDigiAll
        '
        resources.ApplyResources(Me.GrpDigiAll, "GrpDigiAll")
        Me.GrpDigiAll.BackColor = System.Drawing.SystemColors.Control
        Me.GrpDigiAll.Controls.Add(Me.PnlDigiAll)
        Me.GrpDigiAll.Name = "GrpDigiAll"
        Me.GrpDigiAll.TabStop = False
        Me.ToolTip1.SetToolTip(Me.GrpDigiAll, resources.GetString("GrpDigiAll.ToolTip"))
        '
        'PnlDigiAll
        '
        resources.ApplyResources(Me.PnlDigiAll, "PnlDigiAll")
        Me.PnlDigiAll.BackColor = System.Drawing.SystemColors.Control
        Me.PnlDigiAll.Name = "PnlDigiAll"
        Me.ToolTip1.SetToolTip(Me.PnlDigiAll, resources.GetString("PnlDigiAll.ToolTip"))
        '
        'TpInst
        '
        resources.ApplyResources(Me.TpInst, "TpInst")
        Me.TpInst.BackColor = System.Drawing.SystemColors.Control
        Me.TpInst.Controls.Add(Me.SplitInst)
        Me.TpInst.Name = "TpInst"
        Me.ToolTip1.SetToolTip(Me.TpInst, resources.GetString("TpInst.ToolTip"))
        '
        'SplitInst
        '
        resources.ApplyResources(Me.SplitInst, "SplitInst")
        Me.SplitInst.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitInst.Name = "SplitInst"
        '
        'SplitInst.Panel1
        '
        resources.ApplyResources(Me.SplitInst.Panel1, "SplitInst.Panel1")
        Me.SplitInst.Panel1.Controls.Add(Me.Label2)
        Me.SplitInst.Panel1.Controls.Add(Me.ComboPage)
        Me.SplitInst.Panel1.Controls.Add(Me.BtnUpdate)
        Me.SplitInst.Panel1.Controls.Add(Me.LblPage)
        Me.ToolTip1.SetToolTip(Me.SplitInst.Panel1, resources.GetString("SplitInst.Panel1.ToolTip"))
        '
        'SplitInst.Panel2
        '
        resources.ApplyResources(Me.SplitInst.Panel2, "SplitInst.Panel2")
        Me.SplitInst.Panel2.Controls.Add(Me.DgvInst)
        Me.ToolTip1.SetToolTip(Me.SplitInst.Panel2, resources.GetString("SplitInst.Panel2.ToolTip"))
        Me.ToolTip1.SetToolTip(Me.SplitInst, resources.GetString("SplitInst.ToolTip"))
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        Me.ToolTip1.SetToolTip(Me.Label2, resources.GetString("Label2.ToolTip"))
        '
        'ComboPage
        '
        resources.ApplyResources(Me.ComboPage, "ComboPage")
        Me.ComboPage.FormattingEnabled = True
        Me.ComboPage.Name = "ComboPage"
        Me.ToolTip1.SetToolTip(Me.ComboPage, resources.GetString("ComboPage.ToolTip"))
        '
        'BtnUpdate
        '
        resources.ApplyResources(Me.BtnUpdate, "BtnUpdate")
        Me.BtnUpdate.Name = "BtnUpdate"
        Me.ToolTip1.SetToolTip(Me.BtnUpdate, resources.GetString("BtnUpdate.ToolTip"))
        Me.BtnUpdate.UseVisualStyleBackColor = True
        '
        'LblPage
        '
        resources.ApplyResources(Me.LblPage, "LblPage")
        Me.LblPage.Name = "LblPage"
        Me.ToolTip1.SetToolTip(Me.LblPage, resources.GetString("LblPage.ToolTip"))
        '
        'DgvInst
        '
        resources.ApplyResources(Me.DgvInst, "DgvInst")
        Me.DgvInst.AllowUserToAddRows = False
        Me.DgvInst.AllowUserToDeleteRows = False
        Me.DgvInst.AllowUserToResizeColumns = False
        Me.DgvInst.AllowUserToResizeRows = False
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DgvInst.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle2
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DgvInst.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.DgvInst.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.DgvInst.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColumnTime})
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle4.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DgvInst.DefaultCellStyle = DataGridViewCellStyle4
        Me.DgvInst.Name = "DgvInst"
        Me.DgvInst.RowHeadersVisible = False
        Me.DgvInst.RowTemplate.Height = 21
        Me.DgvInst.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.ToolTip1.SetToolTip(Me.DgvInst, resources.GetString("DgvInst.ToolTip"))
        '
        'ColumnTime
        '
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ColumnTime.DefaultCellStyle = DataGridViewCellStyle5
        Me.ColumnTime.Frozen = True
        resources.ApplyResources(Me.ColumnTime, "ColumnTime")
        Me.ColumnTime.Name = "ColumnTime"
        Me.ColumnTime.ReadOnly = True
        Me.ColumnTime.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ColumnTime.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'StatusStrip1
        '
        resources.ApplyResources(Me.StatusStrip1, "StatusStrip1")
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1, Me.TslSts, Me.TslCyc, Me.TslTime, Me.TslCnt})
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.ToolTip1.SetToolTip(Me.StatusStrip1, resources.GetString("StatusStrip1.ToolTip"))
        '
        'ToolStripStatusLabel1
        '
        resources.ApplyResources(Me.ToolStripStatusLabel1, "ToolStripStatusLabel1")
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        '
        'TslSts
        '
        resources.ApplyResources(Me.TslSts, "TslSts")
        Me.TslSts.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.TslSts.Name = "TslSts"
        '
        'TslCyc
        '
        resources.ApplyResources(Me.TslCyc, "TslCyc")
        Me.TslCyc.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.TslCyc.Name = "TslCyc"
        '
        'TslTime
        '
        resources.ApplyResources(Me.TslTime, "TslTime")
        Me.TslTime.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.TslTime.Name = "TslTime"
        '
        'TslCnt
        '
        resources.ApplyResources(Me.TslCnt, "TslCnt")
        Me.TslCnt.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.TslCnt.Name = "TslCnt"
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'Timer2
        '
        Me.Timer2.Interval = 3000
        '
        'FormRTtrend
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.SplitBase)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Name = "FormRTtrend"
        Me.ToolTip1.SetToolTip(Me, resources.GetString("$this.ToolTip"))
        Me.SplitBase.Panel1.ResumeLayout(False)
        Me.SplitBase.Panel2.ResumeLayout(False)
        Me.SplitBase.ResumeLayout(False)
        CType(Me.PicRecSub, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicRecMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabGrp.ResumeLayout(False)
        Me.Tp1.ResumeLayout(False)
        Me.PnlGraph.ResumeLayout(False)
        CType(Me.PicIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GrpCur.ResumeLayout(False)
        CType(Me.DgvCur, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PnlTime.ResumeLayout(False)
        CType(Me.PicTime, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PnlScale.ResumeLayout(False)
        CType(Me.PicScale, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicGraph, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Tp2.ResumeLayout(False)
        Me.GrpDigi.ResumeLayout(False)
        Me.TpDigital.ResumeLayout(False)
        Me.GrpDigiAll.ResumeLayout(False)
        Me.TpInst.ResumeLayout(False)
        Me.SplitInst.Panel1.ResumeLayout(False)
        Me.SplitInst.Panel2.ResumeLayout(False)
        Me.SplitInst.ResumeLayout(False)
        CType(Me.DgvInst, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Tp1 As System.Windows.Forms.TabPage
    Friend WithEvents Tp2 As System.Windows.Forms.TabPage
    Friend WithEvents Tp3 As System.Windows.Forms.TabPage
    Friend WithEvents Tp4 As System.Windows.Forms.TabPage
    Friend WithEvents Tp5 As System.Windows.Forms.TabPage
    Friend WithEvents Tp6 As System.Windows.Forms.TabPage
    Friend WithEvents TpDigital As System.Windows.Forms.TabPage
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents TslTime As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents PicIcon As System.Windows.Forms.PictureBox
    Friend WithEvents GrpCur As System.Windows.Forms.GroupBox
    Friend WithEvents DgvCur As System.Windows.Forms.DataGridView
    Friend WithEvents SBarY As System.Windows.Forms.VScrollBar
    Friend WithEvents PnlTime As System.Windows.Forms.Panel
    Friend WithEvents PicTime As System.Windows.Forms.PictureBox
    Friend WithEvents SBarX As System.Windows.Forms.HScrollBar
    Friend WithEvents PnlScale As System.Windows.Forms.Panel
    Friend WithEvents PicScale As System.Windows.Forms.PictureBox
    Friend WithEvents PicGraph As System.Windows.Forms.PictureBox
    Friend WithEvents SplitBase As System.Windows.Forms.SplitContainer
    Friend WithEvents TslCyc As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents BtnStart As System.Windows.Forms.Button
    Friend WithEvents BtnStop As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ComboSpan As System.Windows.Forms.ComboBox
    Friend WithEvents TabGrp As System.Windows.Forms.TabControl
    Friend WithEvents PnlGraph As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents RadioDigi As System.Windows.Forms.RadioButton
    Friend WithEvents RadioGraph As System.Windows.Forms.RadioButton
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents TslSts As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents GrpDigi As System.Windows.Forms.GroupBox
    Friend WithEvents PnlDigi As System.Windows.Forms.Panel
    Friend WithEvents GrpDigiAll As System.Windows.Forms.GroupBox
    Friend WithEvents PnlDigiAll As System.Windows.Forms.Panel
    Friend WithEvents TslCnt As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents TpInst As System.Windows.Forms.TabPage
    Friend WithEvents DgvInst As System.Windows.Forms.DataGridView
    Friend WithEvents SplitInst As System.Windows.Forms.SplitContainer
    Friend WithEvents LblPage As System.Windows.Forms.Label
    Friend WithEvents BtnUpdate As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ComboPage As System.Windows.Forms.ComboBox
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Column7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Column8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Column9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column13 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Column18 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column19 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ColumnTime As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents BtnMainRec As System.Windows.Forms.Button
    Friend WithEvents BtnMainStop As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents BtnSubRec As System.Windows.Forms.Button
    Friend WithEvents BtnSubStop As System.Windows.Forms.Button
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents PicRecMain As System.Windows.Forms.PictureBox
    Friend WithEvents PicRecSub As System.Windows.Forms.PictureBox
End Class
