<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmLista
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
        Me.ListaGrid = New Syncfusion.Windows.Forms.Grid.Grouping.GridGroupingControl()
        Me.SuspendLayout()
        '
        'ListaGrid
        '
        Me.ListaGrid.Name = "ListaGrid"
        Me.ListaGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListaGrid.TabIndex = 0
        '
        'FrmLista
        '
        Me.ClientSize = New System.Drawing.Size(500, 400)
        Me.Controls.Add(Me.ListaGrid)
        Me.Name = "FrmLista"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = ""
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ListaGrid As Syncfusion.Windows.Forms.Grid.Grouping.GridGroupingControl
End Class
