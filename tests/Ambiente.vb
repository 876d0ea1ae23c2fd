''' <summary>
''' What the README's test command starts: the SQL Server stand-in (GERAL_SQL_PORTA, user sa,
''' password GERAL_SQL_SENHA) and the SMTP server (GERAL_SMTP_PORTA, its Maildir GERAL_MAILDIR).
''' </summary>
Public Module Ambiente
    Public ReadOnly SqlServidor As String = "127.0.0.1," & If(Environment.GetEnvironmentVariable("GERAL_SQL_PORTA"), "14330")
    Public Const SqlUser As String = "sa"
    Public ReadOnly SqlSenha As String = If(Environment.GetEnvironmentVariable("GERAL_SQL_SENHA"), "Senha#2026")
    Public ReadOnly Exemplo As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../example")) & "/"

    Public Function Ligacao(baseDados As String) As String
        Return "Data Source=" & SqlServidor & ";Initial Catalog=" & baseDados & ";User ID=" & SqlUser & ";Password=" & SqlSenha
    End Function

    Public Function Temporario(Optional extensao As String = "") As String
        Return Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString & extensao)
    End Function
End Module
