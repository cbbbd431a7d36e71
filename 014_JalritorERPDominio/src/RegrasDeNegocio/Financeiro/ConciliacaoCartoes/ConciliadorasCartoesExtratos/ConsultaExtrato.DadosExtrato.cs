/*
 * Loads the card-processor statement entries for one processor and a payment-date range and shapes
 * them into grid rows. Entries are narrowed by company, reconciliation status and transaction IDs.
 * The company scope comes from the filter or, when the filter gives none, from the session user's
 * permissions. Company CNPJs are then matched to each entry, and the whole query runs against the
 * database when ToList is called.
 */
using static Jalritor.ERP.Dominio.Integracoes.ConciliadorasCartoes.Entidades.Enumerados;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.ConciliacaoCartoes.ConciliadorasCartoesExtratos.Entidades;
using System;
using System.Collections.Generic;
using System.Data.Entity;
using System.Linq;
using System.Linq.Expressions;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using LinqKit;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.ConciliacaoCartoes.ConciliadorasCartoesExtratos
{
    public partial class ConsultaExtrato
    {
        /// <summary>
        /// Can change the caller's filtros: an empty CodEmpresas list is replaced before the query
        /// is built.
        /// </summary>
        public List<DadosGrid> RetornaDadosExtrato(FiltrosExtratos filtros)
        {
            // If no companies were chosen, this falls back to every company the session user has
            // permission for. A null CodEmpresas makes Any throw, so callers must pass a list,
            // even an empty one.
            if (!filtros.CodEmpresas.Any())
                filtros.CodEmpresas = new Permissao(_db).Empresas(_db.SessionUser.Cod);
            // This query is never run on its own. It is nested into the main query as a subquery,
            // so the CNPJ match happens in the database. If two selected companies share one CNPJ,
            // an entry with that CNPJ gets both codes in CodEmpresas.
            var cnpjEmpresas = _db.TAB_Empresas.Where(emp => filtros.CodEmpresas.Contains(emp.Cod)).Select(emp => new { emp.Cod, emp.CNPJ });
            // Entries without a company CNPJ pass the company filter and get an empty CodEmpresas
            // list. Both date bounds are inclusive. A null Situacao or an empty IdsTransacao turns
            // that filter off. Any TipoOperacao other than Credito is shown as debit.
            var extratos = _db.TAB_ConciliadorasCartoesExtratos.Where(ext => ext.ConciliadoraCartao == filtros.Conciliadora && ext.DataPagamento >= filtros.DataInicial && ext.DataPagamento <= filtros.DataFinal && ext.DataPagamento != null &&
                                                                        (filtros.Situacao == null || ext.ConciliacaoRealizada == filtros.Situacao) &&
                                                                        (!filtros.IdsTransacao.Any() || filtros.IdsTransacao.Contains(ext.IDTransacaoCartao)) &&
                                                                        (cnpjEmpresas.Any(x => x.CNPJ == ext.CNPJEmpresa) || ext.CNPJEmpresa == null))
                                              .Select(ext => new DadosGrid
                                              {
                                                  Cod = ext.Cod,
                                                  TipoCartao = ext.TipoOperacao == TipoOperacao.Credito ? "Crédito" : "Débito",
                                                  IDTransacaoCartao = ext.IDTransacaoCartao ?? "",
                                                  NSUCartao = ext.NSUCartao ?? "",
                                                  CodEmpresas = cnpjEmpresas.Where(emp => emp.CNPJ == ext.CNPJEmpresa).Select(emp => emp.Cod).ToList(),
                                                  ParcelaCartao = ext.Parcela,
                                                  TotalParcelasCartao = ext.TotalParcelas,
                                                  ValorParcela = ext.ValorBruto,
                                                  ValorTaxaCartao = ext.ValorTaxa ?? 0,
                                                  ValorLiquido = ext.ValorLiquido,
                                                  DataEmissao = ext.DataVenda,
                                                  DataProgramacao = ext.DataPagamento ?? DateTime.MinValue,
                                                  ValorTaxaAntecipacao = ext.ValorTaxaAntecipacao ?? 0
                                              }).ToList();
            // When no entry matches, the result is an empty list, not null.
            return extratos;
        }
    }
}
