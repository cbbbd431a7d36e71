/*
 * Carries one product fiscal category link of a rule. Gravar copies only the category key and the
 * rule reference or key, and ignores Descricao.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasPisCofins.ProdutosCategoriaFiscal.Entidades
{
    public class MV_ProdutosCategoriaFiscalRegrasPisCofins
    {
        public int Cod { get; set; }
        public int CodRegrasPisCofins { get; set; }
        public int CodProdutosCategoriaFiscal { get; set; }
        public string Descricao { get; set; }


        internal TAB_RegrasPisCofins TAB_RegrasPisCofins { get; set; }
    }
}
