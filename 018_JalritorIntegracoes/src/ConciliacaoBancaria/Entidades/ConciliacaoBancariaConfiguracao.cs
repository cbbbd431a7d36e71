/*
 * Settings for one statement query: environment, bank, account, date range, client certificate and
 * credentials. Outside production, the ClientId and statement URL getters ignore the stored values
 * and return fixed per-bank values, while the authentication URL always comes from its setter.
 * Both URL getters strip one trailing slash so the integration can append paths that begin with a
 * slash.
 */
using System;
using System.Security.Cryptography.X509Certificates;

namespace Jalritor.Integracoes.ConciliacaoBancaria.Entidades
{
    public class ConciliacaoBancariaConfiguracao
    {
        public Enumerados.Ambiente Ambiente { get; set; }
        public Enumerados.Banco Banco { get; set; }
        public string NumeroContaCorrente { get; set; }
        public DateTime DataInicial { get; set; }
        public DateTime DataFinal { get; set; }
        public X509Certificate2 Certificado { get; set; }
        private string _ClientId { get; set; }
        public string ClientId
        {
            get
            {
                // In production the stored value is returned exactly as set, which may be null.
                if (Ambiente == Enumerados.Ambiente.Producao)
                {
                    return _ClientId;
                }
                else
                {
                    switch (Banco)
                    {
                        case Enumerados.Banco.Sicoob:
                            return "SANDBOX_CLIENT_ID_PLACEHOLDER";
                    }
                }
                // Reached for any non-production Banco value without a case; ValidarEnvio then
                // rejects the empty string.
                return "";
            }
            set { _ClientId = value; }

        }
        private string _UrlAPIAutenticacaoExtratoBancario { get; set; }

        public string UrlAPIAutenticacaoExtratoBancario
        {
            get
            {
                if (!string.IsNullOrWhiteSpace(_UrlAPIAutenticacaoExtratoBancario))
                {
                    // The last character is a slash exactly when its last index equals Length - 1;
                    // Remove cuts from there, so "auth/" becomes "auth" and "auth//" loses only
                    // one slash.
                    if (_UrlAPIAutenticacaoExtratoBancario.LastIndexOf("/") == _UrlAPIAutenticacaoExtratoBancario.Length - 1)
                        return _UrlAPIAutenticacaoExtratoBancario.Remove(_UrlAPIAutenticacaoExtratoBancario.LastIndexOf("/"));
                    else
                        return _UrlAPIAutenticacaoExtratoBancario;
                }
                else
                    return _UrlAPIAutenticacaoExtratoBancario;
            }
            set { _UrlAPIAutenticacaoExtratoBancario = value; }
        }

        private string _UrlAPIExtratoBancario { get; set; }
        public string UrlAPIExtratoBancario
        {
            get
            {
                // Only production uses the configured value; any other environment gets the fixed
                // sandbox URL for Sicoob.
                if (Ambiente == Enumerados.Ambiente.Producao)
                {
                    if (!string.IsNullOrWhiteSpace(_UrlAPIExtratoBancario))
                    {
                        if (_UrlAPIExtratoBancario.LastIndexOf("/") == _UrlAPIExtratoBancario.Length - 1)
                            return _UrlAPIExtratoBancario.Remove(_UrlAPIExtratoBancario.LastIndexOf("/"));
                        else
                            return _UrlAPIExtratoBancario;
                    }
                    else
                        return _UrlAPIExtratoBancario;
                }
                else
                {
                    switch (Banco)
                    {
                        case Enumerados.Banco.Sicoob:
                            return "https://sandbox.sicoob.com.br/sicoob/sandbox";
                    }
                }
                return "";
            }
            set { _UrlAPIExtratoBancario = value; }
        }
        /// <summary>
        /// Sent unchanged as the agruparCNAB query parameter of every statement request.
        /// </summary>
        public bool AgruparLancamentosPix { get; set; }
    }
}
