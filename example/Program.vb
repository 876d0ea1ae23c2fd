' A calling program: reads the SQL settings of the ini that it is given, checks the database link
' and runs the sample report interactively.
Module Program
    Sub Main(args As String())
        Dim ligacao = "", servidor = "", utilizador = "", senha = "", baseDados = ""
        Dim ini = If(args.Length > 0, args(0), IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Exemplo.ini"))
        If Not New Geral.Base().LigacaoBaseDados(ligacao, servidor, utilizador, senha, baseDados, ini) Then
            Console.WriteLine("Sem ligação à base de dados " & baseDados & " em " & servidor)
            Environment.Exit(1)
        End If
        Console.WriteLine("Ligado à base de dados " & baseDados & " em " & servidor)

        Dim mapa As New Geral.Cristal2013 With {.PercursoMapa = AppDomain.CurrentDomain.BaseDirectory, .NomeDoMapa = "Vendas.rpt",
            .SqlServidor = servidor, .SqlNomeBaseDados = baseDados, .SqlUser = utilizador, .SqlPassword = senha, .Connection = ligacao}
        ' The free parameter 5 replaces @PL@ in the list of 05Zona (Vendas.txt).
        mapa.ParametrosLIvres.AddRange({"", "", "", "", "", "PT"})
        AddHandler mapa.Mapa_Progresso, Sub(m) Console.WriteLine(m)
        Console.WriteLine("Mapa extraído: " & mapa.ExtraiMapa())
        ' The screen destination leaves the viewer open.
        If Application.OpenForms.Count > 0 Then Application.Run(Application.OpenForms(0))
    End Sub
End Module
