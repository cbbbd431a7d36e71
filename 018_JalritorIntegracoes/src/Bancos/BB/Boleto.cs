/*
 * Talks to the bank's slip API over HTTP. It turns the program's own slip entity into the bank's
 * JSON model and posts it, cancels a slip by checking its state, asking for a write-off and then
 * checking the state again, and lists slips by merging two filtered searches and fetching details
 * for each result. Every public path first gets a fresh OAuth token from Login. It then sends the
 * bearer token, and often the developer key, through Comunicacao, and deserializes the JSON reply
 * with JsonHelper. Bank error bodies carried in RequestException messages are parsed into
 * "Codigo/Mensagem" text where possible and rethrown as plain Exceptions with the original as
 * inner exception.
 */
using System;
using System.Collections.Generic;
using Evvavex.Serialization.Json;
using System.Threading.Tasks;
using Evvavex.Util;
using Jalritor.Integracoes.Bancos.BB.Model;
using Jalritor.Integracoes.Bancos.Entidades;
using Jalritor.Integracoes.IntermediadorPagamento.Entidades;
using Configuracao = Jalritor.Integracoes.Bancos.Entidades.Configuracao;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;
using Jalritor.Util.API.Exceptions;

namespace Jalritor.Integracoes.Bancos.BB
{
    public class Boleto
    {
        public Configuracao configuracao { get; private set; }

        public Boleto(Configuracao configuracao)
        {
            this.configuracao = configuracao;
        }

        /// <summary>
        /// Fills the caller's slip in place with the typeable line, barcode and Pix QR text from
        /// the bank's reply, and returns that same object. DadosRequisicaoAPI collects a request,
        /// configuration, response and error log as the call goes on, so callers can read it even
        /// when an exception is thrown.
        /// </summary>
        public Jalritor.Integracoes.Bancos.Entidades.Boleto Gerar(Jalritor.Integracoes.Bancos.Entidades.Boleto boleto)
        {
            // Clearing the log first keeps text from an earlier call on the same object out of
            // this one.
            boleto.DadosRequisicaoAPI = string.Empty;
            // The token is fetched before the try block, so a login failure leaves
            // DadosRequisicaoAPI empty and reaches the caller as Login's exception.
            string accessToken = new Login(configuracao).SolicitarTokenAcesso();
            try
            {
                Jalritor.Integracoes.Bancos.BB.Model.Boleto novoBoleto = new Jalritor.Integracoes.Bancos.BB.Model.Boleto();
                novoBoleto.numeroConvenio = boleto.NumeroConvenio;
                novoBoleto.numeroCarteira = boleto.NumeroCarteira;
                novoBoleto.numeroVariacaoCarteira = boleto.NumeroVariacaoCarteira;
                novoBoleto.codigoModalidade = boleto.CodigoModalidade;
                novoBoleto.dataEmissao = FormatHelper.Data(boleto.DataEmissao);
                novoBoleto.dataVencimento = FormatHelper.Data(boleto.DataVencimento);
                novoBoleto.valorOriginal = boleto.Valor;
                novoBoleto.valorAbatimento = boleto.Abatimento;
                novoBoleto.quantidadeDiasProtesto = boleto.NumeroDiasProtesto;
                novoBoleto.codigoAceite = boleto.CodigoAceite;
                // Enum fields are sent as the ids that EnumHelper.RetornaIdDoEnumerado returns,
                // not as names.
                novoBoleto.codigoTipoTitulo = Evvavex.Util.EnumHelper.RetornaIdDoEnumerado(boleto.CodigoTipoTitulo);
                novoBoleto.descricaoTipoTitulo = boleto.DescricaoTipoTitulo;
                novoBoleto.indicadorPermissaoRecebimentoParcial = boleto.IndicadorPermissaoRecebimentoParcial;
                novoBoleto.numeroTituloBeneficiario = boleto.NumeroFinanceiroTitulos;
                novoBoleto.campoUtilizacaoBeneficiario = boleto.CampoUtilizacaoBeneficiario;
                novoBoleto.numeroTituloCliente = boleto.NossoNumero;
                novoBoleto.mensagemBloquetoOcorrencia = boleto.MensagemBloquetoOcorrencia;
                Jalritor.Integracoes.Bancos.BB.Model.Desconto descontos = new Jalritor.Integracoes.Bancos.BB.Model.Desconto();
                // A discount is described only when a value or a percentage is above zero.
                // Otherwise the SemDesconto id is sent with no amounts.
                if (boleto.ValorDesconto > 0 || boleto.PorcentagemDesconto > 0)
                {
                    descontos.tipo = EnumHelper.RetornaIdDoEnumerado(boleto.TipoDesconto);
                    // Each discount type fills only its own fields. For example,
                    // ValorPorDiaAntecipacao with ValorDesconto 2.50 sends valor 2.50 and no
                    // expiration date, while Percentual sends the expiration date and porcentagem.
                    // Any other type sends the tipo id alone.
                    switch (boleto.TipoDesconto)
                    {
                        case TipoDeDesconto.Percentual:
                            descontos.dataExpiracao = FormatHelper.Data(boleto.DataExpiracaoDesconto);
                            descontos.porcentagem = boleto.PorcentagemDesconto;
                            break;
                        case TipoDeDesconto.Valorfixo:
                            descontos.dataExpiracao = FormatHelper.Data(boleto.DataExpiracaoDesconto);
                            descontos.valor = boleto.ValorDesconto;
                            break;
                        case TipoDeDesconto.ValorPorDiaAntecipacao:
                            descontos.valor = boleto.ValorDesconto;
                            break;
                    }
                }
                else
                {
                    descontos.tipo = EnumHelper.RetornaIdDoEnumerado(TipoDeDesconto.SemDesconto);
                }
                novoBoleto.desconto = descontos;

                Jalritor.Integracoes.Bancos.BB.Model.JurosMora jurosMora = new Jalritor.Integracoes.Bancos.BB.Model.JurosMora();
                // Interest always carries the type id. A monthly rate fills porcentagem, a fixed
                // daily amount fills valor, and any other type leaves both unset.
                jurosMora.tipo = EnumHelper.RetornaIdDoEnumerado(boleto.TipoJurosMora);
                switch (boleto.TipoJurosMora)
                {
                    case TipoDeJurosMora.TaxaMensal:
                        jurosMora.porcentagem = boleto.PorcentagemJurosMora;
                        break;
                    case TipoDeJurosMora.ValorfixoPorDia:
                        jurosMora.valor = boleto.ValorJurosMora;
                        break;
                }
                novoBoleto.jurosMora = jurosMora;

                Jalritor.Integracoes.Bancos.BB.Model.Multa multa = new Jalritor.Integracoes.Bancos.BB.Model.Multa();

                // The fine works the same way, except that both the Percentual and ValorfixoPorDia
                // types also send the fine start date.
                multa.tipo = EnumHelper.RetornaIdDoEnumerado(boleto.TipoMulta);
                switch (boleto.TipoMulta)
                {
                    case TipoDeMulta.Percentual:
                        multa.data = FormatHelper.Data(boleto.DataMulta);
                        multa.porcentagem = boleto.PorcentagemMulta;
                        break;
                    case TipoDeMulta.ValorfixoPorDia:
                        multa.data = FormatHelper.Data(boleto.DataMulta);
                        multa.valor = boleto.ValorMulta;
                        break;
                }
                novoBoleto.multa = multa;

                // The final-beneficiary block is sent only when a guarantor name is present. Its
                // document is read with Convert.ToInt64, so it must be digits only; a null
                // document becomes 0, and a formatted one such as "12.345.678/0001-90" throws a
                // FormatException.
                if (!string.IsNullOrEmpty(boleto.NomeAvalista))
                {
                    Jalritor.Integracoes.Bancos.BB.Model.BeneficiarioFinal beneficiarioFinal = new Jalritor.Integracoes.Bancos.BB.Model.BeneficiarioFinal();
                    beneficiarioFinal.nome = boleto.NomeAvalista;
                    beneficiarioFinal.numeroInscricao = Convert.ToInt64(boleto.CNPJCPFAvalista);
                    if (boleto.TipoPessoaAvalista == TipoDePessoa.Fisica)
                    {
                        beneficiarioFinal.tipoInscricao = 1;
                    }
                    else
                    {
                        beneficiarioFinal.tipoInscricao = 2;
                    }
                    novoBoleto.beneficiarioFinal = beneficiarioFinal;
                }
                Jalritor.Integracoes.Bancos.BB.Model.Pagador pagador = new Jalritor.Integracoes.Bancos.BB.Model.Pagador();
                // CPF wins over CNPJ: a non-empty CPF is sent with tipoInscricao 1, and otherwise
                // the CNPJ is sent with 2. The same digits-only rule for Convert.ToInt64 applies.
                if (!string.IsNullOrEmpty(boleto.Cliente.CPF))
                {
                    pagador.numeroInscricao = Convert.ToInt64(boleto.Cliente.CPF);
                    pagador.tipoInscricao = 1;
                }
                else
                {
                    pagador.numeroInscricao = Convert.ToInt64(boleto.Cliente.CNPJ);
                    pagador.tipoInscricao = 2;
                }
                string strNome = boleto.Cliente.Nome;
                // The payer name goes through TextoHelper.Substring from position 0 with length 30
                // before it is sent.
                pagador.nome = Evvavex.Util.TextoHelper.Substring(strNome, 0, 30);
                pagador.endereco = boleto.Cliente.Endereco;
                pagador.cep = ConversorHelper.Int(boleto.Cliente.CEP);
                pagador.cidade = boleto.Cliente.Cidade;
                pagador.bairro = boleto.Cliente.Bairro;
                pagador.uf = boleto.Cliente.UF;
                pagador.telefone = boleto.Cliente.Telefone;
                novoBoleto.pagador = pagador;

                novoBoleto.quantidadeDiasNegativacao = boleto.NumeroDiasNegativacao;
                novoBoleto.orgaoNegativador = EnumHelper.RetornaIdDoEnumerado(boleto.OrgaoNegativador);
                novoBoleto.indicadorPix = boleto.IndicadorPix;

                // In Homologacao the wallet variation the caller gave is replaced by 35 just
                // before serialization.
                if (configuracao.Ambiente == Jalritor.Integracoes.Bancos.Entidades.Ambiente.Homologacao)
                {
                    novoBoleto.numeroVariacaoCarteira = 35;
                }

                string serializedBoleto = JsonHelper.SerializeObject(novoBoleto);

                List<ParameterHeader> headers = new List<ParameterHeader>();
                // The bearer token and the developer application key travel as headers on this
                // POST, unlike the queries, which put the key in the filters.
                headers.Add(new ParameterHeader() { Name = "Authorization", Value = "Bearer " + accessToken });
                headers.Add(new ParameterHeader() { Name = "X-Developer-Application-Key", Value = configuracao.DeveloperApplicationKey });

                Comunicacao comunicacaoAPI = new Comunicacao(configuracao.URLAPIBoletos, "/boletos");
                comunicacaoAPI.asParameterHeader(headers);

                boleto.DadosRequisicaoAPI = "Request: " + serializedBoleto + Environment.NewLine;
                // Only the environment, API URL and convenio of the configuration are written into
                // this log text; keys and credentials are left out.
                boleto.DadosRequisicaoAPI = boleto.DadosRequisicaoAPI + "Configuração: " + JsonHelper.SerializeObject(new { configuracao.Ambiente, configuracao.URLAPIBoletos, configuracao.Convenio }) + Environment.NewLine;
                // The reply text is appended to the log before it is parsed, so an unparseable
                // response is still recorded.
                string strRetorno = comunicacaoAPI.PostJsonAsync(serializedBoleto);
                boleto.DadosRequisicaoAPI = boleto.DadosRequisicaoAPI + "Response: " + strRetorno + Environment.NewLine;


                Jalritor.Integracoes.Bancos.BB.Model.BoletoResponse boletoResponse = JsonHelper.DeserializeObject<Jalritor.Integracoes.Bancos.BB.Model.BoletoResponse>(strRetorno);

                boleto.LinhaDigitavel = boletoResponse.linhaDigitavel;
                boleto.CodigoBarras = boletoResponse.codigoBarraNumerico;
                // When NaoUtilizarQRCodePix is false, the reply must carry a qrCode object. If it
                // does not, reading emv throws, and the error is logged by the general catch
                // below.
                if (configuracao.NaoUtilizarQRCodePix)
                    boleto.QRCodePIX = string.Empty;
                else
                    boleto.QRCodePIX = boletoResponse.qrCode.emv;
                return boleto;
            }
            catch (RequestException ex)
            {
                // For this exception type the message carries the bank's response body, which is
                // read as an error list.
                string errorResponse = ((Exception)ex).Message;
                string out_strMensagemErro = "";
                try
                {
                    Jalritor.Integracoes.Bancos.BB.Model.Error errorResult = JsonHelper.DeserializeObject<Jalritor.Integracoes.Bancos.BB.Model.Error>(errorResponse);
                    foreach (Jalritor.Integracoes.Bancos.BB.Model.Erro erroAPI in errorResult.erros)
                    {
                        // Entries are joined with no separator, for example "Codigo: 4 Mensagem:
                        // aCodigo: 9 Mensagem: b".
                        out_strMensagemErro = out_strMensagemErro + "Codigo: " + erroAPI.codigo + " Mensagem: " + erroAPI.mensagem;
                    }
                }
                catch (Exception)
                {
                    // A body that is not the bank's error list is shown as it came.
                    out_strMensagemErro = errorResponse;
                }
                boleto.DadosRequisicaoAPI = boleto.DadosRequisicaoAPI + "Mensagem Erro: " + out_strMensagemErro + Environment.NewLine;
                boleto.DadosRequisicaoAPI = boleto.DadosRequisicaoAPI + "RequestException: " + ((Exception)ex).Message;
                // The parsed text becomes the thrown message, and the RequestException stays as
                // the inner exception.
                throw new Exception(out_strMensagemErro, ex);
            }
            catch (Exception ex)
            {
                // Any other failure, including a bad document number or a reply that cannot be
                // deserialized, is appended to the log and rethrown with the same message.
                boleto.DadosRequisicaoAPI = boleto.DadosRequisicaoAPI + "Exception: " + ex.Message;
                throw new Exception(ex.Message, ex);
            }
        }

        /// <summary>
        /// Fetches one slip's full detail through a GET on /boletos/{nossoNumero}, asking for its
        /// own token on every call. Cancelar and Consultar both rely on it, so one cancellation
        /// requests three tokens, and one listing requests one token plus one per slip.
        /// </summary>
        private Jalritor.Integracoes.Bancos.BB.Model.ConsultarBoletoDetalhadoResponse ConsultarDetalhesBoleto(string nossoNumero)
        {
            string accessToken = new Login(configuracao).SolicitarTokenAcesso();

            List<ParameterHeader> headers = new List<ParameterHeader>();
            headers.Add(new ParameterHeader() { Name = "Authorization", Value = "Bearer " + accessToken });

            // Unlike the POSTs, the query sends the developer key as the gw-dev-app-key filter,
            // not as a header.
            Dictionary<string, object> filtros = new Dictionary<string, object>();
            Jalritor.Integracoes.Bancos.BB.Model.ConsultarBoletoDetalhadoResponse serializedConsulta;

            Comunicacao comunicacaoAPI = new Comunicacao(configuracao.URLAPIBoletos, "/boletos/" + nossoNumero);
            comunicacaoAPI.asParameterHeader(headers);

            filtros.Clear();
            filtros.Add("id", nossoNumero);
            filtros.Add("gw-dev-app-key", configuracao.DeveloperApplicationKey);
            // In Homologacao a fixed convenio number replaces configuracao.Convenio in the query.
            if (configuracao.Ambiente == Jalritor.Integracoes.Bancos.Entidades.Ambiente.Homologacao)
            {
                filtros.Add("numeroConvenio", "3128557");
            }
            else
            {
                filtros.Add("numeroConvenio", configuracao.Convenio);
            }

            try
            {
                // Any failure, including a RequestException, is rethrown as a plain Exception with
                // the same message. Callers therefore cannot catch RequestException from this
                // method.
                string strRetorno = comunicacaoAPI.GetAsync(filtros);
                serializedConsulta = JsonHelper.DeserializeObject<Jalritor.Integracoes.Bancos.BB.Model.ConsultarBoletoDetalhadoResponse>(strRetorno);
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message, ex);
            }
            return serializedConsulta;
        }

        /// <summary>
        /// Returns an empty string when the slip ends in state 7, either already or after the
        /// write-off. It returns a text message when the slip is in any state other than 1 or 7,
        /// and it throws when the write-off fails or does not reach state 7.
        /// </summary>
        public string Cancelar(BoletoCancelamento boletoCancelamento)
        {
            //PASSO 1
            Jalritor.Integracoes.Bancos.BB.Model.ConsultarBoletoDetalhadoResponse serializedConsulta;
            try
            {
                serializedConsulta = ConsultarDetalhesBoleto(boletoCancelamento.NossoNumero);
                // State 7 is the state that step 3 requires after a write-off, so a slip already
                // in it is treated as done without a second request.
                if (serializedConsulta.codigoEstadoTituloCobranca == 7)
                {
                    return string.Empty;
                }
                else if (serializedConsulta.codigoEstadoTituloCobranca != 1)
                {
                    return "Boleto não encontrado no Banco.";
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message, ex);
            }

            //PASSO 2
            string accessToken = new Login(configuracao).SolicitarTokenAcesso();

            try
            {
                Jalritor.Integracoes.Bancos.BB.Model.CancelarBoleto cancelarStatusPago = new Jalritor.Integracoes.Bancos.BB.Model.CancelarBoleto();
                // The write-off body carries only the convenio number given by the caller, and the
                // slip itself is identified by the URL path.
                cancelarStatusPago.numeroConvenio = boletoCancelamento.NumeroConvenio;

                string serializedBoleto = JsonHelper.SerializeObject(cancelarStatusPago);

                List<ParameterHeader> headers = new List<ParameterHeader>();
                headers.Add(new ParameterHeader() { Name = "Authorization", Value = "Bearer " + accessToken });
                headers.Add(new ParameterHeader() { Name = "X-Developer-Application-Key", Value = configuracao.DeveloperApplicationKey });

                Comunicacao comunicacaoAPI = new Comunicacao(configuracao.URLAPIBoletos, "/boletos/" + boletoCancelamento.NossoNumero + "/baixar");
                comunicacaoAPI.asParameterHeader(headers);

                // The reply is deserialized but not inspected. Success is decided only by the
                // state check that follows.
                string strRetorno = comunicacaoAPI.PostJsonAsync(serializedBoleto);
                Jalritor.Integracoes.Bancos.BB.Model.CancelarBoletoResponse cancelarBoletoResponse = JsonHelper.DeserializeObject<Jalritor.Integracoes.Bancos.BB.Model.CancelarBoletoResponse>(strRetorno);

                //PASSO 3
                serializedConsulta = ConsultarDetalhesBoleto(boletoCancelamento.NossoNumero);
                // The exception thrown here is caught by the general catch below and rethrown with
                // the same message.
                if (serializedConsulta.codigoEstadoTituloCobranca != 7)
                {
                    throw new Exception("Ocorreu algum problema ao cancelar o boleto.");
                }
            }
            catch (RequestException ex)
            {
                // Because ConsultarDetalhesBoleto wraps its own failures, this branch only sees a
                // RequestException raised by the write-off POST. That error body uses the
                // errors/code/message shape, not the erros shape used when issuing.
                string errorResponse = ((Exception)ex).Message;
                string out_strMensagemErro = "";
                try
                {
                    Jalritor.Integracoes.Bancos.BB.Model.ErrorCancelamento errorResult = JsonHelper.DeserializeObject<ErrorCancelamento>(errorResponse);
                    foreach (ErroCancelamento erroAPI in errorResult.errors)
                    {
                        out_strMensagemErro = out_strMensagemErro + "Codigo: " + erroAPI.code + " Mensagem: " + erroAPI.message;
                    }
                }
                catch (Exception)
                {
                    out_strMensagemErro = errorResponse;
                }
                throw new Exception(out_strMensagemErro, ex);
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message, ex);
            }
            return string.Empty;
        }

        /// <summary>
        /// Lists slips matching the caller's filters, with one detail request per slip, and maps
        /// each one to the program's response entity. The result has no defined order.
        /// </summary>
        public List<Jalritor.Integracoes.Bancos.Entidades.ConsultarBoletoResponse> Consultar(Dictionary<string, object> filtros)
        {
            List<Jalritor.Integracoes.Bancos.Entidades.ConsultarBoletoResponse> listRetorno = new List<Jalritor.Integracoes.Bancos.Entidades.ConsultarBoletoResponse>();
            try
            {
                var accessToken = new Login(configuracao).SolicitarTokenAcesso();

                // ConsultarBoletos adds keys to the caller's dictionary with Dictionary.Add. The
                // dictionary must not already hold indicadorSituacao or gw-dev-app-key, and it
                // comes back changed.
                var serializedConsulta = ConsultarBoletos(filtros, accessToken);

                // The detail calls run concurrently, so the output order is not stable and the
                // shared list is guarded by the lock. A slip whose detail call or conversion fails
                // makes the whole listing fail with an error.
                Parallel.ForEach(serializedConsulta.boletos, boleto =>
                {
                    Jalritor.Integracoes.Bancos.BB.Model.ConsultarBoletoDetalhadoResponse serializedConsultaDetalhada;
                    try
                    {
                        // Exceptions thrown inside Parallel.ForEach reach the outer try as an
                        // AggregateException, so they are handled by the last catch, not by the
                        // RequestException branch.
                        serializedConsultaDetalhada = ConsultarDetalhesBoleto(boleto.numeroBoletoBB);

                        Jalritor.Integracoes.Bancos.Entidades.ConsultarBoletoResponse itemRetorno = new Jalritor.Integracoes.Bancos.Entidades.ConsultarBoletoResponse
                        {
                            Cliente = serializedConsultaDetalhada.nomeSacadoCobranca,
                            NossoNumero = ConversorHelper.Long(boleto.numeroBoletoBB).ToString(),
                            Valor = ConversorHelper.Decimal(boleto.valorPago),
                            DataPagamentoBoleto = ConversorHelper.Date(boleto.dataMovimento, "dd.MM.yyyy"),
                            DataTarifa = ConversorHelper.Date(boleto.dataCredito, "dd.MM.yyyy"),
                            DataPagamento = ConversorHelper.Date(boleto.dataCredito, "dd.MM.yyyy"),
                            DataVencimento = ConversorHelper.Date(boleto.dataVencimento, "dd.MM.yyyy"),
                            TipoRetorno = boleto.estadoTituloCobranca,
                            ValorAtual = ConversorHelper.Decimal(boleto.valorAtual),
                            Tarifa = 0,
                            Juro = ConversorHelper.Decimal(serializedConsultaDetalhada.valorJuroMoraRecebido),
                            Multa = ConversorHelper.Decimal(serializedConsultaDetalhada.valorMultaRecebido),
                            Desconto = ConversorHelper.Decimal(serializedConsultaDetalhada.valorDescontoUtilizado),
                            Liquidacao = (serializedConsultaDetalhada.codigoEstadoTituloCobranca == 6 || serializedConsultaDetalhada.codigoEstadoTituloCobranca == 12)
                        };
                        lock (listRetorno)
                        {
                            listRetorno.Add(itemRetorno);
                        }
                    }
                    catch (Exception ex)
                    {
                        throw new Exception(ex.Message, ex);
                    }
                });
            }
            catch (System.Net.WebException ex)
            {
                // Network failures that happen before the loop keep their message and are rethrown
                // with the original as inner exception.
                throw new Exception(ex.Message, ex);
            }
            catch (RequestException ex)
            {
                string errorResponse = ((Exception)ex).Message;
                // An empty body or a body reading "Not Found" (spaces ignored) is reported as no
                // slips in the period.
                if (errorResponse.Replace(" ", "") == "NotFound" || errorResponse == "")
                {
                    throw new Exception("Não há boletos neste período.", ex);
                }
                try
                {
                    // Error entries may use either codigo/mensagem or
                    // codigoMensagem/textoMensagem. Entries that have neither are skipped.
                    Jalritor.Integracoes.Bancos.BB.Model.Error errorResult = JsonHelper.DeserializeObject<Jalritor.Integracoes.Bancos.BB.Model.Error>(errorResponse);
                    string out_strMensagemErro = string.Empty;
                    foreach (Jalritor.Integracoes.Bancos.BB.Model.Erro erroAPI in errorResult.erros)
                    {
                        if (erroAPI.codigo != null)
                            out_strMensagemErro = out_strMensagemErro + "Código: " + erroAPI.codigo + " Mensagem: " + erroAPI.mensagem;
                        else if (erroAPI.codigoMensagem != null)
                            out_strMensagemErro = out_strMensagemErro + "Código: " + erroAPI.codigoMensagem + " Mensagem: " + erroAPI.textoMensagem;
                    }
                    // This throw is caught at once by the catch below. The built text therefore
                    // reaches the caller as the message, with the original RequestException kept
                    // as the inner exception.
                    throw new Exception(out_strMensagemErro, ex);
                }
                catch (Exception ex1)
                {
                    // The same catch also covers a body that cannot be parsed. In that case the
                    // deserializer's message is what the caller sees.
                    throw new Exception(ex1.Message, ex);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message, ex);
            }
            return listRetorno;
        }

        /// <summary>
        /// Runs the same search twice, first with indicadorSituacao "B" and then with "A", over one
        /// Comunicacao. It merges the two lists, "B" results first, and throws when both are empty.
        /// </summary>
        private Jalritor.Integracoes.Bancos.BB.Model.ConsultarBoletoResponse ConsultarBoletos(Dictionary<string, object> filtros, string token)
        {
            List<ParameterHeader> headers = new List<ParameterHeader>();
            headers.Add(new ParameterHeader() { Name = "Authorization", Value = "Bearer " + token });

            Comunicacao comunicacaoAPI = new Comunicacao(configuracao.URLAPIBoletos, "/boletos");
            comunicacaoAPI.asParameterHeader(headers);

            string retorno = string.Empty;
            Jalritor.Integracoes.Bancos.BB.Model.ConsultarBoletoResponse serializedBoletos = new Jalritor.Integracoes.Bancos.BB.Model.ConsultarBoletoResponse();
            Jalritor.Integracoes.Bancos.BB.Model.ConsultarBoletoResponse serializedBoletosPago = new Jalritor.Integracoes.Bancos.BB.Model.ConsultarBoletoResponse();
            Jalritor.Integracoes.Bancos.BB.Model.ConsultarBoletoResponse totalBoletos = new Jalritor.Integracoes.Bancos.BB.Model.ConsultarBoletoResponse();

            // These keys are added to the caller's dictionary and stay there after the call.
            filtros.Add("indicadorSituacao", "B");
            filtros.Add("gw-dev-app-key", configuracao.DeveloperApplicationKey);

            try
            {
                retorno = comunicacaoAPI.GetAsync(filtros);
            }
            catch (Exception ex)
            {
                // A "no slips" message from the bank is not an error here. Any other failure is
                // rethrown, and a swallowed reply leaves retorno empty, so no deserialization
                // happens.
                if (!ex.Message.Contains("Não existem boletos a serem listados"))
                    throw ex;
            }

            if (!string.IsNullOrEmpty(retorno))
                serializedBoletos = JsonHelper.DeserializeObject<Jalritor.Integracoes.Bancos.BB.Model.ConsultarBoletoResponse>(retorno);

            // Remove comes before Add because Dictionary.Add throws on a key that is already
            // present.
            filtros.Remove("indicadorSituacao");
            filtros.Add("indicadorSituacao", "A");
            retorno = string.Empty;

            try
            {
                retorno = comunicacaoAPI.GetAsync(filtros);
            }
            catch (Exception ex)
            {
                if (!ex.Message.Contains("Não existem boletos a serem listados"))
                    throw ex;
            }

            if (!string.IsNullOrEmpty(retorno))
                serializedBoletosPago = JsonHelper.DeserializeObject<Jalritor.Integracoes.Bancos.BB.Model.ConsultarBoletoResponse>(retorno);

            // A list is used only when it has at least one slip. For example, 3 "B" slips and 2
            // "A" slips give one object with 5 entries, and the "B" object's list is extended in
            // place.
            if (serializedBoletos.boletos != null && serializedBoletos.boletos.Count > 0)
                totalBoletos = serializedBoletos;
            if (serializedBoletosPago.boletos != null && serializedBoletosPago.boletos.Count > 0)
            {
                if (totalBoletos.boletos != null)
                    totalBoletos.boletos.AddRange(serializedBoletosPago.boletos);
                else
                    totalBoletos = serializedBoletosPago;
            }

            // This plain Exception reaches Consultar's last catch, so the caller sees this exact
            // message.
            if (totalBoletos.boletos == null || totalBoletos.boletos.Count == 0)
                throw new Exception("Não existem boletos a serem listados.");

            return totalBoletos;
        }
    }
}
