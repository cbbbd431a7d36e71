/*
 * Input for saving an origin per company record. Edit set to true makes GravarOrigemEmpresa update
 * the row with this Cod instead of inserting a new one.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.OrigemEmpresa.Entidades
{
    public class OrigemEmpresa
    {
        #region Construtor
        public OrigemEmpresa() { }
        #endregion
        public int Cod { get; set; }
        public int CodProdutos { get; set; }
        public int CodEmpresas { get; set; }
        public byte Origem { get; set; }
        public bool Edit { get; set; }
    }
}
