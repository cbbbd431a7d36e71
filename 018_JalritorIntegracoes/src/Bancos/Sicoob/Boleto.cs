/*
 * Registers, cancels and queries boletos through the bank's REST API, and fetches OAuth tokens for
 * it. Boleto maps the internal Entidades.Boleto into the API request model and posts it. It then
 * copies the barcode, digitable line, nosso número and optional PIX QR code back onto the same
 * object, logging request and response text in DadosRequisicaoAPI. Consultar runs a staged flow
 * for each movement type: SolicitacaoMovimentacao opens a request, ConsultaSolicitacaoMovimentacao
 * polls it, and then each file is downloaded, unzipped into a temporary folder, parsed, deleted
 * and enriched through ConsultarDetalhesBoleto. Every API call builds a fresh Comunicacao with the
 * headers from MontarParameterHeader and the configured client certificate, so
 * configuracao.Autenticacao must already hold a token.
 */
using Evvavex.Serialization.Json;
using Evvavex.Util;
using Ionic.Zip;
using Newtonsoft.Json;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Security.Cryptography.X509Certificates;
using System.Web;
using Jalritor.Integracoes.Bancos.Entidades;
using Jalritor.Integracoes.Bancos.Sicoob.Model;
using SicoobModel = Jalritor.Integracoes.Bancos.Sicoob.Model;

namespace Jalritor.Integracoes.Bancos.Sicoob
{
	/// <summary>
	/// One Configuracao is shared by every call; it supplies the API URL, cedente number,
	/// certificate, application key and current token.
	/// </summary>
	internal class Boleto
	{
		public Configuracao configuracao { get; private set; }

		public Boleto(Configuracao configuracao)
		{
			this.configuracao = configuracao;
		}

		/// <summary>
		/// Registrar Boleto.
		/// </summary>
		/// <param name="boleto"></param>
		/// <returns></returns>
		public Entidades.Boleto Gerar(Entidades.Boleto boleto)
		{
			// Any failure, including a response that lacks resultado, reaches the catch block. The
			// catch appends the error to DadosRequisicaoAPI and rethrows with the first API
			// message as the text.
			try
			{
				TimeZoneInfo zonaTempo = TimeZoneInfo.Local;
				// The log is cleared first, so DadosRequisicaoAPI describes only this call even
				// when the same object is submitted again.
				boleto.DadosRequisicaoAPI = String.Empty;

				#region REGISTRO BOLETO
				SicoobModel.Boleto boletoSicoob = new SicoobModel.Boleto();
				// numeroCliente comes from configuracao.Cedente, not from the boleto. The
				// modalidade is fixed at 1, as it also is in Cancelar and ConsultarDetalhesBoleto.
				boletoSicoob.numeroCliente = ConversorHelper.Int(configuracao.Cedente);
				boletoSicoob.codigoModalidade = 1;
				boletoSicoob.numeroContaCorrente = ConversorHelper.Int(boleto.NumeroContaCorrente);
				boletoSicoob.codigoEspecieDocumento = "DM";
				// All dates are sent as yyyy-MM-dd text: four-digit year, then zero-padded month
				// and day.
				boletoSicoob.dataEmissao = boleto.DataEmissao.ToString("yyyy-MM-dd");
				// seuNumero and the payer and avalista texts pass through TextoHelper.Substring
				// from position 0 with the field's limit: 18 here, then 50, 40, 30, 40 and 50
				// below.
				boletoSicoob.seuNumero = TextoHelper.Substring(boleto.NumeroFinanceiroTitulos, 0, 18);
				boletoSicoob.identificacaoEmissaoBoleto = boleto.Emitente;
				boletoSicoob.identificacaoDistribuicaoBoleto = boleto.Emitente;
				boletoSicoob.valor = ConversorHelper.Double(boleto.Valor);
				boletoSicoob.dataVencimento = boleto.DataVencimento.ToString("yyyy-MM-dd");
				boletoSicoob.valorAbatimento = ConversorHelper.Double(boleto.ValorAbatimento);
				// tipoDesconto is sent as the enum's id; the switch below decides which amount
				// goes with it.
				boletoSicoob.tipoDesconto = EnumHelper.RetornaIdDoEnumerado(boleto.TipoDesconto);

				// Fixed-value kinds send ValorDesconto and percentage kinds send
				// PorcentagemDesconto, both with the expiry date. Any other kind leaves
				// valorPrimeiroDesconto at 0 and dataPrimeiroDesconto null.
				switch (boleto.TipoDesconto)
				{
					case Entidades.TipoDeDesconto.Valorfixo:
					case Entidades.TipoDeDesconto.ValorPorDiaAntecipacao:
					case Entidades.TipoDeDesconto.ValorPorAntecipacaoDiaUtil:
						boletoSicoob.valorPrimeiroDesconto = ConversorHelper.Double(boleto.ValorDesconto);
						boletoSicoob.dataPrimeiroDesconto = boleto.DataExpiracaoDesconto.ToString("yyyy-MM-dd");
						break;
					case Entidades.TipoDeDesconto.Percentual:
					case Entidades.TipoDeDesconto.PercentualAntecipacaoDiaCorrido:
						boletoSicoob.valorPrimeiroDesconto = ConversorHelper.Double(boleto.PorcentagemDesconto);
						boletoSicoob.dataPrimeiroDesconto = boleto.DataExpiracaoDesconto.ToString("yyyy-MM-dd");
						break;

				}

				boletoSicoob.tipoMulta = EnumHelper.RetornaIdDoEnumerado(boleto.TipoMulta);
				// The date and PorcentagemMulta are sent only when the fine type id is 2; any
				// other id leaves dataMulta null and valorMulta 0. Interest below follows the same
				// rule.
				if (boletoSicoob.tipoMulta == 2)
				{
					boletoSicoob.dataMulta = boleto.DataMulta.ToString("yyyy-MM-dd");
					boletoSicoob.valorMulta = ConversorHelper.Double(boleto.PorcentagemMulta);
				}

				boletoSicoob.tipoJurosMora = EnumHelper.RetornaIdDoEnumerado(boleto.TipoJurosMora);
				if (boletoSicoob.tipoJurosMora == 2)
				{
					boletoSicoob.dataJurosMora = boleto.DataJurosMora.ToString("yyyy-MM-dd");
					boletoSicoob.valorJurosMora = ConversorHelper.Double(boleto.PorcentagemJurosMora);
				}

				boletoSicoob.numeroParcela = boleto.NumeroParcela;
				// aceite is true only for the exact string "A"; null, "a" and "N" all give false.
				boletoSicoob.aceite = boleto.CodigoAceite == "A" ? true : false;

				// Codes 1 and 2 also send the day count and code 3 sends only the code. Any other
				// value leaves codigoProtesto and numeroDiasProtesto at 0.
				if (boleto.CodigoProtesto == 1 || boleto.CodigoProtesto == 2) // 1 Protestar dias corridos 2 Protestar dia úteis
				{
					boletoSicoob.codigoProtesto = boleto.CodigoProtesto;
					boletoSicoob.numeroDiasProtesto = boleto.NumeroDiasProtesto;
				}
				else if (boleto.CodigoProtesto == 3) //Não Protestar
				{
					boletoSicoob.codigoProtesto = boleto.CodigoProtesto;
				}

				// Code 2 sends the day count and code 3 sends only the code. Any other value
				// leaves both negativação fields at 0.
				if (boleto.CodigoNegativacao == 2) // Inclui Em Dias
				{
					boletoSicoob.codigoNegativacao = boleto.CodigoNegativacao;
					boletoSicoob.numeroDiasNegativacao = boleto.NumeroDiasNegativacao;
				}
				else if (boleto.CodigoNegativacao == 3) //Não Inclui
				{
					boletoSicoob.codigoNegativacao = boleto.CodigoNegativacao;
				}

				// The payer document is the CNPJ when it is non-empty and otherwise the CPF. CEP,
				// UF and email are sent unchanged.
				Pagador Pagador = new Pagador();
				// pagador obrigatório
				Pagador.numeroCpfCnpj = String.IsNullOrEmpty(boleto.Cliente.CNPJ) ? boleto.Cliente.CPF : boleto.Cliente.CNPJ;
				Pagador.nome = TextoHelper.Substring(boleto.Cliente.Nome, 0, 50);
				Pagador.endereco = TextoHelper.Substring(boleto.Cliente.Endereco, 0, 40);
				Pagador.bairro = TextoHelper.Substring(boleto.Cliente.Bairro, 0, 30);
				Pagador.cidade = TextoHelper.Substring(boleto.Cliente.Cidade, 0, 40);
				Pagador.cep = boleto.Cliente.CEP;
				Pagador.uf = boleto.Cliente.UF;
				Pagador.email = boleto.Cliente.Email;
				boletoSicoob.pagador = Pagador;

				// The avalista is sent as beneficiarioFinal, with its document number passed as
				// given.
				BeneficiarioFinal beneficiarioFinal = new BeneficiarioFinal();
				beneficiarioFinal.numeroCpfCnpj = boleto.CNPJCPFAvalista;
				beneficiarioFinal.nome = TextoHelper.Substring(boleto.NomeAvalista, 0, 50);
				boletoSicoob.beneficiarioFinal = beneficiarioFinal;
				// codigoCadastrarPIX is 0 when NaoUtilizarQRCodePix is set and 1 otherwise. The
				// same flag decides at the end whether the returned qrCode is copied.
				boletoSicoob.codigoCadastrarPIX = configuracao.NaoUtilizarQRCodePix ? 0 : 1;

				string _boletoSicoob = JsonHelper.SerializeObject(boletoSicoob);

				#endregion
								
				// POST to URLAPIBoletos + "/boletos" with the bearer token, the Client_id header
				// and the client certificate.
				Comunicacao comunicacao = new Comunicacao(configuracao.URLAPIBoletos, "/boletos", "");
				comunicacao.asParameterHeader(MontarParameterHeader());
				comunicacao.asCertificado(configuracao.Certificado);

				boleto.DadosRequisicaoAPI = "Request: " + _boletoSicoob + Environment.NewLine;
				// The logged configuration holds only the URL, the cedente and the PIX flag; it
				// leaves out the certificate, the token and the application key.
				boleto.DadosRequisicaoAPI += "Configuração: " + JsonHelper.SerializeObject(new { configuracao.URLAPIBoletos, configuracao.Cedente, configuracao.NaoUtilizarQRCodePix }) + Environment.NewLine;
				string ret = comunicacao.PostJsonAsync(_boletoSicoob);
				boleto.DadosRequisicaoAPI += "Response: " + ret + Environment.NewLine;

				// The response text is read as BoletoResponse. A missing resultado raises an
				// exception here, which leads into the catch path.
				BoletoResponse falha = JsonHelper.DeserializeObject<BoletoResponse>(ret);
				boleto.LinhaDigitavel = falha.resultado.linhaDigitavel;
				boleto.CodigoBarras = falha.resultado.codigoBarras;
				// nossoNumero is an int in the response model and is stored as its decimal text;
				// for example, 12345 becomes "12345".
				boleto.NossoNumero = falha.resultado.nossoNumero.ToString();

				if (!configuracao.NaoUtilizarQRCodePix)
				{
					boleto.QRCodePIX = falha.resultado.qrCode;
				}

				return boleto;
			}
			catch (Exception ex)
			{
				// The exception message is parsed as the API's error JSON. Its first message
				// becomes the new exception text, or the raw message is used when parsing fails.
				// Both are logged before rethrowing with the original as the inner exception.
				string msgErro = ErrosHelper.AjustaMensagemErroBoleto(ex.Message);
				boleto.DadosRequisicaoAPI += "Mensagem Erro: " + msgErro + Environment.NewLine;
				boleto.DadosRequisicaoAPI += "Exception: " + ex.Message;
				throw new Exception(msgErro, ex);
			}
		}

		/// <summary>
		/// Posts numeroCliente and modalidade 1 to /boletos/{NossoNumero}/baixar. The response body
		/// is not read: the method returns an empty string whenever the call does not throw. Errors
		/// surface as an exception carrying the first API message.
		/// </summary>
		public string Cancelar(Entidades.BoletoCancelamento boletoCancelamento)
		{
			try
			{
				#region CANCELAR
				DadosBoletoCancelamento boletoCancelamentoSicoob = new DadosBoletoCancelamento();
				boletoCancelamentoSicoob.numeroCliente = ConversorHelper.Int(configuracao.Cedente);
				boletoCancelamentoSicoob.codigoModalidade = 1;
				string _boletoCancelamento = JsonHelper.SerializeObject(boletoCancelamentoSicoob);
				#endregion

				Comunicacao comunicacao = new Comunicacao(configuracao.URLAPIBoletos, "/boletos/" + boletoCancelamento.NossoNumero + "/baixar", "");
				comunicacao.asParameterHeader(MontarParameterHeader());
				comunicacao.asCertificado(configuracao.Certificado);
				string ret = comunicacao.PostJsonAsync(_boletoCancelamento);
				return string.Empty;

			}
			catch (Exception ex)
			{
				throw new Exception(ErrosHelper.AjustaMensagemErroBoleto(ex.Message), ex);
			}
		}

		/// <summary>
		/// ConsultarBoleto.
		/// </summary>
		/// <returns></returns>
		public List<Entidades.ConsultarBoletoResponse> Consultar(Dictionary<string, object> filtros)
		{
			try
			{
				// Results from all six movement types gather in one list. A type whose request or
				// polling fails is skipped. A failure in download, unzip, parse or detail lookup
				// aborts the whole query through the outer catch.
				List<Entidades.ConsultarBoletoResponse> consultaBoletoResponse = new List<Entidades.ConsultarBoletoResponse>();
				// Movement types 1 to 6 are each requested separately; only type 5 marks its
				// entries as Liquidacao.
				List<int> tiposMovimentacao = new List<int>();
				tiposMovimentacao.Add(1);
				tiposMovimentacao.Add(2);
				tiposMovimentacao.Add(3);
				tiposMovimentacao.Add(4);
				tiposMovimentacao.Add(5);
				tiposMovimentacao.Add(6);

				foreach (int tipoMvto in tiposMovimentacao)
				{
					Comunicacao comunicacao;
					Dictionary<string, object> param = new Dictionary<string, object>();

					// The caller's filtros dictionary is changed in place. Remove and then Add
					// replaces tipoMovimento, because Add alone would throw on the second pass, so
					// after a full run the key holds "6". filtros must also contain numeroCliente,
					// dataInicio and dataFim.
					filtros.Remove("tipoMovimento");
					filtros.Add("tipoMovimento", tipoMvto.ToString());

					#region SOLICITAÇÃO
					SolicitacaoMovimentacaoResponse solicitacaoMovimentacaoResponse;
					// A failed request for one type is swallowed, and the loop moves on to the
					// next type.
					try { solicitacaoMovimentacaoResponse = SolicitacaoMovimentacao(filtros); }
					catch (Exception) { continue; }
					#endregion

					SituacaoSolicitacaoMovimentacaoResponse situacaoSolicitacaoMovimentacaoResponse = new SituacaoSolicitacaoMovimentacaoResponse();

					#region CONSULTA SOLICITAÇÃO
					try
					{
						// Polls at most 10 times, one second apart, for about 10 seconds per type.
						// When the file is still not ready, the loop ends with an empty response
						// and the type is skipped.
						for (int i = 0; i < 10; i++)
						{
							// The call returns false while the API still reports processing. It
							// returns true once the status has been read into the ref variable.
							bool resposta = ConsultaSolicitacaoMovimentacao(filtros, ref situacaoSolicitacaoMovimentacaoResponse, solicitacaoMovimentacaoResponse);
							if (resposta) { i = 10; }
							else { System.Threading.Thread.Sleep(1000); }
						}
					}
					catch (Exception) { continue; }
					// resultado stays null when every attempt reported processing, so the type is
					// skipped without downloading.
					if (situacaoSolicitacaoMovimentacaoResponse.resultado == null) { continue; }
					#endregion

					#region DOWNLOAD
					comunicacao = new Comunicacao(configuracao.URLAPIBoletos, "/boletos/movimentacoes/download", "");
					comunicacao.asParameterHeader(MontarParameterHeader());
					comunicacao.asCertificado(configuracao.Certificado);
					// The temporary folder is resolved through HttpContext.Current, so this code
					// runs only inside an ASP.NET request.
					string diretorio = HttpContext.Current.Request.MapPath("Arquivos/Temp/");

					// Each idArquivo is fetched with the same codigoSolicitacao. The API returns
					// the archive as base64 together with its file name.
					foreach (int idArquivo in situacaoSolicitacaoMovimentacaoResponse.resultado.idArquivos)
					{
						param = new Dictionary<string, object>();
						param.Add("numeroCliente", ConversorHelper.Int(filtros["numeroCliente"]));
						param.Add("codigoSolicitacao", solicitacaoMovimentacaoResponse.resultado.codigoSolicitacao);
						param.Add("idArquivo", idArquivo);
						String download = comunicacao.GetAsync(param);
						DownloadMovimentacaoResponse downloadMovimentacaoResponse = JsonHelper.DeserializeObject<DownloadMovimentacaoResponse>(download);

						// The name supplied by the server is resolved under the temporary
						// directory, and it is rejected if it would land outside that directory.
						string arquivoDest = MontarCaminhoNoDiretorio(diretorio, downloadMovimentacaoResponse.resultado.nomeArquivo);
						var bytes = Convert.FromBase64String(downloadMovimentacaoResponse.resultado.arquivo);

						using (var ws = new FileStream(arquivoDest, FileMode.Create))
						{
							ws.Write(bytes, 0, bytes.Length);
						}

						// The zip is deleted right after extraction. Each extracted entry is then
						// read as a JSON array of movements and deleted as well.
						List<string> descompacta = DescompactaArquivoZip(arquivoDest, diretorio);
						File.Delete(arquivoDest);

						foreach (string txt in descompacta)
						{
							string arquivoTxt = MontarCaminhoNoDiretorio(diretorio, txt);
							List<SicoobModel.ConsultarBoletoResponse> listaMovimentacoes = JsonHelper.DeserializeObject<List<SicoobModel.ConsultarBoletoResponse>>(File.ReadAllText(arquivoTxt));
							File.Delete(arquivoTxt);

							foreach (SicoobModel.ConsultarBoletoResponse itemMov in listaMovimentacoes)
							{

								// One extra GET is made for each movement to get the payer name
								// and the situation, keyed by the movement's numeroTitulo.
								ConsultarBoletoDetalhadoResponse consultarBoletoDetalhadoResponse = ConsultarDetalhesBoleto(filtros, itemMov.numeroTitulo);
								Entidades.ConsultarBoletoResponse _consultarBoleto = new Entidades.ConsultarBoletoResponse();
								// The object is added before it is filled. The list holds the same
								// instance, so the assignments below still show up in the result.
								consultaBoletoResponse.Add(_consultarBoleto);

								_consultarBoleto.Cliente = consultarBoletoDetalhadoResponse.resultado.pagador.nome;
								_consultarBoleto.NossoNumero = ConversorHelper.Long(itemMov.numeroTitulo).ToString();
								_consultarBoleto.Valor = itemMov.valorLiquido;
								_consultarBoleto.DataPagamentoBoleto = ConversorHelper.Date(itemMov.dataLiquidacao);
								// When TipoDataLancamentoTarifa is 2, the fee date is the expected
								// credit date; otherwise it is the settlement date. DataPagamento
								// prefers the expected credit date and falls back to the
								// settlement date when that is null.
								_consultarBoleto.DataTarifa = configuracao.TipoDataLancamentoTarifa == 2 ? ConversorHelper.Date(itemMov.dataPrevisaoCredito) : ConversorHelper.Date(itemMov.dataLiquidacao);
								_consultarBoleto.DataPagamento = itemMov.dataPrevisaoCredito == null ? ConversorHelper.Date(itemMov.dataLiquidacao) : ConversorHelper.Date(itemMov.dataPrevisaoCredito);
								_consultarBoleto.DataVencimento = ConversorHelper.Date(itemMov.dataVencimentoTitulo);
								_consultarBoleto.TipoRetorno = consultarBoletoDetalhadoResponse.resultado.situacaoBoleto;
								_consultarBoleto.ValorAtual = itemMov.valorTitulo;
								_consultarBoleto.Tarifa = itemMov.valorTarifaMovimento;
								_consultarBoleto.Juro = itemMov.valorMoraAtual;
								_consultarBoleto.Multa = itemMov.valorMultaAtual;
								_consultarBoleto.Desconto = itemMov.valorDesconto;
								_consultarBoleto.Liquidacao = tipoMvto == 5 ? true : false;
							}
						}
					}
					#endregion
				}

				return consultaBoletoResponse;

			}
			catch (Exception ex)
			{
				// Errors here go through AjustaMensagemErro, not the boleto variant that Gerar
				// uses.
				throw new Exception(ErrosHelper.AjustaMensagemErro(ex.Message), ex);
			}
		}

		/// <summary>
		/// Opens a movement request. It posts numeroCliente, tipoMovimento, and dataInicio and
		/// dataFim as their ToString text to /boletos/movimentacoes, then returns the parsed
		/// response. The codigoSolicitacao in that response drives the later status and download
		/// calls.
		/// </summary>
		public SolicitacaoMovimentacaoResponse SolicitacaoMovimentacao(Dictionary<string, object> filtros)
		{
			try
			{
				TimeZoneInfo zonaTempo = TimeZoneInfo.Local;
				string timezone = zonaTempo.BaseUtcOffset.ToString();
				timezone = timezone.Substring(0, timezone.LastIndexOf(":"));
				Comunicacao comunicacao;

				SolicitacaoMovimentacao solicitacaoMovimentacao = new SolicitacaoMovimentacao();
				solicitacaoMovimentacao.numeroCliente = ConversorHelper.Int(filtros["numeroCliente"]);
				solicitacaoMovimentacao.tipoMovimento = ConversorHelper.Int(filtros["tipoMovimento"]);
				solicitacaoMovimentacao.dataInicial = filtros["dataInicio"].ToString();
				solicitacaoMovimentacao.dataFinal = filtros["dataFim"].ToString();

				string BodyCreateSolicitacao = JsonHelper.SerializeObject(solicitacaoMovimentacao);

				comunicacao = new Comunicacao(configuracao.URLAPIBoletos, "/boletos/movimentacoes", "");
				comunicacao.asParameterHeader(MontarParameterHeader());
				comunicacao.asCertificado(configuracao.Certificado);
				string result = comunicacao.PostJsonAsync(BodyCreateSolicitacao);

				SolicitacaoMovimentacaoResponse solicitacaoMovimentacaoResponse = new SolicitacaoMovimentacaoResponse();
				solicitacaoMovimentacaoResponse = JsonHelper.DeserializeObject<SolicitacaoMovimentacaoResponse>(result);
				return solicitacaoMovimentacaoResponse;
			}
			catch (Exception ex)
			{
				throw new Exception(ErrosHelper.AjustaMensagemErro(ex.Message), ex);
			}
		}

		/// <summary>
		/// Checks a movement request once, with a GET to /boletos/movimentacoes using numeroCliente
		/// and codigoSolicitacao. A thrown exception's message is read as the API's error JSON.
		/// When its first message is exactly "Solicitação ainda em processamento.", the method
		/// returns false so the caller waits and retries; any other error is rethrown. On success
		/// the parsed status is written through the ref parameter and true is returned.
		/// </summary>
		public bool ConsultaSolicitacaoMovimentacao(Dictionary<string, object> filtros, ref SituacaoSolicitacaoMovimentacaoResponse situacaoSolicitacaoMovimentacaoResponse, SolicitacaoMovimentacaoResponse solicitacaoMovimentacaoResponse)
		{
			try
			{
				Comunicacao comunicacao;
				Dictionary<string, object> param = new Dictionary<string, object>();

				comunicacao = new Comunicacao(configuracao.URLAPIBoletos, "/boletos/movimentacoes", "");
				comunicacao.asParameterHeader(MontarParameterHeader());
				comunicacao.asCertificado(configuracao.Certificado);
				param.Add("numeroCliente", ConversorHelper.Int(filtros["numeroCliente"]));
				param.Add("codigoSolicitacao", solicitacaoMovimentacaoResponse.resultado.codigoSolicitacao);
				string situacaoSolicitacaoMovimentacao = comunicacao.GetAsync(param);

				situacaoSolicitacaoMovimentacaoResponse = JsonHelper.DeserializeObject<SituacaoSolicitacaoMovimentacaoResponse>(situacaoSolicitacaoMovimentacao);
				return true;
			}
			catch (Exception ex)
			{
				if (ErrosHelper.AjustaMensagemErro(ex.Message) == "Solicitação ainda em processamento.") { return false; }

				throw new Exception(ErrosHelper.AjustaMensagemErro(ex.Message), ex);
			}
		}

		/// <summary>
		/// Fetches one boleto's details with a GET to /boletos using numeroCliente, modalidade 1
		/// and nossoNumero. Consultar reads pagador.nome and situacaoBoleto from the result.
		/// </summary>
		public ConsultarBoletoDetalhadoResponse ConsultarDetalhesBoleto(Dictionary<string, object> filtros, long nossoNumero)
		{
			try
			{
				Comunicacao comunicacao;
				Dictionary<string, object> param = new Dictionary<string, object>();

				comunicacao = new Comunicacao(configuracao.URLAPIBoletos, "/boletos", "");
				comunicacao.asParameterHeader(MontarParameterHeader());
				comunicacao.asCertificado(configuracao.Certificado);

				param.Add("numeroCliente", ConversorHelper.Int(filtros["numeroCliente"]));
				param.Add("codigoModalidade", 1);
				param.Add("nossoNumero", nossoNumero);

				string result = comunicacao.GetAsync(param);
				ConsultarBoletoDetalhadoResponse resultado = JsonHelper.DeserializeObject<ConsultarBoletoDetalhadoResponse>(result);
				return resultado;
			}
			catch (Exception ex)
			{
				throw new Exception(ErrosHelper.AjustaMensagemErro(ex.Message), ex);
			}
		}

		/// <summary>
		/// Extracts a zip into diretorioDestino and returns its entry names as stored in the
		/// archive. The names are relative to that directory, and the caller resolves them again.
		/// </summary>
		public static List<string> DescompactaArquivoZip(string arquivoOrigem, string diretorioDestino)
		{
			try
			{

				List<string> listaArquivos = new List<string>();

				using (ZipFile zip = ZipFile.Read(arquivoOrigem))
				{
					// Progress messages from the extraction are written to the console.
					zip.StatusMessageTextWriter = System.Console.Out;
					foreach (ZipEntry entrada in zip.Entries)
					{
						// Each entry name is checked first, so a name that resolves outside the
						// directory throws before ExtractAll writes anything.
						MontarCaminhoNoDiretorio(diretorioDestino, entrada.FileName);
					}
					zip.ExtractAll(diretorioDestino, Ionic.Zip.ExtractExistingFileAction.InvokeExtractProgressEvent);
					listaArquivos.AddRange(zip.EntryFileNames);
				}

				return listaArquivos;
			}
			catch (Exception ex)
			{
				throw new Exception(ErrosHelper.AjustaMensagemErro(ex.Message), ex);
			}
		}

		/// <summary>
		/// Resolves nomeArquivo under diretorio and throws InvalidOperationException when the full
		/// path leaves that directory. An empty diretorio means the current directory, and a null
		/// name resolves to the base directory itself.
		/// </summary>
		private static string MontarCaminhoNoDiretorio(string diretorio, string nomeArquivo)
		{
			string baseCompleta = Path.GetFullPath(string.IsNullOrEmpty(diretorio) ? "." : diretorio);
			// The trailing separator makes the prefix test exact. The base "C:\tmp\" accepts
			// "C:\tmp\a.zip" but rejects "C:\tmp2\a.zip", which a test against "C:\tmp" would let
			// through.
			if (!baseCompleta.EndsWith(Path.DirectorySeparatorChar.ToString()))
				baseCompleta += Path.DirectorySeparatorChar;
			// GetFullPath collapses "..". For example, "..\x.zip" under C:\tmp\ becomes C:\x.zip,
			// fails the case-insensitive StartsWith and throws.
			string caminho = Path.GetFullPath(Path.Combine(baseCompleta, nomeArquivo ?? string.Empty));
			if (!caminho.StartsWith(baseCompleta, StringComparison.OrdinalIgnoreCase))
				throw new InvalidOperationException("Nome de arquivo fora do diretório de destino: " + nomeArquivo);
			return caminho;
		}

		/// <summary>
		/// Builds the two headers sent on every API call: Authorization with "Bearer " plus
		/// configuracao.Autenticacao.ChaveTransacao, and Client_id with DeveloperApplicationKey.
		/// The token is read on each call, so replacing configuracao.Autenticacao affects later
		/// requests.
		/// </summary>
		private List<ParameterHeader> MontarParameterHeader()
		{
			List<ParameterHeader> listaParameterHeader = new List<ParameterHeader>();

			ParameterHeader parameterHeader = new ParameterHeader();
			parameterHeader.Name = "Authorization";
			parameterHeader.Value = "Bearer " + configuracao.Autenticacao.ChaveTransacao;
			listaParameterHeader.Add(parameterHeader);

			parameterHeader = new ParameterHeader();
			parameterHeader.Name = "Client_id";
			parameterHeader.Value = configuracao.DeveloperApplicationKey;
			listaParameterHeader.Add(parameterHeader);

			return listaParameterHeader;
		}
	}

	/// <summary>
	/// Both methods take text that may be the API's error JSON. They return the first entry of
	/// mensagens, or an empty string when that list is null or empty. When parsing throws, or
	/// yields null and so fails on mensagens, the input comes back unchanged.
	/// </summary>
	public class ErrosHelper
	{
		public static string AjustaMensagemErro(string json)
		{
			ErroResponse erro;
			string mensagem = string.Empty;
			try
			{
				erro = JsonHelper.DeserializeObject<ErroResponse>(json);
				if (erro.mensagens != null && erro.mensagens.Count > 0)
					mensagem = erro.mensagens[0].mensagem;
			}
			catch
			{
				mensagem = json;
			}
			return mensagem;
		}

		/// <summary>
		/// Follows the same rules as AjustaMensagemErro but reads the ErroResponseBoleto shape,
		/// which Gerar and Cancelar use.
		/// </summary>
		public static string AjustaMensagemErroBoleto(string json)
		{
			ErroResponseBoleto erro;
			string mensagem = string.Empty;
			try
			{
				erro = JsonHelper.DeserializeObject<ErroResponseBoleto>(json);
				if (erro.mensagens != null && erro.mensagens.Count > 0)
					mensagem = erro.mensagens[0].mensagem;
			}
			catch
			{
				mensagem = json;
			}
			return mensagem;
		}
	}
	/// <summary>
	/// Obtains access tokens: GerarChaveTransacao for the boleto API and SolicitarTokenAcessoPix
	/// for the PIX API.
	/// </summary>
	public class Login
	{
		public Configuracao configuracao { get; private set; }
		public Login(Configuracao configuracao)
		{
			this.configuracao = configuracao;
		}

		/// <summary>
		/// Gerar Chave de Transacao para consutar a api.
		/// </summary>
		/// <returns></returns>
		public Autenticacao GerarChaveTransacao()
		{
			try
			{
				Autenticacao autenticacao;
				string result;
				string data = string.Empty;

				// Sets TLS 1.2 process-wide through ServicePointManager, which affects every later
				// request in the process.
				System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12;

				// client_secret is added only when TokenBasic is set. Both variants request the
				// inclusion, query and change scopes, and the values are concatenated as given.
				if (string.IsNullOrEmpty(configuracao.TokenBasic))
				{
					data = "grant_type=client_credentials&client_id=" + configuracao.DeveloperApplicationKey + "&scope=boletos_inclusao boletos_consulta boletos_alteracao";
				}
				else
				{
					data = "grant_type=client_credentials&client_id=" + configuracao.DeveloperApplicationKey + "&client_secret=" + configuracao.TokenBasic + "&scope=boletos_inclusao boletos_consulta boletos_alteracao";

				}

				HttpWebRequest req = WebRequest.Create(configuracao.URLAPIOAuth + "/token") as HttpWebRequest;
				req.Method = "POST";
				req.ContentType = "application/x-www-form-urlencoded";
				// The same client certificate that the API calls use also authenticates the token
				// request.
				req.ClientCertificates = new X509CertificateCollection() { configuracao.Certificado };
				using (StreamWriter stOut = new StreamWriter(req.GetRequestStream()))
				{
					stOut.Write(data);
					stOut.Close();
				}

				using (StreamReader strIn = new StreamReader(req.GetResponse().GetResponseStream()))
				{
					result = strIn.ReadToEnd();
					strIn.Close();
				}

				req.GetResponse().Close();

				AuthResponse falha = JsonHelper.DeserializeObject<AuthResponse>(result);

				autenticacao = new Autenticacao();
				autenticacao.ChaveTransacao = falha.access_token;
				// The expiry is local time plus expires_in seconds; for example, 300 gives five
				// minutes from now.
				autenticacao.DataExpiracaoChaveTransacao = DateTime.Now.AddSeconds(falha.expires_in);
				return autenticacao;
			}
			catch (Exception ex)
			{
				throw new Exception(ErrosHelper.AjustaMensagemErro(ex.Message), ex);
			}
		}

		/// <summary>
		/// Requests a PIX token from a fixed auth endpoint using ClientIDPix and the certificate,
		/// and stores it in configuracao.TokenAPIPix for every holder of this Configuracao. Failure
		/// is reported by returning the text from Pix.ErrosHelper.DesserializarErro instead of
		/// throwing; success returns an empty string.
		/// </summary>
		public string SolicitarTokenAcessoPix()
		{
			try
			{
				Comunicacao comunicacao = new Comunicacao("https://auth.sicoob.com.br", "/auth/realms/cooperado/protocol/openid-connect/token", "");
				comunicacao = comunicacao.asCertificado(configuracao.Certificado);

				System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12;
				string data = "grant_type=client_credentials&client_id=" + configuracao.ClientIDPix + "&scope=cob.read cob.write pix.read pix.write webhook.read webhook.write";

				// asMediaType switches the content type to form encoding, so this call sends the
				// form string.
				string ret = comunicacao.asMediaType("application/x-www-form-urlencoded").PostJsonAsync(data);
				AuthResponse result = JsonHelper.DeserializeObject<AuthResponse>(ret);

				configuracao.TokenAPIPix = result.access_token;
			}
			catch (Exception ex)
			{
				return Pix.ErrosHelper.DesserializarErro(ex.Message);
			}

			return string.Empty;
		}
	}
}
