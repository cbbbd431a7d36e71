/*
 * Queries the Digifred 2.2 service for the processing status of a submitted lot and for the NFSe
 * produced from an RPS. Each public Consultar_ method follows the same path: a Gera_ method builds
 * the request object, which is serialized to a file in the query folder, reloaded, passed through
 * SubstituiCaracteresHTML, saved, sent through Transmissao, and read back into the nfse record by
 * a ProcessaRetorno_ method before the file is deleted. Unlike the cancellation request, these
 * queries are not signed. Consultar_SituacaoLote only delegates to Consultar_LoteRPS. A lot status
 * of 4 or 5, or an E10/E010 error, triggers a second query through ConsultaNFSe.Consultar with
 * Servico_consultar_nfse_rps, so one call can update nfse twice.
 */
namespace Jalritor.NFS_e.Digifred_2_2
{
	using Jalritor.NFS_e.Digifred_2_2.Serializacao.servico_nfse;
	using Jalritor.NFS_e.Entidade;
	using Jalritor.NFS_e.UtilNfse;
	using ConversorHelper = Jalritor.NFS_e.ConversorHelper;
	using Evvavex.Util;
	using System;
	using System.IO;
	using System.Linq;
	using System.Security.Cryptography.X509Certificates;
	using System.Text;
	using System.Xml;

	/// <summary>
	/// Holds no state of its own; _servicoNfse comes from the Consultas base and is handed to
	/// Transmissao.
	/// </summary>
	internal class ConsultasNFSe : Consultas
	{
		#region Métodos 

		internal ConsultasNFSe(SIS_ServicoNFSe servicoNFSe) :
			base(servicoNFSe) { }

		internal override void Consultar_LoteRPS(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
		{
			ConsultarLoteRpsEnvio _loteRps = Gera_LoteRPS(nfse);

			// For example, NumeroNota 123 and CodEmpresas 4 give "consulta_lote_rps123_4.xml",
			// with no separator between the prefix and the number.
			string _nomeArquivo = string.Format("consulta_lote_rps{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
			string _caminhoArquivo = path_Arquivos.NFSe_Consulta + @"\" + _nomeArquivo;

			System.Xml.Serialization.XmlSerializer _serializa = new System.Xml.Serialization.XmlSerializer(typeof(ConsultarLoteRpsEnvio));
			Stream _stream = new FileStream(_caminhoArquivo, FileMode.Create);
			StreamWriter _streamWrite = new StreamWriter(_stream, Encoding.UTF8);
			_serializa.Serialize(_stream, _loteRps);
			// Closing the stream flushes the serialized XML before File.Exists and Load read it
			// back.
			_stream.Close();

			if (File.Exists(_caminhoArquivo))
			{
				XmlDocument _loteRpsXml = new XmlDocument();
				_loteRpsXml.PreserveWhitespace = false;
				_loteRpsXml.Load(_caminhoArquivo);

				// busca os nodes InnerText
				_loteRpsXml.ChildNodes[1].ChildNodes.SubstituiCaracteresHTML();

				// The adjusted text is saved, but the in-memory document is what gets sent.
				_loteRpsXml.Save(_caminhoArquivo);

				Transmissao _trans = new Transmissao(_servicoNfse, certificado);

				string _retorno = _trans.ConsultarLoteRPSEnvio(_loteRpsXml);

				// Certificate and paths are passed on because a successful lot status starts a
				// follow-up NFSe query.
				this.ProcessaRetorno_SituacaoLote(_retorno, nfse, certificado, path_Arquivos);

				File.Delete(_caminhoArquivo);
			}
		}

		/// <summary>
		/// Three stages run in order, and each may overwrite the previous one: the lot Situacao,
		/// then the error list, then the monetary values.
		/// </summary>
		private void ProcessaRetorno_SituacaoLote(string xmlRetorno, CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
		{
			xmlRetorno = Jalritor.NFS_e.UtilNfse.AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

			XmlDocument doc = new XmlDocument();
			doc.LoadXml(xmlRetorno);

			// Only the first Situacao element is read; a value outside "1" to "5" leaves Situacao
			// and SituacaoInfo unchanged.
			if (doc.GetElementsByTagName("Situacao").Count > 0)
			{
				string strSituacao = (doc.GetElementsByTagName("Situacao")[0]).InnerText;
				switch (strSituacao)
				{
					case "1":
						nfse.SituacaoInfo = "1 - Não Recebido";
						nfse.Situacao = TipoSituacaoNFSe.Nao_Recebido;
						break;

					case "2":
						nfse.SituacaoInfo = "2 – Não Processado";
						nfse.Situacao = TipoSituacaoNFSe.Nao_Processado;
						break;

					case "3":
						nfse.SituacaoInfo = "3 – Processado com Erro";
						nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Erro;
						break;

					case "4":
						nfse.SituacaoInfo = "4 – Processado com Sucesso;";
						nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
						{
							// The follow-up query runs after the status is set, so it may
							// overwrite the status and info text assigned just above.
							ConsultaNFSe _consultaNFSe = new ConsultaNFSe();
							_consultaNFSe.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
						}
						break;

					case "5":
						// A cancelled NFSe (5) is mapped to Processado_Com_Sucesso, the same
						// status as 4, and also gets the follow-up query.
						nfse.SituacaoInfo = "5 – Nfse cancelada;";
						nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
						{
							ConsultaNFSe _consultaNFSe = new ConsultaNFSe();
							_consultaNFSe.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
						}
						break;
				}
			}
			// Errors are appended to whatever SituacaoInfo the Situacao stage left; the first
			// error is added with no separator, and later ones start on new lines.
			if (doc.GetElementsByTagName("Codigo").Count > 0)
			{
				string codigoErroPrimario = string.Empty;
				string descErroPrimario = string.Empty;
				string corrigirPrimario = string.Empty;

				int _qtdTagsErro = doc.GetElementsByTagName("Codigo").Count;
				// After the loop, codigoErroPrimario holds the last code in the reply, not the
				// first, so the checks below act on it; for codes E5 then E92 the result is
				// Aguardando.
				for (int i = 0; i < _qtdTagsErro; i++)
				{
					codigoErroPrimario = doc.GetElementsByTagName("Codigo")[i].InnerText;
					descErroPrimario = doc.GetElementsByTagName("Mensagem")[i].InnerText;
					corrigirPrimario = string.Empty;

					if (doc.GetElementsByTagName("Correcao").Count > i) corrigirPrimario = doc.GetElementsByTagName("Correcao")[i].InnerText;

					if (i > 0) nfse.SituacaoInfo += Environment.NewLine;
					nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", codigoErroPrimario, descErroPrimario, corrigirPrimario);
				}

				#region Validação E92 
				// E92 or E178 replaces the whole error text with a waiting message, discarding the
				// list built above.
				if (codigoErroPrimario.Equals("E92") || codigoErroPrimario.Equals("E178"))
				{
					nfse.Situacao = TipoSituacaoNFSe.Aguardando;
					nfse.SituacaoInfo = "RPS gerado com sucesso, aguardando a conversão da NFSe.";
				}
				#endregion Validação E92 

				#region Validação E10 
				// E10 or E010 is treated as a successful lot and starts the same follow-up query
				// as status 4.
				if (codigoErroPrimario.Equals("E10") || codigoErroPrimario.Equals("E010"))
				{
					nfse.SituacaoInfo = "4 – Processado com Sucesso;";
					nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
					ConsultaNFSe _consultaNFSe = new ConsultaNFSe();
					_consultaNFSe.Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
				}
				#endregion Validação E10 
			}

			// These values are read regardless of status or errors, always from the first matching
			// element, and a missing tag leaves the previous value.
			if (doc.GetElementsByTagName("Aliquota").Count > 0)
				nfse.Ret_Aliquota = ConversorHelper.RetornaValorDecimal(doc.GetElementsByTagName("Aliquota")[0].InnerText);

			if (doc.GetElementsByTagName("ValorIss").Count > 0)
				nfse.Ret_ValorIss = ConversorHelper.RetornaValorDecimal(doc.GetElementsByTagName("ValorIss")[0].InnerText);

			if (doc.GetElementsByTagName("BaseCalculo").Count > 0)
				nfse.Ret_BaseCalculo = ConversorHelper.RetornaValorDecimal(doc.GetElementsByTagName("BaseCalculo")[0].InnerText);

			if (doc.GetElementsByTagName("ValorLiquidoNfse").Count > 0)
				nfse.Ret_ValorTotalLiquido = ConversorHelper.RetornaValorDecimal(doc.GetElementsByTagName("ValorLiquidoNfse")[0].InnerText);
		}

		/// <summary>
		/// Identifies the lot only by the provider and the protocol returned when the lot was
		/// submitted.
		/// </summary>
		private ConsultarLoteRpsEnvio Gera_LoteRPS(CAD_NFSe nfse)
		{
			ConsultarLoteRpsEnvio loteRPS = new ConsultarLoteRpsEnvio();

			#region - Prestador

			tcIdentificacaoPrestador cnpjInfo = loteRPS.Prestador = new tcIdentificacaoPrestador();
			tcCpfCnpj cnpjPrestador = new tcCpfCnpj()
			{
				ItemElementName = nfse.Emi_CPF_CNPJ.Count() > 11 ? // CNPJ
						Digifred_2_2.Serializacao.servico_nfse.ItemChoiceType.Cnpj : // CPF
						Digifred_2_2.Serializacao.servico_nfse.ItemChoiceType.Cpf,
				Item = nfse.Emi_CPF_CNPJ
			};
			cnpjInfo.CpfCnpj = cnpjPrestador;

			long inscricaoMunicipal = 0;
			// Normalizes the municipal registration through long: "00123" becomes "123", and
			// non-numeric text becomes "0".
			inscricaoMunicipal = long.TryParse(nfse.Emi_Inscricao_Municipal, out inscricaoMunicipal) ? inscricaoMunicipal : 0;
			cnpjInfo.InscricaoMunicipal = inscricaoMunicipal.ToString();
			#endregion - Prestador

			#region - Lote RPS

			loteRPS.Protocolo = nfse.NumeroProtocolo;

			#endregion - Lote RPS

			return loteRPS;
		}

		internal override void Consultar_NFSePorRPS(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
		{
			ConsultarNfseRpsEnvio _nfseRps = Gera_NFSePorRPS(nfse);

			// For example, NumeroNota 123 and CodEmpresas 4 give
			// "consulta_nfse_por_rps_123_4.xml".
			string _nomeArquivo = string.Format("consulta_nfse_por_rps_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
			string _caminhoArquivo = path_Arquivos.NFSe_Consulta + @"\" + _nomeArquivo;

			System.Xml.Serialization.XmlSerializer _serializa = new System.Xml.Serialization.XmlSerializer(typeof(ConsultarNfseRpsEnvio));
			Stream _stream = new FileStream(_caminhoArquivo, FileMode.Create);
			StreamWriter _streamWrite = new StreamWriter(_stream, Encoding.UTF8);
			_serializa.Serialize(_stream, _nfseRps);
			_stream.Close();

			if (File.Exists(_caminhoArquivo))
			{
				XmlDocument _nfseRpsXml = new XmlDocument();
				_nfseRpsXml.PreserveWhitespace = false;
				_nfseRpsXml.Load(_caminhoArquivo);

				// busca os nodes InnerText
				_nfseRpsXml.ChildNodes[1].ChildNodes.SubstituiCaracteresHTML();

				_nfseRpsXml.Save(_caminhoArquivo);

				Transmissao _trans = new Transmissao(_servicoNfse, certificado);

				string _retorno = _trans.ConsultarNFSeRpsEnvio(_nfseRpsXml);

				this.ProcessaRetorno_NFSePorRPS(_retorno, nfse, path_Arquivos);

				File.Delete(_caminhoArquivo);
			}
		}

		/// <summary>
		/// Resets the record to Processado_Com_Erro with empty info before parsing, so the record
		/// keeps that status if a check below throws.
		/// </summary>
		private void ProcessaRetorno_NFSePorRPS(string xmlRetorno, CAD_NFSe nfse, Path_Arquivos path_Arquivos)
		{
			xmlRetorno = Jalritor.NFS_e.UtilNfse.AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

			XmlDocument doc = new XmlDocument();
			doc.LoadXml(xmlRetorno);

			nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Erro;
			nfse.SituacaoInfo = "";

			if (doc.GetElementsByTagName("InfNfse").Count > 0)
			{
				XmlNode infNfse = XMLHelper.FindNode(doc.ChildNodes, "InfNfse");
				if (infNfse != null)
				{
					// The customer check applies only when the reply carries
					// IdentificacaoTomador/CpfCnpj with a non-empty Cpf or Cnpj; a non-empty Cnpj
					// overrides Cpf.
					XmlNode idTomador = XMLHelper.FindNode(infNfse.ChildNodes, "IdentificacaoTomador");
					if (idTomador != null)
					{
						XmlNode cpfCnpjTomador = XMLHelper.FindNode(idTomador.ChildNodes, "CpfCnpj");
						if (cpfCnpjTomador != null)
						{
							string cpfCnpjRetorno = string.Empty;
							XmlNode _cpf = XMLHelper.FindNode(cpfCnpjTomador.ChildNodes, "Cpf");
							if (_cpf != null)
							{
								if (!string.IsNullOrEmpty(_cpf.InnerText)) cpfCnpjRetorno = _cpf.InnerText;
							}

							XmlNode _cnpj = XMLHelper.FindNode(cpfCnpjTomador.ChildNodes, "Cnpj");
							if (_cnpj != null)
							{
								if (!string.IsNullOrEmpty(_cnpj.InnerText)) cpfCnpjRetorno = _cnpj.InnerText;
							}

							if (!string.IsNullOrEmpty(cpfCnpjRetorno))
							{
								// The comparison is an exact string match against Cli_CPF_CNPJ, so
								// a differently formatted number also throws; a mismatch means the
								// RPS number belongs to another customer's note.
								if (!cpfCnpjRetorno.Equals(nfse.Cli_CPF_CNPJ)) throw new NFSeCustomException(string.Format("Número de RPS: {0}, Série: {1} já utilizado. Verifique a configuração de numeração da nota!", nfse.NumeroNota, nfse.SerieRPS));
							}
						}
					}

					// Numero is dereferenced without a null check, so InfNfse is expected to
					// contain it; an empty value keeps the current NumeroNFSe.
					string numeroNFSeRPS = XMLHelper.FindNode(infNfse.ChildNodes, "Numero").InnerText;
					if (!string.IsNullOrEmpty(numeroNFSeRPS)) nfse.NumeroNFSe = numeroNFSeRPS;
				}

				nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
				nfse.SituacaoInfo = "4 - Processado com Sucesso;";

				// RetornoXML keeps the whole cleaned reply, not just the Nfse element.
				nfse.RetornoXML = xmlRetorno;

				if (doc.GetElementsByTagName("CodigoVerificacao").Count > 0)
					nfse.Codigo_Verificacao = doc.GetElementsByTagName("CodigoVerificacao")[0].InnerText;

				if (doc.GetElementsByTagName("OutrasInformacoes").Count > 0)
				{
					string strInformacao = doc.GetElementsByTagName("OutrasInformacoes")[0].InnerText;
					// The Contains check keeps repeated queries from appending the same text
					// twice, which requires MensagemAdicional to be non-null; the same text also
					// fills OutrasInformacoes and LinkNfse.
					if (!nfse.MensagemAdicional.Contains(strInformacao)) nfse.MensagemAdicional += string.Format(" {0}", strInformacao);
					nfse.OutrasInformacoes = strInformacao;
					nfse.LinkNfse = strInformacao;
				}

				// NumeroNFSe may have just been updated from the reply, so the file is named after
				// the number the service returned.
				string _nomeArquivo = string.Format("NFSe_{0}_{1}.xml", nfse.NumeroNFSe, nfse.CodEmpresas);
				string caminhoNFSe = path_Arquivos.NFSe_Distribuicao + @"\" + _nomeArquivo;
				string nfseTexto = string.Empty;

				if (doc.GetElementsByTagName("Nfse").Count > 0)
					nfseTexto = doc.GetElementsByTagName("Nfse").Item(0).OuterXml;

				if (!string.IsNullOrEmpty(nfseTexto))
				{
					// doc is reloaded with only the Nfse element, so the value lookups below
					// search inside it; without an Nfse element they search the whole reply.
					doc.LoadXml(nfseTexto);
					doc.Save(caminhoNFSe);
				}
				if (doc.GetElementsByTagName("Aliquota").Count > 0)
					nfse.Ret_Aliquota = ConversorHelper.RetornaValorDecimal(doc.GetElementsByTagName("Aliquota")[0].InnerText);

				if (doc.GetElementsByTagName("ValorIss").Count > 0)
					nfse.Ret_ValorIss = ConversorHelper.RetornaValorDecimal(doc.GetElementsByTagName("ValorIss")[0].InnerText);

				if (doc.GetElementsByTagName("BaseCalculo").Count > 0)
					nfse.Ret_BaseCalculo = ConversorHelper.RetornaValorDecimal(doc.GetElementsByTagName("BaseCalculo")[0].InnerText);

				if (doc.GetElementsByTagName("ValorLiquidoNfse").Count > 0)
					nfse.Ret_ValorTotalLiquido = ConversorHelper.RetornaValorDecimal(doc.GetElementsByTagName("ValorLiquidoNfse")[0].InnerText);
			}
			else
			{
				throw new NFSeCustomException(string.Format("O serviço municipal requisitado não retornou a NFSe solicitada. RPs(Número NF): {0}, Série: {1}. Contate o Suporte!",
							nfse.NumeroNota, nfse.SerieRPS));
			}
		}

		/// <summary>
		/// Unlike Gera_LoteRPS, this passes the municipal registration unchanged and normalizes
		/// only the RPS number ("0042" becomes "42", non-numeric text becomes "0").
		/// </summary>
		private ConsultarNfseRpsEnvio Gera_NFSePorRPS(CAD_NFSe nfse)
		{
			ConsultarNfseRpsEnvio nfseRPS = new ConsultarNfseRpsEnvio();

			tcIdentificacaoPrestador cnpjInfo = nfseRPS.Prestador = new tcIdentificacaoPrestador();
			tcCpfCnpj cnpjPrestador = new tcCpfCnpj()
			{
				ItemElementName = nfse.Emi_CPF_CNPJ.Count() > 11 ? // CNPJ
						Digifred_2_2.Serializacao.servico_nfse.ItemChoiceType.Cnpj : // CPF
						Digifred_2_2.Serializacao.servico_nfse.ItemChoiceType.Cpf,
				Item = nfse.Emi_CPF_CNPJ
			};
			cnpjInfo.CpfCnpj = cnpjPrestador;
			cnpjInfo.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;

			tcIdentificacaoRps identificacaoRps = nfseRPS.IdentificacaoRps = new tcIdentificacaoRps();

			long numeroRps = 0;
			numeroRps = long.TryParse(nfse.NumeroRPS, out numeroRps) ? numeroRps : 0;
			identificacaoRps.Numero = numeroRps.ToString();

			identificacaoRps.Serie = nfse.SerieRPS;

			// Convert.ToSByte throws OverflowException for a type outside -128..127.
			identificacaoRps.Tipo = Convert.ToSByte(nfse.TipoRPS);

			return nfseRPS;
		}

		/// <summary>
		/// Lot status and lot query are the same request for this provider.
		/// </summary>
		internal override void Consultar_SituacaoLote(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
		{
			this.Consultar_LoteRPS(nfse, certificado, path_Arquivos);
		}

		#endregion Métodos 
	}
}
