<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUser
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUser))
        Me.grd = New OBVOTIX.OBVOTIXGrid()
        Me.mnuPopUp = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuPopUpDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu = New System.Windows.Forms.MenuStrip()
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileImport = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuFileExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.sizer = New C1.Win.C1Sizer.C1SizerLight(Me.components)
        Me.gbEdit = New OBVOTIX.OBVOTIXGroupBox()
        Me.chkPHB = New OBVOTIX.OBVOTIXCheckBox(Me.components)
        Me.lblImagingGroup = New System.Windows.Forms.Label()
        Me.txtUSRNAME = New OBVOTIX.OBVOTIXAlphamericBox(Me.components)
        Me.txtUSRID = New OBVOTIX.OBVOTIXAlphamericBox(Me.components)
        Me.chkACTIVEFLAG = New OBVOTIX.OBVOTIXCheckBox(Me.components)
        Me.lblUserName = New System.Windows.Forms.Label()
        Me.lblUserID = New System.Windows.Forms.Label()
        Me.lblGroup = New System.Windows.Forms.Label()
        Me.cboGRPID = New OBVOTIX.OBVOTIXComboBox()
        Me.cboUSRGRPID = New OBVOTIX.OBVOTIXComboBox()
        CType(Me.grd, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mnuPopUp.SuspendLayout()
        Me.mnu.SuspendLayout()
        CType(Me.sizer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbEdit.SuspendLayout()
        Me.SuspendLayout()
        '
        'grd
        '
        Me.grd.AllowEditing = False
        Me.grd.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.grd.BackColor = System.Drawing.Color.FromArgb(CType(CType(217, Byte), Integer), CType(CType(220, Byte), Integer), CType(CType(213, Byte), Integer))
        Me.grd.ColumnInfo = resources.GetString("grd.ColumnInfo")
        Me.grd.ContextMenuStrip = Me.mnuPopUp
        Me.grd.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        Me.grd.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.grd.ForeColor = System.Drawing.Color.Black
        Me.grd.KeyActionTab = C1.Win.C1FlexGrid.KeyActionEnum.MoveAcrossOut
        Me.grd.Location = New System.Drawing.Point(10, 36)
        Me.grd.Name = "grd"
        Me.grd.Rows.Count = 1
        Me.grd.Rows.DefaultSize = 19
        Me.grd.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.grd.Size = New System.Drawing.Size(372, 228)
        Me.grd.StyleInfo = resources.GetString("grd.StyleInfo")
        Me.grd.TabIndex = 1
        Me.grd.UseCompatibleTextRendering = True
        '
        'mnuPopUp
        '
        Me.mnuPopUp.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.mnuPopUp.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPopUpDelete})
        Me.mnuPopUp.Name = "mnuPopUp"
        Me.mnuPopUp.Size = New System.Drawing.Size(108, 26)
        '
        'mnuPopUpDelete
        '
        Me.mnuPopUpDelete.Name = "mnuPopUpDelete"
        Me.mnuPopUpDelete.Size = New System.Drawing.Size(107, 22)
        Me.mnuPopUpDelete.Text = "Delete"
        '
        'mnu
        '
        Me.mnu.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.mnu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile})
        Me.mnu.Location = New System.Drawing.Point(0, 0)
        Me.mnu.Name = "mnu"
        Me.mnu.Size = New System.Drawing.Size(388, 24)
        Me.mnu.TabIndex = 0
        Me.mnu.Text = "MenuStrip1"
        '
        'mnuFile
        '
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFileImport, Me.ToolStripSeparator1, Me.mnuFileExit})
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.Size = New System.Drawing.Size(37, 20)
        Me.mnuFile.Text = "&File"
        '
        'mnuFileImport
        '
        Me.mnuFileImport.Name = "mnuFileImport"
        Me.mnuFileImport.Size = New System.Drawing.Size(182, 22)
        Me.mnuFileImport.Text = "&Import JIMS User IDs"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(179, 6)
        '
        'mnuFileExit
        '
        Me.mnuFileExit.Name = "mnuFileExit"
        Me.mnuFileExit.Size = New System.Drawing.Size(182, 22)
        Me.mnuFileExit.Text = "E&xit"
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.Location = New System.Drawing.Point(9, 490)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(372, 25)
        Me.btnSave.TabIndex = 4
        Me.btnSave.Text = "&Save"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(9, 459)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(372, 25)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'sizer
        '
        Me.sizer.ResizeFonts = False
        '
        'gbEdit
        '
        Me.gbEdit.Controls.Add(Me.chkPHB)
        Me.gbEdit.Controls.Add(Me.lblImagingGroup)
        Me.gbEdit.Controls.Add(Me.txtUSRNAME)
        Me.gbEdit.Controls.Add(Me.txtUSRID)
        Me.gbEdit.Controls.Add(Me.chkACTIVEFLAG)
        Me.gbEdit.Controls.Add(Me.lblUserName)
        Me.gbEdit.Controls.Add(Me.lblUserID)
        Me.gbEdit.Controls.Add(Me.lblGroup)
        Me.gbEdit.Controls.Add(Me.cboGRPID)
        Me.gbEdit.Controls.Add(Me.cboUSRGRPID)
        Me.gbEdit.Location = New System.Drawing.Point(12, 265)
        Me.gbEdit.Name = "gbEdit"
        Me.gbEdit.Size = New System.Drawing.Size(364, 190)
        Me.gbEdit.TabIndex = 2
        Me.gbEdit.TabStop = False
        Me.gbEdit.Text = "Edit user:"
        '
        'chkPHB
        '
        Me.chkPHB.AutoSize = True
        Me.chkPHB.Enabled = False
        Me.chkPHB.Location = New System.Drawing.Point(277, 153)
        Me.chkPHB.Name = "chkPHB"
        Me.chkPHB.Size = New System.Drawing.Size(83, 17)
        Me.chkPHB.TabIndex = 9
        Me.chkPHB.Text = "Office Head"
        Me.chkPHB.UseVisualStyleBackColor = True
        Me.chkPHB.ValueWhenFalse = "N"
        Me.chkPHB.ValueWhenTrue = "Y"
        Me.chkPHB.Visible = False
        '
        'lblImagingGroup
        '
        Me.lblImagingGroup.AutoSize = True
        Me.lblImagingGroup.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblImagingGroup.Location = New System.Drawing.Point(16, 152)
        Me.lblImagingGroup.Name = "lblImagingGroup"
        Me.lblImagingGroup.Size = New System.Drawing.Size(77, 13)
        Me.lblImagingGroup.TabIndex = 7
        Me.lblImagingGroup.Text = "Imaging group:"
        '
        'txtUSRNAME
        '
        Me.txtUSRNAME.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtUSRNAME.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtUSRNAME.FormatString = Nothing
        Me.txtUSRNAME.Location = New System.Drawing.Point(137, 59)
        Me.txtUSRNAME.MaxLength = 50
        Me.txtUSRNAME.Name = "txtUSRNAME"
        Me.txtUSRNAME.Size = New System.Drawing.Size(202, 20)
        Me.txtUSRNAME.TabIndex = 3
        '
        'txtUSRID
        '
        Me.txtUSRID.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtUSRID.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtUSRID.FormatString = Nothing
        Me.txtUSRID.Location = New System.Drawing.Point(137, 29)
        Me.txtUSRID.MaxLength = 10
        Me.txtUSRID.MinCharsToActivate = 0
        Me.txtUSRID.Name = "txtUSRID"
        Me.txtUSRID.Size = New System.Drawing.Size(100, 20)
        Me.txtUSRID.TabIndex = 1
        '
        'chkACTIVEFLAG
        '
        Me.chkACTIVEFLAG.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkACTIVEFLAG.Location = New System.Drawing.Point(16, 119)
        Me.chkACTIVEFLAG.Name = "chkACTIVEFLAG"
        Me.chkACTIVEFLAG.Size = New System.Drawing.Size(139, 19)
        Me.chkACTIVEFLAG.TabIndex = 6
        Me.chkACTIVEFLAG.Text = "Active:"
        Me.chkACTIVEFLAG.UseVisualStyleBackColor = True
        Me.chkACTIVEFLAG.ValueWhenFalse = "N"
        Me.chkACTIVEFLAG.ValueWhenTrue = "Y"
        '
        'lblUserName
        '
        Me.lblUserName.AutoSize = True
        Me.lblUserName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUserName.Location = New System.Drawing.Point(16, 63)
        Me.lblUserName.Name = "lblUserName"
        Me.lblUserName.Size = New System.Drawing.Size(35, 13)
        Me.lblUserName.TabIndex = 2
        Me.lblUserName.Text = "Name"
        '
        'lblUserID
        '
        Me.lblUserID.AutoSize = True
        Me.lblUserID.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUserID.Location = New System.Drawing.Point(16, 32)
        Me.lblUserID.Name = "lblUserID"
        Me.lblUserID.Size = New System.Drawing.Size(46, 13)
        Me.lblUserID.TabIndex = 0
        Me.lblUserID.Text = "User ID:"
        '
        'lblGroup
        '
        Me.lblGroup.AutoSize = True
        Me.lblGroup.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGroup.Location = New System.Drawing.Point(16, 93)
        Me.lblGroup.Name = "lblGroup"
        Me.lblGroup.Size = New System.Drawing.Size(62, 13)
        Me.lblGroup.TabIndex = 4
        Me.lblGroup.Text = "User group:"
        '
        'cboGRPID
        '
        Me.cboGRPID.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboGRPID.GridXML = resources.GetString("cboGRPID.GridXML")
        Me.cboGRPID.Location = New System.Drawing.Point(137, 151)
        Me.cboGRPID.Margin = New System.Windows.Forms.Padding(4)
        Me.cboGRPID.Name = "cboGRPID"
        Me.cboGRPID.Size = New System.Drawing.Size(130, 20)
        Me.cboGRPID.TabIndex = 8
        '
        'cboUSRGRPID
        '
        Me.cboUSRGRPID.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboUSRGRPID.GridXML = resources.GetString("cboUSRGRPID.GridXML")
        Me.cboUSRGRPID.Location = New System.Drawing.Point(137, 89)
        Me.cboUSRGRPID.Margin = New System.Windows.Forms.Padding(4)
        Me.cboUSRGRPID.MaxRecords = 50
        Me.cboUSRGRPID.MinCharsToActivate = 0
        Me.cboUSRGRPID.Name = "cboUSRGRPID"
        Me.cboUSRGRPID.Size = New System.Drawing.Size(130, 20)
        Me.cboUSRGRPID.TabIndex = 5
        '
        'frmUser
        '
        Me.sizer.SetAutoResize(Me, True)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(388, 524)
        Me.Controls.Add(Me.gbEdit)
        Me.Controls.Add(Me.mnu)
        Me.Controls.Add(Me.grd)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnCancel)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(404, 562)
        Me.Name = "frmUser"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Edit User"
        CType(Me.grd, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mnuPopUp.ResumeLayout(False)
        Me.mnu.ResumeLayout(False)
        Me.mnu.PerformLayout()
        CType(Me.sizer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbEdit.ResumeLayout(False)
        Me.gbEdit.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents grd As Global.OBVOTIX.OBVOTIXGrid
    Friend WithEvents mnu As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileImport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuFileExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents mnuPopUp As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuPopUpDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents sizer As C1.Win.C1Sizer.C1SizerLight
    Friend WithEvents gbEdit As OBVOTIXGroupBox
    Friend WithEvents lblImagingGroup As System.Windows.Forms.Label
    Friend WithEvents txtUSRNAME As OBVOTIXAlphamericBox
    Friend WithEvents txtUSRID As OBVOTIXAlphamericBox
    Friend WithEvents chkACTIVEFLAG As OBVOTIXCheckBox
    Friend WithEvents lblUserName As System.Windows.Forms.Label
    Friend WithEvents lblUserID As System.Windows.Forms.Label
    Friend WithEvents lblGroup As System.Windows.Forms.Label
    Friend WithEvents cboGRPID As OBVOTIX.OBVOTIXComboBox
    Friend WithEvents cboUSRGRPID As OBVOTIX.OBVOTIXComboBox
    Friend WithEvents chkPHB As OBVOTIX.OBVOTIXCheckBox
End Class
