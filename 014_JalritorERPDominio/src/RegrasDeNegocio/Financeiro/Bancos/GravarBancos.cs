/*
 * Updates a bank's row in the database through an entity context: the payment intermediary's
 * sequence counters, a transaction key obtained from the bank integration, and the intermediary's
 * API token. Each method finds the TAB_Bancos row by its code, sets only some fields and saves at
 * once. When no row matches, nothing is written. Every call on one instance shares the same
 * context.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Bancos.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System;
using System.Data.Entity.Migrations;
using Jalritor.Util.UI;
using Jalritor.Util.UI.Mensagens;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Bancos
{
    public class GravarBancos
    {
        DataBaseEntities _db;

        public GravarBancos(DataBaseEntities db)
        {
            // With no context given, the instance creates its own; passing one lets the caller
            // share change tracking with other code.
            _db = db == null ? new DataBaseEntities() : db;
        }

        public void AtualizarSequenciaisIntermediadorPagamento(MV_Banco banco) {

            var bancoDb= _db.TAB_Bancos.Find(banco.Cod);

            if (bancoDb != null)
            {

                // A counter of zero or less counts as not provided, so the stored value stays. For
                // example, cobrança 0 and pagamentos 15 update only pagamentos.
                if (banco.IntermediadorPagamentoSequencialCobranca > 0)
                {
                    bancoDb.IntermediadorPagamentoSequencialCobranca = banco.IntermediadorPagamentoSequencialCobranca;
                    // Marking the property as modified forces the column into the update even when
                    // the value equals the tracked one.
                    _db.Entry(bancoDb).Property(x => x.IntermediadorPagamentoSequencialCobranca).IsModified = true;
                }

                if (banco.IntermediadorPagamentoSequencialPagamentos > 0)
                {
                    bancoDb.IntermediadorPagamentoSequencialPagamentos = banco.IntermediadorPagamentoSequencialPagamentos;
                    _db.Entry(bancoDb).Property(x => x.IntermediadorPagamentoSequencialPagamentos).IsModified = true;
                }

                _db.SaveChanges();
            }
        }

        public Jalritor.Integracoes.Bancos.Entidades.Autenticacao AtualizarChaveTransacao(int codBancos, Jalritor.Integracoes.Bancos.Entidades.Configuracao configuracao, bool origemCadastroBancos = false)
        {
            Jalritor.Integracoes.Bancos.Entidades.Autenticacao retorno;

            try
            {

                // The key is generated before the lookup, so the integration is called and its
                // result returned even when no row matches codBancos.
                retorno = new Jalritor.Integracoes.Bancos.Bancos(configuracao).GerarChaveTransacao();

                TAB_Bancos banco;

                // Only this bank, when not called from bank registration, also stores the key's
                // update time.
                if (configuracao.Banco == BancoHelper.NumeroBanco.V8_SoftheBanker && !origemCadastroBancos)
                {
                    banco = _db.TAB_Bancos.Find(codBancos);

                    if (banco != null)
                    {
                        banco.DataExpiracaoChaveTransacao = retorno.DataExpiracaoChaveTransacao;
                        banco.ChaveTransacao = retorno.ChaveTransacao;
                        banco.AtualizacaoChaveTransacao = retorno.AtualizacaoChaveTransacao;
                        _db.SaveChanges();
                    }
                }
                else
                {
                    banco = _db.TAB_Bancos.Find(codBancos);

                    if (banco != null)
                    {
                        banco.DataExpiracaoChaveTransacao = retorno.DataExpiracaoChaveTransacao;
                        banco.ChaveTransacao = retorno.ChaveTransacao;
                        _db.SaveChanges();
                    }
                }
            }
            catch (Exception ex)
            {
                // Any failure, from the integration or from saving, is rethrown as a business-rule
                // exception that wraps the original.
                throw new Util.UI.Mensagens.Exception.RegraDeNegocioException(ex.Message, ex);
            }

            return retorno;
        }

        public void AtualizarIntermediadorPagamentoTokenAPI(int cod, string intermediadorPagamentoTokenAPI)
        {
            var bancoDb = _db.TAB_Bancos.Find(cod);

            if (bancoDb != null)
            {
                // The token is stored exactly as given.
                bancoDb.IntermediadorPagamentoTokenAPI = intermediadorPagamentoTokenAPI;
                _db.Entry(bancoDb).Property(x => x.IntermediadorPagamentoTokenAPI).IsModified = true;
                _db.SaveChanges();
            }

        }
    }
}
