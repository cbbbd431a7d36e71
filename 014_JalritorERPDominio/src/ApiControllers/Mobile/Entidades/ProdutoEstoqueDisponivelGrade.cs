namespace Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades
{
    /// <summary>
    /// A product's available stock in a company for one grid cell or lot (Grade).
    /// </summary>
    public class ProdutoEstoqueDisponivelGrade
    {
        public int CodProduto { get; set; }
        public int CodEmpresa { get; set; }
        public double EstoqueDisponivel { get; set; }
        public string Grade { get; set; }
    }
}
