<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmMain
    Inherits System.Windows.Forms.Form

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.mnuDevice = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuReport1 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuReport2 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuReportV1 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDevice, Me.mnuReport1, Me.mnuReport2, Me.mnuReportV1})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(800, 25)
        '
        'mnuDevice
        '
        Me.mnuDevice.Name = "mnuDevice"
        Me.mnuDevice.Text = "设备管理"
        '
        'mnuReport1
        '
        Me.mnuReport1.Name = "mnuReport1"
        Me.mnuReport1.Text = "巡检记录报表"
        '
        'mnuReport2
        '
        Me.mnuReport2.Name = "mnuReport2"
        Me.mnuReport2.Text = "设备报表"
        '
        'mnuReportV1
        '
        Me.mnuReportV1.Name = "mnuReportV1"
        Me.mnuReportV1.Text = "巡检时间"
        '
        'FrmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(800, 560)
        Me.Controls.Add(Me.MenuStrip1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "FrmMain"
        Me.Text = "巡更管理系统"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuDevice As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuReport1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuReport2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuReportV1 As System.Windows.Forms.ToolStripMenuItem
End Class
