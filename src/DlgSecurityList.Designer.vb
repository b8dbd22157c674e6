<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DlgSecurityList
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DlgSecurityList))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.SecmDisplay_Button = New System.Windows.Forms.Button()
        Me.TableLayoutPanel5 = New System.Windows.Forms.TableLayoutPanel()
        Me.Import_Button = New System.Windows.Forms.Button()
        Me.Export_Button = New System.Windows.Forms.Button()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.CheckDmtDelete = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel7 = New System.Windows.Forms.TableLayoutPanel()
        Me.FilterAccept_Button = New System.Windows.Forms.Button()
        Me.FilterClear_Button = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.ComboSingSts = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.dtpPriodEnd = New System.Windows.Forms.DateTimePicker()
        Me.dtpPriodStart = New System.Windows.Forms.DateTimePicker()
        Me.TextBatchInf = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel()
        Me.BatchInfReg_Button = New System.Windows.Forms.Button()
        Me.BatchInfEdt_Button = New System.Windows.Forms.Button()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.DisplayItemSelect_Button = New System.Windows.Forms.Button()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.RecFileRead_Button = New System.Windows.Forms.Button()
        Me.TableLayoutPanel6 = New System.Windows.Forms.TableLayoutPanel()
        Me.RecoderSetting_Button = New System.Windows.Forms.Button()
        Me.ComboRecoder = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PnlList = New System.Windows.Forms.Panel()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Panel1.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.TableLayoutPanel5.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TableLayoutPanel7.SuspendLayout()
        Me.TableLayoutPanel4.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TableLayoutPanel6.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Label4)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Window
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'TableLayoutPanel3
        '
        resources.ApplyResources(Me.TableLayoutPanel3, "TableLayoutPanel3")
        Me.TableLayoutPanel3.Controls.Add(Me.SecmDisplay_Button, 0, 0)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        '
        'SecmDisplay_Button
        '
        resources.ApplyResources(Me.SecmDisplay_Button, "SecmDisplay_Button")
        Me.SecmDisplay_Button.Name = "SecmDisplay_Button"
        Me.ToolTip1.SetToolTip(Me.SecmDisplay_Button, resources.GetString("SecmDisplay_Button.ToolTip"))
        '
        'TableLayoutPanel5
        '
        resources.ApplyResources(Me.TableLayoutPanel5, "TableLayoutPanel5")
        Me.TableLayoutPanel5.Controls.Add(Me.Import_Button, 0, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.Export_Button, 1, 0)
        Me.TableLayoutPanel5.Name = "TableLayoutPanel5"
        '
        'Import_Button
        '
        resources.ApplyResources(Me.Import_Button, "Import_Button")
        Me.Import_Button.Name = "Import_Button"
        Me.ToolTip1.SetToolTip(Me.Import_Button, resources.GetString("Import_Button.ToolTip"))
        '
        'Export_Button
        '
        resources.ApplyResources(Me.Export_Button, "Export_Button")
        Me.Export_Button.Name = "Export_Button"
        Me.ToolTip1.SetToolTip(Me.Export_Button, resources.GetString("Export_Button.ToolTip"))
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.CheckDmtDelete)
        Me.Panel2.Controls.Add(Me.GroupBox1)
        Me.Panel2.Controls.Add(Me.Label2)
        Me.Panel2.Controls.Add(Me.TableLayoutPanel4)
        Me.Panel2.Controls.Add(Me.TableLayoutPanel2)
        Me.Panel2.Controls.Add(Me.TableLayoutPanel1)
        Me.Panel2.Controls.Add(Me.TableLayoutPanel6)
        Me.Panel2.Controls.Add(Me.ComboRecoder)
        Me.Panel2.Controls.Add(Me.Label1)
        resources.ApplyResources(Me.Panel2, "Panel2")
        Me.Panel2.Name = "Panel2"
        '
        'CheckDmtDelete
        '
        resources.ApplyResources(Me.CheckDmtDelete, "CheckDmtDelete")
        Me.CheckDmtDelete.Name = "CheckDmtDelete"
        Me.ToolTip1.SetToolTip(Me.CheckDmtDelete, resources.GetString("CheckDmtDelete.ToolTip"))
        Me.CheckDmtDelete.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Controls.Add(Me.TableLayoutPanel7)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.ComboSingSts)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.dtpPriodEnd)
        Me.GroupBox1.Controls.Add(Me.dtpPriodStart)
        Me.GroupBox1.Controls.Add(Me.TextBatchInf)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'TableLayoutPanel7
        '
        resources.ApplyResources(Me.TableLayoutPanel7, "TableLayoutPanel7")
        Me.TableLayoutPanel7.Controls.Add(Me.FilterAccept_Button, 0, 0)
        Me.TableLayoutPanel7.Controls.Add(Me.FilterClear_Button, 0, 0)
        Me.TableLayoutPanel7.Name = "TableLayoutPanel7"
        '
        'FilterAccept_Button
        '
        resources.ApplyResources(Me.FilterAccept_Button, "FilterAccept_Button")
        Me.FilterAccept_Button.Name = "FilterAccept_Button"
        Me.FilterAccept_Button.UseVisualStyleBackColor = True
        '
        'FilterClear_Button
        '
        resources.ApplyResources(Me.FilterClear_Button, "FilterClear_Button")
        Me.FilterClear_Button.Name = "FilterClear_Button"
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
        'ComboSingSts
        '
        Me.ComboSingSts.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboSingSts.FormattingEnabled = True
        resources.ApplyResources(Me.ComboSingSts, "ComboSingSts")
        Me.ComboSingSts.Name = "ComboSingSts"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'dtpPriodEnd
        '
        Me.dtpPriodEnd.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        resources.ApplyResources(Me.dtpPriodEnd, "dtpPriodEnd")
        Me.dtpPriodEnd.Name = "dtpPriodEnd"
        '
        'dtpPriodStart
        '
        resources.ApplyResources(Me.dtpPriodStart, "dtpPriodStart")
        Me.dtpPriodStart.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpPriodStart.Name = "dtpPriodStart"
        '
        'TextBatchInf
        '
        resources.ApplyResources(Me.TextBatchInf, "TextBatchInf")
        Me.TextBatchInf.Name = "TextBatchInf"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'TableLayoutPanel4
        '
        resources.ApplyResources(Me.TableLayoutPanel4, "TableLayoutPanel4")
        Me.TableLayoutPanel4.Controls.Add(Me.BatchInfReg_Button, 0, 0)
        Me.TableLayoutPanel4.Controls.Add(Me.BatchInfEdt_Button, 0, 0)
        Me.TableLayoutPanel4.Name = "TableLayoutPanel4"
        '
        'BatchInfReg_Button
        '
        resources.ApplyResources(Me.BatchInfReg_Button, "BatchInfReg_Button")
        Me.BatchInfReg_Button.Name = "BatchInfReg_Button"
        Me.ToolTip1.SetToolTip(Me.BatchInfReg_Button, resources.GetString("BatchInfReg_Button.ToolTip"))
        Me.BatchInfReg_Button.UseVisualStyleBackColor = True
        '
        'BatchInfEdt_Button
        '
        resources.ApplyResources(Me.BatchInfEdt_Button, "BatchInfEdt_Button")
        Me.BatchInfEdt_Button.Name = "BatchInfEdt_Button"
        Me.ToolTip1.SetToolTip(Me.BatchInfEdt_Button, resources.GetString("BatchInfEdt_Button.ToolTip"))
        '
        'TableLayoutPanel2
        '
        resources.ApplyResources(Me.TableLayoutPanel2, "TableLayoutPanel2")
        Me.TableLayoutPanel2.Controls.Add(Me.DisplayItemSelect_Button, 0, 0)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        '
        'DisplayItemSelect_Button
        '
        resources.ApplyResources(Me.DisplayItemSelect_Button, "DisplayItemSelect_Button")
        Me.DisplayItemSelect_Button.Name = "DisplayItemSelect_Button"
        Me.ToolTip1.SetToolTip(Me.DisplayItemSelect_Button, resources.GetString("DisplayItemSelect_Button.ToolTip"))
        Me.DisplayItemSelect_Button.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.TableLayoutPanel1, "TableLayoutPanel1")
        Me.TableLayoutPanel1.Controls.Add(Me.RecFileRead_Button, 0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        '
        'RecFileRead_Button
        '
        resources.ApplyResources(Me.RecFileRead_Button, "RecFileRead_Button")
        Me.RecFileRead_Button.Name = "RecFileRead_Button"
        Me.ToolTip1.SetToolTip(Me.RecFileRead_Button, resources.GetString("RecFileRead_Button.ToolTip"))
        Me.RecFileRead_Button.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel6
        '
        Me.TableLayoutPanel6.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.TableLayoutPanel6, "TableLayoutPanel6")
        Me.TableLayoutPanel6.Controls.Add(Me.RecoderSetting_Button, 0, 0)
        Me.TableLayoutPanel6.Name = "TableLayoutPanel6"
        '
        'RecoderSetting_Button
        '
        resources.ApplyResources(Me.RecoderSetting_Button, "RecoderSetting_Button")
        Me.RecoderSetting_Button.Name = "RecoderSetting_Button"
        Me.ToolTip1.SetToolTip(Me.RecoderSetting_Button, resources.GetString("RecoderSetting_Button.ToolTip"))
        Me.RecoderSetting_Button.UseVisualStyleBackColor = True
        '
        'ComboRecoder
        '
        Me.ComboRecoder.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboRecoder.FormattingEnabled = True
        resources.ApplyResources(Me.ComboRecoder, "ComboRecoder")
        Me.ComboRecoder.Name = "ComboRecoder"
        Me.ToolTip1.SetToolTip(Me.ComboRecoder, resources.GetString("ComboRecoder.ToolTip"))
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'PnlList
        '
        resources.ApplyResources(Me.PnlList, "PnlList")
        Me.PnlList.Name = "PnlList"
        '
        'DlgSecurityList
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.PnlList)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.TableLayoutPanel5)
        Me.Controls.Add(Me.TableLayoutPanel3)
        Me.Controls.Add(Me.Panel1)
        Me.MinimizeBox = False
        Me.Name = "DlgSecurityList"
        Me.ShowInTaskbar = False
        Me.Panel1.ResumeLayout(False)
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.TableLayoutPanel5.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TableLayoutPanel7.ResumeLayout(False)
        Me.TableLayoutPanel4.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel6.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents TableLayoutPanel3 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel5 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Import_Button As System.Windows.Forms.Button
    Friend WithEvents Export_Button As System.Windows.Forms.Button
    Friend WithEvents PnlList As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ComboRecoder As System.Windows.Forms.ComboBox
    Friend WithEvents TableLayoutPanel6 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents RecoderSetting_Button As System.Windows.Forms.Button
    Friend WithEvents SecmDisplay_Button As System.Windows.Forms.Button
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents RecFileRead_Button As System.Windows.Forms.Button
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents DisplayItemSelect_Button As System.Windows.Forms.Button
    Friend WithEvents TableLayoutPanel4 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents BatchInfReg_Button As System.Windows.Forms.Button
    Friend WithEvents BatchInfEdt_Button As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TextBatchInf As System.Windows.Forms.TextBox
    Friend WithEvents dtpPriodStart As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpPriodEnd As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents ComboSingSts As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel7 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents FilterAccept_Button As System.Windows.Forms.Button
    Friend WithEvents FilterClear_Button As System.Windows.Forms.Button
    Friend WithEvents CheckDmtDelete As System.Windows.Forms.CheckBox
End Class
