/*
 * Builds a deferred query that lists the natureza de operação links of one PIS/COFINS rule. Each
 * link is joined to its natureza record and sorted by natureza code. The context is either passed
 * in by the caller or created here, so callers that share one context also see its pending tracked
 * changes.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.Linq;
using System.Transactions;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasPisCofins.NaturezaOperacao
{
    public class ConsultarRegrasPisCofinsNaturezaOperacao
    {
        private DataBaseEntities _db;

        /// <summary>
        /// When no context is passed, this instance creates its own DataBaseEntities and keeps it.
        /// </summary>
        public ConsultarRegrasPisCofinsNaturezaOperacao(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// Carrega dados da natureza por regras pis e cofins
        /// </summary>
        /// <param name="codRegrasPisCofins"></param>
        /// <returns></returns>
        public IQueryable<Entidades.MV_NaturezasOperacaoRegrasPisCofins> CarregarDadosNatureza(int codRegrasPisCofins)
        {
            // Nothing runs here; the query executes against _db when the caller enumerates it, so
            // the context must still be alive then. The inner join drops link rows whose natureza
            // code has no match.
            var query = from reNat in _db.TAB_RegrasPisCofinsNaturezaOperacao
                        join nat in _db.TAB_NaturezaOperacao on reNat.CodNaturezaOperacao equals nat.Cod
                        where reNat.CodRegrasPisCofins == codRegrasPisCofins
                        orderby nat.Cod
                        select new Entidades.MV_NaturezasOperacaoRegrasPisCofins
                        {
                            Cod = reNat.Cod,
                            CodRegrasPisCofins = reNat.TAB_RegrasPisCofins.Cod,
                            CodNaturezaOperacao = nat.Cod,
                            Descricao = nat.Cod + " - " + nat.Descricao,
                        };

            return query;
        }
    }
}
