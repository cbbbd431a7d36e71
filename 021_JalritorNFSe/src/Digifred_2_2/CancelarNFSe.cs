/*
 * Cancels an issued NFSe. Gera_Cancelamento builds a CancelarNfseEnvio request from the CAD_NFSe
 * record, which is serialized to a file in the cancellation folder, reloaded and signed on its
 * InfPedidoCancelamento element. The signed document is sent through Transmissao.Cancelar, and
 * ProcessaRetorno writes the status, cancellation date and error text from the reply back into the
 * same nfse object. The temporary file is deleted only after the reply has been processed, so an
 * exception while sending or parsing leaves it on disk.
 */
namespace Jalritor.NFS_e.Digifred_2_2
{
	using Jalritor.NFS_e.Digifred_2_2.Serializacao.servico_nfse;
	using Jalritor.NFS_e.Entidade;
	using Jalritor.NFS_e.UtilNfse;
	using Evvavex.Util;
	using System;
	using System.Collections.Generic;
	using System.IO;
	using System.Linq;
	using System.Security.Cryptography.X509Certificates;
	using System.Text;
	using System.Xml;

	/// <summary>
	/// Digifred 2.2 cancellation; the _servicoNfse passed to the base constructor is what
	/// Transmissao later uses for the endpoint.
	/// </summary>
	internal class CancelarNFSe : Cancelar
	{
		#region Métodos 

		internal CancelarNFSe(SIS_ServicoNFSe servicoNFSe) :
			base(servicoNFSe)
		{
		}

		internal override void Cancelar_NFSe(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
		{
			CancelarNfseEnvio _enviarCancelarNfseEnvio = Gera_Cancelamento(nfse);

			// For example, NumeroNota 123 and CodEmpresas 4 give "cancelamento_nfse_123_4.xml", so
			// a repeated cancellation of the same note and company reuses the same path.
			string _nomeArquivo = string.Format("cancelamento_nfse_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
			string _arquivoCancelarNFSe = path_Arquivos.NFSe_Cancelamento + @"\" + _nomeArquivo;

			System.Xml.Serialization.XmlSerializer xs = new System.Xml.Serialization.XmlSerializer(typeof(CancelarNfseEnvio));
			// FileMode.Create truncates any file left from an earlier run instead of failing.
			Stream stream = new FileStream(_arquivoCancelarNFSe, FileMode.Create);
			StreamWriter sw = new StreamWriter(stream, Encoding.UTF8);
			xs.Serialize(stream, _enviarCancelarNfseEnvio);
			// The stream is closed before XmlDocument.Load so the serialized content is flushed
			// and the file is no longer held open.
			stream.Close();

			// If the file was not written, nothing is sent and nfse is left untouched.
			if (File.Exists(_arquivoCancelarNFSe))
			{
				XmlDocument _enviarCancelarNfseEnvioXml = new XmlDocument();
				_enviarCancelarNfseEnvioXml.PreserveWhitespace = false;
				_enviarCancelarNfseEnvioXml.Load(_arquivoCancelarNFSe);
				// ChildNodes[1] assumes index 0 is the XML declaration that XmlSerializer writes,
				// so [1] is the root element; its children are adjusted before signing so that the
				// signature covers the final text.
				_enviarCancelarNfseEnvioXml.ChildNodes[1].ChildNodes.SubstituiCaracteresHTML();

				// The element named here is the one whose "Id" attribute the signature references;
				// Gera_Cancelamento fills it as "C" plus NumeroNFSe.
				List<string> _IdTags = new List<string> { "InfPedidoCancelamento" };

				AssinarNFSe _AssinarNfse = new AssinarNFSe(certificado, Jalritor.NFS_e.UtilNfse.TipoServicoNFSe.Servico_enviar_lote_rps);

				_enviarCancelarNfseEnvioXml = _AssinarNfse.Assinar(_enviarCancelarNfseEnvioXml, _IdTags, "Id");

				// The signed document overwrites the unsigned file, and this in-memory copy is
				// what gets transmitted.
				_enviarCancelarNfseEnvioXml.Save(_arquivoCancelarNFSe);

				Transmissao _transmissao = new Transmissao(_servicoNfse, certificado);

				string _ret_EnviarCancelarNfseEnvio = _transmissao.Cancelar(_enviarCancelarNfseEnvioXml);

				this.ProcessaRetorno(_ret_EnviarCancelarNfseEnvio, nfse);

				File.Delete(_arquivoCancelarNFSe);
			}
		}

		/// <summary>
		/// Runs in two stages, and the order matters: a date in the reply first marks the note
		/// Cancelado, then any Codigo element switches it to Inconformidade unless an E79 code
		/// restores Cancelado.
		/// </summary>
		private void ProcessaRetorno(string xmlRetorno, CAD_NFSe nfse)
		{
			xmlRetorno = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno);

			XmlDocument doc = new XmlDocument();
			doc.LoadXml(xmlRetorno);

			string _strDataHora = string.Empty;
			// DataHora is preferred; DataHoraCancelamento is read only when no DataHora element
			// exists, and in either case only the first occurrence counts.
			if (doc.GetElementsByTagName("DataHora").Count > 0)
			{
				_strDataHora = (doc.GetElementsByTagName("DataHora")[0]).InnerText;
			}
			else if (doc.GetElementsByTagName("DataHoraCancelamento").Count > 0)
			{
				_strDataHora = (doc.GetElementsByTagName("DataHoraCancelamento")[0]).InnerText;
			}

			if (_strDataHora != string.Empty)
			{
				DateTime _dataHora;

				// TryParse uses the current culture, so a date text it cannot read still marks the
				// note cancelled, with the local time of processing as its date.
				nfse.DataCancelamento = DateTime.TryParse(_strDataHora, out _dataHora) ? _dataHora : DateTime.Now;
				nfse.Situacao = TipoSituacaoNFSe.Cancelado;
			}

			if (doc.GetElementsByTagName("Codigo").Count > 0)
			{
				nfse.Situacao = TipoSituacaoNFSe.Inconformidade;
				int _qtdTagsErro = doc.GetElementsByTagName("Codigo").Count;
				for (int i = 0; i < _qtdTagsErro; i++)
				{
					// The i-th Codigo is paired with the i-th Mensagem by position; Correcao is
					// optional and stays empty when there are fewer than i+1 of them.
					string _codigoErro = doc.GetElementsByTagName("Codigo")[i].InnerText.Trim();
					string _descErro = doc.GetElementsByTagName("Mensagem")[i].InnerText;
					string _corrigir = "";

					if (doc.GetElementsByTagName("Correcao").Count > i) _corrigir = doc.GetElementsByTagName("Correcao")[i].InnerText;

					#region Validação E79 
					// E79 still marks the note as cancelled, so the loop can finish with status
					// Cancelado even though the status was set to Inconformidade above; the date
					// is set to now only when the reply holds none.
					if (_codigoErro.Equals("E79"))
					{
						if (nfse.Situacao != TipoSituacaoNFSe.Cancelado)
						{
							nfse.Situacao = TipoSituacaoNFSe.Cancelado;
							if (_strDataHora == string.Empty)
								nfse.DataCancelamento = System.DateTime.Now;
						}
					}
					#endregion Validação E79 

					// SituacaoInfo is appended to, not reset, so any earlier text stays ahead of
					// the first error; two errors yield two lines.
					if (i > 0) nfse.SituacaoInfo += Environment.NewLine;
					nfse.SituacaoInfo += string.Format("Erro:{0} | Mensagem:{1} | Correção:{2}", _codigoErro, _descErro, _corrigir);
				}
			}
		}

		/// <summary>
		/// Builds the request object only; it does no I/O, and the Id it assigns is what the
		/// signing step looks for.
		/// </summary>
		private CancelarNfseEnvio Gera_Cancelamento(CAD_NFSe nfse)
		{
			CancelarNfseEnvio cancelarNfseEnvio = new CancelarNfseEnvio();

			cancelarNfseEnvio.Pedido = new tcPedidoCancelamento();
			cancelarNfseEnvio.Pedido.InfPedidoCancelamento = new tcInfPedidoCancelamento();

			#region - Identificação NFSe 

			tcInfPedidoCancelamento infPedidoCancelarNfse = cancelarNfseEnvio.Pedido.InfPedidoCancelamento;
			// Convert.ToSByte throws OverflowException for values outside -128..127; Specified =
			// true makes XmlSerializer emit the element.
			infPedidoCancelarNfse.CodigoCancelamento = Convert.ToSByte(nfse.CodigoCancelamento);
			infPedidoCancelarNfse.CodigoCancelamentoSpecified = true;

			// For example, NumeroNFSe "15" gives Id "C15".
			infPedidoCancelarNfse.Id = string.Format("C{0}", nfse.NumeroNFSe);

			tcIdentificacaoNfse tcIdentificacaoNFSe = infPedidoCancelarNfse.IdentificacaoNfse = new tcIdentificacaoNfse();

			// Counts characters as they stand, without stripping punctuation: a 14-digit value is
			// tagged Cnpj and an 11-digit value Cpf.
			tcCpfCnpj tcEmitenteCpfCnpj = new tcCpfCnpj()
			{
				ItemElementName = nfse.Emi_CPF_CNPJ.Count() > 11 ? // CNPJ
						Digifred_2_2.Serializacao.servico_nfse.ItemChoiceType.Cnpj : // CPF
						Digifred_2_2.Serializacao.servico_nfse.ItemChoiceType.Cpf,
				Item = nfse.Emi_CPF_CNPJ
			};

			//Cnpj do Prestador
			tcIdentificacaoNFSe.CpfCnpj = tcEmitenteCpfCnpj;

			//codigo IBGE da cidade de ocorrencia do fato gerador --PRESTADOR
			tcIdentificacaoNFSe.CodigoMunicipio = nfse.Emi_Cod_MunicipioIBGE;

			//Inscriçao Municipal do Prestador
			tcIdentificacaoNFSe.InscricaoMunicipal = nfse.Emi_Inscricao_Municipal;

			//Numero da nota
			tcIdentificacaoNFSe.Numero = nfse.NumeroNFSe;


			#endregion - Identificação NFSe 

			return cancelarNfseEnvio;
		}

		#endregion Métodos 
	}
}
