<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDestino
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
        Me.bt_Ecran = New System.Windows.Forms.Button()
        Me.bt_Impressora = New System.Windows.Forms.Button()
        Me.bt_Pdf = New System.Windows.Forms.Button()
        Me.bt_Excel = New System.Windows.Forms.Button()
        Me.bt_Word = New System.Windows.Forms.Button()
        Me.bt_Sair = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'bt_Ecran
        '
        Me.bt_Ecran.Location = New System.Drawing.Point(12, 12)
        Me.bt_Ecran.Name = "bt_Ecran"
        Me.bt_Ecran.Text = "&Ecran"
        Me.bt_Ecran.Size = New System.Drawing.Size(80, 25)
        Me.bt_Ecran.TabIndex = 0
        '
        'bt_Impressora
        '
        Me.bt_Impressora.Location = New System.Drawing.Point(98, 12)
        Me.bt_Impressora.Name = "bt_Impressora"
        Me.bt_Impressora.Text = "&Impressora"
        Me.bt_Impressora.Size = New System.Drawing.Size(80, 25)
        Me.bt_Impressora.TabIndex = 1
        '
        'bt_Pdf
        '
        Me.bt_Pdf.Location = New System.Drawing.Point(184, 12)
        Me.bt_Pdf.Name = "bt_Pdf"
        Me.bt_Pdf.Text = "&Pdf"
        Me.bt_Pdf.Size = New System.Drawing.Size(80, 25)
        Me.bt_Pdf.TabIndex = 2
        '
        'bt_Excel
        '
        Me.bt_Excel.Location = New System.Drawing.Point(270, 12)
        Me.bt_Excel.Name = "bt_Excel"
        Me.bt_Excel.Text = "E&xcell"
        Me.bt_Excel.Size = New System.Drawing.Size(80, 25)
        Me.bt_Excel.TabIndex = 3
        '
        'bt_Word
        '
        Me.bt_Word.Location = New System.Drawing.Point(356, 12)
        Me.bt_Word.Name = "bt_Word"
        Me.bt_Word.Text = "&Word"
        Me.bt_Word.Size = New System.Drawing.Size(80, 25)
        Me.bt_Word.TabIndex = 4
        '
        'bt_Sair
        '
        Me.bt_Sair.Location = New System.Drawing.Point(442, 12)
        Me.bt_Sair.Name = "bt_Sair"
        Me.bt_Sair.Text = "&Sair"
        Me.bt_Sair.Size = New System.Drawing.Size(80, 25)
        Me.bt_Sair.TabIndex = 5
        '
        'frmDestino
        '
        Me.ClientSize = New System.Drawing.Size(534, 49)
        Me.Controls.Add(Me.bt_Ecran)
        Me.Controls.Add(Me.bt_Impressora)
        Me.Controls.Add(Me.bt_Pdf)
        Me.Controls.Add(Me.bt_Excel)
        Me.Controls.Add(Me.bt_Word)
        Me.Controls.Add(Me.bt_Sair)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmDestino"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Destino do mapa"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents bt_Ecran As System.Windows.Forms.Button
    Friend WithEvents bt_Impressora As System.Windows.Forms.Button
    Friend WithEvents bt_Pdf As System.Windows.Forms.Button
    Friend WithEvents bt_Excel As System.Windows.Forms.Button
    Friend WithEvents bt_Word As System.Windows.Forms.Button
    Friend WithEvents bt_Sair As System.Windows.Forms.Button
End Class
