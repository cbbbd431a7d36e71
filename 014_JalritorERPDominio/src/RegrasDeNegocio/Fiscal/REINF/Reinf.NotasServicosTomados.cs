/*
 * Loads service notes for REINF and returns them as MV_NotasServicos rows. A query over note items
 * joined to products gives each note its service type and income nature codes. The main query
 * joins notes to clients and operation natures, and a LinqKit predicate then narrows it by company
 * and note codes before it is sorted and run.
 */
using LinqKit;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.REINF.Entidades;
using System;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.REINF
{
    public partial class Reinf
    {
        #region Métodos para Recuperação de Notas

        /// <summary>
        /// Método para recuperar as notas de tomados
        /// </summary>
        private List<MV_NotasServicos> RetornaNotasServicosTomados(Filtros filtros)
        {
            // This stays an unexecuted IQueryable that is built into the main query as correlated
            // subqueries. The int? casts give both join keys the same type.
            var queryItens = _db.TAB_NotasItens.Join(_db.TAB_Produtos, it => (int?)it.CodProdutos, prod => (int?)prod.Cod, (it, prod) => new
            {
                CodNotas = (int?)it.CodNotas,
                CodigoTipoServicoREINF = prod.CodigoTipoServicoEFDReinf,
                it.CodigoNaturezaRendimento
            });

            // These are inner joins, so a note with no matching client or operation nature is
            // dropped.
            var query = from nt in _db.TAB_Notas
                        join cli in _db.TAB_Clientes on nt.CodClientes equals cli.Cod
                        join nat in _db.TAB_NaturezaOperacao on nt.CodNaturezaOperacao equals nat.Cod
                        select new MV_NotasServicos
                        {
                            // Null amounts become 0. AliquotaINSS is 3.50 only when the client
                            // flag equals 1 and 11.00 otherwise, null included. Both item codes
                            // take the note's first item with no ordering, so with no items the
                            // service type is 0 while the income nature stays null.
                            CodNotas = nt.Cod,
                            CodEmpresas = nt.CodEmpresas,
                            Cliente = cli.Descricao,
                            CNPJ = cli.CNPJ,
                            Serie = nt.Serie,
                            NumeroNota = nt.NumeroNota,
                            DataEmissao = nt.DataEmissao,
                            ValorContabil = nt.ValorContabil ?? 0,
                            BaseCalculoINSS = nt.BaseCalculoINSS ?? 0,
                            ValorINSS = nt.ValorINSS ?? 0,
                            Tipo = nt.Tipo,
                            AliquotaINSS = (cli.ContribuinteContribuicaoPrevidenciaria == (int?)1 ? 3.50m : 11.00m),
                            CodigoTipoServicoEFDReinf = queryItens.Where(x => x.CodNotas == (int?)nt.Cod).Select(x => x.CodigoTipoServicoREINF).FirstOrDefault() ?? 0,
                            CodigoNaturezaRendimento = queryItens.Where(x => x.CodNotas == (int?)nt.Cod).Select(x => x.CodigoNaturezaRendimento).FirstOrDefault(),
                            ValorBaseCSLL = nt.BaseCalculoCSLL ?? 0,
                            ValorCSLL = nt.ValorCSLL ?? 0,
                            ValorBaseIRRF = nt.BaseCalculoIRRF ?? 0,
                            ValorIRRF = nt.ValorIRF ?? 0,
                            ValorBaseCOFINS = nt.BaseCalculoCOFINSRetencao ?? 0,
                            ValorCOFINS = nt.ValorCOFINSRetencao ?? 0,
                            ValorBasePIS = nt.BaseCalculoPISRetencao ?? 0,
                            ValorPIS = nt.ValorPISRetencao ?? 0
                        };


            // Starting from True means that when both filter lists are empty, every note is kept.
            var predicate = PredicateBuilder.True<MV_NotasServicos>();
            // CodEmpresas and CodigosNotas must not be null, since Count is read directly.
            if (filtros.CodEmpresas.Count > 0)
                predicate = predicate.And(x => filtros.CodEmpresas.Contains(x.CodEmpresas));

            if (filtros.CodigosNotas.Count > 0)
                predicate = predicate.And(x => filtros.CodigosNotas.Contains(x.CodNotas));

            // AsExpandable lets LinqKit expand the combined predicate so the provider can
            // translate it. Ties on emission date are ordered by note number.
            query = query.AsExpandable().Where(predicate).OrderBy(x => x.DataEmissao).ThenBy(x => x.NumeroNota);

            // ToList runs the whole composed query at once.
            return query.ToList();
        }
        #endregion
    }
}
