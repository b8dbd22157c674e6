<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DlgInstValue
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DlgInstValue))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.BtnAccept = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.BtnPreview = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.LblGroupHead = New System.Windows.Forms.Label()
        Me.ChkPrintPage = New System.Windows.Forms.CheckBox()
        Me.LblGrpTitleHead = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.LblPrintPaperSize = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.LblPrintLandscape = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GrpOpt2 = New System.Windows.Forms.GroupBox()
        Me.RadioButton4 = New System.Windows.Forms.RadioButton()
        Me.GrpRange = New System.Windows.Forms.GroupBox()
        Me.TimePick2 = New System.Windows.Forms.DateTimePicker()
        Me.TimePick1 = New System.Windows.Forms.DateTimePicker()
        Me.DatePick2 = New System.Windows.Forms.DateTimePicker()
        Me.DatePick1 = New System.Windows.Forms.DateTimePicker()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.LblTime = New System.Windows.Forms.Label()
        Me.RadioButton3 = New System.Windows.Forms.RadioButton()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.NudColumn = New System.Windows.Forms.NumericUpDown()
        Me.BtnMargin = New System.Windows.Forms.Button()
        Me.LblGroup = New System.Windows.Forms.Label()
        Me.BtnPrinter = New System.Windows.Forms.Button()
        Me.CmbPrinter = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TxtGrpTitle = New System.Windows.Forms.TextBox()
        Me.DgvInstHead = New System.Windows.Forms.DataGridView()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.LblPrintPages = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GrpOpt2.SuspendLayout()
        Me.GrpRange.SuspendLayout()
        CType(Me.NudColumn, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DgvInstHead, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        resources.ApplyResources(Me.TableLayoutPanel1, "TableLayoutPanel1")
        Me.TableLayoutPanel1.Controls.Add(Me.BtnAccept, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        '
        'BtnAccept
        '
        resources.ApplyResources(Me.BtnAccept, "BtnAccept")
        Me.BtnAccept.Name = "BtnAccept"
        '
        'Cancel_Button
        '
        resources.ApplyResources(Me.Cancel_Button, "Cancel_Button")
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Name = "Cancel_Button"
        '
        'OK_Button
        '
        resources.ApplyResources(Me.OK_Button, "OK_Button")
        Me.OK_Button.Name = "OK_Button"
        '
        'BtnPreview
        '
        resources.ApplyResources(Me.BtnPreview, "BtnPreview")
        Me.BtnPreview.Name = "BtnPreview"
        Me.BtnPreview.UseVisualStyleBackColor = True
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.BackColor = System.Drawing.SystemColors.Window
        Me.Label4.Name = "Label4"
        '
        'LblGroupHead
        '
        resources.ApplyResources(Me.LblGroupHead, "LblGroupHead")
        Me.LblGroupHead.Name = "LblGroupHead"
        '
        'ChkPrintPage
        '
        resources.ApplyResources(Me.ChkPrintPage, "ChkPrintPage")
        Me.ChkPrintPage.Name = "ChkPrintPage"
        Me.ChkPrintPage.UseVisualStyleBackColor = True
        '
        'LblGrpTitleHead
        '
        resources.ApplyResources(Me.LblGrpTitleHead, "LblGrpTitleHead")
        Me.LblGrpTitleHead.Name = "LblGrpTitleHead"
        '
        'GroupBox1
        '
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Controls.Add(Me.LblPrintPaperSize)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.LblPrintLandscape)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'LblPrintPaperSize
        '
        resources.ApplyResources(Me.LblPrintPaperSize, "LblPrintPaperSize")
        Me.LblPrintPaperSize.Name = "LblPrintPaperSize"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'LblPrintLandscape
        '
        resources.ApplyResources(Me.LblPrintLandscape, "LblPrintLandscape")
        Me.LblPrintLandscape.Name = "LblPrintLandscape"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'GrpOpt2
        '
        resources.ApplyResources(Me.GrpOpt2, "GrpOpt2")
        Me.GrpOpt2.Controls.Add(Me.RadioButton4)
        Me.GrpOpt2.Controls.Add(Me.GrpRange)
        Me.GrpOpt2.Controls.Add(Me.LblTime)
        Me.GrpOpt2.Controls.Add(Me.RadioButton3)
        Me.GrpOpt2.Name = "GrpOpt2"
        Me.GrpOpt2.TabStop = False
        '
        'RadioButton4
        '
        resources.ApplyResources(Me.RadioButton4, "RadioButton4")
        Me.RadioButton4.Name = "RadioButton4"
        Me.RadioButton4.UseVisualStyleBackColor = True
        '
        'GrpRange
        '
        resources.ApplyResources(Me.GrpRange, "GrpRange")
        Me.GrpRange.Controls.Add(Me.TimePick2)
        Me.GrpRange.Controls.Add(Me.TimePick1)
        Me.GrpRange.Controls.Add(Me.DatePick2)
        Me.GrpRange.Controls.Add(Me.DatePick1)
        Me.GrpRange.Controls.Add(Me.Label6)
        Me.GrpRange.Controls.Add(Me.Label7)
        Me.GrpRange.Name = "GrpRange"
        Me.GrpRange.TabStop = False
        '
        'TimePick2
        '
        resources.ApplyResources(Me.TimePick2, "TimePick2")
        Me.TimePick2.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.TimePick2.MaxDate = New Date(2099, 12, 31, 0, 0, 0, 0)
        Me.TimePick2.MinDate = New Date(2000, 1, 1, 0, 0, 0, 0)
        Me.TimePick2.Name = "TimePick2"
        Me.TimePick2.ShowUpDown = True
        '
        'TimePick1
        '
        resources.ApplyResources(Me.TimePick1, "TimePick1")
        Me.TimePick1.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.TimePick1.MaxDate = New Date(2099, 12, 31, 0, 0, 0, 0)
        Me.TimePick1.MinDate = New Date(2000, 1, 1, 0, 0, 0, 0)
        Me.TimePick1.Name = "TimePick1"
        Me.TimePick1.ShowUpDown = True
        '
        'DatePick2
        '
        resources.ApplyResources(Me.DatePick2, "DatePick2")
        Me.DatePick2.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.DatePick2.MaxDate = New Date(2099, 12, 31, 0, 0, 0, 0)
        Me.DatePick2.MinDate = New Date(2000, 1, 1, 0, 0, 0, 0)
        Me.DatePick2.Name = "DatePick2"
        '
        'DatePick1
        '
        resources.ApplyResources(Me.DatePick1, "DatePick1")
        Me.DatePick1.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.DatePick1.MaxDate = New Date(2099, 12, 31, 0, 0, 0, 0)
        Me.DatePick1.MinDate = New Date(2000, 1, 1, 0, 0, 0, 0)
        Me.DatePick1.Name = "DatePick1"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'LblTime
        '
        resources.ApplyResources(Me.LblTime, "LblTime")
        Me.LblTime.Name = "LblTime"
        '
        'RadioButton3
        '
        resources.ApplyResources(Me.RadioButton3, "RadioButton3")
        Me.RadioButton3.Checked = True
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.TabStop = True
        Me.RadioButton3.UseVisualStyleBackColor = True
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'NudColumn
        '
        resources.ApplyResources(Me.NudColumn, "NudColumn")
        Me.NudColumn.Name = "NudColumn"
        '
        'BtnMargin
        '
        resources.ApplyResources(Me.BtnMargin, "BtnMargin")
        Me.BtnMargin.Name = "BtnMargin"
        Me.BtnMargin.UseVisualStyleBackColor = True
        '
        'LblGroup
        '
        resources.ApplyResources(Me.LblGroup, "LblGroup")
        Me.LblGroup.Name = "LblGroup"
        '
        'BtnPrinter
        '
        resources.ApplyResources(Me.BtnPrinter, "BtnPrinter")
        Me.BtnPrinter.Name = "BtnPrinter"
        Me.BtnPrinter.UseVisualStyleBackColor = True
        '
        'CmbPrinter
        '
        resources.ApplyResources(Me.CmbPrinter, "CmbPrinter")
        Me.CmbPrinter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbPrinter.FormattingEnabled = True
        Me.CmbPrinter.Name = "CmbPrinter"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'TxtGrpTitle
        '
        resources.ApplyResources(Me.TxtGrpTitle, "TxtGrpTitle")
        Me.TxtGrpTitle.Name = "TxtGrpTitle"
        '
        'DgvInstHead
        '
        resources.ApplyResources(Me.DgvInstHead, "DgvInstHead")
        Me.DgvInstHead.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.DgvInstHead.Name = "DgvInstHead"
        Me.DgvInstHead.RowHeadersVisible = False
        Me.DgvInstHead.RowTemplate.Height = 21
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        '
        'LblPrintPages
        '
        resources.ApplyResources(Me.LblPrintPages, "LblPrintPages")
        Me.LblPrintPages.Name = "LblPrintPages"
        '
        'DlgInstValue
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.LblPrintPages)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.DgvInstHead)
        Me.Controls.Add(Me.TxtGrpTitle)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.CmbPrinter)
        Me.Controls.Add(Me.BtnPrinter)
        Me.Controls.Add(Me.LblGroup)
        Me.Controls.Add(Me.BtnMargin)
        Me.Controls.Add(Me.NudColumn)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.GrpOpt2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.LblGrpTitleHead)
        Me.Controls.Add(Me.ChkPrintPage)
        Me.Controls.Add(Me.LblGroupHead)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.BtnPreview)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DlgInstValue"
        Me.ShowInTaskbar = False
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GrpOpt2.ResumeLayout(False)
        Me.GrpOpt2.PerformLayout()
        Me.GrpRange.ResumeLayout(False)
        Me.GrpRange.PerformLayout()
        CType(Me.NudColumn, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DgvInstHead, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents BtnPreview As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents LblGroupHead As System.Windows.Forms.Label
    Friend WithEvents ChkPrintPage As System.Windows.Forms.CheckBox
    Friend WithEvents LblGrpTitleHead As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GrpOpt2 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton4 As System.Windows.Forms.RadioButton
    Friend WithEvents GrpRange As System.Windows.Forms.GroupBox
    Friend WithEvents TimePick2 As System.Windows.Forms.DateTimePicker
    Friend WithEvents TimePick1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents DatePick2 As System.Windows.Forms.DateTimePicker
    Friend WithEvents DatePick1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents LblTime As System.Windows.Forms.Label
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents NudColumn As System.Windows.Forms.NumericUpDown
    Friend WithEvents BtnMargin As System.Windows.Forms.Button
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents BtnAccept As System.Windows.Forms.Button
    Friend WithEvents LblGroup As System.Windows.Forms.Label
    Friend WithEvents BtnPrinter As System.Windows.Forms.Button
    Friend WithEvents CmbPrinter As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TxtGrpTitle As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents LblPrintLandscape As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents LblPrintPaperSize As System.Windows.Forms.Label
    Friend WithEvents DgvInstHead As System.Windows.Forms.DataGridView
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents LblPrintPages As System.Windows.Forms.Label

End Class
