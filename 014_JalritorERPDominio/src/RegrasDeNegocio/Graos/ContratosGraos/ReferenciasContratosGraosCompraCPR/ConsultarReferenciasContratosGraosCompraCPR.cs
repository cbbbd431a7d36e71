/*
 * Builds a deferred query over grain-contract references to CPR contracts, joined to each CPR
 * contract and, when one exists, its client, and projected into flat rows. CarregarDados narrows
 * the rows by the filter's contract code, then orders them by the requested column and direction.
 * It returns the query without running it. The query belongs to the context held by the instance,
 * so that context must stay alive until the caller enumerates the result.
 */
using LinqKit;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.ContratosGraos.ReferenciasContratosGraosCompraCPR.Entidades;
using System.Linq;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Linq.Expressions;
using System.Web.UI.WebControls;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.ContratosGraos.ReferenciasContratosGraosCompraCPR
{
    public class ConsultarReferenciasContratosGraosCompraCPR
    {
        DataBaseEntities db;

        /// <summary>
        /// Uses the given context so the query shares one unit of work with the caller, or creates
        /// its own when db is null.
        /// </summary>
        public ConsultarReferenciasContratosGraosCompraCPR(DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }

        public IQueryable<MV_ContratosGraosReferenciasContratosGraosCPR> CarregarDados(FiltrosReferenciasContratosGraosCompraCPR filtros)
        {

            var entity = from refe in db.TAB_ContratosGraosReferenciasContratosGraosCPR
                         join cpr in db.TAB_ContratosGraosCPR on refe.CodContratosGraosCPR equals cpr.Cod
                         join cli in db.TAB_Clientes on cpr.CodClientes equals cli.Cod into fiscal
                         from cli in fiscal.DefaultIfEmpty()
                         select new MV_ContratosGraosReferenciasContratosGraosCPR
                         {
                             Cod = refe.Cod,
                             CodContratosGraos = refe.CodContratosGraos ?? 0,
                             CodContratosGraosCPR = cpr.Cod,
                             CodClientes = cpr.CodClientes ?? 0,
                             Cliente = cli.Descricao,
                             Quantidade = cpr.Quantidade ?? 0,
                             Preco = cpr.ValorSaca ?? (Decimal)0,
                         };
            // Starts from an always-true predicate so filters can be added conditionally. A
            // CodContratosGraos of 0 or less adds no filter, and every reference is returned.
            var predicate = PredicateBuilder.True<MV_ContratosGraosReferenciasContratosGraosCPR>();
            if (filtros.CodContratosGraos > 0) predicate = predicate.And(x => x.CodContratosGraos == filtros.CodContratosGraos);
            // Expand inlines the combined expression so the query provider can translate it.
            entity = entity.Where(predicate.Expand());

            var ordem = "";
            var direcaoOrdem = SortDirection.Descending;

            if (!string.IsNullOrEmpty(filtros.Ordem)) ordem = filtros.Ordem;
            if (filtros.DirecaoOrdem.HasValue) direcaoOrdem = filtros.DirecaoOrdem.Value;

            // An empty or unrecognized Ordem, such as "Cliente", falls to the default: descending
            // by CodContratosGraosCPR, with DirecaoOrdem ignored. With Ordem "Preco" and no
            // direction, rows sort by Preco descending.
            switch (ordem)
            {
                case "CodContratosGraosCPR": if (direcaoOrdem == SortDirection.Ascending) entity = entity.OrderBy(x => x.CodContratosGraosCPR); else entity = entity.OrderByDescending(x => x.CodContratosGraosCPR); break;
                case "CodClientes": if (direcaoOrdem == SortDirection.Ascending) entity = entity.OrderBy(x => x.CodClientes); else entity = entity.OrderByDescending(x => x.CodClientes); break;
                case "Quantidade": if (direcaoOrdem == SortDirection.Ascending) entity = entity.OrderBy(x => x.Quantidade); else entity = entity.OrderByDescending(x => x.Quantidade); break;
                case "Preco": if (direcaoOrdem == SortDirection.Ascending) entity = entity.OrderBy(x => x.Preco); else entity = entity.OrderByDescending(x => x.Preco); break;
                default: entity = entity.OrderByDescending(x => x.CodContratosGraosCPR); break;
            }

            return entity;
        }
    }
}
