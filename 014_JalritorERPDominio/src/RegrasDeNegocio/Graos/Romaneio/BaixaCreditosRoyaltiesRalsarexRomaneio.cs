/*
 * Sends the royalty-credit write-off for one romaneio to the Ralsarex integration and records the
 * outcome on the romaneio row. Baixar loads the integration configuration into a field and builds
 * the request for the given code, doing nothing when that request is null. Otherwise it calls the
 * integration with a fresh StatusBaixa and waits 1.5 seconds. It then stores the returned
 * IDBaixaCredito, flags the row for registration, and passes the same StatusBaixa to
 * VerificarStatusRomaneio. The configuration must be loaded first because SalvarRomaneio compares
 * its tokens.
 */
using System.Threading;
using Evvavex.Util;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Integracoes.BaixaCreditosRoyaltiesRalsarex.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.Romaneio
{
    public partial class BaixaCreditosRoyaltiesRalsarexRomaneio
    {
        private DataBaseEntities _db;
        private Jalritor.Integracoes.BaixaCreditosRoyaltiesRalsarex.Entidades.Configuracao _configuracao;
        private BaixaCreditosRoyaltiesRalsarex _baixaCreditosRoyaltiesRalsarex;
        public BaixaCreditosRoyaltiesRalsarexRomaneio(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
            _baixaCreditosRoyaltiesRalsarex = new BaixaCreditosRoyaltiesRalsarex(_db);
        }


        public void Baixar(int codRomaneio)
        {
            _configuracao = _baixaCreditosRoyaltiesRalsarex.PopulaEntidadeConfiguracao();
            var baixaCredito = PopulaEntidadeBaixaCredito(codRomaneio);

            if (baixaCredito != null)
            {
                var statusBaixa = new StatusBaixa();
                var baixarCreditosRoyaltiesRalsarex = new Jalritor.Integracoes.BaixaCreditosRoyaltiesRalsarex.BaixaCreditosRoyealtiesRalsarex().asBaixaCredito(_configuracao);
                baixarCreditosRoyaltiesRalsarex.BaixarCreditosRoyalties(baixaCredito, statusBaixa);

                // Blocks the calling thread for 1500 ms before the row is written and the status
                // check runs.
                Thread.Sleep(1500);

                SalvarRomaneio(codRomaneio, baixaCredito);
                _baixaCreditosRoyaltiesRalsarex.VerificarStatusRomaneio(codRomaneio, statusBaixa);
            }
        }

        private void SalvarRomaneio(int codRomaneio, BaixaCredito baixaCredito)
        {
            var tabRomaneio = _db.TAB_Romaneios.Find(codRomaneio);
            tabRomaneio.IDBaixaCreditosRoyaltiesRalsarex = baixaCredito.IDBaixaCredito;
            tabRomaneio.RegistrarBaixaCreditosRoyaltiesRalsarex = true;
            _db.Entry(tabRomaneio).Property(props => props.IDBaixaCreditosRoyaltiesRalsarex).IsModified = true;
            _db.Entry(tabRomaneio).Property(props => props.RegistrarBaixaCreditosRoyaltiesRalsarex).IsModified = true;
            // Only one branch runs. A refreshed, non-blank token goes through
            // AtualizaTokenConfiguradorGraos, which was built on this same context; otherwise
            // SaveChanges commits the two flagged properties.
            if (_configuracao.AccessToken != _configuracao.AccessTokenAtualizado && !string.IsNullOrWhiteSpace(_configuracao.AccessTokenAtualizado))
                _baixaCreditosRoyaltiesRalsarex.AtualizaTokenConfiguradorGraos(_configuracao);
            else
                _db.SaveChanges();
        }
    }
}
