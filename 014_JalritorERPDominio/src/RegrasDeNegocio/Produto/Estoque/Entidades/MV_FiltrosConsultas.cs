/*
 * Groups the options for a stock availability query: company codes as one text value, product and
 * group alias strings, codes for service orders, order items and pre-sales, a formula, a mobile
 * flag and the stock type. The alias fields are named like the alias parameters of the
 * EstoqueDisponivel SQL builders.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque.Entidades
{
    public class MV_FiltrosConsultas
    {
        public string AliasGrupo { get; set; }
        public string AliasProduto { get; set; }
        public string CodEmpresas { get; set; }
        public string CodOrdensServicosNewEX { get; set; }
        public string CodPedidosItensEX { get; set; }
        public string CodPreVendaEX { get; set; }
        public bool DesconsiderarEmpresasConfiguradorGeral { get; set; }
        public string Formula { get; set; }
        public bool Mobile { get; set; }
        public bool RemoveParentesesCodEmpresasEstoqueAtual { get; set; }
        public int TipoEstoque { get; set; }
    }
}
