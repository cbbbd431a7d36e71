/*
 * Routes each payment operation to a provider chosen by configuracao.IntermediadorPagamento, and
 * PulsarPay is the only case handled. Every method builds a fresh PulsarPay object from the same
 * Configuracao and calls the matching operation. It then copies configuracao.TokenAPI into
 * tokenAPI, so the caller can read the token the configuration holds after the call. When the
 * provider value matches no case, no request is made and the method returns its input unchanged or
 * an empty result.
 */
using Jalritor.Integracoes.IntermediadorPagamento.Entidades;
using Jalritor.Integracoes.IntermediadorPagamento.PulsarPay;
using System.Collections.Generic;

namespace Jalritor.Integracoes.IntermediadorPagamento
{
    public class IntermediadorPagamento
    {
        /// <summary>
        /// The one Configuracao handed to every provider object, which reads its base URL and token
        /// from it.
        /// </summary>
        private Configuracao configuracao;
        /// <summary>
        /// Null until the first operation finishes. It is set only after the provider call returns,
        /// so a call that throws leaves the previous value.
        /// </summary>
        public string tokenAPI { get; private set; }
        public IntermediadorPagamento(Configuracao configuracao)
        {
            this.configuracao = configuracao;
        }

        /// <summary>
        /// Without a matching provider, the boleto passed in is returned as is.
        /// </summary>
        public global::Jalritor.Integracoes.IntermediadorPagamento.Entidades.Boleto GerarBoleto(global::Jalritor.Integracoes.IntermediadorPagamento.Entidades.Boleto boleto)
        {
            switch (configuracao.IntermediadorPagamento)
            {
                case TipoDeIntermediadorPagamento.PulsarPay:
                    boleto = new PulsarPay.PulsarPay(configuracao).GerarBoleto(boleto);
                    break;
            }
            tokenAPI = configuracao.TokenAPI;
            return boleto;
        }

        /// <summary>
        /// Returns the provider's message, or an empty string when no provider matches.
        /// </summary>
        public string CancelarBoleto(int IDBoleto)
        {
            string response = string.Empty;
            switch (configuracao.IntermediadorPagamento)
            {
                case TipoDeIntermediadorPagamento.PulsarPay:
                    response = new PulsarPay.PulsarPay(configuracao).CancelarBoleto(IDBoleto);
                    break;
            }
            tokenAPI = configuracao.TokenAPI;
            return response;
        }

        /// <summary>
        /// filtros may be null and is forwarded as given. The empty list created here is returned
        /// when no provider matches.
        /// </summary>
        public List<ConsultarBoletoResponse> ConsultarBoleto(Dictionary<string, object> filtros = null)
        {
            List<ConsultarBoletoResponse> response = new List<ConsultarBoletoResponse>();
            switch (configuracao.IntermediadorPagamento)
            {
                case TipoDeIntermediadorPagamento.PulsarPay:
                    response = new PulsarPay.PulsarPay(configuracao).ConsultarBoleto(filtros);
                    break;
            }
            tokenAPI = configuracao.TokenAPI;
            return response;
        }

        /// <summary>
        /// Same as the overload above, but listStatusID is also passed on to the provider.
        /// </summary>
        public List<ConsultarBoletoResponse> ConsultarBoleto(List<int> listStatusID, Dictionary<string, object> filtros = null)
        {
            List<ConsultarBoletoResponse> response = new List<ConsultarBoletoResponse>();
            switch (configuracao.IntermediadorPagamento)
            {
                case TipoDeIntermediadorPagamento.PulsarPay:
                    response = new PulsarPay.PulsarPay(configuracao).ConsultarBoleto(listStatusID, filtros);
                    break;
            }
            tokenAPI = configuracao.TokenAPI;
            return response;
        }

        /// <summary>
        /// tipoTransferencia is forwarded untouched. The result is what the provider returns, or
        /// the input when no provider matches.
        /// </summary>
        public Entidades.Transferencia RealizarTransferencia(Entidades.Transferencia transferencia, TipoDeTransferencia tipoTransferencia)
        {
            switch (configuracao.IntermediadorPagamento)
            {
                case TipoDeIntermediadorPagamento.PulsarPay:
                    transferencia = new PulsarPay.PulsarPay(configuracao).RealizarTransferencia(transferencia, tipoTransferencia);
                    break;
            }
            tokenAPI = configuracao.TokenAPI;
            return transferencia;
        }

        /// <summary>
        /// Returns an empty list when no provider matches.
        /// </summary>
        public List<ConsultarTransferenciaResponse> ConsultarTransferencia(Dictionary<string, object> filtros = null)
        {
            List<ConsultarTransferenciaResponse> response = new List<ConsultarTransferenciaResponse>();
            switch (configuracao.IntermediadorPagamento)
            {
                case TipoDeIntermediadorPagamento.PulsarPay:
                    response = new PulsarPay.PulsarPay(configuracao).ConsultarTransferencia(filtros);
                    break;
            }
            tokenAPI = configuracao.TokenAPI;
            return response;
        }

        public List<ConsultarTransacaoResponse> ConsultarTransacao(Dictionary<string, object> filtros = null)
        {
            List<ConsultarTransacaoResponse> response = new List<ConsultarTransacaoResponse>();
            switch (configuracao.IntermediadorPagamento)
            {
                case TipoDeIntermediadorPagamento.PulsarPay:
                    response = new PulsarPay.PulsarPay(configuracao).ConsultarTransacao(filtros);
                    break;
            }
            tokenAPI = configuracao.TokenAPI;
            return response;
        }
    }
}
