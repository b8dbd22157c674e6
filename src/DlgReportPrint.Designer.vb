<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DlgReportPrint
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DlgReportPrint))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.LblGroupHead = New System.Windows.Forms.Label()
        Me.LblGroup = New System.Windows.Forms.Label()
        Me.LblTitleHead = New System.Windows.Forms.Label()
        Me.TxtGrpTitle = New System.Windows.Forms.TextBox()
        Me.LblPrinter = New System.Windows.Forms.Label()
        Me.CmbPrinter = New System.Windows.Forms.ComboBox()
        Me.GrpType = New System.Windows.Forms.GroupBox()
        Me.RadDaily = New System.Windows.Forms.RadioButton()
        Me.RadMonthly = New System.Windows.Forms.RadioButton()
        Me.CmbFormat = New System.Windows.Forms.ComboBox()
        Me.GrpItem = New System.Windows.Forms.GroupBox()
        Me.ChkMaxMin = New System.Windows.Forms.CheckBox()
        Me.ChkAve = New System.Windows.Forms.CheckBox()
        Me.ChkInst = New System.Windows.Forms.CheckBox()
        Me.GrpRange = New System.Windows.Forms.GroupBox()
        Me.RadAll = New System.Windows.Forms.RadioButton()
        Me.LblTime = New System.Windows.Forms.Label()
        Me.RadRange = New System.Windows.Forms.RadioButton()
        Me.DatePick1 = New System.Windows.Forms.DateTimePicker()
        Me.TimePick1 = New System.Windows.Forms.DateTimePicker()
        Me.LblTo = New System.Windows.Forms.Label()
        Me.DatePick2 = New System.Windows.Forms.DateTimePicker()
        Me.TimePick2 = New System.Windows.Forms.DateTimePicker()
        Me.ChkPrintPage = New System.Windows.Forms.CheckBox()
        Me.BtnMargin = New System.Windows.Forms.Button()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.GrpType.SuspendLayout()
        Me.GrpItem.SuspendLayout()
        Me.GrpRange.SuspendLayout()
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
        'LblGroupHead
        '
        resources.ApplyResources(Me.LblGroupHead, "LblGroupHead")
        Me.LblGroupHead.Name = "LblGroupHead"
        '
        'LblGroup
        '
        resources.ApplyResources(Me.LblGroup, "LblGroup")
        Me.LblGroup.Name = "LblGroup"
        '
        'LblTitleHead
        '
        resources.ApplyResources(Me.LblTitleHead, "LblTitleHead")
        Me.LblTitleHead.Name = "LblTitleHead"
        '
        'TxtGrpTitle
        '
        resources.ApplyResources(Me.TxtGrpTitle, "TxtGrpTitle")
        Me.TxtGrpTitle.Name = "TxtGrpTitle"
        '
        'LblPrinter
        '
        resources.ApplyResources(Me.LblPrinter, "LblPrinter")
        Me.LblPrinter.Name = "LblPrinter"
        '
        'CmbPrinter
        '
        resources.ApplyResources(Me.CmbPrinter, "CmbPrinter")
        Me.CmbPrinter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbPrinter.FormattingEnabled = True
        Me.CmbPrinter.Name = "CmbPrinter"
        '
        'GrpType
        '
        resources.ApplyResources(Me.GrpType, "GrpType")
        Me.GrpType.Controls.Add(Me.RadDaily)
        Me.GrpType.Controls.Add(Me.RadMonthly)
        Me.GrpType.Controls.Add(Me.CmbFormat)
        Me.GrpType.Name = "GrpType"
        Me.GrpType.TabStop = False
        '
        'RadDaily
        '
        resources.ApplyResources(Me.RadDaily, "RadDaily")
        Me.RadDaily.Checked = True
        Me.RadDaily.TabStop = True
        Me.RadDaily.Name = "RadDaily"
        Me.RadDaily.UseVisualStyleBackColor = True
        '
        'RadMonthly
        '
        resources.ApplyResources(Me.RadMonthly, "RadMonthly")
        Me.RadMonthly.Name = "RadMonthly"
        Me.RadMonthly.UseVisualStyleBackColor = True
        '
        'CmbFormat
        '
        resources.ApplyResources(Me.CmbFormat, "CmbFormat")
        Me.CmbFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbFormat.FormattingEnabled = True
        Me.CmbFormat.Enabled = False
        Me.CmbFormat.Items.AddRange(New Object() {resources.GetString("CmbFormat.Items"), resources.GetString("CmbFormat.Items1")})
        Me.CmbFormat.Name = "CmbFormat"
        '
        'GrpItem
        '
        resources.ApplyResources(Me.GrpItem, "GrpItem")
        Me.GrpItem.Controls.Add(Me.ChkMaxMin)
        Me.GrpItem.Controls.Add(Me.ChkAve)
        Me.GrpItem.Controls.Add(Me.ChkInst)
        Me.GrpItem.Name = "GrpItem"
        Me.GrpItem.TabStop = False
        '
        'ChkMaxMin
        '
        resources.ApplyResources(Me.ChkMaxMin, "ChkMaxMin")
        Me.ChkMaxMin.Checked = True
        Me.ChkMaxMin.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkMaxMin.Name = "ChkMaxMin"
        Me.ChkMaxMin.UseVisualStyleBackColor = True
        '
        'ChkAve
        '
        resources.ApplyResources(Me.ChkAve, "ChkAve")
        Me.ChkAve.Checked = True
        Me.ChkAve.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkAve.Name = "ChkAve"
        Me.ChkAve.UseVisualStyleBackColor = True
        '
        'ChkInst
        '
        resources.ApplyResources(Me.ChkInst, "ChkInst")
        Me.ChkInst.Checked = True
        Me.ChkInst.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkInst.Name = "ChkInst"
        Me.ChkInst.UseVisualStyleBackColor = True
        '
        'GrpRange
        '
        resources.ApplyResources(Me.GrpRange, "GrpRange")
        Me.GrpRange.Controls.Add(Me.RadAll)
        Me.GrpRange.Controls.Add(Me.LblTime)
        Me.GrpRange.Controls.Add(Me.RadRange)
        Me.GrpRange.Controls.Add(Me.DatePick1)
        Me.GrpRange.Controls.Add(Me.TimePick1)
        Me.GrpRange.Controls.Add(Me.LblTo)
        Me.GrpRange.Controls.Add(Me.DatePick2)
        Me.GrpRange.Controls.Add(Me.TimePick2)
        Me.GrpRange.Name = "GrpRange"
        Me.GrpRange.TabStop = False
        '
        'RadAll
        '
        resources.ApplyResources(Me.RadAll, "RadAll")
        Me.RadAll.Checked = True
        Me.RadAll.TabStop = True
        Me.RadAll.Name = "RadAll"
        Me.RadAll.UseVisualStyleBackColor = True
        '
        'LblTime
        '
        resources.ApplyResources(Me.LblTime, "LblTime")
        Me.LblTime.Name = "LblTime"
        '
        'RadRange
        '
        resources.ApplyResources(Me.RadRange, "RadRange")
        Me.RadRange.Name = "RadRange"
        Me.RadRange.UseVisualStyleBackColor = True
        '
        'DatePick1
        '
        resources.ApplyResources(Me.DatePick1, "DatePick1")
        Me.DatePick1.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.DatePick1.MaxDate = New Date(2099, 12, 31, 0, 0, 0, 0)
        Me.DatePick1.MinDate = New Date(2000, 1, 1, 0, 0, 0, 0)
        Me.DatePick1.Name = "DatePick1"
        '
        'TimePick1
        '
        resources.ApplyResources(Me.TimePick1, "TimePick1")
        Me.TimePick1.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.TimePick1.MaxDate = New Date(2099, 12, 31, 0, 0, 0, 0)
        Me.TimePick1.MinDate = New Date(2000, 1, 1, 0, 0, 0, 0)
        Me.TimePick1.ShowUpDown = True
        Me.TimePick1.Name = "TimePick1"
        '
        'LblTo
        '
        resources.ApplyResources(Me.LblTo, "LblTo")
        Me.LblTo.Name = "LblTo"
        '
        'DatePick2
        '
        resources.ApplyResources(Me.DatePick2, "DatePick2")
        Me.DatePick2.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.DatePick2.MaxDate = New Date(2099, 12, 31, 0, 0, 0, 0)
        Me.DatePick2.MinDate = New Date(2000, 1, 1, 0, 0, 0, 0)
        Me.DatePick2.Name = "DatePick2"
        '
        'TimePick2
        '
        resources.ApplyResources(Me.TimePick2, "TimePick2")
        Me.TimePick2.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.TimePick2.MaxDate = New Date(2099, 12, 31, 0, 0, 0, 0)
        Me.TimePick2.MinDate = New Date(2000, 1, 1, 0, 0, 0, 0)
        Me.TimePick2.ShowUpDown = True
        Me.TimePick2.Name = "TimePick2"
        '
        'ChkPrintPage
        '
        resources.ApplyResources(Me.ChkPrintPage, "ChkPrintPage")
        Me.ChkPrintPage.Checked = True
        Me.ChkPrintPage.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkPrintPage.Name = "ChkPrintPage"
        Me.ChkPrintPage.UseVisualStyleBackColor = True
        '
        'BtnMargin
        '
        resources.ApplyResources(Me.BtnMargin, "BtnMargin")
        Me.BtnMargin.Name = "BtnMargin"
        Me.BtnMargin.UseVisualStyleBackColor = True
        '
        'DlgReportPrint
        '
        resources.ApplyResources(Me, "$this")
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.Controls.Add(Me.BtnMargin)
        Me.Controls.Add(Me.ChkPrintPage)
        Me.Controls.Add(Me.GrpRange)
        Me.Controls.Add(Me.GrpItem)
        Me.Controls.Add(Me.GrpType)
        Me.Controls.Add(Me.CmbPrinter)
        Me.Controls.Add(Me.LblPrinter)
        Me.Controls.Add(Me.TxtGrpTitle)
        Me.Controls.Add(Me.LblTitleHead)
        Me.Controls.Add(Me.LblGroup)
        Me.Controls.Add(Me.LblGroupHead)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.Name = "DlgReportPrint"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.GrpType.ResumeLayout(False)
        Me.GrpType.PerformLayout()
        Me.GrpItem.ResumeLayout(False)
        Me.GrpItem.PerformLayout()
        Me.GrpRange.ResumeLayout(False)
        Me.GrpRange.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents LblGroupHead As System.Windows.Forms.Label
    Friend WithEvents LblGroup As System.Windows.Forms.Label
    Friend WithEvents LblTitleHead As System.Windows.Forms.Label
    Friend WithEvents TxtGrpTitle As System.Windows.Forms.TextBox
    Friend WithEvents LblPrinter As System.Windows.Forms.Label
    Friend WithEvents CmbPrinter As System.Windows.Forms.ComboBox
    Friend WithEvents GrpType As System.Windows.Forms.GroupBox
    Friend WithEvents RadDaily As System.Windows.Forms.RadioButton
    Friend WithEvents RadMonthly As System.Windows.Forms.RadioButton
    Friend WithEvents CmbFormat As System.Windows.Forms.ComboBox
    Friend WithEvents GrpItem As System.Windows.Forms.GroupBox
    Friend WithEvents ChkMaxMin As System.Windows.Forms.CheckBox
    Friend WithEvents ChkAve As System.Windows.Forms.CheckBox
    Friend WithEvents ChkInst As System.Windows.Forms.CheckBox
    Friend WithEvents GrpRange As System.Windows.Forms.GroupBox
    Friend WithEvents RadAll As System.Windows.Forms.RadioButton
    Friend WithEvents LblTime As System.Windows.Forms.Label
    Friend WithEvents RadRange As System.Windows.Forms.RadioButton
    Friend WithEvents DatePick1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents TimePick1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents LblTo As System.Windows.Forms.Label
    Friend WithEvents DatePick2 As System.Windows.Forms.DateTimePicker
    Friend WithEvents TimePick2 As System.Windows.Forms.DateTimePicker
    Friend WithEvents ChkPrintPage As System.Windows.Forms.CheckBox
    Friend WithEvents BtnMargin As System.Windows.Forms.Button
End Class
