<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DlgSecItemSel
    Inherits System.Windows.Forms.Form

    'Form 覆寫 Dispose 以清除元件清單。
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

    '為 Windows Form 設計工具的必要項
    Private components As System.ComponentModel.IContainer

    '注意: 以下為 Windows Form 設計工具所需的程序
    '可以使用 Windows Form 設計工具進行修改。
    '請不要使用程式碼編輯器進行修改。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DlgSecItemSel))
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.CheckItemVisible1 = New System.Windows.Forms.CheckBox()
        Me.CheckItemVisible2 = New System.Windows.Forms.CheckBox()
        Me.CheckItemVisible3 = New System.Windows.Forms.CheckBox()
        Me.CheckItemVisible4 = New System.Windows.Forms.CheckBox()
        Me.CheckItemVisible5 = New System.Windows.Forms.CheckBox()
        Me.CheckItemVisible6 = New System.Windows.Forms.CheckBox()
        Me.CheckItemVisible7 = New System.Windows.Forms.CheckBox()
        Me.CheckItemVisible8 = New System.Windows.Forms.CheckBox()
        Me.CheckItemVisible9 = New System.Windows.Forms.CheckBox()
        Me.CheckItemVisible10 = New System.Windows.Forms.CheckBox()
        Me.CheckItemVisible11 = New System.Windows.Forms.CheckBox()
        Me.CheckItemVisible12 = New System.Windows.Forms.CheckBox()
        Me.CheckItemVisible13 = New System.Windows.Forms.CheckBox()
        Me.CheckItemVisible14 = New System.Windows.Forms.CheckBox()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.SuspendLayout()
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
        Me.TableLayoutPanel3.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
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
        'CheckItemVisible1
        '
        resources.ApplyResources(Me.CheckItemVisible1, "CheckItemVisible1")
        Me.CheckItemVisible1.Name = "CheckItemVisible1"
        Me.CheckItemVisible1.UseVisualStyleBackColor = True
        '
        'CheckItemVisible2
        '
        resources.ApplyResources(Me.CheckItemVisible2, "CheckItemVisible2")
        Me.CheckItemVisible2.Name = "CheckItemVisible2"
        Me.CheckItemVisible2.UseVisualStyleBackColor = True
        '
        'CheckItemVisible3
        '
        resources.ApplyResources(Me.CheckItemVisible3, "CheckItemVisible3")
        Me.CheckItemVisible3.Name = "CheckItemVisible3"
        Me.CheckItemVisible3.UseVisualStyleBackColor = True
        '
        'CheckItemVisible4
        '
        resources.ApplyResources(Me.CheckItemVisible4, "CheckItemVisible4")
        Me.CheckItemVisible4.Name = "CheckItemVisible4"
        Me.CheckItemVisible4.UseVisualStyleBackColor = True
        '
        'CheckItemVisible5
        '
        resources.ApplyResources(Me.CheckItemVisible5, "CheckItemVisible5")
        Me.CheckItemVisible5.Name = "CheckItemVisible5"
        Me.CheckItemVisible5.UseVisualStyleBackColor = True
        '
        'CheckItemVisible6
        '
        resources.ApplyResources(Me.CheckItemVisible6, "CheckItemVisible6")
        Me.CheckItemVisible6.Name = "CheckItemVisible6"
        Me.CheckItemVisible6.UseVisualStyleBackColor = True
        '
        'CheckItemVisible7
        '
        resources.ApplyResources(Me.CheckItemVisible7, "CheckItemVisible7")
        Me.CheckItemVisible7.Name = "CheckItemVisible7"
        Me.CheckItemVisible7.UseVisualStyleBackColor = True
        '
        'CheckItemVisible8
        '
        resources.ApplyResources(Me.CheckItemVisible8, "CheckItemVisible8")
        Me.CheckItemVisible8.Name = "CheckItemVisible8"
        Me.CheckItemVisible8.UseVisualStyleBackColor = True
        '
        'CheckItemVisible9
        '
        resources.ApplyResources(Me.CheckItemVisible9, "CheckItemVisible9")
        Me.CheckItemVisible9.Name = "CheckItemVisible9"
        Me.CheckItemVisible9.UseVisualStyleBackColor = True
        '
        'CheckItemVisible10
        '
        resources.ApplyResources(Me.CheckItemVisible10, "CheckItemVisible10")
        Me.CheckItemVisible10.Name = "CheckItemVisible10"
        Me.CheckItemVisible10.UseVisualStyleBackColor = True
        '
        'CheckItemVisible11
        '
        resources.ApplyResources(Me.CheckItemVisible11, "CheckItemVisible11")
        Me.CheckItemVisible11.Name = "CheckItemVisible11"
        Me.CheckItemVisible11.UseVisualStyleBackColor = True
        '
        'CheckItemVisible12
        '
        resources.ApplyResources(Me.CheckItemVisible12, "CheckItemVisible12")
        Me.CheckItemVisible12.Name = "CheckItemVisible12"
        Me.CheckItemVisible12.UseVisualStyleBackColor = True
        '
        'CheckItemVisible13
        '
        resources.ApplyResources(Me.CheckItemVisible13, "CheckItemVisible13")
        Me.CheckItemVisible13.Name = "CheckItemVisible13"
        Me.CheckItemVisible13.UseVisualStyleBackColor = True
        '
        'CheckItemVisible14
        '
        resources.ApplyResources(Me.CheckItemVisible14, "CheckItemVisible14")
        Me.CheckItemVisible14.Name = "CheckItemVisible14"
        Me.CheckItemVisible14.UseVisualStyleBackColor = True
        '
        'DlgSecItemSel
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TableLayoutPanel3)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.CheckItemVisible8)
        Me.Controls.Add(Me.CheckItemVisible7)
        Me.Controls.Add(Me.CheckItemVisible6)
        Me.Controls.Add(Me.CheckItemVisible4)
        Me.Controls.Add(Me.CheckItemVisible3)
        Me.Controls.Add(Me.CheckItemVisible2)
        Me.Controls.Add(Me.CheckItemVisible1)
        Me.Controls.Add(Me.CheckItemVisible5)
        Me.Controls.Add(Me.CheckItemVisible9)
        Me.Controls.Add(Me.CheckItemVisible10)
        Me.Controls.Add(Me.CheckItemVisible11)
        Me.Controls.Add(Me.CheckItemVisible12)
        Me.Controls.Add(Me.CheckItemVisible13)
        Me.Controls.Add(Me.CheckItemVisible14)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DlgSecItemSel"
        Me.ShowInTaskbar = False
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel3 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents CheckItemVisible1 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckItemVisible2 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckItemVisible3 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckItemVisible4 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckItemVisible5 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckItemVisible6 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckItemVisible7 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckItemVisible8 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckItemVisible9 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckItemVisible10 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckItemVisible11 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckItemVisible12 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckItemVisible13 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckItemVisible14 As System.Windows.Forms.CheckBox
End Class
