/*
 * Sends prepared XML documents to the Digifred 2.2 web service through a WCF nfseClient and
 * returns the raw reply string. Each of the four operations builds a BasicHttpBinding with
 * transport security and certificate client credentials, points it at the URL held in
 * URLRecepcionarLoteRPS, attaches the certificate, passes the fixed header and the document's
 * InnerXml as two strings, and closes the client. The methods differ only in the client operation
 * they call. The only state is the certificate and service configuration fixed at construction,
 * and a new client is created per call.
 */
namespace Jalritor.NFS_e.Digifred_2_2
{
	using Jalritor.NFS_e.Entidade;
	using System.Security.Cryptography.X509Certificates;
	using System.ServiceModel;
	using System.Xml;

	internal class Transmissao
	{
		#region Propriedades 

		private X509Certificate2 _certificado;

		private SIS_ServicoNFSe _servicoNFSe;

		#endregion Propriedades 

		#region Métodos 
		internal Transmissao(SIS_ServicoNFSe servicoNFSe, X509Certificate2 certificado)
		{
			this._certificado = certificado;

			this._servicoNFSe = servicoNFSe;
		}

		/// <summary>
		/// Builds the same header on every call, with an XML declaration and version 2.00 in both
		/// the versao attribute and versaoDados.
		/// </summary>
		private string Cabecalho()
		{
			string _cabecalho = string.Empty;

			_cabecalho = "<?xml version=\"1.0\" encoding=\"utf-8\"?>";

			_cabecalho += "<cabecalho xmlns=\"http://www.abrasf.org.br/nfse.xsd\" versao=\"2.00\">";

			_cabecalho += "      <versaoDados>2.00</versaoDados>";

			_cabecalho += "</cabecalho>";

			return _cabecalho;
		}
		internal string EnviarLoteRpsEnvio(XmlDocument xmlDoc)
		{
			BasicHttpBinding _basicHttpBinding = new BasicHttpBinding();
			// Transport mode requires an https endpoint address; WCF rejects an http address for
			// this binding.
			_basicHttpBinding.Security.Mode = BasicHttpSecurityMode.Transport;
			_basicHttpBinding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;

			EndpointAddress _endpointAddress = new EndpointAddress(_servicoNFSe.URLRecepcionarLoteRPS);

			string _cabecalho = this.Cabecalho();

			NFSe_Services_Digifred_2_2.nfseClient _nfseClient = new NFSe_Services_Digifred_2_2.nfseClient(_basicHttpBinding, _endpointAddress);


			// The certificate has to be attached before the first operation call, because the TLS
			// handshake presents it as the client certificate.
			_nfseClient.ClientCredentials.ClientCertificate.Certificate = _certificado;

			// Header and body travel as strings, not as XML nodes.
			string _resposta = _nfseClient.RecepcionarLoteRps(_cabecalho, xmlDoc.InnerXml);

			_nfseClient.Close();

			return _resposta;
		}

		internal string ConsultarLoteRPSEnvio(XmlDocument xmlDoc)
		{
			BasicHttpBinding _basicHttpBinding = new BasicHttpBinding();
			_basicHttpBinding.Security.Mode = BasicHttpSecurityMode.Transport;
			_basicHttpBinding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;

			EndpointAddress _endpointAddress = new EndpointAddress(_servicoNFSe.URLRecepcionarLoteRPS);

			string _cabecalho = this.Cabecalho();

			NFSe_Services_Digifred_2_2.nfseClient _nfseClient = new NFSe_Services_Digifred_2_2.nfseClient(_basicHttpBinding, _endpointAddress);

			_nfseClient.ClientCredentials.ClientCertificate.Certificate = _certificado;

			string _resposta = _nfseClient.ConsultarLoteRps(_cabecalho, xmlDoc.InnerXml);

			_nfseClient.Close();

			return _resposta;
		}

		internal string ConsultarNFSeRpsEnvio(XmlDocument xmlDoc)
		{
			BasicHttpBinding _basicHttpBinding = new BasicHttpBinding();
			_basicHttpBinding.Security.Mode = BasicHttpSecurityMode.Transport;
			_basicHttpBinding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;

			EndpointAddress _endpointAddress = new EndpointAddress(_servicoNFSe.URLRecepcionarLoteRPS);

			string _cabecalho = this.Cabecalho();

			NFSe_Services_Digifred_2_2.nfseClient _nfseClient = new NFSe_Services_Digifred_2_2.nfseClient(_basicHttpBinding, _endpointAddress);

			_nfseClient.ClientCredentials.ClientCertificate.Certificate = _certificado;

			// Same setup as the lot query, calling the RPS lookup operation.
			string _resposta = _nfseClient.ConsultarNfsePorRps(_cabecalho, xmlDoc.InnerXml);

			_nfseClient.Close();

			return _resposta;
		}

		internal string Cancelar(XmlDocument xmlDoc)
		{
			BasicHttpBinding _basicHttpBinding = new BasicHttpBinding();
			_basicHttpBinding.Security.Mode = BasicHttpSecurityMode.Transport;
			_basicHttpBinding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;

			EndpointAddress _endpointAddress = new EndpointAddress(_servicoNFSe.URLRecepcionarLoteRPS);

			string _cabecalho = this.Cabecalho();

			NFSe_Services_Digifred_2_2.nfseClient _nfseClient = new NFSe_Services_Digifred_2_2.nfseClient(_basicHttpBinding, _endpointAddress);

			_nfseClient.ClientCredentials.ClientCertificate.Certificate = _certificado;

			// Same setup as the other calls, calling the cancellation operation with the
			// already-signed document.
			string _resposta = _nfseClient.CancelarNfse(_cabecalho, xmlDoc.InnerXml);

			_nfseClient.Close();

			return _resposta;
		}

		#endregion Métodos 
	}
}
