<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditSeals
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEditSeals))
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.lblPathToSeal = New System.Windows.Forms.Label()
        Me.btnOpenSealPath = New System.Windows.Forms.Button()
        Me.txtSealPath = New System.Windows.Forms.TextBox()
        Me.lblNote = New System.Windows.Forms.Label()
        Me.txtDescription = New OBVOTIXAlphamericBox(Me.components)
        Me.PicBox = New System.Windows.Forms.PictureBox()
        Me.btnDelete = New System.Windows.Forms.Button()
        CType(Me.PicBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(10, 285)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(334, 25)
        Me.btnSave.TabIndex = 7
        Me.btnSave.Text = "&Save"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(10, 219)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(334, 25)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'lblDescription
        '
        Me.lblDescription.AutoSize = True
        Me.lblDescription.Location = New System.Drawing.Point(10, 20)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(63, 13)
        Me.lblDescription.TabIndex = 0
        Me.lblDescription.Text = "Description:"
        '
        'lblPathToSeal
        '
        Me.lblPathToSeal.Location = New System.Drawing.Point(10, 50)
        Me.lblPathToSeal.Name = "lblPathToSeal"
        Me.lblPathToSeal.Size = New System.Drawing.Size(71, 16)
        Me.lblPathToSeal.TabIndex = 2
        Me.lblPathToSeal.Text = "Upload seal:"
        '
        'btnOpenSealPath
        '
        Me.btnOpenSealPath.Image = CType(resources.GetObject("btnOpenSealPath.Image"), System.Drawing.Image)
        Me.btnOpenSealPath.Location = New System.Drawing.Point(311, 47)
        Me.btnOpenSealPath.Name = "btnOpenSealPath"
        Me.btnOpenSealPath.Size = New System.Drawing.Size(30, 23)
        Me.btnOpenSealPath.TabIndex = 4
        Me.btnOpenSealPath.UseVisualStyleBackColor = True
        '
        'txtSealPath
        '
        Me.txtSealPath.Location = New System.Drawing.Point(91, 48)
        Me.txtSealPath.Name = "txtSealPath"
        Me.txtSealPath.Size = New System.Drawing.Size(214, 20)
        Me.txtSealPath.TabIndex = 3
        '
        'lblNote
        '
        Me.lblNote.AutoSize = True
        Me.lblNote.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNote.Location = New System.Drawing.Point(91, 72)
        Me.lblNote.Name = "lblNote"
        Me.lblNote.Size = New System.Drawing.Size(240, 13)
        Me.lblNote.TabIndex = 5
        Me.lblNote.Text = " Note: The image file should be 250 x 250 or less."
        '
        'txtDescription
        '
        Me.txtDescription.FormatString = Nothing
        Me.txtDescription.Location = New System.Drawing.Point(91, 16)
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.Size = New System.Drawing.Size(214, 20)
        Me.txtDescription.TabIndex = 1
        '
        'PicBox
        '
        Me.PicBox.Location = New System.Drawing.Point(132, 102)
        Me.PicBox.Name = "PicBox"
        Me.PicBox.Size = New System.Drawing.Size(100, 100)
        Me.PicBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PicBox.TabIndex = 13
        Me.PicBox.TabStop = False
        '
        'btnDelete
        '
        Me.btnDelete.Location = New System.Drawing.Point(10, 252)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(334, 25)
        Me.btnDelete.TabIndex = 14
        Me.btnDelete.Text = "&Delete"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'frmEditSeals
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(349, 320)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.PicBox)
        Me.Controls.Add(Me.txtDescription)
        Me.Controls.Add(Me.lblNote)
        Me.Controls.Add(Me.txtSealPath)
        Me.Controls.Add(Me.btnOpenSealPath)
        Me.Controls.Add(Me.lblPathToSeal)
        Me.Controls.Add(Me.lblDescription)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(365, 358)
        Me.Name = "frmEditSeals"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Edit Seal"
        CType(Me.PicBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents lblPathToSeal As System.Windows.Forms.Label
    Friend WithEvents btnOpenSealPath As System.Windows.Forms.Button
    Friend WithEvents txtSealPath As System.Windows.Forms.TextBox
    Friend WithEvents lblNote As System.Windows.Forms.Label
    Friend WithEvents txtDescription As OBVOTIXAlphamericBox
    Friend WithEvents PicBox As System.Windows.Forms.PictureBox
    Friend WithEvents btnDelete As System.Windows.Forms.Button
End Class
