/*
 * Tests Bancos against recording ServidorLocal stubs for several banks, each chosen by the Banco
 * field of Configuracao. The Pix test routes on method and path so that the first charge is
 * refused with 401, then checks the token renewal and the resend. The Banco do Brasil tests take
 * an OAuth token and then post the boleto, checking the JSON built from Boleto and how a bank
 * refusal is raised and logged. The Caixa, Asaas and Sicredi tests check what each reply is read
 * into, plus one request detail each.
 */
using System;
using System.Linq;
using System.Threading;
using Jalritor.Integracoes.Bancos.Entidades;
using Jalritor.Util.UI;
using Newtonsoft.Json.Linq;
using Xunit;

namespace Jalritor.Integracoes.Tests
{
    public class BancosTests
    {
        [Fact]
        public void CriarCobrancaPix_RenovaOTokenRecusadoEEnviaACobrancaDeNovo()
        {
            // Counts charge attempts. Interlocked makes the increment atomic in case the stub
            // answers on more than one thread.
            int envios = 0;
            using (var servidor = new ServidorLocal((metodo, caminho) =>
            {
                if (metodo == "POST" && caminho == "/oauth/token")
                    return Tuple.Create(200, "{\"access_token\":\"novo\",\"expires_in\":3600}");
                // Only the first PUT is refused with 401 and the second gets 201 with the charge,
                // so the expected calls are PUT, token POST, PUT.
                if (metodo == "PUT" && caminho.StartsWith("/v2/cob-emv/"))
                    return Interlocked.Increment(ref envios) == 1
                        ? Tuple.Create(401, "{\"error\":\"unauthorized\"}")
                        : Tuple.Create(201, "{\"cob\":{\"txid\":\"T1\",\"calendario\":{\"expiracao\":300},\"pixCopiaECola\":\"000201copia\"},\"emv\":\"000201emv\"}");
                // Any other route answers 404 with an empty body, so an unexpected call gets
                // neither a token nor a charge.
                return Tuple.Create(404, "");
            }))
            {
                // TokenAPIPix starts as vencido, so the first PUT carries a stale token. With
                // TempoDuracaoQRCodePix set to 5, the charge body is expected to carry
                // calendario.expiracao 300.
                var configuracao = new Configuracao
                {
                    Banco = BancoHelper.NumeroBanco.BCODOESTADODORS, BaseURLPix = servidor.Url, ChavePix = "chave@pix",
                    ClientIDPix = "cliente", ClientSecretPix = "segredo", TokenAPIPix = "vencido", TempoDuracaoQRCodePix = 5
                };

                var retorno = new Bancos.Bancos(configuracao).CriarCobrancaPix(new Bancos.Entidades.CobrancaPix { Valor = 10m });

                Assert.Equal("000201emv", retorno.TextoImagemQRCode);
                Assert.Equal("000201copia", retorno.PixCopiaCola);
                Assert.Equal("T1", retorno.Txid);
                var requisicoes = servidor.Requisicoes;
                Assert.Equal(new[] { "PUT", "POST", "PUT" }, requisicoes.Select(r => r.Metodo));
                Assert.Equal("Bearer vencido", requisicoes[0].Cabecalhos["Authorization"]);
                // The token request authenticates with Basic ClientIDPix:ClientSecretPix, and the
                // resend must switch to the newly issued bearer token.
                Assert.Equal("Basic " + Convert.ToBase64String(System.Text.Encoding.ASCII.GetBytes("cliente:segredo")), requisicoes[1].Cabecalhos["Authorization"]);
                Assert.Equal("Bearer novo", requisicoes[2].Cabecalhos["Authorization"]);
                // A fresh 35-character TXID names the charge, and the body carries the key.
                Assert.Equal(35, requisicoes[2].Caminho.Substring("/v2/cob-emv/".Length).Length);
                Assert.Equal("chave@pix", (string)JObject.Parse(requisicoes[2].Corpo)["chave"]);
                Assert.Equal(300, (int)JObject.Parse(requisicoes[2].Corpo)["calendario"]["expiracao"]);
            }
        }

        /// <summary>
        /// Banco do Brasil in production. The OAuth URL and the boleto URL both point into the same
        /// stub, so the stub tells the two calls apart by path prefix.
        /// </summary>
        private static Configuracao ConfiguracaoBB(string url)
        {
            return new Configuracao
            {
                Banco = BancoHelper.NumeroBanco.BCODOBRASIL, Ambiente = Ambiente.Producao,
                URLAPIOAuth = url + "oauth/", URLAPIBoletos = url + "cobrancas/v2", TokenBasic = "Basic abc", DeveloperApplicationKey = "chave-app"
            };
        }

        /// <summary>
        /// The client name is longer than thirty characters, and the registration is expected to
        /// send pagador.nome with exactly 30. The eleven-digit CPF is expected as tipoInscricao 1
        /// with numeroInscricao sent as a number.
        /// </summary>
        private static Boleto BoletoBB()
        {
            return new Boleto
            {
                NumeroConvenio = 3128557, NumeroCarteira = 17, NumeroVariacaoCarteira = 35, Valor = 150.75m,
                DataEmissao = new DateTime(2025, 6, 14), DataVencimento = new DateTime(2025, 7, 14), NossoNumero = "00031285570000000123",
                TipoMulta = TipoDeMulta.Percentual, PorcentagemMulta = 2m, DataMulta = new DateTime(2025, 7, 15),
                Cliente = new Cliente { CPF = "12345678909", Nome = "Cliente de nome bem mais longo que trinta letras", CEP = "90000000", UF = "RS" }
            };
        }

        [Fact]
        public void GerarBoleto_DoBBRegistraOTituloEDevolveLinhaDigitavelECodigoDeBarras()
        {
            using (var servidor = new ServidorLocal((metodo, caminho) =>
                caminho.StartsWith("/oauth/token")
                    ? Tuple.Create(200, "{\"access_token\":\"tk\"}")
                    : Tuple.Create(201, "{\"numero\":\"00031285570000000123\",\"linhaDigitavel\":\"00190000090312855700000001231789100000000015075\",\"codigoBarraNumerico\":\"00191100000000150750000003128557000000012317\",\"qrCode\":{\"emv\":\"000201bb\"}}")))
            {
                var boleto = new Bancos.Bancos(ConfiguracaoBB(servidor.Url)).GerarBoleto(BoletoBB());

                Assert.Equal("00190000090312855700000001231789100000000015075", boleto.LinhaDigitavel);
                Assert.Equal("00191100000000150750000003128557000000012317", boleto.CodigoBarras);
                Assert.Equal("000201bb", boleto.QRCodePIX);
                // Request 0 is the token call. Request 1 is the registration, which must carry the
                // bearer token and the X-Developer-Application-Key header.
                var registro = servidor.Requisicoes[1];
                Assert.Equal("/cobrancas/v2/boletos", registro.Caminho);
                Assert.Equal("Bearer tk", registro.Cabecalhos["Authorization"]);
                Assert.Equal("chave-app", registro.Cabecalhos["X-Developer-Application-Key"]);
                var corpo = JObject.Parse(registro.Corpo);
                Assert.Equal(3128557, (int)corpo["numeroConvenio"]);
                Assert.Equal(150.75m, (decimal)corpo["valorOriginal"]);
                Assert.Equal("00031285570000000123", (string)corpo["numeroTituloCliente"]);
                // The CPF string 12345678909 must reach the body as the JSON number 12345678909.
                Assert.Equal(12345678909L, (long)corpo["pagador"]["numeroInscricao"]);
                Assert.Equal(1, (int)corpo["pagador"]["tipoInscricao"]);
                Assert.Equal(30, ((string)corpo["pagador"]["nome"]).Length);
                Assert.Equal(2m, (decimal)corpo["multa"]["porcentagem"]);
            }
        }

        [Fact]
        public void GerarBoleto_DoBBRecusadoLevantaOsErrosDoBanco()
        {
            using (var servidor = new ServidorLocal((metodo, caminho) =>
                caminho.StartsWith("/oauth/token")
                    ? Tuple.Create(200, "{\"access_token\":\"tk\"}")
                    : Tuple.Create(400, "{\"erros\":[{\"codigo\":\"4874915\",\"mensagem\":\"Nosso numero ja registrado\"}]}")))
            {
                var boleto = BoletoBB();
                // A 400 reply with an erros array must be raised as Codigo: 4874915 Mensagem:
                // followed by the bank's text. The same text must be logged into
                // DadosRequisicaoAPI, which is why the boleto is kept in a variable.
                var erro = Assert.ThrowsAny<Exception>(() => new Bancos.Bancos(ConfiguracaoBB(servidor.Url)).GerarBoleto(boleto));

                Assert.Equal("Codigo: 4874915 Mensagem: Nosso numero ja registrado", erro.Message);
                Assert.Contains("Mensagem Erro: Codigo: 4874915", boleto.DadosRequisicaoAPI);
            }
        }

        [Fact]
        public void GerarBoleto_DaCaixaLeONossoNumeroDeDezesseteDigitosDaResposta()
        {
            // Caixa returns nosso_numero as a 17-digit JSON number, beyond the range of int. The
            // reply must still be read so that the barcode and digitable line are copied onto the
            // boleto.
            using (var servidor = new ServidorLocal(200, "{\"dados_complementares\":{\"codigo_barras\":\"10491000000000150757123456000200040000000012\",\"linha_digitavel\":\"10497123455600020004400000000123100000000015075\",\"nosso_numero\":14000000000000012}}"))
            {
                // No token route is stubbed here: the token is supplied in
                // Autenticacao.ChaveTransacao, and every request receives the registration answer.
                var configuracao = new Configuracao
                {
                    Banco = BancoHelper.NumeroBanco.CAIXAECONOMICAFEDERAL, Ambiente = Ambiente.Producao, URLAPIBoletos = servidor.Url, Cedente = "123456",
                    DeveloperApplicationKey = "chave-app", Autenticacao = new Autenticacao { ChaveTransacao = "tk" }
                };
                var boleto = new Boleto
                {
                    CNPJBeneficiario = "11222333000181", NossoNumero = "14000000000000012", NumeroFinanceiroTitulos = "123", Valor = 150.75m,
                    DataEmissao = new DateTime(2025, 6, 14), DataVencimento = new DateTime(2025, 7, 14),
                    Cliente = new Cliente { CPF = "12345678909", Nome = "Cliente", CEP = "90000000", UF = "RS" }
                };

                boleto = new Bancos.Bancos(configuracao).GerarBoleto(boleto);

                Assert.Equal("10497123455600020004400000000123100000000015075", boleto.LinhaDigitavel);
                Assert.Equal("10491000000000150757123456000200040000000012", boleto.CodigoBarras);
            }
        }

        [Fact]
        public void ConsultarBoleto_DoAsaasListaOBoletoAindaNaoPago()
        {
            using (var servidor = new ServidorLocal(200, "{\"hasMore\":false,\"data\":[{\"nossoNumero\":\"555\",\"customer\":\"cus_1\",\"status\":\"PENDING\",\"value\":80.0,\"netValue\":78.01,\"originalDueDate\":\"2025-07-14\",\"paymentDate\":null,\"clientPaymentDate\":null}]}"))
            {
                // The filter dictionary is empty. The single PENDING payment has null payment
                // dates, so it must come back as not settled, with originalDueDate as
                // DataVencimento.
                var configuracao = new Configuracao { Banco = BancoHelper.NumeroBanco.ASAAS, Ambiente = Ambiente.Producao, URLAPIBoletos = servidor.Url, TokenBasic = "chave" };

                var boletos = new Bancos.Bancos(configuracao).ConsultarBoleto(new System.Collections.Generic.Dictionary<string, object>());

                var boleto = Assert.Single(boletos);
                Assert.Equal("555", boleto.NossoNumero);
                Assert.False(boleto.Liquidacao);
                Assert.Equal(new DateTime(2025, 7, 14), boleto.DataVencimento);
            }
        }

        [Fact]
        public void GerarBoleto_DoSicrediSemEmailDoPagadorRegistraOTitulo()
        {
            using (var servidor = new ServidorLocal(201, "{\"linhaDigitavel\":\"74891125110061420512803153351030188640000009990\",\"codigoBarras\":\"74898864000000099901125100614205120315335103\",\"nossoNumero\":\"251006142\"}"))
            {
                // Sicredi API version 1, with the token in ChaveTransacao. Exactly one request is
                // expected, to /boletos under the configured URL, and the nosso numero is taken
                // from the reply.
                var configuracao = new Configuracao
                {
                    Banco = BancoHelper.NumeroBanco.BCOCOOPERATIVOSICREDI, Ambiente = Ambiente.Producao, VersaoAPISicredi = VersaoAPISicredi.VersaoAPI1,
                    URLAPIBoletos = servidor.Url + "cobranca/boleto/v1", TokenBasic = "chave", Autenticacao = new Autenticacao { ChaveTransacao = "tk" },
                    Agencia = "0100", Posto = "02", Cedente = "12345"
                };
                // With Email null, the body must leave out pagador.email entirely. A JSON null
                // value would read back as a JValue rather than null, and Assert.Null would fail.
                var boleto = new Boleto
                {
                    Valor = 99.90m, DataEmissao = new DateTime(2025, 6, 14), DataVencimento = new DateTime(2025, 7, 14), NumeroFinanceiroTitulos = "123",
                    Cliente = new Cliente { CPF = "12345678909", Nome = "Cliente", CEP = "90000000", UF = "RS", Email = null }
                };

                boleto = new Bancos.Bancos(configuracao).GerarBoleto(boleto);

                Assert.Equal("251006142", boleto.NossoNumero);
                Assert.Equal("/cobranca/boleto/v1/boletos", Assert.Single(servidor.Requisicoes).Caminho);
                Assert.Null(JObject.Parse(servidor.Requisicoes[0].Corpo)["pagador"]["email"]);
            }
        }
    }
}
