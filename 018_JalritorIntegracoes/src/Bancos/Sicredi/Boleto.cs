/*
 * Issues, cancels and looks up bank slips through an HTTP JSON API, using the agency, posto and
 * cedente values and a token held in the Configuracao passed to the constructor. Gerar maps a
 * domain Boleto into the Model.Boleto request body, posts it to the emission route, and writes the
 * returned digitable line, barcode, PIX QR code and nossoNumero back onto the same object.
 * Cancelar posts a PEDIDO_BAIXA instruction for one nossoNumero. Consultar sends filters as GET
 * parameters and maps each result row into a ConsultarBoletoResponse. All three rewrap failures as
 * plain Exception, and turn a RequestException's message into code-and-message text when it parses
 * as an Erro.
 */
using Jalritor.Integracoes.Bancos.Entidades;
using Jalritor.Integracoes.Bancos.Sicredi.Model;
using Jalritor.Util;
using Evvavex.Util;
using Jalritor.Util.API;
using System;
using System.Collections.Generic;
using Jalritor.Util.API.Entidades;
using Newtonsoft.Json;
using System.Net;
using Jalritor.Util.API.Exceptions;
using Newtonsoft.Json.Linq;

namespace Jalritor.Integracoes.Bancos.Sicredi
{
    internal class Boleto
    {
        /// <summary>
        /// Set only by the constructor. Every call reads the agency, base URL and token from it, so
        /// Autenticacao must already hold a token before any request.
        /// </summary>
        public Configuracao configuracao { private set; get; }


        public Boleto(Configuracao configuracao)
        {
            this.configuracao = configuracao;
        }

        /// <summary>
        /// Returns the same instance it received, now carrying the identifiers from the bank's
        /// response.
        /// </summary>
        public Jalritor.Integracoes.Bancos.Entidades.Boleto Gerar(Jalritor.Integracoes.Bancos.Entidades.Boleto boleto)
        {
            try
            {
                var request = new Model.Boleto();

                //Dados do cedente
                request.agencia = configuracao.Agencia;
                request.posto = configuracao.Posto;
                request.cedente = configuracao.Cedente;

                //Dados do pagador
                if (boleto.Cliente.TipoPessoa == IntermediadorPagamento.Entidades.TipoDePessoa.Fisica)
                {
                    request.tipoPessoa = "1";
                    request.cpfCnpj = boleto.Cliente.CPF;
                }
                else
                {
                    request.tipoPessoa = "2";
                    request.cpfCnpj = boleto.Cliente.CNPJ;
                }

                // Name and address go through TextoHelper.Substring with length 40. The CEP goes
                // through ConversorHelper.SomenteNumeros. City, UF, phone and e-mail are sent as
                // given.
                request.nome = TextoHelper.Substring(boleto.Cliente.Nome, 0, 40);
                request.endereco = TextoHelper.Substring(boleto.Cliente.Endereco, 0, 40);
                request.cidade = boleto.Cliente.Cidade;
                request.uf = boleto.Cliente.UF;
                request.cep = ConversorHelper.SomenteNumeros(boleto.Cliente.CEP);
                request.telefone = boleto.Cliente.Telefone;
                request.email = boleto.Cliente.Email;

                //Dados do Titulo
                request.especieDocumento = "A";
                request.numDiasNegativacaoAuto = boleto.NumeroDiasNegativacao;
                request.seuNumero = boleto.NumeroFinanceiroTitulos;
                request.dataVencimento = FormatHelper.Data(boleto.DataVencimento);
                request.valor = ConversorHelper.Double(boleto.Valor);

                // A fixed discount sends "A" with the amount, and a percentual one sends "B" with
                // the percentage; both send the expiry date. SemDesconto sends "A" and leaves
                // valorDesconto1 at 0 and dataDesconto1 null. Any other value leaves tipoDesconto
                // null.
                switch (boleto.TipoDesconto)
                {
                    case TipoDeDesconto.Valorfixo:
                        request.tipoDesconto = "A";
                        request.valorDesconto1 = ConversorHelper.Double(boleto.ValorDesconto);
                        request.dataDesconto1 = FormatHelper.Data(boleto.DataExpiracaoDesconto);
                        break;
                    case TipoDeDesconto.Percentual:
                        request.tipoDesconto = "B";
                        request.valorDesconto1 = ConversorHelper.Double(boleto.PorcentagemDesconto);
                        request.dataDesconto1 = FormatHelper.Data(boleto.DataExpiracaoDesconto);
                        break;
                    case TipoDeDesconto.SemDesconto:
                        request.tipoDesconto = "A";
                        break;
                    default:
                        break;
                }

                // Interest follows the same pattern: "A" with a daily amount, "B" with a monthly
                // rate, and Isento as "A" with juros left at 0. Unknown values send no type.
                switch (boleto.TipoJurosMora)
                {
                    case TipoDeJurosMora.ValorfixoPorDia:
                        request.tipoJuros = "A";
                        request.juros = ConversorHelper.Double(boleto.ValorJurosMora);
                        break;
                    case TipoDeJurosMora.TaxaMensal:
                        request.tipoJuros = "B";
                        request.juros = ConversorHelper.Double(boleto.PorcentagemJurosMora);
                        break;
                    case TipoDeJurosMora.Isento:
                        request.tipoJuros = "A";
                        break;
                    default:
                        break;
                }

                // Only a positive fine percentage is copied. Zero or a negative value leaves
                // multas at 0.
                if (boleto.PorcentagemMulta > 0)
                {
                    request.multas = ConversorHelper.Double(boleto.PorcentagemMulta);
                }

                var json = SerializacaoHelper.JsonSerialize(request);
                var parameterHeaders = new List<ParameterHeader>();
                // The transaction key travels in a header named token, not in the JSON body.
                parameterHeaders.Add(new ParameterHeader { Name = "token", Value = configuracao.Autenticacao.ChaveTransacao });

                var comunicacao = new Comunicacao(configuracao.URLAPIBoletos, "/v3/boleto/emissao");
                comunicacao.asParameterHeader(parameterHeaders);
                var retornoJson = comunicacao.PostJsonAsync(json);

                var retorno = SerializacaoHelper.JsonDeserialize<BoletoResponse>(retornoJson);
                boleto.LinhaDigitavel = retorno.linhaDigitavel;
                boleto.CodigoBarras = retorno.codigoBarra;
                boleto.QRCodePIX = retorno.qrCode;
                boleto.NossoNumero = retorno.nossoNumero.ToString();
                return boleto;
            }
            catch (RequestException ex)
            {
                // The API error body is read from the exception message. For codigo X, mensagem Y
                // and parametro Z the text becomes "Codigo: X Mensagem: Y Z".
                string json = ex.Message;
                var requestError = SerializacaoHelper.JsonDeserialize<Erro>(json);
                string erroMessage = "";
                erroMessage += "Codigo: " + requestError.codigo + " Mensagem: " + requestError.mensagem + " " + requestError.parametro;

                throw new Exception(erroMessage, ex);
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message, ex);
            }
        }

        /// <summary>
        /// On success this returns an empty string; every failure surfaces as an exception.
        /// </summary>
        public string Cancelar(BoletoCancelamento boletoCancelamento)
        {
            try
            {
                var request = new ComandoInstrucaoPedidoBaixa();
                request.agencia = configuracao.Agencia;
                request.posto = configuracao.Posto;
                request.cedente = configuracao.Cedente;
                request.nossoNumero = boletoCancelamento.NossoNumero;


                var json = SerializacaoHelper.JsonSerialize(request);
                var parameterHeaders = new List<ParameterHeader>();

                parameterHeaders.Add(new ParameterHeader { Name = "token", Value = configuracao.Autenticacao.ChaveTransacao });

                var comunicacao = new Comunicacao(configuracao.URLAPIBoletos, "/v1/boleto/comandoInstrucao");
                comunicacao.asParameterHeader(parameterHeaders);
                var telefoneretornoJson = comunicacao.PostJsonAsync(json);

                var retorno = SerializacaoHelper.JsonDeserialize<ComandoInstrucaoResponse>(telefoneretornoJson);
            }
            catch (WebException ex)
            {
                // Transport errors keep their message. The RequestException branch below builds
                // its text from codigo and mensagem only, without parametro.
                throw new Exception(ex.Message, ex);
            }
            catch (RequestException ex)
            {
                string json = ex.Message;
                var requestError = SerializacaoHelper.JsonDeserialize<Erro>(json);
                string erroMessage = "";
                erroMessage += "Codigo: " + requestError.codigo + " Mensagem: " + requestError.mensagem;

                throw new Exception(erroMessage, ex);
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message, ex);
            }

            return string.Empty;
        }

        /// <summary>
        /// Adds agencia, posto and cedente to the caller's dictionary, so the caller's dictionary
        /// still holds them afterwards. If any of these keys is already present, Dictionary.Add
        /// throws ArgumentException, which the last catch rewraps.
        /// </summary>
        public List<ConsultarBoletoResponse> Consultar(Dictionary<string, object> filtros)
        {
            var retorno = new List<ConsultarBoletoResponse>();
            try
            {
                var parameterHeaders = new List<ParameterHeader>();
                parameterHeaders.Add(new ParameterHeader { Name = "token", Value = configuracao.Autenticacao.ChaveTransacao });

                filtros.Add("agencia", configuracao.Agencia);
                filtros.Add("posto", configuracao.Posto);
                filtros.Add("cedente", configuracao.Cedente);
                var comunicacao = new Comunicacao(configuracao.URLAPIBoletos, "/v1/boleto/consulta");
                comunicacao.asParameterHeader(parameterHeaders);
                var telefoneretornoJson = comunicacao.GetAsync(filtros);

                // The body is a JSON array, and each row becomes one ConsultarBoletoResponse in
                // the same order.
                var boleto = SerializacaoHelper.JsonDeserialize<List<Model.ConsultaResponse>>(telefoneretornoJson);

                foreach (var item in boleto)
                {
                    // All three payment dates take dataLiquidacao. Valor is the settled amount and
                    // ValorAtual the face amount, while tariff, interest, fine and discount are
                    // fixed at 0. Amounts have their commas dropped and dots turned into commas
                    // before ConversorHelper.Decimal, so "1,234.56" becomes "1234,56".
                    retorno.Add(new ConsultarBoletoResponse
                    {
                        Cliente = item.nomePagador,
                        NossoNumero = ConversorHelper.Long(item.nossoNumero).ToString(),
                        Valor =
                        ConversorHelper.Decimal(item.valorLiquidado.Replace(",", "").Replace(".", ",")),
                        DataPagamentoBoleto = ConversorHelper.Data(item.dataLiquidacao),
                        DataTarifa = ConversorHelper.Data(item.dataLiquidacao),
                        DataPagamento = ConversorHelper.Data(item.dataLiquidacao),
                        DataVencimento = ConversorHelper.Data(item.dataVencimento),
                        TipoRetorno = item.situacao,
                        ValorAtual =
                        ConversorHelper.Decimal(item.valor.Replace(",", "").Replace(".", ",")),
                        Tarifa = 0,
                        Juro =
                        0,
                        Multa = 0,
                        Desconto = 0
                    });
                }
            }
            catch (WebException ex)
            {
                throw new Exception(ex.Message, ex);
            }
            catch (RequestException ex)
            {
                // If deserializing the message or reading the parsed Erro throws, the raw
                // exception message is used instead.
                string erroMessage;
                try
                {
                    string json2 = ex.Message;
                    var requestError = SerializacaoHelper.JsonDeserialize<Erro>(json2);
                    erroMessage = "";
                    erroMessage += "Codigo: " + requestError.codigo + " Mensagem: " + requestError.mensagem + " " + requestError.parametro;
                }
                catch (Exception)
                {
                    erroMessage = ex.Message;
                }

                throw new Exception(erroMessage, ex);
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message, ex);
            }

            return retorno;
        }
    }
}
