/*
 * Builds a deferred query over stored ICMS calculation adjustments, projected into view models,
 * with optional filters combined through LinqKit's PredicateBuilder.
 */
using LinqKit;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.ApuracaoICMS.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.ApuracaoICMS
{
    public class ConsultarApuracaoICMSAjustes
    {
        private DataBaseEntities _db;

        public ConsultarApuracaoICMSAjustes(DataBaseEntities db = null)
        {
            if (db != null) { _db = db; } else { _db = new DataBaseEntities(); }
        }

        public IQueryable<MV_ApuracaoICMSAjustes> CarregarDados(FiltrosApuracaoICMSAjustes filtros)
        {
            // A null ValorAjuste in the database comes back as 0.
            var query = _db.TAB_ICMApuracaoAjustes.Select(a => new MV_ApuracaoICMSAjustes
            {
                Cod = a.Cod,
                CodICMApuracao = a.CodICMApuracao,
                CodigoAjuste = a.CodigoAjuste,
                DescricaoAjuste = a.DescricaoAjuste,
                ValorAjuste = (decimal?)a.ValorAjuste ?? 0,
                TipoAjuste = a.TipoAjuste,
                AjusteManual = a.AjusteManual
            });

            // An always-true start means that with no filter set every row is returned; a
            // CodICMApuracao of zero or less and a null AjusteManual are both skipped.
            var predicado = PredicateBuilder.True<MV_ApuracaoICMSAjustes>();

            if (filtros.CodICMApuracao > 0)
            {
                predicado = predicado.And(x => x.CodICMApuracao == filtros.CodICMApuracao);
            }

            if (filtros.AjusteManual.HasValue)
            {
                predicado = predicado.And(x => x.AjusteManual == filtros.AjusteManual);
            }

            // AsExpandable lets LinqKit inline the combined predicate for Entity Framework;
            // nothing runs until the caller enumerates the result, so _db must still be open then.
            query = query.AsExpandable().Where(predicado);

            return query;
        }
    }
}
