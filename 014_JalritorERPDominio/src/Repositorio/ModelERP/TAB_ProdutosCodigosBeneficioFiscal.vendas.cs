/*
 * Adds the CodigoBeneficioFiscal and UF text columns to the partial class.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ProdutosCodigosBeneficioFiscal
    {
        public string CodigoBeneficioFiscal { get; set; }
        public string UF { get; set; }
    }
}
