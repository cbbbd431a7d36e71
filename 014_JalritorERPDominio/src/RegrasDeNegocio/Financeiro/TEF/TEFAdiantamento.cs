/*
 * Runs card transactions through the base TEF class for advance payments and keeps the matching
 * TAB_FinanceiroAdiantamentosFormasPagamento rows in step with them, using the one _db context for
 * every query and save. Confirmation marks the confirmed rows in the database. Exclusion and
 * cancellation of a single row first go through BuscarFormasTransacaoTEF. Rows are deleted only
 * when the sale is not finalized. CancelarTransacaoTEFAdiantamento cancels an advance's
 * transactions one NSU at a time, deletes the rows of each, and prints the collected receipts.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations;
using System.Linq;
using System.Web.UI;
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Adiantamentos;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TEF.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TEF
{
    public class TEFAdiantamento : Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TEF.TEF
    {
        private readonly DataBaseEntities _db;


        public TEFAdiantamento(DataBaseEntities db, int codEmpresas) 
            : base(codEmpresas, db)
        {
            // When db is null a new context is created for this class's own queries, while the
            // base constructor still receives db as passed.
            _db = db ?? new DataBaseEntities();
            
        }

        public TransacaoTEFRetorno Transacionar(decimal valor, string numeroDocumento)
        {
            return base.Transacionar(valor, numeroDocumento, 0);
        }

        public void ConfirmarTransacao(List<TAB_FinanceiroAdiantamentosFormasPagamento> formasPagamentosEntidade = null)
        {
            // With no list given, pending card rows not yet marked as TEF are loaded; otherwise
            // the list is narrowed to card rows whose brand uses TEF.
            formasPagamentosEntidade = PopulaFormasPagamento(formasPagamentosEntidade);

            if (formasPagamentosEntidade == null || !formasPagamentosEntidade.Any()) return;

            var formasPagamentoTransacao = TEFHelper.ToFormasPagamentosTEF(formasPagamentosEntidade);
            base.ConfirmarTransacao(formasPagamentoTransacao);

            // Only rows whose Cod came back in the converted list are flagged. Attach plus marking
            // just TEFConfirmado makes SaveChanges update that one column, even for rows loaded
            // outside this context.
            foreach (var e in formasPagamentosEntidade.Where(w => formasPagamentoTransacao.Select(s => s.CodFormaPagamento).Contains(w.Cod)))
            {
                _db.TAB_FinanceiroAdiantamentosFormasPagamento.Attach(e);
                e.TEFConfirmado = true;
				_db.Entry(e).Property(x => x.TEFConfirmado).IsModified = true;
            }

            _db.SaveChanges();
        }

        private List<TAB_FinanceiroAdiantamentosFormasPagamento> BuscarFormasTransacaoTEF(int codFormasPagamento, bool vendaFinalizada)
        {
            // Fazendo a obtenção da forma de pagamento e confirmando na TEF para fazer cancelamento.
            var formasPagamento = _db.TAB_FinanceiroAdiantamentosFormasPagamento.Find(codFormasPagamento);
            // An unknown code yields an empty list, so the callers neither cancel nor delete
            // anything.
            if (formasPagamento == null) return new List<TAB_FinanceiroAdiantamentosFormasPagamento>();

            List<TAB_FinanceiroAdiantamentosFormasPagamento> formasTEF = new List<TAB_FinanceiroAdiantamentosFormasPagamento>();
            // Se a venda não foi finalizada, apenas sai do fluxo pois o record da forma de pagamento será removido
            if (!vendaFinalizada)
            {
                // Pending rows are confirmed first, so the query by NSU with transacaoTEF true can
                // find them.
                ConfirmarTransacao();
                formasTEF = ConsultaFormasPagamentoAdiantamento(true, formasPagamento.NSUCartao);
                // Pesquisa por codFormasPagamento mas pode existir mais de uma forma (que foi parcelada)
                formasPagamento.Valor = formasTEF.GroupBy(x => x.NSUCartao).Select(x => x.Sum(y => y.Valor)).FirstOrDefault();
                // Ordering by a bool puts false first, so the requested row leads the list and is
                // the one FirstOrDefault hands to the base cancellation.
                formasTEF = formasTEF.OrderBy(x => x.Cod != formasPagamento.Cod).ToList();
            }
            else 
            {
                formasTEF.Add(formasPagamento);
            }

            return formasTEF;
        }

        public void ExcluirTransacao(int codFormasPagamento, bool vendaFinalizada)
        {
            var formasPagamentoSelecionada = BuscarFormasTransacaoTEF(codFormasPagamento, vendaFinalizada);

            if (!vendaFinalizada)
            {
                // When the sale is finalized nothing is removed; the lookup alone runs.
                _db.TAB_FinanceiroAdiantamentosFormasPagamento.RemoveRange(formasPagamentoSelecionada);
                _db.SaveChanges();
            }
        }

        public string CancelarTransacao(int codFormasPagamento, UpdatePanel upp, bool vendaFinalizada)
        {
            var formasPagamentoSelecionada = BuscarFormasTransacaoTEF(codFormasPagamento, vendaFinalizada);

            if (formasPagamentoSelecionada.Any())
            {
                // Only the first row, carrying the summed value, is sent for cancellation, while
                // every row of that NSU is removed below.
                var renorno =  base.CancelarTransacao(
                    TEFHelper.ToFormaPagamentoTEF(formasPagamentoSelecionada.FirstOrDefault()), upp, vendaFinalizada);

                if (!vendaFinalizada)
                {
                    _db.TAB_FinanceiroAdiantamentosFormasPagamento.RemoveRange(formasPagamentoSelecionada);
                    _db.SaveChanges();
                }

                return renorno;
            }

            // The empty text means no transaction was found to cancel.
            return string.Empty;
        }

        public void CancelarTransacaoTEFAdiantamento(int codAdiantamento, UpdatePanel upp)
        {
            List<string> lTexto = new List<string>();

            // Gerando uma lista de cancelamento TEF com base no NSU
            var formasPagamentoCancelarInformadas = _db.TAB_FinanceiroAdiantamentosFormasPagamento
                .Where(adn => adn.CodFinanceiroAdiantamentos == codAdiantamento && (adn.TransacaoTEF == true))
                .GroupBy(x => x.NSUCartao)
                .ToList()
                .Select(x => new TransacaoFormasPagamento
                {
                    NSUCartao = x.First()?.NSUCartao,
                    TEFDataTransacao = x.First()?.TEFDataTransacao.ToString(),
                    TEFHoraTransacao = x.First()?.TEFHoraTransacao,
                    Valor = x.Sum(y => y.Valor),
                    TEFRedeAdquirente = x.First()?.TEFRedeAdquirente
                });


            try
            {
                foreach (TransacaoFormasPagamento pagamento in formasPagamentoCancelarInformadas)
                {
                    // A blank line separates each receipt text from the one before.
                    if (lTexto.Count > 0)
                        lTexto.Add(Environment.NewLine + Environment.NewLine);
                        
                    lTexto.Add(CancelarTransacao(pagamento, upp, true));
                    
                    // Removes every row with this NSU, not only this advance's rows, and saves
                    // after each cancellation, so work done before a later failure stays
                    // committed.
                    _db.TAB_FinanceiroAdiantamentosFormasPagamento.RemoveRange(_db.TAB_FinanceiroAdiantamentosFormasPagamento.Where(x => x.NSUCartao == pagamento.NSUCartao).ToList());
                    _db.SaveChanges();
                }

                base.ImprimirComprovante(lTexto, upp);
            }
            catch (RegraDeNegocioException ex)
            {
                // Receipts for the cancellations that already succeeded are still printed before
                // the error is raised again with its message only.
                if (lTexto.Count > 0)
                {
                    base.ImprimirComprovante(lTexto, upp);
                }

                throw new RegraDeNegocioException(ex.Message);
            }
        }

        private List<TAB_FinanceiroAdiantamentosFormasPagamento> ConsultaFormasPagamentoAdiantamento(bool transacaoTEF, string NSUCartao)
        {
            var formas = new PesquisaPendentesUsuario(_db);
            return formas.RetornaFormasDePagamentoPendenteUsuario(Util.FormaPagamento.Cartao, transacaoTEF, NSUCartao);
        }

        private List<TAB_FinanceiroAdiantamentosFormasPagamento> PopulaFormasPagamento(List<TAB_FinanceiroAdiantamentosFormasPagamento> formasPagamentos)
        {
            if (formasPagamentos == null)
            {
                return ConsultaFormasPagamentoAdiantamento(false, String.Empty);
            }

            var idTipoCartao = EnumHelper.RetornaIdDoEnumerado(Jalritor.Util.FormaPagamento.Cartao);

            formasPagamentos = formasPagamentos.Where(x => x.Tipo == idTipoCartao).ToList();

            var bandeirasFormas = _db.TAB_BandeirasCartao
                .Where(bandeira => bandeira.UtilizaTEF == true)
                .Select(bandeira => bandeira.Cod).ToList();

            // A null brand code is read as 0 when matched against the TEF-enabled brands.
            return formasPagamentos.Where(x => bandeirasFormas.Contains(x.CodBandeirasCartao.GetValueOrDefault())).ToList();
        }
    }
}
