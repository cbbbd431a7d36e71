Namespace Scripts_ERP
Friend Partial Class SQLsNewDataBaseDados

    ''' <summary>
    ''' The cities builder is reused as the base, so its SQL always comes first, followed by client
    ''' accounting and then the other entries.
    ''' </summary>
    Public Function CarregaSQLsNewDataBaseDados() As String

        'Carrega SQLs Cidade
        Dim rstSQLs As Text.StringBuilder = CarregaSQLCidades()

        'Carrega SQLs Contabilidade dos clientes 
        rstSQLs.AppendLine(CarregaSQLContabilidade)

        'Carrega SQLs Diversos
        rstSQLs.AppendLine(CarregaSQLDiversos)

        ' AppendLine leaves a line break after the last block.
        Return rstSQLs.ToString

    End Function

    ''' <summary>
    ''' The base of the seed script. The city table's rows (the national list of municipalities) are
    ''' not part of this source, so it starts empty.
    ''' </summary>
    Private Function CarregaSQLCidades() As System.Text.StringBuilder
        Return New System.Text.StringBuilder
    End Function

    ''' <summary>
    ''' Other seed rows: the configuration row (Cod 1) that PegaConfiguracao reads and the
    ''' counters and default values update. The base tables already hold what the retired scripts
    ''' (Desativado) add, so their counters start past their last script.
    ''' </summary>
    Private Function CarregaSQLDiversos() As String
        Return String.Format(" IF NOT EXISTS (SELECT 1 FROM TAB_ConfiguradorGeral WHERE Cod = 1) Insert Into TAB_ConfiguradorGeral (Cod, CodigoAtualizacaoDB, CodigoAtualizacaoDBCRM, CodigoAtualizacaoDBDSiFrota, CodigoAtualizacaoDBEXTPostos, CodigoAtualizacaoDBEXTAgro) values (1, {0}, {1}, {2}, {3}, {4}); ",
                             New Desativado.SQLsTabelas().CarregaQuerySQL().Count, New Desativado.SQLSTabelasCRM().CarregaQuerySQL().Count,
                             New Desativado.SQLsTabelasEvraLixFrota().CarregaQuerySQL().Count, New Desativado.SQLsTabelasPostos().CarregaQuerySQL().Count,
                             New Desativado.SQLsTabelasAgro().CarregaQuerySQL().Count)
    End Function

    ''' <summary>
    ''' Every Update has no Where clause, so each option is set on all rows of
    ''' TAB_ConfiguradorGeral. If the table has no rows yet, the script changes nothing.
    ''' </summary>
    Public Function CarregaSQLsValoresPadrao() As String

        Dim sb As New System.Text.StringBuilder

        'Defini como Default a funcionalidade de Bloquear Lançamento em Banco já Conciliado
        sb.AppendLine("Update TAB_ConfiguradorGeral Set BloquearLancamentoBancoCheques = 1;")

        'Integ_Contabil_Devolucao_Automatica_Natureza
        sb.AppendLine("Update TAB_ConfiguradorGeral Set IntegracaoContabilDevolucaoAutomaticaNatureza = 1;")

        'TipoIntegracaoContabil
        sb.AppendLine("Update TAB_ConfiguradorGeral Set TipoIntegracaoContabil = 0;")

        'Utiliza Forma de Pagamento na Entrada do Fornecedor
        sb.AppendLine("Update TAB_ConfiguradorGeral Set UtilizaFormasPagamentoEntradaFornecedor = 1;")

        'Layout de Impressão da Relação de Pedidos (Comercial x Industrial)
        sb.AppendLine("Update TAB_ConfiguradorGeral Set LayoutImpressaoPedidos = 1;")

        'MáscaraTelefones
        sb.AppendLine("Update TAB_ConfiguradorGeral Set AplicarMascaraTelefones = 1;")

        'Tipo de Comissão
        sb.AppendLine("Update TAB_ConfiguradorGeral Set TipoComissao = 'RF';")

        'BloquearReemissaoBoleto
        sb.AppendLine("Update TAB_ConfiguradorGeral Set BloquearReemissaoBoleto = 1;")

        'Manutenção de Preços - Corrigir Valores de Acordo a Tabela de Referência
        sb.AppendLine("Update TAB_ConfiguradorGeral Set ManutencaoPrecosCorrigirValoresAcordoTabelaReferencia = 1;")

        'Juros - Calcular Juros por Amortização
        sb.AppendLine("Update TAB_ConfiguradorGeral Set CalculaJurosPorAmortizacao = 1;")

        'Configurador Geral - Vendas - Geral - Base de Cálculo para Juros
        sb.AppendLine("Update TAB_ConfiguradorGeral Set BaseCalculoJuros = 1;")

        'Descontos - Calcular Descontos por Amortização
        sb.AppendLine("Update TAB_ConfiguradorGeral Set CalculaDescontosPorAmortizacao = 1;")

        ' Configurador Geral - Compras - NFe - Layout 3.10 - Mostrar Quantidade XML x UN / Fator de Conversão 
        sb.AppendLine("Update TAB_ConfiguradorGeral Set MostrarQuantidadeXMLUNFatorConversao = 1;")

        ' Each statement ends with ";" and a line break, so the text can run as one batch.
        Return sb.ToString

    End Function

End Class
End Namespace
