/*
 * Applies the base TEF operations to a note's payment rows and records the outcome in
 * TAB_NotasFormasPagamento through its own DataBaseEntities context. Confirmation and cancellation
 * each keep only card rows flagged for TEF, call the base class, then mark just the TEFConfirmado
 * or TEFCancelado column as modified and save. For a sale that is still open, the lookup before
 * cancelling or deleting first confirms all pending transactions, then gathers every row sharing
 * the chosen row's NSU, so those steps must run in that order.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TEF.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Nota.FormasPagamento;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Linq.Expressions;
using System.Web.UI;
using Evvavex.Util;
using System.Web;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TEF
{
    public class TEFNota : TEF
    {
        private readonly DataBaseEntities _db;

        /// <summary>
        /// Construtor da classe TEF
        /// </summary>
        /// <param name="db">Base de dados</param>
        /// <param name="codEmpresas">Código da empresa</param>
        public TEFNota(DataBaseEntities db, int codEmpresas) : base(codEmpresas, db)
        {
            // The base constructor receives db as passed, so when db is null this class works on a
            // new context that may differ from the one the base uses.
            this._db = db ?? new DataBaseEntities();
        }

        /// <summary>
        /// Faz a chamada da transação com o fornecedor de TEF e retorna o valor da autorização da transação.
        /// </summary>
        /// <param name="valor">Valor da transação.</param>
        /// <param name="numeroDocumento">Documento Fiscal</param>
        /// <param name="numeroParcelasCondicaoPagamento">Número de parcelas na condição de pagamento</param>
        /// <returns>Retorno de autorização da transação TEF</returns>
        public TransacaoTEFRetorno Transacionar(decimal valor, string numeroDocumento, int numeroParcelasCondicaoPagamento)
        {
            // Forwards the same three arguments to the base implementation and returns its result
            // unchanged.
            return base.Transacionar(valor, numeroDocumento, numeroParcelasCondicaoPagamento);
        }

        /// <summary>
        /// Confirma as transações TEF
        /// </summary>
        /// <param name="formasPagamentosEntidade">Adicione os dados das formas de pagamento caso queira confirmar uma transação específica, caso contrário desconsidere esse parâmetro</param>
        public void ConfirmarTransacao(List<TAB_NotasFormasPagamento> formasPagamentosEntidade = null)
        {
            formasPagamentosEntidade = PopulaFormasPagamento(formasPagamentosEntidade);
            // An empty or null filtered list returns before the provider is called, so nothing is
            // confirmed and nothing is saved.
            if (formasPagamentosEntidade == null || !formasPagamentosEntidade.Any()) return;

            var formasPagamentoTransacao = TEFHelper.ToFormasPagamentosTEF(formasPagamentosEntidade);

            base.ConfirmarTransacao(formasPagamentoTransacao);

            // Only rows whose Cod appears among the converted CodFormaPagamento values are
            // flagged, so a row the conversion drops stays unconfirmed.
            foreach (var w in formasPagamentosEntidade.Where(w => formasPagamentoTransacao.Select(s => s.CodFormaPagamento).Contains(w.Cod)))
            {
                _db.TAB_NotasFormasPagamento.Attach(w);
                w.TEFConfirmado = true;
                // Marking only this property as modified makes SaveChanges update TEFConfirmado
                // alone and leave the attached row's other columns untouched.
                this._db.Entry(w).Property(x => x.TEFConfirmado).IsModified = true;
            }
            _db.SaveChanges();
        }

        private List<TAB_NotasFormasPagamento> BuscarFormasTransacaoTEF(int codFormasPagamento, bool vendaFinalizada)
        {
            var findFormaPagamento = _db.TAB_NotasFormasPagamento.Find(codFormasPagamento);
            // An unknown code yields an empty list, which makes both callers do nothing.
            if (findFormaPagamento == null) return new List<TAB_NotasFormasPagamento>();

            var formasPagamento = new List<TAB_NotasFormasPagamento>();

            if (!vendaFinalizada)
            {
                // Called with no argument, so every pending card row of the user is confirmed
                // before the rows for this NSU are loaded.
                ConfirmarTransacao();
                formasPagamento = ConsultaFormasPagamentoNota(true, findFormaPagamento.NSUCartao);
                // The found row's Valor becomes the total of rows sharing its NSU; rows of 30 and
                // 20 on the same NSU give 50, and no match gives 0. Because Find returns the
                // tracked instance, the later Find in CancelarTransacao sees this total.
                findFormaPagamento.Valor = formasPagamento.GroupBy(x => x.NSUCartao).Select(x => x.Sum(y => y.Valor)).FirstOrDefault();
            }
            else
            {
                formasPagamento.Add(findFormaPagamento);
            }


            return formasPagamento;
        }

        /// <summary>
        /// Faz a chamada do cancelamento da transação com o fornecedor de TEF.
        /// </summary>
        /// <param name="codFormasPagamento">Cód da FORMA de pagamento</param>
        /// <param name="vendaFinalizada">Indica se a venda já foi finalizada</param>
        public string CancelarTransacao(int codFormasPagamento, UpdatePanel upp, bool vendaFinalizada)
        {
            var formasPagamento = BuscarFormasTransacaoTEF(codFormasPagamento, vendaFinalizada);

            if (formasPagamento.Any())
            {
                // Only the requested row goes to the provider. For an open sale its Valor already
                // holds the NSU total.
                string retCancelamento = base.CancelarTransacao(
                    TEFHelper.ToFormaPagamentoTEF(_db.TAB_NotasFormasPagamento.Find(codFormasPagamento)), upp, vendaFinalizada);

                // Rows of a finalized sale are kept; for an open sale every row of the NSU is
                // deleted, and only after the provider call returns, so an exception there deletes
                // nothing.
                if (!vendaFinalizada)
                {
                    _db.TAB_NotasFormasPagamento.RemoveRange(formasPagamento);
                    _db.SaveChanges();
                }

                return retCancelamento;
            }

            return string.Empty;
        }

        public void ExcluirTransacao(int codFormasPagamento, bool vendaFinalizada)
        {
            var formasPagamento = BuscarFormasTransacaoTEF(codFormasPagamento, vendaFinalizada);

            // The lookup still runs for a finalized sale but nothing is removed; for an open sale
            // the rows are deleted without any cancellation sent to the provider.
            if (!vendaFinalizada)
            {
                _db.TAB_NotasFormasPagamento.RemoveRange(formasPagamento);
                _db.SaveChanges();
            }
        }

        public List<string> CancelarTransacaoTEF(List<TAB_NotasFormasPagamento> formasPagamento, UpdatePanel upp, bool exclusaoNota = false)
        {
            var listaCancTEF = new List<string>();

            List<TransacaoFormasPagamento> perBandeiras;
            try
            {
                // Rows already cancelled or not TEF are skipped, and one cancellation is sent per
                // NSU, date, time and network; rows (A, 10), (A, 15) and (B, 40) become two calls,
                // A for 25 and B for 40.
                perBandeiras = formasPagamento
                    .Where(fp => fp.TransacaoTEF.GetValueOrDefault() && !fp.TEFCancelado.GetValueOrDefault())
                    .GroupBy(fp => new { fp.NSUCartao, fp.TEFDataTransacao, fp.TEFHoraTransacao, fp.TEFRedeAdquirente })
                    .Select(g => new TransacaoFormasPagamento()
                    {
                        NSUCartao = g.Key.NSUCartao,
                        TEFDataTransacao = g.Key.TEFDataTransacao.ToString(),
                        TEFHoraTransacao = g.Key.TEFHoraTransacao,
                        TEFRedeAdquirente = g.Key.TEFRedeAdquirente,
                        Valor = g.Sum(x => x.Valor)
                    }).ToList();

                foreach (var parcela in perBandeiras)
                {
                    // Two line breaks are inserted between receipts, so the list alternates
                    // receipt and separator.
                    if (listaCancTEF.Count > 0) listaCancTEF.Add(Environment.NewLine + Environment.NewLine);
                    listaCancTEF.Add(base.CancelarTransacao(parcela, upp, true));

                    // The match is on NSU alone, so every row in the list with that NSU is
                    // flagged, including rows the grouping filter skipped.
                    foreach (var fp in formasPagamento.Where(x => x.NSUCartao == parcela.NSUCartao).ToList())
                    {
                        _db.TAB_NotasFormasPagamento.Attach(fp);
                        fp.TEFCancelado = true;

                        this._db.Entry(fp).Property(x => x.TEFCancelado).IsModified = true;
                    }

                    // Saving after each group keeps earlier cancellations recorded if a later one
                    // throws.
                    _db.SaveChanges();
                }

                if (!exclusaoNota) base.ImprimirComprovante(listaCancTEF, upp);
            }
            catch (Exception ex)
            {
                // Receipts already obtained are printed before rethrowing, since their
                // transactions were cancelled at the provider; the new exception keeps only the
                // message.
                if (listaCancTEF.Count > 0)
                {
                    base.ImprimirComprovante(listaCancTEF, upp);
                }

                throw new Exception(ex.Message);
            }

            return listaCancTEF;
        }

        public void ImprimirComprovante(List<string> comprovantesTEF, UpdatePanel upp)
        {
            base.ImprimirComprovante(comprovantesTEF, upp);
        }

        private List<TAB_NotasFormasPagamento> ConsultaFormasPagamentoNota(bool transacaoTEF, string NSUCartao)
        {
            // Queries through PesquisaPendentesUsuario on the same context, filtered to the card
            // payment type, the transacaoTEF flag and the given NSU.
            var dml = new PesquisaPendentesUsuario(this._db);
            return dml.RetornaFormasDePagamentoPendenteUsuario(Util.FormaPagamento.Cartao, transacaoTEF, NSUCartao);
        }

        private List<TAB_NotasFormasPagamento> PopulaFormasPagamento(List<TAB_NotasFormasPagamento> formasPagamentos)
        {
            if (formasPagamentos == null)
            {
                return ConsultaFormasPagamentoNota(false, string.Empty);
            }
            else
            {
                // A caller's list keeps only card-type rows whose brand has UtilizaTEF set; a null
                // CodBandeirasCartao counts as 0, and the brand codes are loaded once into memory.
                var idTipoCartao = EnumHelper.RetornaIdDoEnumerado<Util.FormaPagamento>(Util.FormaPagamento.Cartao);

                formasPagamentos = formasPagamentos.Where(x => (int?)x.Tipo == idTipoCartao).ToList();

                var bandeirasFormas = _db.TAB_BandeirasCartao.Where(bandeira => bandeira.UtilizaTEF == true).Select(bandeira => bandeira.Cod).ToList();

                return formasPagamentos.Where(x => bandeirasFormas.Contains(x.CodBandeirasCartao.GetValueOrDefault())).ToList();
            }
        }
    }
}
