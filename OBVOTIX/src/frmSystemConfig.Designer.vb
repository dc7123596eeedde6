Imports OBVOTIXConnectionNet
Imports OBVOTIXComboControls
Imports OBVOTIXControls


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSystemConfig
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSystemConfig))
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.gpSystem = New System.Windows.Forms.GroupBox()
        Me.gpAddOns = New System.Windows.Forms.GroupBox()
        Me.chkEAppeal = New OBVOTIXCheckBox(Me.components)
        Me.chkCriminalEFile = New OBVOTIXCheckBox(Me.components)
        Me.lblDBVER = New OBVOTIXDataLabel()
        Me.chkConnectJIMS = New OBVOTIXCheckBox(Me.components)
        Me.lblDatabaseVersion = New System.Windows.Forms.Label()
        Me.lblRepoSystem = New System.Windows.Forms.Label()
        Me.txtDefaultPath = New System.Windows.Forms.TextBox()
        Me.btnOpenDefault = New System.Windows.Forms.Button()
        Me.lblCourt = New System.Windows.Forms.Label()
        Me.cboCourt = New OBVOTIXComboBox()
        Me.gpUser = New System.Windows.Forms.GroupBox()
        Me.lbl = New System.Windows.Forms.Label()
        Me.txtRepositoryPath = New System.Windows.Forms.TextBox()
        Me.btnOpenRepositoryPath = New System.Windows.Forms.Button()
        Me.lblRepoComputer = New System.Windows.Forms.Label()
        Me.grpPrinter = New System.Windows.Forms.GroupBox()
        Me.optPrint_2 = New OBVOTIXRadioButton(Me.components)
        Me.optPrint_1 = New OBVOTIXRadioButton(Me.components)
        Me.optPrint_0 = New OBVOTIXRadioButton(Me.components)
        Me.gpSystem.SuspendLayout()
        Me.gpAddOns.SuspendLayout()
        Me.gpUser.SuspendLayout()
        Me.grpPrinter.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(10, 381)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(477, 25)
        Me.btnCancel.TabIndex = 13
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(10, 412)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(477, 25)
        Me.btnSave.TabIndex = 14
        Me.btnSave.Text = "&Save"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'gpSystem
        '
        Me.gpSystem.Controls.Add(Me.gpAddOns)
        Me.gpSystem.Controls.Add(Me.chkCriminalEFile)
        Me.gpSystem.Controls.Add(Me.lblDBVER)
        Me.gpSystem.Controls.Add(Me.chkConnectJIMS)
        Me.gpSystem.Controls.Add(Me.lblDatabaseVersion)
        Me.gpSystem.Controls.Add(Me.lblRepoSystem)
        Me.gpSystem.Controls.Add(Me.txtDefaultPath)
        Me.gpSystem.Controls.Add(Me.btnOpenDefault)
        Me.gpSystem.Controls.Add(Me.lblCourt)
        Me.gpSystem.Controls.Add(Me.cboCourt)
        Me.gpSystem.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gpSystem.Location = New System.Drawing.Point(10, 10)
        Me.gpSystem.Name = "gpSystem"
        Me.gpSystem.Size = New System.Drawing.Size(477, 213)
        Me.gpSystem.TabIndex = 17
        Me.gpSystem.TabStop = False
        Me.gpSystem.Text = "System wide configuration:"
        '
        'gpAddOns
        '
        Me.gpAddOns.Controls.Add(Me.chkEAppeal)
        Me.gpAddOns.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gpAddOns.Location = New System.Drawing.Point(13, 163)
        Me.gpAddOns.Name = "gpAddOns"
        Me.gpAddOns.Size = New System.Drawing.Size(453, 44)
        Me.gpAddOns.TabIndex = 24
        Me.gpAddOns.TabStop = False
        Me.gpAddOns.Text = "Add-ons:"
        '
        'chkEAppeal
        '
        Me.chkEAppeal.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkEAppeal.Location = New System.Drawing.Point(56, 13)
        Me.chkEAppeal.Name = "chkEAppeal"
        Me.chkEAppeal.Size = New System.Drawing.Size(94, 25)
        Me.chkEAppeal.TabIndex = 1
        Me.chkEAppeal.Text = "E-Appeal"
        Me.chkEAppeal.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chkEAppeal.UseVisualStyleBackColor = True
        Me.chkEAppeal.ValueWhenFalse = "N"
        Me.chkEAppeal.ValueWhenTrue = "Y"
        '
        'chkCriminalEFile
        '
        Me.chkCriminalEFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkCriminalEFile.Location = New System.Drawing.Point(13, 137)
        Me.chkCriminalEFile.Name = "chkCriminalEFile"
        Me.chkCriminalEFile.Size = New System.Drawing.Size(170, 20)
        Me.chkCriminalEFile.TabIndex = 23
        Me.chkCriminalEFile.Text = "Criminal E-File approved:"
        Me.chkCriminalEFile.UseVisualStyleBackColor = True
        Me.chkCriminalEFile.ValueWhenFalse = "N"
        Me.chkCriminalEFile.ValueWhenTrue = "Y"
        '
        'lblDBVER
        '
        Me.lblDBVER.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.lblDBVER.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDBVER.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDBVER.Location = New System.Drawing.Point(167, 83)
        Me.lblDBVER.Name = "lblDBVER"
        Me.lblDBVER.Size = New System.Drawing.Size(51, 20)
        Me.lblDBVER.TabIndex = 20
        '
        'chkConnectJIMS
        '
        Me.chkConnectJIMS.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkConnectJIMS.Location = New System.Drawing.Point(13, 111)
        Me.chkConnectJIMS.Name = "chkConnectJIMS"
        Me.chkConnectJIMS.Size = New System.Drawing.Size(170, 20)
        Me.chkConnectJIMS.TabIndex = 21
        Me.chkConnectJIMS.Text = "Connect to JIMS"
        Me.chkConnectJIMS.UseVisualStyleBackColor = True
        Me.chkConnectJIMS.ValueWhenFalse = "N"
        Me.chkConnectJIMS.ValueWhenTrue = "Y"
        '
        'lblDatabaseVersion
        '
        Me.lblDatabaseVersion.AutoSize = True
        Me.lblDatabaseVersion.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDatabaseVersion.Location = New System.Drawing.Point(10, 87)
        Me.lblDatabaseVersion.Name = "lblDatabaseVersion"
        Me.lblDatabaseVersion.Size = New System.Drawing.Size(93, 13)
        Me.lblDatabaseVersion.TabIndex = 19
        Me.lblDatabaseVersion.Text = "Database version:"
        '
        'lblRepoSystem
        '
        Me.lblRepoSystem.AutoSize = True
        Me.lblRepoSystem.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRepoSystem.Location = New System.Drawing.Point(10, 56)
        Me.lblRepoSystem.Name = "lblRepoSystem"
        Me.lblRepoSystem.Size = New System.Drawing.Size(119, 13)
        Me.lblRepoSystem.TabIndex = 18
        Me.lblRepoSystem.Text = "Repository default path:"
        '
        'txtDefaultPath
        '
        Me.txtDefaultPath.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDefaultPath.Location = New System.Drawing.Point(167, 53)
        Me.txtDefaultPath.Name = "txtDefaultPath"
        Me.txtDefaultPath.Size = New System.Drawing.Size(259, 20)
        Me.txtDefaultPath.TabIndex = 16
        '
        'btnOpenDefault
        '
        Me.btnOpenDefault.Image = CType(resources.GetObject("btnOpenDefault.Image"), System.Drawing.Image)
        Me.btnOpenDefault.Location = New System.Drawing.Point(432, 53)
        Me.btnOpenDefault.Name = "btnOpenDefault"
        Me.btnOpenDefault.Size = New System.Drawing.Size(30, 23)
        Me.btnOpenDefault.TabIndex = 17
        Me.btnOpenDefault.UseVisualStyleBackColor = True
        '
        'lblCourt
        '
        Me.lblCourt.AutoSize = True
        Me.lblCourt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCourt.Location = New System.Drawing.Point(10, 25)
        Me.lblCourt.Name = "lblCourt"
        Me.lblCourt.Size = New System.Drawing.Size(35, 13)
        Me.lblCourt.TabIndex = 14
        Me.lblCourt.Text = "Court:"
        '
        'cboCourt
        '
        Me.cboCourt.DisplayField = "1"
        Me.cboCourt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboCourt.GridXML = resources.GetString("cboCourt.GridXML")
        Me.cboCourt.Location = New System.Drawing.Point(167, 22)
        Me.cboCourt.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.cboCourt.Name = "cboCourt"
        Me.cboCourt.Size = New System.Drawing.Size(143, 20)
        Me.cboCourt.TabIndex = 15
        '
        'gpUser
        '
        Me.gpUser.Controls.Add(Me.lbl)
        Me.gpUser.Controls.Add(Me.txtRepositoryPath)
        Me.gpUser.Controls.Add(Me.btnOpenRepositoryPath)
        Me.gpUser.Controls.Add(Me.lblRepoComputer)
        Me.gpUser.Controls.Add(Me.grpPrinter)
        Me.gpUser.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gpUser.Location = New System.Drawing.Point(10, 231)
        Me.gpUser.Name = "gpUser"
        Me.gpUser.Size = New System.Drawing.Size(476, 144)
        Me.gpUser.TabIndex = 18
        Me.gpUser.TabStop = False
        Me.gpUser.Text = "Computer/user configuration:"
        '
        'lbl
        '
        Me.lbl.AutoSize = True
        Me.lbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl.Location = New System.Drawing.Point(25, 42)
        Me.lbl.Name = "lbl"
        Me.lbl.Size = New System.Drawing.Size(268, 13)
        Me.lbl.TabIndex = 20
        Me.lbl.Text = "(only change if it needs to be different than path above)"
        '
        'txtRepositoryPath
        '
        Me.txtRepositoryPath.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRepositoryPath.Location = New System.Drawing.Point(135, 67)
        Me.txtRepositoryPath.Name = "txtRepositoryPath"
        Me.txtRepositoryPath.Size = New System.Drawing.Size(292, 20)
        Me.txtRepositoryPath.TabIndex = 18
        '
        'btnOpenRepositoryPath
        '
        Me.btnOpenRepositoryPath.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOpenRepositoryPath.Image = CType(resources.GetObject("btnOpenRepositoryPath.Image"), System.Drawing.Image)
        Me.btnOpenRepositoryPath.Location = New System.Drawing.Point(433, 67)
        Me.btnOpenRepositoryPath.Name = "btnOpenRepositoryPath"
        Me.btnOpenRepositoryPath.Size = New System.Drawing.Size(30, 23)
        Me.btnOpenRepositoryPath.TabIndex = 19
        Me.btnOpenRepositoryPath.UseVisualStyleBackColor = True
        '
        'lblRepoComputer
        '
        Me.lblRepoComputer.AutoSize = True
        Me.lblRepoComputer.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRepoComputer.Location = New System.Drawing.Point(10, 25)
        Me.lblRepoComputer.Name = "lblRepoComputer"
        Me.lblRepoComputer.Size = New System.Drawing.Size(153, 13)
        Me.lblRepoComputer.TabIndex = 17
        Me.lblRepoComputer.Text = "Repository path this computer :"
        '
        'grpPrinter
        '
        Me.grpPrinter.Controls.Add(Me.optPrint_2)
        Me.grpPrinter.Controls.Add(Me.optPrint_1)
        Me.grpPrinter.Controls.Add(Me.optPrint_0)
        Me.grpPrinter.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpPrinter.Location = New System.Drawing.Point(10, 96)
        Me.grpPrinter.Name = "grpPrinter"
        Me.grpPrinter.Size = New System.Drawing.Size(455, 45)
        Me.grpPrinter.TabIndex = 16
        Me.grpPrinter.TabStop = False
        Me.grpPrinter.Text = "Print settings:"
        '
        'optPrint_2
        '
        Me.optPrint_2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optPrint_2.Location = New System.Drawing.Point(322, 22)
        Me.optPrint_2.Name = "optPrint_2"
        Me.optPrint_2.Size = New System.Drawing.Size(109, 20)
        Me.optPrint_2.TabIndex = 2
        Me.optPrint_2.Text = "PDF Viewer"
        Me.optPrint_2.UseVisualStyleBackColor = True
        Me.optPrint_2.ValueWhenTrue = "V"
        '
        'optPrint_1
        '
        Me.optPrint_1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optPrint_1.Location = New System.Drawing.Point(180, 22)
        Me.optPrint_1.Name = "optPrint_1"
        Me.optPrint_1.Size = New System.Drawing.Size(111, 20)
        Me.optPrint_1.TabIndex = 1
        Me.optPrint_1.Text = "PDF Reader"
        Me.optPrint_1.UseVisualStyleBackColor = True
        Me.optPrint_1.ValueWhenTrue = "R"
        '
        'optPrint_0
        '
        Me.optPrint_0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optPrint_0.Location = New System.Drawing.Point(43, 22)
        Me.optPrint_0.Name = "optPrint_0"
        Me.optPrint_0.Size = New System.Drawing.Size(107, 20)
        Me.optPrint_0.TabIndex = 0
        Me.optPrint_0.Text = "PDF Printer"
        Me.optPrint_0.UseVisualStyleBackColor = True
        Me.optPrint_0.ValueWhenTrue = "D"
        '
        'frmSystemConfig
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(494, 444)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.gpUser)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.gpSystem)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(510, 482)
        Me.Name = "frmSystemConfig"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "System Configuration"
        Me.gpSystem.ResumeLayout(False)
        Me.gpSystem.PerformLayout()
        Me.gpAddOns.ResumeLayout(False)
        Me.gpUser.ResumeLayout(False)
        Me.gpUser.PerformLayout()
        Me.grpPrinter.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents gpSystem As System.Windows.Forms.GroupBox
    Friend WithEvents gpUser As System.Windows.Forms.GroupBox
    Friend WithEvents chkCriminalEFile As OBVOTIXCheckBox
    Friend WithEvents lblDBVER As OBVOTIXDataLabel
    Friend WithEvents chkConnectJIMS As OBVOTIXCheckBox
    Friend WithEvents lblDatabaseVersion As System.Windows.Forms.Label
    Friend WithEvents lblRepoSystem As System.Windows.Forms.Label
    Friend WithEvents txtDefaultPath As System.Windows.Forms.TextBox
    Friend WithEvents btnOpenDefault As System.Windows.Forms.Button
    Friend WithEvents lblCourt As System.Windows.Forms.Label
    Friend WithEvents cboCourt As OBVOTIXComboBox
    Friend WithEvents txtRepositoryPath As System.Windows.Forms.TextBox
    Friend WithEvents btnOpenRepositoryPath As System.Windows.Forms.Button
    Friend WithEvents lblRepoComputer As System.Windows.Forms.Label
    Friend WithEvents grpPrinter As System.Windows.Forms.GroupBox
    Friend WithEvents optPrint_2 As OBVOTIXRadioButton
    Friend WithEvents optPrint_1 As OBVOTIXRadioButton
    Friend WithEvents optPrint_0 As OBVOTIXRadioButton
    Friend WithEvents gpAddOns As GroupBox
    Friend WithEvents chkEAppeal As OBVOTIXCheckBox
    Friend WithEvents lbl As Label
End Class
