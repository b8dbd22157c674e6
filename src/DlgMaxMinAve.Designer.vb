<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DlgMaxMinAve
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DlgMaxMinAve))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.ChkDisplay3 = New System.Windows.Forms.CheckBox()
        Me.ChkDisplay2 = New System.Windows.Forms.CheckBox()
        Me.ChkDisplay1 = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.LblGroup = New System.Windows.Forms.Label()
        Me.LblGroupHead = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.ChkCH12 = New System.Windows.Forms.CheckBox()
        Me.ChkCH11 = New System.Windows.Forms.CheckBox()
        Me.ChkCH10 = New System.Windows.Forms.CheckBox()
        Me.ChkCH9 = New System.Windows.Forms.CheckBox()
        Me.ChkCH8 = New System.Windows.Forms.CheckBox()
        Me.ChkCH7 = New System.Windows.Forms.CheckBox()
        Me.ChkCH6 = New System.Windows.Forms.CheckBox()
        Me.ChkCH5 = New System.Windows.Forms.CheckBox()
        Me.ChkCH4 = New System.Windows.Forms.CheckBox()
        Me.ChkCH3 = New System.Windows.Forms.CheckBox()
        Me.ChkCH2 = New System.Windows.Forms.CheckBox()
        Me.ChkCH1 = New System.Windows.Forms.CheckBox()
        Me.GrpOpt2 = New System.Windows.Forms.GroupBox()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.RadioButton3 = New System.Windows.Forms.RadioButton()
        Me.GrpRange = New System.Windows.Forms.GroupBox()
        Me.TimePick2 = New System.Windows.Forms.DateTimePicker()
        Me.TimePick1 = New System.Windows.Forms.DateTimePicker()
        Me.DatePick2 = New System.Windows.Forms.DateTimePicker()
        Me.DatePick1 = New System.Windows.Forms.DateTimePicker()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.LblTime = New System.Windows.Forms.Label()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.TxtGrpTitle = New System.Windows.Forms.TextBox()
        Me.LblGrpTitleHead = New System.Windows.Forms.Label()
        Me.ChkPrintPage = New System.Windows.Forms.CheckBox()
        Me.ChkPrint2 = New System.Windows.Forms.CheckBox()
        Me.ChkPrint1 = New System.Windows.Forms.CheckBox()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GrpOpt2.SuspendLayout()
        Me.GrpRange.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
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
        '
        'Cancel_Button
        '
        resources.ApplyResources(Me.Cancel_Button, "Cancel_Button")
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Name = "Cancel_Button"
        '
        'GroupBox2
        '
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Controls.Add(Me.ChkDisplay3)
        Me.GroupBox2.Controls.Add(Me.ChkDisplay2)
        Me.GroupBox2.Controls.Add(Me.ChkDisplay1)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'ChkDisplay3
        '
        resources.ApplyResources(Me.ChkDisplay3, "ChkDisplay3")
        Me.ChkDisplay3.Name = "ChkDisplay3"
        Me.ChkDisplay3.UseVisualStyleBackColor = True
        '
        'ChkDisplay2
        '
        resources.ApplyResources(Me.ChkDisplay2, "ChkDisplay2")
        Me.ChkDisplay2.Name = "ChkDisplay2"
        Me.ChkDisplay2.UseVisualStyleBackColor = True
        '
        'ChkDisplay1
        '
        resources.ApplyResources(Me.ChkDisplay1, "ChkDisplay1")
        Me.ChkDisplay1.Name = "ChkDisplay1"
        Me.ChkDisplay1.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Controls.Add(Me.LblGroup)
        Me.GroupBox1.Controls.Add(Me.LblGroupHead)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'LblGroup
        '
        resources.ApplyResources(Me.LblGroup, "LblGroup")
        Me.LblGroup.Name = "LblGroup"
        '
        'LblGroupHead
        '
        resources.ApplyResources(Me.LblGroupHead, "LblGroupHead")
        Me.LblGroupHead.Name = "LblGroupHead"
        '
        'GroupBox3
        '
        resources.ApplyResources(Me.GroupBox3, "GroupBox3")
        Me.GroupBox3.Controls.Add(Me.ChkCH12)
        Me.GroupBox3.Controls.Add(Me.ChkCH11)
        Me.GroupBox3.Controls.Add(Me.ChkCH10)
        Me.GroupBox3.Controls.Add(Me.ChkCH9)
        Me.GroupBox3.Controls.Add(Me.ChkCH8)
        Me.GroupBox3.Controls.Add(Me.ChkCH7)
        Me.GroupBox3.Controls.Add(Me.ChkCH6)
        Me.GroupBox3.Controls.Add(Me.ChkCH5)
        Me.GroupBox3.Controls.Add(Me.ChkCH4)
        Me.GroupBox3.Controls.Add(Me.ChkCH3)
        Me.GroupBox3.Controls.Add(Me.ChkCH2)
        Me.GroupBox3.Controls.Add(Me.ChkCH1)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.TabStop = False
        '
        'ChkCH12
        '
        resources.ApplyResources(Me.ChkCH12, "ChkCH12")
        Me.ChkCH12.Name = "ChkCH12"
        Me.ChkCH12.UseVisualStyleBackColor = True
        '
        'ChkCH11
        '
        resources.ApplyResources(Me.ChkCH11, "ChkCH11")
        Me.ChkCH11.Name = "ChkCH11"
        Me.ChkCH11.UseVisualStyleBackColor = True
        '
        'ChkCH10
        '
        resources.ApplyResources(Me.ChkCH10, "ChkCH10")
        Me.ChkCH10.Name = "ChkCH10"
        Me.ChkCH10.UseVisualStyleBackColor = True
        '
        'ChkCH9
        '
        resources.ApplyResources(Me.ChkCH9, "ChkCH9")
        Me.ChkCH9.Name = "ChkCH9"
        Me.ChkCH9.UseVisualStyleBackColor = True
        '
        'ChkCH8
        '
        resources.ApplyResources(Me.ChkCH8, "ChkCH8")
        Me.ChkCH8.Name = "ChkCH8"
        Me.ChkCH8.UseVisualStyleBackColor = True
        '
        'ChkCH7
        '
        resources.ApplyResources(Me.ChkCH7, "ChkCH7")
        Me.ChkCH7.Name = "ChkCH7"
        Me.ChkCH7.UseVisualStyleBackColor = True
        '
        'ChkCH6
        '
        resources.ApplyResources(Me.ChkCH6, "ChkCH6")
        Me.ChkCH6.Name = "ChkCH6"
        Me.ChkCH6.UseVisualStyleBackColor = True
        '
        'ChkCH5
        '
        resources.ApplyResources(Me.ChkCH5, "ChkCH5")
        Me.ChkCH5.Name = "ChkCH5"
        Me.ChkCH5.UseVisualStyleBackColor = True
        '
        'ChkCH4
        '
        resources.ApplyResources(Me.ChkCH4, "ChkCH4")
        Me.ChkCH4.Name = "ChkCH4"
        Me.ChkCH4.UseVisualStyleBackColor = True
        '
        'ChkCH3
        '
        resources.ApplyResources(Me.ChkCH3, "ChkCH3")
        Me.ChkCH3.Name = "ChkCH3"
        Me.ChkCH3.UseVisualStyleBackColor = True
        '
        'ChkCH2
        '
        resources.ApplyResources(Me.ChkCH2, "ChkCH2")
        Me.ChkCH2.Name = "ChkCH2"
        Me.ChkCH2.UseVisualStyleBackColor = True
        '
        'ChkCH1
        '
        resources.ApplyResources(Me.ChkCH1, "ChkCH1")
        Me.ChkCH1.Name = "ChkCH1"
        Me.ChkCH1.UseVisualStyleBackColor = True
        '
        'GrpOpt2
        '
        resources.ApplyResources(Me.GrpOpt2, "GrpOpt2")
        Me.GrpOpt2.Controls.Add(Me.RadioButton2)
        Me.GrpOpt2.Controls.Add(Me.RadioButton3)
        Me.GrpOpt2.Controls.Add(Me.GrpRange)
        Me.GrpOpt2.Controls.Add(Me.LblTime)
        Me.GrpOpt2.Controls.Add(Me.RadioButton1)
        Me.GrpOpt2.Name = "GrpOpt2"
        Me.GrpOpt2.TabStop = False
        '
        'RadioButton2
        '
        resources.ApplyResources(Me.RadioButton2, "RadioButton2")
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'RadioButton3
        '
        resources.ApplyResources(Me.RadioButton3, "RadioButton3")
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.UseVisualStyleBackColor = True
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
        'RadioButton1
        '
        resources.ApplyResources(Me.RadioButton1, "RadioButton1")
        Me.RadioButton1.Checked = True
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        resources.ApplyResources(Me.GroupBox4, "GroupBox4")
        Me.GroupBox4.Controls.Add(Me.TxtGrpTitle)
        Me.GroupBox4.Controls.Add(Me.LblGrpTitleHead)
        Me.GroupBox4.Controls.Add(Me.ChkPrintPage)
        Me.GroupBox4.Controls.Add(Me.ChkPrint2)
        Me.GroupBox4.Controls.Add(Me.ChkPrint1)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.TabStop = False
        '
        'TxtGrpTitle
        '
        resources.ApplyResources(Me.TxtGrpTitle, "TxtGrpTitle")
        Me.TxtGrpTitle.Name = "TxtGrpTitle"
        '
        'LblGrpTitleHead
        '
        resources.ApplyResources(Me.LblGrpTitleHead, "LblGrpTitleHead")
        Me.LblGrpTitleHead.Name = "LblGrpTitleHead"
        '
        'ChkPrintPage
        '
        resources.ApplyResources(Me.ChkPrintPage, "ChkPrintPage")
        Me.ChkPrintPage.Name = "ChkPrintPage"
        Me.ChkPrintPage.UseVisualStyleBackColor = True
        '
        'ChkPrint2
        '
        resources.ApplyResources(Me.ChkPrint2, "ChkPrint2")
        Me.ChkPrint2.Name = "ChkPrint2"
        Me.ChkPrint2.UseVisualStyleBackColor = True
        '
        'ChkPrint1
        '
        resources.ApplyResources(Me.ChkPrint1, "ChkPrint1")
        Me.ChkPrint1.Name = "ChkPrint1"
        Me.ChkPrint1.UseVisualStyleBackColor = True
        '
        'DlgMaxMinAve
        '
        Me.AcceptButton = Me.OK_Button
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GrpOpt2)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DlgMaxMinAve"
        Me.ShowInTaskbar = False
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GrpOpt2.ResumeLayout(False)
        Me.GrpOpt2.PerformLayout()
        Me.GrpRange.ResumeLayout(False)
        Me.GrpRange.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents ChkDisplay3 As System.Windows.Forms.CheckBox
    Friend WithEvents ChkDisplay2 As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents LblGroup As System.Windows.Forms.Label
    Friend WithEvents LblGroupHead As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents ChkCH4 As System.Windows.Forms.CheckBox
    Friend WithEvents ChkCH3 As System.Windows.Forms.CheckBox
    Friend WithEvents ChkCH2 As System.Windows.Forms.CheckBox
    Friend WithEvents ChkCH1 As System.Windows.Forms.CheckBox
    Friend WithEvents ChkCH12 As System.Windows.Forms.CheckBox
    Friend WithEvents ChkCH11 As System.Windows.Forms.CheckBox
    Friend WithEvents ChkCH10 As System.Windows.Forms.CheckBox
    Friend WithEvents ChkCH9 As System.Windows.Forms.CheckBox
    Friend WithEvents ChkCH8 As System.Windows.Forms.CheckBox
    Friend WithEvents ChkCH7 As System.Windows.Forms.CheckBox
    Friend WithEvents ChkCH6 As System.Windows.Forms.CheckBox
    Friend WithEvents ChkCH5 As System.Windows.Forms.CheckBox
    Friend WithEvents GrpOpt2 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents GrpRange As System.Windows.Forms.GroupBox
    Friend WithEvents TimePick2 As System.Windows.Forms.DateTimePicker
    Friend WithEvents TimePick1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents DatePick2 As System.Windows.Forms.DateTimePicker
    Friend WithEvents DatePick1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents LblTime As System.Windows.Forms.Label
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents ChkPrint1 As System.Windows.Forms.CheckBox
    Friend WithEvents ChkPrint2 As System.Windows.Forms.CheckBox
    Friend WithEvents ChkDisplay1 As System.Windows.Forms.CheckBox
    Friend WithEvents TxtGrpTitle As System.Windows.Forms.TextBox
    Friend WithEvents LblGrpTitleHead As System.Windows.Forms.Label
    Friend WithEvents ChkPrintPage As System.Windows.Forms.CheckBox
End Class
