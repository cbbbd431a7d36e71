/*
 * Sends a royalty credit write-off for one billing authorization item to the Ralsarex integration
 * and records the result on that item. Baixar loads the configuration into a field that
 * SalvarAutorizacaoFaturamento reads later, so Baixar must run first. It builds the request with
 * PopulaEntidadeBaixaCredito and does nothing if that returns null. Otherwise it submits the
 * request, waits, stores the returned credit ID and asks the shared helper to check the item's
 * status without persisting. The helper is built on the same context, so it sees entities this
 * class changes.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Integracoes.BaixaCreditosRoyaltiesRalsarex;
using Jalritor.Integracoes.BaixaCreditosRoyaltiesRalsarex.Entidades;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.AutorizacaoFaturamento
{
    public partial class BaixaCreditosRoyaltiesRalsarexAutorizacaoFaturamento
    {
        private DataBaseEntities _db;
        private BaixaCreditosRoyaltiesRalsarex _baixaCreditosRoyaltiesRalsarex;
        private Configuracao _configuracao;

        public BaixaCreditosRoyaltiesRalsarexAutorizacaoFaturamento(DataBaseEntities db = null)
        {
            // When no context is passed, this instance owns a new one. Either way it is shared
            // with the integration helper below.
            _db = db ?? new DataBaseEntities();
            _baixaCreditosRoyaltiesRalsarex = new BaixaCreditosRoyaltiesRalsarex(_db);
        }

        public void Baixar(int codAutorizacaoFaturamentoItens)
        {
            _configuracao = _baixaCreditosRoyaltiesRalsarex.PopulaEntidadeConfiguracao();

            var baixaCredito = PopulaEntidadeBaixaCredito(codAutorizacaoFaturamentoItens);
            if (baixaCredito != null)
            {
                var statusBaixa = new StatusBaixa();
                // The remote call fills statusBaixa and sets baixaCredito.IDBaixaCredito, which is
                // saved in the next steps.
                new BaixaCreditosRoyealtiesRalsarex()
                    .asBaixaCredito(_configuracao)
                    .BaixarCreditosRoyalties(baixaCredito, statusBaixa);
                // Blocks the calling thread for 1500 ms before the save and status check run.
                System.Threading.Thread.Sleep(1500);
                SalvarAutorizacaoFaturamento(codAutorizacaoFaturamentoItens, baixaCredito);
                // The final false is passed as the persistir argument, unlike the cancel flow,
                // which lets its caller choose.
                _baixaCreditosRoyaltiesRalsarex.VerificarStatusAutorizacaoFaturamentoItem(codAutorizacaoFaturamentoItens, statusBaixa, false);
            }
        }

        private void SalvarAutorizacaoFaturamento(int codAutorizacaoFaturamentoItens, BaixaCredito baixaCredito)
        {
            var autorizacaoFaturamento = _db.TAB_AutorizacaoFaturamentoNewItens.Find(codAutorizacaoFaturamentoItens);
            autorizacaoFaturamento.IDBaixaCreditosRoyaltiesRalsarex = baixaCredito.IDBaixaCredito;
            autorizacaoFaturamento.RegistrarBaixaCreditosRoyaltiesRalsarex = true;
            // A chained assignment flags both properties as modified in a single statement.
            _db.Entry(autorizacaoFaturamento).Property(props => props.IDBaixaCreditosRoyaltiesRalsarex).IsModified =
            _db.Entry(autorizacaoFaturamento).Property(props => props.RegistrarBaixaCreditosRoyaltiesRalsarex).IsModified = true;

            // If the remote call produced a new, non-blank token, the token update call is made in
            // place of SaveChanges. Otherwise SaveChanges commits the two flagged properties.
            if (_configuracao.AccessToken != _configuracao.AccessTokenAtualizado && !string.IsNullOrWhiteSpace(_configuracao.AccessTokenAtualizado))
                _baixaCreditosRoyaltiesRalsarex.AtualizaTokenConfiguradorGraos(_configuracao);
            else
                _db.SaveChanges();
        }
    }
}
