/*
 * Routes banking operations to a per-bank class chosen by configuracao.Banco, creating a new bank
 * object with the same configuracao on every call. Boleto creation, cancellation, queries, access
 * tokens and Itau certificates each switch over the bank number. A bank not listed in a given
 * switch falls to default and gets a neutral value rather than an exception: the input boleto
 * unchanged, an empty string, an empty list or a blank object. PIX calls skip the switch and go to
 * the shared Pix class. No state is kept beyond configuracao, so changing its Banco between calls
 * changes where the next call goes.
 */
using Jalritor.Integracoes.Bancos.Entidades;
using Jalritor.Integracoes.Bancos.Helpers;
using Jalritor.Integracoes.Bancos.Pix;
using Jalritor.Util;
using Jalritor.Util.UI;
using System.Collections.Generic;
using System;
using Evvavex.Util;

namespace Jalritor.Integracoes.Bancos
{
    public class Bancos
    {
        /// <summary>
        /// Public and settable. Every method reads Banco from it or passes the whole object on, so
        /// it must be set, and not null, before any call.
        /// </summary>
        public Configuracao configuracao { get; set; }

        public Bancos(Configuracao configuracao)
        {
            this.configuracao = configuracao;
        }

        /// <summary>
        /// Returns the boleto the bank class produces. For a bank with no case, such as Indefinido,
        /// the boleto passed in is returned as given, with nothing filled.
        /// </summary>
        public Boleto GerarBoleto(Boleto boleto)
        {
            switch (this.configuracao.Banco)
            {
                case BancoHelper.NumeroBanco.BCODOBRASIL:

                    boleto = new BB.BB(this.configuracao).GerarBoleto(boleto);
                    break;

                case BancoHelper.NumeroBanco.BCOCOOPERATIVOSICREDI:

                    boleto = new Sicredi.Sicredi(this.configuracao).GerarBoleto(boleto);
                    break;

                case BancoHelper.NumeroBanco.CRESOLCONFEDERACAO:

                    boleto = new Cresol.Cresol(this.configuracao).GerarBoleto(boleto);
                    break;

                case BancoHelper.NumeroBanco.BANCOOB:

                    boleto = new Sicoob.Sicoob(this.configuracao).GerarBoleto(boleto);
                    break;

                case BancoHelper.NumeroBanco.CREDISISCENTRALDECOOPERATIVASDECREDITO:

                    boleto = new Credisis.Credisis(this.configuracao).GerarBoleto(boleto);
                    break;

                case BancoHelper.NumeroBanco.UNICRED:

                    boleto = new Unicred.Unicred(this.configuracao).GerarBoleto(boleto);
                    break;

                case BancoHelper.NumeroBanco.BCONTANDERBRASIL:

                    boleto = new Santander.Santander(this.configuracao).GerarBoleto(boleto);
                    break;

                case BancoHelper.NumeroBanco.ITAUUNIBANCO:

                    boleto = new Itau.Itau(this.configuracao).GerarBoleto(boleto);
                    break;

                case BancoHelper.NumeroBanco.BCOFRA:

                    boleto = new Safra.Safra(this.configuracao).GerarBoleto(boleto);
                    break;

                case BancoHelper.NumeroBanco.BCOBRADESCO:

                    boleto = new Bradesco.Bradesco(this.configuracao).GerarBoleto(boleto);
                    break;

                case BancoHelper.NumeroBanco.BCODOESTADODORS:

                    boleto = new Banrisul.Banrisul(this.configuracao).GerarBoleto(boleto);
                    break;

                case BancoHelper.NumeroBanco.ASAAS:

                    boleto = new Asaas.Asaas(this.configuracao).GerarBoleto(boleto);
                    break;

                case BancoHelper.NumeroBanco.CAIXAECONOMICAFEDERAL:

                    boleto = new Caixa.Caixa(this.configuracao).GerarBoleto(boleto);
                    break;

                default:
                    break;
            }

            return boleto;
        }
        /// <summary>
        /// Returns whatever string the bank class returns. Unicred and Safra have no case here,
        /// unlike in GerarBoleto, so for them and any other unlisted bank the result is
        /// string.Empty.
        /// </summary>
        public string CancelarBoleto(BoletoCancelamento boletoCancelamento)
        {
            switch (this.configuracao.Banco)
            {
                case BancoHelper.NumeroBanco.BCODOBRASIL:

                    return new BB.BB(this.configuracao).CancelarBoleto(boletoCancelamento);

                case BancoHelper.NumeroBanco.BCOCOOPERATIVOSICREDI:

                    return new Sicredi.Sicredi(this.configuracao).CancelarBoleto(boletoCancelamento);

                case BancoHelper.NumeroBanco.CRESOLCONFEDERACAO:

                    return new Cresol.Cresol(this.configuracao).CancelarBoleto(boletoCancelamento);

                case BancoHelper.NumeroBanco.BANCOOB:

                    return new Sicoob.Sicoob(this.configuracao).CancelarBoleto(boletoCancelamento);

                case BancoHelper.NumeroBanco.CREDISISCENTRALDECOOPERATIVASDECREDITO:

                    return new Credisis.Credisis(this.configuracao).CancelarBoleto(boletoCancelamento);

                case BancoHelper.NumeroBanco.BCONTANDERBRASIL:

                    return new Santander.Santander(this.configuracao).CancelarBoleto(boletoCancelamento);

                case BancoHelper.NumeroBanco.ITAUUNIBANCO:

                    return new Itau.Itau(this.configuracao).CancelarBoleto(boletoCancelamento);

                case BancoHelper.NumeroBanco.BCOBRADESCO:

                    return new Bradesco.Bradesco(this.configuracao).CancelarBoleto(boletoCancelamento);

                case BancoHelper.NumeroBanco.BCODOESTADODORS:

                    return new Banrisul.Banrisul(this.configuracao).CancelarBoleto(boletoCancelamento);
                case BancoHelper.NumeroBanco.ASAAS:

                    return new Asaas.Asaas(this.configuracao).CancelarBoleto(boletoCancelamento);

                case BancoHelper.NumeroBanco.CAIXAECONOMICAFEDERAL:

                    return new Caixa.Caixa(this.configuracao).CancelarBoleto(boletoCancelamento);

                default:
                    break;
            }

            return string.Empty;
        }
        /// <summary>
        /// Starts from an empty list, so unlisted banks, including Unicred, get an empty result
        /// rather than null. filtros goes unchanged to every bank class except Bradesco.
        /// </summary>
        public List<ConsultarBoletoResponse> ConsultarBoleto(Dictionary<string, object> filtros)
        {
            List<ConsultarBoletoResponse> boletos = new List<ConsultarBoletoResponse>();

            switch (this.configuracao.Banco)
            {
                case BancoHelper.NumeroBanco.BCODOBRASIL:

                    boletos = new BB.BB(this.configuracao).ConsultarBoleto(filtros);
                    break;

                case BancoHelper.NumeroBanco.BCOCOOPERATIVOSICREDI:

                    boletos = new Sicredi.Sicredi(this.configuracao).ConsultarBoleto(filtros);
                    break;

                case BancoHelper.NumeroBanco.CRESOLCONFEDERACAO:

                    boletos = new Cresol.Cresol(this.configuracao).ConsultarBoleto(filtros);
                    break;

                case BancoHelper.NumeroBanco.BANCOOB:

                    boletos = new Sicoob.Sicoob(this.configuracao).ConsultarBoleto(filtros);
                    break;

                case BancoHelper.NumeroBanco.CREDISISCENTRALDECOOPERATIVASDECREDITO:

                    boletos = new Credisis.Credisis(this.configuracao).ConsultarBoleto(filtros);
                    break;

                case BancoHelper.NumeroBanco.BCONTANDERBRASIL:

                    boletos = new Santander.Santander(this.configuracao).ConsultarBoleto(filtros);
                    break;

                case BancoHelper.NumeroBanco.BCOFRA:

                    boletos = new Safra.Safra(this.configuracao).ConsultarBoleto(filtros);
                    break;

                case BancoHelper.NumeroBanco.ITAUUNIBANCO:

                    boletos = new Itau.Itau(this.configuracao).ConsultarBoleto(filtros);
                    break;

                case BancoHelper.NumeroBanco.BCOBRADESCO:
                    // This Bradesco call takes no arguments, so any filtros given are not passed
                    // on for this bank.
                    boletos = new Bradesco.Bradesco(this.configuracao).ConsultarBoleto();
                    break;
                case BancoHelper.NumeroBanco.ASAAS:

                    boletos = new Asaas.Asaas(this.configuracao).ConsultarBoleto(filtros);
                    break;

                case BancoHelper.NumeroBanco.CAIXAECONOMICAFEDERAL:

                    boletos = new Caixa.Caixa(this.configuracao).ConsultarBoleto(filtros);
                    break;

                default:
                    break;
            }

            return boletos;
        }
        /// <summary>
        /// Fetches an access token from the bank's Login class. Banks with no case here, among them
        /// BB, Credisis, Banrisul and Asaas, get a new Autenticacao with nothing filled. Nothing
        /// here stores the result in configuracao.Autenticacao. The Unicred Boleto class reads that
        /// property for its Bearer header, so the caller has to put the token there before
        /// generating or querying boletos.
        /// </summary>
        public Autenticacao GerarChaveTransacao()
        {
            Autenticacao obj = new Autenticacao();

            switch (this.configuracao.Banco)
            {
                case BancoHelper.NumeroBanco.BCOCOOPERATIVOSICREDI:

                    // APIEcomm selects GerarChaveTransacaoEcomm; every other VersaoAPISicredi
                    // value selects GerarChaveTransacaoAPICobranca.
                    if (this.configuracao.VersaoAPISicredi == VersaoAPISicredi.APIEcomm)
                        return new Sicredi.Login(this.configuracao).GerarChaveTransacaoEcomm();
                    else
                        return new Sicredi.Login(this.configuracao).GerarChaveTransacaoAPICobranca();

                case BancoHelper.NumeroBanco.CRESOLCONFEDERACAO:

                    return new Cresol.Login(this.configuracao).GerarChaveTransacao();

                case BancoHelper.NumeroBanco.BANCOOB:

                    return new Sicoob.Login(this.configuracao).GerarChaveTransacao();

                case BancoHelper.NumeroBanco.UNICRED:

                    return new Unicred.Login(this.configuracao).GerarChaveTransacao();

                case BancoHelper.NumeroBanco.BCONTANDERBRASIL:

                    return new Santander.Login(this.configuracao).GerarChaveTransacao();

                case BancoHelper.NumeroBanco.ITAUUNIBANCO:

                    return new Itau.Login(this.configuracao).GerarChaveTransacao();

                case BancoHelper.NumeroBanco.BCOFRA:

                    return new Safra.Login(this.configuracao).GerarChaveTransacao();

                case BancoHelper.NumeroBanco.BCOBRADESCO:

                    return new Bradesco.Login(this.configuracao).GerarChaveTransacaoBoleto();

                case BancoHelper.NumeroBanco.CAIXAECONOMICAFEDERAL:

                    return new Caixa.Login(this.configuracao).GerarChaveTransacao();

                default:
                    break;
            }

            return obj;
        }
        /// <summary>
        /// Only the Itau case is handled, and the request text is passed through as given. Any
        /// other bank gets a blank Certificado rather than an exception. RenovarCertificado and
        /// RevogarCertificado follow the same pattern.
        /// </summary>
        public Certificado GerarCertificado(string certificateSignRequest)
        {
            Certificado obj = new Certificado();

            switch (this.configuracao.Banco)
            {
                case BancoHelper.NumeroBanco.ITAUUNIBANCO:

                    return new Itau.Certificado(this.configuracao).GerarCertificado(certificateSignRequest);

                default:
                    break;
            }

            return obj;
        }
        public Certificado RenovarCertificado(string certificateSignRequest)
        {
            Certificado obj = new Certificado();

            switch (this.configuracao.Banco)
            {
                case BancoHelper.NumeroBanco.ITAUUNIBANCO:

                    return new Itau.Certificado(this.configuracao).RenovarCertificado(certificateSignRequest);

                default:
                    break;
            }

            return obj;
        }
        /// <summary>
        /// Takes no request text; only configuracao is handed to the Itau class.
        /// </summary>
        public Certificado RevogarCertificado()
        {
            Certificado obj = new Certificado();

            switch(this.configuracao.Banco)
            {
                case BancoHelper.NumeroBanco.ITAUUNIBANCO:

                    return new Itau.Certificado(this.configuracao).RevogarCertificado();

                default:
                    break;
            }

            return obj;
        }
        /// <summary>
        /// Creates a PIX charge. Unlike the other PIX methods, it rejects a Banco of Indefinido
        /// before anything is sent.
        /// </summary>
        public CobrancaPixRetorno CriarCobrancaPix(Entidades.CobrancaPix cobrancaPix)
        {
            if (this.configuracao.Banco == BancoHelper.NumeroBanco.Indefinido) throw new Exception("Número do Banco não informado para transacionar PIX.");

            // Any TXID the caller set is overwritten with a fresh 35-character value from
            // GerarTXID, so the identifier sent is always one generated here.
            cobrancaPix.TXID = this.GerarTXID();

            return new Pix.Pix(this.configuracao).CriarCobrancaPix(cobrancaPix);
        }
        /// <summary>
        /// No bank check here; configuracao and txId go straight to the Pix class as given.
        /// </summary>
        public ConsultarCobrancaPixRetorno ConsultarCobrancaPix(string txId)
        {
            return new Pix.Pix(this.configuracao).ConsultarCobrancaPix(txId);
        }
        /// <summary>
        /// Static and independent of configuracao. A null, empty or whitespace status returns
        /// StatusPix.Nenhum without calling RetornaEnum; any other text is converted by the
        /// RetornaEnum extension.
        /// </summary>
        public static StatusPix RetornaStatusPix(string status)
        {
            if (string.IsNullOrWhiteSpace(status))
            {
                return StatusPix.Nenhum;
            }
            return status.RetornaEnum<StatusPix>();
        }
        /// <summary>
        /// The refund request is forwarded unchanged; e2eId, txId and valor are not checked here.
        /// </summary>
        public RealizarDevolucaoPixRetorno RealizarDevolucaoPix(string e2eId, string txId, decimal valor)
        {
            return new Pix.Pix(this.configuracao).RealizarDevolucaoPix(e2eId, txId, valor);
        }
        /// <summary>
        /// Returns a new random string of length 35 on each call, built by
        /// TextoHelperBancos.GerarStringAleatorio; CriarCobrancaPix uses it as the TXID.
        /// </summary>
        public string GerarTXID()
        {
            return TextoHelperBancos.GerarStringAleatorio(35);
        }
    }
}
