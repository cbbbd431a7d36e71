' Manages a point-of-sale cash session: opening it, adding cash (suprimento), withdrawing cash
' (sangria), closing it, printing receipts and recording a blind count (caixa cego). Each public
' operation checks modiPDV.Configuracao.Rede; for Servidor it forwards the call to modiPDV.WS,
' otherwise it calls the matching Offline routine, which builds SQL against the local database
' through modiDB. The offline writes share one pattern: GravaDados results are queued in an
' ArrayList and run together by VariasEtapasSQL, and errors are detected by passing results to
' modiPDV.VerificaErro. Most operations act on the session code held in
' modiPDV.Configuracao.CodBancosCaixaAberto, so a session must already be open or loaded when they
' are called.
Imports System.ComponentModel
Imports Jalritor.ERP.PDV.WS_AlvoLin
Imports Evvavex.Util

Public Class MOD_Caixa
    ''' <summary>
    ''' Supplies configuration, the web service client, permission checks and single-field lookups
    ''' for every method here.
    ''' </summary>
    Private modiPDV As MOD_PDV
    ''' <summary>
    ''' Shared scratch result reused by several methods; a nested call such as
    ''' GravaLancamentoOffline overwrites it, so callers must consume the value before making such a
    ''' call.
    ''' </summary>
    Private Mensagem As String
    ''' <summary>
    ''' The numeric ids are stored in the Status column, and offline queries compare against the
    ''' literals 1 and 2 directly, so these values must stay as they are.
    ''' </summary>
    Public Enum StatusCaixa As Integer
        <Description("Aberto")>
        Aberto = 1
        <Description("Fechado")>
        Fechado = 2
        <Description("Aguardando Conferência")>
        AguardandoConferência = 3
    End Enum
    ''' <summary>
    ''' Only keeps the reference; nothing is read from modiPDV until a method runs.
    ''' </summary>
    Public Sub New(ByRef modiPDV As MOD_PDV)
        Me.modiPDV = modiPDV
    End Sub

    Private _modiDB As MOD_DB
    ''' <summary>
    ''' Created lazily on the first Get; the setter lets a caller supply a different database module
    ''' before any offline work runs.
    ''' </summary>
    Public Property modiDB As MOD_DB
        Get
            If _modiDB Is Nothing Then _modiDB = New MOD_DB
            Return _modiDB
        End Get
        Set(value As MOD_DB)
            _modiDB = value
        End Set
    End Property

    ''' <summary>
    ''' On the server the permission value is converted implicitly to Boolean; offline requires the
    ''' general permission to equal 1 and the offline-specific permission to be true as well.
    ''' </summary>
    Public Function UsarControleFechamentoCaixa() As Boolean
        If modiPDV.Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor Then Return modiPDV.VerificaPermissao("UsarControleFechamentoCaixa", "N") Else Return modiPDV.VerificaPermissao("UsarControleFechamentoCaixa", "N") = 1 AndAlso ConversorHelper.Bool(modiPDV.VerificaPermissao("UsarControleFechamentoCaixaPDVOffline", ""))
    End Function
    ''' <summary>
    ''' Offline, only sessions with Status 1 (Aberto) created by the logged-in user are returned.
    ''' Callers treat any row as meaning that an open session exists and read Rows(0), so sessions
    ''' in AguardandoConferência or Fechado are not seen here.
    ''' </summary>
    Public Function RetornaCaixaAberto() As DataTable
        If modiPDV.Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor Then
            Return modiPDV.WS.RetornaCaixaAberto()
        Else
            Dim sSQL As String

            sSQL = "Select Cod, "
            sSQL &= " CodEmpresas, "
            sSQL &= " CodBancos, "
            sSQL &= " DataAbertura, "
            sSQL &= " HoraAbertura, "
            sSQL &= " DataFechamento, "
            sSQL &= " HoraFechamento, "
            sSQL &= " CodUsuariosCriacao, "
            sSQL &= " DataCriacao, "
            sSQL &= " Status "
            sSQL &= " From TAB_FinanceiroBancosCaixaFechamento f"
            sSQL &= " Where Status = 1 "
            sSQL &= " and CodUsuariosCriacao = " & modiPDV.Configuracao.CodUsuarioLogado

            Return modiDB.GeraTabela(sSQL, "tab")

        End If
    End Function
    ''' <summary>
    ''' Returns either an error text or the result of the opening; offline it passes the logged-in
    ''' user explicitly, because AbrirCaixaOffline validates and stores it.
    ''' </summary>
    Public Function AbrirCaixa(ByVal codBancos As Integer, ByVal valor As Decimal) As String
        If modiPDV.Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor Then Return modiPDV.WS.AbrirCaixa(modiPDV.Configuracao.CodEmpresas, codBancos, valor) Else Return AbrirCaixaOffline(modiPDV.Configuracao.CodEmpresas, codBancos, modiPDV.Configuracao.CodUsuarioLogado, valor)
    End Function
    Public Function Suprimento(ByVal valor As Decimal, ByVal observacao As String, ByVal tipoLancamento As Integer) As String
        If modiPDV.Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor Then Return modiPDV.WS.Suprimento(modiPDV.Configuracao.CodBancosCaixaAberto, valor, observacao, tipoLancamento) Else Return SuprimentoOffline(modiPDV.Configuracao.CodBancosCaixaAberto, valor, observacao, tipoLancamento)
    End Function
    ''' <summary>
    ''' Returns Object because the result is either an error string or the receipt bytes. Offline,
    ''' SangriaOffline runs with retornaSQL False, so the withdrawal is written immediately and an
    ''' empty list means success.
    ''' </summary>
    Public Function Sangria(ByVal valor As Decimal, ByVal observacao As String, ByVal tipoLancamento As Integer, ByVal modoImpressao As Util.ModoImpressao, Optional numeroViasSangria As Integer = 1) As Object
        If modiPDV.Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor Then
            Return modiPDV.WS.Sangria(modiPDV.Configuracao.CodBancosCaixaAberto, valor, observacao, tipoLancamento, modoImpressao, numeroViasSangria)
        Else
            Dim lstString As ArrayList = SangriaOffline(modiPDV.Configuracao.CodBancosCaixaAberto, valor, observacao, False, tipoLancamento, False)
            ' Any element in the list is an error text, because a successful immediate write
            ' returns an empty list.
            If lstString.Count > 0 Then Return lstString(0)

            ' The receipt is generated for the whole current session, with the requested number of
            ' copies.
            Dim filtro As New Impressao.Caixa.Sangria.FiltrosSangria With {
                .CodFinanceiroBancosCaixaFechamento = modiPDV.Configuracao.CodBancosCaixaAberto,
                .NumeroViasSangria = numeroViasSangria
            }

            Return (New Impressao.Caixa.Sangria.Sangria).GerarBytes(filtro)
        End If
    End Function
    Public Function FecharCaixa() As String
        If modiPDV.Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor Then Return modiPDV.WS.FecharCaixa(modiPDV.Configuracao.CodBancosCaixaAberto) Else Return FecharCaixaOffline(modiPDV.Configuracao.CodBancosCaixaAberto)
    End Function
    ''' <summary>
    ''' Offline, the closing report is built from the current session code only.
    ''' </summary>
    Public Function ImprimirFechamentoCaixa(tipoRelatorio As Integer) As Byte()
        If modiPDV.Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor Then
            Return modiPDV.WS.ImprimirFechamentoCaixa(modiPDV.Configuracao.CodBancosCaixaAberto, tipoRelatorio, modiPDV.Configuracao.CodEmpresas)
        Else

            Dim relFechamento As New Impressao.Caixa.Fechamento.Fechamento

            Dim filtro As New Impressao.Caixa.Fechamento.FiltrosFechamento With {
                .CodFinanceiroBancosCaixaFechamento = modiPDV.Configuracao.CodBancosCaixaAberto
            }

            Return relFechamento.GerarBytes(filtro)
        End If
    End Function
    Public Function GravarLancamentoCaixaCego(caixaCego As MV_LancamentosCaixaCego) As String
        If modiPDV.Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor Then Return modiPDV.WS.GravarLancamentoCaixaCego(caixaCego) Else Return GravarLancamentoCaixaCegoOffline(caixaCego)
    End Function
    Public Function RetornaCaixaCego(ByVal codCaixa As Integer) As DataTable
        If modiPDV.Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor Then Return modiPDV.WS.RetornaCaixaCego(codCaixa) Else Return RetornaCaixaCegoOffline(codCaixa)
    End Function
    ''' <summary>
    ''' The web service method name contains a cedilla, unlike this wrapper's name.
    ''' </summary>
    Public Function PesquisaCaixaLancamento(codCaixa As Integer) As DataTable
        If modiPDV.Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor Then Return modiPDV.WS.PesquisaCaixaLançamento(codCaixa) Else Return PesquisaCaixaLancamentoOffline(codCaixa)
    End Function
    ''' <summary>
    ''' Reads the general configuration row with Cod 1 directly and does not branch on the network
    ''' type.
    ''' </summary>
    Public Function ControlaFechamentoCaixaCego() As Boolean
        Return ConversorHelper.Bool(modiPDV.PegaCampo("TAB_ConfiguradorGeral", "HabilitarControleFechamentoCaixaCego", 1, "", "Cod"))
    End Function
#Region "Offline"
    ''' <summary>
    ''' Validation runs from the cheapest checks to the most costly: arguments, offline permission,
    ''' an already open session, the bank's control flag, then the company-bank link. A zero opening
    ''' value is allowed. On success it returns the new session code, which comes from the final
    ''' Select in the batch.
    ''' </summary>
    Private Function AbrirCaixaOffline(codEmpresas As Integer, codBancos As Integer, codUsuarios As Integer, valor As Decimal) As String
        Dim lstNomes As New ArrayList
        Dim lstValores As New ArrayList
        Dim SLQ As ArrayList
        Dim varStatus As Integer

        If codEmpresas = 0 Then Return "Erro: Empresa não Informada! Verifique."
        If codBancos = 0 Then Return "Erro: Banco não Informado! Verifique."
        If codUsuarios = 0 Then Return "Erro: Usuário não Informado! Verifique."
        If valor < 0 Then Return "Erro: Valor Informado para Abrir o Caixa é Inválido! Verifique."
        If Not ConversorHelper.Bool(modiPDV.VerificaPermissao("UsarControleFechamentoCaixaPDVOffline", "")) Then Return "Erro: Usuário Não Usa o Controle de Fechamento de Caixa no PDV Offline!"
        If RetornaCaixaAberto.Rows.Count > 0 Then Return "Erro: Usuário já possui um Caixa Aberto, Não é Possível Abrir Outro! Verifique."
        If Not ConversorHelper.Bool(modiPDV.PegaCampo("TAB_Bancos", "ControlarFechamentoCaixa", codBancos, "", "Cod")) Then Return "Erro: Caixa Informado Não Utiliza o Controle de Abertura e Fechamento! Verifique."

        ' VerificaEmpresaBancoOffline returns an empty string when the company may use the bank,
        ' so only a non-empty error stops the opening here.
        Mensagem = VerificaEmpresaBancoOffline(codBancos, codEmpresas)
        If modiPDV.VerificaErro(Mensagem) <> "" Then Return Mensagem

        'Preparação para Geração de SQL
        SLQ = New ArrayList
        varStatus = EnumHelper.RetornaIdDoEnumerado(Of StatusCaixa)(StatusCaixa.Aberto)
        Dim sIdentityCaixa As String = "@CodFinanceiroBancosCaixaFechamento"
        ' The identity variable must be declared first in the batch, because the header insert,
        ' the opening entry and the final Select all refer to it.
        SLQ.Add(modiDB.DeclareVariavelIdentity(sIdentityCaixa))

        'Inserção do Cabeçalho
        Dim lstTabelas As New ArrayList
        lstTabelas.Add("TAB_FinanceiroBancosCaixaFechamento")
        ' Reserves the table for this terminal. Each return after this point calls LiberarTabelas,
        ' so any new exit path must do the same.
        modiDB.UsarTabelas(lstTabelas, modiPDV.Configuracao.CodTerminal, 300)

        lstNomes.Add("CodEmpresas")
        lstValores.Add(codEmpresas)
        lstNomes.Add("CodBancos")
        lstValores.Add(codBancos)
        lstNomes.Add("DataAbertura")
        ' Dates and times are stored as formatted text, e.g. dd/MM/yyyy and HH:mm, the same format
        ' used by the closing update and by the entries.
        lstValores.Add(Format(Now, "dd/MM/yyyy"))
        lstNomes.Add("HoraAbertura")
        lstValores.Add(Format(Now, "HH:mm"))
        lstNomes.Add("DataFechamento")
        ' The closing fields are passed as the literal text NULL, because the session is still
        ' open.
        lstValores.Add("NULL")
        lstNomes.Add("HoraFechamento")
        lstValores.Add("NULL")
        lstNomes.Add("CodUsuariosCriacao")
        lstValores.Add(codUsuarios)
        lstNomes.Add("DataCriacao")
        lstValores.Add(Format(Now, "dd/MM/yyyy"))
        lstNomes.Add("Status")
        lstValores.Add(varStatus)
        ' Both integration flags start at 0 for a new session.
        lstNomes.Add("IntegradoAbertura")
        lstValores.Add(0)
        lstNomes.Add("IntegradoFechamento")
        lstValores.Add(0)

        ' The identity variable name is passed so that the generated insert can fill it; the entry
        ' below and the final Select read it.
        Mensagem = modiDB.GravaDados("TAB_FinanceiroBancosCaixaFechamento", False, 0, "", True, lstNomes, lstValores, "Cod", False, True, sIdentityCaixa, Nothing)
        If modiPDV.VerificaErro(Mensagem) <> "" Then
            modiDB.LiberarTabelas(modiPDV.Configuracao.CodTerminal)
            Return Mensagem
        End If

        ' This must be queued before GravaLancamentoOffline runs, because that call overwrites
        ' Mensagem.
        SLQ.Add(Mensagem)
        ' The variable name is passed as the session code (the parameter is a String), and
        ' retornaSQL True returns the statement without running it. False as the sangria flag with
        ' type 0 makes this a cash supply, e.g. opening with 100 adds a Suprimento of 100.00 to
        ' the cash balance.
        Dim varSQLTemp As ArrayList = GravaLancamentoOffline(sIdentityCaixa, codBancos, codEmpresas, False, valor, "Saldo Inicial Caixa", True, 0, False)

        If modiPDV.VerificaErro(varSQLTemp) <> "" Then
            modiDB.LiberarTabelas(modiPDV.Configuracao.CodTerminal)
            Return modiPDV.VerificaErro(varSQLTemp)
        End If

        modiPDV.AdicionaArrayList(SLQ, varSQLTemp)

        ' The last statement returns the new identity value, which becomes the method's result.
        SLQ.Add("Select " & sIdentityCaixa)

        ' Passes True here, unlike the closing batch, and the text it returns is handed back as
        ' the success value.
        Mensagem = modiDB.VariasEtapasSQL(SLQ, True)

        If modiPDV.VerificaErro(Mensagem) <> "" Then
            modiDB.LiberarTabelas(modiPDV.Configuracao.CodTerminal)
            Return Mensagem
        End If

        modiDB.LiberarTabelas(modiPDV.Configuracao.CodTerminal)

        Return Mensagem
    End Function
    ''' <summary>
    ''' Public offline supply entry. The value must be positive, and -1 is the "type not supplied"
    ''' sentinel. Only Status 2 (Fechado) blocks it, so a session in AguardandoConferência still
    ''' accepts supplies.
    ''' </summary>
    Public Function SuprimentoOffline(ByVal codFinanceiroBancosCaixaFechamento As Integer, ByVal valor As Decimal, ByVal observacao As String, Optional tipoLancamento As Integer = -1) As String
        Dim sSQL As String = String.Empty

        If valor <= 0 Then Return "Erro: Valor Informado para o Suprimento é Inválido! Verifique."
        If tipoLancamento = -1 Then Return "Erro: Tipo Informado para o Suprimento é Inválido."

        sSQL = "Select isnull(cf.CodBancos, 0) as CodBancos, "
        sSQL &= " isnull(cf.CodEmpresas, 0) as CodEmpresas, "
        sSQL &= " isnull(cf.DataFechamento, '') as DataFechamento, "
        sSQL &= " cf.Status as Status "
        sSQL &= " From TAB_FinanceiroBancosCaixaFechamento cf "
        sSQL &= " Where cf.Cod = " & codFinanceiroBancosCaixaFechamento

        Dim td As DataTable = modiDB.GeraTabela(sSQL, "tab")

        If td.Rows.Count = 0 Then Return "Erro: Não Foi Encontrado o Caixa do Usuário. Tente novamente."
        If td.Rows(0)("Status") = 2 Then Return "Erro: Não é Possível Lançar o Suprimento, pois o Caixa esta Fechado!"

        ' retornaSQL False makes GravaLancamentoOffline write the entry immediately instead of
        ' returning SQL.
        Dim sqlTemp As ArrayList = GravaLancamentoOffline(codFinanceiroBancosCaixaFechamento, td.Rows(0)("CodBancos"), td.Rows(0)("CodEmpresas"), False, valor, observacao, False, tipoLancamento, False)
        If modiPDV.VerificaErro(Mensagem) <> "" Then
            modiDB.LiberarTabelas(modiPDV.Configuracao.CodTerminal)
            Return modiPDV.VerificaErro(sqlTemp)
        End If

        Return String.Empty
    End Function
    ''' <summary>
    ''' Returns a list that holds either a single error text, the queued statements when retornaSQL
    ''' is True, or nothing after a successful immediate write. FecharCaixaOffline relies on the
    ''' queued form to batch its withdrawals with the status change.
    ''' </summary>
    Public Function SangriaOffline(ByVal codFinanceiroBancosCaixaFechamento As Integer, ByVal valor As Decimal, ByVal observacao As String, Optional retornaSQL As Boolean = False, Optional tipoLancamento As Integer = -1, Optional ByRef registroFechamentoCaixa As Boolean = False) As ArrayList
        Dim sSQL As String = String.Empty

        If valor <= 0 Then Return New ArrayList({"Erro: Valor Informado para a Sangria é Inválido."})
        If tipoLancamento = -1 Then Return New ArrayList({"Erro: Tipo Informado para a Sangria é Inválido."})

        sSQL = "Select isnull(cf.CodBancos, 0) as CodBancos, "
        sSQL &= " isnull(cf.CodEmpresas, 0) as CodEmpresas, "
        sSQL &= " isnull(cf.DataFechamento, '') as DataFechamento, "
        sSQL &= " cf.Status as Status "
        sSQL &= " From TAB_FinanceiroBancosCaixaFechamento cf "
        sSQL &= " Where cf.Cod = " & codFinanceiroBancosCaixaFechamento

        Dim td As DataTable = modiDB.GeraTabela(sSQL, "tab")

        If td.Rows.Count = 0 Then Return New ArrayList({"Erro: Não Foi Encontrado o Caixa do Usuário. Tente novamente."})
        If td.Rows(0)("Status") = 2 Then Return New ArrayList({"Erro: Não é Possível Lançar a Sangria, pois o Caixa esta Fechado!"})

        'Verificação e Saldo
        Dim saldoEmDinheiroOuCheque As Decimal = 0
        ' Type 0 checks the cash balance; any other type checks the cheque balance (closing uses
        ' 1).
        If tipoLancamento = 0 Then
            saldoEmDinheiroOuCheque = PegaSaldoCaixaDinheiroOffline(codFinanceiroBancosCaixaFechamento)
        Else
            saldoEmDinheiroOuCheque = PegaSaldoCaixaChequeOffline(codFinanceiroBancosCaixaFechamento)
        End If

        ' A withdrawal equal to the balance is allowed, e.g. balance 150 with withdrawal 150
        ' passes and withdrawal 200 fails. Closing depends on this to empty the register.
        If saldoEmDinheiroOuCheque < valor Then Return New ArrayList({("Erro: Não é Possível Lançar a Sangria, pois o Saldo em " & IIf(tipoLancamento = 0, "Dinheiro", "Cheque")) & " não é Suficiente!"})

        Dim sqlTemp As New ArrayList
        sqlTemp = GravaLancamentoOffline(codFinanceiroBancosCaixaFechamento, td.Rows(0)("CodBancos"), td.Rows(0)("CodEmpresas"), True, valor, observacao, retornaSQL, tipoLancamento, registroFechamentoCaixa)
        ' Both paths return the same list, so callers must use VerificaErro to tell an error from
        ' the statements.
        If modiPDV.VerificaErro(sqlTemp) <> "" Then Return sqlTemp

        Return sqlTemp
    End Function
    ''' <summary>
    ''' Closing happens in stages: block on pending fiscal documents, load and check the session,
    ''' reject negative balances, queue withdrawals that bring each positive balance to zero, then
    ''' update the header to Fechado. The withdrawals and the header update run in one
    ''' VariasEtapasSQL batch. E.g. cash 250 and cheque 0 queue one type 0 withdrawal of 250,
    ''' followed by the update.
    ''' </summary>
    Public Function FecharCaixaOffline(ByVal codFinanceiroBancosCaixaFechamento As Integer) As String
        Dim lstNomes As New ArrayList
        Dim lstValores As New ArrayList
        Dim SLQ As ArrayList
        Dim sqlTemp As ArrayList
        Dim varStatus As Integer

        SLQ = New ArrayList

        ' Counts this session's pre-sales of model 55 or 65 that have no send protocol, whose
        ' operation nature issues a note, whose status is not 2 and whose contingency flag is not
        ' 2. The same string variable is reused below for the session lookup.
        Dim codFinanceiroBancosCaixaFechamentoLancamento As String = "  Select Count(pre.Cod) as Cod "
        codFinanceiroBancosCaixaFechamentoLancamento &= " From TAB_PreVenda pre "
        codFinanceiroBancosCaixaFechamentoLancamento &= " Where pre.Status <> 2 "
        codFinanceiroBancosCaixaFechamentoLancamento &= " and (pre.Modelo = '55' or pre.Modelo = '65') "
        codFinanceiroBancosCaixaFechamentoLancamento &= " and isnull(pre.NFeProtocoloEnvio,'') = '' "
        codFinanceiroBancosCaixaFechamentoLancamento &= " and (Select isnull(nat.EmiteNota,0) From TAB_NaturezaOperacao nat Where nat.Cod = pre.CodNaturezaOperacao) = 1 "
        codFinanceiroBancosCaixaFechamentoLancamento &= " and isnull(pre.CodFinanceiroBancosCaixaFechamento,0) = " & codFinanceiroBancosCaixaFechamento
        codFinanceiroBancosCaixaFechamentoLancamento &= " and isnull(pre.NFeContingencia,0) <> 2 "

        ' PegaCampo runs the custom query and reads its Cod column, which holds the count; any
        ' count above zero blocks the closing.
        If ConversorHelper.Int(modiPDV.PegaCampo("", "Cod", 0, codFinanceiroBancosCaixaFechamentoLancamento, "Cod")) > 0 Then Return "Erro: Existem Documentos Pendentes para Envio! Para Fechar o Caixa, Faça a Transmissão dos Documentos."

        codFinanceiroBancosCaixaFechamentoLancamento = "Select isnull(cf.CodBancos, 0) as CodBancos, "
        codFinanceiroBancosCaixaFechamentoLancamento &= " isnull(cf.CodEmpresas, 0) as CodEmpresas, "
        codFinanceiroBancosCaixaFechamentoLancamento &= " isnull(cf.DataFechamento, '') as DataFechamento, "
        codFinanceiroBancosCaixaFechamentoLancamento &= " cf.Status as Status "
        codFinanceiroBancosCaixaFechamentoLancamento &= " From TAB_FinanceiroBancosCaixaFechamento cf "
        codFinanceiroBancosCaixaFechamentoLancamento &= " Where cf.Cod = " & codFinanceiroBancosCaixaFechamento

        Dim td As DataTable = modiDB.GeraTabela(codFinanceiroBancosCaixaFechamentoLancamento, "tab")

        If td.Rows.Count = 0 Then Return "Erro: Não Foi Encontrado o Caixa do Usuário. Tente novamente."
        If td.Rows(0)("Status") = 2 Then Return "Erro: Não é Possível Lançar o Fechamento, pois o Caixa esta Fechado! Verifique."

        ' Both balances are read before anything is queued. The queued withdrawals only run at the
        ' batch below, so the balance checks inside SangriaOffline see these same values and a
        ' withdrawal of the full balance passes.
        Dim saldoCaixaDinheiro As Decimal = PegaSaldoCaixaDinheiroOffline(codFinanceiroBancosCaixaFechamento)
        Dim saldoCaixaCheque As Decimal = PegaSaldoCaixaChequeOffline(codFinanceiroBancosCaixaFechamento)

        varStatus = EnumHelper.RetornaIdDoEnumerado(Of StatusCaixa)(StatusCaixa.Fechado)

        If saldoCaixaDinheiro < 0 Or saldoCaixaCheque < 0 Then Return "Erro: O Saldo está negativo, não é possível fechar o Caixa!"

        If saldoCaixaDinheiro > 0 Then
            ' Passes retornaSQL True so that the statements are returned for the batch, and
            ' registroFechamentoCaixa True, which marks these entries in the Integrado column.
            sqlTemp = SangriaOffline(codFinanceiroBancosCaixaFechamento, saldoCaixaDinheiro, "Referente ao Fechamento do Caixa, Dinheiro.", True, 0, True)
            If modiPDV.VerificaErro(sqlTemp) <> "" Then
                modiDB.LiberarTabelas(modiPDV.Configuracao.CodTerminal)
                Return modiPDV.VerificaErro(sqlTemp)
            End If
            modiPDV.AdicionaArrayList(SLQ, sqlTemp)
        End If

        If saldoCaixaCheque > 0 Then
            sqlTemp = SangriaOffline(codFinanceiroBancosCaixaFechamento, saldoCaixaCheque, "Referente ao Fechamento do Caixa, Cheque.", True, 1, True)
            If modiPDV.VerificaErro(sqlTemp) <> "" Then
                modiDB.LiberarTabelas(modiPDV.Configuracao.CodTerminal)
                Return modiPDV.VerificaErro(sqlTemp)
            End If
            modiPDV.AdicionaArrayList(SLQ, sqlTemp)
        End If

        lstNomes.Clear()
        lstValores.Clear()

        lstNomes.Add("DataFechamento")
        lstValores.Add(Format(Now, "dd/MM/yyyy"))
        lstNomes.Add("HoraFechamento")
        lstValores.Add(Format(Now, "HH:mm"))
        lstNomes.Add("Status")
        lstValores.Add(varStatus)

        ' Updates the existing header row (True with the session code) and sets the closing date,
        ' time and the Fechado id (2).
        Mensagem = modiDB.GravaDados("TAB_FinanceiroBancosCaixaFechamento", True, codFinanceiroBancosCaixaFechamento, "", True, lstNomes, lstValores, "Cod", False, True, "", Nothing)
        If modiPDV.VerificaErro(Mensagem) <> "" Then
            modiDB.LiberarTabelas(modiPDV.Configuracao.CodTerminal)
            Return Mensagem
        End If

        SLQ.Add(Mensagem)
        ' All queued withdrawals and the status change run here together, in the order they were
        ' queued.
        Mensagem = modiDB.VariasEtapasSQL(SLQ, False)
        If modiPDV.VerificaErro(Mensagem) <> "" Then
            modiDB.LiberarTabelas(modiPDV.Configuracao.CodTerminal)
            Return Mensagem
        End If

        modiDB.LiberarTabelas(modiPDV.Configuracao.CodTerminal)

        Return String.Empty
    End Function
    ''' <summary>
    ''' The session parameter is a String, so it can carry either a numeric code or the SQL variable
    ''' name used by AbrirCaixaOffline. A true tipoSangriaSuprimento marks a withdrawal and false a
    ''' supply, which is how both balance queries split their sums. Returns a one-item error list,
    ''' an empty list after immediate execution, or the statement list when retornaSQL is True.
    ''' </summary>
    Private Function GravaLancamentoOffline(ByVal codFinanceiroBancosCaixaFechamento As String, ByVal codBancos As Integer, ByVal codEmpresas As Integer, ByVal tipoSangriaSuprimento As Boolean, ByVal valor As Decimal, ByVal observacao As String, ByVal retornaSQL As Boolean, Optional tipoLancamento As Integer = 0, Optional registroFechamentoCaixa As Boolean = False) As ArrayList
        If valor < 0 Then Return New ArrayList({"Erro: Valor Informado é Inválido! Verifique."})

        ' The round trip through text rounds the value to two decimals under the current culture,
        ' e.g. 10.456 becomes 10.46.
        valor = Format(valor, "#,##0.00")

        Dim lstNomes As New ArrayList
        Dim lstValores As New ArrayList
        Dim SQL As New ArrayList

        lstNomes.Add("CodFinanceiroBancosCaixaFechamento")
        lstValores.Add(codFinanceiroBancosCaixaFechamento)
        lstNomes.Add("TipoSangriaSuprimento")
        lstValores.Add(tipoSangriaSuprimento)
        lstNomes.Add("Data")
        lstValores.Add(Format(Now, "dd/MM/yyyy"))
        lstNomes.Add("Hora")
        lstValores.Add(Format(Now, "HH:mm"))
        lstNomes.Add("Valor")
        lstValores.Add(valor)
        lstNomes.Add("Observacao")
        lstValores.Add(observacao)
        lstNomes.Add("TipoLancamento")
        lstValores.Add(tipoLancamento)
        lstNomes.Add("Integrado")
        ' The Integrado column takes the closing flag, so entries created by the closing can be
        ' told apart.
        lstValores.Add(registroFechamentoCaixa)

        Mensagem = modiDB.GravaDados("TAB_FinanceiroBancosCaixaFechamentoLancamento", False, 0, "", True, lstNomes, lstValores, "Cod", False, True, "", Nothing)
        If modiPDV.VerificaErro(Mensagem) <> "" Then
            modiDB.LiberarTabelas(modiPDV.Configuracao.CodTerminal)
            Return New ArrayList({Mensagem})
        End If

        SQL.Add(Mensagem)

        ' When retornaSQL is False the statement runs now and the table reservation is released.
        ' Otherwise the caller owns both execution and release.
        If Not retornaSQL Then
            Mensagem = modiDB.VariasEtapasSQL(SQL, False)
            If modiPDV.VerificaErro(Mensagem) <> "" Then
                modiDB.LiberarTabelas(modiPDV.Configuracao.CodTerminal)
                Return New ArrayList({Mensagem})
            End If

            modiDB.LiberarTabelas(modiPDV.Configuracao.CodTerminal)

            Return New ArrayList()
        End If
        Return SQL
    End Function
    ''' <summary>
    ''' Collects the bank's own company and the companies linked in TAB_BancosEmpresas (the Union
    ''' removes duplicates). The pair is accepted when any row matches, or when the only row is 0,
    ''' meaning the bank is not tied to a company. An empty or missing result also passes. E.g. rows
    ''' {0} accept any company, and rows {0, 5} reject company 7.
    ''' </summary>
    Private Function VerificaEmpresaBancoOffline(codBancos As Integer, codEmpresas As Integer) As String
        Dim obEmpresa As Boolean = False
        Dim sSQL As String

        sSQL = "Select CodEmpresas From TAB_Bancos Where Cod = " & codBancos
        sSQL &= " Union "
        sSQL &= " Select CodEmpresas From TAB_BancosEmpresas Where CodBancos = " & codBancos

        Dim td As DataTable = modiDB.GeraTabela(sSQL, "tab")

        If Not td Is Nothing Then
            If td.Rows.Count > 0 Then
                obEmpresa = False

                For Each dr As DataRow In td.Rows
                    If codEmpresas = ConversorHelper.Int(dr("CodEmpresas")) Or (ConversorHelper.Int(dr("CodEmpresas")) = 0 And td.Rows.Count = 1) Then
                        obEmpresa = True
                    End If
                Next

                If Not obEmpresa Then Return "Erro: O banco/caixa informado não aceita lançamentos da empresa " & modiPDV.PegaCampo("TAB_Empresas", "Descricao", codEmpresas, "", "Cod")
            End If
        End If


        Return String.Empty
    End Function
    ''' <summary>
    ''' Cash balance = cash sales (payment form 1 on pre-sales whose status is not 2) + cash
    ''' supplies − cash withdrawals for the session, each sum defaulting to 0. E.g. sales 300 +
    ''' opening supply 100 − withdrawal 50 = 350.
    ''' </summary>
    Private Function PegaSaldoCaixaDinheiroOffline(ByVal codFinanceiroBancosCaixaFechamento As Integer) As Object
        Dim quebraLinha As String = Environment.NewLine
        Dim sSQL As String

        sSQL = "Select (Vendas + Suprimento - Sangria) As SaldoDinheiro " & quebraLinha
        sSQL &= "  From(Select " & quebraLinha
        sSQL &= "        isnull((Select Sum(tit.Valor) " & quebraLinha
        sSQL &= "         From TAB_PreVenda pre " & quebraLinha
        sSQL &= "         Inner Join TAB_PreVendaTitulos tit On pre.Cod = tit.CodPreVenda " & quebraLinha
        sSQL &= "         Where pre.status <> 2 " & quebraLinha
        sSQL &= "         and isnull(tit.CodFormasPagamento, 0) = 1 " & quebraLinha
        sSQL &= "         and pre.CodFinanceiroBancosCaixaFechamento = " & codFinanceiroBancosCaixaFechamento & quebraLinha
        sSQL &= "        ),0) as Vendas, " & quebraLinha
        sSQL &= "        isnull((Select Sum(fnL.Valor) as Valor " & quebraLinha
        sSQL &= "         From TAB_FinanceiroBancosCaixaFechamentoLancamento fnL " & quebraLinha
        sSQL &= "         Where TipoSangriaSuprimento = 1 " & quebraLinha
        sSQL &= "         and TipoLancamento = 0 " & quebraLinha
        sSQL &= "         and fnl.CodFinanceiroBancosCaixaFechamento = " & codFinanceiroBancosCaixaFechamento & quebraLinha
        sSQL &= "        ),0) as Sangria, " & quebraLinha
        sSQL &= "        isnull((Select Sum(fnL.Valor) as Valor " & quebraLinha
        sSQL &= "         From TAB_FinanceiroBancosCaixaFechamentoLancamento fnL " & quebraLinha
        sSQL &= "         Where TipoSangriaSuprimento = 0 " & quebraLinha
        sSQL &= "         and TipoLancamento = 0 " & quebraLinha
        sSQL &= "         and fnl.CodFinanceiroBancosCaixaFechamento = " & codFinanceiroBancosCaixaFechamento & quebraLinha
        sSQL &= "        ),0) as Suprimento " & quebraLinha
        sSQL &= "     ) as SaldoCheque "

        Return ConversorHelper.Decimal(modiPDV.PegaCampo("", "SaldoDinheiro", 0, sSQL, "Cod"))
    End Function
    ''' <summary>
    ''' Same formula as the cash balance, but with payment form 2 for sales and TipoLancamento 1 for
    ''' entries. Used by SangriaOffline and by the closing.
    ''' </summary>
    Public Function PegaSaldoCaixaChequeOffline(ByVal codFinanceiroBancosCaixaFechamento As Integer) As Decimal
        Dim quebraLinha As String = Environment.NewLine
        Dim sSQL As String

        sSQL = "Select (Vendas + Suprimento - Sangria) As SaldoCheque " & quebraLinha
        sSQL &= "  From(Select " & quebraLinha
        sSQL &= "        isnull((Select Sum(tit.Valor) " & quebraLinha
        sSQL &= "         From TAB_PreVenda pre " & quebraLinha
        sSQL &= "         Inner Join TAB_PreVendaTitulos tit On pre.Cod = tit.CodPreVenda " & quebraLinha
        sSQL &= "         Where pre.status <> 2 " & quebraLinha

        'Venda;
        sSQL &= "         and isnull(tit.CodFormasPagamento, 0) = 2 " & quebraLinha
        sSQL &= "         and pre.CodFinanceiroBancosCaixaFechamento = " & codFinanceiroBancosCaixaFechamento & quebraLinha
        sSQL &= "        ),0) as Vendas, " & quebraLinha

        'Sangria
        sSQL &= "        isnull((Select Sum(fnL.Valor) as Valor " & quebraLinha
        sSQL &= "         From TAB_FinanceiroBancosCaixaFechamentoLancamento fnL " & quebraLinha
        sSQL &= "         Where TipoSangriaSuprimento = 1 " & quebraLinha
        sSQL &= "         and TipoLancamento = 1 " & quebraLinha
        sSQL &= "         and fnl.CodFinanceiroBancosCaixaFechamento = " & codFinanceiroBancosCaixaFechamento & quebraLinha
        sSQL &= "        ),0) as Sangria, " & quebraLinha

        'Suprimento;
        sSQL &= "        isnull((Select Sum(fnL.Valor) as Valor " & quebraLinha
        sSQL &= "         From TAB_FinanceiroBancosCaixaFechamentoLancamento fnL " & quebraLinha
        sSQL &= "         Where TipoSangriaSuprimento = 0 " & quebraLinha
        sSQL &= "         and TipoLancamento = 1 " & quebraLinha
        sSQL &= "         and fnl.CodFinanceiroBancosCaixaFechamento = " & codFinanceiroBancosCaixaFechamento & quebraLinha
        sSQL &= "        ),0) as Suprimento " & quebraLinha

        sSQL &= "     ) as SaldoCheque "

        Return ConversorHelper.Decimal(modiPDV.PegaCampo("", "SaldoCheque", 0, sSQL, "Cod"))
    End Function
    ''' <summary>
    ''' Returns the amounts the operator declared per payment type for the session; several rows may
    ''' come back if more than one count was recorded.
    ''' </summary>
    Private Function RetornaCaixaCegoOffline(ByVal codCaixa As Integer) As DataTable
        Dim sSQL As String


        sSQL = "Select CodUsuarios,  "
        sSQL &= " CodFinanceiroBancosCaixaFechamento, "
        sSQL &= " CodBancos, "
        sSQL &= " CodEmpresas, "
        sSQL &= " ValorDinheiro, "
        sSQL &= " ValorCheque, "
        sSQL &= " ValorCartaoCredito, "
        sSQL &= " ValorCartaoDebito, "
        sSQL &= " ValorAPrazo, "
        sSQL &= " ValorPix "
        sSQL &= " From TAB_FinanceiroBancosCaixaCego "
        sSQL &= " Where CodFinanceiroBancosCaixaFechamento = " & codCaixa

        Return modiDB.GeraTabela(sSQL, "tab")

    End Function
    ''' <summary>
    ''' The inner joins return no row when the session's user or bank record does not exist.
    ''' </summary>
    Private Function PesquisaCaixaLancamentoOffline(ByVal codCaixa As Integer) As DataTable
        Dim sSQL As String


        sSQL = " SELECT f.Cod, f.CodBancos, f.CodEmpresas, f.CodUsuariosCriacao, usu.Descricao as DescricaoUsuarios, bc.Descricao as DescricaoBancos "
        sSQL &= " FROM TAB_FinanceiroBancosCaixaFechamento f "
        sSQL &= " INNER JOIN TAB_Usuarios usu ON usu.Cod = f.CodUsuariosCriacao "
        sSQL &= " INNER JOIN TAB_Bancos bc ON bc.Cod = f.CodBancos "
        sSQL &= " WHERE f.Cod = " & codCaixa

        Return modiDB.GeraTabela(sSQL, "tab")

    End Function
    ''' <summary>
    ''' Unlike the other offline routines, validation failures throw RegraDeNegocioException instead
    ''' of returning an error text. All amounts may be zero but not negative, and the user must
    ''' still have an open session.
    ''' </summary>
    Private Function GravarLancamentoCaixaCegoOffline(caixaCego As MV_LancamentosCaixaCego) As String
        Dim lstNomes As New ArrayList
        Dim lstValores As New ArrayList
        Dim obAlterou As Boolean = False
        Dim SQL As New ArrayList

        If caixaCego.CodFinanceiroBancosCaixaFechamento <= 0 Then Throw New Util.Forms.Menssagens.RegraDeNegocioException("Caixa não informado.")
        If caixaCego.CodEmpresas <= 0 Then Throw New Util.Forms.Menssagens.RegraDeNegocioException("Empresa não informada.")
        If caixaCego.CodBancos <= 0 Then Throw New Util.Forms.Menssagens.RegraDeNegocioException("Banco não informado.")
        If caixaCego.CodUsuarios <= 0 Then Throw New Util.Forms.Menssagens.RegraDeNegocioException("Usuário não informado.")
        If caixaCego.ValorDinheiro < 0 Then Throw New Util.Forms.Menssagens.RegraDeNegocioException("Forma de pagamento dinheiro deve ser maior ou igual a zero.")
        If caixaCego.ValorCartaoCredito < 0 Then Throw New Util.Forms.Menssagens.RegraDeNegocioException("Forma de pagamento cartão de crédito deve ser maior ou igual a zero.")
        If caixaCego.ValorCartaoDebito < 0 Then Throw New Util.Forms.Menssagens.RegraDeNegocioException("Forma de pagamento cartão de débito deve ser maior ou igual a zero.")
        If caixaCego.ValorAPrazo < 0 Then Throw New Util.Forms.Menssagens.RegraDeNegocioException("Forma de pagamento à prazo deve ser maior ou igual a zero.")
        If caixaCego.ValorCheque < 0 Then Throw New Util.Forms.Menssagens.RegraDeNegocioException("Forma de pagamento cheque deve ser maior ou igual a zero.")
        If caixaCego.ValorPix < 0 Then Throw New Util.Forms.Menssagens.RegraDeNegocioException("Forma de pagamento pix deve ser maior ou igual a zero.")

        Mensagem = VerificaEmpresaBancoOffline(caixaCego.CodBancos, caixaCego.CodEmpresas)
        If modiPDV.VerificaErro(Mensagem) <> "" Then Throw New Util.Forms.Menssagens.RegraDeNegocioException(Mensagem)

        Dim datatableCaixa As DataTable = RetornaCaixaAberto()
        If datatableCaixa Is Nothing OrElse datatableCaixa.Rows.Count = 0 Then Throw New Util.Forms.Menssagens.RegraDeNegocioException("Caixa não encontrado para fazer lançamentos.")

        ' A positive Cod updates that existing count; anything else is normalized to 0 and
        ' inserted.
        If caixaCego.Cod > 0 Then obAlterou = True Else caixaCego.Cod = 0

        lstNomes.Add("CodBancos")
        lstValores.Add(caixaCego.CodBancos)
        lstNomes.Add("CodEmpresas")
        lstValores.Add(caixaCego.CodEmpresas)
        lstNomes.Add("CodFinanceiroBancosCaixaFechamento")
        lstValores.Add(caixaCego.CodFinanceiroBancosCaixaFechamento)
        lstNomes.Add("CodUsuarios")
        lstValores.Add(caixaCego.CodUsuarios)
        lstNomes.Add("ValorAPrazo")
        lstValores.Add(caixaCego.ValorAPrazo)
        lstNomes.Add("ValorCartaoCredito")
        lstValores.Add(caixaCego.ValorCartaoCredito)
        lstNomes.Add("ValorCartaoDebito")
        lstValores.Add(caixaCego.ValorCartaoDebito)
        lstNomes.Add("ValorCheque")
        lstValores.Add(caixaCego.ValorCheque)
        lstNomes.Add("ValorDinheiro")
        lstValores.Add(caixaCego.ValorDinheiro)
        lstNomes.Add("ValorPix")
        lstValores.Add(caixaCego.ValorPix)
        lstNomes.Add("Integrado")
        lstValores.Add(0)

        ' obAlterou and Cod select between an update and an insert of the count row.
        Mensagem = modiDB.GravaDados("TAB_FinanceiroBancosCaixaCego", obAlterou, caixaCego.Cod, "", True, lstNomes, lstValores, "Cod", False, True, "", Nothing)

        If modiPDV.VerificaErro(Mensagem) <> "" Then Throw New Util.Forms.Menssagens.RegraDeNegocioException(Mensagem)

        SQL.Add(Mensagem)

        ' Recording the count moves an open session to AguardandoConferência in the same batch.
        ' After that, RetornaCaixaAberto no longer returns it, while supplies and withdrawals are
        ' still accepted because they only reject Fechado.
        If EnumHelper.RetornaEnum(Of StatusCaixa)(datatableCaixa.Rows(0)("Status")) = StatusCaixa.Aberto Then
            ' Despite the variable name, this holds the id of AguardandoConferência (3), not
            ' Fechado.
            Dim statusFechado As Object = EnumHelper.RetornaIdDoEnumerado(Of StatusCaixa)(StatusCaixa.AguardandoConferência)
            SQL.Add("Update TAB_FinanceiroBancosCaixaFechamento Set Status = " & statusFechado.ToString() & " Where Cod = " & caixaCego.CodFinanceiroBancosCaixaFechamento)
        End If

        ' The count row and the status update run together here.
        Mensagem = modiDB.VariasEtapasSQL(SQL, False)
        If modiPDV.VerificaErro(Mensagem) <> "" Then
            modiDB.LiberarTabelas(modiPDV.Configuracao.CodTerminal)
            Return modiPDV.VerificaErro(Mensagem)
        End If

        Return String.Empty
    End Function

#End Region
End Class
