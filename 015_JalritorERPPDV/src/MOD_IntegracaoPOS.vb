' Reads the POS terminal settings linked to a user, runs a card payment through a modal dialog,
' and maps card brands to POS types and codes. Callers must call asParametros before
' SolicitarPagamento. asParametros stores the parameters, builds the dialog and subscribes
' PopulaRetorno to its close event. SolicitarPagamento shows the dialog, picks up the result that
' PopulaRetorno wrote into the shared _retornoComunicacao field, then disposes the dialog and
' confirms the payment if the result has no error. The lookup methods send their SQL through the
' web service when the workstation role is Servidor, and to the local database otherwise.
Imports Jalritor.Integracoes.POS
Imports Jalritor.Integracoes.POS.Entidades
Imports System.Text
Imports Jalritor.Util.UI.SignalR
Imports Evvavex.Serialization.Json
Imports AtualizacaoDataBase
Imports Evvavex.Util

Public Class MOD_IntegracaoPOS

    ' ---------------------------------------------------------------------------------------------------------------------------------------------------
    ' Variáveis
    ' ---------------------------------------------------------------------------------------------------------------------------------------------------
    Dim stone As POS
    ''' <summary>
    ''' Runs queries against the local database whenever the workstation role is not Servidor.
    ''' </summary>
    Dim modiDB As New MOD_DB
    ''' <summary>
    ''' Supplies the workstation configuration, module checks, web-service queries and field lookups
    ''' used by every method here.
    ''' </summary>
    Dim modiPDV As New MOD_PDV
    ''' <summary>
    ''' Set by asParametros and read by SolicitarPagamento to choose the terminal type and to build
    ''' the confirming POS object.
    ''' </summary>
    Dim _parametros As ParametrosSolicitarPagamento
    ''' <summary>
    ''' Shared between SolicitarPagamento, which resets it, and PopulaRetorno, which replaces it
    ''' when the dialog closes.
    ''' </summary>
    Dim _retornoComunicacao As New RetornoTransacaoPOS
    Private Property _modal As frmPagamentoPOS

    ' ---------------------------------------------------------------------------------------------------------------------------------------------------
    ' Funções e Procedimentos
    ' ---------------------------------------------------------------------------------------------------------------------------------------------------
    Public Function asParametros(parametros As ParametrosSolicitarPagamento, Optional variasTransacoes As Boolean = False) As MOD_IntegracaoPOS
        ' Flags the parameters object itself, so the dialog built next receives the
        ' VariasTransacoes value too.
        _parametros = parametros
        _parametros.VariasTransacoes = variasTransacoes
        _modal = New frmPagamentoPOS(parametros)
        ' The dialog returns its result only through CloseModal, so without this handler
        ' SolicitarPagamento would always return the error result.
        AddHandler _modal.CloseModal, AddressOf PopulaRetorno
        ' Returns Me so the call can be chained, as in New
        ' MOD_IntegracaoPOS().asParametros(p).SolicitarPagamento().
        Return Me
    End Function

    Public Function SolicitarPagamento() As RetornoTransacaoPOS
        Dim frmPOS As frmPagamentoPOS
        ' Only DevoloPOS and VeroBanrisul show the dialog. For any other TipoPOS no terminal
        ' is contacted, and the result stays flagged OcorreuErro.
        _retornoComunicacao = New RetornoTransacaoPOS With {.OcorreuErro = True}
        ' Both supported types take the same path. The dialog itself reads the terminal type from
        ' the parameters it was built with.
        Select Case _parametros.TipoPOS
            Case TipoPOS.DevoloPOS
                frmPOS = _modal.Acao(AcaoPos.SolicitarPagamento)
                ' Blocks until the dialog closes. PopulaRetorno has run by then if the dialog
                ' raised CloseModal.
                frmPOS.ShowDialog()
            Case TipoPOS.VeroBanrisul
                frmPOS = _modal.Acao(AcaoPos.SolicitarPagamento)
                frmPOS.ShowDialog()
        End Select

        ' The handler is removed and the dialog disposed and cleared after each payment, so
        ' another payment needs a fresh call to asParametros.
        If _modal IsNot Nothing Then
            RemoveHandler _modal.CloseModal, AddressOf PopulaRetorno
            _modal.Dispose()
            _modal = Nothing
        End If

        ' The payment is confirmed only when a result exists and did not report an error. A
        ' dialog that closed with empty content keeps the result flagged OcorreuErro.
        If Not IsNothing(_retornoComunicacao) AndAlso Not _retornoComunicacao.OcorreuErro Then
            ' Confirms the transaction through a new POS object built from the same stored
            ' parameters.
            Dim retCancelamento = New POS(_parametros).ConfirmarPagamento()
        End If

        ' The result is an instance field and is reset at the start of every payment.
        Return _retornoComunicacao
    End Function

    ''' <summary>
    ''' Finds the brand code whose IdentificacaoTef holds the given identification. Only DevoloPOS
    ''' is looked up. Any other type leaves the value 0 set by the assignment to the function name.
    ''' </summary>
    Public Function DeParaBandeirasCartao(identificacaoBandeira As String, tipoPOS As TipoPOS) As Integer
        DeParaBandeirasCartao = 0
        Select Case tipoPOS
            Case TipoPOS.DevoloPOS
                Dim sql As New StringBuilder

                sql.AppendLine(" SELECT Cod ")
                sql.AppendLine(" FROM TAB_BandeirasCartao ")
                ' Single quotes are doubled so the value stays inside the SQL literal. For
                ' example, A'B becomes A''B, and the pattern becomes '%|A''B%|'.
                sql.AppendLine(String.Format(" WHERE IdentificacaoTef LIKE '%|{0}%|' ", Replace(identificacaoBandeira, "'", "''")))

                Dim ds = modiDB.ConsultaSQLDataSet(sql.ToString)
                If Not IsNothing(ds) AndAlso Not IsNothing(ds.Tables(0)) AndAlso ds.Tables(0).Rows.Count > 0 Then
                    ' When several brands match, the first row returned is used.
                    Return modiPDV.RetornaZero(ds.Tables(0).Rows(0)("Cod"))
                End If

                Return 0
        End Select
    End Function

    ''' <summary>
    ''' Returns Nothing unless the IntegracaoPOS or PDV_App module is active. Otherwise it builds
    ''' one parameter set from the first device found for the user, narrowed to one device when
    ''' codDispositivo is greater than 0.
    ''' </summary>
    Public Function RetornaDispositivoPOS(codUsuarios As Integer, Optional codDispositivo As Integer = 0) As ParametrosSolicitarPagamento
        If Not modiPDV.VerificarModuloAtivo(AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu.IntegracaoPOS) AndAlso Not modiPDV.VerificarModuloAtivo(AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu.PDV_App) Then
            Return Nothing
        End If

        Dim sql As New StringBuilder
        Dim ds As DataSet
        ' In Servidor mode the query goes from the user to its communication manager, then to the
        ' linked devices. The company CNPJ comes in through a LEFT JOIN, so a device with no
        ' company still returns a row, with an empty document number.
        If modiPDV.Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor Then
            sql.AppendLine(" SELECT TipoPOS As TipoPOS, ")
            sql.AppendLine("        imp.TipoParcelamento, ")
            sql.AppendLine("        isnull(imp.NumeroSerial, '') as NumeroSerial, ")
            sql.AppendLine("        isnull(imp.SecretKey, '') as SecretKey, ")
            sql.AppendLine("        isnull(imp.PDVTokenVeroBanrisul, '') as PDVTokenVeroBanrisul, ")
            sql.AppendLine("        isnull(imp.DeviceTokenVeroBanrisul, '') as DeviceTokenVeroBanrisul, ")
            sql.AppendLine("        isnull(emp.CNPJ, '') as MerchantDocumentNumber ")
            sql.AppendLine(" FROM TAB_GerenciadoresComunicacaoWeb gen ")
            sql.AppendLine(" INNER JOIN TAB_GerenciadoresComunicacaoWebImpressoras genImp ON genImp.CodGerenciadoresComunicacaoWeb = gen.Cod ")
            sql.AppendLine(" INNER JOIN TAB_Impressoras imp ON imp.Cod = genimp.CodImpressoras ")
            sql.AppendLine(" INNER JOIN TAB_Usuarios usr ON usr.CodGerenciadoresComunicacaoWeb = gen.Cod ")
            sql.AppendLine(" LEFT JOIN TAB_Empresas emp ON emp.Cod = imp.CodEmpresas ")
            sql.AppendLine(String.Format(" WHERE usr.Cod = {0} ", codUsuarios))
            If codDispositivo > 0 Then sql.AppendLine(String.Format("AND imp.Cod = {0} ", codDispositivo))
            ds = modiPDV.PegaDataSetWS(sql.ToString)
        Else
            ' Outside Servidor mode the local device table is filtered directly by user, and
            ' MerchantDocumentNumber is read from that table's own column.
            sql.AppendLine(" SELECT ")
            sql.AppendLine("     TipoPOS, ")
            sql.AppendLine("     TipoParcelamento, ")
            sql.AppendLine("     isnull(NumeroSerial, '') as NumeroSerial, ")
            sql.AppendLine("     isnull(SecretKey, '') as SecretKey, ")
            sql.AppendLine("     isnull(PDVTokenVeroBanrisul, '') as PDVTokenVeroBanrisul, ")
            sql.AppendLine("     isnull(DeviceTokenVeroBanrisul, '') as DeviceTokenVeroBanrisul, ")
            sql.AppendLine("     isnull(MerchantDocumentNumber, '') as MerchantDocumentNumber ")
            sql.AppendLine(" FROM TAB_GerenciadoresComunicacaoWebImpressoras ")
            sql.AppendLine(String.Format(" WHERE CodUsuarios = {0}", codUsuarios))
            If codDispositivo > 0 Then sql.AppendLine(String.Format("AND Cod = {0} ", codDispositivo))
            ds = modiDB.ConsultaSQLDataSet(sql.ToString)
        End If

        ' An empty result gives Nothing rather than empty parameters, so callers must check for
        ' Nothing.
        If IsNothing(ds.Tables(0)) OrElse ds.Tables(0).Rows.Count <= 0 Then
            Return Nothing
        End If

        Dim rows As Object = ds.Tables(0).Rows(0)
        Dim parametros As New ParametrosSolicitarPagamento
        ' The isnull calls in both queries make these text columns arrive as strings. TipoPOS and
        ' TipoParcelamento are not wrapped that way.
        parametros.PrivateKey = rows("SecretKey")
        parametros.NumeroSerial = rows("NumeroSerial")
        parametros.PDVToken = rows("PDVTokenVeroBanrisul")
        parametros.DeviceToken = rows("DeviceTokenVeroBanrisul")
        parametros.TipoPOS = rows("TipoPOS")
        parametros.TipoParcelamento = rows("TipoParcelamento")
        parametros.MerchantDocumentNumber = rows("MerchantDocumentNumber")

        Return parametros
    End Function

    ''' <summary>
    ''' Reads the TipoPOS column of the device row whose Cod is codPOS. The table is chosen by
    ''' workstation role, as in the other lookups, and the value is converted to an integer and then
    ''' to the enum.
    ''' </summary>
    Public Function RetornaTipoPOSIntegrado(codPOS As Integer) As TipoPOS
        Dim nomeTabela As String
        If modiPDV.Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor Then
            nomeTabela = "TAB_Impressoras"
        Else
            nomeTabela = "TAB_GerenciadoresComunicacaoWebImpressoras"
        End If
        Return EnumHelper.RetornaEnum(Of TipoPOS)(ConversorHelper.Int(modiPDV.PegaCampo(nomeTabela, "TipoPOS", codPOS, "", "Cod")))
    End Function


    ''' <summary>
    ''' Applies the same module check and filters as RetornaDispositivoPOS, but returns every
    ''' matching device. It does not read TipoParcelamento or the merchant document, and gives
    ''' Nothing instead of an empty list when there are no rows.
    ''' </summary>
    Public Function RetornaDispositivosPOS(codUsuarios As Integer, Optional codDispositivo As Integer = 0) As List(Of ParametrosSolicitarPagamento)
        If Not modiPDV.VerificarModuloAtivo(AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu.IntegracaoPOS) AndAlso Not modiPDV.VerificarModuloAtivo(AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu.PDV_App) Then
            Return Nothing
        End If

        Dim sql As New StringBuilder
        Dim ds As DataSet
        If modiPDV.Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor Then
            sql.AppendLine(" SELECT TipoPOS As TipoPOS, ")
            sql.AppendLine("        isnull(imp.NumeroSerial, '') as NumeroSerial, ")
            sql.AppendLine("        isnull(imp.SecretKey, '') as SecretKey, ")
            sql.AppendLine("        isnull(imp.PDVTokenVeroBanrisul, '') as PDVTokenVeroBanrisul, ")
            sql.AppendLine("        isnull(imp.DeviceTokenVeroBanrisul, '') as DeviceTokenVeroBanrisul ")
            sql.AppendLine(" FROM TAB_GerenciadoresComunicacaoWeb gen ")
            sql.AppendLine(" INNER JOIN TAB_GerenciadoresComunicacaoWebImpressoras genImp ON genImp.CodGerenciadoresComunicacaoWeb = gen.Cod ")
            sql.AppendLine(" INNER JOIN TAB_Impressoras imp ON imp.Cod = genimp.CodImpressoras ")
            sql.AppendLine(" INNER JOIN TAB_Usuarios usr ON usr.CodGerenciadoresComunicacaoWeb = gen.Cod ")
            sql.AppendLine(String.Format(" WHERE usr.Cod = {0} ", codUsuarios))
            If codDispositivo > 0 Then sql.AppendLine(String.Format("AND imp.Cod = {0} ", codDispositivo))
            ds = modiPDV.PegaDataSetWS(sql.ToString)
        Else
            sql.AppendLine(" SELECT ")
            sql.AppendLine("     TipoPOS, ")
            sql.AppendLine("     isnull(NumeroSerial, '') as NumeroSerial, ")
            sql.AppendLine("     isnull(SecretKey, '') as SecretKey, ")
            sql.AppendLine("     isnull(PDVTokenVeroBanrisul, '') as PDVTokenVeroBanrisul, ")
            sql.AppendLine("     isnull(DeviceTokenVeroBanrisul, '') as DeviceTokenVeroBanrisul ")
            sql.AppendLine(" FROM TAB_GerenciadoresComunicacaoWebImpressoras ")
            sql.AppendLine(String.Format(" WHERE CodUsuarios = {0}", codUsuarios))
            If codDispositivo > 0 Then sql.AppendLine(String.Format("AND Cod = {0} ", codDispositivo))
            ds = modiDB.ConsultaSQLDataSet(sql.ToString)
        End If

        If IsNothing(ds.Tables(0)) OrElse ds.Tables(0).Rows.Count <= 0 Then Return Nothing

        Dim tabela As DataTable = ds.Tables(0)
        Dim lista As New List(Of ParametrosSolicitarPagamento)
        ' Each row becomes its own parameter set, in the order the query returned them.
        For Each row As DataRow In tabela.Rows
            Dim parametros As New ParametrosSolicitarPagamento
            parametros.PrivateKey = row("SecretKey")
            parametros.NumeroSerial = row("NumeroSerial")
            parametros.PDVToken = row("PDVTokenVeroBanrisul")
            parametros.DeviceToken = row("DeviceTokenVeroBanrisul")
            parametros.TipoPOS = row("TipoPOS")

            lista.Add(parametros)
        Next

        Return lista
    End Function

    ''' <summary>
    ''' Handler for the dialog's CloseModal event. It decides the result that SolicitarPagamento
    ''' checks before confirming.
    ''' </summary>
    Private Sub PopulaRetorno(sender As Object, dados As GerenciadorComunicacaoWeb.DadosComunicacao)
        ' A reported error discards any content and forces the error flag.
        If dados.Erro Then
            _retornoComunicacao = New RetornoTransacaoPOS With {.OcorreuErro = True}
            Exit Sub
        End If

        If Not String.IsNullOrEmpty(dados.Conteudo) Then
            ' The deserialized OcorreuErro value decides whether SolicitarPagamento confirms the
            ' payment.
            _retornoComunicacao = JsonHelper.DeserializeObject(Of RetornoTransacaoPOS)(dados.Conteudo)
        End If
    End Sub

    ''' <summary>
    ''' Checks whether the logged-in user has at least one linked POS device and the IntegracaoPOS
    ''' or PDV_App module is active. Only the row count is used, not the codes selected.
    ''' </summary>
    Public Function VerificarDispositivoPosUsuario() As Boolean
        Dim sql As New StringBuilder
        Dim ds As DataSet
        If modiPDV.Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor Then
            sql.AppendLine(" SELECT imp.Cod ")
            sql.AppendLine(" FROM TAB_GerenciadoresComunicacaoWeb gen ")
            sql.AppendLine(" INNER JOIN TAB_GerenciadoresComunicacaoWebImpressoras genImp ON genImp.CodGerenciadoresComunicacaoWeb = gen.Cod ")
            sql.AppendLine(" INNER JOIN TAB_Impressoras imp ON imp.Cod = genimp.CodImpressoras ")
            sql.AppendLine(" INNER JOIN TAB_Usuarios usr ON usr.CodGerenciadoresComunicacaoWeb = gen.Cod ")
            sql.AppendLine(String.Format(" WHERE usr.Cod = {0} ", modiPDV.Configuracao.CodUsuarioLogado))
            ds = modiPDV.PegaDataSetWS(sql.ToString)
        Else
            sql.AppendLine(" SELECT CodImpressoras ")
            sql.AppendLine(" FROM TAB_GerenciadoresComunicacaoWebImpressoras ")
            sql.AppendLine(String.Format(" WHERE CodUsuarios = {0}", modiPDV.Configuracao.CodUsuarioLogado))
            ds = modiDB.ConsultaSQLDataSet(sql.ToString)
        End If

        Dim possuiModuloPOS As Boolean = modiPDV.VerificarModuloAtivo(AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu.IntegracaoPOS)
        Dim possuiModuloPDVApp As Boolean = modiPDV.VerificarModuloAtivo(AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu.PDV_App)

        ' Both module checks run after the query, so the query is sent even when neither module is
        ' active.
        Return (possuiModuloPOS OrElse possuiModuloPDVApp) AndAlso Not IsNothing(ds.Tables(0)) AndAlso ds.Tables(0).Rows.Count > 0
    End Function

    Public Function BuscaTipoPOSBandeiraCartao(codBandeirasCartao As Integer) As TipoPOS
        Dim sql As New StringBuilder
        Dim ds As DataSet
        ' A brand with no TipoPOS set reads as 1 before it is converted to the enum.
        sql.AppendLine(" SELECT isnull(ban.TipoPOS, 1) as TipoPOS ")
        sql.AppendLine(" FROM TAB_BandeirasCartao ban ")
        sql.AppendLine(String.Format(" WHERE ban.Cod = {0} ", codBandeirasCartao))

        If modiPDV.Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor Then
            ds = modiPDV.PegaDataSetWS(sql.ToString)
        Else
            ds = modiDB.ConsultaSQLDataSet(sql.ToString)
        End If

        If Not IsNothing(ds.Tables(0)) AndAlso ds.Tables(0).Rows.Count > 0 Then
            Dim row As Object = ds.Tables(0).Rows(0)
            Return EnumHelper.RetornaEnum(Of TipoPOS)(row("TipoPOS"))
        Else
            ' An unknown brand code falls back to DevoloPOS.
            Return TipoPOS.DevoloPOS
        End If
    End Function
End Class
