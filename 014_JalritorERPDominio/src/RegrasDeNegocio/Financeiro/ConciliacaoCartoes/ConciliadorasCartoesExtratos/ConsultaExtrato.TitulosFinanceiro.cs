/*
 * Finds the receivable financial titles that correspond to card statement rows so the two can be
 * reconciled. A first database query joins titles with card brands and keeps only titles whose
 * company, issue date and transaction identifier match the statement. The identifier rule depends
 * on the conciliadora. The matches are loaded once and then filtered in memory for each statement
 * row by parcel, company, date and identifier. The combined results are then sorted.
 */
using static Jalritor.ERP.Dominio.Integracoes.ConciliadorasCartoes.Entidades.Enumerados;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System;
using System.Collections.Generic;
using System.Data.Entity.SqlServer;
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.ConciliacaoCartoes.ConciliadorasCartoesExtratos.Entidades;
using LinqKit;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.ConciliacaoCartoes.ConciliadorasCartoesExtratos
{
    public partial class ConsultaExtrato
    {
        /// <summary>
        /// When filtroSituacao is true, only titles with FormaPagamento "T" are kept. When it is
        /// false or null, payment form does not filter.
        /// </summary>
        private List<DadosGrid> RetornaTitulosFinanceiro(List<DadosGrid> dadosExtrato, ConciliadoraCartao conciliadora, bool? filtroSituacao = null)
        {
            // Normalizes the statement rows so comparisons can be made against uppercase
            // identifiers. A null DataEmissao becomes DateTime.MinValue.
            List<DadosGrid> filtroExtrato = dadosExtrato.Select(ext => new DadosGrid { CodEmpresas = ext.CodEmpresas, DataEmissao = ext.DataEmissao ?? DateTime.MinValue, IDTransacaoCartao = ext.IDTransacaoCartao.ToUpper(), NSUCartao = ext.NSUCartao.ToUpper(), ParcelaCartao = ext.ParcelaCartao, TotalParcelasCartao = ext.TotalParcelasCartao }).Distinct().ToList();
            // Leaves out the MinValue placeholder from the step above, so rows with no date add
            // nothing to the date filter.
            List<DateTime?> filtroDatas = filtroExtrato.Where(f => f.DataEmissao > DateTime.MinValue && f.DataEmissao != null).Select(f => f.DataEmissao).Distinct().ToList();
            List<string> filtroNSU = filtroExtrato.Where(f => f.NSUCartao != "").Select(f => f.NSUCartao.ToUpper()).Distinct().ToList();
            List<string> filtroIdTransacao = filtroExtrato.Select(f => f.IDTransacaoCartao.ToUpper()).Distinct().ToList();
            // Flattens every row's company list into one list of codes.
            List<int> filtroEmpresas = filtroExtrato.SelectMany(f => f.CodEmpresas).Distinct().ToList();
            // An empty company or date list turns that condition off. A title's null company is
            // compared as 0 and a null date as 1900-01-01. Titles with neither an ID nor an NSU
            // are excluded.
            var queryTitulos = (from tit in _db.TAB_FinanceiroTitulos
                                join ban in _db.TAB_BandeirasCartao
                                on tit.CodBandeirasCartao equals ban.Cod
                                where tit.Tipo == "R" && (filtroSituacao != null ? (filtroSituacao == true ? tit.FormaPagamento == "T" : true) : true) 
                                && (filtroEmpresas.Any() ? filtroEmpresas.Contains(tit.CodEmpresas ?? 0) : true)
                                && (filtroDatas.Any() ? filtroDatas.Contains(tit.DataEmissao ?? new DateTime(1900,1,1)) : true)
                                && (tit.IDTransacaoCartao != "" || tit.NSUCartao != "")
                                select new DadosGrid
                                {
                                    // A null or 0 parcel count becomes 1. When
                                    // MetodoControleTaxaCartoes is true, the fee is already inside
                                    // Valor. For example, Valor 100 and fee 3 give ValorParcela
                                    // 100 and ValorLiquido 97. When it is false, the same values
                                    // give ValorParcela 103 and ValorLiquido 100.
                                    CodFinanceiroTitulos = tit.Cod,
                                    Numero = tit.Numero,
                                    Bandeira = ban.Descricao,
                                    IDTransacaoCartao = tit.IDTransacaoCartao ?? "",
                                    NSUCartao = tit.NSUCartao ?? "",
                                    CodEmpresas = new List<int> { tit.CodEmpresas ?? 0 },
                                    TipoCartao = (tit.TipoCartao ?? 0) == 0 ? "Crédito" : "Débito",
                                    ParcelaCartao = (tit.ParcelaCartao ?? 0) == 0 ? (byte)1 : tit.ParcelaCartao ?? 1,
                                    TotalParcelasCartao = (tit.TotalParcelasCartao ?? 0) == 0 ? (byte)1 : tit.TotalParcelasCartao ?? 1,
                                    ValorParcela = (tit.Valor ?? 0.0000m) + ((tit.MetodoControleTaxaCartoes ?? false) == true ? 0.0000m : (tit.ValorTaxaCartao ?? 0.0000m)),
                                    ValorLiquido = (tit.Valor ?? 0.0000m) - ((tit.MetodoControleTaxaCartoes ?? false) == true ? (tit.ValorTaxaCartao ?? 0.0000m) : 0.0000m),
                                    Saldo = (tit.Valor ?? 0.0000m) - (tit.ValorPago ?? 0.0000m),
                                    ValorTaxaCartao = tit.ValorTaxaCartao ?? 0.0000m,
                                    DataEmissao = tit.DataEmissao ?? new DateTime(1900, 01, 01),
                                    DataProgramacao = tit.DataProgramacao ?? new DateTime(1900, 01, 01),
                                    PossuiTituloFinanceiro = true
                                }).AsExpandable();

            // Starts from an always-true predicate so conditions can be added with And.
            // AsExpandable lets LinqKit expand the predicate before Entity Framework translates it
            // to SQL.
            var predicate = PredicateBuilder.True<DadosGrid>();

            if (conciliadora == ConciliadoraCartao.Banrisul)
            {
                // Banrisul left-pads both sides to 9 digits with zeros, so "12345" matches
                // "000012345". Either the title's transaction ID or its NSU may match.
                // SqlFunctions only works when translated to SQL.
                predicate = predicate.And(x => filtroIdTransacao.Any(y => (SqlFunctions.Replicate("0", 9 - x.IDTransacaoCartao.Length) + x.IDTransacaoCartao) == (SqlFunctions.Replicate("0", 9 - y.Length) + y)
                                                          || (SqlFunctions.Replicate("0", 9 - x.NSUCartao.Length) + x.NSUCartao) == (SqlFunctions.Replicate("0", 9 - y.Length) + y)
                                                        ));
            }
            else if (conciliadora == ConciliadoraCartao.BoaVista)
            {
                // BoaVista pads to 10 digits and compares only the title's transaction ID. It also
                // accepts that ID when it equals a statement NSU.
                predicate = predicate.And(x => filtroIdTransacao.Any(y => (SqlFunctions.Replicate("0", 10 - x.IDTransacaoCartao.Length) + x.IDTransacaoCartao) == (SqlFunctions.Replicate("0", 10 - y.Length) + y))
                                          || filtroNSU.Contains(x.IDTransacaoCartao.ToUpper())
                                        );
            }
            else
            {
                // Other conciliadoras need an exact uppercase match of the title's ID against a
                // statement ID or NSU.
                predicate = predicate.And(x => filtroIdTransacao.Contains(x.IDTransacaoCartao.ToUpper())
                                              || filtroNSU.Contains(x.IDTransacaoCartao.ToUpper())
                                        );
            }
            var queryFinal = queryTitulos.Where(predicate);

            // Runs the database query once. Everything after this point works on the list in
            // memory.
            var titulosFinanceiro = queryFinal.ToList();
            var listaFinanceiro = new List<DadosGrid>();

            //Após consulta, Aqui é necessário pegar as parcelas individuais para compara-las com o extrato, pois no extrato vem a parcela correta
            foreach (DadosGrid filtro in filtroExtrato)
            {
                // Builds a separate predicate for each statement row, because the coarse query
                // above ignores parcels.
                var queryParcelas = PredicateBuilder.True<DadosGrid>();

                // Titles stored with parcel 0 or null were projected as 1, so they match statement
                // parcel 1.
                queryParcelas = queryParcelas.And(x => (x.ParcelaCartao == (int)filtro.ParcelaCartao));
                // The company and date check applies only when the statement supplied company
                // codes.
                if (filtroEmpresas.Count > 0)
                {
                    queryParcelas = queryParcelas.And(x => (x.CodEmpresas.Any(cod => filtro.CodEmpresas.Contains(cod))
                                                         && x.DataEmissao == filtro.DataEmissao));
                }

                if (conciliadora == ConciliadoraCartao.Banrisul)
                {
                    // This is the in-memory counterpart of the 9-digit padding rule. Unlike the
                    // other branches, Banrisul does not compare total parcels.
                    queryParcelas = queryParcelas.And(x => (x.IDTransacaoCartao != "" || x.NSUCartao != "") && ((x.IDTransacaoCartao.ToUpper().PadLeft(9, '0') == filtro.IDTransacaoCartao.PadLeft(9, '0')) || (x.NSUCartao.ToUpper().PadLeft(9, '0') == filtro.IDTransacaoCartao.PadLeft(9, '0'))));
                }
                else if (conciliadora == ConciliadoraCartao.BoaVista)
                {
                    // Requires a non-empty ID and the same total parcel count as the statement
                    // row.
                    queryParcelas = queryParcelas.And(x => (x.IDTransacaoCartao != "" && (x.IDTransacaoCartao.ToUpper().PadLeft(10, '0') == filtro.IDTransacaoCartao.PadLeft(10, '0') || x.IDTransacaoCartao.ToUpper() == filtro.NSUCartao)) && x.TotalParcelasCartao == (int)filtro.TotalParcelasCartao);
                }
                else
                {
                    queryParcelas = queryParcelas.And(x => (x.IDTransacaoCartao != "" && (x.IDTransacaoCartao.ToUpper() == filtro.IDTransacaoCartao || x.IDTransacaoCartao.ToUpper() == filtro.NSUCartao)) && x.TotalParcelasCartao == (int)filtro.TotalParcelasCartao);
                }

                // Compiles the expression into a delegate so it can run with LINQ to Objects over
                // the loaded list.
                listaFinanceiro.AddRange(titulosFinanceiro.Where(queryParcelas.Compile()).ToList());
            }

            // Orders by issue date, then transaction ID, then NSU.
            return listaFinanceiro.OrderBy(x => x.DataEmissao).ThenBy(x => x.IDTransacaoCartao).ThenBy(x => x.NSUCartao).ToList();
        }
    }
}
