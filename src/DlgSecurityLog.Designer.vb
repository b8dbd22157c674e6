<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DlgSecurityLog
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DlgSecurityLog))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.LblMsg = New System.Windows.Forms.Label()
        Me.PnlList = New System.Windows.Forms.Panel()
        Me.SecLogClose_Button = New System.Windows.Forms.Button()
        Me.Print_Button = New System.Windows.Forms.Button()
        Me.Preview_Button = New System.Windows.Forms.Button()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.LblMsg)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
        '
        'LblMsg
        '
        resources.ApplyResources(Me.LblMsg, "LblMsg")
        Me.LblMsg.Name = "LblMsg"
        '
        'PnlList
        '
        resources.ApplyResources(Me.PnlList, "PnlList")
        Me.PnlList.Name = "PnlList"
        '
        'SecLogClose_Button
        '
        resources.ApplyResources(Me.SecLogClose_Button, "SecLogClose_Button")
        Me.SecLogClose_Button.Name = "SecLogClose_Button"
        Me.SecLogClose_Button.UseVisualStyleBackColor = True
        '
        'Print_Button
        '
        resources.ApplyResources(Me.Print_Button, "Print_Button")
        Me.Print_Button.Name = "Print_Button"
        Me.Print_Button.UseVisualStyleBackColor = True
        '
        'Preview_Button
        '
        resources.ApplyResources(Me.Preview_Button, "Preview_Button")
        Me.Preview_Button.Name = "Preview_Button"
        Me.Preview_Button.UseVisualStyleBackColor = True
        '
        'DlgSecurityLog
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.Preview_Button)
        Me.Controls.Add(Me.Print_Button)
        Me.Controls.Add(Me.SecLogClose_Button)
        Me.Controls.Add(Me.PnlList)
        Me.Controls.Add(Me.Panel1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DlgSecurityLog"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents PnlList As System.Windows.Forms.Panel
    Friend WithEvents SecLogClose_Button As System.Windows.Forms.Button
    Friend WithEvents Print_Button As System.Windows.Forms.Button
    Friend WithEvents LblMsg As System.Windows.Forms.Label
    Friend WithEvents Preview_Button As System.Windows.Forms.Button
End Class
