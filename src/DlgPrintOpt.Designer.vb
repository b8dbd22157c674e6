<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DlgPrintOpt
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DlgPrintOpt))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.LblTitle = New System.Windows.Forms.Label()
        Me.TxtTitle = New System.Windows.Forms.TextBox()
        Me.ChkPage = New System.Windows.Forms.CheckBox()
        Me.PnlGraph = New System.Windows.Forms.Panel()
        Me.GrpRange = New System.Windows.Forms.GroupBox()
        Me.RadAll = New System.Windows.Forms.RadioButton()
        Me.RadDisp = New System.Windows.Forms.RadioButton()
        Me.ChkTag = New System.Windows.Forms.CheckBox()
        Me.LblX = New System.Windows.Forms.Label()
        Me.TxtX = New System.Windows.Forms.TextBox()
        Me.LblY = New System.Windows.Forms.Label()
        Me.TxtY = New System.Windows.Forms.TextBox()
        Me.GrpEvt = New System.Windows.Forms.GroupBox()
        Me.ChkAlm = New System.Windows.Forms.CheckBox()
        Me.CmbAlmPos = New System.Windows.Forms.ComboBox()
        Me.ChkMsg = New System.Windows.Forms.CheckBox()
        Me.CmbMsgPos = New System.Windows.Forms.ComboBox()
        Me.ChkCmt = New System.Windows.Forms.CheckBox()
        Me.CmbCmtPos = New System.Windows.Forms.ComboBox()
        Me.LblFnt = New System.Windows.Forms.Label()
        Me.CmbFnt = New System.Windows.Forms.ComboBox()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.PnlGraph.SuspendLayout()
        Me.GrpRange.SuspendLayout()
        Me.GrpEvt.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        resources.ApplyResources(Me.TableLayoutPanel1, "TableLayoutPanel1")
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        '
        'OK_Button
        '
        resources.ApplyResources(Me.OK_Button, "OK_Button")
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.UseVisualStyleBackColor = True
        '
        'Cancel_Button
        '
        resources.ApplyResources(Me.Cancel_Button, "Cancel_Button")
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.UseVisualStyleBackColor = True
        '
        'LblTitle
        '
        resources.ApplyResources(Me.LblTitle, "LblTitle")
        Me.LblTitle.Name = "LblTitle"
        '
        'TxtTitle
        '
        resources.ApplyResources(Me.TxtTitle, "TxtTitle")
        Me.TxtTitle.Name = "TxtTitle"
        '
        'ChkPage
        '
        resources.ApplyResources(Me.ChkPage, "ChkPage")
        Me.ChkPage.Name = "ChkPage"
        Me.ChkPage.UseVisualStyleBackColor = True
        '
        'PnlGraph
        '
        resources.ApplyResources(Me.PnlGraph, "PnlGraph")
        Me.PnlGraph.Controls.Add(Me.GrpRange)
        Me.PnlGraph.Controls.Add(Me.ChkTag)
        Me.PnlGraph.Controls.Add(Me.LblX)
        Me.PnlGraph.Controls.Add(Me.TxtX)
        Me.PnlGraph.Controls.Add(Me.LblY)
        Me.PnlGraph.Controls.Add(Me.TxtY)
        Me.PnlGraph.Controls.Add(Me.GrpEvt)
        Me.PnlGraph.Name = "PnlGraph"
        '
        'GrpRange
        '
        resources.ApplyResources(Me.GrpRange, "GrpRange")
        Me.GrpRange.Controls.Add(Me.RadAll)
        Me.GrpRange.Controls.Add(Me.RadDisp)
        Me.GrpRange.Name = "GrpRange"
        Me.GrpRange.TabStop = False
        '
        'RadAll
        '
        resources.ApplyResources(Me.RadAll, "RadAll")
        Me.RadAll.Name = "RadAll"
        Me.RadAll.UseVisualStyleBackColor = True
        '
        'RadDisp
        '
        resources.ApplyResources(Me.RadDisp, "RadDisp")
        Me.RadDisp.Name = "RadDisp"
        Me.RadDisp.UseVisualStyleBackColor = True
        '
        'ChkTag
        '
        resources.ApplyResources(Me.ChkTag, "ChkTag")
        Me.ChkTag.Name = "ChkTag"
        Me.ChkTag.UseVisualStyleBackColor = True
        '
        'LblX
        '
        resources.ApplyResources(Me.LblX, "LblX")
        Me.LblX.Name = "LblX"
        '
        'TxtX
        '
        resources.ApplyResources(Me.TxtX, "TxtX")
        Me.TxtX.Name = "TxtX"
        '
        'LblY
        '
        resources.ApplyResources(Me.LblY, "LblY")
        Me.LblY.Name = "LblY"
        '
        'TxtY
        '
        resources.ApplyResources(Me.TxtY, "TxtY")
        Me.TxtY.Name = "TxtY"
        '
        'GrpEvt
        '
        resources.ApplyResources(Me.GrpEvt, "GrpEvt")
        Me.GrpEvt.Controls.Add(Me.ChkAlm)
        Me.GrpEvt.Controls.Add(Me.CmbAlmPos)
        Me.GrpEvt.Controls.Add(Me.ChkMsg)
        Me.GrpEvt.Controls.Add(Me.CmbMsgPos)
        Me.GrpEvt.Controls.Add(Me.ChkCmt)
        Me.GrpEvt.Controls.Add(Me.CmbCmtPos)
        Me.GrpEvt.Controls.Add(Me.LblFnt)
        Me.GrpEvt.Controls.Add(Me.CmbFnt)
        Me.GrpEvt.Name = "GrpEvt"
        Me.GrpEvt.TabStop = False
        '
        'ChkAlm
        '
        resources.ApplyResources(Me.ChkAlm, "ChkAlm")
        Me.ChkAlm.Name = "ChkAlm"
        Me.ChkAlm.UseVisualStyleBackColor = True
        '
        'CmbAlmPos
        '
        resources.ApplyResources(Me.CmbAlmPos, "CmbAlmPos")
        Me.CmbAlmPos.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbAlmPos.FormattingEnabled = True
        Me.CmbAlmPos.Items.AddRange(New Object() {resources.GetString("CmbAlmPos.Items"), resources.GetString("CmbAlmPos.Items1")})
        Me.CmbAlmPos.Name = "CmbAlmPos"
        '
        'ChkMsg
        '
        resources.ApplyResources(Me.ChkMsg, "ChkMsg")
        Me.ChkMsg.Name = "ChkMsg"
        Me.ChkMsg.UseVisualStyleBackColor = True
        '
        'CmbMsgPos
        '
        resources.ApplyResources(Me.CmbMsgPos, "CmbMsgPos")
        Me.CmbMsgPos.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbMsgPos.FormattingEnabled = True
        Me.CmbMsgPos.Items.AddRange(New Object() {resources.GetString("CmbMsgPos.Items"), resources.GetString("CmbMsgPos.Items1")})
        Me.CmbMsgPos.Name = "CmbMsgPos"
        '
        'ChkCmt
        '
        resources.ApplyResources(Me.ChkCmt, "ChkCmt")
        Me.ChkCmt.Name = "ChkCmt"
        Me.ChkCmt.UseVisualStyleBackColor = True
        '
        'CmbCmtPos
        '
        resources.ApplyResources(Me.CmbCmtPos, "CmbCmtPos")
        Me.CmbCmtPos.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbCmtPos.FormattingEnabled = True
        Me.CmbCmtPos.Items.AddRange(New Object() {resources.GetString("CmbCmtPos.Items"), resources.GetString("CmbCmtPos.Items1")})
        Me.CmbCmtPos.Name = "CmbCmtPos"
        '
        'LblFnt
        '
        resources.ApplyResources(Me.LblFnt, "LblFnt")
        Me.LblFnt.Name = "LblFnt"
        '
        'CmbFnt
        '
        resources.ApplyResources(Me.CmbFnt, "CmbFnt")
        Me.CmbFnt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbFnt.FormattingEnabled = True
        Me.CmbFnt.Items.AddRange(New Object() {resources.GetString("CmbFnt.Items"), resources.GetString("CmbFnt.Items1"), resources.GetString("CmbFnt.Items2"), resources.GetString("CmbFnt.Items3"), resources.GetString("CmbFnt.Items4"), resources.GetString("CmbFnt.Items5"), resources.GetString("CmbFnt.Items6")})
        Me.CmbFnt.Name = "CmbFnt"
        '
        'DlgPrintOpt
        '
        resources.ApplyResources(Me, "$this")
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.Controls.Add(Me.PnlGraph)
        Me.Controls.Add(Me.ChkPage)
        Me.Controls.Add(Me.TxtTitle)
        Me.Controls.Add(Me.LblTitle)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.Name = "DlgPrintOpt"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.PnlGraph.ResumeLayout(False)
        Me.PnlGraph.PerformLayout()
        Me.GrpRange.ResumeLayout(False)
        Me.GrpRange.PerformLayout()
        Me.GrpEvt.ResumeLayout(False)
        Me.GrpEvt.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents LblTitle As System.Windows.Forms.Label
    Friend WithEvents TxtTitle As System.Windows.Forms.TextBox
    Friend WithEvents ChkPage As System.Windows.Forms.CheckBox
    Friend WithEvents PnlGraph As System.Windows.Forms.Panel
    Friend WithEvents GrpRange As System.Windows.Forms.GroupBox
    Friend WithEvents RadAll As System.Windows.Forms.RadioButton
    Friend WithEvents RadDisp As System.Windows.Forms.RadioButton
    Friend WithEvents ChkTag As System.Windows.Forms.CheckBox
    Friend WithEvents LblX As System.Windows.Forms.Label
    Friend WithEvents TxtX As System.Windows.Forms.TextBox
    Friend WithEvents LblY As System.Windows.Forms.Label
    Friend WithEvents TxtY As System.Windows.Forms.TextBox
    Friend WithEvents GrpEvt As System.Windows.Forms.GroupBox
    Friend WithEvents ChkAlm As System.Windows.Forms.CheckBox
    Friend WithEvents CmbAlmPos As System.Windows.Forms.ComboBox
    Friend WithEvents ChkMsg As System.Windows.Forms.CheckBox
    Friend WithEvents CmbMsgPos As System.Windows.Forms.ComboBox
    Friend WithEvents ChkCmt As System.Windows.Forms.CheckBox
    Friend WithEvents CmbCmtPos As System.Windows.Forms.ComboBox
    Friend WithEvents LblFnt As System.Windows.Forms.Label
    Friend WithEvents CmbFnt As System.Windows.Forms.ComboBox
End Class
