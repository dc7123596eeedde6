<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMiscConvert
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
        Me.grd = New OBVOTIX.OBVOTIXGrid()
        Me.gbCase = New OBVOTIX.OBVOTIXGroupBox()
        Me.lblCaseYear = New System.Windows.Forms.Label()
        Me.txtCASEYEAR = New OBVOTIX.OBVOTIXAlphamericBox(Me.components)
        Me.lblCaseType = New System.Windows.Forms.Label()
        Me.cboCASETYPE = New OBVOTIX.OBVOTIXComboBox()
        Me.lblCaseSequence = New System.Windows.Forms.Label()
        Me.txtCASESEQNUM = New OBVOTIX.OBVOTIXAlphamericBox(Me.components)
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnConvert = New System.Windows.Forms.Button()
        CType(Me.grd, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbCase.SuspendLayout()
        Me.SuspendLayout()
        '
        'grd
        '
        Me.grd.AllowEditing = False
        Me.grd.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grd.BackColor = System.Drawing.Color.FromArgb(CType(CType(217, Byte), Integer), CType(CType(220, Byte), Integer), CType(CType(213, Byte), Integer))
        Me.grd.ColumnInfo = "2,0,Columns:0{Name:""MISCNAME"";Caption:""Miscellaneous Group"";Width:250;}" & Global.Microsoft.VisualBasic.ChrW(9) & "1{Name:""IMGGRPID"";Visible:False;}" & Global.Microsoft.VisualBasic.ChrW(9)
        Me.grd.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.grd.ForeColor = System.Drawing.Color.Black
        Me.grd.Location = New System.Drawing.Point(12, 12)
        Me.grd.Name = "grd"
        Me.grd.Rows.Count = 1
        Me.grd.Rows.DefaultSize = 19
        Me.grd.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.grd.Size = New System.Drawing.Size(306, 220)
        Me.grd.TabIndex = 0
        '
        'gbCase
        '
        Me.gbCase.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbCase.Controls.Add(Me.lblCaseYear)
        Me.gbCase.Controls.Add(Me.txtCASEYEAR)
        Me.gbCase.Controls.Add(Me.lblCaseType)
        Me.gbCase.Controls.Add(Me.cboCASETYPE)
        Me.gbCase.Controls.Add(Me.lblCaseSequence)
        Me.gbCase.Controls.Add(Me.txtCASESEQNUM)
        Me.gbCase.Location = New System.Drawing.Point(12, 238)
        Me.gbCase.Name = "gbCase"
        Me.gbCase.Size = New System.Drawing.Size(306, 110)
        Me.gbCase.TabIndex = 1
        Me.gbCase.TabStop = False
        Me.gbCase.Text = "Convert to case:"
        '
        'lblCaseYear
        '
        Me.lblCaseYear.AutoSize = True
        Me.lblCaseYear.Location = New System.Drawing.Point(16, 25)
        Me.lblCaseYear.Name = "lblCaseYear"
        Me.lblCaseYear.Size = New System.Drawing.Size(57, 13)
        Me.lblCaseYear.TabIndex = 0
        Me.lblCaseYear.Text = "Case year:"
        '
        'txtCASEYEAR
        '
        Me.txtCASEYEAR.FormatString = Nothing
        Me.txtCASEYEAR.Location = New System.Drawing.Point(120, 22)
        Me.txtCASEYEAR.MaxLength = 4
        Me.txtCASEYEAR.Name = "txtCASEYEAR"
        Me.txtCASEYEAR.Size = New System.Drawing.Size(50, 20)
        Me.txtCASEYEAR.TabIndex = 1
        '
        'lblCaseType
        '
        Me.lblCaseType.AutoSize = True
        Me.lblCaseType.Location = New System.Drawing.Point(16, 52)
        Me.lblCaseType.Name = "lblCaseType"
        Me.lblCaseType.Size = New System.Drawing.Size(57, 13)
        Me.lblCaseType.TabIndex = 2
        Me.lblCaseType.Text = "Case type:"
        '
        'cboCASETYPE
        '
        Me.cboCASETYPE.GridXML = "<Columns><Column Name=""TYPCTP"" Width=""40"" /><Column Name=""TYPDSC"" Width=""160"" /></Columns>"
        Me.cboCASETYPE.Location = New System.Drawing.Point(120, 49)
        Me.cboCASETYPE.MinCharsToActivate = 0
        Me.cboCASETYPE.Name = "cboCASETYPE"
        Me.cboCASETYPE.Size = New System.Drawing.Size(80, 21)
        Me.cboCASETYPE.TabIndex = 3
        '
        'lblCaseSequence
        '
        Me.lblCaseSequence.AutoSize = True
        Me.lblCaseSequence.Location = New System.Drawing.Point(16, 79)
        Me.lblCaseSequence.Name = "lblCaseSequence"
        Me.lblCaseSequence.Size = New System.Drawing.Size(84, 13)
        Me.lblCaseSequence.TabIndex = 4
        Me.lblCaseSequence.Text = "Case sequence:"
        '
        'txtCASESEQNUM
        '
        Me.txtCASESEQNUM.FormatString = Nothing
        Me.txtCASESEQNUM.Location = New System.Drawing.Point(120, 76)
        Me.txtCASESEQNUM.MaxLength = 9
        Me.txtCASESEQNUM.Name = "txtCASESEQNUM"
        Me.txtCASESEQNUM.Size = New System.Drawing.Size(80, 20)
        Me.txtCASESEQNUM.TabIndex = 5
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(12, 354)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(306, 25)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnConvert
        '
        Me.btnConvert.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnConvert.Location = New System.Drawing.Point(12, 385)
        Me.btnConvert.Name = "btnConvert"
        Me.btnConvert.Size = New System.Drawing.Size(306, 25)
        Me.btnConvert.TabIndex = 3
        Me.btnConvert.Text = "Con&vert"
        Me.btnConvert.UseVisualStyleBackColor = True
        '
        'frmMiscConvert
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(330, 420)
        Me.Controls.Add(Me.btnConvert)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.gbCase)
        Me.Controls.Add(Me.grd)
        Me.MinimumSize = New System.Drawing.Size(346, 400)
        Me.Name = "frmMiscConvert"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Convert Miscellaneous to Case"
        CType(Me.grd, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbCase.ResumeLayout(False)
        Me.gbCase.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents grd As OBVOTIX.OBVOTIXGrid
    Friend WithEvents gbCase As OBVOTIX.OBVOTIXGroupBox
    Friend WithEvents lblCaseYear As System.Windows.Forms.Label
    Friend WithEvents txtCASEYEAR As OBVOTIX.OBVOTIXAlphamericBox
    Friend WithEvents lblCaseType As System.Windows.Forms.Label
    Friend WithEvents cboCASETYPE As OBVOTIX.OBVOTIXComboBox
    Friend WithEvents lblCaseSequence As System.Windows.Forms.Label
    Friend WithEvents txtCASESEQNUM As OBVOTIX.OBVOTIXAlphamericBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnConvert As System.Windows.Forms.Button
End Class
