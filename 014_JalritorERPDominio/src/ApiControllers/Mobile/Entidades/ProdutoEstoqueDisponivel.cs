namespace Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades
{
    /// <summary>
    /// A product's available stock in a company as the mobile app reads it, with the company's own
    /// stock (stock type 1) and where it is kept.
    /// </summary>
    public class ProdutoEstoqueDisponivel
    {
        public int CodProduto { get; set; }
        public int CodEmpresa { get; set; }
        public int CodProdutosGrupos { get; set; }
        public bool Ativo { get; set; }
        public double EstoqueDisponivel { get; set; }
        public double EstoqueProprio { get; set; }
        public string LocalEstoqueProprio { get; set; }
    }
}
