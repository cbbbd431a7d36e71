Imports System.Reflection

''' <summary>
''' Answers the modal windows the program opens while a test drives it (message boxes, the address
''' prompt, the screens it shows with ShowDialog): a Windows Forms timer on the test's thread ticks
''' inside their modal loops. A message box is recorded and answered Yes or OK unless a rule for it
''' says otherwise; a screen is handed to the first rule that takes it. A modal window no rule takes
''' is closed after Limite, so no test waits on one.
''' </summary>
Friend NotInheritable Class Dialogos
    Implements IDisposable

    Private ReadOnly Relogio As New Timer With {.Interval = 100}
    Private ReadOnly Regras As New List(Of Func(Of Form, Boolean))
    Private ReadOnly Tratados As New HashSet(Of Form)
    Private ReadOnly Abertos As New Dictionary(Of Form, Date)
    Public ReadOnly Mensagens As New List(Of String)
    Public ReadOnly Fechados As New List(Of String)
    Public Property Limite As TimeSpan = TimeSpan.FromSeconds(20)
    ''' <summary>The answer to a message box, by its text; Yes (or OK) when Nothing.</summary>
    Public Property Resposta As Func(Of String, DialogResult)

    ''' <summary>Exceptions that reached the message loop (the program's unhandled errors).</summary>
    Public ReadOnly Erros As New List(Of Exception)

    Public Sub New()
        AddHandler Application.ThreadException, AddressOf Erro
        AddHandler Relogio.Tick, AddressOf Verifica
        Relogio.Start()
    End Sub

    ''' <summary>
    ''' The first time a form of type T (with that title, if given) opens, Acao runs on it (from
    ''' inside its modal loop).
    ''' </summary>
    Public Sub Quando(Of T As Form)(Acao As Action(Of T), Optional Titulo As String = Nothing)
        Regras.Add(Function(f)
                       If Not TypeOf f Is T OrElse (Titulo IsNot Nothing AndAlso f.Text <> Titulo) Then Return False
                       ' Run from the message loop, so a window the action opens gets ticks too.
                       f.BeginInvoke(Sub()
                                         Try
                                             Acao(CType(f, T))
                                         Catch ex As Exception
                                             Erros.Add(ex)
                                         End Try
                                     End Sub)
                       Return True
                   End Function)
    End Sub

    Public Shared Function TextoMensagem(f As Form) As String
        Dim Campo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        Return If(Campo Is Nothing, f.Text, CStr(Campo.GetValue(f)))
    End Function

    Private Verificando As Boolean

    Private Sub Verifica(sender As Object, e As EventArgs)
        If Verificando Then Exit Sub
        Verificando = True
        Try
            For Each f In Application.OpenForms.Cast(Of Form).ToList()
                If f.IsDisposed OrElse Not f.Visible Then Continue For
                If f.GetType().Name.Contains("MessageBox") Then
                    Dim Texto = TextoMensagem(f)
                    Mensagens.Add(Texto)
                    Dim Botoes = CType(f.GetType().GetField("msgbox_buttons", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f), MessageBoxButtons)
                    Dim r = If(Resposta Is Nothing, DialogResult.None, Resposta(Texto))
                    If r = DialogResult.None Then r = If(Botoes = MessageBoxButtons.YesNo OrElse Botoes = MessageBoxButtons.YesNoCancel, DialogResult.Yes, DialogResult.OK)
                    f.DialogResult = r
                    Continue For
                End If
                If Not Tratados.Contains(f) Then
                    For Each Regra In Regras
                        If Regra(f) Then
                            Tratados.Add(f)
                            Exit For
                        End If
                    Next
                End If
                If f.Modal AndAlso Not f.IsDisposed Then
                    If Not Abertos.ContainsKey(f) Then Abertos(f) = Now
                    If Now - Abertos(f) > Limite Then
                        Fechados.Add(f.GetType().Name & ": " & f.Text)
                        f.DialogResult = DialogResult.Cancel
                        f.Close()
                    End If
                End If
            Next
        Finally
            Verificando = False
        End Try
    End Sub

    Private Sub Erro(sender As Object, e as Threading.ThreadExceptionEventArgs)
        Erros.Add(e.Exception)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        RemoveHandler Application.ThreadException, AddressOf Erro
        Relogio.Stop()
        Relogio.Dispose()
    End Sub

End Class

''' <summary>
''' A screen's control by its field name (the designer's Friend WithEvents), toolbar buttons included.
''' </summary>
Friend Module Controles

    Public Function Campo(Of T)(Tela As Object, Nome As String) As T
        Return CType(Tela.GetType().GetProperty(Nome, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance).GetValue(Tela), T)
    End Function

End Module
