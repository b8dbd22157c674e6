<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UcDigital2
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UcDigital2))
        Me.LblCh = New System.Windows.Forms.Label()
        Me.LblPv = New System.Windows.Forms.Label()
        Me.LblUnit = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'LblCh
        '
        Me.LblCh.Font = New System.Drawing.Font("Arial", 10!, System.Drawing.FontStyle.Bold)
        resources.ApplyResources(Me.LblCh, "LblCh")
        Me.LblCh.Name = "LblCh"
        '
        'LblPv
        '
        Me.LblPv.Font = New System.Drawing.Font("Arial", 16!, System.Drawing.FontStyle.Bold)
        resources.ApplyResources(Me.LblPv, "LblPv")
        Me.LblPv.Name = "LblPv"
        '
        'LblUnit
        '
        Me.LblUnit.Font = New System.Drawing.Font("Arial", 10!)
        resources.ApplyResources(Me.LblUnit, "LblUnit")
        Me.LblUnit.Name = "LblUnit"
        '
        'UcDigital2
        '
        resources.ApplyResources(Me, "$this")
        Me.BackColor = System.Drawing.Color.White
        Me.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Controls.Add(Me.LblCh)
        Me.Controls.Add(Me.LblPv)
        Me.Controls.Add(Me.LblUnit)
        Me.Name = "UcDigital2"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LblCh As System.Windows.Forms.Label
    Friend WithEvents LblPv As System.Windows.Forms.Label
    Friend WithEvents LblUnit As System.Windows.Forms.Label

End Class
