/*
 * Queries a state tax authority's taxpayer-registry web service and writes the answer back onto
 * the CadastroContribuinte it is given. Consultar picks the legacy or the 4.00 layout from
 * TransmitirNFe4_00, builds the request with the matching GerarXml method, wraps it in the
 * matching SOAP envelope, validates the envelope, sends it with Transmissao and hands the reply to
 * ProcessarRetorno. The entity is both input and output: SiglaUF, CodUF, TpConsulta and the chosen
 * identifier drive the request, and status, message and registry data are written back onto the
 * same object. Failures are reported through cStatus and xMotivo rather than thrown.
 */
using Jalritor.NF_e.Entidade;
using Jalritor.NF_e.UtilNFe;
using System;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using System.Xml;
using Jalritor.NF_e.Schemas._4_00.leiauteConsultaCadastro_v2_00;

namespace Jalritor.NF_e
{
	/// <summary>
	/// Classe responsável pela comunicação com o WS da SEFAZ para efetuar a consulta ao cadastro de contribuintes
	/// </summary>
	public class ConsultaCadastro
	{
		/// <summary>
		/// Transmite o XML de consulta ao cadastro para o WS
		/// </summary>
		/// <param name="cadastroContribuinte">Entidade do cadastro do contribuinte</param>		
		/// <param name="certificado">Certificado Digital</param>
		public void Consultar(CadastroContribuinte cadastroContribuinte, X509Certificate2 certificado)
		{
			// Any exception from URL lookup, XML generation, validation, transmission or reply
			// parsing lands in the catch below, so callers must read cStatus and xMotivo instead
			// of expecting a throw.
			try
			{
				// Definir a URL do serviço
				string url = WebServiceURL.DefineURLConsultaCadastro(cadastroContribuinte);

				//  Criar o XML e o envelope SOAP 
				XmlDocument xmlCriado;
				XmlDocument envelopeXML;
								
				// The generator and the envelope must come from the same layout: the legacy pair
				// uses the leiauteConsultaCadastro_v2_00 classes and the v3_10 SOAP template, and
				// the other pair uses the 4.00 schema classes and template.
				if (!cadastroContribuinte.TransmitirNFe4_00)
				{
					xmlCriado = GerarXml(cadastroContribuinte);
					envelopeXML = CriarEnvelopeConsultaCadastro(xmlCriado, cadastroContribuinte.CodUF);
				}
				else
				{
					xmlCriado = GerarXml_4_00(cadastroContribuinte);
					envelopeXML = CriarEnvelopeConsultaCadastro_4_00(xmlCriado, cadastroContribuinte.CodUF);
				}

				// Validar o Arquivo XML com o Schema XSD
				Jalritor.NF_e.UtilNFe.ValidarXml.ValidarXMLConsultaCadastro_4_00(envelopeXML);

				// Envia a mensagem XML para o webservice
				Transmissao transmissao = new Transmissao();
				// The null argument and the TransmitirNFe4_00 flag are passed to Transmissao
				// unchanged; the document it returns is what ProcessarRetorno parses.
				XmlDocument xmlRetorno = transmissao.TransmitirNFE(envelopeXML, certificado, url, null, cadastroContribuinte.TransmitirNFe4_00);

				// Processar o Retorno
				this.ProcessarRetorno(xmlRetorno, cadastroContribuinte);
			}
			catch (Exception ex)
			{
				// A failed call overwrites only the status and the message, so any registry fields
				// already on the entity keep their earlier values.
				cadastroContribuinte.cStatus = (int)StatusEspecial.TRANSMISSAO_INVALIDA;
				cadastroContribuinte.xMotivo = ex.Message;
			}
		}

		/// <summary>
		/// Builds the 4.00 SOAP request by loading the stored template and filling its cUF,
		/// versaoDados and nfeDadosMsg elements where they exist; any of these missing from the
		/// template is skipped without error.
		/// </summary>
		public XmlDocument CriarEnvelopeConsultaCadastro_4_00(XmlDocument xml, int codUF)
		{
			// Count() here counts the characters of the template string, so the check rejects only
			// an empty template.
			if (SOAP_Envelopes.SOAP_ConsultaCadastro_v4_00.Count() == 0) throw new Exception("O envelope SOAP da Consulta ao Cadastro da Sefaz não foi localizado");

			// Carregar o envelope SOAP
			XmlDocument envelopeXML = new XmlDocument();
			envelopeXML.LoadXml(SOAP_Envelopes.SOAP_ConsultaCadastro_v4_00);

			// AjustarDadosEnvelopeSOAP
			if (envelopeXML.GetElementsByTagName("cUF").Count > 0)
			{
				XmlNode node = envelopeXML.GetElementsByTagName("cUF")[0];
				node.InnerText = codUF.ToString();
			}

			if (envelopeXML.GetElementsByTagName("versaoDados").Count > 0)
			{
				XmlNode node = envelopeXML.GetElementsByTagName("versaoDados")[0];
				node.InnerText = VersaoServico._200;
			}

			if (envelopeXML.GetElementsByTagName("nfeDadosMsg").Count > 0)
			{
				XmlNode node = (XmlElement)envelopeXML.GetElementsByTagName("nfeDadosMsg")[0];

				// The generated document's first child is removed so that only the markup after it
				// is copied into nfeDadosMsg; this changes the caller's XmlDocument.
				xml.RemoveChild(xml.FirstChild);

				node.InnerXml = xml.InnerXml;
			}

			return envelopeXML;
		}

		/// <summary>
		/// Builds the 4.00 consCad request from the fixed service CONS-CAD, the UF taken from
		/// SiglaUF, and a single identifier chosen by TpConsulta.
		/// </summary>
		public XmlDocument GerarXml_4_00(CadastroContribuinte cadastroContribuinte)
		{
			TConsCad consCad = new TConsCad();

			consCad.versao = VersaoServico._200;
			// Enum.Parse needs SiglaUF to spell a TUfCons member exactly, for example "SP"; any
			// other text throws, and Consultar turns that into TRANSMISSAO_INVALIDA.
			consCad.infCons = new TConsCadInfCons()
			{
				xServ = "CONS-CAD",
				UF = (TUfCons)Enum.Parse(typeof(TUfCons), cadastroContribuinte.SiglaUF)
			};

			// ItemElementName decides which tag (IE, CNPJ or CPF) the serialized Item gets; a
			// TpConsulta outside these three cases leaves both unset.
			switch (cadastroContribuinte.TpConsulta)
			{
				case CadastroContribuinte.TipoConsulta.IE:
					consCad.infCons.ItemElementName = ItemChoiceType.IE;
					consCad.infCons.Item = cadastroContribuinte.Ie;
					break;
				case CadastroContribuinte.TipoConsulta.CNPJ:
					consCad.infCons.ItemElementName = ItemChoiceType.CNPJ;
					consCad.infCons.Item = cadastroContribuinte.Cnpj;
					break;
				case CadastroContribuinte.TipoConsulta.CPF:
					consCad.infCons.ItemElementName = ItemChoiceType.CPF;
					consCad.infCons.Item = cadastroContribuinte.Cpf;
					break;
			}

			// The elements are serialized into the NF-e namespace, and an empty result is treated
			// as a generation failure.
			XmlDocument xmlNFe = Serializacao.Serializar(consCad, "http://www.portalfiscal.inf.br/nfe");

			if (String.IsNullOrEmpty(xmlNFe.InnerXml))
				throw new Exception("Não foi possivel gerar o xml.");

			return xmlNFe;
		}
		/// <summary>
		/// Este método faz a criação definitiva do XML que será transmitido para o webservice da SEFAZ
		/// </summary>
		/// <param name="xml"></param>
		/// <param name="codUF">Código do Estado</param>
		/// <returns></returns>
		public XmlDocument CriarEnvelopeConsultaCadastro(XmlDocument xml, int codUF)
		{
			// Follows the same template-filling steps as the 4.00 envelope but loads the v3_10
			// template; versaoDados still receives the 2.00 service version.
			if (SOAP_Envelopes.SOAP_ConsultaCadastro_v3_10.Count() == 0) throw new Exception("O envelope SOAP da Consulta Status do Serviço não foi localizado");

			// Carregar o envelope SOAP
			XmlDocument envelopeXML = new XmlDocument();
			envelopeXML.LoadXml(SOAP_Envelopes.SOAP_ConsultaCadastro_v3_10);

			// AjustarDadosEnvelopeSOAP
			if (envelopeXML.GetElementsByTagName("cUF").Count > 0)
			{
				XmlNode node = envelopeXML.GetElementsByTagName("cUF")[0];
				node.InnerText = codUF.ToString();
			}

			if (envelopeXML.GetElementsByTagName("versaoDados").Count > 0)
			{
				XmlNode node = envelopeXML.GetElementsByTagName("versaoDados")[0];
				node.InnerText = VersaoServico._200;
			}

			if (envelopeXML.GetElementsByTagName("nfeDadosMsg").Count > 0)
			{
				XmlNode node = (XmlElement)envelopeXML.GetElementsByTagName("nfeDadosMsg")[0];

				// As in the 4.00 envelope, the caller's document loses its first child here.
				xml.RemoveChild(xml.FirstChild);

				node.InnerXml = xml.InnerXml;
			}

			return envelopeXML;
		}

		/// <summary>
		/// Este método gerará o XML de consulta ao cadastro sem a tag de assinatura
		/// </summary>
		/// <param name="cadastroContribuinte">Entidade da consulta ao cadastro</param>
		/// <returns>Objeto em XML</returns>
		public XmlDocument GerarXml(CadastroContribuinte cadastroContribuinte)
		{
			// Legacy counterpart of GerarXml_4_00, built from the leiauteConsultaCadastro_v2_00
			// classes with the same fields and the same choice logic.
			Jalritor.NF_e.Schemas.leiauteConsultaCadastro_v2_00.TConsCad consCad = new Jalritor.NF_e.Schemas.leiauteConsultaCadastro_v2_00.TConsCad();

			consCad.versao =  VersaoServico._200;
			consCad.infCons = new Jalritor.NF_e.Schemas.leiauteConsultaCadastro_v2_00.TConsCadInfCons()
			{
				xServ = "CONS-CAD",
				UF = (Jalritor.NF_e.Schemas.leiauteConsultaCadastro_v2_00.TUfCons)Enum.Parse(typeof(Jalritor.NF_e.Schemas.leiauteConsultaCadastro_v2_00.TUfCons), cadastroContribuinte.SiglaUF)
			};
			
			switch (cadastroContribuinte.TpConsulta)
			{
				case CadastroContribuinte.TipoConsulta.IE:
					consCad.infCons.ItemElementName = Jalritor.NF_e.Schemas.leiauteConsultaCadastro_v2_00.ItemChoiceType.IE;
					consCad.infCons.Item = cadastroContribuinte.Ie;
					break;
				case CadastroContribuinte.TipoConsulta.CNPJ:
					consCad.infCons.ItemElementName = Jalritor.NF_e.Schemas.leiauteConsultaCadastro_v2_00.ItemChoiceType.CNPJ;
					consCad.infCons.Item = cadastroContribuinte.Cnpj;
					break;
				case CadastroContribuinte.TipoConsulta.CPF:
					consCad.infCons.ItemElementName = Jalritor.NF_e.Schemas.leiauteConsultaCadastro_v2_00.ItemChoiceType.CPF;
					consCad.infCons.Item = cadastroContribuinte.Cpf;
					break;
			}

			XmlDocument xmlNFe = Serializacao.Serializar(consCad, @"http://www.portalfiscal.inf.br/nfe");

			if (String.IsNullOrEmpty(xmlNFe.InnerXml))
				throw new Exception("Não foi possivel gerar o xml.");			

			return xmlNFe;
		}

		/// <summary>
		/// Este método preenche os dados no cadastro do contribuinte com as informações retornadas pela SEFAZ
		/// </summary>
		/// <param name="xmlRetorno"></param>
		/// <param name="cadastroContribuinte"></param>
		private void ProcessarRetorno(XmlDocument xmlRetorno, CadastroContribuinte cadastroContribuinte)
		{
			// Reads cStat and xMotivo from anywhere in the reply. Only for cStat 111 or 112 does
			// it then copy the first infCad block onto the entity field by field, and any field
			// whose tag is missing keeps its previous value.
			int cStat = 0;
			string status = string.Empty;

			bool statusOK = xmlRetorno.GetElementsByTagName("cStat").Count > 0;
			if (statusOK)
			{
				status = xmlRetorno.GetElementsByTagName("cStat")[0].InnerText;	
				// A missing or non-numeric cStat leaves cStat at 0, and that is the value cStatus
				// receives.
				int.TryParse(status, out cStat);
			}

			bool motivoOK = xmlRetorno.GetElementsByTagName("xMotivo").Count > 0;
			if (motivoOK)
			{
				cadastroContribuinte.xMotivo = xmlRetorno.GetElementsByTagName("xMotivo")[0].InnerText;
			}

			cadastroContribuinte.cStatus = cStat;

			// Any other status stops processing here, after the status and message have been set.
			if (cStat == 111 || cStat == 112)
			{
				//Dados do contribuinte
				bool retInfCad = xmlRetorno.GetElementsByTagName("infCad").Count > 0;
				if (retInfCad)
				{
					XmlNode infCad = xmlRetorno.GetElementsByTagName("infCad")[0];

					//Inscrição Estadual
					if (infCad["IE"] != null)
					{
						// The IE is left-padded according to the entity's CodUF, not the UF in the
						// reply: BA and SC pad to 9 digits, SP to 12 and all others to 10. For
						// example, "12345" from SP becomes "000000012345"; values already at or
						// above the width stay as they are.
						switch ((Tipo_Cod_Estados_IBGE)cadastroContribuinte.CodUF)
						{
							case Tipo_Cod_Estados_IBGE.BA:
							case Tipo_Cod_Estados_IBGE.SC:
								cadastroContribuinte.Ie = infCad["IE"].InnerText.PadLeft(9, '0');
								break;
							case Tipo_Cod_Estados_IBGE.SP:
								cadastroContribuinte.Ie = infCad["IE"].InnerText.PadLeft(12, '0');
								break;
							
							default:
								cadastroContribuinte.Ie = infCad["IE"].InnerText.PadLeft(10, '0');
								break;
						}

						
					}

					//Inscrição CNPJ
					if (infCad["CNPJ"] != null)
					{
						// CNPJ is padded to 14 digits and CPF to 11, which restores leading zeros
						// that are absent from the reply.
						cadastroContribuinte.Cnpj = infCad["CNPJ"].InnerText.PadLeft(14, '0');
					}

					//Inscrição CPF
					if (infCad["CPF"] != null)
					{
						cadastroContribuinte.Cpf = infCad["CPF"].InnerText.PadLeft(11, '0');
					}

					//Sigla da UF
					if (infCad["UF"] != null)
					{
						cadastroContribuinte.SiglaUF = infCad["UF"].InnerText;
					}

					//Código da Situação do Contribuinte
					if (infCad["cSit"] != null)
					{
						// A non-numeric situation code is stored as -1, and the two credential
						// indicators below follow the same rule.
						if (!int.TryParse(infCad["cSit"].InnerText, out int cSit)) cSit = -1;

						cadastroContribuinte.CodSituacao = cSit;
					}

					//Indicador de Credenciamento de NFe
					if (infCad["indCredNFe"] != null)
					{
						if (!int.TryParse(infCad["indCredNFe"].InnerText, out int IndCred)) IndCred = -1;

						cadastroContribuinte.IndCredNFe = IndCred;
					}

					//Indicador de Credenciamento de CTe
					if (infCad["indCredCTe"] != null)
					{
						if (!int.TryParse(infCad["indCredCTe"].InnerText, out int indCredCTe)) indCredCTe = -1;
						cadastroContribuinte.IndCredCTe = indCredCTe;
					}

					//Razão Social
					if (infCad["xNome"] != null)
					{
						cadastroContribuinte.RazaoSocial = infCad["xNome"].InnerText;
					}

					//Nome Fantasia
					if (infCad["xFant"] != null)
					{
						cadastroContribuinte.NomeFantasia = infCad["xFant"].InnerText;
					}

					//Regime da Apuração
					if (infCad["xRegApur"] != null)
					{
						cadastroContribuinte.RegimeApuracao = infCad["xRegApur"].InnerText;
					}

					//Código do CNAE
					if (infCad["CNAE"] != null)
					{
						cadastroContribuinte.Cnae = infCad["CNAE"].InnerText;
					}

					//Data da Inscrição estadual
					if (infCad["dIniAtiv"] != null)
					{
						// An unparseable date becomes DateTime.MinValue and is then stored as
						// null, and so is a date that actually parses to MinValue; TryParse uses
						// the current culture.
						if (!DateTime.TryParse(infCad["dIniAtiv"].InnerText, out DateTime dt)) dt = DateTime.MinValue;
						cadastroContribuinte.DataIniAtividade = dt == DateTime.MinValue ? null : (DateTime?)dt;
					}

					//Data da última atualização do IE
					if (infCad["dUltSit"] != null)
					{
						if (!DateTime.TryParse(infCad["dUltSit"].InnerText, out DateTime dt)) dt = DateTime.MinValue;
						cadastroContribuinte.DataUltSituacao = dt == DateTime.MinValue ? null : (DateTime?)dt;
					}

					//Data da Baixa da IE
					if (infCad["dBaixa"] != null)
					{
						if (!DateTime.TryParse(infCad["dBaixa"].InnerText, out DateTime dt)) dt = DateTime.MinValue;
						cadastroContribuinte.DataBaixa = dt == DateTime.MinValue ? null : (DateTime?)dt;
					}

					//Inscrição Estadual no Estado Atual do Contribuinte
					if (infCad["IEUnica"] != null)
					{
						cadastroContribuinte.IeUnica = infCad["IEUnica"].InnerText;
					}
					
					//Informações no Estado Atual do Contribuinte
					if (infCad["IEAtual"] != null)
					{
						cadastroContribuinte.IeAtual = infCad["IEAtual"].InnerText;
					}

					// Informações de localização da empresa
					if (infCad["ender"] != null)
					{
						// Address fields are read only from the ender child of infCad and, like
						// the rest, keep their old values when a tag is missing.
						XmlNode ender = infCad["ender"];

						if (ender["xLgr"] != null)
						{
							cadastroContribuinte.Logradouro = ender["xLgr"].InnerText;
						}

						if (ender["nro"] != null)
						{
							cadastroContribuinte.Numero = ender["nro"].InnerText;
						}

						if (ender["xCpl"] != null)
						{
							cadastroContribuinte.Complemento = ender["xCpl"].InnerText;
						}

						if (ender["xBairro"] != null)
						{
							cadastroContribuinte.Bairro = ender["xBairro"].InnerText;
						}

						if (ender["cMun"] != null)
						{
							cadastroContribuinte.CodMunicipio = ender["cMun"].InnerText;
						}

						if (ender["xMun"] != null)
						{
							cadastroContribuinte.NomeMunicipio = ender["xMun"].InnerText;
						}

						if (ender["CEP"] != null)
						{
							cadastroContribuinte.Cep = ender["CEP"].InnerText;
						}
					}
				}
			}
		}
	}
}
