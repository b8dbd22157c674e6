<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UcDigital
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UcDigital))
        Me.LblCh = New System.Windows.Forms.Label()
        Me.LblTag = New System.Windows.Forms.Label()
        Me.LblPv = New System.Windows.Forms.Label()
        Me.LblUnit = New System.Windows.Forms.Label()
        Me.LblAlm1 = New System.Windows.Forms.Label()
        Me.LblAlm2 = New System.Windows.Forms.Label()
        Me.LblAlm3 = New System.Windows.Forms.Label()
        Me.LblAlm4 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'LblCh
        '
        Me.LblCh.Font = New System.Drawing.Font("Arial", 10!, System.Drawing.FontStyle.Bold)
        resources.ApplyResources(Me.LblCh, "LblCh")
        Me.LblCh.Name = "LblCh"
        '
        'LblTag
        '
        Me.LblTag.Font = New System.Drawing.Font("Arial", 10!)
        resources.ApplyResources(Me.LblTag, "LblTag")
        Me.LblTag.Name = "LblTag"
        '
        'LblPv
        '
        Me.LblPv.Font = New System.Drawing.Font("Arial", 26!, System.Drawing.FontStyle.Bold)
        resources.ApplyResources(Me.LblPv, "LblPv")
        Me.LblPv.Name = "LblPv"
        '
        'LblUnit
        '
        Me.LblUnit.Font = New System.Drawing.Font("Arial", 11!)
        resources.ApplyResources(Me.LblUnit, "LblUnit")
        Me.LblUnit.Name = "LblUnit"
        '
        'LblAlm1
        '
        Me.LblAlm1.BackColor = System.Drawing.Color.Gainsboro
        Me.LblAlm1.ForeColor = System.Drawing.Color.DarkGray
        Me.LblAlm1.Font = New System.Drawing.Font("Arial", 8!)
        resources.ApplyResources(Me.LblAlm1, "LblAlm1")
        Me.LblAlm1.Name = "LblAlm1"
        '
        'LblAlm2
        '
        Me.LblAlm2.BackColor = System.Drawing.Color.Gainsboro
        Me.LblAlm2.ForeColor = System.Drawing.Color.DarkGray
        Me.LblAlm2.Font = New System.Drawing.Font("Arial", 8!)
        resources.ApplyResources(Me.LblAlm2, "LblAlm2")
        Me.LblAlm2.Name = "LblAlm2"
        '
        'LblAlm3
        '
        Me.LblAlm3.BackColor = System.Drawing.Color.Gainsboro
        Me.LblAlm3.ForeColor = System.Drawing.Color.DarkGray
        Me.LblAlm3.Font = New System.Drawing.Font("Arial", 8!)
        resources.ApplyResources(Me.LblAlm3, "LblAlm3")
        Me.LblAlm3.Name = "LblAlm3"
        '
        'LblAlm4
        '
        Me.LblAlm4.BackColor = System.Drawing.Color.Gainsboro
        Me.LblAlm4.ForeColor = System.Drawing.Color.DarkGray
        Me.LblAlm4.Font = New System.Drawing.Font("Arial", 8!)
        resources.ApplyResources(Me.LblAlm4, "LblAlm4")
        Me.LblAlm4.Name = "LblAlm4"
        '
        'UcDigital
        '
        resources.ApplyResources(Me, "$this")
        Me.BackColor = System.Drawing.Color.White
        Me.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Controls.Add(Me.LblCh)
        Me.Controls.Add(Me.LblTag)
        Me.Controls.Add(Me.LblPv)
        Me.Controls.Add(Me.LblUnit)
        Me.Controls.Add(Me.LblAlm1)
        Me.Controls.Add(Me.LblAlm2)
        Me.Controls.Add(Me.LblAlm3)
        Me.Controls.Add(Me.LblAlm4)
        Me.Name = "UcDigital"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LblCh As System.Windows.Forms.Label
    Friend WithEvents LblTag As System.Windows.Forms.Label
    Friend WithEvents LblPv As System.Windows.Forms.Label
    Friend WithEvents LblUnit As System.Windows.Forms.Label
    Friend WithEvents LblAlm1 As System.Windows.Forms.Label
    Friend WithEvents LblAlm2 As System.Windows.Forms.Label
    Friend WithEvents LblAlm3 As System.Windows.Forms.Label
    Friend WithEvents LblAlm4 As System.Windows.Forms.Label

End Class
