/*
 * Builds the note queries used by the REINF routines, both reading from the shared `_db` context
 * and taking the same `Filtros` object. `RetornaNotas` joins financial bank and cash entries to
 * notes and their operation nature, then returns a deferred, ordered query.
 * `RetornaValoresComercializacao` takes notes that have items, attaches the company CNPJ, and
 * loads the rows into memory. It then totals the accounting, Funrural and Senar values into a
 * single CNPJ-level row. Both methods narrow results only by the company and note code lists that
 * are non-empty.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Data;
using LinqKit;

using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.REINF.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.REINF
{
    public partial class Reinf
    {
        
        /// <summary>
        /// Retorno Notas
        /// </summary>
        /// <param name="filtros">Objeto Filtros</param>
        private IQueryable<MV_NotasServicos> RetornaNotas(Filtros filtros)
        {
            // Inner join, so notes without a financial entry drop out, and a note with several
            // entries yields one row per entry.
            var query = from bc in _db.TAB_FinanceiroBancosCaixa
                        join nt in _db.TAB_Notas on bc.CodNotas equals nt.Cod
                        select new
                        {
                            bc,
                            nt
                        };

            // Inner join on operation nature, so a note whose nature code has no match is
            // excluded.
            var query1 = from h in query
                         join nat in _db.TAB_NaturezaOperacao on h.nt.CodNaturezaOperacao equals nat.Cod
                         select new MV_NotasServicos
                         {
                             CodNotas = h.nt.Cod,
                             CodFormPag = h.bc.CodFormPag,
                             DataEmissaoDate = h.bc.DataEmissao.ToString(),
                             ValorBruto = h.bc.ValorBruto ?? 0,
                             CodPlanoCota = h.bc.CodPlanoCota,
                             CodEmpresas = h.bc.CodEmpresas,
                             NumeroNota = h.nt.NumeroNota,
                             NFSE = h.nt.NFSE,
                             DataEmissao = h.nt.DataEmissao,
                             NomeCli = h.nt.NomeCli,
                             CpfCnpjCliente = h.nt.CpfCnpjCliente,
                             RetencaoReceita = h.nt.RetencaoReceita,
                             TipoTributacaoNFSE = h.nt.TipoTributacaoNFSE,
                             CodCFOP = h.nt.CodCFOP,
                             MunicipioCli = h.nt.MunicipioCli,
                             Uf = h.nt.Uf,
                             PaisCodigo = h.nt.PaisCodigo,
                             PaisNome = h.nt.PaisNome,
                             Valor = h.nt.Valor,
                             DataCancelamento = h.nt.DataCancelamento,
                             Status = h.nt.Status,
                             CodNatOp = h.nt.CodNaturezaOperacao,
                             NumeroParcelas = nat.NumeroParcelas,
                             DescricaoFormPag = null
                         };

            // Starts from an always-true predicate so each filter can be And-ed on, and with both
            // lists empty nothing is filtered.
            var expr = PredicateBuilder.True<MV_NotasServicos>();

            // An empty list means no restriction, and the list must not be null because `Count` is
            // read directly.
            if (filtros.CodEmpresas.Count > 0)
            {
                expr = expr.And(x => filtros.CodEmpresas.Contains(x.CodEmpresas));
            }

            if (filtros.CodigosNotas.Count > 0)
            {
                expr = expr.And(x => filtros.CodigosNotas.Contains(x.CodNotas));
            }

            // `AsExpandable` lets LinqKit expand the combined predicate for the query provider,
            // and rows are ordered by issue date, then note number.
            query1 = query1.AsExpandable().Where(expr).OrderBy(x => x.DataEmissao).ThenBy(x => x.NumeroNota);

            // The query is not run here; it executes when the caller enumerates it.
            return query1;
        }

        /// <summary>
        /// Retorno Valores Comercialização
        /// </summary>
        /// <param name="filtros">Objeto Filtros</param>
        private MV_NotasServicos RetornaValoresComercializacao(Filtros filtros)
        {
            // `Any` keeps notes with at least one item without repeating a note once per item, as
            // a join would.
            var query = from nt in _db.TAB_Notas
                        where _db.TAB_NotasItens.Any(it => it.CodNotas == nt.Cod)
                        select new
                        {
                            nt
                        };

            // Inner join on company, so notes whose company is not found are left out.
            var query1 = from h in query
                         join em in _db.TAB_Empresas on h.nt.CodEmpresas equals em.Cod
                         select new MV_NotasServicos
                         {
                             CodNotas = h.nt.Cod,
                             CodEmpresas = h.nt.CodEmpresas,
                             CNPJ = em.CNPJ,
                             ValorContabil = h.nt.ValorContabil ?? 0,
                             ValorFunrural = h.nt.ValorFunrural ?? 0,
                             ValorSenar = h.nt.ValorSenar ?? 0
                         };

            var expr = PredicateBuilder.True<MV_NotasServicos>();

            if (filtros.CodEmpresas.Count > 0)
            {
                expr = expr.And(x => filtros.CodEmpresas.Contains(x.CodEmpresas));
            }

            if (filtros.CodigosNotas.Count > 0)
            {
                expr = expr.And(x => filtros.CodigosNotas.Contains(x.CodNotas));
            }

            query1 = query1.AsExpandable().Where(expr);
            
            // `ToList` runs the database query, so the grouping and summing below happen in
            // memory.
            List<MV_NotasServicos> joinData = query1.ToList();
            
            // For example, two notes of one CNPJ with accounting values 100 and 50 give
            // `ValorContabil` 150. `SingleOrDefault` returns null when no row matches and throws
            // when rows span more than one CNPJ.
            var result = joinData.GroupBy(grpby => new
            {
                CNPJ = grpby.CNPJ
            }, nt => new { nt }).Select((g => new MV_NotasServicos()
            {
                CNPJ = g.Key.CNPJ, 
                ValorContabil = g.Sum(x => x.nt.ValorContabil),
                ValorFunrural = g.Sum(x => x.nt.ValorFunrural),
                ValorSenar = g.Sum(x => x.nt.ValorSenar)
            })).SingleOrDefault();

            // Only `CNPJ` and the three totals are set on the returned object, and its other
            // properties keep their defaults.
            return result;
        }
    }
}
