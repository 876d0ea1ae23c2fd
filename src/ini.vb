Imports System.IO

''' <summary>
''' Reads and writes a Windows-style ini file ([section] and key=value lines). Section and key names
''' match without regard to case. With no FicheiroIni set, the running program's own ini is used:
''' its path with the extension .ini.
''' </summary>
Public Class ini
    Private myFicheiroIni As String = Path.ChangeExtension(Application.ExecutablePath, ".ini")

    Public Property FicheiroIni() As String
        Get
            Return myFicheiroIni
        End Get
        Set(ByVal value As String)
            myFicheiroIni = value
        End Set
    End Property

    ''' <summary>
    ''' The value of the key, or "" when the file, section or key is missing.
    ''' </summary>
    Public Function Ler(ByVal sSeccao As String, ByVal sChave As String) As String
        Dim linhas As List(Of String) = LerLinhas()
        Dim i As Integer = ProcuraChave(linhas, sSeccao, sChave)
        If i < 0 Then Return ""
        Return linhas(i).Substring(linhas(i).IndexOf("="c) + 1).Trim
    End Function

    ''' <summary>
    ''' Creates the file, section or key as needed, replaces an existing value and keeps the rest.
    ''' </summary>
    Public Sub Escrever(ByVal sSeccao As String, ByVal sChave As String, ByVal sValor As String)
        Dim linhas As List(Of String) = LerLinhas()
        Dim i As Integer = ProcuraChave(linhas, sSeccao, sChave)
        If i >= 0 Then
            linhas(i) = sChave & "=" & sValor
        Else
            i = ProcuraSeccao(linhas, sSeccao)
            If i < 0 Then
                linhas.Add("[" & sSeccao & "]")
                i = linhas.Count - 1
            End If
            ' After the section's last key, so that blank lines before the next section stay there.
            Dim fim As Integer = i + 1
            Do While fim < linhas.Count AndAlso Not linhas(fim).Trim.StartsWith("[")
                fim += 1
            Loop
            Do While fim > i + 1 AndAlso linhas(fim - 1).Trim = ""
                fim -= 1
            Loop
            linhas.Insert(fim, sChave & "=" & sValor)
        End If
        File.WriteAllLines(myFicheiroIni, linhas)
    End Sub

    Private Function LerLinhas() As List(Of String)
        If Not File.Exists(myFicheiroIni) Then Return New List(Of String)
        Return New List(Of String)(File.ReadAllLines(myFicheiroIni))
    End Function

    Private Function ProcuraSeccao(ByVal linhas As List(Of String), ByVal sSeccao As String) As Integer
        For i As Integer = 0 To linhas.Count - 1
            If String.Equals(linhas(i).Trim, "[" & sSeccao & "]", StringComparison.OrdinalIgnoreCase) Then Return i
        Next
        Return -1
    End Function

    Private Function ProcuraChave(ByVal linhas As List(Of String), ByVal sSeccao As String, ByVal sChave As String) As Integer
        Dim i As Integer = ProcuraSeccao(linhas, sSeccao)
        If i < 0 Then Return -1
        For i = i + 1 To linhas.Count - 1
            Dim linha As String = linhas(i).Trim
            If linha.StartsWith("[") Then Exit For
            Dim igual As Integer = linha.IndexOf("="c)
            If igual > 0 AndAlso String.Equals(linha.Substring(0, igual).Trim, sChave, StringComparison.OrdinalIgnoreCase) Then Return i
        Next
        Return -1
    End Function
End Class
