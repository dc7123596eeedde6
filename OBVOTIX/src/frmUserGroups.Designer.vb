<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUserGroups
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
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUserGroups))
		Me.btnCancel = New System.Windows.Forms.Button()
		Me.mnuPopUp = New System.Windows.Forms.ContextMenuStrip(Me.components)
		Me.mnuPopUpDelete = New System.Windows.Forms.ToolStripMenuItem()
		Me.mnuPopUpFilingType = New System.Windows.Forms.ToolStripMenuItem()
		Me.btnSave = New System.Windows.Forms.Button()
		Me.grd = New OBVOTIX.OBVOTIXGrid()
		Me.mnuPopUp.SuspendLayout()
		CType(Me.grd, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'btnCancel
		'
		Me.btnCancel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
							Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.btnCancel.Location = New System.Drawing.Point(10, 202)
		Me.btnCancel.Name = "btnCancel"
		Me.btnCancel.Size = New System.Drawing.Size(489, 26)
		Me.btnCancel.TabIndex = 1
		Me.btnCancel.Text = "&Cancel"
		Me.btnCancel.UseVisualStyleBackColor = True
		'
		'mnuPopUp
		'
		Me.mnuPopUp.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPopUpDelete, Me.mnuPopUpFilingType})
		Me.mnuPopUp.Name = "mnuPopUp"
		Me.mnuPopUp.Size = New System.Drawing.Size(184, 48)
		'
		'mnuPopUpDelete
		'
		Me.mnuPopUpDelete.Name = "mnuPopUpDelete"
		Me.mnuPopUpDelete.Size = New System.Drawing.Size(183, 22)
		Me.mnuPopUpDelete.Text = "Delete"
		'
		'mnuPopUpFilingType
		'
		Me.mnuPopUpFilingType.Name = "mnuPopUpFilingType"
		Me.mnuPopUpFilingType.Size = New System.Drawing.Size(183, 22)
		Me.mnuPopUpFilingType.Text = "Filing Type Overrides"
		'
		'btnSave
		'
		Me.btnSave.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
							Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.btnSave.Location = New System.Drawing.Point(10, 233)
		Me.btnSave.Name = "btnSave"
		Me.btnSave.Size = New System.Drawing.Size(489, 26)
		Me.btnSave.TabIndex = 2
		Me.btnSave.Text = "&Save"
		Me.btnSave.UseVisualStyleBackColor = True
		'
		'grd
		'
		Me.grd.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
							Or System.Windows.Forms.AnchorStyles.Left) _
							Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.grd.BackColor = System.Drawing.Color.FromArgb(CType(CType(217, Byte), Integer), CType(CType(220, Byte), Integer), CType(CType(213, Byte), Integer))
		Me.grd.ColumnInfo = resources.GetString("grd.ColumnInfo")
		Me.grd.ContextMenuStrip = Me.mnuPopUp
		Me.grd.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
		Me.grd.ForeColor = System.Drawing.Color.Black
		Me.grd.HighLightActiveAxis = OBVOTIX.OBVOTIXGrid.HighLightActiveAxisEnum.Both
		Me.grd.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.MoveAcross
		Me.grd.KeyActionTab = C1.Win.C1FlexGrid.KeyActionEnum.MoveAcrossOut
		Me.grd.Location = New System.Drawing.Point(10, 10)
		Me.grd.Name = "grd"
		Me.grd.Rows.Count = 1
		Me.grd.Rows.DefaultSize = 19
		Me.grd.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
		Me.grd.Size = New System.Drawing.Size(489, 182)
		Me.grd.StyleInfo = resources.GetString("grd.StyleInfo")
		Me.grd.TabIndex = 0
		Me.grd.UseCompatibleTextRendering = True
		'
		'frmUserGroups
		'
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
		Me.ClientSize = New System.Drawing.Size(504, 266)
		Me.Controls.Add(Me.grd)
		Me.Controls.Add(Me.btnSave)
		Me.Controls.Add(Me.btnCancel)
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.MinimumSize = New System.Drawing.Size(520, 304)
		Me.Name = "frmUserGroups"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "User Groups"
		Me.mnuPopUp.ResumeLayout(False)
		CType(Me.grd, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub
    Friend WithEvents grd As OBVOTIX.OBVOTIXGrid
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents mnuPopUp As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuPopUpDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents mnuPopUpFilingType As System.Windows.Forms.ToolStripMenuItem
End Class
