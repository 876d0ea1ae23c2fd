' Appends one line, stamped with the current date and time, to a text log and creates the file
' when it is absent. A blank path selects a file in the folder named by the PUBLIC environment
' variable, with one file per day by its name. Only IO errors are turned into False; other errors
' propagate.
Imports System.IO

Public Class Log_file

    Public Function Log_escrever(ByVal sPerCursoFicheiro As String, ByVal sMensagem As String) As Boolean

        Dim myFicheiro As String = sPerCursoFicheiro

        If myFicheiro.Trim = "" Then
            myFicheiro = System.Environment.GetEnvironmentVariable("PUBLIC") & "\isiLog_" & DateTime.Today.ToString("dd-MMM-yyyy") & ".txt"
        End If

        Dim sw As StreamWriter
        Try
            If Not File.Exists(myFicheiro) Then
                sw = File.CreateText(myFicheiro)
            Else
                sw = File.AppendText(myFicheiro)
            End If
            sw.WriteLine(DateTime.Now & ":" & sMensagem)
            sw.Close()

            Return True
        Catch ex As IO.IOException
            Return False
        End Try
    End Function

End Class
