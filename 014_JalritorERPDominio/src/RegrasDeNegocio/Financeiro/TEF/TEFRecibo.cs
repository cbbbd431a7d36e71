/*
 * Runs card (TEF) transactions for receipt card payments stored in
 * TAB_FinanceiroRecibosPagamentosCartao through the base TEF class, and keeps those rows in step
 * with the results. Confirmation converts the rows, confirms them in the base class and sets
 * TEFConfirmado. Cancellation and exclusion share one lookup: for an unfinished sale it confirms
 * the rows from ConsultaFormasPagamentoNota(false, ...) and gathers every row with the same NSU,
 * and for a finished sale it uses only the requested row. Renegotiation cancellation merges titles
 * by NSU, cancels each one, flags the titles in SQL and prints the collected receipts.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Recibos.PagamentosCartao;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TEF.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TEF
{
    public class TEFRecibo : TEF
    {
        private readonly DataBaseEntities _db;
        public TEFRecibo(DataBaseEntities db, int codEmpresas) : base(codEmpresas, db)
        {
            // Only this class falls back to a new context when db is null; the base constructor
            // still receives db as it was passed.
            _db = db ?? new DataBaseEntities();
        }

        public TransacaoTEFRetorno Transacionar(decimal valor, string numeroDocumento)
        {
            return base.Transacionar(valor, numeroDocumento, 0);
        }

        public void ConfirmarTransacao(List<TAB_FinanceiroRecibosPagamentosCartao> formasPagamentosEntidade = null)
        {
            // A null list is loaded from ConsultaFormasPagamentoNota(false, empty); a given list
            // keeps only rows whose card brand has UtilizaTEF set.
            formasPagamentosEntidade = PopulaFormasPagamento(formasPagamentosEntidade);

            // With nothing to confirm, the base class is not called and nothing is saved.
            if (!(formasPagamentosEntidade?.Any() ?? false))
                return;

            List<TransacaoFormasPagamento> formasPagamentoTransacao = formasPagamentosEntidade.ToFormasPagamentosTEF();

            base.ConfirmarTransacao(formasPagamentoTransacao);

            // Only rows whose Cod appears as a CodFormaPagamento in the converted list are
            // flagged; any other row is left as it is.
            foreach (TAB_FinanceiroRecibosPagamentosCartao e in formasPagamentosEntidade.Where(w => formasPagamentoTransacao.Select(s => s.CodFormaPagamento).Contains(w.Cod)))
            {

                // Attaching lets this context track rows that came from elsewhere, and marking
                // just TEFConfirmado as modified makes SaveChanges update only that column.
                _db.TAB_FinanceiroRecibosPagamentosCartao.Attach(e);
                e.TEFConfirmado = true;
                _db.Entry(e).Property(x => x.TEFConfirmado).IsModified = true;
            }
            _db.SaveChanges();
        }

        private List<TAB_FinanceiroRecibosPagamentosCartao> BuscarFormasTransacaoTEF(int codFormasPagamento, bool vendaFinalizada)
        {
            TAB_FinanceiroRecibosPagamentosCartao hash = _db.TAB_FinanceiroRecibosPagamentosCartao.Find(codFormasPagamento);
            // An unknown code yields an empty list, so the callers cancel and delete nothing.
            if (hash == null) return new List<TAB_FinanceiroRecibosPagamentosCartao>();

            List<TAB_FinanceiroRecibosPagamentosCartao> vendaFormasPagamento = new List<TAB_FinanceiroRecibosPagamentosCartao>();
            //CANCELAMENTO BUSCAR VENDA PELO NSU
            if (!vendaFinalizada)
            {
                // Confirmation runs before the NSU lookup, so the rows it confirms have already
                // been saved when that lookup runs.
                ConfirmarTransacao();
                vendaFormasPagamento = ConsultaFormasPagamentoNota(true, hash.NSUCartao);
                // The requested row takes the total of its NSU group, e.g. rows of 50 and 30 give
                // 80, so one cancellation covers the whole NSU; an empty result gives 0.
                hash.Valor = vendaFormasPagamento.GroupBy(x => x.NSUCartao).Select(x => x.Sum(y => y.Valor)).FirstOrDefault();
                // Moving the requested row to the front lets CancelarTransacao pick it with
                // FirstOrDefault; if the lookup did not return it, the first row found is used.
                int indiceHash = vendaFormasPagamento.FindIndex(x => x.Cod == hash.Cod);
                if (indiceHash >= 0)
                {
                    vendaFormasPagamento.RemoveAt(indiceHash);
                    vendaFormasPagamento.Insert(0, hash);
                }
            }
            else
            {
                vendaFormasPagamento.Add(hash);
            }
            return vendaFormasPagamento;
        }

        public void ExcluirTransacao(int codFormasPagamento, bool vendaFinalizada)
        {
            List<TAB_FinanceiroRecibosPagamentosCartao> vendaFormasPagamento = BuscarFormasTransacaoTEF(codFormasPagamento, vendaFinalizada);

            // For a finished sale the lookup only finds the row and nothing is deleted.
            if (!vendaFinalizada)
            {
                _db.TAB_FinanceiroRecibosPagamentosCartao.RemoveRange(vendaFormasPagamento);
                _db.SaveChanges();
            }
        }

        public string CancelarTransacao(int codFormasPagamento, System.Web.UI.UpdatePanel upp, bool vendaFinalizada)
        {
            List<TAB_FinanceiroRecibosPagamentosCartao> vendaFormasPagamento = BuscarFormasTransacaoTEF(codFormasPagamento, vendaFinalizada);

            if (vendaFormasPagamento.Any())
            {
                string resp = base.CancelarTransacao(vendaFormasPagamento.FirstOrDefault().ToFormaPagamentoTEF(), upp, vendaFinalizada);
                // Rows are deleted only after the base cancellation returns, so an exception
                // leaves them stored.
                if (!vendaFinalizada)
                {
                    _db.TAB_FinanceiroRecibosPagamentosCartao.RemoveRange(vendaFormasPagamento);
                    _db.SaveChanges();
                }

                return resp;
            }
           
            // No matching row means no base call and an empty response.
            return string.Empty;
        }

        public void CancelarTransacaoTEFRenegociacao(List<TransacaoFormasPagamento> titulosRenegociados, System.Web.UI.UpdatePanel upp)
        {
            List<string> resultadoTransacao = new List<string>();
            if (titulosRenegociados == null || titulosRenegociados.Count <= 0)
                return;

            // Titles sharing an NSU become one cancellation: two titles of 40 and 60 with NSU
            // "123" give one item of 100 carrying the first title's date, time and network.
            titulosRenegociados = titulosRenegociados.GroupBy(x => x.NSUCartao).Select(x => new TransacaoFormasPagamento()
            {
                NSUCartao = x.First()?.NSUCartao,
                TEFDataTransacao = x.First()?.TEFDataTransacao,
                TEFHoraTransacao = x.First()?.TEFHoraTransacao,
                Valor = x.Sum(y => y.Valor),
                TEFRedeAdquirente = x.First()?.TEFRedeAdquirente
            }).ToList();

            try
            {
                foreach (var item in titulosRenegociados)
                {
                    // A blank-line separator goes before every receipt after the first.
                    if (resultadoTransacao.Count > 0)
                        resultadoTransacao.Add(Environment.NewLine + Environment.NewLine);

                    resultadoTransacao.Add(base.CancelarTransacao(item, upp, true));

                    // The NSU is passed as a query parameter; a null NSU becomes an empty string.
                    _db.Database.ExecuteSqlCommand("UPDATE TAB_FinanceiroTitulos SET TEFCancelado = 1 WHERE NSUCartao = {0}", item.NSUCartao ?? string.Empty);
                }

                base.ImprimirComprovante(resultadoTransacao, upp);
            }
            catch (RegraDeNegocioException ex)
            {
                // Receipts from cancellations completed before the error are still printed, then a
                // new exception carrying only the message is thrown.
                if (resultadoTransacao.Count > 0)
                {
                    base.ImprimirComprovante(resultadoTransacao, upp);
                }

                throw new RegraDeNegocioException(ex.Message);
            }
        }

        private List<TAB_FinanceiroRecibosPagamentosCartao> ConsultaFormasPagamentoNota(bool transacaoTEF, string NSUCartao)
        {
            PesquisaPendentesUsuario pesquisaPendentesUsuario = new PesquisaPendentesUsuario(_db);
            return pesquisaPendentesUsuario.Pesquisar(transacaoTEF, NSUCartao);
        }

        private List<TAB_FinanceiroRecibosPagamentosCartao> PopulaFormasPagamento(List<TAB_FinanceiroRecibosPagamentosCartao> formasPagamentos)
        {
            if (formasPagamentos == null)
            {
                return ConsultaFormasPagamentoNota(false, string.Empty);
            }
            
            List<int> bandeirasFormas = _db.TAB_BandeirasCartao.Where(bandeira => bandeira.UtilizaTEF == true).Select(bandeira => bandeira.Cod).ToList();
            // A missing brand code counts as 0, so such a row is kept only if brand 0 uses TEF.
            return formasPagamentos.Where(x => bandeirasFormas.Contains(x.CodBandeirasCartao.GetValueOrDefault())).ToList();
        }
    }
}
