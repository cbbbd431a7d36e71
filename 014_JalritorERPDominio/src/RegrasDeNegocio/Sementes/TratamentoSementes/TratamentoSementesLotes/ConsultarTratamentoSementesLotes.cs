/*
 * Reads seed-treatment lot data through one database context that is either passed in or created
 * when null. One query lists the lots recorded on a single treatment. Another lists product lots
 * with their summed stock balance and summed treated quantity, then narrows them with a predicate
 * built from the filter object. A third returns only the treated total for the company, product
 * and lot named in the filter.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using LinqKit;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Sementes.TratamentoSementes.TratamentoSementesLotes.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Sementes.TratamentoSementes.TratamentoSementesLotes
{
    public class ConsultarTratamentoSementesLotes
    {

        /// <summary>
        /// Every query in this class reads through this single context.
        /// </summary>
        private readonly DataBaseEntities _db;

        public ConsultarTratamentoSementesLotes(DataBaseEntities db)
        {
            // A null argument is replaced by a new context, so the methods never work with a null
            // _db.
            _db = (db ?? new DataBaseEntities());            
        }

        public List<Entidades.MV_TratamentoSementesLotes> CarregaDadosTratamentosSementesLotes(int codTratamentosSementes)
        {
            // Returns an empty list when the treatment code has no lot rows; only the treated
            // quantity and the lot text are filled.
            var consulta =  (from tsl in _db.TAB_TratamentosSementesLotes
                            where tsl.CodTratamentosSementes == codTratamentosSementes
                            select new Entidades.MV_TratamentoSementesLotes
                            {
                                QuantidadeTratada = tsl.QuantidadeTratada,
                                Lote=tsl.Lote
                            });
            return consulta.ToList();
        }

        public List<Entidades.MV_Lotes> CarregaDadosLotesDetalhes(MV_LotesFiltros filtros)
        {
            var consulta = (from lot in _db.TAB_ProdutosLotesDetalhes
                            select new Entidades.MV_Lotes
                            {
                                // Saldo and QuantidadeTratada are correlated subqueries keyed on
                                // this row's lot, company and product, so each yields at most one
                                // group. The cast to decimal? lets an empty result come back as
                                // null, which ?? 0 then replaces: view rows with EstoqueAtual 10
                                // and 5 give a Saldo of 15, and no rows give 0. LoteSelecionado
                                // always starts false.
                                CodEmpresas = lot.CodEmpresas,
                                CodProdutos = lot.CodProdutos,
                                Safra = lot.Safra,
                                LoteSelecionado = false,
                                DescricaoLote = lot.Lote,
                                Saldo = _db.VIEW_ProdutosEstoqueLote.Where(est => est.Lote == lot.Lote
                                                                                && est.CodEmpresas == lot.CodEmpresas 
                                                                                && est.CodProdutos == lot.CodProdutos).GroupBy(g => new {
                                                                                    g.CodProdutos,
                                                                                    g.Lote,
                                                                                    g.CodEmpresas
                                                                                }).Select(g => (decimal?)g.Sum(e => e.EstoqueAtual)).FirstOrDefault() ?? 0,

                                QuantidadeTratada = _db.TAB_TratamentosSementes.Join(_db.TAB_TratamentosSementesLotes,
                                        trs => trs.Cod, trsl => trsl.CodTratamentosSementes, (trs, trsl) => new { trs, trsl }).Where(h => h.trsl.Lote == lot.Lote && h.trs.CodEmpresas == lot.CodEmpresas && h.trs.CodProdutos == lot.CodProdutos).GroupBy(g => new {
                                            g.trs.CodProdutos,
                                            g.trsl.Lote,
                                            g.trs.CodEmpresas
                                        }, g => g.trsl).Select(g => (decimal?)g.Sum(e => e.QuantidadeTratada)).FirstOrDefault() ?? 0
                            });


            // The filter applies to the projected MV_Lotes fields, after the subqueries are
            // defined. AsExpandable lets LinqKit expand the predicate from MontaPredicate into an
            // expression the query provider can translate.
            consulta = consulta.AsExpandable().Where(filtros.MontaPredicate());



            // The projection, subqueries and filter run together as one database query at this
            // point.
            return consulta.ToList();

        }

        /// <summary>
        /// Uses the same join and grouping as the QuantidadeTratada column of
        /// CarregaDadosLotesDetalhes, but the company, product and lot come from the filter, and
        /// Safra takes no part.
        /// </summary>
        public decimal CarregaQuantidadeTotalTratadaLote(MV_LotesFiltros filtros)
        {
            

            // Lote is compared by equality here, as in
            // CarregaDadosLotesDetalhes. All three keys are fixed by the filter, so there is at
            // most one group. With no matching treatment, FirstOrDefault gives 0.
            decimal retorno =  _db.TAB_TratamentosSementes.Join(_db.TAB_TratamentosSementesLotes,
                                        trs => trs.Cod, trsl => trsl.CodTratamentosSementes, (trs, trsl) => new { trs, trsl }).Where(h => filtros.CodEmpresas == h.trs.CodEmpresas 
                                                                                                                                            && filtros.CodProdutos == h.trs.CodProdutos
                                                                                                                                            && filtros.Lote==h.trsl.Lote).GroupBy(g => new {
                                                                                                                                                g.trs.CodProdutos,
                                                                                                                                                g.trsl.Lote,
                                                                                                                                                g.trs.CodEmpresas
                                                                                                                                            }, g => g.trsl).Select(g => g.Sum(e => e.QuantidadeTratada)).FirstOrDefault();


            return retorno;

        }


    }
}
