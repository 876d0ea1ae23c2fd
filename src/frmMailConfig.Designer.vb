<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMailConfig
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
        Me.lb_Servidor = New System.Windows.Forms.Label()
        Me.tb_Servidor = New System.Windows.Forms.TextBox()
        Me.lb_Porta = New System.Windows.Forms.Label()
        Me.tb_Porta = New System.Windows.Forms.TextBox()
        Me.ck_ssl = New System.Windows.Forms.CheckBox()
        Me.ck_Autenticacao = New System.Windows.Forms.CheckBox()
        Me.lb_Utilizador = New System.Windows.Forms.Label()
        Me.tb_Utilizador = New System.Windows.Forms.TextBox()
        Me.lb_Password = New System.Windows.Forms.Label()
        Me.tb_Password = New System.Windows.Forms.TextBox()
        Me.lb_De = New System.Windows.Forms.Label()
        Me.tb_De = New System.Windows.Forms.TextBox()
        Me.lb_Bcc = New System.Windows.Forms.Label()
        Me.tb_Bcc = New System.Windows.Forms.TextBox()
        Me.bt_Confirmar = New System.Windows.Forms.Button()
        Me.bt_Sair = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lb_Servidor
        '
        Me.lb_Servidor.Location = New System.Drawing.Point(12, 15)
        Me.lb_Servidor.Name = "lb_Servidor"
        Me.lb_Servidor.Text = "Servidor"
        Me.lb_Servidor.Size = New System.Drawing.Size(100, 20)
        '
        'tb_Servidor
        '
        Me.tb_Servidor.Location = New System.Drawing.Point(118, 12)
        Me.tb_Servidor.Name = "tb_Servidor"
        Me.tb_Servidor.Size = New System.Drawing.Size(220, 20)
        Me.tb_Servidor.TabIndex = 0
        '
        'lb_Porta
        '
        Me.lb_Porta.Location = New System.Drawing.Point(12, 43)
        Me.lb_Porta.Name = "lb_Porta"
        Me.lb_Porta.Text = "Porta"
        Me.lb_Porta.Size = New System.Drawing.Size(100, 20)
        '
        'tb_Porta
        '
        Me.tb_Porta.Location = New System.Drawing.Point(118, 40)
        Me.tb_Porta.Name = "tb_Porta"
        Me.tb_Porta.Size = New System.Drawing.Size(220, 20)
        Me.tb_Porta.TabIndex = 1
        '
        'ck_ssl
        '
        Me.ck_ssl.Location = New System.Drawing.Point(118, 68)
        Me.ck_ssl.Name = "ck_ssl"
        Me.ck_ssl.Text = "Requer SSL"
        Me.ck_ssl.Size = New System.Drawing.Size(220, 20)
        Me.ck_ssl.TabIndex = 2
        '
        'ck_Autenticacao
        '
        Me.ck_Autenticacao.Location = New System.Drawing.Point(118, 96)
        Me.ck_Autenticacao.Name = "ck_Autenticacao"
        Me.ck_Autenticacao.Text = "Autenticação"
        Me.ck_Autenticacao.Size = New System.Drawing.Size(220, 20)
        Me.ck_Autenticacao.TabIndex = 3
        '
        'lb_Utilizador
        '
        Me.lb_Utilizador.Location = New System.Drawing.Point(12, 127)
        Me.lb_Utilizador.Name = "lb_Utilizador"
        Me.lb_Utilizador.Text = "Utilizador"
        Me.lb_Utilizador.Size = New System.Drawing.Size(100, 20)
        '
        'tb_Utilizador
        '
        Me.tb_Utilizador.Location = New System.Drawing.Point(118, 124)
        Me.tb_Utilizador.Name = "tb_Utilizador"
        Me.tb_Utilizador.Size = New System.Drawing.Size(220, 20)
        Me.tb_Utilizador.TabIndex = 4
        '
        'lb_Password
        '
        Me.lb_Password.Location = New System.Drawing.Point(12, 155)
        Me.lb_Password.Name = "lb_Password"
        Me.lb_Password.Text = "Password"
        Me.lb_Password.Size = New System.Drawing.Size(100, 20)
        '
        'tb_Password
        '
        Me.tb_Password.Location = New System.Drawing.Point(118, 152)
        Me.tb_Password.Name = "tb_Password"
        Me.tb_Password.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.tb_Password.Size = New System.Drawing.Size(220, 20)
        Me.tb_Password.TabIndex = 5
        '
        'lb_De
        '
        Me.lb_De.Location = New System.Drawing.Point(12, 183)
        Me.lb_De.Name = "lb_De"
        Me.lb_De.Text = "De"
        Me.lb_De.Size = New System.Drawing.Size(100, 20)
        '
        'tb_De
        '
        Me.tb_De.Location = New System.Drawing.Point(118, 180)
        Me.tb_De.Name = "tb_De"
        Me.tb_De.Size = New System.Drawing.Size(220, 20)
        Me.tb_De.TabIndex = 6
        '
        'lb_Bcc
        '
        Me.lb_Bcc.Location = New System.Drawing.Point(12, 211)
        Me.lb_Bcc.Name = "lb_Bcc"
        Me.lb_Bcc.Text = "Bcc"
        Me.lb_Bcc.Size = New System.Drawing.Size(100, 20)
        '
        'tb_Bcc
        '
        Me.tb_Bcc.Location = New System.Drawing.Point(118, 208)
        Me.tb_Bcc.Name = "tb_Bcc"
        Me.tb_Bcc.Size = New System.Drawing.Size(220, 20)
        Me.tb_Bcc.TabIndex = 7
        '
        'bt_Confirmar
        '
        Me.bt_Confirmar.Location = New System.Drawing.Point(118, 244)
        Me.bt_Confirmar.Name = "bt_Confirmar"
        Me.bt_Confirmar.Text = "&Confirmar"
        Me.bt_Confirmar.Size = New System.Drawing.Size(75, 23)
        Me.bt_Confirmar.TabIndex = 8
        '
        'bt_Sair
        '
        Me.bt_Sair.Location = New System.Drawing.Point(263, 244)
        Me.bt_Sair.Name = "bt_Sair"
        Me.bt_Sair.Text = "&Sair"
        Me.bt_Sair.Size = New System.Drawing.Size(75, 23)
        Me.bt_Sair.TabIndex = 9
        '
        'frmMailConfig
        '
        Me.ClientSize = New System.Drawing.Size(354, 280)
        Me.Controls.Add(Me.lb_Servidor)
        Me.Controls.Add(Me.tb_Servidor)
        Me.Controls.Add(Me.lb_Porta)
        Me.Controls.Add(Me.tb_Porta)
        Me.Controls.Add(Me.ck_ssl)
        Me.Controls.Add(Me.ck_Autenticacao)
        Me.Controls.Add(Me.lb_Utilizador)
        Me.Controls.Add(Me.tb_Utilizador)
        Me.Controls.Add(Me.lb_Password)
        Me.Controls.Add(Me.tb_Password)
        Me.Controls.Add(Me.lb_De)
        Me.Controls.Add(Me.tb_De)
        Me.Controls.Add(Me.lb_Bcc)
        Me.Controls.Add(Me.tb_Bcc)
        Me.Controls.Add(Me.bt_Confirmar)
        Me.Controls.Add(Me.bt_Sair)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmMailConfig"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Configuração do e-mail"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lb_Servidor As System.Windows.Forms.Label
    Friend WithEvents tb_Servidor As System.Windows.Forms.TextBox
    Friend WithEvents lb_Porta As System.Windows.Forms.Label
    Friend WithEvents tb_Porta As System.Windows.Forms.TextBox
    Friend WithEvents ck_ssl As System.Windows.Forms.CheckBox
    Friend WithEvents ck_Autenticacao As System.Windows.Forms.CheckBox
    Friend WithEvents lb_Utilizador As System.Windows.Forms.Label
    Friend WithEvents tb_Utilizador As System.Windows.Forms.TextBox
    Friend WithEvents lb_Password As System.Windows.Forms.Label
    Friend WithEvents tb_Password As System.Windows.Forms.TextBox
    Friend WithEvents lb_De As System.Windows.Forms.Label
    Friend WithEvents tb_De As System.Windows.Forms.TextBox
    Friend WithEvents lb_Bcc As System.Windows.Forms.Label
    Friend WithEvents tb_Bcc As System.Windows.Forms.TextBox
    Friend WithEvents bt_Confirmar As System.Windows.Forms.Button
    Friend WithEvents bt_Sair As System.Windows.Forms.Button
End Class
