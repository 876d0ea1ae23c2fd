<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSql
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
        Me.lb_BaseDeDados = New System.Windows.Forms.Label()
        Me.lb_Username = New System.Windows.Forms.Label()
        Me.lb_Password = New System.Windows.Forms.Label()
        Me.cb_Servidor = New System.Windows.Forms.ComboBox()
        Me.cb_BaseDeDados = New System.Windows.Forms.ComboBox()
        Me.campo_username = New System.Windows.Forms.TextBox()
        Me.campo_password = New System.Windows.Forms.TextBox()
        Me.bt_Confirmar = New System.Windows.Forms.Button()
        Me.bt_Sair = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lb_Servidor
        '
        Me.lb_Servidor.Location = New System.Drawing.Point(12, 15)
        Me.lb_Servidor.Name = "lb_Servidor"
        Me.lb_Servidor.Size = New System.Drawing.Size(100, 21)
        Me.lb_Servidor.Text = "Servidor"
        '
        'lb_BaseDeDados
        '
        Me.lb_BaseDeDados.Location = New System.Drawing.Point(12, 45)
        Me.lb_BaseDeDados.Name = "lb_BaseDeDados"
        Me.lb_BaseDeDados.Size = New System.Drawing.Size(100, 21)
        Me.lb_BaseDeDados.Text = "Base de dados"
        '
        'lb_Username
        '
        Me.lb_Username.Location = New System.Drawing.Point(12, 75)
        Me.lb_Username.Name = "lb_Username"
        Me.lb_Username.Size = New System.Drawing.Size(100, 21)
        Me.lb_Username.Text = "Utilizador"
        '
        'lb_Password
        '
        Me.lb_Password.Location = New System.Drawing.Point(12, 105)
        Me.lb_Password.Name = "lb_Password"
        Me.lb_Password.Size = New System.Drawing.Size(100, 21)
        Me.lb_Password.Text = "Password"
        '
        'cb_Servidor
        '
        Me.cb_Servidor.Location = New System.Drawing.Point(118, 12)
        Me.cb_Servidor.Name = "cb_Servidor"
        Me.cb_Servidor.Size = New System.Drawing.Size(200, 21)
        Me.cb_Servidor.TabIndex = 0
        '
        'cb_BaseDeDados
        '
        Me.cb_BaseDeDados.Location = New System.Drawing.Point(118, 42)
        Me.cb_BaseDeDados.Name = "cb_BaseDeDados"
        Me.cb_BaseDeDados.Size = New System.Drawing.Size(200, 21)
        Me.cb_BaseDeDados.TabIndex = 1
        '
        'campo_username
        '
        Me.campo_username.Location = New System.Drawing.Point(118, 72)
        Me.campo_username.Name = "campo_username"
        Me.campo_username.Size = New System.Drawing.Size(200, 20)
        Me.campo_username.TabIndex = 2
        '
        'campo_password
        '
        Me.campo_password.Location = New System.Drawing.Point(118, 102)
        Me.campo_password.Name = "campo_password"
        Me.campo_password.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.campo_password.Size = New System.Drawing.Size(200, 20)
        Me.campo_password.TabIndex = 3
        '
        'bt_Confirmar
        '
        Me.bt_Confirmar.Location = New System.Drawing.Point(118, 140)
        Me.bt_Confirmar.Name = "bt_Confirmar"
        Me.bt_Confirmar.Size = New System.Drawing.Size(75, 23)
        Me.bt_Confirmar.TabIndex = 4
        Me.bt_Confirmar.Text = "&Confirmar"
        '
        'bt_Sair
        '
        Me.bt_Sair.Location = New System.Drawing.Point(243, 140)
        Me.bt_Sair.Name = "bt_Sair"
        Me.bt_Sair.Size = New System.Drawing.Size(75, 23)
        Me.bt_Sair.TabIndex = 5
        Me.bt_Sair.Text = "&Sair"
        '
        'frmSql
        '
        Me.ClientSize = New System.Drawing.Size(334, 178)
        Me.Controls.Add(Me.lb_Servidor)
        Me.Controls.Add(Me.lb_BaseDeDados)
        Me.Controls.Add(Me.lb_Username)
        Me.Controls.Add(Me.lb_Password)
        Me.Controls.Add(Me.cb_Servidor)
        Me.Controls.Add(Me.cb_BaseDeDados)
        Me.Controls.Add(Me.campo_username)
        Me.Controls.Add(Me.campo_password)
        Me.Controls.Add(Me.bt_Confirmar)
        Me.Controls.Add(Me.bt_Sair)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmSql"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Ligação ao SQL Server"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lb_Servidor As System.Windows.Forms.Label
    Friend WithEvents lb_BaseDeDados As System.Windows.Forms.Label
    Friend WithEvents lb_Username As System.Windows.Forms.Label
    Friend WithEvents lb_Password As System.Windows.Forms.Label
    Friend WithEvents cb_Servidor As System.Windows.Forms.ComboBox
    Friend WithEvents cb_BaseDeDados As System.Windows.Forms.ComboBox
    Friend WithEvents campo_username As System.Windows.Forms.TextBox
    Friend WithEvents campo_password As System.Windows.Forms.TextBox
    Friend WithEvents bt_Confirmar As System.Windows.Forms.Button
    Friend WithEvents bt_Sair As System.Windows.Forms.Button
End Class
