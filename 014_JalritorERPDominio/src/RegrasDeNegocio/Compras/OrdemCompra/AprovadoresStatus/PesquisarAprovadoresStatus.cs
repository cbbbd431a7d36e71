/*
 * Reads approver-status rows in two ways. It can fetch one row by key, failing with a
 * business-rule exception when the row is absent. It can also list all active rows of a purchase
 * order, joined to their approver configuration.
 */
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.OrdemCompra.AprovadoresStatus.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.OrdemCompra.AprovadoresStatus
{
    public class PesquisarAprovadoresStatus
    {
        private DataBaseEntities _db;

        public PesquisarAprovadoresStatus(DataBaseEntities db = null)
        {
            if (db != null) _db = db;
            else _db = new DataBaseEntities();
        }

        /// <summary>
        /// Retorna as alçadas de liberação
        /// </summary>
        /// <param name="cod">Código do registro</param>
        /// <returns></returns>
        public TAB_OrdemCompraAprovadoresStatus Pesquisar(int cod)
        {
            var alcadaLiberacao = _db.TAB_OrdemCompraAprovadoresStatus.Find(cod);

            if (alcadaLiberacao == null)
                throw new RegraDeNegocioException("Aprovador de liberação não encontrado!");

            return alcadaLiberacao;
        }

        /// <summary>
        /// Listar aprovadores liberação por ordem de compra.
        /// </summary>
        /// <param name="codOrdemCompras">Código da ordem de compra</param>
        /// <returns></returns>
        public IQueryable<MV_AprovadoresStatus> RetornaAprovadoresOrdemCompra(int codOrdemCompras)
        {
            // Inner join: a status row whose CodGruposAprovacoesFaixasValoresAprovadores has no
            // matching approver row is left out, and inactive rows are filtered away.
            var query =
                from al in _db.TAB_OrdemCompraAprovadoresStatus
                join fva in _db.TAB_GruposAprovacoesFaixasValoresAprovadores on al.CodGruposAprovacoesFaixasValoresAprovadores equals fva.Cod
                where al.CodOrdemCompras == codOrdemCompras && al.Ativo
                select new MV_AprovadoresStatus()
                {
                    // Only these fields are filled. Aprovador, Email, DataAprovacao and Ativo keep
                    // their defaults, so DataAprovacaoGrid yields an empty string for these
                    // results.
                    Cod = al.Cod,
                    CodOrdemCompras = al.CodOrdemCompras,
                    CodGruposAprovacoesFaixasValoresAprovadores = al.CodGruposAprovacoesFaixasValoresAprovadores,
                    CodUsuariosAprovadores = fva.CodUsuariosAprovadores,
                    NivelUsuariosAprovadores = fva.NivelUsuariosAprovadores,
                    StatusLiberacao = al.StatusLiberacao,
                    Motivo = al.Motivo
                };

            // The query is returned unexecuted, so callers can add filters or ordering that run in
            // the database. The context must still be alive when the query is enumerated.
            return query;
        }
    }
}
