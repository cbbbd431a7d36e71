' Runs the cash-closing screen, where the operator enters the day's amounts per payment type, sees
' running totals of entries and exits, and sends the amounts to a web service. On load, controls
' take colors from the MOD_PDV palette, the company and terminal codes are filled in, and the date
' is set to today. Confirmar is reached from the button or F2. It runs a fixed chain of guards: a
' prompt, a date parse, queries for pending deliveries and unsynced sales, then checks on each
' number. It stops at the first failure, and only after all pass does it call
' GravaFechamentoCaixa. Enter moves focus from field to field, and leaving any value field
' recalculates the totals shown.
Imports Jalritor.THGNFe
Imports Jalritor.Util
Imports Jalritor.Util.Forms
Imports Jalritor.Util.UI
Public Class frmFechamentoCaixa
    ''' <summary>
    ''' Holds the raw reply from GravaFechamentoCaixa. Confirmar searches it for the text "Erro" to
    ''' choose between the error and success paths.
    ''' </summary>
    Dim Mensagem As String
    ''' <summary>
    ''' This one MOD_PDV instance supplies the colors, configuration, database lookups, number
    ''' parsing and web-service client that the form uses.
    ''' </summary>
    Dim modiPDV As New MOD_PDV
    ''' <summary>
    ''' Scratch query text, rebuilt before each PegaCampo call in Confirmar.
    ''' </summary>
    Dim SQL As String
    Private Sub frmFechamentoCaixa_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Passes the key code and modifier flags to Teclado, which holds the shortcut mapping.
        Teclado(e.KeyValue, e.Alt, e.Control, e.Shift)
    End Sub

    ''' <summary>
    ''' Key codes follow System.Windows.Forms.Keys: 113 is F2, which confirms, and 27 is Escape,
    ''' which closes without saving. Alt, Control and Shift are accepted but never read, so F2
    ''' confirms with or without modifiers.
    ''' </summary>
    Public Sub Teclado(Tecla As Integer, Alt As Boolean, Control As Boolean, Shift As Boolean)
        Select Case Tecla
            Case 113
                Confirmar()
            Case 27
                Me.Close()
        End Select
    End Sub

    Private Sub frmFechamentoCaixa_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Activate()

        ' The color block is wrapped so any exception there is swallowed and loading still goes on
        ' to fill in the codes and the date.
        Try
            lblCodEmpresas.ForeColor = modiPDV.Cor4
            lblCodTerminal.ForeColor = modiPDV.Cor4
            lblData.ForeColor = modiPDV.Cor4
            lblValorDinheiro.ForeColor = modiPDV.Cor4
            lblValorPIX.ForeColor = modiPDV.Cor4
            lblValorCartao.ForeColor = modiPDV.Cor4
            lblValorAPrazo.ForeColor = modiPDV.Cor4
            lblValorOutros.ForeColor = modiPDV.Cor4
            lblValorPagamentos.ForeColor = modiPDV.Cor4
            lblValorDevolucoes.ForeColor = modiPDV.Cor4
            lblSubTotalEntradas.ForeColor = modiPDV.Cor4
            lblSubTotalSaidas.ForeColor = modiPDV.Cor4
            lblTotal.ForeColor = modiPDV.Cor4
            txtSubTotalEntradas.ForeColor = modiPDV.Cor4
            txtSubTotalSaidas.ForeColor = modiPDV.Cor4
            txtTotal.ForeColor = modiPDV.Cor4


            txtData.BackColor = modiPDV.Cor5
            txtValorDinheiro.BackColor = modiPDV.Cor5
            txtValorPIX.BackColor = modiPDV.Cor5
            txtValorCartao.BackColor = modiPDV.Cor5
            txtValorAPrazo.BackColor = modiPDV.Cor5
            txtValorOutros.BackColor = modiPDV.Cor5
            txtValorPagamentos.BackColor = modiPDV.Cor5
            txtValorDevolucoes.BackColor = modiPDV.Cor5

            btnConfirmar.BackColor = modiPDV.Cor3
            Me.BackColor = modiPDV.Cor1
        Catch ex As Exception
        End Try

        lblCodEmpresas.Text = modiPDV.Configuracao.CodEmpresas
        lblCodTerminal.Text = modiPDV.Configuracao.CodTerminal

        ' Defaults to today in dd/MM/yyyy. Confirmar parses this text again, whatever the operator
        ' leaves here.
        txtData.Text = Format(Now, "dd/MM/yyyy")
        modiPDV.AjustarMensagemMenuFiscal(Me)
    End Sub

    Private Sub btnConfirmar_Click(sender As Object, e As EventArgs) Handles btnConfirmar.Click
        Confirmar()
    End Sub

    Public Sub Confirmar()
        ' Answering No returns before any check or write, and only Yes goes on.
        If MsgBox("Confirma fechamento?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
            Exit Sub
        End If

        Try
            ' Converts the text to Date and formats it back, so any input that parses is sent as
            ' dd/MM/yyyy text. Text that does not parse aborts Confirmar and leaves focus on the
            ' date field.
            txtData.Text = Format(CType(txtData.Text, Date), "dd/MM/yyyy")
        Catch ex As Exception
            MsgBox("Erro: Data Inválida, verifique", MsgBoxStyle.Critical)
            txtData.Focus()
            Exit Sub
        End Try

        ' Runs only when delivery control is on. An emitted pre-sale whose entregue is not 'S'
        ' blocks the closing. isnull counts a null emitido as 0 and a null entregue as not
        ' delivered.
        If modiPDV.Configuracao.UsarControleEntrega Then
            SQL = "select cod "
            SQL = SQL + " from TAB_PreVenda "
            SQL = SQL + " where isnull(emitido,0) = 1 "
            SQL = SQL + " and isnull(entregue,'') <> 'S' "
            If modiPDV.RetornaZero(modiPDV.PegaCampo("", "cod", 0, SQL, "Cod")) > 0 Then
                MsgBox("ATENÇÃO: Existem vendas pendentes de entrega, operação não realizada.", MsgBoxStyle.Critical)
                Exit Sub
            End If

        End If


        ' Always runs. A positive count of emitted pre-sales with Integrado = 0 blocks the
        ' closing, so those sales must be synced first. Rows with a null Integrado or emitido do
        ' not match this filter.
        SQL = "select count(cod) as Cont from TAB_PreVenda where Integrado = 0 and emitido = 1"
        If modiPDV.RetornaZero(modiPDV.PegaCampo("", "Cont", 0, SQL, "Cod")) > 0 Then
            MsgBox("ATENÇÃO: Existem vendas pendentes de sincronização, operação não realizada.", MsgBoxStyle.Critical)
            Exit Sub
        End If

        ' Every value field gets the same three checks in turn. It may hold at most one '.' and at
        ' most one ','; "1.234.56" splits into three parts and fails. Non-empty text must also not
        ' come out as 0 from RetornaZero. A blank field skips the zero check and is accepted. The
        ' first failing field shows its message, takes focus and ends Confirmar.
        Dim Conta = Split(txtValorDinheiro.Text, ".")
        If Conta.Length > 2 Then
            MsgBox("Valor Dinheiro inválido, verifique.", MsgBoxStyle.Critical)
            txtValorDinheiro.Focus()
            Exit Sub
        End If
        Conta = Split(txtValorDinheiro.Text, ",")
        If Conta.Length > 2 Then
            MsgBox("Valor Dinheiro inválido, verifique.", MsgBoxStyle.Critical)
            txtValorDinheiro.Focus()
            Exit Sub
        End If

        If Len(txtValorDinheiro.Text) > 0 Then
            If modiPDV.RetornaZero(txtValorDinheiro.Text) = 0 Then
                MsgBox("Valor Dinheiro inválido, verifique.", MsgBoxStyle.Critical)
                txtValorDinheiro.Focus()
                Exit Sub
            End If
        End If

        Conta = Split(txtValorPIX.Text, ".")
        If Conta.Length > 2 Then
            MsgBox("Valor PIX inválido, verifique.", MsgBoxStyle.Critical)
            txtValorPIX.Focus()
            Exit Sub
        End If

        Conta = Split(txtValorPIX.Text, ",")
        If Conta.Length > 2 Then
            MsgBox("Valor PIX inválido, verifique.", MsgBoxStyle.Critical)
            txtValorPIX.Focus()
            Exit Sub
        End If

        If Len(txtValorPIX.Text) > 0 Then
            If modiPDV.RetornaZero(txtValorPIX.Text) = 0 Then
                MsgBox("Valor PIX inválido, verifique.", MsgBoxStyle.Critical)
                txtValorPIX.Focus()
                Exit Sub
            End If
        End If

        Conta = Split(txtValorCartao.Text, ".")
        If Conta.Length > 2 Then
            MsgBox("Valor Cartão inválido, verifique.", MsgBoxStyle.Critical)
            txtValorCartao.Focus()
            Exit Sub
        End If
        Conta = Split(txtValorCartao.Text, ",")
        If Conta.Length > 2 Then
            MsgBox("Valor Cartão inválido, verifique.", MsgBoxStyle.Critical)
            txtValorCartao.Focus()
            Exit Sub
        End If

        If Len(txtValorCartao.Text) > 0 Then
            If modiPDV.RetornaZero(txtValorCartao.Text) = 0 Then
                MsgBox("Valor Cartão inválido, verifique.", MsgBoxStyle.Critical)
                txtValorCartao.Focus()
                Exit Sub
            End If
        End If

        ' A Prazo is checked here, between Cartão and Outros, even though the Enter chain reaches
        ' it after Pagamentos.
        Conta = Split(txtValorAPrazo.Text, ".")
        If Conta.Length > 2 Then
            MsgBox("Valor À Prazo inválido, verifique.", MsgBoxStyle.Critical)
            txtValorAPrazo.Focus()
            Exit Sub
        End If
        Conta = Split(txtValorAPrazo.Text, ",")
        If Conta.Length > 2 Then
            MsgBox("Valor À Prazo inválido, verifique.", MsgBoxStyle.Critical)
            txtValorAPrazo.Focus()
            Exit Sub
        End If

        If Len(txtValorAPrazo.Text) > 0 Then
            If modiPDV.RetornaZero(txtValorAPrazo.Text) = 0 Then
                MsgBox("Valor À Prazo inválido, verifique.", MsgBoxStyle.Critical)
                txtValorAPrazo.Focus()
                Exit Sub
            End If
        End If

        Conta = Split(txtValorOutros.Text, ".")
        If Conta.Length > 2 Then
            MsgBox("Valor Outros inválido, verifique.", MsgBoxStyle.Critical)
            txtValorOutros.Focus()
            Exit Sub
        End If
        Conta = Split(txtValorOutros.Text, ",")
        If Conta.Length > 2 Then
            MsgBox("Valor Outros inválido, verifique.", MsgBoxStyle.Critical)
            txtValorOutros.Focus()
            Exit Sub
        End If

        If Len(txtValorOutros.Text) > 0 Then
            If modiPDV.RetornaZero(txtValorOutros.Text) = 0 Then
                MsgBox("Valor Outros inválido, verifique.", MsgBoxStyle.Critical)
                txtValorOutros.Focus()
                Exit Sub
            End If
        End If

        Conta = Split(txtValorPagamentos.Text, ".")
        If Conta.Length > 2 Then
            MsgBox("Valor Pagamentos inválido, verifique.", MsgBoxStyle.Critical)
            txtValorPagamentos.Focus()
            Exit Sub
        End If
        Conta = Split(txtValorPagamentos.Text, ",")
        If Conta.Length > 2 Then
            MsgBox("Valor Pagamentos inválido, verifique.", MsgBoxStyle.Critical)
            txtValorPagamentos.Focus()
            Exit Sub
        End If

        If Len(txtValorPagamentos.Text) > 0 Then
            If modiPDV.RetornaZero(txtValorPagamentos.Text) = 0 Then
                MsgBox("Valor Pagamentos inválido, verifique.", MsgBoxStyle.Critical)
                txtValorPagamentos.Focus()
                Exit Sub
            End If
        End If

        Conta = Split(txtValorDevolucoes.Text, ".")
        If Conta.Length > 2 Then
            MsgBox("Valor Devoluções inválido, verifique.", MsgBoxStyle.Critical)
            txtValorDevolucoes.Focus()
            Exit Sub
        End If
        Conta = Split(txtValorDevolucoes.Text, ",")
        If Conta.Length > 2 Then
            MsgBox("Valor Devoluçoes inválido, verifique.", MsgBoxStyle.Critical)
            txtValorDevolucoes.Focus()
            Exit Sub
        End If

        If Len(txtValorDevolucoes.Text) > 0 Then
            If modiPDV.RetornaZero(txtValorDevolucoes.Text) = 0 Then
                MsgBox("Valor Devoluções inválido, verifique.", MsgBoxStyle.Critical)
                txtValorDevolucoes.Focus()
                Exit Sub
            End If
        End If

        ' Values are passed by position after RetornaZero, in the order Dinheiro, PIX, Cartão, A
        ' Prazo, Outros, Pagamentos, a fixed 0, Devoluções. That order must match the service's
        ' parameter list. The date is sent as the normalised dd/MM/yyyy string.
        Mensagem = modiPDV.WS.GravaFechamentoCaixa(modiPDV.Configuracao.CodEmpresas, modiPDV.Configuracao.CodTerminal, txtData.Text, modiPDV.RetornaZero(txtValorDinheiro.Text), modiPDV.RetornaZero(txtValorPIX.Text), modiPDV.RetornaZero(txtValorCartao.Text), modiPDV.RetornaZero(txtValorAPrazo.Text), modiPDV.RetornaZero(txtValorOutros.Text), modiPDV.RetornaZero(txtValorPagamentos.Text), 0, modiPDV.RetornaZero(txtValorDevolucoes.Text))

        ' A reply that contains "Erro" is shown as an error and leaves the form open for another
        ' try. Any other reply, including an empty one, counts as success and closes the form.
        If InStr(Mensagem, "Erro") > 0 Then
            MessageBox.Show(Mensagem, "Atenção!", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            MessageBox.Show("Fechamento gravado com sucesso!", "Fechamento Caixa!", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' On Enter, normalises the date the same way Confirmar does. Focus moves on to the cash field
    ''' only when the date parses.
    ''' </summary>
    Private Sub txtData_KeyPress(sender As Object, e As KeyPressEventArgs)
        If e.KeyChar = Chr(13) Then
            Try
                txtData.Text = Format(CType(txtData.Text, Date), "dd/MM/yyyy")
            Catch ex As Exception
                MsgBox("Erro: Data Inválida, verifique", MsgBoxStyle.Critical)
                txtData.Focus()
                Exit Sub
            End Try
            txtValorDinheiro.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Enter moves focus through Dinheiro, PIX, Cartão, Outros, Pagamentos, A Prazo and Devoluções,
    ''' then to the confirm button. Each move also fires the LostFocus recalculation of the field it
    ''' leaves.
    ''' </summary>
    Private Sub txtValorDinheiro_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtValorDinheiro.KeyPress
        If e.KeyChar = Chr(13) Then
            txtValorPIX.Focus()
        End If
    End Sub

    Private Sub txtValorPIX_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtValorPIX.KeyPress
        If e.KeyChar = Chr(13) Then
            txtValorCartao.Focus()
        End If
    End Sub

    Private Sub txtValorCartao_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtValorCartao.KeyPress
        If e.KeyChar = Chr(13) Then
            txtValorOutros.Focus()
        End If
    End Sub

    Private Sub txtValorOutros_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtValorOutros.KeyPress
        If e.KeyChar = Chr(13) Then
            txtValorPagamentos.Focus()
        End If
    End Sub

    Private Sub txtValorpagamentos_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtValorPagamentos.KeyPress
        If e.KeyChar = Chr(13) Then
            ' Pagamentos hands off to A Prazo, so in typing order A Prazo comes after Outros and
            ' Pagamentos.
            txtValorAPrazo.Focus()
        End If
    End Sub

    Private Sub txtValorAPrazo_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtValorAPrazo.KeyPress
        If e.KeyChar = Chr(13) Then
            txtValorDevolucoes.Focus()
        End If
    End Sub

    Private Sub txtValorDevolucoes_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtValorDevolucoes.KeyPress
        If e.KeyChar = Chr(13) Then
            ' Enter on the last field only focuses the confirm button, so confirming still takes a
            ' separate action.
            btnConfirmar.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Display-only totals. Entradas is Dinheiro+PIX+Cartão+Outros and Saídas is Pagamentos+A
    ''' Prazo+Devoluções. Total subtracts Saídas from Entradas, e.g. 100+50+30+0=180
    ''' and 20+10+5=35 give 145.
    ''' </summary>
    Sub CalculaTotais()
        ' Each field goes through RetornaZero, so the sums can be shown before every field is
        ' filled, with each entry counted at its RetornaZero value.
        txtSubTotalEntradas.Text = Format(modiPDV.RetornaZero(txtValorDinheiro.Text) + modiPDV.RetornaZero(txtValorPIX.Text) + modiPDV.RetornaZero(txtValorCartao.Text) + modiPDV.RetornaZero(txtValorOutros.Text), "#,##0.00")
        txtSubTotalSaidas.Text = Format(modiPDV.RetornaZero(txtValorPagamentos.Text) + modiPDV.RetornaZero(txtValorAPrazo.Text) + modiPDV.RetornaZero(txtValorDevolucoes.Text), "#,##0.00")
        ' Total reads the formatted subtotal boxes rather than the raw fields, so it depends on
        ' RetornaZero parsing the "#,##0.00" text written just above.
        txtTotal.Text = Format(modiPDV.RetornaZero(txtSubTotalEntradas.Text) - modiPDV.RetornaZero(txtSubTotalSaidas.Text), "#,##0.00")


    End Sub
    ''' <summary>
    ''' Every value field recalculates on LostFocus, so the totals update whether focus leaves by
    ''' Tab, Enter or mouse. Confirmar never sends these totals; it reads the individual fields.
    ''' </summary>
    Private Sub txtValorDinheiro_LostFocus(sender As Object, e As EventArgs) Handles txtValorDinheiro.LostFocus
        CalculaTotais()
    End Sub

    Private Sub txtValorPIX_LostFocus(sender As Object, e As EventArgs) Handles txtValorPIX.LostFocus
        CalculaTotais()
    End Sub

    Private Sub txtValorCartao_LostFocus(sender As Object, e As EventArgs) Handles txtValorCartao.LostFocus
        CalculaTotais()
    End Sub
    Private Sub txtValorOutros_LostFocus(sender As Object, e As EventArgs) Handles txtValorOutros.LostFocus
        CalculaTotais()
    End Sub

    Private Sub txtValorPagamentos_LostFocus(sender As Object, e As EventArgs) Handles txtValorPagamentos.LostFocus
        CalculaTotais()
    End Sub

    Private Sub txtValorAPrazo_LostFocus(sender As Object, e As EventArgs) Handles txtValorAPrazo.LostFocus
        CalculaTotais()
    End Sub

    Private Sub txtValorDevolucoes_LostFocus(sender As Object, e As EventArgs) Handles txtValorDevolucoes.LostFocus
        CalculaTotais()
    End Sub
End Class
