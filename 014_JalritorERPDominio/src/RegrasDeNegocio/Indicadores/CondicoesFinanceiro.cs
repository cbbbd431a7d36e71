/*
 * Defines the filter conditions available to financial, invoice and order indicators, labelled in
 * Portuguese through DescriptionAttribute. Every enum starts at 1 and none has a 0 member. The
 * same concept often carries a different number in each enum; for example, Cliente is 7 for
 * invoices and 5 for orders, so values cannot be carried from one enum to another.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Indicadores
{
    public enum CondicoesFinanceiro
    {
        [Description("Empresa")]
        Empresa = 1,
        [Description("Centros de Custo")]
        CentrosdeCusto = 2,
        [Description("Plano de Contas")]
        PlanoContas = 3,
        /// <summary>
        /// The PlanoContas_ members follow the order of ComposicaoFinanceiro but not with one fixed
        /// offset: Despesas 1 through OutrasReceitas 7 map to 4 through 10 (add 3), ValorNumerico
        /// has no counterpart, and ReceitaFinanceira 9 and ReceitaInvestimentos 10 map to 11 and 12
        /// (add 2).
        /// </summary>
        [Description("Plano de Contas (Despesas)")]
        PlanoContas_Despesas = 4,
        [Description("Plano de Contas (Custos Fixos)")]
        PlanoContas_CustosFixos = 5,
        [Description("Plano de Contas (Custos Variáveis)")]
        PlanoContas_CustosVariaveis = 6,
        [Description("Plano de Contas (Custos Financeiros)")]
        PlanoContas_CustosFinanceiros = 7,
        [Description("Plano de Contas (Investimentos)")]
        PlanoContas_Investimentos = 8,
        [Description("Plano de Contas (Receitas)")]
        PlanoContas_Receitas = 9,
        [Description("Plano de Contas (Outras Receitas)")]
        PlanoContas_OutrasReceitas = 10,
        [Description("Plano de Contas (Receita Financeira)")]
        PlanoContas_ReceitaFinanceira = 11,
        [Description("Plano de Contas (Receita Investimentos)")]
        PlanoContas_ReceitaInvestimentos = 12,
        [Description("Plano de Contas (Agrupamento Financeiro)")]
        PlanoContas_AgrupamentoFinanceiro = 13
    }

    public enum CondicoesNotas
    {
        [Description("Empresa")]
        Empresa = 1,
        [Description("Natureza de Operação")]
        NaturezaOperacao = 2,
        [Description("Naturezas que são Venda de Mercadorias")]
        VendaMercadorias = 3,
        [Description("Naturezas que são Compra de Mercadorias")]
        CompraMercadorias = 4,
        [Description("Naturezas que são Devolução de Mercadorias")]
        DevolucaoNotaOrigem = 5,
        [Description("Naturezas que são Prestação de Serviços")]
        PrestacaoServicos = 6,
        /// <summary>
        /// AquisicaoServicos is declared among the service natures but numbered 17, one past
        /// GrupoSimilaridade, so the values run 1 to 17 with no gap or duplicate even though
        /// declaration order differs from numeric order.
        /// </summary>
        [Description("Naturezas que são Aquisição de Serviços")]
        AquisicaoServicos = 17,
        [Description("Cliente")]
        Cliente = 7,
        [Description("Cidade")]
        Cidade = 8,
        [Description("Estado")]
        Estado = 9,
        [Description("Vendedor")]
        Vendedor = 10,
        [Description("Produto")]
        Produto = 11,
        [Description("Grupo de Produto")]
        Grupo = 12,
        [Description("Categoria")]
        Categoria = 13,
        [Description("Centros de Custo")]
        CentrosdeCusto = 14,
        [Description("Marca de Produto")]
        Marca = 15,
        [Description("Grupo de Similaridade")]
        GrupoSimilaridade = 16
    }

    /// <summary>
    /// Order conditions run 1 to 16; they add VendedorAuxiliar, TipoPedido and StatusPedido and
    /// drop the devolution, service and cost-centre conditions that invoices have.
    /// </summary>
    public enum CondicoesPedidos
    {
        [Description("Empresa")]
        Empresa = 1,
        [Description("Natureza de Operação")]
        NaturezaOperacao = 2,
        [Description("Naturezas que são Venda de Mercadorias")]
        VendaMercadorias = 3,
        [Description("Naturezas que são Compra de Mercadorias")]
        CompraMercadorias = 4,
        [Description("Cliente")]
        Cliente = 5,
        [Description("Cidade")]
        Cidade = 6,
        [Description("Estado")]
        Estado = 7,
        [Description("Vendedor")]
        Vendedor = 8,
        [Description("Vendedor Auxiliar")]
        VendedorAuxiliar = 9,
        [Description("Produto")]
        Produto = 10,
        [Description("Grupo de Produto")]
        Grupo = 11,
        [Description("Categoria")]
        Categoria = 12,
        [Description("Marca de Produto")]
        Marca = 13,
        [Description("Tipo Pedido")]
        TipoPedido = 14,
        [Description("Status Pedido")]
        StatusPedido = 15,
        [Description("Grupo de Similaridade")]
        GrupoSimilaridade = 16
    }
}
