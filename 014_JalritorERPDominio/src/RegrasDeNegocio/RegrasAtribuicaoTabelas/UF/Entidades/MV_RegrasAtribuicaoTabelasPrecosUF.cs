/*
 * Carries one state entry of a price-table rule between the query and save code. When the internal
 * rule reference is set, saving uses it in place of the rule key.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasAtribuicaoTabelas.UF.Entidades
{
    public class MV_RegrasAtribuicaoTabelasPrecosUF
    {
        public int Cod { get; set; }
        public string Estado { get; set; }
        public int CodRegrasAtribuicaoTabelasPreco { get; set; }
        internal Repositorio.ModelERP.TAB_RegrasAtribuicaoTabelasPreco TAB_RegrasAtribuicaoTabelasPreco { get; set; }
    }
}
