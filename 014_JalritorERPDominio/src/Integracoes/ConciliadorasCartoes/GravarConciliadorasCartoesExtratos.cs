/*
 * Stores card-acquirer statement lines for one ConciliadoraCartao in
 * TAB_ConciliadorasCartoesExtratos. Each line either updates the row with the same transaction id,
 * NSU, installment and installment count, or is added as a new row. The single-item GravarExtrato
 * does that work. The batch overload feeds TransacoesRetorno items into it and writes the stored
 * Cod and ConciliacaoRealizada back onto each item. AjustaTransacoesStone pairs pending unpaid
 * rows with PagamentoStone records before calling the batch overload. GravarExtratoArquivo parses
 * a stream and saves once at the end. Every method works through the shared _db, so changes left
 * unsaved by one call are written by whichever later call saves.
 */
using static Jalritor.ERP.Dominio.Integracoes.ConciliadorasCartoes.Entidades.Enumerados;
using Jalritor.ERP.Dominio.Repositorio;
using System;
using System.Linq;
using System.IO;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Integracoes.ConciliadorasCartoes.Entidades;
using System.Collections.Generic;
using Jalritor.ERP.Dominio.Integracoes.ConciliadorasCartoes.Entidades;
using Jalritor.ERP.Dominio.Integracoes.ConciliadorasCartoes.Getnet;
using Jalritor.Util;
namespace Jalritor.ERP.Dominio.Integracoes.ConciliadorasCartoes
{
    public sealed class GravarConciliadorasCartoesExtratos
    {
        /// <summary>
        /// Shared context for every query and write here; the batch overload switches its
        /// AutoDetectChangesEnabled off and back on.
        /// </summary>
        public DataBaseEntities _db;
        public ConciliadoraCartao _conciliadoraCartao;

        public GravarConciliadorasCartoesExtratos(DataBaseEntities db, ConciliadoraCartao conciliadoraCartao)
        {
            // A null db gives this instance its own new DataBaseEntities; otherwise the caller's
            // context is used, and its pending changes are saved together with these.
            if (db == null)
                _db = new DataBaseEntities();
            else _db = db;
            // Scopes the matching lookup in GravarExtrato and picks the file parser in
            // GravarExtratoArquivo.
            _conciliadoraCartao = conciliadoraCartao;
        }
        /// <summary>
        /// Grava o extrato na base, incluindo-o ou atualizando o registro já existente da mesma transação e parcela
        /// </summary>
        /// <param name="extrato">Extrado que deseja efetuar o registro na base</param>
        /// <param name="persistirEntidade">Seta se deve persistir as alterações na entidade após inserção</param>
        /// <returns>Retorna entidade contendo as alterações da classe</returns>
        /// <exception cref="Exception">Propaga um erro caso haja falha na gravação dos dados</exception>
        public TAB_ConciliadorasCartoesExtratos GravarExtrato(ConciliadorasCartoesExtratos extrato, bool persistirEntidade = true)
        {
            // Stricto means an existing row was found and is updated; it becomes Lato only when no
            // row matched, and the same value later chooses between Add and marking the entry
            // Modified.
            TipoDeValidacao TipoValidacao = TipoDeValidacao.Stricto;
            // Null ids and NSUs are compared as empty strings, so a stored null NSU matches an
            // incoming "" and the reverse. Parcela and TotalParcelas must match exactly, so
            // installment 2 of 3 and installment 3 of 3 of one sale are separate rows.
            var extratosresult = _db.TAB_ConciliadorasCartoesExtratos.Where(ext =>
            ext.ConciliadoraCartao == _conciliadoraCartao &&
            (ext.IDTransacaoCartao ?? "") == (extrato.IDTransacaoCartao ?? "") &&
            (ext.NSUCartao ?? "") == (extrato.NSUCartao ?? "") &&
            ext.Parcela == extrato.Parcela &&
            ext.TotalParcelas == extrato.TotalParcelas).FirstOrDefault();

            if (extratosresult == null)
            {
                TipoValidacao = TipoDeValidacao.Lato;
                extratosresult = new TAB_ConciliadorasCartoesExtratos();
            }

            // Every field is overwritten from the incoming extrato on updates too, so a null in
            // the new data replaces a stored value.
            extratosresult.TipoOperacao = extrato.TipoOperacao;
            extratosresult.ConciliadoraCartao = _conciliadoraCartao;
            extratosresult.IDTransacaoCartao = extrato.IDTransacaoCartao;
            extratosresult.NSUCartao = extrato.NSUCartao;
            extratosresult.CNPJEmpresa = extrato.CNPJEmpresa;
            extratosresult.Parcela = extrato.Parcela;
            extratosresult.TotalParcelas = extrato.TotalParcelas;
            extratosresult.ValorBruto = extrato.ValorBruto;
            extratosresult.ValorTaxa = extrato.ValorTaxa;
            extratosresult.ValorLiquido = extrato.ValorLiquido;
            extratosresult.DataVenda = extrato.DataVenda;
            extratosresult.DataPagamento = extrato.DataPagamento;
            // The incoming ValorAntecipacao is stored in the ValorTaxaAntecipacao column.
            extratosresult.ValorTaxaAntecipacao = extrato.ValorAntecipacao;

            extratosresult.Validar(TipoValidacao, _db);
            // Updates set the whole entry to Modified explicitly, which still records the change
            // while the batch overload has automatic change detection turned off.
            if (TipoValidacao == TipoDeValidacao.Lato)
                _db.TAB_ConciliadorasCartoesExtratos.Add(extratosresult);
            else
                _db.Entry(extratosresult).State = System.Data.Entity.EntityState.Modified;

            // With persistirEntidade false the row stays pending in _db until some later
            // SaveChanges.
            if (persistirEntidade)
                _db.SaveChanges();
            return extratosresult;
        }
        /// <summary>
        /// Builds an extrato from each TransacoesRetorno, saves it at once with the default
        /// persistirEntidade, and copies the stored Cod and ConciliacaoRealizada back onto that
        /// same item for the caller.
        /// </summary>
        public void GravarExtrato(Jalritor.Integracoes.ConciliadorasCartoes.Entidades.ConciliacaoExtratoRetorno extratosRetorno)
        {
            try
            {
                // Change detection is off for the loop; the finally block turns it back on even
                // when an item throws.
                _db.Configuration.AutoDetectChangesEnabled = false;

                foreach (var item in extratosRetorno.TransacoesRetornos)
                {
                    var extrato = new ConciliadorasCartoesExtratos();
                    // Any operation type other than Debito is stored as Credito.
                    extrato.TipoOperacao = item.TipoOperacao == Jalritor.Integracoes.ConciliadorasCartoes.Entidades.TipoOperacao.Debito ?
                        Entidades.Enumerados.TipoOperacao.Debito : Entidades.Enumerados.TipoOperacao.Credito;
                    extrato.IDTransacaoCartao = item.IdTransacaoCartao;
                    extrato.NSUCartao = item.NSUCartao;
                    extrato.CNPJEmpresa = item.CNPJEmpresa;
                    extrato.DataVenda = item.DataVenda;
                    extrato.DataPagamento = item.DataPagamento;
                    extrato.Parcela = item.Parcela;
                    extrato.TotalParcelas = item.TotalParcelas;
                    extrato.ValorBruto = item.ValorBruto;
                    extrato.ValorLiquido = item.ValorLiquido;
                    extrato.ValorTaxa = item.ValorTaxa;
                    extrato.ValorAntecipacao = item.ValorAntecipacao;
                    // Each item is saved on its own, so items before a failing one are already
                    // committed.
                    var resultado = GravarExtrato(extrato);
                    item.ConciliadorasCartoesExtratos = resultado.Cod;
                    item.ConciliacaoRealizada = resultado.ConciliacaoRealizada;
                }
            }
            catch (Exception ex)
            {
                // Only the message is kept; the original exception type, stack trace and inner
                // exception are not carried over.
                throw new Exception(ex.Message);
            }
            finally
            {
                _db.Configuration.AutoDetectChangesEnabled = true;
            }
        }
        /// <summary>
        /// Pairs pending rows (ConciliacaoRealizada false, no DataPagamento, the conciliadora fixed
        /// in the query) with the given payments. GravarExtrato looks the rows up again under
        /// _conciliadoraCartao, so only an instance built with that same conciliadora updates them
        /// instead of adding new rows.
        /// </summary>
        public void AjustaTransacoesStone(List<PagamentoStone> pagamentosStone, out ConciliacaoExtratoRetorno transcoesCompletas)
        {
            try
            {
                // The pending set is loaded with ToList, so the join below runs in memory.
                List<TAB_ConciliadorasCartoesExtratos> view = _db.TAB_ConciliadorasCartoesExtratos.Where(ext => ext.ConciliacaoRealizada == false &&
                                                                                    ext.DataPagamento == null &&
                                                                                    ext.ConciliadoraCartao == ConciliadoraCartao.Stone).ToList();
                // Rows pair when NSUCartao equals NSUPagamento and Parcela equals NumeroParcela. A
                // row matching two payments yields two items, and unmatched rows on either side
                // are dropped. ValorTaxa is derived: ValorBruto 100.00 and ValorLiquido 97.50 give
                // 2.50.
                var extratosRetorno = new ConciliacaoExtratoRetorno
                {
                    TransacoesRetornos = view.Join(pagamentosStone, ep => new { NSU = ep.NSUCartao, Parcela = ep.Parcela }, ps => new { NSU = ps.NSUPagamento, Parcela = ps.NumeroParcela }
                    , (ep, ps) => new TransacoesRetorno
                    {
                        CNPJEmpresa = ep.CNPJEmpresa,
                        IdTransacaoCartao = ep.IDTransacaoCartao,
                        DataVenda = ep.DataVenda == null ? DateTime.MinValue : ep.DataVenda.GetValueOrDefault(),
                        NSUCartao = ep.NSUCartao,
                        Parcela = ep.Parcela,
                        TipoOperacao = ep.TipoOperacao == Entidades.Enumerados.TipoOperacao.Credito ? Jalritor.Integracoes.ConciliadorasCartoes.Entidades.TipoOperacao.Credito : Jalritor.Integracoes.ConciliadorasCartoes.Entidades.TipoOperacao.Debito,
                        TotalParcelas = ep.TotalParcelas,
                        DataPagamento = ps.DataPagamento,
                        ValorBruto = ps.ValorBruto,
                        ValorLiquido = ps.ValorLiquido,
                        ValorTaxa = ps.ValorBruto - ps.ValorLiquido,
                        Banco = ps.Banco,
                        Agencia = ps.Agencia,
                        Conta = ps.Conta
                    }).ToList()
                };
                // The batch overload also fills Cod and ConciliacaoRealizada on each item before
                // it is returned through the out parameter.
                GravarExtrato(extratosRetorno);
                transcoesCompletas = extratosRetorno;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Only two conciliadora values have a parser; for any other the list stays empty, nothing
        /// is saved, and an empty list is returned.
        /// </summary>
        public List<ConciliadorasCartoesExtratos> GravarExtratoArquivo(Stream arquivo)
        {
            var listaExtratos = new List<ConciliadorasCartoesExtratos>();
            if (_conciliadoraCartao == ConciliadoraCartao.Getnet)
                listaExtratos = new Getnet.Integracao().RetornaDados(arquivo);
            else if (_conciliadoraCartao == ConciliadoraCartao.Banrisul)
                listaExtratos = new Banrisul.Integracao().RetornaDados(arquivo);

            foreach (var item in listaExtratos)
            {
                // Items are staged without saving and then written in one SaveChanges. Each lookup
                // queries the database, so a later line with the same key as an earlier staged
                // line does not find it.
                GravarExtrato(item,false);
            }
            if(listaExtratos.Any())
                _db.SaveChanges();

            return listaExtratos;
        }
    }
}
