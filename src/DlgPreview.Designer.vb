<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DlgPreview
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DlgPreview))
        Me.ppc = New System.Windows.Forms.PrintPreviewControl()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.LblPageMax = New System.Windows.Forms.Label()
        Me.BtnMargin = New System.Windows.Forms.Button()
        Me.PicZoom = New System.Windows.Forms.PictureBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.UpDwnPage = New System.Windows.Forms.NumericUpDown()
        Me.BtnOption = New System.Windows.Forms.Button()
        Me.ComboZoom = New System.Windows.Forms.ComboBox()
        Me.BtnPrint = New System.Windows.Forms.Button()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel1.SuspendLayout()
        CType(Me.PicZoom, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UpDwnPage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'ppc
        '
        resources.ApplyResources(Me.ppc, "ppc")
        Me.ppc.Name = "ppc"
        '
        'Panel1
        '
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Controls.Add(Me.LblPageMax)
        Me.Panel1.Controls.Add(Me.BtnMargin)
        Me.Panel1.Controls.Add(Me.PicZoom)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.UpDwnPage)
        Me.Panel1.Controls.Add(Me.BtnOption)
        Me.Panel1.Controls.Add(Me.ComboZoom)
        Me.Panel1.Controls.Add(Me.BtnPrint)
        Me.Panel1.Name = "Panel1"
        '
        'LblPageMax
        '
        resources.ApplyResources(Me.LblPageMax, "LblPageMax")
        Me.LblPageMax.Name = "LblPageMax"
        '
        'BtnMargin
        '
        resources.ApplyResources(Me.BtnMargin, "BtnMargin")
        Me.BtnMargin.Name = "BtnMargin"
        Me.BtnMargin.UseVisualStyleBackColor = True
        '
        'PicZoom
        '
        resources.ApplyResources(Me.PicZoom, "PicZoom")
        Me.PicZoom.Name = "PicZoom"
        Me.PicZoom.TabStop = False
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'UpDwnPage
        '
        resources.ApplyResources(Me.UpDwnPage, "UpDwnPage")
        Me.UpDwnPage.Maximum = New Decimal(New Integer() {6, 0, 0, 0})
        Me.UpDwnPage.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.UpDwnPage.Name = "UpDwnPage"
        Me.UpDwnPage.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'BtnOption
        '
        resources.ApplyResources(Me.BtnOption, "BtnOption")
        Me.BtnOption.Name = "BtnOption"
        Me.BtnOption.UseVisualStyleBackColor = True
        '
        'ComboZoom
        '
        resources.ApplyResources(Me.ComboZoom, "ComboZoom")
        Me.ComboZoom.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboZoom.FormattingEnabled = True
        Me.ComboZoom.Name = "ComboZoom"
        '
        'BtnPrint
        '
        resources.ApplyResources(Me.BtnPrint, "BtnPrint")
        Me.BtnPrint.Name = "BtnPrint"
        Me.BtnPrint.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        resources.ApplyResources(Me.Panel2, "Panel2")
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel2.Controls.Add(Me.ppc)
        Me.Panel2.Name = "Panel2"
        '
        'DlgPreview
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.MinimizeBox = False
        Me.Name = "DlgPreview"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.PicZoom, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UpDwnPage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ppc As System.Windows.Forms.PrintPreviewControl
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents BtnPrint As System.Windows.Forms.Button
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents ComboZoom As ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents UpDwnPage As System.Windows.Forms.NumericUpDown
    Friend WithEvents BtnOption As System.Windows.Forms.Button
    Friend WithEvents PicZoom As PictureBox
    Friend WithEvents BtnMargin As System.Windows.Forms.Button
    Friend WithEvents LblPageMax As System.Windows.Forms.Label
End Class
