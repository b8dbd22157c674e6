<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DlgMaxMinAvePrint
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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DlgMaxMinAvePrint))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.BtnPreview = New System.Windows.Forms.Button()
        Me.BtnPrint = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.LblGroup = New System.Windows.Forms.Label()
        Me.LblGroupHead = New System.Windows.Forms.Label()
        Me.dgvMaxMinAveList = New System.Windows.Forms.DataGridView()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.dgvMaxMinAveList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        resources.ApplyResources(Me.TableLayoutPanel1, "TableLayoutPanel1")
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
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
        '
        'BtnPrint
        '
        resources.ApplyResources(Me.BtnPrint, "BtnPrint")
        Me.BtnPrint.Name = "BtnPrint"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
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
        'dgvMaxMinAveList
        '
        Me.dgvMaxMinAveList.AllowUserToAddRows = False
        Me.dgvMaxMinAveList.AllowUserToDeleteRows = False
        Me.dgvMaxMinAveList.AllowUserToResizeColumns = False
        Me.dgvMaxMinAveList.AllowUserToResizeRows = False
        Me.dgvMaxMinAveList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgvMaxMinAveList.ColumnHeadersVisible = False
        resources.ApplyResources(Me.dgvMaxMinAveList, "dgvMaxMinAveList")
        Me.dgvMaxMinAveList.Name = "dgvMaxMinAveList"
        Me.dgvMaxMinAveList.RowHeadersVisible = False
        Me.dgvMaxMinAveList.RowTemplate.Height = 21
        Me.dgvMaxMinAveList.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        '
        'Cancel_Button
        '
        resources.ApplyResources(Me.Cancel_Button, "Cancel_Button")
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Name = "Cancel_Button"
        '
        'DlgMaxMinAvePrint
        '
        Me.AcceptButton = Me.OK_Button
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.dgvMaxMinAveList)
        Me.Controls.Add(Me.LblGroup)
        Me.Controls.Add(Me.LblGroupHead)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.BtnPrint)
        Me.Controls.Add(Me.BtnPreview)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DlgMaxMinAvePrint"
        Me.ShowInTaskbar = False
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.dgvMaxMinAveList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents BtnPreview As System.Windows.Forms.Button
    Friend WithEvents BtnPrint As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents LblGroup As System.Windows.Forms.Label
    Friend WithEvents LblGroupHead As System.Windows.Forms.Label
    Friend WithEvents dgvMaxMinAveList As System.Windows.Forms.DataGridView
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button

End Class
