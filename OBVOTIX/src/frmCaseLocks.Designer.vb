<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCaseLocks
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
        Me.grd = New OBVOTIX.OBVOTIXGrid()
        Me.btnRemove = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        CType(Me.grd, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grd
        '
        Me.grd.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grd.BackColor = System.Drawing.Color.FromArgb(CType(CType(217, Byte), Integer), CType(CType(220, Byte), Integer), CType(CType(213, Byte), Integer))
        Me.grd.ColumnInfo = "6,0,Columns:0{Name:""LOCKKEY"";Caption:""Key"";Width:120;}" & Global.Microsoft.VisualBasic.ChrW(9) & "1{Name:""LOCKUSRID"";Caption:""User"";Width:70;}" & Global.Microsoft.VisualBasic.ChrW(9) & _
            "2{Name:""LOCKCOMPUTER"";Caption:""Computer"";Width:100;}" & Global.Microsoft.VisualBasic.ChrW(9) & "3{Name:""LOCKGRPID"";Caption:""Group"";Width:100;}" & Global.Microsoft.VisualBasic.ChrW(9) & _
            "4{Name:""LOCKDATE"";Caption:""Date"";Width:70;}" & Global.Microsoft.VisualBasic.ChrW(9) & "5{Name:""SELECT"";Caption:""Remove"";Width:50;DataType:System.Boolean;}" & Global.Microsoft.VisualBasic.ChrW(9)
        Me.grd.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.grd.ForeColor = System.Drawing.Color.Black
        Me.grd.Location = New System.Drawing.Point(12, 12)
        Me.grd.Name = "grd"
        Me.grd.Rows.Count = 1
        Me.grd.Rows.DefaultSize = 19
        Me.grd.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.grd.Size = New System.Drawing.Size(536, 314)
        Me.grd.TabIndex = 0
        '
        'btnRemove
        '
        Me.btnRemove.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRemove.Location = New System.Drawing.Point(12, 332)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(536, 25)
        Me.btnRemove.TabIndex = 1
        Me.btnRemove.Text = "&Remove Checked Locks"
        Me.btnRemove.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(12, 363)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(536, 25)
        Me.btnClose.TabIndex = 2
        Me.btnClose.Text = "&Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'frmCaseLocks
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(560, 398)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnRemove)
        Me.Controls.Add(Me.grd)
        Me.MinimumSize = New System.Drawing.Size(400, 300)
        Me.Name = "frmCaseLocks"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Case Locks"
        CType(Me.grd, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents grd As OBVOTIX.OBVOTIXGrid
    Friend WithEvents btnRemove As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
End Class
