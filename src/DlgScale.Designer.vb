<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DlgScale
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DlgScale))
        Me.GrpScl = New System.Windows.Forms.GroupBox()
        Me.DgvScl = New System.Windows.Forms.DataGridView()
        Me.ColCh = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColTag = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColMan = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.ColLo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColHi = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColUnit = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.GrpScl.SuspendLayout()
        CType(Me.DgvScl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GrpScl
        '
        resources.ApplyResources(Me.GrpScl, "GrpScl")
        Me.GrpScl.Controls.Add(Me.DgvScl)
        Me.GrpScl.Name = "GrpScl"
        Me.GrpScl.TabStop = False
        '
        'DgvScl
        '
        Me.DgvScl.AllowUserToAddRows = False
        Me.DgvScl.AllowUserToDeleteRows = False
        Me.DgvScl.AllowUserToResizeRows = False
        resources.ApplyResources(Me.DgvScl, "DgvScl")
        Me.DgvScl.BackgroundColor = System.Drawing.SystemColors.Window
        Me.DgvScl.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DgvScl.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColCh, Me.ColTag, Me.ColMan, Me.ColLo, Me.ColHi, Me.ColUnit})
        Me.DgvScl.MultiSelect = False
        Me.DgvScl.Name = "DgvScl"
        Me.DgvScl.RowHeadersVisible = False
        Me.DgvScl.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        '
        'ColCh
        '
        resources.ApplyResources(Me.ColCh, "ColCh")
        Me.ColCh.Name = "ColCh"
        Me.ColCh.ReadOnly = True
        Me.ColCh.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColTag
        '
        resources.ApplyResources(Me.ColTag, "ColTag")
        Me.ColTag.Name = "ColTag"
        Me.ColTag.ReadOnly = True
        Me.ColTag.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColMan
        '
        resources.ApplyResources(Me.ColMan, "ColMan")
        Me.ColMan.Name = "ColMan"
        '
        'ColLo
        '
        resources.ApplyResources(Me.ColLo, "ColLo")
        Me.ColLo.Name = "ColLo"
        Me.ColLo.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColHi
        '
        resources.ApplyResources(Me.ColHi, "ColHi")
        Me.ColHi.Name = "ColHi"
        Me.ColHi.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColUnit
        '
        resources.ApplyResources(Me.ColUnit, "ColUnit")
        Me.ColUnit.Name = "ColUnit"
        Me.ColUnit.ReadOnly = True
        Me.ColUnit.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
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
        Me.Cancel_Button.CausesValidation = False
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Name = "Cancel_Button"
        '
        'DlgScale
        '
        Me.AcceptButton = Me.OK_Button
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.GrpScl)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DlgScale"
        Me.ShowInTaskbar = False
        Me.GrpScl.ResumeLayout(False)
        CType(Me.DgvScl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GrpScl As System.Windows.Forms.GroupBox
    Friend WithEvents DgvScl As System.Windows.Forms.DataGridView
    Friend WithEvents ColCh As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColTag As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColMan As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents ColLo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColHi As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColUnit As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
End Class
