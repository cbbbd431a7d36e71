/*
 * Row shape for the origin per company list, giving product and company names next to their codes.
 */
using Jalritor.Impostos;
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.OrigemEmpresa.Entidades
{
    public class MV_OrigemEmpresa
    {
        public MV_OrigemEmpresa() { }
        public int Cod { get; set; }
        public int CodProdutos { get; set; }
        public string Produto { get; set; }
        public int CodEmpresas { get; set; }
        public string Empresa { get; set; }
        public int Origem { get; set; }
        public string DescricaoOrigem 
        {
            get
            {
                // Turns the stored number into an OrigemProduto value and returns its description.
                // It runs in memory, so queries cannot sort or filter on it.
                return EnumHelper.RetornaDescricaoDoEnumerado(EnumHelper.RetornaEnum<OrigemProduto>(this.Origem), true);
            }
        }
    }
}
