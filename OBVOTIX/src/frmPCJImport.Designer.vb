<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPCJImport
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPCJImport))
        Me.grd = New OBVOTIX.OBVOTIXTreeGrid()
        Me.tabSearch = New OBVOTIX.OBVOTIXTab()
        Me.tabDocumentSearch = New C1.Win.C1Command.C1DockingTabPage()
        Me.dtpEndDate = New OBVOTIX.OBVOTIXDatePicker()
        Me.dtpBeginDate = New OBVOTIX.OBVOTIXDatePicker()
        Me.lblOr = New System.Windows.Forms.Label()
        Me.lblEnd = New System.Windows.Forms.Label()
        Me.lblBegin = New System.Windows.Forms.Label()
        Me.drDates = New OBVOTIX.OBVOTIXDateRange()
        Me.lblDocName = New System.Windows.Forms.Label()
        Me.txtDocName = New OBVOTIX.OBVOTIXAlphamericBox(Me.components)
        Me.btnSearch = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.btnUnselectAll = New System.Windows.Forms.Button()
        Me.btnSelectAll = New System.Windows.Forms.Button()
        Me.prg = New OBVOTIX.OBVOTIXProgressBar()
        Me.iml = New System.Windows.Forms.ImageList(Me.components)
        CType(Me.grd, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tabSearch, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabSearch.SuspendLayout()
        Me.tabDocumentSearch.SuspendLayout()
        Me.SuspendLayout()
        '
        'grd
        '
        Me.grd.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grd.BackColor = System.Drawing.Color.FromArgb(CType(CType(217, Byte), Integer), CType(CType(220, Byte), Integer), CType(CType(213, Byte), Integer))
        Me.grd.ColumnInfo = resources.GetString("grd.ColumnInfo")
        Me.grd.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.grd.ForeColor = System.Drawing.Color.Black
        Me.grd.Location = New System.Drawing.Point(12, 12)
        Me.grd.Name = "grd"
        Me.grd.Rows.Count = 1
        Me.grd.Rows.DefaultSize = 19
        Me.grd.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
        Me.grd.Size = New System.Drawing.Size(763, 330)
        Me.grd.StyleInfo = resources.GetString("grd.StyleInfo")
        Me.grd.TabIndex = 0
        Me.grd.Tree.Column = 0
        Me.grd.Tree.LineColor = System.Drawing.SystemColors.ButtonShadow
        Me.grd.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.CompleteLeaf
        Me.grd.UseCompatibleTextRendering = True
        Me.grd.Visible = False
        '
        'tabSearch
        '
        Me.tabSearch.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabSearch.Controls.Add(Me.tabDocumentSearch)
        Me.tabSearch.Location = New System.Drawing.Point(12, 398)
        Me.tabSearch.Name = "tabSearch"
        Me.tabSearch.Size = New System.Drawing.Size(764, 111)
        Me.tabSearch.TabIndex = 4
        Me.tabSearch.TabSizeMode = C1.Win.C1Command.TabSizeModeEnum.FitToLargest
        Me.tabSearch.TabsSpacing = -1
        Me.tabSearch.VisualStyle = C1.Win.C1Command.VisualStyle.Office2010Black
        Me.tabSearch.VisualStyleBase = C1.Win.C1Command.VisualStyle.Office2010Black
        '
        'tabDocumentSearch
        '
        Me.tabDocumentSearch.Controls.Add(Me.dtpEndDate)
        Me.tabDocumentSearch.Controls.Add(Me.dtpBeginDate)
        Me.tabDocumentSearch.Controls.Add(Me.lblOr)
        Me.tabDocumentSearch.Controls.Add(Me.lblEnd)
        Me.tabDocumentSearch.Controls.Add(Me.lblBegin)
        Me.tabDocumentSearch.Controls.Add(Me.drDates)
        Me.tabDocumentSearch.Controls.Add(Me.lblDocName)
        Me.tabDocumentSearch.Controls.Add(Me.txtDocName)
        Me.tabDocumentSearch.Controls.Add(Me.btnSearch)
        Me.tabDocumentSearch.Location = New System.Drawing.Point(1, 1)
        Me.tabDocumentSearch.Name = "tabDocumentSearch"
        Me.tabDocumentSearch.Size = New System.Drawing.Size(762, 86)
        Me.tabDocumentSearch.TabForeColor = System.Drawing.SystemColors.ControlText
        Me.tabDocumentSearch.TabIndex = 0
        Me.tabDocumentSearch.TabStop = False
        Me.tabDocumentSearch.Text = "Document Search"
        '
        'dtpEndDate
        '
        Me.dtpEndDate.Location = New System.Drawing.Point(394, 50)
        Me.dtpEndDate.Name = "dtpEndDate"
        Me.dtpEndDate.Size = New System.Drawing.Size(85, 20)
        Me.dtpEndDate.TabIndex = 7
        '
        'dtpBeginDate
        '
        Me.dtpBeginDate.Location = New System.Drawing.Point(394, 20)
        Me.dtpBeginDate.Name = "dtpBeginDate"
        Me.dtpBeginDate.Size = New System.Drawing.Size(85, 20)
        Me.dtpBeginDate.TabIndex = 3
        '
        'lblOr
        '
        Me.lblOr.AutoSize = True
        Me.lblOr.Location = New System.Drawing.Point(487, 40)
        Me.lblOr.Name = "lblOr"
        Me.lblOr.Size = New System.Drawing.Size(23, 13)
        Me.lblOr.TabIndex = 4
        Me.lblOr.Text = "OR"
        '
        'lblEnd
        '
        Me.lblEnd.AutoSize = True
        Me.lblEnd.Location = New System.Drawing.Point(327, 55)
        Me.lblEnd.Name = "lblEnd"
        Me.lblEnd.Size = New System.Drawing.Size(53, 13)
        Me.lblEnd.TabIndex = 6
        Me.lblEnd.Text = "End date:"
        '
        'lblBegin
        '
        Me.lblBegin.AutoSize = True
        Me.lblBegin.Location = New System.Drawing.Point(327, 27)
        Me.lblBegin.Name = "lblBegin"
        Me.lblBegin.Size = New System.Drawing.Size(61, 13)
        Me.lblBegin.TabIndex = 2
        Me.lblBegin.Text = "Begin date:"
        '
        'drDates
        '
        Me.drDates.BeginDate = New Date(CType(0, Long))
        Me.drDates.EndDate = New Date(CType(0, Long))
        Me.drDates.Location = New System.Drawing.Point(512, 35)
        Me.drDates.Name = "drDates"
        Me.drDates.Size = New System.Drawing.Size(98, 23)
        Me.drDates.TabIndex = 5
        '
        'lblDocName
        '
        Me.lblDocName.AutoSize = True
        Me.lblDocName.Location = New System.Drawing.Point(10, 40)
        Me.lblDocName.Name = "lblDocName"
        Me.lblDocName.Size = New System.Drawing.Size(87, 13)
        Me.lblDocName.TabIndex = 0
        Me.lblDocName.Text = "Document Name"
        '
        'txtDocName
        '
        Me.txtDocName.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtDocName.FormatString = Nothing
        Me.txtDocName.Location = New System.Drawing.Point(103, 36)
        Me.txtDocName.Name = "txtDocName"
        Me.txtDocName.Size = New System.Drawing.Size(192, 20)
        Me.txtDocName.TabIndex = 1
        '
        'btnSearch
        '
        Me.btnSearch.Enabled = False
        Me.btnSearch.Location = New System.Drawing.Point(639, 34)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Size = New System.Drawing.Size(96, 25)
        Me.btnSearch.TabIndex = 8
        Me.btnSearch.Text = "Search"
        Me.btnSearch.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(11, 530)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(764, 25)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnDelete
        '
        Me.btnDelete.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDelete.Location = New System.Drawing.Point(11, 561)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(764, 25)
        Me.btnDelete.TabIndex = 6
        Me.btnDelete.Text = "Delete Documents"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'btnUnselectAll
        '
        Me.btnUnselectAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnUnselectAll.Location = New System.Drawing.Point(343, 348)
        Me.btnUnselectAll.Name = "btnUnselectAll"
        Me.btnUnselectAll.Size = New System.Drawing.Size(98, 25)
        Me.btnUnselectAll.TabIndex = 3
        Me.btnUnselectAll.TabStop = False
        Me.btnUnselectAll.Text = "Unselect All"
        Me.btnUnselectAll.UseVisualStyleBackColor = True
        Me.btnUnselectAll.Visible = False
        '
        'btnSelectAll
        '
        Me.btnSelectAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSelectAll.Location = New System.Drawing.Point(229, 348)
        Me.btnSelectAll.Name = "btnSelectAll"
        Me.btnSelectAll.Size = New System.Drawing.Size(98, 25)
        Me.btnSelectAll.TabIndex = 2
        Me.btnSelectAll.TabStop = False
        Me.btnSelectAll.Text = "Select All"
        Me.btnSelectAll.UseVisualStyleBackColor = True
        Me.btnSelectAll.Visible = False
        '
        'prg
        '
        Me.prg.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.prg.Location = New System.Drawing.Point(11, 348)
        Me.prg.Name = "prg"
        Me.prg.Size = New System.Drawing.Size(191, 25)
        Me.prg.Step = 1
        Me.prg.TabIndex = 1
        Me.prg.Visible = False
        '
        'iml
        '
        Me.iml.ImageStream = CType(resources.GetObject("iml.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.iml.TransparentColor = System.Drawing.Color.Transparent
        Me.iml.Images.SetKeyName(0, "Folder")
        Me.iml.Images.SetKeyName(1, "Image")
        Me.iml.Images.SetKeyName(2, "People2")
        Me.iml.Images.SetKeyName(3, "Case3")
        Me.iml.Images.SetKeyName(4, "Document")
        Me.iml.Images.SetKeyName(5, "BlueDoc")
        Me.iml.Images.SetKeyName(6, "CheckMark")
        Me.iml.Images.SetKeyName(7, "Case")
        Me.iml.Images.SetKeyName(8, "People")
        '
        'frmPCJImport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 597)
        Me.Controls.Add(Me.btnUnselectAll)
        Me.Controls.Add(Me.btnSelectAll)
        Me.Controls.Add(Me.prg)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.tabSearch)
        Me.Controls.Add(Me.grd)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(800, 635)
        Me.Name = "frmPCJImport"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "PCJ Import Clean Up"
        CType(Me.grd, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tabSearch, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabSearch.ResumeLayout(False)
        Me.tabDocumentSearch.ResumeLayout(False)
        Me.tabDocumentSearch.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents grd As OBVOTIXTreeGrid
    Friend WithEvents tabSearch As OBVOTIXTab
    Friend WithEvents tabDocumentSearch As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents lblDocName As System.Windows.Forms.Label
    Friend WithEvents txtDocName As OBVOTIXAlphamericBox
    Friend WithEvents btnSearch As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents lblOr As System.Windows.Forms.Label
    Friend WithEvents lblEnd As System.Windows.Forms.Label
    Friend WithEvents lblBegin As System.Windows.Forms.Label
    Friend WithEvents drDates As OBVOTIXDateRange
    Friend WithEvents btnUnselectAll As System.Windows.Forms.Button
    Friend WithEvents btnSelectAll As System.Windows.Forms.Button
    Friend WithEvents prg As OBVOTIXProgressBar
    Friend WithEvents iml As System.Windows.Forms.ImageList
    Friend WithEvents dtpEndDate As OBVOTIXDatePicker
    Friend WithEvents dtpBeginDate As OBVOTIXDatePicker
End Class
