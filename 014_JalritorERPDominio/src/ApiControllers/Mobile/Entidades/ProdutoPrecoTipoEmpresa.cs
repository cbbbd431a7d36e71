namespace Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades
{
    /// <summary>
    /// A price table a company may use, as the mobile app reads it.
    /// </summary>
    public class ProdutoPrecoTipoEmpresa
    {
        public int Cod { get; set; }
        public int CodEmpresa { get; set; }
        public int CodProdutoPrecoTipo { get; set; }
    }
}
