<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStatus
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmStatus))
        Me.lblInfo = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.prgOverall = New OBVOTIX.OBVOTIXProgressBar()
        Me.prgFile = New OBVOTIX.OBVOTIXProgressBar()
        Me.lstStatus = New System.Windows.Forms.ListBox()
        Me.btnViewLog = New System.Windows.Forms.Button()
        Me.btnExit = New System.Windows.Forms.Button()
        Me.grp = New System.Windows.Forms.GroupBox()
        Me.stsStatus = New System.Windows.Forms.StatusStrip()
        Me.lblStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblBytesPerSecond = New System.Windows.Forms.ToolStripStatusLabel()
        Me.grp.SuspendLayout()
        Me.stsStatus.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblInfo
        '
        Me.lblInfo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblInfo.Location = New System.Drawing.Point(12, 9)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(457, 46)
        Me.lblInfo.TabIndex = 0
        Me.lblInfo.Text = "Please wait while OBVOTIX Update Manager updates your application." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & _
            "This is done without sending any" & _
            " information to Talrazo Associates, Ltd."
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(86, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Overall progress:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 58)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(69, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "File progress:"
        '
        'prgOverall
        '
        Me.prgOverall.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.prgOverall.Location = New System.Drawing.Point(6, 32)
        Me.prgOverall.Name = "prgOverall"
        Me.prgOverall.Size = New System.Drawing.Size(445, 23)
        Me.prgOverall.TabIndex = 3
        '
        'prgFile
        '
        Me.prgFile.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.prgFile.Location = New System.Drawing.Point(6, 75)
        Me.prgFile.Name = "prgFile"
        Me.prgFile.Size = New System.Drawing.Size(445, 23)
        Me.prgFile.TabIndex = 5
        '
        'lstStatus
        '
        Me.lstStatus.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstStatus.FormattingEnabled = True
        Me.lstStatus.IntegralHeight = False
        Me.lstStatus.Location = New System.Drawing.Point(6, 104)
        Me.lstStatus.Name = "lstStatus"
        Me.lstStatus.Size = New System.Drawing.Size(445, 188)
        Me.lstStatus.TabIndex = 6
        '
        'btnViewLog
        '
        Me.btnViewLog.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnViewLog.Enabled = False
        Me.btnViewLog.Location = New System.Drawing.Point(12, 362)
        Me.btnViewLog.Name = "btnViewLog"
        Me.btnViewLog.Size = New System.Drawing.Size(457, 23)
        Me.btnViewLog.TabIndex = 7
        Me.btnViewLog.Text = "&View Log"
        Me.btnViewLog.UseVisualStyleBackColor = True
        '
        'btnExit
        '
        Me.btnExit.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExit.Enabled = False
        Me.btnExit.Location = New System.Drawing.Point(12, 391)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(457, 23)
        Me.btnExit.TabIndex = 8
        Me.btnExit.Text = "E&xit"
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'grp
        '
        Me.grp.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grp.Controls.Add(Me.prgOverall)
        Me.grp.Controls.Add(Me.prgFile)
        Me.grp.Controls.Add(Me.Label2)
        Me.grp.Controls.Add(Me.lstStatus)
        Me.grp.Controls.Add(Me.Label1)
        Me.grp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grp.Location = New System.Drawing.Point(12, 58)
        Me.grp.Name = "grp"
        Me.grp.Size = New System.Drawing.Size(457, 298)
        Me.grp.TabIndex = 9
        Me.grp.TabStop = False
        Me.grp.Text = "Updating..."
        '
        'stsStatus
        '
        Me.stsStatus.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblStatus, Me.lblBytesPerSecond})
        Me.stsStatus.Location = New System.Drawing.Point(0, 417)
        Me.stsStatus.Name = "stsStatus"
        Me.stsStatus.Size = New System.Drawing.Size(481, 22)
        Me.stsStatus.TabIndex = 10
        '
        'lblStatus
        '
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(427, 17)
        Me.lblStatus.Spring = True
        Me.lblStatus.Text = "Status"
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblBytesPerSecond
        '
        Me.lblBytesPerSecond.Name = "lblBytesPerSecond"
        Me.lblBytesPerSecond.Size = New System.Drawing.Size(39, 17)
        Me.lblBytesPerSecond.Text = "0 kb/s"
        '
        'frmStatus
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(481, 439)
        Me.Controls.Add(Me.stsStatus)
        Me.Controls.Add(Me.grp)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.btnViewLog)
        Me.Controls.Add(Me.lblInfo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmStatus"
        Me.Text = "Update Status"
        Me.grp.ResumeLayout(False)
        Me.grp.PerformLayout()
        Me.stsStatus.ResumeLayout(False)
        Me.stsStatus.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblInfo As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents prgOverall As OBVOTIXProgressBar
    Friend WithEvents prgFile As OBVOTIXProgressBar
    Friend WithEvents lstStatus As ListBox
    Friend WithEvents btnViewLog As Button
    Friend WithEvents btnExit As Button
    Friend WithEvents grp As GroupBox
    Friend WithEvents stsStatus As StatusStrip
    Friend WithEvents lblStatus As ToolStripStatusLabel
    Friend WithEvents lblBytesPerSecond As ToolStripStatusLabel
End Class
