/*
 * Reads the client situations linked to one price-table assignment rule. It returns a query that
 * joins the link rows to the situation table, keeps those of the given rule, and orders them by
 * link key. Each row is projected into the model class with the situation's description. Nothing
 * runs against the database until the caller enumerates the query, so the context must still be
 * alive then.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasAtribuicaoTabelas.Situacao.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasAtribuicaoTabelas.Situacao
{
    public class ConsultarRegrasAtribuicaoTabelasPrecoSituacao
    {
        private DataBaseEntities _db;

        public ConsultarRegrasAtribuicaoTabelasPrecoSituacao(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }


        /// <summary>
        /// Returns an empty sequence, not null, when the rule has no links. Because the result is
        /// IQueryable, callers can add filters or paging that become part of the same SQL.
        /// </summary>
        public IQueryable<MV_RegrasAtribuicaoTabelasPrecoSituacao> CarregarDadosSituacao(int codRegras)
        {
            // The inner join drops any link whose CodClientesSituacao has no matching situation
            // row.
            IQueryable<MV_RegrasAtribuicaoTabelasPrecoSituacao> where = (from reSit in _db.TAB_RegrasAtribuicaoTabelasPrecoSituacao
                                                                         join sit in _db.TAB_ClientesSituacao
                                                                         on reSit.CodClientesSituacao equals sit.Cod
                                                                         where reSit.CodRegrasAtribuicaoTabelasPreco == codRegras
                                                                         orderby reSit.Cod
                                                                         select new MV_RegrasAtribuicaoTabelasPrecoSituacao
                                                                         {
                                                                             // CodRegrasAtribuicaoTabelasPreco is not filled here
                                                                             // and stays 0 in every result. The rule entity stays
                                                                             // null.
                                                                             Cod = reSit.Cod,
                                                                             CodClientesSituacao = sit.Cod,
                                                                             Descricao = sit.Descricao,

                                                                         });

            return where;
        }



    }
}
