/*
 * Issues, cancels and queries bank slips through the bank's e-commerce boleto API. Gerar maps the
 * caller's Entidades.Boleto onto the wire Model.Boleto and posts it as JSON with a token header.
 * It then copies the typed line, barcode, Pix QR code and nosso número back onto the same object
 * and logs request and response text in DadosRequisicaoAPI. Cancelar posts a write-off instruction
 * for one nosso número, and Consultar sends filters as a GET query and converts each returned row.
 * All three read agency, post, beneficiary code and transaction key from the shared Configuracao.
 */
using Jalritor.Integracoes.Bancos.Entidades;
using Jalritor.Integracoes.Bancos.Sicredi.APIEcomm.Model;
using Jalritor.Integracoes.IntermediadorPagamento.Entidades;
using Configuracao = Jalritor.Integracoes.Bancos.Entidades.Configuracao;
using ConsultarBoletoResponse = Jalritor.Integracoes.Bancos.Entidades.ConsultarBoletoResponse;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;
using Jalritor.Util.API.Exceptions;
using Evvavex.Serialization.Json;
using Evvavex.Util;
using System;
using System.Collections.Generic;

namespace Jalritor.Integracoes.Bancos.Sicredi.APIEcomm
{
    internal class Boleto
    {
        public Configuracao configuracao { get; private set; }

        public Boleto(Configuracao configuracao)
        {
            // SecurityProtocol is a process-wide static setting, so forcing TLS 1.2 here affects
            // every later ServicePointManager connection in the process, not only this instance's.
            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12;
            this.configuracao = configuracao;
        }

        /// <summary>
        /// Fills and returns the boleto it receives. On failure, DadosRequisicaoAPI keeps what was
        /// logged before the error plus the error text, and a new Exception is thrown with the
        /// original as inner exception.
        /// </summary>
        public Entidades.Boleto Gerar(Entidades.Boleto boleto)
        {
            try
            {
                // Cleared first because the error branches append with +=, so text from an earlier
                // attempt on the same object would otherwise remain.
                boleto.DadosRequisicaoAPI = string.Empty;
                var boletoAPI = new Model.Boleto();
                boletoAPI.agencia = configuracao.Agencia;
                boletoAPI.posto = configuracao.Posto;
                boletoAPI.cedente = configuracao.Cedente;
                // Only Fisica sends type 1 with the CPF; any other person type is sent as type 2
                // with the CNPJ.
                if (boleto.Cliente.TipoPessoa == TipoDePessoa.Fisica)
                {
                    boletoAPI.tipoPessoa = "1";
                    boletoAPI.cpfCnpj = boleto.Cliente.CPF;
                }
                else
                {
                    boletoAPI.tipoPessoa = "2";
                    boletoAPI.cpfCnpj = boleto.Cliente.CNPJ;
                }
                // Name and address pass through TextoHelper.Substring with start 0 and length 40.
                boletoAPI.nome =  TextoHelper.Substring(boleto.Cliente.Nome, 0, 40);
                boletoAPI.endereco = TextoHelper.Substring(boleto.Cliente.Endereco, 0, 40);
                boletoAPI.cidade = boleto.Cliente.Cidade;
                boletoAPI.uf = boleto.Cliente.UF;
                boletoAPI.cep = TextoHelper.SomenteNumeros(boleto.Cliente.CEP);
                boletoAPI.telefone = boleto.Cliente.Telefone;
                // Several emails may be separated by semicolons; only the first is sent. A null
                // Email sends none.
                var arrayEmail = boleto.Cliente.Email?.Split(';');
                boletoAPI.email = arrayEmail?[0];
                boletoAPI.especieDocumento = "A"; //Cliente não requisitou como parametro tipo de documento duplicata mercantil
                boletoAPI.numDiasNegativacaoAuto = boleto.NumeroDiasNegativacao;
                boletoAPI.seuNumero = boleto.NumeroFinanceiroTitulos;
                boletoAPI.dataVencimento = FormatHelper.Data(boleto.DataVencimento, FormatHelper.FormatData.SicrediDate);
                boletoAPI.valor = ConversorHelper.Double(boleto.Valor);
                // Only Percentual sends B; the other listed cases send A. An unlisted value leaves
                // tipoDesconto null. valorDesconto1 holds an amount under A and a percentage under
                // B.
                switch (boleto.TipoDesconto)
                {
                    case TipoDeDesconto.Valorfixo:
                        boletoAPI.tipoDesconto = "A";
                        boletoAPI.valorDesconto1 = ConversorHelper.Double(boleto.ValorDesconto);
                        boletoAPI.dataDesconto1 = FormatHelper.Data(boleto.DataExpiracaoDesconto, FormatHelper.FormatData.SicrediDate);
                        break;
                    case TipoDeDesconto.Percentual:
                        boletoAPI.tipoDesconto = "B";
                        boletoAPI.valorDesconto1 = ConversorHelper.Double(boleto.PorcentagemDesconto);
                        boletoAPI.dataDesconto1 = FormatHelper.Data(boleto.DataExpiracaoDesconto, FormatHelper.FormatData.SicrediDate);
                        break;
                    case TipoDeDesconto.ValorPorDiaAntecipacao:
                        boletoAPI.tipoDesconto = "A";
                        if (boleto.PorcentagemDesconto > 0)
                            boletoAPI.descontoAntecipado = (double)Math.Round(((boleto.Valor * (boleto.PorcentagemDesconto / 100) / 30)), 2);
                        break;
                    case TipoDeDesconto.SemDesconto:
                        boletoAPI.tipoDesconto = "A";
                        break;
                }

                // Isento also sends A, but leaves juros at 0. TaxaMensal sends B with a percentage
                // in juros.
                switch (boleto.TipoJurosMora)
                {
                    case TipoDeJurosMora.ValorfixoPorDia:
                        boletoAPI.tipoJuros = "A";
                        boletoAPI.juros = ConversorHelper.Double(boleto.ValorJurosMora);
                        break;
                    case TipoDeJurosMora.TaxaMensal:
                        boletoAPI.tipoJuros = "B";
                        boletoAPI.juros = ConversorHelper.Double(boleto.PorcentagemJurosMora);
                        break;
                    case TipoDeJurosMora.Isento:
                        boletoAPI.tipoJuros = "A";
                        break;
                }
                if (boleto.PorcentagemMulta > 0)
                {
                    boletoAPI.multas = ConversorHelper.Double(boleto.PorcentagemMulta);
                }

                string parametros = JsonHelper.SerializeObject(boletoAPI);

                List<ParameterHeader> headers = new List<ParameterHeader>();

                /* Required */
                ParameterHeader tokenBasic = new ParameterHeader();
                tokenBasic.Name = "token";
                // The key comes from configuracao.Autenticacao, so a key such as the one
                // Login.GerarChaveTransacaoEcomm returns must already be stored there. A null
                // Autenticacao throws here and reaches the generic catch.
                tokenBasic.Value = configuracao.Autenticacao.ChaveTransacao;
                headers.Add(tokenBasic);
                Comunicacao comunicacao = new Comunicacao(configuracao.URLAPIBoletos, "/v3/boleto/emissao");
                comunicacao.asParameterHeader(headers);
                // Logged before posting, so the request JSON survives in DadosRequisicaoAPI even
                // if PostJsonAsync throws.
                boleto.DadosRequisicaoAPI = "Request: " + parametros + Environment.NewLine;
                var result = comunicacao.PostJsonAsync(parametros);
                boleto.DadosRequisicaoAPI += "Response: " + result + Environment.NewLine;
                
                var resultado = JsonHelper.DeserializeObject<Model.BoletoResponse>(result);
                boleto.LinhaDigitavel = resultado.linhaDigitavel;
                boleto.CodigoBarras = resultado.codigoBarra;
                // With NaoUtilizarQRCodePix set, the returned QR code is dropped and QRCodePIX
                // becomes empty.
                if (configuracao.NaoUtilizarQRCodePix)
                    boleto.QRCodePIX = string.Empty;
                else
                    boleto.QRCodePIX = resultado.qrCode;
                boleto.NossoNumero = resultado.nossoNumero.ToString();
                return boleto;
            }
            catch (RequestException ex)
            {
                // The message is parsed as the API's error JSON. Code, message and parameter
                // become the text of the new exception and are appended to the log. If that
                // parsing throws, its exception leaves unwrapped.
                var erro = ex.Message;

                var erroJson = JsonHelper.DeserializeObject<Erro>(erro);
                string mensagemErro = "";
                mensagemErro += "Codigo: " + erroJson.codigo + " Mensagem: " + erroJson.mensagem + " " + erroJson.parametro;
                boleto.DadosRequisicaoAPI += "Mensagem Retorno: " + mensagemErro + Environment.NewLine;
                boleto.DadosRequisicaoAPI += "RequestException: " + ex.Message;
                // An exception thrown inside a catch clause is not caught by the sibling catch
                // (Exception) below.
                throw new Exception(mensagemErro, ex);
            }
            catch (Exception ex)
            {
                // Other failures, such as a null reply or a missing key, append their message and
                // are rewrapped.
                boleto.DadosRequisicaoAPI += "Exception: " + ex.Message;
                throw new Exception(ex.Message, ex);
            }
        }

        /// <summary>
        /// Returns string.Empty once the post and deserialization succeed; failures surface only as
        /// exceptions, never as a returned message.
        /// </summary>
        public string Cancelar(Entidades.BoletoCancelamento boletoCancelamento)
        {
            try
            {
                var pedidoBaixa = new ComandoInstrucaoPedidoBaixa();
                pedidoBaixa.agencia = configuracao.Agencia;
                pedidoBaixa.posto = configuracao.Posto;
                pedidoBaixa.cedente = configuracao.Cedente;
                // Only nossoNumero varies per call; the instruction code and complement are
                // read-only properties of ComandoInstrucaoPedidoBaixa.
                pedidoBaixa.nossoNumero = boletoCancelamento.NossoNumero; 
                string parametros = JsonHelper.SerializeObject(pedidoBaixa);

                List<ParameterHeader> headers = new List<ParameterHeader>();

                /* Required */
                ParameterHeader tokenBasic = new ParameterHeader();
                tokenBasic.Name = "token";
                tokenBasic.Value = configuracao.Autenticacao.ChaveTransacao;
                headers.Add(tokenBasic);
                Comunicacao comunicacao = new Comunicacao(configuracao.URLAPIBoletos, "/v1/boleto/comandoInstrucao");
                comunicacao.asParameterHeader(headers);
                var result = comunicacao.PostJsonAsync(parametros);
                var resultado = JsonHelper.DeserializeObject<Model.ComandoInstrucaoResponse>(result);

            }
            catch (System.Net.WebException ex)
            {
                throw new Exception(ex.Message, ex);
            }
            catch (RequestException ex)
            {
                var erro = ex.Message;

                var erroJson = JsonHelper.DeserializeObject<Erro>(erro);
                string mensagemErro = "";
                mensagemErro += "Codigo: " + erroJson.codigo + " Mensagem: " + erroJson.mensagem;
                throw new Exception(mensagemErro, ex);
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message, ex);
            }
            return string.Empty;
        }

        /// <summary>
        /// Merges the caller's filters with the configured agency, post and beneficiary code, and
        /// converts each returned row. An empty result array yields an empty list.
        /// </summary>
        public List<ConsultarBoletoResponse> Consultar(Dictionary<string, object> filtros)
        {
            List<ConsultarBoletoResponse> listaConsultarBoletoResponse = new List<ConsultarBoletoResponse>();
            try
            {
                List<ParameterHeader> headers = new List<ParameterHeader>();

                /* Required */
                ParameterHeader tokenBasic = new ParameterHeader();
                tokenBasic.Name = "token";
                tokenBasic.Value = configuracao.Autenticacao.ChaveTransacao;
                headers.Add(tokenBasic);
                // Add changes the caller's dictionary and throws ArgumentException if agencia,
                // posto or cedente is already present. Callers must leave these keys out and not
                // reuse one dictionary for two calls.
                filtros.Add("agencia", configuracao.Agencia);
                filtros.Add("posto", configuracao.Posto);
                filtros.Add("cedente", configuracao.Cedente);

                Comunicacao comunicacao = new Comunicacao(configuracao.URLAPIBoletos, "/v1/boleto/consulta");
                comunicacao.asParameterHeader(headers);
                var result = comunicacao.GetAsync(filtros);
                var resultado = JsonHelper.DeserializeObject<List<Model.ConsultaResponse>>(result);

                foreach (var item in resultado)
                {
                    // All three payment dates come from dataLiquidacao, and tariff, interest, fine
                    // and discount are fixed at 0. Amounts drop commas and turn dots into commas,
                    // so "1,234.56" becomes "1234,56". A null amount throws on Replace and is
                    // rewrapped by the generic catch.
                    listaConsultarBoletoResponse.Add(new ConsultarBoletoResponse
                    {
                        Cliente = item.nomePagador,
                        NossoNumero = ConversorHelper.Long(item.nossoNumero).ToString(),
                        Valor = ConversorHelper.Decimal(item.valorLiquidado.Replace(",", "").Replace(".", ",")),
                        DataPagamentoBoleto = ConversorHelper.Date(item.dataLiquidacao),
                        DataTarifa = ConversorHelper.Date(item.dataLiquidacao),
                        DataPagamento = ConversorHelper.Date(item.dataLiquidacao),
                        DataVencimento = ConversorHelper.Date(item.dataVencimento),
                        TipoRetorno = item.situacao,
                        ValorAtual = ConversorHelper.Decimal(item.valor.Replace(",", "").Replace(".", ",")),

                        Tarifa = 0,
                        Juro = 0,
                        Multa = 0,
                        Desconto = 0
                    });
                }
            }
            catch (System.Net.WebException ex)
            {
                throw new Exception(ex.Message, ex);
            }
            catch (RequestException ex)
            {
                try
                {
                    var erro = ex.Message;

                    var erroJson = JsonHelper.DeserializeObject<Erro>(erro);
                    string mensagemErro = "";
                    mensagemErro += "Codigo: " + erroJson.codigo + " Mensagem: " + erroJson.mensagem + " " + erroJson.parametro;
                    throw new Exception(mensagemErro, ex);
                }
                catch (Exception)
                {
                    throw new Exception(ex.Message, ex);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message, ex);
            }
            return listaConsultarBoletoResponse;
        }        
    }
}
