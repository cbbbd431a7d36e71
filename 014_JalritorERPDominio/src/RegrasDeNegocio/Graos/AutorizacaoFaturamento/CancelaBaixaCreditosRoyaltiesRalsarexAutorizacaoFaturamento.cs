/*
 * Cancels an earlier Ralsarex royalty credit write-off for one billing authorization item.
 * Cancelar loads the configuration into a field that SalvarAutorizacaoFaturamento later reads. It
 * builds the cancellation request from the item's stored write-off date and credit ID, then
 * refreshes the write-off status into statusBaixa. The cancel request is sent only when a request
 * was found and that status is Sucesso. The outcome's status and message are then written to the
 * item, and the shared helper re-checks the status, persisting only when persistir is true.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Integracoes.BaixaCreditosRoyaltiesRalsarex;
using Jalritor.Integracoes.BaixaCreditosRoyaltiesRalsarex.Entidades;
using Evvavex.Util;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.AutorizacaoFaturamento
{
    using Integracoes = Jalritor.Integracoes;
    public class CancelaBaixaCreditosRoyaltiesRalsarexAutorizacaoFaturamento
    {
        private DataBaseEntities _db;
        private BaixaCreditosRoyaltiesRalsarex _baixaCreditosRoyaltiesRalsarex;
        private Configuracao _configuracao;

        public CancelaBaixaCreditosRoyaltiesRalsarexAutorizacaoFaturamento(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
            _baixaCreditosRoyaltiesRalsarex = new BaixaCreditosRoyaltiesRalsarex(_db);
        }

        public void Cancelar(int codAutorizacaoFaturamentoItem, StatusBaixa statusBaixa = null, bool persistir = false)
        {
            _configuracao = _baixaCreditosRoyaltiesRalsarex.PopulaEntidadeConfiguracao();
            var cancelamento = PopulaEntidadeCancelamento(codAutorizacaoFaturamentoItem);
            // A caller-supplied statusBaixa is filled in place, so the caller can read the outcome
            // afterwards.
            statusBaixa = statusBaixa ?? new StatusBaixa();

            // The status check runs with asNoException, and its result in statusBaixa decides
            // whether the cancellation goes ahead.
            new VerificaStatusBaixaCreditosRoyaltiesRalsarexAutorizacaoFaturamento(_db).asNoException().Verificar(codAutorizacaoFaturamentoItem, statusBaixa);
            if (cancelamento != null && statusBaixa.Status == Integracoes.BaixaCreditosRoyaltiesRalsarex.Status.Sucesso)
            {
                new BaixaCreditosRoyealtiesRalsarex().asCancelamento(_configuracao).CancelarCreditosRoyalties(cancelamento, statusBaixa);
                SalvarAutorizacaoFaturamento(codAutorizacaoFaturamentoItem, statusBaixa);
                _baixaCreditosRoyaltiesRalsarex.VerificarStatusAutorizacaoFaturamentoItem(codAutorizacaoFaturamentoItem, statusBaixa, persistir);
            }
        }

        private Cancelamento PopulaEntidadeCancelamento(int codAutorizacaoFaturamentoItens)
        {
            // The inner join drops an item whose header row is missing, so FirstOrDefault returns
            // null and Cancelar skips the remote call. Only item columns end up in the
            // Cancelamento.
            return _db.TAB_AutorizacaoFaturamentoNewItens
                .Join(
                    _db.TAB_AutorizacaoFaturamentoNew, itemAf => itemAf.CodAutorizacaoFaturamentoNew, autorizacaoFat => autorizacaoFat.Cod,
                    (itemAf, autorizacaoFat) => new { itemAf, autorizacaoFat }
                )
                .Where(h => h.itemAf.Cod == codAutorizacaoFaturamentoItens)
                .Select(h => new Cancelamento(){Date = h.itemAf.DataBaixaCreditosRoyaltiesRalsarex, IDBaixaCredito = h.itemAf.IDBaixaCreditosRoyaltiesRalsarex }).FirstOrDefault();
        }

        private void SalvarAutorizacaoFaturamento(int codAutorizacaoFaturamentoItem, StatusBaixa statusBaixa)
        {
            var autorizacaoFaturamento = _db.TAB_AutorizacaoFaturamentoNewItens.Find(codAutorizacaoFaturamentoItem);
            // The Status enum is converted through EnumHelper to an id and stored as a byte
            // column.
            autorizacaoFaturamento.StatusBaixaCreditosRoyaltiesRalsarex = (byte)EnumHelper.RetornaIdDoEnumerado<Jalritor.Integracoes.BaixaCreditosRoyaltiesRalsarex.Status>(statusBaixa.Status);
            autorizacaoFaturamento.MensagemBaixaCreditosRoyaltiesRalsarex = statusBaixa.Mensagem;
            _db.Entry(autorizacaoFaturamento).Property(props => props.StatusBaixaCreditosRoyaltiesRalsarex).IsModified =
            _db.Entry(autorizacaoFaturamento).Property(props => props.MensagemBaixaCreditosRoyaltiesRalsarex).IsModified = true;

            // A new, non-blank token takes the token update path in place of SaveChanges.
            // Otherwise SaveChanges commits the status and message.
            if (_configuracao.AccessToken != _configuracao.AccessTokenAtualizado && !string.IsNullOrWhiteSpace(_configuracao.AccessTokenAtualizado))
                _baixaCreditosRoyaltiesRalsarex.AtualizaTokenConfiguradorGraos(_configuracao);
            else
                _db.SaveChanges();
        }
    }
}
