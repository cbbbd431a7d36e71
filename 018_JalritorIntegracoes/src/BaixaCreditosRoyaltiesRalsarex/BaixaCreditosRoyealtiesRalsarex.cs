/*
 * Fluent entry point that the caller sets up for one operation at a time. Each as... method stores
 * the configuration and builds the matching operation object, and the matching action method then
 * delegates to that object, so the as... call must come first. All operations share one
 * Configuracao, so a token refreshed by any of them lands in AccessTokenAtualizado for headers
 * built later.
 */
using Jalritor.Integracoes.BaixaCreditosRoyaltiesRalsarex.Entidades;
using Jalritor.Integracoes.BaixaCreditosRoyaltiesRalsarex.Metodos;
using Jalritor.Util.API.Entidades;

namespace Jalritor.Integracoes.BaixaCreditosRoyaltiesRalsarex
{
    public class BaixaCreditosRoyealtiesRalsarex
    {
        private Configuracao _configuracao;
        private Autenticacao _autenticacao;
        private Metodos.BaixaCredito _baixaCredito;
        private VerificaStatus _verificaStatus;
        private Metodos.Cancelamento _cancelamento;
        /// <summary>
        /// Builds a new Authorization header on each read and prefers the refreshed token. Each
        /// operation gets its own instance and overwrites its Value after a refresh.
        /// </summary>
        private ParameterHeader _parameterHeader => new ParameterHeader { Name = "Authorization", Value = "Bearer " + (_configuracao.AccessTokenAtualizado ?? _configuracao.AccessToken) };

        public BaixaCreditosRoyealtiesRalsarex asVerificaStatus(Configuracao configuracao)
        {
            this._configuracao = configuracao;
            this._verificaStatus = new VerificaStatus(_configuracao, _parameterHeader);
            return this;
        }

        public BaixaCreditosRoyealtiesRalsarex asBaixaCredito(Configuracao configuracao)
        {
            this._configuracao = configuracao;
            this._baixaCredito = new Metodos.BaixaCredito(_configuracao, _parameterHeader);
            return this;
        }

        /// <summary>
        /// Building Autenticacao validates user, client ID and client secret, so this call throws
        /// RegraDeNegocioException when any of them is blank.
        /// </summary>
        public BaixaCreditosRoyealtiesRalsarex asAutenticacao(Configuracao configuracao)
        {
            this._configuracao = configuracao;
            this._autenticacao = new Autenticacao(_configuracao);
            return this;
        }

        public BaixaCreditosRoyealtiesRalsarex asCancelamento(Configuracao configuracao)
        {
            this._configuracao = configuracao;
            this._cancelamento = new Metodos.Cancelamento(_configuracao, _parameterHeader);
            return this;
        }

        public void SolicitarTokenAcesso()
        {
            _autenticacao.SolicitarTokenAcesso();
        }

        public void BaixarCreditosRoyalties(Entidades.BaixaCredito baixaCredito, StatusBaixa statusBaixa)
        {
            _baixaCredito.BaixarCredito(baixaCredito, statusBaixa);
        }

        public void VerificarCreditosRoyalties(string id, StatusBaixa statusBaixa)
        {
            _verificaStatus.VerificarStatus(id, statusBaixa);
        }

        public void CancelarCreditosRoyalties(Entidades.Cancelamento cancelamento, StatusBaixa statusBaixa)
        {
            _cancelamento.Cancelar(cancelamento, statusBaixa);
        }
    }
}
