/*
 * Holds one link between a price-table assignment rule and a client situation. It is used as the
 * query result and as input for saving.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasAtribuicaoTabelas.Situacao.Entidades
{
    public class MV_RegrasAtribuicaoTabelasPrecoSituacao
    {
        public int Cod { get; set; }
        public int CodClientesSituacao { get; set; }
        public int CodRegrasAtribuicaoTabelasPreco { get; set; }
        public string Descricao { get; set; }

        internal TAB_RegrasAtribuicaoTabelasPreco TAB_RegrasAtribuicaoTabelasPreco { get; set; }
    }
}
