/*
 * Cancels a romaneio's royalty-credit write-off at the Ralsarex integration and stores the
 * returned status and message on the romaneio row. Cancelar loads the integration configuration
 * into a field and projects the row's write-off date and ID into a Cancelamento, doing nothing if
 * no romaneio has that code. Otherwise it calls the integration with a fresh StatusBaixa that the
 * call fills, writes that status to the row, and passes the same StatusBaixa to
 * VerificarStatusRomaneio. VerificaStatusBaixaCreditosRoyaltiesRalsarexRomaneio builds this class
 * on its own context and calls Cancelar after an integration failure.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Integracoes.BaixaCreditosRoyaltiesRalsarex.Entidades;
using System.Linq;
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.Romaneio
{
    public class CancelaBaixaCreditosRoyaltiesRalsarexRomaneio
    {
        private DataBaseEntities _db;
        private Jalritor.Integracoes.BaixaCreditosRoyaltiesRalsarex.Entidades.Configuracao _configuracao;
        private BaixaCreditosRoyaltiesRalsarex _baixaCreditosRoyaltiesRalsarex;
        public CancelaBaixaCreditosRoyaltiesRalsarexRomaneio(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
            _baixaCreditosRoyaltiesRalsarex = new BaixaCreditosRoyaltiesRalsarex(_db);
        }

        public void Cancelar(int codRomaneio)
        {
            _configuracao = _baixaCreditosRoyaltiesRalsarex.PopulaEntidadeConfiguracao();
            var canclelamento = PopulaEntidadeCancelamento(codRomaneio);

            if (canclelamento != null)
            {
                var statusBaixa = new StatusBaixa();
                var cancelarBaixaCreditosRoyaltiesRalsarex = new Jalritor.Integracoes.BaixaCreditosRoyaltiesRalsarex.BaixaCreditosRoyealtiesRalsarex().asCancelamento(_configuracao);
                cancelarBaixaCreditosRoyaltiesRalsarex.CancelarCreditosRoyalties(canclelamento, statusBaixa);

                SalvarRomaneio(codRomaneio, statusBaixa);
                _baixaCreditosRoyaltiesRalsarex.VerificarStatusRomaneio(codRomaneio, statusBaixa);
            }
        }
        /// <summary>
        /// FirstOrDefault yields null only when no row has this Cod; a row with empty write-off
        /// fields still produces a Cancelamento.
        /// </summary>
        private Cancelamento PopulaEntidadeCancelamento(int codRomaneio) => _db.TAB_Romaneios.Where(romaneio => romaneio.Cod == codRomaneio).Select(romaneio => new Cancelamento
        {
            Date = romaneio.DataBaixaCreditosRoyaltiesRalsarex,
            IDBaixaCredito = romaneio.IDBaixaCreditosRoyaltiesRalsarex
        }).FirstOrDefault();

        private void SalvarRomaneio(int codRomaneio, StatusBaixa statusBaixa)
        {
            var tabRomaneio = _db.TAB_Romaneios.Find(codRomaneio);
            // The enum ID from EnumHelper is cast to byte, so only values from 0 to 255 are stored
            // unchanged.
            tabRomaneio.StatusBaixaCreditosRoyaltiesRalsarex = (byte)EnumHelper.RetornaIdDoEnumerado(statusBaixa.Status);
            tabRomaneio.MensagemBaixaCreditosRoyaltiesRalsarex = statusBaixa.Mensagem;
            _db.Entry(tabRomaneio).Property(props => props.StatusBaixaCreditosRoyaltiesRalsarex).IsModified = true;
            _db.Entry(tabRomaneio).Property(props => props.MensagemBaixaCreditosRoyaltiesRalsarex).IsModified = true;
            if (_configuracao.AccessToken != _configuracao.AccessTokenAtualizado && !string.IsNullOrWhiteSpace(_configuracao.AccessTokenAtualizado))
                _baixaCreditosRoyaltiesRalsarex.AtualizaTokenConfiguradorGraos(_configuracao);
            else
                _db.SaveChanges();
        }
    }
}
