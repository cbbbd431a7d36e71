' Exports and imports fixed-width text files for client records. Generating validates the date
' typed in txtData, then queries received titles for notes issued that day, turns each row into a
' clsTELTENIXDespesas.cNotas record and has clsTELTENIXDespesas write them to a DESP file.
' Importing reads a chosen .txt file line by line, updates the credit limit, active flag and
' observation of each matching client, and passes the statements from GravaDados to
' VariasEtapasSQL after the loop. The field mensagem is shared by handlers and helpers, and any
' text containing "Erro" counts as failure; Option Compare Text makes that test case-insensitive.
Option Compare Text
Imports Jalritor.Util

Public Class frmTELTENIX
    Inherits System.Windows.Forms.Form
    Dim modi As New MOD_Modulo
    Dim modiDB As New MOD_DB
    Dim mensagem As String
    Dim flgFechar As Boolean = False
    Dim SQL As String
    Public Function PrevInstance() As Boolean
        ' UBound is the process count minus one, so a result above zero means at least two
        ' processes share this executable's name.
        If UBound(Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName)) > 0 Then
            PrevInstance = True
        Else
            PrevInstance = False
        End If
    End Function
    ''' <summary>
    ''' Exits the whole application only when FormClosing recorded a confirmed close.
    ''' </summary>
    Private Sub frmTELTENIX_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        If flgFechar Then
            Application.Exit()
        End If
    End Sub

    ''' <summary>
    ''' Answering No cancels the close. Answering Yes lets it proceed and sets flgFechar for the
    ''' Disposed handler.
    ''' </summary>
    Private Sub Form1_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If MsgBox("Confirma fechamento da aplicação?", MsgBoxStyle.YesNo, "Atenção") = MsgBoxResult.Yes Then
            e.Cancel = False
            flgFechar = True
        Else
            e.Cancel = True
        End If
    End Sub

    Private Sub btnGerar_Click(sender As Object, e As EventArgs) Handles btnGerar.Click
        Try
            ' Text without slashes is read as ddMMyyyy digits, and slashes are inserted at
            ' positions 3 and 5. Anything CDate then rejects, including empty text, lands in the
            ' Catch.
            If InStr(txtData.Text, "/") = 0 Then
                txtData.Text = Mid(txtData.Text, 1, 2) & "/" & Mid(txtData.Text, 3, 2) & "/" & Mid(txtData.Text, 5, 4)
            End If
            txtData.Text = Format(CDate(txtData.Text), "dd/MM/yyyy")
        Catch ex As Exception
            MsgBox("Erro: Data Inválida, verifique!", MsgBoxStyle.Critical)
            txtData.Select()
            Exit Sub
        End Try
        If txtData.Text <> "" Then
            ' ValidaData reports problems as text, and a message containing "Erro" stops
            ' generation.
            mensagem = modi.ValidaData(txtData.Text)
            If InStr(mensagem, "Erro") > 0 Then
                MsgBox(mensagem)
                Exit Sub
            End If
        Else
            MsgBox("Erro: Para gerar é necessário informar a data. Verifique")
            Exit Sub
        End If
        ' GerarArquivos returns an empty string on success. An error is shown in red in the label
        ' instead of a message box.
        mensagem = GerarArquivos()
        If InStr(mensagem, "Erro") > 0 Then
            msn.Text = mensagem
            msn.ForeColor = Color.Red
        Else
            MsgBox("Arquivos Gerados com Sucesso!")
            msn.Text = "Arquivos Gerados Manualmente Com Sucesso!!"
            msn.Text &= vbCrLf & Now()
            msn.ForeColor = Color.Green
        End If
    End Sub
    Private Sub frmTELTENIX_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Prefills today's date. A non-empty TestaConexoes result is a connection problem and is
        ' shown in red.
        txtData.Text = Format(Now(), "dd/MM/yyyy")

        mensagem = modi.TestaConexoes(True, False, False)
        If mensagem <> String.Empty Then
            msn.Text = mensagem
            msn.ForeColor = Color.Red
        Else
            msn.Text = ""
            msn.ForeColor = Color.Green
        End If
    End Sub
    Private Sub frmTELTENIX_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' The tray icon is made visible on every resize. Minimizing hides the form, so only the
        ' icon remains.
        Me.NotifyIcon1.Visible = True
        Me.NotifyIcon1.Text = Me.Text
        Me.NotifyIcon1.BalloonTipTitle = Me.Text
        Me.NotifyIcon1.BalloonTipText = Me.Text
        If Me.WindowState = FormWindowState.Minimized Then Me.Hide()
    End Sub
    Private Sub NotifyIcon1_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles NotifyIcon1.MouseDoubleClick
        ' Restoring shows the form again and hides the tray icon until the next resize.
        If Me.WindowState = FormWindowState.Minimized Then
            Me.Show()
        End If
        Me.NotifyIcon1.Visible = False
        Me.WindowState = FormWindowState.Normal
        Me.ShowInTaskbar = True
    End Sub

    Private Sub picConfiguracao_Click(sender As Object, e As EventArgs) Handles picConfiguracao.Click
        Dim oForm As frmConfiguracoes
        ' oForm is a fresh local, so the check always passes and each click opens a new dialog.
        If IsNothing(oForm) Then
            oForm = New frmConfiguracoes
            If oForm.ShowDialog() = DialogResult.OK Then
                ' After OK, modi is replaced by a new instance, so later reads of
                ' modi.Configuracao come from it.
                modi = New MOD_Modulo
            End If
            oForm.Dispose()
        End If
    End Sub
    Private Function GerarArquivos() As String
        ' Connections are retested before querying. A failure message is returned unchanged to
        ' btnGerar.
        mensagem = modi.TestaConexoes(True, False, False)
        If mensagem <> String.Empty Then Return mensagem

        Dim bras As clsTELTENIXDespesas = New clsTELTENIXDespesas
        Try
            ' The directory is concatenated without a separator, so the configured value must end
            ' with one.
            bras.Arquivo = modi.Configuracao.Diretorio & "DESP" & Format(ConversorHelper.Date(txtData.Text), "ddMMyyyy") & ".txt"
            SQL = " Select nt.DataEmissao as DataEmissaoNF, tit.DataVencimento as Data, tit.valor, nt.cod, nt.CodClientes, tit.Sequencia, "
            ' Data_Ajustada is the 16th of the due month when the due day is after the 15th,
            ' otherwise the 16th of the previous month. For example, a due day of 20 in March
            ' gives 16 March, and a due day of 10 gives 16 February.
            SQL &= "  (case when DAY(tit.DataVencimento) > 15 THEN convert(date,'16'+'/'+convert(varchar,month              (tit.DataVencimento))+'/'+convert(varchar,YEAR(tit.DataVencimento)))" & vbCrLf &
                   "                       else dateadd(month,-1,convert(date,'16'+'/'+convert(varchar,month(tit.DataVencimento))+'/'+convert(varchar,YEAR(tit.DataVencimento))))" & vbCrLf &
                   "                       end) as Data_Ajustada "
            SQL &= " from tab_notas nt "
            SQL &= " inner join TAB_NaturezaOperacao op on nt.CodNaturezaOperacao=op.Cod"
            SQL &= " inner join TAB_FinanceiroTitulos tit on nt.cod=tit.CodNotas"
            ' Only notes with Situacao 'N' issued on the typed date are selected, and only titles
            ' of type 'R' that are neither card nor boleto. The date is inlined as dd/MM/yyyy
            ' text.
            SQL &= " where nt.Situacao = 'N' and  nt.DataEmissao = '" & txtData.Text & "'"
            SQL &= " and isnull(tit.CodBandeirasCartao,0) = 0 "
            SQL &= " and isnull(tit.Boleto,0) = 0 "
            SQL &= " and tit.tipo = 'R' "
            ' Ordering by client, note and due date fixes the record order in the written file.
            SQL &= " order by nt.CodClientes, nt.cod, tit.DataVencimento "
            For Each dr In modiDB.GeraTabela(SQL, "tab").Rows
                Dim cll As New clsTELTENIXDespesas.cNotas
                cll.CodRegistro = 3 ' Valor obrigatório
                cll.CodEmpresa = 1 'Valor obrigatório
                cll.TipoColaborador = 1 'Valor obrigatório
                cll.CadastroColaborador = CInt(modi.RetornaZero(dr("CodClientes")))
                ' A title due on its issue date uses the due date itself. Any other title uses the
                ' adjusted 16th-of-month date.
                If CDate(dr("DataEmissaoNF")) = CDate(dr("Data")) Then
                    cll.DataPagamentoVale = modi.RetornaBranco(dr("Data").ToString)
                Else
                    cll.DataPagamentoVale = modi.RetornaBranco(dr("Data_Ajustada").ToString)
                End If

                cll.vSeqVal = 0 'Valor obrigatório
                'Código de identificação do tipo de vale
                cll.TipoVale = 201 'Valor obrigatório

                Dim dtVal As Date = ConversorHelper.Date(modi.RetornaBranco(dr("Data").ToString))

                ' For due days after the 15th, the competence moves to the next month, and
                ' December rolls to January of the next year. Otherwise it stays in the due month.
                ' Both branches produce MMyyyy text.
                If dtVal.Day > 15 Then
                    Dim mes, ano As Integer
                    mes = dtVal.Month
                    ano = dtVal.Year
                    If mes = 12 Then
                        mes = 1
                        ano = ano + 1
                    Else
                        mes = mes + 1
                    End If

                    cll.CompInicioDesconto = mes.ToString.PadLeft(2, "0") & ano.ToString
                Else
                    cll.CompInicioDesconto = Format(dtVal, "MMyyyy") 'Valor obrigatório
                End If

                cll.TipoDesconto = "U"  'Valor obrigatório

                'Número de parcelas
                cll.QtdParcelas = 1 'Valor obrigatório

                cll.OrigemVale = "I" 'Valor obrigatório

                ' Gross and net values are both the title value, matching the zero withholding set
                ' below.
                cll.ValorBruto = modi.RetornaZero(dr("Valor")) 'Valor obrigatório

                cll.ValorIRF = 0 'Valor obrigatório

                cll.ValorLiquido = modi.RetornaZero(dr("Valor")) 'Valor obrigatório

                cll.NDoc = "" 'Valor obrigatório

                cll.CodTabEventos = 1 'Valor obrigatório

                cll.CalculouIR = "N" 'Valor obrigatório

                cll.FormaDigitacao = "S" 'Valor obrigatório

                bras.notas.Add(cll)
            Next
            ' Gerar writes every collected record to bras.Arquivo in one pass.
            bras.Gerar()

        Catch ex As Exception
            ' Any failure, whether in date conversion, the query or writing, becomes a message
            ' containing "Erro", which btnGerar detects.
            Return "Erro: Erro ao gerar o arquivo. " & vbNewLine & ex.Message.ToString
        End Try
        Return String.Empty
    End Function
    Private Sub btnSelecionarArquivo_Click(sender As Object, e As EventArgs) Handles btnSelecionarArquivo.Click
        Try
            ' Buttons are disabled while the dialog is open and re-enabled on both the normal and
            ' exception paths. Cancelling leaves the path empty.
            modi.DesabilitaBotoes(Me)

            txtArquivoImportar.Text = String.Empty

            OpenFileDialog1 = New OpenFileDialog With {
                .Title = "Selecione o arquivo para importar: ",
                .FileName = "Selecione um arquivo",
                .Filter = "Arquivo de Texto (*.txt)|*.txt",
                .CheckFileExists = True,
                .CheckPathExists = True,
                .RestoreDirectory = True
            }
            If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
                txtArquivoImportar.Text = OpenFileDialog1.FileName
            End If

            modi.HabilitaBotoes(Me)
        Catch ex As Exception
            modi.HabilitaBotoes(Me)
        End Try
    End Sub

    Private Sub btnImportar_Click(sender As Object, e As EventArgs) Handles btnImportar.Click
        ' LastIndexOf is zero-based and Mid is one-based, so +2 starts just after the dot. For
        ' "C:\x\a.txt" the dot is at index 6, and Mid from 8 yields "txt". A path without a dot
        ' gives the whole text.
        Dim tipoArquivo = Mid(txtArquivoImportar.Text, txtArquivoImportar.Text.LastIndexOf(".") + 2)
        If String.IsNullOrEmpty(txtArquivoImportar.Text) Then
            MsgBox("Selecione um arquivo para realizar a importação!", MsgBoxStyle.Exclamation, "Erro ao importar!")
        ElseIf tipoArquivo <> "txt" Then
            MsgBox("Somente um arquivo txt pode ser usado para realizar a importação!", MsgBoxStyle.Exclamation, "Erro ao importar!")
        Else

            mensagem = LerArquivo()
            ' The path is cleared whatever the outcome, so another import requires selecting the
            ' file again.
            txtArquivoImportar.Text = String.Empty
            If Not String.IsNullOrEmpty(mensagem) Then
                MsgBox(mensagem, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Erro ao importar!")
                msn.Text = mensagem
                msn.ForeColor = Color.Red
            Else
                MsgBox("Dados importados com sucesso!")
                msn.Text = "Arquivos importados Manualmente Com Sucesso!!"
                msn.Text &= vbCrLf & Now()
                msn.ForeColor = Color.Green
            End If
        End If
    End Sub

    Private Function LerArquivo() As String
        ' Connections are checked before the file is opened, and a failure message is returned as
        ' is.
        mensagem = modi.TestaConexoes(True, False, False)
        If mensagem <> String.Empty Then Return mensagem

        Dim msg, line, regValido As String
        msg = String.Empty
        line = String.Empty
        regValido = String.Empty
        Dim arquivo As System.IO.StreamReader = Nothing
        Dim colCampos As New ArrayList
        Dim colValores As New ArrayList
        Dim SQLlist As New ArrayList
        Try
            arquivo = New System.IO.StreamReader(txtArquivoImportar.Text)
            While arquivo.BaseStream.CanRead
                line = arquivo.ReadLine()
                ' ReadLine returns Nothing only at the end of the file; a blank line is read on.
                If line Is Nothing Then Exit While

                ' Fixed layout: columns 1-10 hold the client code, 11-50 the name, 51-53 the work
                ' location, 54 the dirigente flag, 55 the vendedor flag and 56 the status.
                Dim cod As Integer = CInt(modi.RetornaZero(Mid(line, 1, 10)))
                Dim nome As String = modi.RetornaBranco(Mid(line, 11, 40)).Trim()
                Dim localTrabalho As String = modi.RetornaZero(Mid(line, 51, 3))
                Dim dirigente As String = modi.RetornaBranco(Mid(line, 54, 1))
                Dim vendedor As String = modi.RetornaBranco(Mid(line, 55, 1))
                Dim status As String = modi.RetornaBranco(Mid(line, 56, 1))
                ' The code goes through CInt, so only a number is concatenated into the query.
                ' Lines whose client does not exist are skipped.
                Dim dtClient As DataTable = modiDB.GeraTabela("Select cod, Observacao from Tab_Clientes where cod = " & cod, "tab")

                If dtClient.Rows.Count > 0 Then
                    ' The field and value lists are reused per line, so they are emptied before
                    ' each client.
                    colCampos.Clear()
                    colValores.Clear()

                    ' Only a client flagged S for both vendedor and dirigente receives the
                    ' configured credit limit; every other client gets 0.
                    If vendedor = "S" And dirigente = "S" Then
                        colCampos.Add("LimiteCredito")
                        colValores.Add(modi.RetornaZero(modi.Configuracao.ValorLimiteCredito))
                    Else
                        colCampos.Add("LimiteCredito")
                        colValores.Add(0)
                    End If

                    ' Status "A" activates the client, and any other status deactivates it.
                    If status = "A" Then
                        colCampos.Add("Ativo")
                        colValores.Add(1)
                    Else
                        colCampos.Add("Ativo")
                        colValores.Add(0)
                    End If
                    Dim observacao As String = modi.RetornaBranco(dtClient.Rows(0)("Observacao"))

                    ' The work location is added only once. If the observation already contains
                    ' the label, Observacao is left out of the update, so later imports never
                    ' change it. A short location is zero-padded, so "7" becomes "007".
                    If Not observacao.Contains("Local de trabalho do funcionário:") Then

                        If String.IsNullOrEmpty(observacao) Then
                            colCampos.Add("Observacao")
                            colValores.Add("Local de trabalho do funcionário: " & localTrabalho.PadLeft(3, "0"))
                        Else
                            colCampos.Add("Observacao")
                            colValores.Add(observacao & Environment.NewLine & "Local de trabalho do funcionário: " & localTrabalho.PadLeft(3, "0"))
                        End If
                    End If

                    ' A GravaDados result containing "Erro" aborts the whole import before the
                    ' batch runs. Any other result is kept for VariasEtapasSQL.
                    mensagem = modiDB.GravaDados("Tab_Clientes", True, cod, "", True, colCampos, colValores, "Cod", False, False)
                    If InStr(mensagem, "Erro") > 0 Then Throw New Exception(mensagem)
                    SQLlist.Add(mensagem)
                End If
            End While
            Dim SQLS() As String = SQLlist.ToArray(Type.GetType("System.String"))
            ' The statements from all lines reach VariasEtapasSQL together, only after every line
            ' of the file was read without error.
            mensagem = modiDB.VariasEtapasSQL(SQLS)
            If InStr(mensagem, "Erro") > 0 Then Throw New Exception(mensagem)
            arquivo.Close()
        Catch ex As Exception
            ' The reader is closed on failure too. An empty msg is what btnImportar treats as
            ' success.
            If arquivo IsNot Nothing Then arquivo.Close()
            msg &= "Não foi possivel realizar a importação. " & ex.Message & " " & Environment.NewLine
        End Try
        Return msg
    End Function
    Private Sub txtData_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtData.KeyPress
        ' Enter applies the same date normalization as btnGerar, but an invalid date clears the
        ' box instead of selecting it.
        If e.KeyChar = Chr(13) Then
            Try
                If InStr(txtData.Text, "/") = 0 Then
                    txtData.Text = Mid(txtData.Text, 1, 2) & "/" & Mid(txtData.Text, 3, 2) & "/" & Mid(txtData.Text, 5, 4)
                End If
                txtData.Text = Format(CDate(txtData.Text), "dd/MM/yyyy")
            Catch ex As Exception
                MsgBox("Erro: Data Inválida, verifique!", MsgBoxStyle.Critical)
                txtData.ResetText()
                Exit Sub
            End Try
        End If
    End Sub

End Class
