/*
 * Numbers the screens that a report built in the report generator can be attached to, each with a
 * Portuguese Description label for display. The values run from 0 to 19 without gaps.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel;

    public enum GeradorRelatoriosTelaMenu
    {
        /// <summary>
        /// No screen: the search choice that keeps every report (the screens start at 1).
        /// </summary>
        [Description("Todos")]
        Todos = 0,
        /// <summary>
        /// Screen codes are matched by number, so renumbering or reordering existing values would
        /// make any integer already held elsewhere point to a different screen. New screens belong
        /// after 19.
        /// </summary>
        [Description("Impressão Pedidos")]
        Pedido = 1,
        [Description("Impressão Pré-Vendas")]
        PreVenda = 2,
        [Description("Impressão Produções")]
        Producao = 3,
        [Description("Impressão Ordens de Serviços ")]
        OrdemServico = 4,
        [Description("Consulta de Títulos - Endosso Título")]
        Endosso = 5,
        /// <summary>
        /// The expedition screens are spread over 6, 13, 16, 17, 18 and 19, so code that needs all
        /// of them cannot test a single contiguous range.
        /// </summary>
        [Description("Impressão Expedição - Notas")]
        ExpedicaoNota = 6,
        [Description("Consulta de Títulos - Financeiro")]
        ConsultaTitulosFinanceiro = 7,
        [Description("Impressão Romaneio")]
        Romaneios = 8,
        [Description("Consulta de Pedidos")]
        ConsultaPedidos = 9,
        [Description("Cadastro de Clientes - Ficha Cadastral")]
        CadastroClientes = 10,
        [Description("Consulta/Emissão de Notas")]
        ConsultaEmissao = 11,
        [Description("Impressao Comex - Produtos")]
        ImpressaoComexProdutos = 12,
        [Description("Impressão Expedição - Pedidos")]
        ExpedicaoPedido = 13,
        [Description("Consulta Atividades CRM")]
        ConsultaAtividadesCRM = 14,
        [Description("Impressão Atividades CRM")]
        ImpressaoAtividadesCRM = 15,
        [Description("Impressão Expedição - Notas Selecionadas")]
        ExpedicaoNotasSelecionadas = 16,
        [Description("Impressão Expedição - Pedidos Selecionados")]
        ExpedicaoPedidosSelecionados = 17,
        [Description("Impressão Expedição - Itens")]
        ExpedicaoItens = 18,
        [Description("Impressão Expedição - Itens Selecionados")]
        ExpedicaoItensSelecionadas = 19
    }
}
