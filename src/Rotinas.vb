' Shared helpers for converting loose values and for filtering key presses. The conversions
' swallow every exception and return an empty string or zero, so a caller cannot tell a failed
' conversion from a real empty or zero value.
Imports System.Net.Mail
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports Syncfusion.Grid.Windows
Imports Syncfusion.GridHelperClasses.Windows
Imports Syncfusion.Grouping.Base


Module Rotinas

    Private Const SoNumeros As String = "0123456789.,"


    Public Function transformaEmString(ByVal valor As Object) As String
        Dim myResultado As String = String.Empty
        Try
            myResultado = valor.ToString
        Catch ex As Exception
            myResultado = ""
        End Try
        Return myResultado
    End Function

    Public Function transformaEmInteiro(ByVal valor As Object) As Integer
        Dim myResultado As Integer = 0
        Try
            myResultado = CInt(valor.ToString)
        Catch ex As Exception
            myResultado = 0
        End Try
        Return myResultado
    End Function

    Public Function SoAceitaNumeros(ByVal cCaracter As Char) As Boolean
        ' Control characters below 32, such as Backspace (8), and Delete (127) pass so editing
        ' keys keep working. Of the printable characters, only digits, dot and comma are accepted:
        ' '5' gives True and 'a' gives False.
        If Asc(cCaracter) < 32 Then
            SoAceitaNumeros = True
            Exit Function
        End If
        If Asc(cCaracter) = 127 Then
            SoAceitaNumeros = True
            Exit Function
        End If
        If InStr(SoNumeros, cCaracter) > 0 Then
            SoAceitaNumeros = True
        Else

            SoAceitaNumeros = False
        End If

    End Function

End Module
