/*
 * Settings for the payment intermediary: the intermediary type, credentials, environment, and a
 * base address derived from the environment.
 */
using System;

namespace Jalritor.Integracoes.IntermediadorPagamento.Entidades
{
    public class Configuracao
    {
        private string _BaseURL;

        public TipoDeIntermediadorPagamento IntermediadorPagamento { get; set; }
        public string Token { get; set; }
        public string Senha { get; set; }

        /// <summary>
        /// Campo referente ao Token. Utilizado apenas na Opção: QRCode e PIX
        /// </summary>
        public string TokenAPI { get; set; }

        public TipoDeAmbiente TipoAmbiente { get; set; }
        internal string BaseURL
        {
            get
            {
                // The address is chosen on the first read and cached in _BaseURL, so changing
                // TipoAmbiente afterwards has no effect on it. Homologacao gives the sandbox
                // address, and any other value gives the other address.
                if (String.IsNullOrEmpty(_BaseURL))
                {
                    if (TipoAmbiente == TipoDeAmbiente.Homologacao)
                        _BaseURL = "https://api-sandbox.pulsarpay.com/api/";
                    else
                        _BaseURL = "https://api.pulsarpay.com/api/";
                }

                return _BaseURL;
            }
            private set
            {
                _BaseURL = value;
            }
        }

    }
}
