/*
 * Holds per-bank connection settings and credentials, and resolves the API addresses callers
 * should use. Each URL pairs a public raw backing property, such as _URLAPIOAuth, with a computed
 * getter: in Ambiente.Producao the getter returns the stored value, while in any other environment
 * it mostly ignores that value and picks a fixed test address by Banco. Because Banco, Ambiente
 * and VersaoAPISicredi are read on every get, the result depends on their values at read time, so
 * they can be assigned in any order. Outside production, reading a URL property back need not
 * return what was set.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using Jalritor.Integracoes.IntermediadorPagamento.Entidades;
using Jalritor.Util.UI;

namespace Jalritor.Integracoes.Bancos.Entidades
{
    public class Configuracao
    {
        /// <summary>
        /// Selects the case in each URL switch; outside production, a bank without a case gets an
        /// empty string.
        /// </summary>
        public BancoHelper.NumeroBanco Banco { get; set; }

        /// <summary>
        /// Raw stored OAuth address, public so it can be read or set without the environment logic;
        /// the URLAPIOAuth setter writes here too.
        /// </summary>
        public string _URLAPIOAuth { get; set; }
        public IntermediadorPagamento.Entidades.TipoDeIntermediadorPagamento TipoDeIntermediadorPagamento { get; set; }
        public string URLAPIOAuth
        {
            get
            {
                // Production uses only the stored value. Example: a value ending in "/oauth/"
                // comes back ending in "/oauth". Only one slash is removed, so a value ending in
                // "//" keeps one; null, empty or whitespace values are returned unchanged.
                if (Ambiente == Ambiente.Producao)
                {
                    if (!string.IsNullOrWhiteSpace(_URLAPIOAuth))
                    {
                        // LastIndexOf equal to Length - 1 means the last character is a slash;
                        // Remove from that index drops just that character.
                        if (_URLAPIOAuth.LastIndexOf("/") == _URLAPIOAuth.Length - 1)
                            return _URLAPIOAuth.Remove(_URLAPIOAuth.LastIndexOf("/"));
                        return _URLAPIOAuth;
                    }
                    return _URLAPIOAuth;
                }
                else
                {
                    switch (Banco)
                    {
                        case BancoHelper.NumeroBanco.BCODOBRASIL:
                            return "https://oauth.hm.bb.com.br/oauth";                           

                        case BancoHelper.NumeroBanco.OpenBank:
                            return "https://auth-dev.governarti.com.br";

                        case BancoHelper.NumeroBanco.BANCOOB:
                            return "https://sandbox.sicoob.com.br/sicoob/sandbox/cobranca-bancaria/v2";

                        case BancoHelper.NumeroBanco.BCOCOOPERATIVOSICREDI:
                            // With VersaoAPISicredi.APIEcomm there is no OAuth address outside
                            // production, so callers get an empty string rather than the sandbox
                            // host.
                            if (VersaoAPISicredi == VersaoAPISicredi.APIEcomm)
                                return "";
                            else
                                return "https://api-parceiro.sicredi.com.br/sb/auth/openapi";                            

                        case BancoHelper.NumeroBanco.UNICRED:
                            return "https://api.e-unicred.com.br/homolog";                          

                        case BancoHelper.NumeroBanco.BCONTANDERBRASIL:
                            return "https://trust-open.api.santander.com.br";                            

                        case BancoHelper.NumeroBanco.ITAUUNIBANCO:
                            return "https://sts.itau.com.br/api/oauth";

                        case BancoHelper.NumeroBanco.BCOFRA:
                            return "https://api-hml.safranegocios.com.br/gateway/v1/oauth2";

                        case BancoHelper.NumeroBanco.CAIXAECONOMICAFEDERAL:
                            return "https://logindes.caixa.gov.br/auth/realms/internet/protocol/openid-connect";

                        case BancoHelper.NumeroBanco.BCOBRADESCO:
                            return "https://proxy.api.prebanco.com.br/auth/server/v1.1";

                        case BancoHelper.NumeroBanco.BCODOESTADODORS:
                            // For Banrisul the stored value still matters outside production: an
                            // address containing "apidev" selects the development host, anything
                            // else the production host. A null stored value selects the production host.
                            if (_URLAPIOAuth != null && _URLAPIOAuth.Contains("apidev"))
                            {
                                return "https://apidev.banrisul.com.br/auth/oauth/v2";
                            }
                            else return "https://api.banrisul.com.br/auth/oauth/v2";                         

                        default:
                            return "";                            
                    }

                    
                }
            }
            // Stores into _URLAPIOAuth in every environment; the getter decides at read time
            // whether that value is used.
            set
            {
                _URLAPIOAuth = value;
            }
        }


        /// <summary>
        /// Raw stored boletos address, written by the URLAPIBoletos setter and trimmed by its
        /// getter where used.
        /// </summary>
        public string _URLAPIBoletos { get; set; }
        public string URLAPIBoletos
        {
            get
            {
                if (Ambiente == Ambiente.Producao)
                {
                    if (!string.IsNullOrWhiteSpace(_URLAPIBoletos))
                    {
                        if (_URLAPIBoletos.LastIndexOf("/") == _URLAPIBoletos.Length - 1)
                            return _URLAPIBoletos.Remove(_URLAPIBoletos.LastIndexOf("/"));
                        return _URLAPIBoletos;
                    }
                    return _URLAPIBoletos;
                }
                else
                {
                    // Outside production each listed bank maps to a fixed test address, and banks
                    // without a case here get an empty string.
                    switch (Banco)
                    {
                        case BancoHelper.NumeroBanco.BCODOBRASIL:
                            return "https://api.hm.bb.com.br/cobrancas/v2";                            

                        case BancoHelper.NumeroBanco.BCOCOOPERATIVOSICREDI:
                            // For VersaoAPISicredi.APIEcomm the stored value is used even outside
                            // production, with the same single trailing-slash trim as in
                            // production; other versions get the fixed sandbox address.
                            if (VersaoAPISicredi == VersaoAPISicredi.APIEcomm)
                            {
                                if (!string.IsNullOrWhiteSpace(_URLAPIBoletos))
                                {
                                    if (_URLAPIBoletos.LastIndexOf("/") == _URLAPIBoletos.Length - 1)
                                        return _URLAPIBoletos.Remove(_URLAPIBoletos.LastIndexOf("/"));
                                    return _URLAPIBoletos;
                                }
                                return _URLAPIBoletos;
                            }
                            else
                                return "https://api-parceiro.sicredi.com.br/sb/cobranca/boleto/v1";                            

                        case BancoHelper.NumeroBanco.OpenBank:
                            return "https://api-dev.governarti.com.br";                            

                        case BancoHelper.NumeroBanco.BANCOOB:
                            return "https://api-homol.sicoob.com.br/cooperado/cobranca-bancaria/v2";                            

                        case BancoHelper.NumeroBanco.UNICRED:
                            return "https://api.e-unicred.com.br/homolog/cobranca/v2";                            

                        case BancoHelper.NumeroBanco.BCONTANDERBRASIL:
                            return "https://trust-open.api.santander.com.br";                            

                        case BancoHelper.NumeroBanco.ITAUUNIBANCO:
                            return "https://api.itau.com.br/cash_management/v2";

                        case BancoHelper.NumeroBanco.BCOFRA:
                            return "https://api-hml.safranegocios.com.br/gateway/cobrancas/v1";

                        case BancoHelper.NumeroBanco.ASAAS:
                            return "https://sandbox.asaas.com/api/v3";

                        case BancoHelper.NumeroBanco.CAIXAECONOMICAFEDERAL:
                            return "https://api.caixa.gov.br:8443/sandbox";

                        case BancoHelper.NumeroBanco.BCOBRADESCO:
                            return "https://proxy.api.prebanco.com.br/v1/boleto";

                        case BancoHelper.NumeroBanco.BCODOESTADODORS:
                            // This reads _URLAPIOAuth, not _URLAPIBoletos, so the stored OAuth
                            // setting also chooses the boletos host, and both endpoints of this
                            // bank stay on the same environment.
                            if (_URLAPIOAuth != null && _URLAPIOAuth.Contains("apidev"))
                            {
                                return "https://apidev.banrisul.com.br/cobranca/v1";
                            }
                            else return "https://api.banrisul.com.br/cobranca/v1";                             

                        default:
                            return "";                            
                    }

                    
                }
            }
            set
            {
                _URLAPIBoletos = value;
            }
        }


        public string _URLAPICertificado { get; set; }
        public string URLAPICertificado
        {
            get
            {
                // Unlike the OAuth and boletos addresses, production returns the stored value
                // as-is, with no trailing-slash trim.
                if (Ambiente == Ambiente.Producao)
                {
                    return _URLAPICertificado;
                }
                else
                {
                    // Only ITAUUNIBANCO has a non-production address; every other bank gets an
                    // empty string.
                    switch (Banco)
                    {
                        case BancoHelper.NumeroBanco.ITAUUNIBANCO:
                            return "https://sts.itau.com.br/seguranca/v1/certificado";                            

                        default:
                            return "";                            
                    }                    
                }                
            }
            set
            {
                _URLAPICertificado = value;
            }
        }

        public string _URLAPIRevogacaoCertificado { get; set; }
        public string URLAPIRevogacaoCertificado 
        {            
            get
            {
                // As with URLAPICertificado, production returns the stored value untrimmed, and
                // outside production only ITAUUNIBANCO gets an address.
                if (Ambiente == Ambiente.Producao)
                {
                    return _URLAPIRevogacaoCertificado;
                }
                else
                {
                    switch (Banco)
                    {
                        case BancoHelper.NumeroBanco.ITAUUNIBANCO:
                            return "https://sts.itau.com.br/seguranca/v1/certificados";                            

                        default:
                            return "";                            
                    }                    
                }
            }
            set
            {
                _URLAPIRevogacaoCertificado = value;
            }
        }
        

        public string DeveloperApplicationKey { get; set; }
        public int DiasValidadeRegistro { get; set; }


        public string TokenBasic { get; set; }

        /// <summary>
        /// Read by every environment-dependent URL getter on each access; unassigned, it holds the
        /// enum's zero value, so the getters use the fixed test addresses unless that value is
        /// Producao.
        /// </summary>
        public Ambiente Ambiente { get; set; }

        public Int32 Convenio { get; set; }

        public Autenticacao Autenticacao { get; set; }

        public string Agencia { get; set; }

        public string Posto { get; set; }

        public string Cedente { get; set; }

        public string VariacaoCarteira { get; set; }

        public string Cooperativa { get; set; }

        public string IdCliente { get; set; }

        public string Login { get; set; }

        public string Senha { get; set; }

        public Boolean NaoUtilizarQRCodePix { get; set; }

        /// <summary>
        /// Read by the URL getters for BCOCOOPERATIVOSICREDI to choose between the stored address
        /// and the fixed one.
        /// </summary>
        public VersaoAPISicredi VersaoAPISicredi { get; set; }

        public VersaoAPIPixBB VersaoAPIPixBB { get; set; }

        public string TokenTemporario { get; set; }

        public Int32 PermiteDescontoTitulos { get; set; }

        public string ClientIDPix { get; set; }

        public string ClientSecretPix { get; set; }

        public string TokenAPIPix { get; set; }

        /// <summary>
        /// Private backing field, so it can only be set through BaseURLPix.
        /// </summary>
        private string _baseURLPix;
        /// <summary>
        /// Unlike the other URLs, BaseURLPix has no environment switch: the stored value is
        /// returned in every Ambiente, trimmed of one trailing slash when present.
        /// </summary>
        public string BaseURLPix
        {
            get
            {
                if (!string.IsNullOrWhiteSpace(_baseURLPix))
                {
                    if (_baseURLPix.LastIndexOf("/") == _baseURLPix.Length - 1)
                        return _baseURLPix.Remove(_baseURLPix.LastIndexOf("/"));
                    return _baseURLPix;
                }
                return _baseURLPix;
            }
            set
            {
                _baseURLPix = value;
            }
        }

        public string ChavePix { get; set; }

        public string DeveloperApplicationKeyPix { get; set; }

        /// <summary>
        /// Certificado, CertificadoBytes and SenhaCertificado are independent properties; nothing
        /// here builds Certificado from the bytes and password.
        /// </summary>
        public X509Certificate2 Certificado { get; set; }

        public byte[] CertificadoBytes { get; set; }

        public string SenhaCertificado { get; set; }

        public decimal TempoDuracaoQRCodePix { get; set; }

        public Int32 TipoDataLancamentoTarifa { get; set; }

        public string CodigoBeneficiario { get; set; }

        public string UrlWebhook { get; set; }

        public Boolean ModoDesenvolvedor { get; set; }

        /// <summary>
        /// DataInicioOcorrencias and DataFimOcorrencias are non-nullable, so unset they both read
        /// as DateTime.MinValue.
        /// </summary>
        public DateTime DataInicioOcorrencias { get; set; }

        public DateTime DataFimOcorrencias { get; set; }
    }
}
