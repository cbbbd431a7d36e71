using Evvavex.Util;

using Jalritor.EFDReinf.UtilReinf;
using Jalritor.EFDReinf.UtilReinf.Extensions;
using Jalritor.Util.UI.Mensagens.Exception;

using SchemasV2 = Jalritor.EFDReinf.Schemas.v2_01_02;

using System;
using System.Collections.Generic;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using System.Threading;
using System.Xml;

using Evvavex.Serialization.Xml;

using Entidade = Jalritor.EFDReinf.Entidade;

using System.Xml.Serialization;

using XmlHelper = Jalritor.EFDReinf.UtilReinf.XmlHelper;

namespace Jalritor.EFDReinf {

	/// <summary>
	/// Classe para tratar o envio do evento R-4020
	/// </summary>
	public class PagamentoBeneficiarioPessoaJuridica {
		/// <summary>
		/// Construtor
		/// </summary>
		public PagamentoBeneficiarioPessoaJuridica() {
		}

		/// <summary>
		/// Método responsável por enviar o evento completo.
		/// </summary>
		/// <param name="certificado"></param>
		/// <returns>Reinf</returns>
		public Entidade.Reinf EnviarEvento(Entidade.Reinf reinf, X509Certificate2 certificado) {
			//Verificar se o certificado não está vencido.
			if (ConversorHelper.Date(certificado.GetExpirationDateString()) < DateTime.Now)
				throw new RegraDeNegocioException(string.Format("Certificado Vencido em {0}", certificado.GetExpirationDateString()));

			try {
				XmlHelper xmlHelper = new XmlHelper();
				Patch_Arquivos patch = new Patch_Arquivos(reinf.DataInicial, reinf.Path_Salvar);
				string baseURL = WebServiceURL.RetornaBaseURLAssincrono(ConversorHelper.Byte(reinf.Evento_tipoAmbiente));

				/// Envio assincrono de lote.
				string apiURL = WebServiceURL.RetornaApiURLRecepcaoAssincrono();

				/// Cria uma lista de xmls, agrupando os eventos que serão enviados.
				List<XmlDocument> arquivosAssinados = new List<XmlDocument>();
				int sequencialEvto = 0;
				List<Entidade.BeneficiarioPessoaJuridica> listaPagamentoBeneficiarioPessoaJuridicas = new List<Entidade.BeneficiarioPessoaJuridica>();
				listaPagamentoBeneficiarioPessoaJuridicas = reinf.ListaPagamentoBeneficiarioPessoaJuridicas;
				foreach (Entidade.BeneficiarioPessoaJuridica pagamentoBeneficiarioPessoaJuridica in listaPagamentoBeneficiarioPessoaJuridicas) {
					// Numbering starts at 1 and follows the list order; it is passed to GerarReinf
					// for each event.
					sequencialEvto++;
					XmlDocument arquivo = GerarReinf(reinf, pagamentoBeneficiarioPessoaJuridica, sequencialEvto);
					// Each event is signed on its own before being placed in the batch; the batch
					// envelope itself is not signed here.
					XmlDocument arquivoAssinado = AssinarXML.AssinarXml(arquivo, "evtRetPJ", certificado);
					arquivosAssinados.Add(arquivoAssinado);
				}


				// Todos os eventos enviados agrupados em um lote.
				SchemasV2.envioLoteEventosAssincrono.Reinf lote = new SchemasV2.envioLoteEventosAssincrono.Reinf();
				SchemasV2.envioLoteEventosAssincrono.TIdeContribuinte ideContribuinte = new SchemasV2.envioLoteEventosAssincrono.TIdeContribuinte();
				ideContribuinte.nrInsc = reinf.Contribuinte_nrInscricao;
				ideContribuinte.tpInsc = ConversorHelper.Byte(reinf.Contribuinte_tipoInscricao);

				SchemasV2.envioLoteEventosAssincrono.ReinfEnvioLoteEventos envioLoteEventos = new SchemasV2.envioLoteEventosAssincrono.ReinfEnvioLoteEventos();
				envioLoteEventos.ideContribuinte = ideContribuinte;

				SchemasV2.envioLoteEventosAssincrono.ReinfEnvioLoteEventosEventos eventos = new SchemasV2.envioLoteEventosAssincrono.ReinfEnvioLoteEventosEventos();
				IList<SchemasV2.envioLoteEventosAssincrono.TArquivoReinf> arquivo2;
				arquivo2 = new List<SchemasV2.envioLoteEventosAssincrono.TArquivoReinf>();
				SchemasV2.envioLoteEventosAssincrono.TArquivoReinf tArquivoReinf = new SchemasV2.envioLoteEventosAssincrono.TArquivoReinf();
				foreach (XmlDocument arquivoAssinado in arquivosAssinados) {
					tArquivoReinf = new SchemasV2.envioLoteEventosAssincrono.TArquivoReinf();
					tArquivoReinf.Any = arquivoAssinado.DocumentElement;
					// Every signed document must contain evtRetPJ, or the whole batch is rejected
					// before anything is sent.
					if (arquivoAssinado.GetElementsByTagName("evtRetPJ").Count > 0)
						tArquivoReinf.Id = xmlHelper.PegarIDXML(arquivoAssinado, "id", "evtRetPJ");
					else
						throw new RegraDeNegocioException("Não encontrado id do XML, quando adicionado ao lote!");
					arquivo2.Add(tArquivoReinf);
				}
				eventos.evento = arquivo2.ToArray();
				envioLoteEventos.eventos = eventos;
				lote.envioLoteEventos = envioLoteEventos;

				/// Serializa o lote montado em Xml Document para ser assinado e conduzido para os orgaos.
				XmlDocument xmlLoteSerializado = Evvavex.Serialization.Xml.XmlHelper.Serialize(lote);
				// xmlParaAssinar is the same object as xmlLoteSerializado, not a copy, so
				// reloading it with the namespace-stripped text replaces the serialized batch in
				// place; the saved, validated and transmitted document are all this reloaded
				// instance.
				XmlDocument xmlParaAssinar = xmlLoteSerializado;
				xmlParaAssinar.LoadXml(xmlHelper.RemoverNameSpaceXML(xmlParaAssinar));


				/// Salva o Xml de envio antes de transmitir, para o caso de qualquer erro de comuncicação exista um arquivo salvo para reenviar
				reinf.XmlEnvio = xmlHelper.SalvarXML(xmlParaAssinar, patch.Reinf_Envio,
					xmlHelper.GeraNomeArquivoReinf(reinf.IdLote, Tipo_Prefixo_Arquivo_Reinf.ev4020_env), reinf);

				// Validation runs on the namespace-stripped, unsigned batch; a schema failure
				// stops before anything is transmitted.
				ValidarXml.ValidarXMLEnvioLoteTomador(xmlParaAssinar);


				/// Inicia Processo de Envio Reinf
				#region Transmitir

				Transmissao transmissao = new Transmissao();
				/// Envia o lote para consumo da WebApi.
				XmlDocument retornoEnvio = transmissao.Transmitir(xmlParaAssinar,
					certificado, baseURL, apiURL);

				// This sets ProtocoloEnvioLote and Motivo on reinf; polling below only starts when
				// a protocol came back.
				ProcessarRetornoEnvioLote.RetornoEnvioLote(ref reinf, retornoEnvio);

				/// Caso exista o protocolo, será feito consulta do processamento do mesmo, e processando o retorno.
				if (!string.IsNullOrWhiteSpace(reinf.ProtocoloEnvioLote)) {
					ConsultarProcessamentoProtocolo(ref reinf, certificado, xmlParaAssinar);
				}


				/// <summary>
				/// Se o retorno for diferente de confirmação de lote, será salvo em um pasta para retornos de 
				/// lote com erros de envio. Caso Ao contrário (Sucesso) será salvo na pasta de retornos com sucesso.
				/// </summary>
				if (reinf.Motivo.Contains("SUCESSO")) {
					// Only the success branch stores the saved path in XmlRetEnvio; the error
					// branch writes the file but leaves the field unchanged.
					reinf.XmlRetEnvio = xmlHelper.SalvarXML(retornoEnvio, patch.Reinf_EnvioRetorno,
					xmlHelper.GeraNomeArquivoReinf(reinf.IdLote, Tipo_Prefixo_Arquivo_Reinf.ev4020_env_ret), null);
				}
				else {
					xmlHelper.SalvarXML(retornoEnvio, patch.Reinf_EnvioRetornoErros,
					xmlHelper.GeraNomeArquivoReinf(reinf.IdLote, Tipo_Prefixo_Arquivo_Reinf.ev4020_env_ret), null);
				}
				#endregion
			}
			catch (RegraDeNegocioException exception) {
				// Business-rule failures, including an expired certificate caught above and errors
				// thrown while polling, end up in Motivo instead of propagating; other exception
				// types still escape to the caller.
				reinf.Motivo = "Erro:" + exception.Message;
			}


			return reinf;
		}

		#region Métodos extendidos para consulta de protocolo, e envios em lote.

		public void ConsultarProcessamentoProtocolo(ref Entidade.Reinf reinf, X509Certificate2 certificado, XmlDocument xmlEnvio) {
			string baseURL = WebServiceURL.RetornaBaseURLAssincrono(ConversorHelper.Byte(reinf.Evento_tipoAmbiente));
			/// Envio assincrono de lote.
			string apiURLConsulta = WebServiceURL.RetornaApiURLConsultaAssincrono(reinf.ProtocoloEnvioLote);

			/// Controle de tentativa de consulta, serão 3 tentativas, a cada 3 segundos.
			int tentativas = 1;
			while (tentativas <= 3) {
				// The sleep comes before each query, so even a batch that is ready at once waits 3
				// seconds, and three rounds with code 1 add up to at least 9 seconds on the
				// calling thread.
				Thread.Sleep(3000);
				/// Inicia a tentativa de consulta.
				Transmissao transmissao = new Transmissao();
				XmlDocument retornoConsulta = transmissao.ConsultarProtocoloLote(certificado, baseURL, apiURLConsulta);
				// The return value is the batch response code; only 1 keeps polling, so any other
				// code stops the loop even when no event result has been read yet. After three
				// rounds with code 1 the method just returns, leaving whatever Motivo the last
				// round set.
				int retorno = ProcessarRetornoConsultaLoteProtocolo(ref reinf, xmlEnvio, retornoConsulta);
				if (retorno != 1)
					break;

				tentativas++;
			}
		}

		private int ProcessarRetornoConsultaLoteProtocolo(ref Entidade.Reinf reinf, XmlDocument xmlEnvio, XmlDocument xmlRetorno) {
			if (xmlRetorno.InnerXml.ToString() == string.Empty)
				throw new RegraDeNegocioException("Erro: Arquivo xml de retorno está em branco!");
			string mensagem = "";
			string erros = "";

			XmlHelper xmlHelper = new XmlHelper();

			/// Serializa o Xml retornado em seus respectivos objects para nós auxiliar na extração dos valores. Retorno da EFD
			SchemasV2.retornoLoteEventosAssincrono.Reinf reinfRetornoGold = Evvavex.Serialization.Xml.XmlHelper.Deserialize<SchemasV2.retornoLoteEventosAssincrono.Reinf>(xmlRetorno);
			SchemasV2.retornoLoteEventosAssincrono.ReinfRetornoLoteEventosAssincrono retornoAssincrono = new SchemasV2.retornoLoteEventosAssincrono.ReinfRetornoLoteEventosAssincrono();
			retornoAssincrono = reinfRetornoGold.retornoLoteEventosAssincrono;
			SchemasV2.retornoLoteEventosAssincrono.TStatus status = new SchemasV2.retornoLoteEventosAssincrono.TStatus();
			status = retornoAssincrono.status;

			string errosValidacaoTotal = string.Empty;
			string msgGeralValidacaoXSD = string.Empty;

			/// Se a resposta for de processado ou processado com erro continua o exame do retorno do XML consultado.
			if (ConversorHelper.Int(status.cdResposta).ToString().Equals("2") || ConversorHelper.Int(status.cdResposta).ToString().Equals("3")) {
				if (reinfRetornoGold.retornoLoteEventosAssincrono.retornoEventos != null) {
					SchemasV2.retornoLoteEventosAssincrono.ReinfRetornoLoteEventosAssincronoRetornoEventos retornoEvento = new SchemasV2.retornoLoteEventosAssincrono.ReinfRetornoLoteEventosAssincronoRetornoEventos();
					retornoEvento = retornoAssincrono.retornoEventos;
					// /// Pega todos os eventos retornados (Percorrer a lista posteriormente para tratar o retorno de cada evento)
					if (retornoEvento.evento.Count() > 0) {
						SchemasV2.retornoLoteEventosAssincrono.ReinfRetornoLoteEventosAssincronoRetornoEventosEvento[] retornoEventos;
						retornoEventos = retornoEvento.evento;
						/// Percorre a lista de eventos Retornados.
						foreach (SchemasV2.retornoLoteEventosAssincrono.ReinfRetornoLoteEventosAssincronoRetornoEventosEvento retorno in retornoEventos) {
							/// Pegando a tag retorno evento onde está contido as informações.
							XmlElement evento = retorno.retornoEvento;
							// /// Criando um objeto de XMLDocument para pegar o id do evento que está contido nesta tag.
							XmlDocument xmlEvento = new XmlDocument();
							xmlEvento.LoadXml(evento.OuterXml);
							// /// Serializando a tag para iniciar a coletar as informações
							// /// Quando o retorno for sucesso, pega o retorno do evento, para exame.
							if (xmlEvento.GetElementsByTagName("evtRet").Count > 0) {
								SchemasV2.retornoTotalizadorEvento9005.Reinf retornoEvt = Evvavex.Serialization.Xml.XmlHelper.Deserialize<SchemasV2.retornoTotalizadorEvento9005.Reinf>(xmlEvento);
								SchemasV2.retornoTotalizadorEvento9005.ReinfEvtRet evtRet = new SchemasV2.retornoTotalizadorEvento9005.ReinfEvtRet();
								evtRet = retornoEvt.evtRet;
								SchemasV2.retornoTotalizadorEvento9005.ReinfEvtRetIdeRecRetorno ideRetorno = new SchemasV2.retornoTotalizadorEvento9005.ReinfEvtRetIdeRecRetorno();
								ideRetorno = evtRet.ideRecRetorno;
								SchemasV2.retornoTotalizadorEvento9005.ReinfEvtRetIdeRecRetornoIdeStatus status1 = new SchemasV2.retornoTotalizadorEvento9005.ReinfEvtRetIdeRecRetornoIdeStatus();
								status1 = ideRetorno.ideStatus;
								SchemasV2.retornoTotalizadorEvento9005.ReinfEvtRetInfoRecEv evtInfoRecEv = new SchemasV2.retornoTotalizadorEvento9005.ReinfEvtRetInfoRecEv();
								evtInfoRecEv = evtRet.infoRecEv;

								// Returned events are matched to local payments by ID equal to
								// idEv; an event with no local match is skipped and records
								// nothing, not even an error line.
								Entidade.BeneficiarioPessoaJuridica pagamentoBPJ = reinf.ListaPagamentoBeneficiarioPessoaJuridicas.FirstOrDefault(x => x.ID.Equals(evtInfoRecEv.idEv));
								if (pagamentoBPJ == null) {
									continue;
								}


								/// Verificar o retorno do evento, caso contenha ocorrências de erro.
								if (status1.cdRetorno == 1) {
									List<SchemasV2.retornoTotalizadorEvento9005.ReinfEvtRetIdeRecRetornoIdeStatusRegOcorrs> listaErros = new List<SchemasV2.retornoTotalizadorEvento9005.ReinfEvtRetIdeRecRetornoIdeStatusRegOcorrs>();
									// regOcorrs is read without a null check, so a response with
									// code 1 and no occurrence list throws here.
									listaErros = status1.regOcorrs.ToList();
									string msgValidacao = "";
									foreach (SchemasV2.retornoTotalizadorEvento9005.ReinfEvtRetIdeRecRetornoIdeStatusRegOcorrs erro in listaErros) {
										if (!string.IsNullOrEmpty(msgValidacao))
											msgValidacao += "\n";

										msgValidacao += string.Format("{0}-{1}-{2}", erro.codResp, erro.dscResp, erro.localErroAviso);
									}

									if (msgValidacao.Length > 0)
										erros += "@Erro:" + retorno.Id.ToString() + "\n " + msgValidacao;


									/// Se com erro será salvo o envio como retorno do evento e no fim do lote o xml enviado será salvo se necessidade de montar outro.
									if (pagamentoBPJ != null) {
										Entidade.Retornos retEventos = new Entidade.Retornos();
										retEventos.codRetorno = status1.cdRetorno;
										retEventos.tpEv = evtInfoRecEv.tpEv;


										// The sent and returned fragments are picked out of the
										// whole batch documents by the "Id" attribute equal to
										// idEv, so each payment keeps only its own portion of XML.
										retEventos.XmlEnvio = xmlHelper.PegarXML(xmlEnvio, evtInfoRecEv.idEv, "Id");
										retEventos.XmlRetEnvio = xmlHelper.PegarXML(xmlRetorno, evtInfoRecEv.idEv, "Id");

										pagamentoBPJ.retEventos = retEventos;
									}
								}
								/// Verifica o retorno do evento caso seja somente de sucesso.
								else if (status1.cdRetorno == 0) {

									/// Caso seja com sucesso, será salvo o numero de registro, e a hash do evento.
									if (pagamentoBPJ != null) {
										Entidade.Retornos retEventos = new Entidade.Retornos();
										retEventos.codRetorno = status1.cdRetorno;
										retEventos.dhProcess = evtInfoRecEv.dhProcess;
										retEventos.hash = evtInfoRecEv.hash;
										retEventos.tpEv = evtInfoRecEv.tpEv;
										retEventos.nrRecArqBase = evtInfoRecEv.nrRecArqBase;

										retEventos.XmlEnvio = xmlHelper.PegarXML(xmlEnvio, evtInfoRecEv.idEv, "Id");
										retEventos.XmlRetEnvio = xmlHelper.PegarXML(xmlRetorno, evtInfoRecEv.idEv, "Id");

										pagamentoBPJ.retEventos = retEventos;
										mensagem = "@" + status1.descRetorno + ": " + evtInfoRecEv.idEv;
									}


								}
								/// Verifica o caso de retorno ser somente de erro.
								else if (status1.cdRetorno == 2) {
									mensagem = status1.descRetorno;

									/// Caso seja de erro somente, o retorno do xml de evento será salvo, não apresente data e hash
									if (pagamentoBPJ != null) {
										Entidade.Retornos retEventos = new Entidade.Retornos();
										retEventos.codRetorno = status1.cdRetorno;
										retEventos.dhProcess = evtInfoRecEv.dhProcess;
										retEventos.hash = evtInfoRecEv.hash;
										retEventos.tpEv = evtInfoRecEv.tpEv;
										retEventos.XmlEnvio = xmlHelper.PegarXML(xmlEnvio, evtInfoRecEv.idEv, "Id");
										retEventos.XmlRetEnvio = xmlHelper.PegarXML(xmlRetorno, evtInfoRecEv.idEv, "Id");

										pagamentoBPJ.retEventos = retEventos;
										mensagem = "@" + status1.descRetorno + ": " + evtInfoRecEv.idEv;
									}
								}

							}



						}
					}
				}

			}
			/// Caso o retorno seja de erro.
			else {
				/// Se for erro de formato será renderizado a mensagem de erro.
				if (status.ocorrencias != null) {
					SchemasV2.retornoLoteEventosAssincrono.TOcorrenciasOcorrencia[] ocorrencia1 = status.ocorrencias;
					throw new RegraDeNegocioException(string.Format("{0}-{1}", ocorrencia1[0].codigo, ocorrencia1[0].descricao));
				}
				mensagem = string.Format("Erro: {0}-{1}", status.cdResposta, status.descResposta);
				// Code 1 here does not throw, so Motivo gets the "Erro:" text and the caller keeps
				// polling; every other code ends in a RegraDeNegocioException.
				if (status.cdResposta != 1) {
					throw new RegraDeNegocioException(mensagem);
				}
			}

			// Motivo is overwritten each round, so after polling it holds only the last response;
			// EnviarEvento then picks the success or error folder by looking for "SUCCESSO" in
			// that text.
			reinf.Motivo = mensagem + erros;

			return status.cdResposta;
		}
		#endregion


		/// Monta o evento de retenção de pagamento de PJ, a partir dos dados já carregados nas classes, em memória.
		private XmlDocument GerarReinf(Entidade.Reinf reinf, Entidade.BeneficiarioPessoaJuridica beneficiarioPessoaJuridica, int sequencialEvto) {

			SchemasV2.evtPagtoBeneficiarioPJ.Reinf reinforgold = new SchemasV2.evtPagtoBeneficiarioPJ.Reinf();

			SchemasV2.evtPagtoBeneficiarioPJ.ReinfEvtRetPJ eventoPagamentoBeneficiarioPJ = new SchemasV2.evtPagtoBeneficiarioPJ.ReinfEvtRetPJ();

			eventoPagamentoBeneficiarioPJ.id = beneficiarioPessoaJuridica.ID;
			// When no batch id has been set, the first event's ID becomes IdLote and later events
			// leave it as is; the saved file names use this value.
			if (string.IsNullOrEmpty(reinf.IdLote))
				reinf.IdLote = beneficiarioPessoaJuridica.ID.ToString();

			/// Cria tag ideEvento
			eventoPagamentoBeneficiarioPJ.ideEvento = CriarTag_ReinfEvtRetPJIdeEvento(reinf, beneficiarioPessoaJuridica);

			/// Cria tag ideContri
			eventoPagamentoBeneficiarioPJ.ideContri = CriarTag_ReinfEvtRetPJIdeContri(reinf);

			///Cria tag IdeEstab
			eventoPagamentoBeneficiarioPJ.ideEstab = CriarTag_ReinfEvtRetPJIdeEstab(reinf, beneficiarioPessoaJuridica);

			/// Atribui todos os dados no objeto global
			reinforgold.evtRetPJ = eventoPagamentoBeneficiarioPJ;

			/// Serializa os dados do objeto global
			XmlDocument xmlLoteSerializado = Evvavex.Serialization.Xml.XmlHelper.Serialize(reinforgold);
			XmlDocument xmlParaAssinar = xmlLoteSerializado;

			/// Remove namespaces do xml serializado incorretamente, para que não de problemas na hora do assinatura e envio.
			XmlHelper xmlHelper = new XmlHelper();
			// Serialization writes namespace declarations that must be removed before signing; the
			// reload replaces the document's content in place.
			xmlParaAssinar.LoadXml(xmlHelper.RemoverNameSpaceXML(xmlParaAssinar));

			return xmlParaAssinar;
		}

		/// <summary>
		/// Cria o ideEvento
		/// </summary>
		/// <param name="reinf"></param>
		/// <returns>ReinfEvtRetIdeEvento</returns>
		private SchemasV2.evtPagtoBeneficiarioPJ.ReinfEvtRetPJIdeEvento CriarTag_ReinfEvtRetPJIdeEvento(Entidade.Reinf reinf, Entidade.BeneficiarioPessoaJuridica beneficiarioPJ) {
			SchemasV2.evtPagtoBeneficiarioPJ.ReinfEvtRetPJIdeEvento ideEvento = new SchemasV2.evtPagtoBeneficiarioPJ.ReinfEvtRetPJIdeEvento();

			ideEvento.indRetif = ConversorHelper.Byte(reinf.Evento_indicativoRetificacao);
			// The receipt number is sent only for a rectification, where it points to the event
			// being replaced; an original event leaves nrRecibo unset.
			if (reinf.Evento_indicativoRetificacao == IndicadorRetificacao.Retificacao)
				ideEvento.nrRecibo = beneficiarioPJ.Evento_numeroRecibo;

			ideEvento.perApur = reinf.Evento_periodoApuracao;
			ideEvento.tpAmb = ConversorHelper.Byte(reinf.Evento_tipoAmbiente);
			ideEvento.procEmi = ConversorHelper.Byte(reinf.Evento_processoEmissao);
			ideEvento.verProc = reinf.Evento_versaoProcesso;

			return ideEvento;
		}

		/// <summary>
		/// Cria o ideContribuinte
		/// </summary>
		/// <param name="reinf"></param>
		/// <returns>ReinfEvtRetideContri</returns>
		private SchemasV2.evtPagtoBeneficiarioPJ.ReinfEvtRetPJIdeContri CriarTag_ReinfEvtRetPJIdeContri(Entidade.Reinf reinf) {
			SchemasV2.evtPagtoBeneficiarioPJ.ReinfEvtRetPJIdeContri ideContri = new SchemasV2.evtPagtoBeneficiarioPJ.ReinfEvtRetPJIdeContri();

			ideContri.nrInsc = reinf.Contribuinte_nrInscricao;
			ideContri.tpInsc = ConversorHelper.Byte(reinf.Contribuinte_tipoInscricao);
			// infoComplContri is always left out, so
			// CriarTag_ReinfEvtRetPJIdeContriInfoComplContri has no caller in this class.
			ideContri.infoComplContri = null;

			return ideContri;
		}

		/// <summary>
		/// Cria o infoComplContri
		/// </summary>
		/// <param name="reinf"></param>
		/// <returns>ReinfEvtRetPJideContriInfoCompContri</returns>
		private SchemasV2.evtPagtoBeneficiarioPJ.ReinfEvtRetPJIdeContriInfoComplContri CriarTag_ReinfEvtRetPJIdeContriInfoComplContri(Entidade.Reinf reinf) {
			SchemasV2.evtPagtoBeneficiarioPJ.ReinfEvtRetPJIdeContriInfoComplContri infoComplContri = new SchemasV2.evtPagtoBeneficiarioPJ.ReinfEvtRetPJIdeContriInfoComplContri();

			infoComplContri.natJur = string.Empty;

			return infoComplContri;
		}

		private SchemasV2.evtPagtoBeneficiarioPJ.ReinfEvtRetPJIdeEstab CriarTag_ReinfEvtRetPJIdeEstab(Entidade.Reinf reinf, Entidade.BeneficiarioPessoaJuridica beneficiario) {
			SchemasV2.evtPagtoBeneficiarioPJ.ReinfEvtRetPJIdeEstab ideEstab = new SchemasV2.evtPagtoBeneficiarioPJ.ReinfEvtRetPJIdeEstab();

			ideEstab.tpInscEstab = ConversorHelper.Byte(reinf.BeneficiarioPJ_tipoInscricaoEstabelecimento);
			ideEstab.nrInscEstab = reinf.BeneficiarioPJ_nrInscricaoEstabelecimento;
			ideEstab.ideBenef = CriarTag_ReinfEvtRetPJIdeEstabIdeBenef(beneficiario);

			return ideEstab;
		}

		private SchemasV2.evtPagtoBeneficiarioPJ.ReinfEvtRetPJIdeEstabIdeBenef CriarTag_ReinfEvtRetPJIdeEstabIdeBenef(Entidade.BeneficiarioPessoaJuridica beneficiario) {
			SchemasV2.evtPagtoBeneficiarioPJ.ReinfEvtRetPJIdeEstabIdeBenef ideBenef = new SchemasV2.evtPagtoBeneficiarioPJ.ReinfEvtRetPJIdeEstabIdeBenef();

			ideBenef.cnpjBenef = beneficiario.CNPJBeneficiario;
			// The name is filled in only when there is no CNPJ, so a beneficiary with a CNPJ is
			// identified by that number alone.
			if (string.IsNullOrWhiteSpace(beneficiario.CNPJBeneficiario)) {
				ideBenef.nmBenef = beneficiario.NomeBeneficiario;
			}
			ideBenef.isenImun = ConversorHelper.Byte(beneficiario.TipoIsencaoImunidade);
			ideBenef.idePgto = CriarTag_ReinfEvtRetPJIdeEstabIdeBenefIdePgto(beneficiario.PagamentosBeneficiarioPessoaJuridica).ToArray();

			return ideBenef;
		}

		private List<SchemasV2.evtPagtoBeneficiarioPJ.ReinfEvtRetPJIdeEstabIdeBenefIdePgto> CriarTag_ReinfEvtRetPJIdeEstabIdeBenefIdePgto(List<Entidade.BeneficiarioPessoaJuridicaPagamentos> pagamentosBeneficiario) {
			SchemasV2.evtPagtoBeneficiarioPJ.ReinfEvtRetPJIdeEstabIdeBenefIdePgto idePgto = new SchemasV2.evtPagtoBeneficiarioPJ.ReinfEvtRetPJIdeEstabIdeBenefIdePgto();
			List<SchemasV2.evtPagtoBeneficiarioPJ.ReinfEvtRetPJIdeEstabIdeBenefIdePgto> listaIdePgto = new List<SchemasV2.evtPagtoBeneficiarioPJ.ReinfEvtRetPJIdeEstabIdeBenefIdePgto>();

			foreach (Entidade.BeneficiarioPessoaJuridicaPagamentos pagamento in pagamentosBeneficiario) {
				idePgto = new SchemasV2.evtPagtoBeneficiarioPJ.ReinfEvtRetPJIdeEstabIdeBenefIdePgto();
				idePgto.natRend = pagamento.NaturezaRendimento;
				idePgto.observ = pagamento.Observacoes;
				idePgto.infoPgto = CriarTag_ReinfEvtRetPJIdeEstabIdeBenefIdePgtoInfoPgto(pagamento.PagamentosFatoGerador).ToArray();
				listaIdePgto.Add(idePgto);
			}
			return listaIdePgto;
		}

		private List<SchemasV2.evtPagtoBeneficiarioPJ.ReinfEvtRetPJIdeEstabIdeBenefIdePgtoInfoPgto> CriarTag_ReinfEvtRetPJIdeEstabIdeBenefIdePgtoInfoPgto(List<Entidade.BeneficiarioPessoaJuridicaPagamentosFatoGerador> fatosGeradores) {
			SchemasV2.evtPagtoBeneficiarioPJ.ReinfEvtRetPJIdeEstabIdeBenefIdePgtoInfoPgto infoPgto = new SchemasV2.evtPagtoBeneficiarioPJ.ReinfEvtRetPJIdeEstabIdeBenefIdePgtoInfoPgto();
			List<SchemasV2.evtPagtoBeneficiarioPJ.ReinfEvtRetPJIdeEstabIdeBenefIdePgtoInfoPgto> listaInfoPgto = new List<SchemasV2.evtPagtoBeneficiarioPJ.ReinfEvtRetPJIdeEstabIdeBenefIdePgtoInfoPgto>();

			foreach (Entidade.BeneficiarioPessoaJuridicaPagamentosFatoGerador fatoGerador in fatosGeradores) {
				infoPgto = new SchemasV2.evtPagtoBeneficiarioPJ.ReinfEvtRetPJIdeEstabIdeBenefIdePgtoInfoPgto();
				// The date goes through ToString and is parsed back, so the result depends on the
				// current culture's date format.
				infoPgto.dtFG = ConversorHelper.Date(fatoGerador.DataFatoGerador.ToString());
				// Amounts become text with two decimals and a comma separator, e.g. 1234.5 becomes
				// "1234,50".
				infoPgto.vlrBruto = FormatHelper.ValorDecimalToString(fatoGerador.ValorBruto, 2, ',').ToString();
				// Leaving indFciScpSpecified false makes XmlSerializer omit the element entirely.
				infoPgto.indFciScpSpecified = false;
				infoPgto.paisResidExt = fatoGerador.CodigoPaisResidenciaExterior;

				infoPgto.retencoes = CriarTag_ReinfEvtRetPJIdeEstabIdeBenefIdePgtoInfoPgtoRetencoes(fatoGerador.FatosGeradoresRetencoes);

				listaInfoPgto.Add(infoPgto);
			}
			return listaInfoPgto;
		}

		private SchemasV2.evtPagtoBeneficiarioPJ.ReinfEvtRetPJIdeEstabIdeBenefIdePgtoInfoPgtoRetencoes CriarTag_ReinfEvtRetPJIdeEstabIdeBenefIdePgtoInfoPgtoRetencoes(Entidade.BeneficiarioPessoaJuridicaPagamentosFatoGeradorRetencoes retencoes) {
			SchemasV2.evtPagtoBeneficiarioPJ.ReinfEvtRetPJIdeEstabIdeBenefIdePgtoInfoPgtoRetencoes ideBenefIdePgtoInfoPgtoRetencoes = new SchemasV2.evtPagtoBeneficiarioPJ.ReinfEvtRetPJIdeEstabIdeBenefIdePgtoInfoPgtoRetencoes();

			/// Apenas se tiver valor base de ir, será adicionado na tag.
			if (ConversorHelper.Round(retencoes.ValorBaseIR, 2) > 0) {
				ideBenefIdePgtoInfoPgtoRetencoes.vlrBaseIR = FormatHelper.ValorDecimalToString(retencoes.ValorBaseIR, 2, ',').ToString();
				ideBenefIdePgtoInfoPgtoRetencoes.vlrIR = FormatHelper.ValorDecimalToString(retencoes.ValorIR, 2, ',').ToString();
			}
			// The aggregated retention fields are checked one by one without rounding, so either
			// may appear alone.
			if (ConversorHelper.Decimal(retencoes.ValorBaseRetencaoAgregada) > 0)
				ideBenefIdePgtoInfoPgtoRetencoes.vlrBaseAgreg = FormatHelper.ValorDecimalToString(retencoes.ValorBaseRetencaoAgregada, 2, ',').ToString();
			if (ConversorHelper.Decimal(retencoes.ValorRetencaoAgregada) > 0)
				ideBenefIdePgtoInfoPgtoRetencoes.vlrAgreg = FormatHelper.ValorDecimalToString(retencoes.ValorRetencaoAgregada, 2, ',').ToString();
			if (ConversorHelper.Round(retencoes.ValorBaseCSLL, 2) > 0) {
				ideBenefIdePgtoInfoPgtoRetencoes.vlrBaseCSLL = FormatHelper.ValorDecimalToString(retencoes.ValorBaseCSLL, 2, ',').ToString();
				ideBenefIdePgtoInfoPgtoRetencoes.vlrCSLL = FormatHelper.ValorDecimalToString(retencoes.ValorCSLL, 2, ',').ToString();
			}
			if (ConversorHelper.Round(retencoes.ValorBaseCofins, 2) > 0) {
				ideBenefIdePgtoInfoPgtoRetencoes.vlrBaseCofins = FormatHelper.ValorDecimalToString(retencoes.ValorBaseCofins, 2, ',').ToString();
				ideBenefIdePgtoInfoPgtoRetencoes.vlrCofins = FormatHelper.ValorDecimalToString(retencoes.ValorCofins, 2, ',').ToString();
			}
			if (ConversorHelper.Round(retencoes.ValorBasePis, 2) > 0) {
				ideBenefIdePgtoInfoPgtoRetencoes.vlrBasePP = FormatHelper.ValorDecimalToString(retencoes.ValorBasePis, 2, ',').ToString();
				ideBenefIdePgtoInfoPgtoRetencoes.vlrPP = FormatHelper.ValorDecimalToString(retencoes.ValorPis, 2, ',').ToString();
			}

			return ideBenefIdePgtoInfoPgtoRetencoes;
		}
	}
}
