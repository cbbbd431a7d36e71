/*
 * Asks the Ralsarex integration for the current state of royalty-credit write-offs and writes
 * status, quantity, message and date back to romaneio rows. Verificar handles one romaneio when
 * the code is positive, and otherwise every pending row from BuscaListaRomaneios, reusing the
 * caller's single StatusBaixa for every integration call. Per-row error messages are gathered in a
 * list and turned into one RegraDeNegocioException at the end. In batch mode, a row that reports
 * FalhaIntegracao is cancelled through CancelaBaixaCreditosRoyaltiesRalsarexRomaneio and checked
 * again. Cancelar saves through the same context, so it can also commit edits to earlier batch
 * rows that are still pending.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity;
using System.Linq;
using Evvavex.Util;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.Entidades;
using Jalritor.Integracoes.BaixaCreditosRoyaltiesRalsarex;
using Jalritor.Integracoes.BaixaCreditosRoyaltiesRalsarex.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.Romaneio
{
    public class VerificaStatusBaixaCreditosRoyaltiesRalsarexRomaneio
    {
        private DataBaseEntities _db;
        private CancelaBaixaCreditosRoyaltiesRalsarexRomaneio _cancelaBaixaCreditosRoyaltiesRalsarex { get; set; }
        private TAB_Romaneios _tabRomaneio = new TAB_Romaneios();
        private BaixaCreditosRoyaltiesRalsarex _baixaCreditosRoyaltiesRalsarex;
        private Configuracao _configuracao;
        private Jalritor.Integracoes.BaixaCreditosRoyaltiesRalsarex.BaixaCreditosRoyealtiesRalsarex _baixaCreditosRoyealtiesRalsarexIntegracao;
        public VerificaStatusBaixaCreditosRoyaltiesRalsarexRomaneio(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
            _cancelaBaixaCreditosRoyaltiesRalsarex = new CancelaBaixaCreditosRoyaltiesRalsarexRomaneio(_db);
            _baixaCreditosRoyaltiesRalsarex = new BaixaCreditosRoyaltiesRalsarex(_db);
        }

         /// <summary>
         /// statusBaixa is passed by ref, but only its contents change here. Every integration call
         /// fills that same instance, so after a batch it holds the last checked row's result.
         /// </summary>
         public void Verificar(int codRomaneio, ref StatusBaixa statusBaixa)
        {
            try
            {
                _configuracao = _baixaCreditosRoyaltiesRalsarex.PopulaEntidadeConfiguracao();
                _baixaCreditosRoyealtiesRalsarexIntegracao = new Jalritor.Integracoes.BaixaCreditosRoyaltiesRalsarex.BaixaCreditosRoyealtiesRalsarex().asVerificaStatus(_configuracao);
                var erros = new List<string>();

                if (codRomaneio > 0)
                {
                    // Only rows not already Cancelado and flagged for registration qualify.
                    // AsNoTracking keeps this read detached, and SalvarRomaneio later loads the
                    // row tracked via Find. A missing or ineligible row gives a null ID, and
                    // nothing happens.
                    var idBaixa = _db.TAB_Romaneios.AsNoTracking().FirstOrDefault(x => x.Cod == codRomaneio && x.StatusBaixaCreditosRoyaltiesRalsarex != (byte)Status.Cancelado && x.RegistrarBaixaCreditosRoyaltiesRalsarex == true)?.IDBaixaCreditosRoyaltiesRalsarex;

                    if (!string.IsNullOrWhiteSpace(idBaixa))
                    {
                        _baixaCreditosRoyealtiesRalsarexIntegracao.VerificarCreditosRoyalties(idBaixa, statusBaixa);
                        SalvarRomaneio(codRomaneio, statusBaixa, erros);
                    }
                }
                else
                {
                    var listaRomaneio = BuscaListaRomaneios();
                    if (listaRomaneio.Count > 0)
                    {
                        for (var i = 0; i < listaRomaneio.Count; i++)
                        {
                            var romaneio = listaRomaneio[i];
                            // Rows with no write-off ID are skipped and keep their stored status.
                            if (string.IsNullOrWhiteSpace(romaneio.IDBaixaCreditosRoyaltiesRalsarex))
                                continue;
                            _baixaCreditosRoyealtiesRalsarexIntegracao.VerificarCreditosRoyalties(romaneio.IDBaixaCreditosRoyaltiesRalsarex, statusBaixa);
                            SalvarRomaneios(romaneio, statusBaixa, erros);
                        }


                        // In batch mode all rows are committed once here, after the loop, unless a
                        // refreshed token routes them through AtualizaTokenConfiguradorGraos.
                        // Single mode commits inside SalvarRomaneio instead.
                        if(_configuracao.AccessToken != _configuracao.AccessTokenAtualizado && !string.IsNullOrWhiteSpace(_configuracao.AccessTokenAtualizado))
                            _baixaCreditosRoyaltiesRalsarex.AtualizaTokenConfiguradorGraos(_configuracao);
                        else
                            _db.SaveChanges();
                    }
                }

                // Example: errors from two rows produce the generic message, while exactly one
                // error is rethrown with its own text. Rows already saved stay saved even when
                // this throws.
                if (erros.Count > 1)
                    throw new RegraDeNegocioException("Ocorreram erros de baixa de créditos de royalties em mais de um romaneio.");
                else if (erros.Count > 0)
                    throw new RegraDeNegocioException(erros[0]);
            }
            catch (RegraDeNegocioException)
            {
                throw;
            }
        }

        /// <summary>
        /// Single-row save. Unlike SalvarRomaneios, it also assigns the date, falling back to
        /// today's date formatted yyyy-MM-dd when DataCriacao is null, and it commits immediately.
        /// </summary>
        private void SalvarRomaneio(int codRomaneio, StatusBaixa statusBaixa, List<string> erros)
        {
            _tabRomaneio = _db.TAB_Romaneios.Find(codRomaneio);
            _tabRomaneio.StatusBaixaCreditosRoyaltiesRalsarex = (byte)EnumHelper.RetornaIdDoEnumerado(statusBaixa.Status);
            _tabRomaneio.QuantidadeBaixaCreditosRoyaltiesRalsarex = statusBaixa.Quantidade;
            _tabRomaneio.MensagemBaixaCreditosRoyaltiesRalsarex = statusBaixa.Mensagem;
            _tabRomaneio.DataBaixaCreditosRoyaltiesRalsarex = ConversorHelper.Date(statusBaixa.DataCriacao ?? DateTime.Now.ToString("yyyy-MM-dd"));
            if (!string.IsNullOrWhiteSpace(statusBaixa.MensagemErro))
                erros.Add(statusBaixa.MensagemErro);

            _db.Entry(_tabRomaneio).Property(props => props.StatusBaixaCreditosRoyaltiesRalsarex).IsModified = true;
            _db.Entry(_tabRomaneio).Property(props => props.QuantidadeBaixaCreditosRoyaltiesRalsarex).IsModified = true;
            _db.Entry(_tabRomaneio).Property(props => props.MensagemBaixaCreditosRoyaltiesRalsarex).IsModified = true;
            _db.Entry(_tabRomaneio).Property(props => props.DataBaixaCreditosRoyaltiesRalsarex).IsModified = true;

            if (_configuracao.AccessToken != _configuracao.AccessTokenAtualizado && !string.IsNullOrWhiteSpace(_configuracao.AccessTokenAtualizado))
                _baixaCreditosRoyaltiesRalsarex.AtualizaTokenConfiguradorGraos(_configuracao);
            else
                _db.SaveChanges();
        }
        /// <summary>
        /// Projects only the fields the batch check uses. Every returned ticket has
        /// RegistrarBaixaCreditosRoyaltiesRalsarex set.
        /// </summary>
        private List<MV_BaixaCreditosRoyaltiesRalsarexRomaneio> BuscaListaRomaneios()
        {
            // && binds tighter than ||. A row flagged for registration therefore qualifies when
            // any of these holds: status Aprovado; status Reprovado with write-off SemRegistro;
            // write-off ParaBaixar whatever its status; or status Cancelado with write-off not yet
            // Cancelado. Example: an Aprovado row whose write-off is already Cancelado still
            // qualifies.
            return (from romaneios in _db.TAB_Romaneios
                    where (romaneios.Status == (byte)Romaneio.Entidades.TAB_Status_Romaneios.Aprovado || romaneios.Status == (byte)Romaneio.Entidades.TAB_Status_Romaneios.Reprovado && romaneios.StatusBaixaCreditosRoyaltiesRalsarex == (byte)Status.SemRegistro || romaneios.StatusBaixaCreditosRoyaltiesRalsarex == (byte)Status.ParaBaixar || romaneios.Status == (byte)Romaneio.Entidades.TAB_Status_Romaneios.Cancelado && romaneios.StatusBaixaCreditosRoyaltiesRalsarex != (byte)Status.Cancelado) && romaneios.RegistrarBaixaCreditosRoyaltiesRalsarex == true
                    select new MV_BaixaCreditosRoyaltiesRalsarexRomaneio
                    {
                        Cod = romaneios.Cod,
                        IDBaixaCreditosRoyaltiesRalsarex = romaneios.IDBaixaCreditosRoyaltiesRalsarex,
                        Quantidade = romaneios.QuantidadeBaixaCreditosRoyaltiesRalsarex,
                        Status = romaneios.Status,
                        StatusBaixaCreditosRoyaltiesRalsarex = romaneios.StatusBaixaCreditosRoyaltiesRalsarex,
                    }).ToList();
        }

        /// <summary>
        /// Batch-row update whose changes are only tracked here and committed by Verificar after
        /// the loop. DataBaixaCreditosRoyaltiesRalsarex is flagged modified but keeps the value
        /// Find loaded.
        /// </summary>
        private void SalvarRomaneios(MV_BaixaCreditosRoyaltiesRalsarexRomaneio romaneio, StatusBaixa statusBaixa, List<string> erros)
        {
            _tabRomaneio = _db.TAB_Romaneios.Find(romaneio.Cod);
            _tabRomaneio.StatusBaixaCreditosRoyaltiesRalsarex = (byte)EnumHelper.RetornaIdDoEnumerado(statusBaixa.Status);
            _tabRomaneio.QuantidadeBaixaCreditosRoyaltiesRalsarex = statusBaixa.Quantidade;
            _tabRomaneio.MensagemBaixaCreditosRoyaltiesRalsarex = statusBaixa.Mensagem;

            _db.Entry(_tabRomaneio).Property(props => props.StatusBaixaCreditosRoyaltiesRalsarex).IsModified = true;
            _db.Entry(_tabRomaneio).Property(props => props.QuantidadeBaixaCreditosRoyaltiesRalsarex).IsModified = true;
            _db.Entry(_tabRomaneio).Property(props => props.MensagemBaixaCreditosRoyaltiesRalsarex).IsModified = true;
            _db.Entry(_tabRomaneio).Property(props => props.DataBaixaCreditosRoyaltiesRalsarex).IsModified = true;

            if (!string.IsNullOrWhiteSpace(statusBaixa.MensagemErro))
                erros.Add(statusBaixa.MensagemErro);

            // On FalhaIntegracao the write-off is cancelled and the same StatusBaixa is checked
            // again. An exception from either call becomes one more entry in erros instead of
            // stopping the batch. Cancelar shares this context, so its Find returns this same
            // tracked row, and its status and message replace the ones just set.
            if (statusBaixa.Status == Jalritor.Integracoes.BaixaCreditosRoyaltiesRalsarex.Status.FalhaIntegracao)
            {
                try
                {
                    _cancelaBaixaCreditosRoyaltiesRalsarex.Cancelar(_tabRomaneio.Cod);
                    _baixaCreditosRoyealtiesRalsarexIntegracao.VerificarCreditosRoyalties(romaneio.IDBaixaCreditosRoyaltiesRalsarex, statusBaixa);
                }
                catch (Exception ex)
                {
                    erros.Add(ex.Message);
                }
            }
        }
    }
}
