/*
 * Registers and cancels boletos through a JSON HTTP API. Gerar maps an Entidades.Boleto onto
 * Model.Boleto, posts it to /registrarBoleto and copies the returned linhaDigitavel back. Cancelar
 * builds a BaixaTitulo and posts it to /titulo-baixar. Both requests carry headers from
 * MontarParameterHeader, whose last header is an RSA SHA-256 signature over a canonical request
 * string built by GerarAssinatura, using the key that ExportPrivateKeyPFX pulls from the
 * configured PFX bytes. The nonce and timestamp headers are read from configuracao.Autenticacao,
 * where JsonWebSignature.GerarPayload stores them, so they carry whatever that method last wrote
 * there.
 */
using Evvavex.Serialization.Json;
using Evvavex.Util;
using Jalritor.Integracoes.Bancos.Bradesco.Model;
using Jalritor.Integracoes.Bancos.Entidades;
using Jalritor.Integracoes.IntermediadorPagamento.Entidades;
using Configuracao = Jalritor.Integracoes.Bancos.Entidades.Configuracao;
using ConsultarBoletoResponse = Jalritor.Integracoes.Bancos.Entidades.ConsultarBoletoResponse;
using Jalritor.Util.API;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Security.Cryptography;
using System.Text;
using Jalritor.Util.API.Entidades;
using API = Jalritor.Util.API;
using Jalritor.Util.API.Exceptions;
using Org.BouncyCastle.Pkcs;
using System.IO;
using Org.BouncyCastle.OpenSsl;
using ParameterHeader = Jalritor.Util.API.Entidades.ParameterHeader;
using Org.BouncyCastle.Security;
using System.Security.Cryptography.X509Certificates;

namespace Jalritor.Integracoes.Bancos.Bradesco
{
    public class Boleto
    {
        /// <summary>
        /// Supplies the environment, URLs, agency, certificate bytes and password, and the
        /// Autenticacao values that every request and signature reads.
        /// </summary>
        public Configuracao configuracao { get; private set; }

        public Boleto(Configuracao configuracao)
        {
            this.configuracao = configuracao;
        }

        /// <summary>
        /// Leaves configuracao null, so Gerar, Cancelar and GerarAssinatura fail with an exception
        /// on an instance built this way; only the static ExportPrivateKeyPFX works without it.
        /// </summary>
        public Boleto()
        {
        }

        /// <summary>
        /// Returns the same boleto instance it received, with LinhaDigitavel filled from the
        /// response and DadosRequisicaoAPI holding a log of the request, configuration, response
        /// and any error; on failure the log is appended before the wrapped exception is thrown.
        /// </summary>
        public Entidades.Boleto Gerar(Entidades.Boleto boleto)
        {
            try
            {
                // Reset first so the log holds only this call; the catch blocks append to it even
                // when the request never went out.
                boleto.DadosRequisicaoAPI = string.Empty;

                Model.Boleto boletoRequest = new Model.Boleto();

                // With Ambiente Homologacao or a URL containing "prebanco", fixed beneficiary and
                // negotiation numbers are sent instead of values derived from the boleto and the
                // configuration.
                if (configuracao.Ambiente == Ambiente.Homologacao || configuracao.URLAPIBoletos.Contains("prebanco"))
                {
                    boletoRequest.nuCPFCNPJ = 38052160;
                    boletoRequest.filialCPFCNPJ = 57;
                    boletoRequest.ctrlCPFCNPJ = 1;
                    boletoRequest.nuNegociacao = 399500000000075557L;
                }
                else
                {
                    // CNPJBeneficiario is reduced to digits and split 8 + 4 + rest:
                    // "12.345.678/0001-95" gives the digits 12345678000195, which become 12345678,
                    // 1 (from "0001") and 95.
                    boletoRequest.nuCPFCNPJ = TextoHelper.Substring(boleto.CNPJBeneficiario.SomenteNumeros(), 0, 8).Int();
                    boletoRequest.filialCPFCNPJ = TextoHelper.Substring(boleto.CNPJBeneficiario.SomenteNumeros(), 8, 4).Int();
                    boletoRequest.ctrlCPFCNPJ = TextoHelper.Substring(boleto.CNPJBeneficiario.SomenteNumeros(), 12).Int();
                    // Agency padded to 4, then seven zeros, then the account padded to 7, parsed
                    // as one number: agency "123" and account "4567" give "012300000000004567",
                    // which is 12300000000004567.
                    boletoRequest.nuNegociacao = (configuracao.Agencia.PadLeft(4, '0') + "0000000" + boleto.NumeroContaCorrente.PadLeft(7, '0')).Long();
                }
                boletoRequest.idProduto = boleto.CarteiraCobranca;

                boletoRequest.nuCliente = TextoHelper.Substring(boleto.NumeroFinanceiroTitulos, 0, 10);
                // Dates are sent as day, month and four-digit year separated by dots.
                boletoRequest.dtEmissaoTitulo = boleto.DataEmissao.ToString("dd.MM.yyyy");
                boletoRequest.dtVencimentoTitulo = boleto.DataVencimento.ToString("dd.MM.yyyy");
                boletoRequest.tpVencimento = 0;
                // Money fields are sent as whole cents: a Valor of 150.75 becomes 15075 after
                // scaling by 100 and Long(). The abatement below uses the same scaling.
                boletoRequest.vlNominalTitulo = (boleto.Valor * 100).Long();
                boletoRequest.cdEspecieTitulo = 2;
                boletoRequest.nuTitulo = boleto.NossoNumero.Long();
                // Protest data is sent only for codes 1, 2 or 3 with a positive number of days,
                // the code as two characters so 2 becomes "02"; any other combination leaves both
                // fields at their defaults.
                if ((boleto.CodigoProtesto == 1 || boleto.CodigoProtesto == 2 || boleto.CodigoProtesto == 3) && boleto.NumeroDiasProtesto > 0)
                {
                    boletoRequest.tpProtestoAutomaticoNegativacao = boleto.CodigoProtesto.ToString().PadLeft(2, '0');
                    boletoRequest.prazoProtestoAutomaticoNegativacao = boleto.NumeroDiasProtesto;
                }
                boletoRequest.cdPagamentoParcial = "N";

                boletoRequest.vlAbatimento = (boleto.ValorAbatimento * 100).Long();

                // Interest is either a rate scaled by 1000 (2.5 becomes 2500) or a daily amount in
                // cents, depending on TipoJurosMora; any other kind sets neither field.
                switch (boleto.TipoJurosMora)
                {
                    case TipoDeJurosMora.TaxaMensal:
                        boletoRequest.percentualJuros = (boleto.PorcentagemJurosMora * 1000).Long();
                        break;
                    case TipoDeJurosMora.ValorfixoPorDia:
                        boletoRequest.vlJuros = (boleto.ValorJurosMora * 100).Long();
                        break;
                }
                // Any non-default TipoJurosMora, including one the switch above does not handle,
                // sets the interest day count to 1.
                if (boleto.TipoJurosMora != default(TipoDeJurosMora))
                    boletoRequest.qtdeDiasJuros = 1;

                // Fines use the same scaling as interest: Percentual sends PorcentagemMulta times
                // 1000, ValorfixoPorDia sends ValorMulta in cents, and any non-default kind sets
                // qtdeDiasMulta to 1.
                switch (boleto.TipoMulta)
                {
                    case TipoDeMulta.Percentual:
                        boletoRequest.percentualMulta = (boleto.PorcentagemMulta * 1000).Long();
                        break;
                    case TipoDeMulta.ValorfixoPorDia:
                        boletoRequest.vlMulta = (boleto.ValorMulta * 100).Long();
                        break;
                }
                if (boleto.TipoMulta != default(TipoDeMulta))
                    boletoRequest.qtdeDiasMulta = 1;

                // A discount, fixed in cents or a percentage scaled by 1000, takes the due date as
                // its limit date; other kinds leave all three discount fields unset.
                switch (boleto.TipoDesconto)
                {
                    case TipoDeDesconto.Valorfixo:
                        boletoRequest.vlDesconto1 = (boleto.ValorDesconto * 100).Long();
                        boletoRequest.dataLimiteDesconto1 = boleto.DataVencimento.ToString("dd.MM.yyyy");
                        break;
                    case TipoDeDesconto.Percentual:
                        boletoRequest.percentualDesconto1 = (boleto.PorcentagemDesconto * 1000).Long();
                        boletoRequest.dataLimiteDesconto1 = boleto.DataVencimento.ToString("dd.MM.yyyy");
                        break;
                }

                // Payer name, street and city are cut with TextoHelper.Substring to 70, 40 and 30
                // characters; the remaining payer text fields are passed as given.
                boletoRequest.nomePagador = TextoHelper.Substring(boleto.Cliente.Nome, 0, 70);
                boletoRequest.logradouroPagador = TextoHelper.Substring(boleto.Cliente.Endereco, 0, 40);
                boletoRequest.nuLogradouroPagador = boleto.Cliente.EnderecoNumero.ToString();
                boletoRequest.complementoLogradouroPagador = boleto.Cliente.EnderecoComplemento;
                // The CEP is reduced to digits and split into its first five and the rest:
                // "01310-100" gives 1310 and 100, the leading zero lost in Int().
                boletoRequest.cepPagador = TextoHelper.Substring(boleto.Cliente.CEP.SomenteNumeros(), 0, 5).Int();
                boletoRequest.complementoCepPagador = TextoHelper.Substring(boleto.Cliente.CEP.SomenteNumeros(), 5).Int();
                boletoRequest.bairroPagador = boleto.Cliente.Bairro;
                boletoRequest.municipioPagador = TextoHelper.Substring(boleto.Cliente.Cidade, 0, 30);
                boletoRequest.ufPagador = boleto.Cliente.UF;
                // A non-empty CPF sends indicator 1 with the CPF; otherwise indicator 2 is sent
                // with CNPJ, whether or not CNPJ is filled.
                if (!String.IsNullOrEmpty(boleto.Cliente.CPF))
                {
                    boletoRequest.cdIndCpfcnpjPagador = 1;
                    boletoRequest.nuCpfcnpjPagador = boleto.Cliente.CPF.Long();
                }
                else
                {
                    boletoRequest.cdIndCpfcnpjPagador = 2;
                    boletoRequest.nuCpfcnpjPagador = boleto.Cliente.CNPJ.Long();
                }

                // ENVIAR SOMENTE UM EMAIL
                var emails = boleto.Cliente.Email?.Split(';');
                // Only the first address of a semicolon-separated list is sent; a null Email sends
                // none.
                boletoRequest.endEletronicoPagador = emails?[0];

                // AVALISTA
                if (!String.IsNullOrEmpty(boleto.NomeAvalista))
                {
                    // Guarantor fields are filled only when NomeAvalista is non-empty; both the
                    // street and the address field take EnderecoAvalista cut to 40 characters, and
                    // the CEP is split 5 + rest as for the payer.
                    boletoRequest.nomeSacadorAvalista = TextoHelper.Substring(boleto.NomeAvalista, 0, 40);
                    boletoRequest.logradouroSacadorAvalista = TextoHelper.Substring(boleto.EnderecoAvalista, 0, 40);
                    boletoRequest.nuLogradouroSacadorAvalista = boleto.NumeroAvalista;
                    boletoRequest.cepSacadorAvalista = TextoHelper.Substring(boleto.CepAvalista.SomenteNumeros(), 0, 5).Int();
                    boletoRequest.complementoCepSacadorAvalista = TextoHelper.Substring(boleto.CepAvalista.SomenteNumeros(), 5).Int();
                    boletoRequest.enderecoSacadorAvalista = TextoHelper.Substring(boleto.EnderecoAvalista, 0, 40);
                    boletoRequest.bairroSacadorAvalista = boleto.BairroAvalista;
                    boletoRequest.municipioSacadorAvalista = TextoHelper.Substring(boleto.CidadeAvalista, 0, 30);
                    boletoRequest.ufSacadorAvalista = boleto.EstadoAvalista;
                    boletoRequest.nuCpfcnpjSacadorAvalista = boleto.CNPJCPFAvalista.SomenteNumeros();
                    // Indicator 1 for Fisica and 2 for every other TipoPessoaAvalista, the same
                    // pair the payer block uses for CPF and CNPJ.
                    if (boleto.TipoPessoaAvalista == TipoDePessoa.Fisica)
                        boletoRequest.cdIndCpfcnpjSacadorAvalista = 1;
                    else
                        boletoRequest.cdIndCpfcnpjSacadorAvalista = 2;
                }

                boletoRequest.registraTitulo = 1;

                // Serializar para JSON
                var json = JsonHelper.SerializeObject(boletoRequest);

                // GerarAssinatura hardcodes "/v1/boleto/registrarBoleto" in the signed string, so
                // changing this route alone leaves the signature describing a different path.
                var api = new Comunicacao(configuracao.URLAPIBoletos, "/registrarBoleto", "");
                // The headers are signed over this exact json string, which is the one posted
                // below; a body serialized again or altered after this point would no longer match
                // the signature.
                api.asParameterHeader(MontarParameterHeader(json));

                // The request and configuration are logged before posting, so they stay in
                // DadosRequisicaoAPI if PostJsonAsync throws.
                boleto.DadosRequisicaoAPI = "Request: " + json + Environment.NewLine;
                boleto.DadosRequisicaoAPI += "Configuração: " + configuracao.Ambiente + " " + configuracao.URLAPIBoletos + Environment.NewLine;

                var response = api.PostJsonAsync(json);

                boleto.DadosRequisicaoAPI += "Response: " + response + Environment.NewLine;

                // Only linhaDigitavel is taken from the response; a failure while reading it is
                // handled by the general catch below.
                BoletoResponse boletoResponse = JsonHelper.DeserializeObject<BoletoResponse>(response);

                boleto.LinhaDigitavel = boletoResponse.linhaDigitavel;

                return boleto;
            }
            catch (RequestException e)
            {
                // RequestException is caught first so it is logged under its own label; both
                // branches pass the message through AjustaMensagemErroBoleto and rethrow a new
                // Exception with that text and the original as inner exception.
                var ErroRequestMensagem = ErrosHelper.AjustaMensagemErroBoleto(e.Message);
                boleto.DadosRequisicaoAPI += "Mensagem Erro: " + ErroRequestMensagem + Environment.NewLine;
                boleto.DadosRequisicaoAPI += "RequestException: " + e.Message;

                throw new Exception(ErroRequestMensagem, e);
            }
            catch (Exception e)
            {
                var ErroMensagem = ErrosHelper.AjustaMensagemErroBoleto(e.Message);
                boleto.DadosRequisicaoAPI += "Mensagem Erro: " + ErroMensagem + Environment.NewLine;
                boleto.DadosRequisicaoAPI += "Exception: " + e.Message;

                throw new Exception(ErroMensagem, e);
            }
        }

        /// <summary>
        /// Posts a write-off request and returns an empty string on success; any failure is
        /// rethrown as a new Exception with the same message and the original as inner exception.
        /// Nothing is logged on the request object.
        /// </summary>
        public string Cancelar(BoletoCancelamento boletoCancelamento)
        {
            try
            {
                BaixaTitulo boletoRequest = new BaixaTitulo();
                CpfCnpj cpfCnpj = new CpfCnpj();
                if (configuracao.Ambiente == Ambiente.Homologacao)
                {
                    cpfCnpj.cpfCnpj = 38052160;
                    cpfCnpj.filial = 57;
                    cpfCnpj.controle = 1;
                    boletoRequest.negociacao = 399500000000075557L;
                }
                else
                {
                    // Same 8 + 4 + rest split of the beneficiary CNPJ digits as in Gerar.
                    cpfCnpj.cpfCnpj = TextoHelper.Substring(boletoCancelamento.CNPJBeneficiario.SomenteNumeros(), 0, 8).Int();
                    cpfCnpj.filial = TextoHelper.Substring(boletoCancelamento.CNPJBeneficiario.SomenteNumeros(), 8, 4).Int();
                    cpfCnpj.controle = TextoHelper.Substring(boletoCancelamento.CNPJBeneficiario.SomenteNumeros(), 12).Int();
                    // The negotiation here is agency (4), seven zeros and account (7), as in
                    // Gerar.
                    boletoRequest.negociacao = (configuracao.Agencia.PadLeft(4, '0') + "0000000" + boletoCancelamento.NumeroContaCorrente.PadLeft(7, '0')).Long();
                }

                boletoRequest.cpfCnpj = cpfCnpj;
                // The final character of NossoNumero is dropped before parsing: "123456789012"
                // becomes 12345678901; an empty NossoNumero makes Substring throw.
                var NossoNumero = boletoCancelamento.NossoNumero.Substring(0, boletoCancelamento.NossoNumero.Length - 1);
                boletoRequest.nossoNumero = NossoNumero.Long();
                boletoRequest.sequencia = 0;
                // A null Carteira is sent as product 0.
                boletoRequest.produto = boletoCancelamento.Carteira ?? 0;
                boletoRequest.codigoBaixa = 57;

                // Serializar para JSON
                var json = JsonHelper.SerializeObject( boletoRequest );
                
                var api = new Comunicacao(configuracao.URLAPIBoletos, "/titulo-baixar", "");
                // Passing true makes GerarAssinatura sign the "/titulo-baixar" path instead of
                // "/registrarBoleto".
                api.asParameterHeader(MontarParameterHeader(json, true));
                var response = api.PostJsonAsync(json);

                return string.Empty;
            }
            catch (Exception e)
            {
                throw new Exception(e.Message, e);
            }
        }

        public List<ConsultarBoletoResponse> Consultar()
        {
            // Always throws; no request is made.
            throw new Exception("Atenção: O Banco Bradesco não disponibiliza uma API para consulta de pagamentos de boletos em lote, dessa forma esse recurso não está disponível. Realize o procedimento via arquivo CNAB.");
        }

        /// <summary>
        /// Header order matters: the nonce and timestamp entries must already be in the list when
        /// GerarAssinatura runs, because it looks them up there, and the signature is appended
        /// last. Authorization is a bearer of ChaveTransacao, the same value placed inside the
        /// signed string.
        /// </summary>
        private List<ParameterHeader> MontarParameterHeader(string json, bool cancelamento = false)
        {
            List<ParameterHeader> headers = new List<ParameterHeader>();

            ParameterHeader parameterHeader = new ParameterHeader();
            parameterHeader.Name = "Authorization";
            parameterHeader.Value = $"Bearer {configuracao.Autenticacao.ChaveTransacao}";
            headers.Add(parameterHeader);

            parameterHeader = new ParameterHeader();
            parameterHeader.Name = "X-Brad-Nonce";
            parameterHeader.Value = configuracao.Autenticacao.Jti;
            headers.Add(parameterHeader);

            parameterHeader = new ParameterHeader();
            parameterHeader.Name = "X-Brad-Timestamp";
            parameterHeader.Value = configuracao.Autenticacao.Timestamp;
            headers.Add(parameterHeader);

            parameterHeader = new ParameterHeader();
            parameterHeader.Name = "X-Brad-Algorithm";
            parameterHeader.Value = "SHA256";
            headers.Add(parameterHeader);

            parameterHeader = new ParameterHeader();
            parameterHeader.Name = "X-Brad-Signature";
            parameterHeader.Value = GerarAssinatura(json, headers, cancelamento);
            headers.Add(parameterHeader);

            return headers;
        }

        /// <summary>
        /// Signs eight newline-joined lines: method, fixed path, an empty line, the body,
        /// ChaveTransacao, nonce, timestamp and the algorithm name. The two branches differ only in
        /// the path. A missing nonce or timestamp header makes FirstOrDefault return null and the
        /// .Value access throw.
        /// </summary>
        public string GerarAssinatura(string json, List<ParameterHeader> parameterHeaders, bool cancelamento = false)
        {
            string request;
            if (cancelamento)
                request = "POST" + "\n" +
                      "/v1/boleto" + "/titulo-baixar" + "\n" +
                      "" + "\n" +
                      json + "\n" +
                      configuracao.Autenticacao.ChaveTransacao + "\n" +
                      parameterHeaders.FirstOrDefault(x => x.Name.Equals("X-Brad-Nonce")).Value + "\n" +
                      parameterHeaders.FirstOrDefault(x => x.Name.Equals("X-Brad-Timestamp")).Value + "\n" +
                      "SHA256";
            else
                request = "POST" + "\n" +
                      "/v1/boleto" + "/registrarBoleto" + "\n" +
                      "" + "\n" +
                      json + "\n" +
                      configuracao.Autenticacao.ChaveTransacao + "\n" +
                      parameterHeaders.FirstOrDefault(x => x.Name.Equals("X-Brad-Nonce")).Value + "\n" +
                      parameterHeaders.FirstOrDefault(x => x.Name.Equals("X-Brad-Timestamp")).Value + "\n" +
                      "SHA256";

            SHA256 sha256 = System.Security.Cryptography.SHA256.Create();
            // The PFX key is exported to PKCS#8 PEM and parsed straight back; the cast assumes an
            // RSA key with CRT parameters, and any other key type fails with InvalidCastException.
            var privateKey = ExportPrivateKeyPFX(configuracao.CertificadoBytes, configuracao.SenhaCertificado);

            PemReader pemReader = new PemReader(new StringReader(privateKey));
            Org.BouncyCastle.Crypto.Parameters.RsaPrivateCrtKeyParameters privateKeyParams = (Org.BouncyCastle.Crypto.Parameters.RsaPrivateCrtKeyParameters)pemReader.ReadObject();

            RSAParameters rsaParameters = Org.BouncyCastle.Security.DotNetUtilities.ToRSAParameters(privateKeyParams);

            RSACryptoServiceProvider rsaProvider = new RSACryptoServiceProvider();
            rsaProvider.ImportParameters(rsaParameters);

            var hash = sha256.ComputeHash(Encoding.UTF8.GetBytes(request));
            // SignHash on RSACryptoServiceProvider applies PKCS#1 v1.5 padding, and the OID from
            // MapNameToOID identifies the 32-byte hash as SHA-256.
            var signatureBytes = rsaProvider.SignHash(hash, CryptoConfig.MapNameToOID("SHA256"));

            var signatureBase64 = Convert.ToBase64String(signatureBytes);

            // Base64 becomes base64url: padding removed, + to -, / to _. For a 2048-bit key the
            // 256-byte signature is 344 Base64 characters ending in "==", so 342 are returned.
            signatureBase64 = signatureBase64.Replace("=", "").Replace("+", "-").Replace("/", "_");
            return signatureBase64;
        }

        /// <summary>
        /// Being static, it is also called from JsonWebSignature. Loads the PKCS#12 bytes with the
        /// password and takes the first alias in Aliases order that holds a key entry, skipping
        /// certificate-only aliases. The key is wrapped as PKCS#8 PrivateKeyInfo and returned as
        /// PEM text labelled "PRIVATE KEY". A null password fails at ToCharArray.
        /// </summary>
        public static string ExportPrivateKeyPFX(byte[] certificadoBytes, string senha)
        {
            MemoryStream memorystream = new MemoryStream(certificadoBytes);
            Pkcs12Store pkcs12 = new Pkcs12StoreBuilder().Build();
            pkcs12.Load(memorystream, senha.ToCharArray());

            string privateKeyAlias = null;
            foreach (string alias in pkcs12.Aliases)
            {
                if (pkcs12.IsKeyEntry(alias))
                {
                    privateKeyAlias = alias;
                    break;
                }
            }

            if (privateKeyAlias == null)
            {
                throw new Exception("Não foi possível encontrar a chave privada RSA no arquivo PFX.");
            }

            AsymmetricKeyEntry privateKeyAsymmetric = pkcs12.GetKey(privateKeyAlias);
            // This cast limits the export to RSA keys; a key of any other type fails here.
            Org.BouncyCastle.Crypto.Parameters.RsaPrivateCrtKeyParameters rsaParams = (Org.BouncyCastle.Crypto.Parameters.RsaPrivateCrtKeyParameters)privateKeyAsymmetric.Key;

            Org.BouncyCastle.Asn1.Pkcs.PrivateKeyInfo privateKeyInfo = Org.BouncyCastle.Pkcs.PrivateKeyInfoFactory.CreatePrivateKeyInfo(rsaParams);

            Org.BouncyCastle.Utilities.IO.Pem.PemObject pemObject = new Org.BouncyCastle.Utilities.IO.Pem.PemObject("PRIVATE KEY", privateKeyInfo.GetEncoded());
            StringWriter stringWriter = new StringWriter();
            PemWriter pemWriter = new PemWriter(stringWriter);
            pemWriter.WriteObject(pemObject);
            // Flushing pushes the PEM text into stringWriter before it is read back.
            pemWriter.Writer.Flush();

            return stringWriter.ToString();
        }
    }
}
