/*
 * Builds a deferred query listing the link rows of agro_TAB_AtividadesTalhoes for one activity
 * code, joined to agro_TAB_Talhoes to add each row's Descricao. The caller can pass a
 * DataBaseEntities context to share it with other operations; otherwise the class creates its own.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Agro.AtividadesTalhoes.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Agro.AtividadesTalhoes
{
    public class ConsultarAtividadesTalhoes
    {
        DataBaseEntities _db;

        public ConsultarAtividadesTalhoes(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;

        }

        /// <summary>
        /// Nothing runs until the caller enumerates the result. The inner join drops link rows that
        /// have no matching Talhoes row. Rows come back in link Cod order, and the projection never
        /// sets CodAtividades or Cod, so they stay null and 0.
        /// </summary>
        public IQueryable<MV_AtividadesTalhoes> CarregarDadosAtividadesTalhoes(int codAtividades)
        {
            var query = (from atl in _db.agro_TAB_AtividadesTalhoes
                         join tal in _db.agro_TAB_Talhoes on atl.CodTalhoes equals tal.Cod
                         where atl.CodAtividades == codAtividades
                         orderby atl.Cod
                         select new MV_AtividadesTalhoes
                         {
                             CodAtividadesTalhoes = atl.Cod,
                             CodTalhoes = atl.CodTalhoes,
                             Area = atl.Area,
                             Descricao = tal.Descricao
                         });

            return query;
        }
    }
}
