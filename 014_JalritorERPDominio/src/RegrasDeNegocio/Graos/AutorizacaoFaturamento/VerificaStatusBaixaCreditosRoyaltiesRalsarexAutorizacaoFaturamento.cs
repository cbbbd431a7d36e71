/*
 * Checks the royalty-credit write-off status of billing authorization items against the external
 * integration and records each answer on the item row. Verificar runs in one of two modes: for a
 * single item code, or for all items that are pending or approved with an integration ID. The
 * configuration is loaded at the start of each Verificar call. The save helpers read it to decide
 * whether to refresh the stored access token or call SaveChanges. One StatusBaixa instance is
 * filled for every item, and its error messages are gathered into a list that decides the final
 * exception.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.Entidades;
using Jalritor.Integracoes.BaixaCreditosRoyaltiesRalsarex;
using Jalritor.Integracoes.BaixaCreditosRoyaltiesRalsarex.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.AutorizacaoFaturamento
{
    public class VerificaStatusBaixaCreditosRoyaltiesRalsarexAutorizacaoFaturamento
    {
        /// <summary>
        /// The cancellation helper and the integration wrapper below are built on this same
        /// context, so all three work on one change tracker.
        /// </summary>
        private DataBaseEntities _db;
        private CancelaBaixaCreditosRoyaltiesRalsarexAutorizacaoFaturamento _cancelaBaixaCreditosRoyaltiesRalsarex { get; set; }

        private BaixaCreditosRoyaltiesRalsarex _baixaCreditosRoyaltiesRalsarex;
        /// <summary>
        /// Assigned at the start of each Verificar call and read by both save helpers; calling them
        /// before that would find it unset.
        /// </summary>
        private Configuracao _configuracao;

        /// <summary>
        /// When true, Verificar throws the collected integration errors and rethrows failures;
        /// asNoException turns both off.
        /// </summary>
        private bool _retornaException = true;

        public VerificaStatusBaixaCreditosRoyaltiesRalsarexAutorizacaoFaturamento(DataBaseEntities db = null)
        {
            _db = (db == null) ? new DataBaseEntities() : db;
            _cancelaBaixaCreditosRoyaltiesRalsarex = new CancelaBaixaCreditosRoyaltiesRalsarexAutorizacaoFaturamento(_db);

            _baixaCreditosRoyaltiesRalsarex = new BaixaCreditosRoyaltiesRalsarex(_db);
        }

        /// <summary>
        /// Fluent switch that makes Verificar swallow every error, so it can be chained as new
        /// ...().asNoException().Verificar(...).
        /// </summary>
        public VerificaStatusBaixaCreditosRoyaltiesRalsarexAutorizacaoFaturamento asNoException()
        {
            _retornaException = false;
            return this;
        }

        public void Verificar(int codAutorizacaoFaturamentoItens = 0, StatusBaixa statusBaixa = null)
        {
            try
            {
                // Callers may pass their own instance to read the last status afterwards; it is
                // overwritten by each item checked.
                if (statusBaixa == null)
                    statusBaixa = new StatusBaixa();

                _configuracao = _baixaCreditosRoyaltiesRalsarex.PopulaEntidadeConfiguracao();

                var _baixaIntegracao = new BaixaCreditosRoyealtiesRalsarex()
                    .asVerificaStatus(_configuracao);

                var _erros = new List<string>();
                
                //Verifica se informou algum item
                if (codAutorizacaoFaturamentoItens > 0)
                {
                    string _idBaixaCreditos = BuscaIDAutorizacaoFaturamentoItem(codAutorizacaoFaturamentoItens);

                    // A null or blank ID means no eligible item was found, so nothing is checked
                    // or saved and no error is raised.
                    if (!string.IsNullOrWhiteSpace(_idBaixaCreditos))
                    {
                        _baixaIntegracao.VerificarCreditosRoyalties(_idBaixaCreditos, statusBaixa);
                        SalvarAutorizacaoFaturamentoItem(codAutorizacaoFaturamentoItens, statusBaixa, _erros);
                    }
                }
                else //Verifica todos os itens pendentes e aprovados
                {
                    List<MV_BaixaCreditosRoyaltiesRalsarexRomaneio> _autorizacaoItens = BuscaListaAutorizacaoFaturamentoItem();
                    if (_autorizacaoItens.Count > 0)
                    {
                        for (int i = 0; i < _autorizacaoItens.Count; i++)
                        {
                            MV_BaixaCreditosRoyaltiesRalsarexRomaneio _autorizacaoItem = _autorizacaoItens[i];
                            // Rows with a blank integration ID are skipped without touching their
                            // status.
                            if (string.IsNullOrWhiteSpace(_autorizacaoItem.IDBaixaCreditosRoyaltiesRalsarex))
                                continue;
                            _baixaIntegracao.VerificarCreditosRoyalties(_autorizacaoItem.IDBaixaCreditosRoyaltiesRalsarex, statusBaixa);
                            SalvarAutorizacaoFaturamentoItemLista(_autorizacaoItem.Cod, statusBaixa, _erros, _autorizacaoItem);
                        }

                        // In batch mode the per-item helper does not save. This single step
                        // persists all items, either through the token refresh or through
                        // SaveChanges.
                        if (_configuracao.AccessToken != _configuracao.AccessTokenAtualizado && !string.IsNullOrWhiteSpace(_configuracao.AccessTokenAtualizado))
                            _baixaCreditosRoyaltiesRalsarex.AtualizaTokenConfiguradorGraos(_configuracao);
                        else
                            _db.SaveChanges();
                    }
                }

                if (_retornaException)
                {
                    // Two or more errors give one generic message; exactly one error is thrown
                    // with its own text.
                    if (_erros.Count > 1)
                        throw new RegraDeNegocioException("Ocorreram erros de baixa de créditos de royalties em mais de um item.");
                    else if (_erros.Count > 0)
                        throw new RegraDeNegocioException(_erros[0]);
                }
            }
            catch (Exception e)
            {
                // Every caught exception, including the business ones thrown above, reaches the
                // caller as a plain Exception carrying only the message; with the flag off,
                // nothing is thrown.
                if (_retornaException)
                    throw new Exception(e.Message);
            }
        }

        /// <summary>
        /// Returns the item's integration ID only when the item is flagged for registration and not
        /// yet written off by quantity; otherwise FirstOrDefault yields null.
        /// </summary>
        private string BuscaIDAutorizacaoFaturamentoItem(int codAutorizacaoFaturamentoItens)
        {
            return (from itemAf in _db.TAB_AutorizacaoFaturamentoNewItens.AsNoTracking()
                    join autorizacaoFat in _db.TAB_AutorizacaoFaturamentoNew.AsNoTracking()
                       on itemAf.CodAutorizacaoFaturamentoNew equals autorizacaoFat.Cod
                    where
                       itemAf.Cod == codAutorizacaoFaturamentoItens
                    && itemAf.StatusBaixaCreditosRoyaltiesRalsarex != (int)Status.BaixaEfetivaPorQuantidade
                    && itemAf.RegistrarBaixaCreditosRoyaltiesRalsarex == true
                    select itemAf.IDBaixaCreditosRoyaltiesRalsarex).FirstOrDefault();
        }
        
        /// <summary>
        /// Selects items awaiting write-off, and approved items that already have an integration
        /// ID. The query is tracked, unlike the single-item lookup.
        /// </summary>
        private List<MV_BaixaCreditosRoyaltiesRalsarexRomaneio> BuscaListaAutorizacaoFaturamentoItem()
        {
            return (from itemAf in _db.TAB_AutorizacaoFaturamentoNewItens
                        where 
                        itemAf.StatusBaixaCreditosRoyaltiesRalsarex == (int)Status.ParaBaixar
                        || (itemAf.StatusBaixaCreditosRoyaltiesRalsarex == (int)Status.Aprovado
                        && !string.IsNullOrEmpty(itemAf.IDBaixaCreditosRoyaltiesRalsarex))
                         select new MV_BaixaCreditosRoyaltiesRalsarexRomaneio
                         {
                             Cod = itemAf.Cod,
                             IDBaixaCreditosRoyaltiesRalsarex = itemAf.IDBaixaCreditosRoyaltiesRalsarex,
                             Quantidade = itemAf.QuantidadeBaixaCreditosRoyaltiesRalsarex,
                             StatusBaixaCreditosRoyaltiesRalsarex = itemAf.StatusBaixaCreditosRoyaltiesRalsarex
                         }).ToList();
        }

        private void SalvarAutorizacaoFaturamentoItem(int codAutorizacaoFaturamentoItens, StatusBaixa statusBaixa, List<string> erros)
        {
            //Atualiza status de acordo com o retorno da integração
            var _itemEntity = new TAB_AutorizacaoFaturamentoNewItens();
            // The status from the integration is turned into its enum id and stored as a byte. A
            // missing creation date falls back to today, formatted yyyy-MM-dd before conversion.
            _itemEntity = _db.TAB_AutorizacaoFaturamentoNewItens.Find(codAutorizacaoFaturamentoItens);
            _itemEntity.StatusBaixaCreditosRoyaltiesRalsarex = (byte)Evvavex.Util.EnumHelper.RetornaIdDoEnumerado<Status>(statusBaixa.Status);
            _itemEntity.QuantidadeBaixaCreditosRoyaltiesRalsarex = statusBaixa.Quantidade;
            _itemEntity.MensagemBaixaCreditosRoyaltiesRalsarex = statusBaixa.Mensagem;
            _itemEntity.DataBaixaCreditosRoyaltiesRalsarex = Evvavex.Util.ConversorHelper.Date(statusBaixa.DataCriacao ?? DateTime.Now.ToString("yyyy-MM-dd"));

            if (!string.IsNullOrWhiteSpace(statusBaixa.MensagemErro))
                erros.Add(statusBaixa.MensagemErro);

            // Only these four columns are flagged as changed, so the saved update is limited to
            // the write-off fields.
            _db.Entry(_itemEntity).Property(props => props.StatusBaixaCreditosRoyaltiesRalsarex).IsModified = true;
            _db.Entry(_itemEntity).Property(props => props.QuantidadeBaixaCreditosRoyaltiesRalsarex).IsModified = true;
            _db.Entry(_itemEntity).Property(props => props.MensagemBaixaCreditosRoyaltiesRalsarex).IsModified = true;
            _db.Entry(_itemEntity).Property(props => props.DataBaixaCreditosRoyaltiesRalsarex).IsModified = true;

            // Single-item mode persists here: a new, non-blank token differing from the stored one
            // triggers the token refresh instead of SaveChanges.
            if (_configuracao.AccessToken != _configuracao.AccessTokenAtualizado && !string.IsNullOrWhiteSpace(_configuracao.AccessTokenAtualizado))
                _baixaCreditosRoyaltiesRalsarex.AtualizaTokenConfiguradorGraos(_configuracao);
            else
                _db.SaveChanges();
        }
        /// <summary>
        /// Same field updates as the single-item version, but without saving. It then queries the
        /// integration again and cancels the write-off when the answer is Recusado.
        /// </summary>
        private void SalvarAutorizacaoFaturamentoItemLista(int codAutorizacaoFaturamentoItens, StatusBaixa statusBaixa, List<string> erros, MV_BaixaCreditosRoyaltiesRalsarexRomaneio af)
        {
            //Atualiza status de acordo com o retorno da integração
            var _itemEntity = new TAB_AutorizacaoFaturamentoNewItens();
            _itemEntity = _db.TAB_AutorizacaoFaturamentoNewItens.Find(codAutorizacaoFaturamentoItens);
            _itemEntity.StatusBaixaCreditosRoyaltiesRalsarex = (byte)Evvavex.Util.EnumHelper.RetornaIdDoEnumerado<Status>(statusBaixa.Status);
            _itemEntity.QuantidadeBaixaCreditosRoyaltiesRalsarex = statusBaixa.Quantidade;
            _itemEntity.MensagemBaixaCreditosRoyaltiesRalsarex = statusBaixa.Mensagem;
            _itemEntity.DataBaixaCreditosRoyaltiesRalsarex = Evvavex.Util.ConversorHelper.Date(statusBaixa.DataCriacao ?? DateTime.Now.ToString("yyyy-MM-dd"));

            _db.Entry(_itemEntity).Property(props => props.StatusBaixaCreditosRoyaltiesRalsarex).IsModified = true;
            _db.Entry(_itemEntity).Property(props => props.QuantidadeBaixaCreditosRoyaltiesRalsarex).IsModified = true;
            _db.Entry(_itemEntity).Property(props => props.MensagemBaixaCreditosRoyaltiesRalsarex).IsModified = true;
            _db.Entry(_itemEntity).Property(props => props.DataBaixaCreditosRoyaltiesRalsarex).IsModified = true;

            if (!string.IsNullOrWhiteSpace(statusBaixa.MensagemErro))
                erros.Add(statusBaixa.MensagemErro);

            //Caso tenha recusado, desfaz baixa de créditos
            var _baixaIntegracao = new BaixaCreditosRoyealtiesRalsarex()
                    .asVerificaStatus(_configuracao);

            // This second query overwrites statusBaixa after the fields above were copied, and the
            // refusal test below reads this fresh result.
            _baixaIntegracao.VerificarCreditosRoyalties(af.IDBaixaCreditosRoyaltiesRalsarex, statusBaixa);

            if (statusBaixa.Status == Status.Recusado)
                _cancelaBaixaCreditosRoyaltiesRalsarex.Cancelar(_itemEntity.Cod, statusBaixa, false);
        }
    }
}
