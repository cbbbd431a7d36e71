namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Indicadores.Entidades.Vinculos
{
    /// <summary>
    /// Which tables an order indicator's query has to join, set from its conditions and from
    /// the custom filters on screen.
    /// </summary>
    public class MV_VinculosPedidos
    {
        public bool VincularPedidosItens { get; set; }
        public bool VincularProdutos { get; set; }
        public bool VincularProdutosMarca { get; set; }
        public bool VincularProdutosGrupo { get; set; }
        public bool VincularProdutosCategoria { get; set; }
        public bool VincularProdutosFornecedores { get; set; }
        public bool VincularProdutosEstoque { get; set; }
        public bool VincularGrupoSimilaridade { get; set; }
        public bool VincularClientes { get; set; }
        public bool VincularEstado { get; set; }
        public bool VincularVendedor { get; set; }
        public bool VincularTipoNatureza { get; set; }
        public bool VincularCentroDeCusto { get; set; }
        public bool VincularFinanceiroBancosCaixa { get; set; }
        public bool VincularReceitaAgronomica { get; set; }
    }
}
