/*
 * Builds a query that turns each row of the map-summary rate table into an MV_MapaResumoAliquota
 * and sorts it by Cod. The query is returned as an IQueryable that has not run yet, so callers can
 * add filters or paging before it runs against the database. The data context is the one passed
 * in, or a new one when none is given.
 */
using System.Linq;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.MapaResumo.Aliquotas.Entidades;
using System.Data.Entity.SqlServer;
using System.Web.UI.WebControls;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.MapaResumo.Aliquotas
{
    public class ConsultarAliquotas
    {

        DataBaseEntities db;

        public ConsultarAliquotas(DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }

        public IQueryable<MV_MapaResumoAliquota> CarregarDados(string ordem = "", SortDirection direcaoOrdem = SortDirection.Descending)
        {
            // The Select is part of the IQueryable, so the projection is translated into the SQL
            // query and is not applied to rows already in memory.
            var dadosQuery = db.paf_TAB_MapaResumoAliquotas.Select(aliq => new MV_MapaResumoAliquota()
            {
                Cod = aliq.Cod,
                CodMapaResumo = aliq.CodMapaResumo,
                PosicaoAliquotaECF = aliq.PosicaoAliquotaECF,
                AliquotaPercentual = aliq.AliquotaPercentual,
                ValorVendido = aliq.ValorVendido,
                AliquotaICMS = aliq.AliquotaICMS
            });

            switch (ordem)
            {
                default:
                    dadosQuery = dadosQuery.OrderBy(x => x.Cod);
                    break;
            }

            return dadosQuery;
        }
    }
}
