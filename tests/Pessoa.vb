Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Answers the library's dialogs as a person would: a Windows Forms timer on the test thread
''' looks at the form on top, and the next step acts on it when it is the one the step expects.
''' A message box that no step expects is read (Mensagens) and closed with its first button.
''' </summary>
Public Class Pessoa
    Implements IDisposable
    Private WithEvents Relogio As New Timer With {.Interval = 100}
    Private ReadOnly Passos As New Queue(Of Func(Of Form, Boolean))
    Private Espera As Integer
    Public ReadOnly Mensagens As New List(Of String)

    Public Sub New(ParamArray passos() As Func(Of Form, Boolean))
        For Each p In passos
            Me.Passos.Enqueue(p)
        Next
        Relogio.Start()
    End Sub

    Public ReadOnly Property Feito As Boolean
        Get
            Return Passos.Count = 0
        End Get
    End Property

    Private Sub Relogio_Tick(sender As Object, e As EventArgs) Handles Relogio.Tick
        If Espera > 0 Then
            Espera -= 1
            Return
        End If
        Dim f As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(x) x.Visible)
        If f Is Nothing Then Return
        Espera = 3
        If Passos.Count > 0 AndAlso Passos.Peek()(f) Then
            Passos.Dequeue()
        ElseIf f.GetType.Name = "MessageBoxForm" Then
            Mensagens.Add(Texto(f))
            Clicar(f, f.Controls.OfType(Of Button).First.Text)
        Else
            Espera = 0
        End If
    End Sub

    ''' <summary>A step: when the form on top meets the condition, the action runs on it.</summary>
    Public Shared Function Quando(condicao As Func(Of Form, Boolean), acao As Action(Of Form)) As Func(Of Form, Boolean)
        Return Function(f)
                   If Not condicao(f) Then Return False
                   acao(f)
                   Return True
               End Function
    End Function

    Public Shared Function Em(Of T As Form)(acao As Action(Of T)) As Func(Of Form, Boolean)
        Return Quando(Function(f) TypeOf f Is T, Sub(f) acao(CType(f, T)))
    End Function

    ''' <summary>A message box (or any form) whose text holds these words, answered with a button.</summary>
    Public Shared Function Responde(palavras As String, botao As String) As Func(Of Form, Boolean)
        Return Quando(Function(f) Texto(f).Contains(palavras), Sub(f) Clicar(f, botao))
    End Function

    ''' <summary>The save dialog: a full path in its file name box, then Save.</summary>
    Public Shared Function Guarda(caminho As String) As Func(Of Form, Boolean)
        Return Quando(Function(f) f.Controls.OfType(Of Button).Any(Function(b) b.Text = "Save"),
                      Sub(f)
                          Todos(f).OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = caminho
                          Clicar(f, "Save")
                      End Sub)
    End Function

    ''' <summary>The InputBox: an answer typed, then OK.</summary>
    Public Shared Function Escreve(titulo As String, resposta As String) As Func(Of Form, Boolean)
        Return Quando(Function(f) f.Text = titulo,
                      Sub(f)
                          Todos(f).OfType(Of TextBox).First.Text = resposta
                          Clicar(f, "OK")
                      End Sub)
    End Function

    Public Shared Function Texto(f As Form) As String
        Dim campo = f.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        Return If(campo Is Nothing, f.Text, CStr(campo.GetValue(f)))
    End Function

    Public Shared Function Todos(c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control).SelectMany(Function(x) {x}.Concat(Todos(x)))
    End Function

    ''' <summary>The control with this name, or the button with this text.</summary>
    Public Shared Function Controlo(f As Form, nome As String) As Control
        Return Todos(f).First(Function(c) c.Name = nome OrElse (TypeOf c Is Button AndAlso c.Text.Replace("&", "") = nome))
    End Function

    ''' <summary>Types into the named controls: name, value, name, value...</summary>
    Public Shared Sub Preenche(f As Form, ParamArray pares() As String)
        For i = 0 To pares.Length - 1 Step 2
            Controlo(f, pares(i)).Text = pares(i + 1)
        Next
    End Sub

    ''' <summary>What the named controls show, joined with commas.</summary>
    Public Shared Function Le(f As Form, ParamArray nomes() As String) As String
        Return String.Join(",", nomes.Select(Function(n) Controlo(f, n).Text))
    End Function

    Public Shared Sub Clicar(f As Form, botao As String)
        Dim b As Button = Controlo(f, botao)
        f.ActiveControl = b
        f.BeginInvoke(New MethodInvoker(AddressOf b.PerformClick))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Relogio.Stop()
    End Sub
End Class
