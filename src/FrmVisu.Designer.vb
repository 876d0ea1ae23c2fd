<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmVisu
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Cristal = New CrystalDecisions.Windows.Forms.CrystalReportViewer()
        Me.SuspendLayout()
        '
        'Cristal
        '
        Me.Cristal.Name = "Cristal"
        Me.Cristal.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Cristal.TabIndex = 0
        '
        'FrmVisu
        '
        Me.ClientSize = New System.Drawing.Size(800, 600)
        Me.Controls.Add(Me.Cristal)
        Me.Name = "FrmVisu"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = ""
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Cristal As CrystalDecisions.Windows.Forms.CrystalReportViewer
End Class
