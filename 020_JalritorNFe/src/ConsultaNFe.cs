/*
 * Queries an NF-e's current status by access key at the tax authority's web service and records
 * the outcome on the NFe object. ConsultaSituacaoNFE selects the legacy 3.10 or the 4.00 layout
 * from TransmitirNFe4_00, builds the consSitNFe request, wraps it in the matching SOAP envelope,
 * sends it with Transmissao and stores the raw reply before ProcessarRetorno interprets it.
 * ProcessarRetorno maps the status code to authorized or refused, extracts the authorization and
 * cancellation protocols, and can trigger distribution processing for authorized notes. Errors are
 * caught and reported through Motivo.
 */
using System;
using System.Xml;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using Jalritor.NF_e.UtilNFe;

using Jalritor.NF_e.Entidade;
using Jalritor.Util;
using Jalritor.NF_e.Schemas._4_00.leiauteConsSitNFe_v4_00;

namespace Jalritor.NF_e
{
	/// <summary>
	/// Classe de consulta da situação da NF-e
	/// </summary>
	public class ConsultaNFe
	{
		#region Consulta a Situação da NF-e na SEFAZ
		/// <summary>
		/// Metodo para consultar a situação de uma NF-e autorizada
		/// </summary>
		/// <param name="nfe"></param>
		/// <param name="certificado"></param>
		public NFe ConsultaSituacaoNFE(NFe nfe, X509Certificate2 certificado, bool processaXMLDistribuicao = true)
		{
			// Returns the same NFe instance it received. On any exception only Motivo is set,
			// prefixed with "Erro: ", and the other fields keep their values.
			try
			{
				string url = WebServiceURL.DefineURLConsulta(nfe);
				XmlDocument xmlNfe;
				XmlDocument envelopeXML;

				if (!nfe.TransmitirNFe4_00)
				{
					xmlNfe = this.GerarXml(nfe, url);
					envelopeXML = CriarEnvelopeConsultaSituacao(xmlNfe, nfe.Ide_CodUFEmitente, nfe.Ide_ModeloDocumento);
				}
				else
				{
					xmlNfe = this.GerarXml_4_00(nfe, url);
					envelopeXML = CriarEnvelopeConsultaSituacao_4_00(xmlNfe, nfe.Ide_CodUFEmitente, nfe.Ide_ModeloDocumento);
				}
				
				// Validar o Arquivo XML com o Schema XSD
				if (nfe.TransmitirNFe4_00)
					ValidarXml.ValidarXMLConsultaSituacao_4_00(envelopeXML);

				Transmissao transmissao = new Transmissao();
				XmlDocument xmlRetorno = transmissao.TransmitirNFE(envelopeXML, certificado, url, null, nfe.TransmitirNFe4_00);
				// The full reply is stored first, and ProcessarRetorno may later replace it with
				// the inner XML of nfeConsultaNF2Result.
				nfe.XmlRetConsulta = xmlRetorno.InnerXml;

				this.ProcessarRetorno(nfe, xmlRetorno, processaXMLDistribuicao);
			}
			catch (Exception ex)
			{
				nfe.Motivo = "Erro: " + ex.Message;
			}

			return nfe;

		}

		/// <summary>
		/// Processa o Retorno do Status da NF-e
		/// </summary>
		/// <param name="nfe">NF-e processada</param>
		private void ProcessarRetorno(NFe nfe, XmlDocument xmlRetorno, bool processaXMLDistribuicao)
		{

			// All results are built in locals and then written to the NFe together. A missing
			// cStat leaves the code empty, which falls into the refused branch.
			string codigoStatusAtual = string.Empty;
			if (xmlRetorno.GetElementsByTagName("cStat").Count > 0)
				codigoStatusAtual = xmlRetorno.GetElementsByTagName("cStat")[0].InnerText;

			int situacao = (int)StatusNFe.RECUSADA;
			// Only these six codes count as authorized; every other code, including an empty one,
			// leaves situacao as RECUSADA.
			if (codigoStatusAtual.Equals("100") || codigoStatusAtual.Equals("110") || codigoStatusAtual.Equals("205") || codigoStatusAtual.Equals("301") || codigoStatusAtual.Equals("302") || codigoStatusAtual.Equals("303"))
				situacao = (int)StatusNFe.AUTORIZADA;

			string statusMensagemAtual = string.Empty;
			if (xmlRetorno.GetElementsByTagName("xMotivo").Count > 0)
				statusMensagemAtual = xmlRetorno.GetElementsByTagName("xMotivo")[0].InnerText;


			string cMsg = string.Empty;
			string xMsg = string.Empty;

			// Pegar o protocolo
			XmlDocument pro = new XmlDocument();

			// Protocol data comes only from the first protNFe element, whose fragment is reloaded
			// into pro so that later lookups stay inside it.
			string protocoloAtual = null;
			string dataProtocolo = null;
			if (xmlRetorno.GetElementsByTagName("protNFe").Count > 0)
			{
				XmlNode retEnvNFe = xmlRetorno.GetElementsByTagName("protNFe")[0];
				pro.LoadXml(retEnvNFe.OuterXml);
				if (pro.GetElementsByTagName("nProt").Count > 0)
					protocoloAtual = pro.GetElementsByTagName("nProt")[0].InnerText;

				if (pro.GetElementsByTagName("dhRecbto").Count > 0)
					dataProtocolo = pro.GetElementsByTagName("dhRecbto")[0].InnerText;

				if (pro.GetElementsByTagName("cMsg").Count > 0)
					cMsg = pro.GetElementsByTagName("cMsg")[0].InnerText;

				if (pro.GetElementsByTagName("xMsg").Count > 0)
					xMsg = pro.GetElementsByTagName("xMsg")[0].InnerText;
			}

			string protoloCancelamentoAtual = null;
			// When a cancellation block exists, its xMotivo replaces the top-level message and its
			// nProt becomes the cancellation protocol; pro is reused and reloaded for this.
			if (xmlRetorno.GetElementsByTagName("infCanc").Count > 0)
			{
				XmlNode retCancNFe = xmlRetorno.GetElementsByTagName("infCanc")[0];
				pro.LoadXml(retCancNFe.OuterXml);

				if (pro.GetElementsByTagName("xMotivo").Count > 0)
					statusMensagemAtual = pro.GetElementsByTagName("xMotivo")[0].InnerText;

				if (pro.GetElementsByTagName("nProt").Count > 0)
					protoloCancelamentoAtual = pro.GetElementsByTagName("nProt")[0].InnerText;
			}

			// For example, code "100" with message "X" gives Motivo "100 - X".
			string motivo = string.Format("{0} - {1}", codigoStatusAtual, statusMensagemAtual);

			nfe.cStat = codigoStatusAtual;
			nfe.Protocolo = protocoloAtual;
			nfe.ProtocoloCancelameto = protoloCancelamentoAtual;
			nfe.Situacao = situacao;
			nfe.Motivo = motivo;
			
			nfe.cMsg = cMsg;
			nfe.xMsg = xMsg;

			// A missing or unparseable dhRecbto falls back to the current local time, so
			// DataHoraAutorizacao is filled even when no protocol was returned.
			DateTime dataFormatada = DateTime.TryParse(dataProtocolo, out dataFormatada) ? dataFormatada : DateTime.Now;
			nfe.DataHoraAutorizacao = FormatHelper.DataHora(dataFormatada.ToString());

			if (xmlRetorno.GetElementsByTagName("nfeConsultaNF2Result").Count > 0)
				nfe.XmlRetConsulta = xmlRetorno.GetElementsByTagName("nfeConsultaNF2Result")[0].InnerXml;

			// Processar XML para distribuição do documento através de NSU
			if (processaXMLDistribuicao)
			{
				// Distribution needs both an authorized status and a non-empty protocol number; if
				// either is missing it is skipped.
				if (situacao == (int)StatusNFe.AUTORIZADA && !string.IsNullOrEmpty(protocoloAtual))
				{
					// Processar os XMLs da NF-e para distribuição através do NSU
					DistribuicaoNFe distribuicao = new DistribuicaoNFe();
					distribuicao.ProcessarDocumentoParaDistribuicao(nfe);
				}
			}
			
		}

		/// <summary>
		/// Builds the 4.00 envelope by copying the request into nfeDadosMsg only; unlike the legacy
		/// envelope, it fills neither cUF nor versaoDados.
		/// </summary>
		public XmlDocument CriarEnvelopeConsultaSituacao_4_00(XmlDocument xml, int codUF, string modeloDocumento)
		{
			if (SOAP_Envelopes.SOAP_ConsultaSituacaoNFe_v4_00.Count() == 0) throw new Exception("O envelope SOAP da Consulta Situação NF-e de envio não foi localizado");

			// Carregar o envelope SOAP
			XmlDocument envelopeXML = new XmlDocument();
			envelopeXML.LoadXml(SOAP_Envelopes.SOAP_ConsultaSituacaoNFe_v4_00);

			// AjustarDadosEnvelopeSOAP
			if (envelopeXML.GetElementsByTagName("nfeDadosMsg").Count > 0)
			{
				XmlNode node = (XmlElement)envelopeXML.GetElementsByTagName("nfeDadosMsg")[0];

				// Removes the caller's first child so that only the remaining markup goes into
				// nfeDadosMsg.
				xml.RemoveChild(xml.FirstChild);

				node.InnerXml = xml.InnerXml;
			}

			return envelopeXML;
		}

		/// <summary>
		/// Este método gerará o XML para ser enviado para a SEFAZ.
		/// </summary>
		/// <param name="nfe">Objeto da NFe a ser consultada</param>
		/// <param name="url">Caminho da URL do webservice da SEFAZ</param>
		/// <returns>XMLDocument da nota consultada</returns>
		private XmlDocument GerarXml_4_00(NFe nfe, string url)
		{
			// Only the empty string is rejected here, and the URL plays no other part in building
			// the request.
			if (url == "")
			{
				throw new Exception("Não foi configurada a URL do webservice de retorno da recepção dos lotes.");
			}
            TConsSitNFe consSit = new TConsSitNFe()
			{
				tpAmb = (TAmb)Enum.Parse(typeof(TAmb), $"Item{nfe.Ide_Ambiente}"),
				xServ = TConsSitNFeXServ.CONSULTAR,
				versao = TVerConsSitNFe.Item400,
				chNFe = nfe.Ide_ChaveAcessoNFe
			};

			XmlDocument xmlNFe = Serializacao.Serializar(consSit, @"http://www.portalfiscal.inf.br/nfe");

			if (xmlNFe.InnerXml == string.Empty)
				throw new Exception("Não foi possível gerar o xml");

			return xmlNFe;
		}

		/// <summary>
		/// Este método faz a criação definitiva do XML que será transmitido para o webservice da SEFAZ
		/// </summary>
		/// <param name="xml"></param>
		/// <param name="codUF">Código do Estado</param>
		/// <param name="modeloDocumento"></param>
		/// <returns></returns>
		public XmlDocument CriarEnvelopeConsultaSituacao(XmlDocument xml, int codUF, string modeloDocumento)
		{
			// NF-e model queries for BA load a separate template and all others load the standard
			// 3.10 one; versaoDados then gets the 3.10 version.
			if (SOAP_Envelopes.SOAP_ConsultaSituacaoNFE_3_10.Count() == 0) throw new Exception("O envelope SOAP da Consulta Situação NF-e de envio não foi localizado");

			// Carregar o envelope SOAP
			XmlDocument envelopeXML = new XmlDocument();

			if (codUF == (int)Tipo_Cod_Estados_IBGE.BA && modeloDocumento == ModeloDocumento.NFe)
			{
				envelopeXML.LoadXml(SOAP_Envelopes.SOAP_ConsultaSituacaoNFE_3_10_BA);
			}
			else
			{
				envelopeXML.LoadXml(SOAP_Envelopes.SOAP_ConsultaSituacaoNFE_3_10);
			}

			// AjustarDadosEnvelopeSOAP
			if (envelopeXML.GetElementsByTagName("cUF").Count > 0)
			{
				XmlNode node = envelopeXML.GetElementsByTagName("cUF")[0];
				node.InnerText = codUF.ToString();
			}

			if (envelopeXML.GetElementsByTagName("versaoDados").Count > 0)
			{
				XmlNode node = envelopeXML.GetElementsByTagName("versaoDados")[0];
				node.InnerText = VersaoServico._310;
			}

			if (envelopeXML.GetElementsByTagName("nfeDadosMsg").Count > 0)
			{
				XmlNode node = (XmlElement)envelopeXML.GetElementsByTagName("nfeDadosMsg")[0];

				xml.RemoveChild(xml.FirstChild);

				node.InnerXml = xml.InnerXml;
			}

			return envelopeXML;
		}

		/// <summary>
		/// Este método gerará o XML para ser enviado para a SEFAZ.
		/// </summary>
		/// <param name="nfe">Objeto da NFe a ser consultada</param>
		/// <param name="url">Caminho da URL do webservice da SEFAZ</param>
		/// <returns>XMLDocument da nota consultada</returns>
		private XmlDocument GerarXml(NFe nfe, string url)
		{
			if (url == "")
			{
				throw new Exception("Não foi configurada a URL do webservice de retorno da recepção dos lotes.");
			}

            // Builds the same request as GerarXml_4_00 from the 3.10 classes, with version
            // Item310.
            Jalritor.NF_e.Schemas.leiauteConsSitNFe_v3_10.TConsSitNFe consSit = new Jalritor.NF_e.Schemas.leiauteConsSitNFe_v3_10.TConsSitNFe()
			{
				tpAmb = (Jalritor.NF_e.Schemas.leiauteConsSitNFe_v3_10.TAmb)Enum.Parse(typeof(Jalritor.NF_e.Schemas.leiauteConsSitNFe_v3_10.TAmb), $"Item{nfe.Ide_Ambiente}"),
				xServ = Jalritor.NF_e.Schemas.leiauteConsSitNFe_v3_10.TConsSitNFeXServ.CONSULTAR,
				versao = Jalritor.NF_e.Schemas.leiauteConsSitNFe_v3_10.TVerConsSitNFe.Item310,
				chNFe = nfe.Ide_ChaveAcessoNFe
			};

			XmlDocument xmlNFe = Serializacao.Serializar(consSit, @"http://www.portalfiscal.inf.br/nfe");

			if (xmlNFe.InnerXml == string.Empty)
				throw new Exception("Não foi possível gerar o xml");

			return xmlNFe;
		}

		#endregion
	}
}
