/*
 * Carries one fiscal-activity link. The query fills Cod, CodClientesAtividadeFiscal and Descricao;
 * Gravar reads the activity code plus either the internal rule entity or
 * CodRegrasAtribuicaoTabelasPreco.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasAtribuicaoTabelas.AtividadeFiscal.Entidades
{
    public class MV_RegrasAtribuicaoTabelasPrecoAtividadeFiscal
    {
        public int Cod { get; set; }
        public int CodClientesAtividadeFiscal { get; set; }
        public int CodRegrasAtribuicaoTabelasPreco { get; set; }
        public string Descricao { get; set; }
        internal TAB_RegrasAtribuicaoTabelasPreco TAB_RegrasAtribuicaoTabelasPreco { get; set; }
    }
}
