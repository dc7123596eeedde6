<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.mnuMain = New System.Windows.Forms.MenuStrip()
        Me.mnuAdministration = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSystemConfig = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuUsers = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuUserGroups = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPCJImport = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMiscConvert = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCaseLocks = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCourtSeals = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'mnuMain
        '
        Me.mnuMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAdministration})
        Me.mnuMain.Location = New System.Drawing.Point(0, 0)
        Me.mnuMain.Name = "mnuMain"
        Me.mnuMain.Size = New System.Drawing.Size(484, 24)
        Me.mnuMain.TabIndex = 0
        '
        'mnuAdministration
        '
        Me.mnuAdministration.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSystemConfig, Me.mnuUsers, Me.mnuUserGroups, Me.mnuPCJImport, Me.mnuMiscConvert, Me.mnuCaseLocks, Me.mnuCourtSeals})
        Me.mnuAdministration.Name = "mnuAdministration"
        Me.mnuAdministration.Text = "&Administration"
        '
        'mnuSystemConfig
        '
        Me.mnuSystemConfig.Name = "mnuSystemConfig"
        Me.mnuSystemConfig.Text = "&System Configuration"
        '
        'mnuUsers
        '
        Me.mnuUsers.Name = "mnuUsers"
        Me.mnuUsers.Text = "&Users"
        '
        'mnuUserGroups
        '
        Me.mnuUserGroups.Name = "mnuUserGroups"
        Me.mnuUserGroups.Text = "User &Groups"
        '
        'mnuPCJImport
        '
        Me.mnuPCJImport.Name = "mnuPCJImport"
        Me.mnuPCJImport.Text = "&Document Search and Delete"
        '
        'mnuMiscConvert
        '
        Me.mnuMiscConvert.Name = "mnuMiscConvert"
        Me.mnuMiscConvert.Text = "&Misc Convert"
        '
        'mnuCaseLocks
        '
        Me.mnuCaseLocks.Name = "mnuCaseLocks"
        Me.mnuCaseLocks.Text = "Case &Locks"
        '
        'mnuCourtSeals
        '
        Me.mnuCourtSeals.Name = "mnuCourtSeals"
        Me.mnuCourtSeals.Text = "Court S&eals"
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 261)
        Me.Controls.Add(Me.mnuMain)
        Me.MainMenuStrip = Me.mnuMain
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "OBVOTIX Imaging"
        Me.mnuMain.ResumeLayout(False)
        Me.mnuMain.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents mnuMain As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuAdministration As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSystemConfig As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuUsers As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuUserGroups As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPCJImport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMiscConvert As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCaseLocks As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCourtSeals As System.Windows.Forms.ToolStripMenuItem
End Class
