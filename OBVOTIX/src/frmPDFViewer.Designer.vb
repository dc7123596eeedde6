<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPDFViewer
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
        Me.pdfPageView = New O2S.Components.PDFView4NET.PDFPageView()
        Me.SuspendLayout()
        '
        'pdfPageView
        '
        Me.pdfPageView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pdfPageView.Name = "pdfPageView"
        Me.pdfPageView.TabIndex = 0
        '
        'frmPDFViewer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(660, 600)
        Me.Controls.Add(Me.pdfPageView)
        Me.Name = "frmPDFViewer"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Document"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pdfPageView As O2S.Components.PDFView4NET.PDFPageView
End Class
