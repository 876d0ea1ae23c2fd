''' <summary>
''' Checks Geral.Base's helpers and Log_file against real files: the Encripta/Desencripta round
''' trip, the NIF check, folder creation and log appending. Each test that touches the disk works in
''' a new folder under the temp path named by a GUID. For an empty file name, Log_escrever writes to
''' a dated file in the folder that the PUBLIC environment variable names, so the test points that
''' variable at its own folder first.
''' </summary>
Public Class BaseTests
    Private ReadOnly Base As New Geral.Base

    <Fact>
    Public Sub Encripta_e_Desencripta()
        Assert.Equal("nop", Base.Encripta("abc"))
        Assert.Equal("Senha#1", Base.Desencripta(Base.Encripta("Senha#1")))
    End Sub

    <Fact>
    Public Sub VerificaNIF()
        Assert.True(Base.VerificaNIF("123456789"))
        ' The same digits with the last one changed, a number one digit short, an empty string and
        ' a letter in place of a digit are all refused.
        Assert.False(Base.VerificaNIF("123456788"))
        Assert.False(Base.VerificaNIF("12345678"))
        Assert.False(Base.VerificaNIF(""))
        Assert.False(Base.VerificaNIF("423456784"))
        Assert.False(Base.VerificaNIF("12345678A"))
    End Sub

    <Fact>
    Public Sub Directoria_Criar()
        Dim pasta = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString)
        Assert.True(Base.Directoria_Criar(pasta))
        Assert.True(Directory.Exists(pasta))
        ' Asking again for a folder that already exists still gives True.
        Assert.True(Base.Directoria_Criar(pasta))
        File.WriteAllText(Path.Combine(pasta, "f"), "")
        ' A path below an ordinary file cannot be created, and the method reports this as False
        ' rather than throwing.
        Assert.False(Base.Directoria_Criar(Path.Combine(pasta, "f", "sub")))
    End Sub

    <Fact>
    Public Sub Log_escrever()
        Dim pasta = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString)
        Directory.CreateDirectory(pasta)
        Dim log As New Geral.Log_file
        Dim ficheiro = Path.Combine(pasta, "a.log")
        Assert.True(log.Log_escrever(ficheiro, "linha 1"))
        Assert.True(log.Log_escrever(ficheiro, "linha 2"))
        Dim linhas = File.ReadAllLines(ficheiro)
        Assert.Equal(2, linhas.Length)
        Assert.EndsWith(":linha 2", linhas(1))

        Environment.SetEnvironmentVariable("PUBLIC", pasta)
        Assert.True(log.Log_escrever("", "do dia"))
        Assert.EndsWith(":do dia", File.ReadAllText(Path.Combine(pasta, "isiLog_" & Date.Today.ToString("dd-MMM-yyyy") & ".txt")).Trim)
    End Sub
End Class
