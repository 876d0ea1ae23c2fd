<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmMapaPedidos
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmMapaPedidos))
        Me.PainelBotoes = New Syncfusion.Windows.Forms.Tools.GradientPanel()
        Me.bt_sair = New System.Windows.Forms.Button()
        Me.bt_Word = New System.Windows.Forms.Button()
        Me.bt_Excel = New System.Windows.Forms.Button()
        Me.bt_Pdf = New System.Windows.Forms.Button()
        Me.bt_conf = New System.Windows.Forms.Button()
        Me.bt_Impressora = New System.Windows.Forms.Button()
        Me.bt_Ecran = New System.Windows.Forms.Button()
        CType(Me.PainelBotoes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PainelBotoes.SuspendLayout()
        Me.SuspendLayout()
        '
        'PainelBotoes
        '
        Me.PainelBotoes.AutoSize = True
        Me.PainelBotoes.Border3DStyle = System.Windows.Forms.Border3DStyle.Flat
        Me.PainelBotoes.BorderSides = System.Windows.Forms.Border3DSide.Top
        Me.PainelBotoes.Controls.Add(Me.bt_sair)
        Me.PainelBotoes.Controls.Add(Me.bt_Word)
        Me.PainelBotoes.Controls.Add(Me.bt_Excel)
        Me.PainelBotoes.Controls.Add(Me.bt_Pdf)
        Me.PainelBotoes.Controls.Add(Me.bt_conf)
        Me.PainelBotoes.Controls.Add(Me.bt_Impressora)
        Me.PainelBotoes.Controls.Add(Me.bt_Ecran)
        Me.PainelBotoes.Location = New System.Drawing.Point(0, 133)
        Me.PainelBotoes.Name = "PainelBotoes"
        Me.PainelBotoes.Size = New System.Drawing.Size(606, 58)
        Me.PainelBotoes.TabIndex = 7
        '
        'bt_sair
        '
        Me.bt_sair.Location = New System.Drawing.Point(519, 26)
        Me.bt_sair.Name = "bt_sair"
        Me.bt_sair.Size = New System.Drawing.Size(80, 25)
        Me.bt_sair.TabIndex = 13
        Me.bt_sair.Text = "&Sair"
        Me.bt_sair.UseVisualStyleBackColor = True
        '
        'bt_Word
        '
        Me.bt_Word.Location = New System.Drawing.Point(433, 26)
        Me.bt_Word.Name = "bt_Word"
        Me.bt_Word.Size = New System.Drawing.Size(80, 25)
        Me.bt_Word.TabIndex = 12
        Me.bt_Word.Text = "&Word"
        Me.bt_Word.UseVisualStyleBackColor = True
        '
        'bt_Excel
        '
        Me.bt_Excel.Location = New System.Drawing.Point(347, 26)
        Me.bt_Excel.Name = "bt_Excel"
        Me.bt_Excel.Size = New System.Drawing.Size(80, 25)
        Me.bt_Excel.TabIndex = 11
        Me.bt_Excel.Text = "E&xcell"
        Me.bt_Excel.UseVisualStyleBackColor = True
        '
        'bt_Pdf
        '
        Me.bt_Pdf.Location = New System.Drawing.Point(261, 26)
        Me.bt_Pdf.Name = "bt_Pdf"
        Me.bt_Pdf.Size = New System.Drawing.Size(80, 25)
        Me.bt_Pdf.TabIndex = 10
        Me.bt_Pdf.Text = "&Pdf"
        Me.bt_Pdf.UseVisualStyleBackColor = True
        '
        'bt_conf
        '
        Me.bt_conf.Location = New System.Drawing.Point(175, 26)
        Me.bt_conf.Name = "bt_conf"
        Me.bt_conf.Size = New System.Drawing.Size(80, 25)
        Me.bt_conf.TabIndex = 9
        Me.bt_conf.Text = "&Configuração"
        Me.bt_conf.UseVisualStyleBackColor = True
        '
        'bt_Impressora
        '
        Me.bt_Impressora.Location = New System.Drawing.Point(89, 26)
        Me.bt_Impressora.Name = "bt_Impressora"
        Me.bt_Impressora.Size = New System.Drawing.Size(80, 25)
        Me.bt_Impressora.TabIndex = 8
        Me.bt_Impressora.Text = "&Impressora"
        Me.bt_Impressora.UseVisualStyleBackColor = True
        '
        'bt_Ecran
        '
        Me.bt_Ecran.Location = New System.Drawing.Point(3, 26)
        Me.bt_Ecran.Name = "bt_Ecran"
        Me.bt_Ecran.Size = New System.Drawing.Size(80, 25)
        Me.bt_Ecran.TabIndex = 7
        Me.bt_Ecran.Text = "&Ecran"
        Me.bt_Ecran.UseVisualStyleBackColor = True
        '
        'FrmMapaPedidos
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(619, 284)
        Me.Controls.Add(Me.PainelBotoes)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FrmMapaPedidos"
        Me.Text = "Pedidos de mapas"
        CType(Me.PainelBotoes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PainelBotoes.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PainelBotoes As Syncfusion.Windows.Forms.Tools.GradientPanel
    Friend WithEvents bt_sair As System.Windows.Forms.Button
    Friend WithEvents bt_Word As System.Windows.Forms.Button
    Friend WithEvents bt_Excel As System.Windows.Forms.Button
    Friend WithEvents bt_Pdf As System.Windows.Forms.Button
    Friend WithEvents bt_conf As System.Windows.Forms.Button
    Friend WithEvents bt_Impressora As System.Windows.Forms.Button
    Friend WithEvents bt_Ecran As System.Windows.Forms.Button
End Class
