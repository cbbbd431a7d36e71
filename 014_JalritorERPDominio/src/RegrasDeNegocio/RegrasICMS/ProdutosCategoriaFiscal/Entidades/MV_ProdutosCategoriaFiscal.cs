/*
 * Carries one fiscal category linked to an ICMS rule, separating the link key Cod from the
 * category key.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS.ProdutosCategoriaFiscal.Entidades
{
    public class MV_ProdutosCategoriaFiscal
    {
        public int Cod { get; set; }
        public int CodRegrasICMS { get; set; }
        public int CodProdutosCategoriaFiscal { get; set; }
        public string Descricao { get; set; }

        internal TAB_RegrasICMS TAB_RegrasICMS { get; set; }
    }
}
