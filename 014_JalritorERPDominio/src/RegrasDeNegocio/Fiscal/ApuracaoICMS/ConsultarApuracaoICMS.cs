/*
 * Builds a deferred, filterable query over ICMS apuração rows. Each TAB_ICMApuracao row is
 * projected into an MV_ApuracaoICMS view model, and then optional company and year-month filters
 * are ANDed on through a LinqKit predicate. Nothing runs against the database until the caller
 * enumerates the returned IQueryable, so the context held by the class must still be usable at
 * that point.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.ApuracaoICMS.Entidades;
using Jalritor.Util;
using LinqKit;
using System.Data.SqlClient;
using System.Linq;
using System.Linq.Expressions;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.ApuracaoICMS
{
    public class ConsultarApuracaoICMS
    {
        private DataBaseEntities _db;

        /// <summary>
        /// When no context is passed, the class creates and keeps its own; passing one lets this
        /// query share a context with other operations.
        /// </summary>
        public ConsultarApuracaoICMS(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public IQueryable<MV_ApuracaoICMS> CarregarDados(FiltrosApuracaoICMS filtros)
        {
            // The projection turns a null ValorSaldoDevedorTransportar into 0, while every other
            // value is copied as stored.
            var query = _db.TAB_ICMApuracao.Select(a => new MV_ApuracaoICMS
            {
                Cod = a.Cod,
                CodEmpresas = a.CodEmpresas,
                AnoMes = a.AnoMes,
                ValorAjustesCreditos = a.ValorAjustesCreditos,
                ValorAjustesDebitos = a.ValorAjustesDebitos,
                ValorEstornosCreditos = a.ValorEstornosCreditos,
                ValorEstornosDebitos = a.ValorEstornosDebitos,
                ValorIcmsRecolher = a.ValorIcmsRecolher,
                ValorSaldoCredorAnterior = a.ValorSaldoCredorAnterior,
                ValorSaldoDevedorApurado = a.ValorSaldoDevedorApurado,
                ValorTotalAjustesCreditos = a.ValorTotalAjustesCreditos,
                ValorTotalAjustesDebitos = a.ValorTotalAjutesDebitos,
                ValorTotalCreditos = a.ValorTotalCreditos,
                ValorTotalDebitos = a.ValorTotalDebitos,
                ValorTotalDeducoes = a.ValorTotalDeducoes,
                ValorSaldoCredorTransportar = a.ValorSaldoCredorTransportar,
                ValorSaldoDevedorTransportar = a.ValorSaldoDevedorTransportar ?? 0,
                ValorDebitoExtraApuracao = a.ValorDebitoExtraApuracao,
            });

            // Starts from an always-true predicate so each filter can be ANDed onto it; with no
            // filter set, every row is returned.
            var where = PredicateBuilder.True<MV_ApuracaoICMS>();

            // A value of zero or less means no filter, so CodEmpresas 0 lists all companies.
            if (filtros.CodEmpresas > 0)
                where = where.And(x => x.CodEmpresas == filtros.CodEmpresas);

            if (filtros.AnoMes > 0)
                where = where.And(x => x.AnoMes == filtros.AnoMes);

            // AsExpandable lets LinqKit expand the combined predicate so the provider can
            // translate it to SQL.
            query = query.AsExpandable().Where(where);

            return query;
        }
    }
}
