<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DlgOption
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DlgOption))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.RadioDate3 = New System.Windows.Forms.RadioButton()
        Me.RadioDate4 = New System.Windows.Forms.RadioButton()
        Me.RadioDate2 = New System.Windows.Forms.RadioButton()
        Me.RadioDate1 = New System.Windows.Forms.RadioButton()
        Me.GrpRT = New System.Windows.Forms.GroupBox()
        Me.UpdPortNo = New System.Windows.Forms.NumericUpDown()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.TextHost1 = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.TextHost2 = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.TextHost3 = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.TextHost4 = New System.Windows.Forms.TextBox()
        Me.TextBox6 = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.UpdStation = New System.Windows.Forms.NumericUpDown()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.ComboCyc = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.TextPass = New System.Windows.Forms.TextBox()
        Me.TextUser = New System.Windows.Forms.TextBox()
        Me.TextFtp = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.BtnGrid = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.BtnBG = New System.Windows.Forms.Button()
        Me.PicPreview = New System.Windows.Forms.PictureBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.CheckScale = New System.Windows.Forms.CheckBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.RadioUser2 = New System.Windows.Forms.RadioButton()
        Me.RadioUser1 = New System.Windows.Forms.RadioButton()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.BtnFolder = New System.Windows.Forms.Button()
        Me.TextSecFolder = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.TabComm = New System.Windows.Forms.TabControl()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.PnlBack = New System.Windows.Forms.Panel()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.TextName = New System.Windows.Forms.TextBox()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.TabPage6 = New System.Windows.Forms.TabPage()
        Me.TabPage7 = New System.Windows.Forms.TabPage()
        Me.TabPage8 = New System.Windows.Forms.TabPage()
        Me.TabPage9 = New System.Windows.Forms.TabPage()
        Me.TabPage10 = New System.Windows.Forms.TabPage()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GrpRT.SuspendLayout()
        CType(Me.UpdPortNo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UpdStation, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.PicPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabComm.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.PnlBack.SuspendLayout()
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
        'GroupBox4
        '
        resources.ApplyResources(Me.GroupBox4, "GroupBox4")
        Me.GroupBox4.Controls.Add(Me.RadioDate3)
        Me.GroupBox4.Controls.Add(Me.RadioDate4)
        Me.GroupBox4.Controls.Add(Me.RadioDate2)
        Me.GroupBox4.Controls.Add(Me.RadioDate1)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.TabStop = False
        '
        'RadioDate3
        '
        resources.ApplyResources(Me.RadioDate3, "RadioDate3")
        Me.RadioDate3.Name = "RadioDate3"
        Me.RadioDate3.TabStop = True
        Me.RadioDate3.UseVisualStyleBackColor = True
        '
        'RadioDate4
        '
        resources.ApplyResources(Me.RadioDate4, "RadioDate4")
        Me.RadioDate4.Name = "RadioDate4"
        Me.RadioDate4.TabStop = True
        Me.RadioDate4.UseVisualStyleBackColor = True
        '
        'RadioDate2
        '
        resources.ApplyResources(Me.RadioDate2, "RadioDate2")
        Me.RadioDate2.Name = "RadioDate2"
        Me.RadioDate2.TabStop = True
        Me.RadioDate2.UseVisualStyleBackColor = True
        '
        'RadioDate1
        '
        resources.ApplyResources(Me.RadioDate1, "RadioDate1")
        Me.RadioDate1.Name = "RadioDate1"
        Me.RadioDate1.TabStop = True
        Me.RadioDate1.UseVisualStyleBackColor = True
        '
        'GrpRT
        '
        resources.ApplyResources(Me.GrpRT, "GrpRT")
        Me.GrpRT.Controls.Add(Me.UpdPortNo)
        Me.GrpRT.Controls.Add(Me.Label14)
        Me.GrpRT.Controls.Add(Me.TextHost1)
        Me.GrpRT.Controls.Add(Me.Label10)
        Me.GrpRT.Controls.Add(Me.TextHost2)
        Me.GrpRT.Controls.Add(Me.Label11)
        Me.GrpRT.Controls.Add(Me.TextHost3)
        Me.GrpRT.Controls.Add(Me.Label12)
        Me.GrpRT.Controls.Add(Me.TextHost4)
        Me.GrpRT.Controls.Add(Me.TextBox6)
        Me.GrpRT.Controls.Add(Me.Label13)
        Me.GrpRT.Controls.Add(Me.UpdStation)
        Me.GrpRT.Controls.Add(Me.Label9)
        Me.GrpRT.Controls.Add(Me.ComboCyc)
        Me.GrpRT.Controls.Add(Me.Label8)
        Me.GrpRT.Name = "GrpRT"
        Me.GrpRT.TabStop = False
        '
        'UpdPortNo
        '
        resources.ApplyResources(Me.UpdPortNo, "UpdPortNo")
        Me.UpdPortNo.Maximum = New Decimal(New Integer() {502, 0, 0, 0})
        Me.UpdPortNo.Name = "UpdPortNo"
        Me.UpdPortNo.Value = New Decimal(New Integer() {502, 0, 0, 0})
        '
        'Label14
        '
        resources.ApplyResources(Me.Label14, "Label14")
        Me.Label14.Name = "Label14"
        '
        'TextHost1
        '
        resources.ApplyResources(Me.TextHost1, "TextHost1")
        Me.TextHost1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextHost1.Name = "TextHost1"
        '
        'Label10
        '
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.BackColor = System.Drawing.SystemColors.Window
        Me.Label10.Name = "Label10"
        '
        'TextHost2
        '
        resources.ApplyResources(Me.TextHost2, "TextHost2")
        Me.TextHost2.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextHost2.Name = "TextHost2"
        '
        'Label11
        '
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.BackColor = System.Drawing.SystemColors.Window
        Me.Label11.Name = "Label11"
        '
        'TextHost3
        '
        resources.ApplyResources(Me.TextHost3, "TextHost3")
        Me.TextHost3.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextHost3.Name = "TextHost3"
        '
        'Label12
        '
        resources.ApplyResources(Me.Label12, "Label12")
        Me.Label12.BackColor = System.Drawing.SystemColors.Window
        Me.Label12.Name = "Label12"
        '
        'TextHost4
        '
        resources.ApplyResources(Me.TextHost4, "TextHost4")
        Me.TextHost4.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextHost4.Name = "TextHost4"
        '
        'TextBox6
        '
        resources.ApplyResources(Me.TextBox6, "TextBox6")
        Me.TextBox6.BackColor = System.Drawing.SystemColors.Window
        Me.TextBox6.Name = "TextBox6"
        Me.TextBox6.ReadOnly = True
        Me.TextBox6.ShortcutsEnabled = False
        '
        'Label13
        '
        resources.ApplyResources(Me.Label13, "Label13")
        Me.Label13.Name = "Label13"
        '
        'UpdStation
        '
        resources.ApplyResources(Me.UpdStation, "UpdStation")
        Me.UpdStation.Maximum = New Decimal(New Integer() {99, 0, 0, 0})
        Me.UpdStation.Name = "UpdStation"
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        '
        'ComboCyc
        '
        resources.ApplyResources(Me.ComboCyc, "ComboCyc")
        Me.ComboCyc.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboCyc.FormattingEnabled = True
        Me.ComboCyc.Items.AddRange(New Object() {resources.GetString("ComboCyc.Items"), resources.GetString("ComboCyc.Items1"), resources.GetString("ComboCyc.Items2"), resources.GetString("ComboCyc.Items3"), resources.GetString("ComboCyc.Items4"), resources.GetString("ComboCyc.Items5"), resources.GetString("ComboCyc.Items6"), resources.GetString("ComboCyc.Items7")})
        Me.ComboCyc.Name = "ComboCyc"
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'GroupBox2
        '
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Controls.Add(Me.TextPass)
        Me.GroupBox2.Controls.Add(Me.TextUser)
        Me.GroupBox2.Controls.Add(Me.TextFtp)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'TextPass
        '
        resources.ApplyResources(Me.TextPass, "TextPass")
        Me.TextPass.Name = "TextPass"
        Me.TextPass.ShortcutsEnabled = False
        '
        'TextUser
        '
        resources.ApplyResources(Me.TextUser, "TextUser")
        Me.TextUser.Name = "TextUser"
        Me.TextUser.ShortcutsEnabled = False
        '
        'TextFtp
        '
        resources.ApplyResources(Me.TextFtp, "TextFtp")
        Me.TextFtp.BackColor = System.Drawing.SystemColors.Window
        Me.TextFtp.Name = "TextFtp"
        Me.TextFtp.ShortcutsEnabled = False
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'GroupBox1
        '
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.BtnGrid)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.BtnBG)
        Me.GroupBox1.Controls.Add(Me.PicPreview)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'BtnGrid
        '
        resources.ApplyResources(Me.BtnGrid, "BtnGrid")
        Me.BtnGrid.BackColor = System.Drawing.Color.White
        Me.BtnGrid.Name = "BtnGrid"
        Me.BtnGrid.UseVisualStyleBackColor = False
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'BtnBG
        '
        resources.ApplyResources(Me.BtnBG, "BtnBG")
        Me.BtnBG.BackColor = System.Drawing.Color.White
        Me.BtnBG.Name = "BtnBG"
        Me.BtnBG.UseVisualStyleBackColor = False
        '
        'PicPreview
        '
        resources.ApplyResources(Me.PicPreview, "PicPreview")
        Me.PicPreview.BackColor = System.Drawing.Color.White
        Me.PicPreview.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PicPreview.Name = "PicPreview"
        Me.PicPreview.TabStop = False
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'TabControl1
        '
        resources.ApplyResources(Me.TabControl1, "TabControl1")
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        '
        'TabPage1
        '
        resources.ApplyResources(Me.TabPage1, "TabPage1")
        Me.TabPage1.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage1.Controls.Add(Me.GroupBox5)
        Me.TabPage1.Controls.Add(Me.GroupBox3)
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Controls.Add(Me.GroupBox4)
        Me.TabPage1.Name = "TabPage1"
        '
        'GroupBox5
        '
        resources.ApplyResources(Me.GroupBox5, "GroupBox5")
        Me.GroupBox5.Controls.Add(Me.CheckScale)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.TabStop = False
        '
        'CheckScale
        '
        resources.ApplyResources(Me.CheckScale, "CheckScale")
        Me.CheckScale.Name = "CheckScale"
        Me.CheckScale.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        resources.ApplyResources(Me.GroupBox3, "GroupBox3")
        Me.GroupBox3.Controls.Add(Me.RadioUser2)
        Me.GroupBox3.Controls.Add(Me.RadioUser1)
        Me.GroupBox3.Controls.Add(Me.Label17)
        Me.GroupBox3.Controls.Add(Me.BtnFolder)
        Me.GroupBox3.Controls.Add(Me.TextSecFolder)
        Me.GroupBox3.Controls.Add(Me.Label16)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.TabStop = False
        '
        'RadioUser2
        '
        resources.ApplyResources(Me.RadioUser2, "RadioUser2")
        Me.RadioUser2.Name = "RadioUser2"
        Me.RadioUser2.TabStop = True
        Me.RadioUser2.UseVisualStyleBackColor = True
        '
        'RadioUser1
        '
        resources.ApplyResources(Me.RadioUser1, "RadioUser1")
        Me.RadioUser1.Name = "RadioUser1"
        Me.RadioUser1.TabStop = True
        Me.RadioUser1.UseVisualStyleBackColor = True
        '
        'Label17
        '
        resources.ApplyResources(Me.Label17, "Label17")
        Me.Label17.Name = "Label17"
        '
        'BtnFolder
        '
        resources.ApplyResources(Me.BtnFolder, "BtnFolder")
        Me.BtnFolder.Name = "BtnFolder"
        Me.BtnFolder.UseVisualStyleBackColor = True
        '
        'TextSecFolder
        '
        resources.ApplyResources(Me.TextSecFolder, "TextSecFolder")
        Me.TextSecFolder.Name = "TextSecFolder"
        Me.TextSecFolder.ReadOnly = True
        '
        'Label16
        '
        resources.ApplyResources(Me.Label16, "Label16")
        Me.Label16.Name = "Label16"
        '
        'TabPage2
        '
        resources.ApplyResources(Me.TabPage2, "TabPage2")
        Me.TabPage2.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage2.Controls.Add(Me.TabComm)
        Me.TabPage2.Name = "TabPage2"
        '
        'TabComm
        '
        resources.ApplyResources(Me.TabComm, "TabComm")
        Me.TabComm.Controls.Add(Me.TabPage3)
        Me.TabComm.Controls.Add(Me.TabPage4)
        Me.TabComm.Controls.Add(Me.TabPage5)
        Me.TabComm.Controls.Add(Me.TabPage6)
        Me.TabComm.Controls.Add(Me.TabPage7)
        Me.TabComm.Controls.Add(Me.TabPage8)
        Me.TabComm.Controls.Add(Me.TabPage9)
        Me.TabComm.Controls.Add(Me.TabPage10)
        Me.TabComm.Name = "TabComm"
        Me.TabComm.SelectedIndex = 0
        '
        'TabPage3
        '
        resources.ApplyResources(Me.TabPage3, "TabPage3")
        Me.TabPage3.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage3.Controls.Add(Me.PnlBack)
        Me.TabPage3.Name = "TabPage3"
        '
        'PnlBack
        '
        resources.ApplyResources(Me.PnlBack, "PnlBack")
        Me.PnlBack.BackColor = System.Drawing.SystemColors.Control
        Me.PnlBack.Controls.Add(Me.Label15)
        Me.PnlBack.Controls.Add(Me.GrpRT)
        Me.PnlBack.Controls.Add(Me.GroupBox2)
        Me.PnlBack.Controls.Add(Me.TextName)
        Me.PnlBack.Name = "PnlBack"
        '
        'Label15
        '
        resources.ApplyResources(Me.Label15, "Label15")
        Me.Label15.Name = "Label15"
        '
        'TextName
        '
        resources.ApplyResources(Me.TextName, "TextName")
        Me.TextName.BackColor = System.Drawing.SystemColors.Window
        Me.TextName.Name = "TextName"
        Me.TextName.ShortcutsEnabled = False
        '
        'TabPage4
        '
        resources.ApplyResources(Me.TabPage4, "TabPage4")
        Me.TabPage4.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage4.Name = "TabPage4"
        '
        'TabPage5
        '
        resources.ApplyResources(Me.TabPage5, "TabPage5")
        Me.TabPage5.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage5.Name = "TabPage5"
        '
        'TabPage6
        '
        resources.ApplyResources(Me.TabPage6, "TabPage6")
        Me.TabPage6.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage6.Name = "TabPage6"
        '
        'TabPage7
        '
        resources.ApplyResources(Me.TabPage7, "TabPage7")
        Me.TabPage7.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage7.Name = "TabPage7"
        '
        'TabPage8
        '
        resources.ApplyResources(Me.TabPage8, "TabPage8")
        Me.TabPage8.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage8.Name = "TabPage8"
        '
        'TabPage9
        '
        resources.ApplyResources(Me.TabPage9, "TabPage9")
        Me.TabPage9.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage9.Name = "TabPage9"
        '
        'TabPage10
        '
        resources.ApplyResources(Me.TabPage10, "TabPage10")
        Me.TabPage10.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage10.Name = "TabPage10"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.BackColor = System.Drawing.SystemColors.Window
        Me.Label4.Name = "Label4"
        '
        'DlgOption
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DlgOption"
        Me.ShowInTaskbar = False
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GrpRT.ResumeLayout(False)
        Me.GrpRT.PerformLayout()
        CType(Me.UpdPortNo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UpdStation, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.PicPreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabComm.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.PnlBack.ResumeLayout(False)
        Me.PnlBack.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioDate3 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioDate4 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioDate2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioDate1 As System.Windows.Forms.RadioButton
    Friend WithEvents GrpRT As System.Windows.Forms.GroupBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents ComboCyc As System.Windows.Forms.ComboBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents TextPass As System.Windows.Forms.TextBox
    Friend WithEvents TextUser As System.Windows.Forms.TextBox
    Friend WithEvents TextFtp As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents BtnGrid As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents BtnBG As System.Windows.Forms.Button
    Friend WithEvents PicPreview As System.Windows.Forms.PictureBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents UpdStation As System.Windows.Forms.NumericUpDown
    Friend WithEvents UpdPortNo As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents TextHost1 As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents TextHost2 As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents TextHost3 As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents TextHost4 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TabComm As System.Windows.Forms.TabControl
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents PnlBack As System.Windows.Forms.Panel
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents TextName As System.Windows.Forms.TextBox
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage6 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage7 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage8 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage9 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage10 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents TextSecFolder As System.Windows.Forms.TextBox
    Friend WithEvents BtnFolder As System.Windows.Forms.Button
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents RadioUser1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioUser2 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents CheckScale As System.Windows.Forms.CheckBox
End Class
