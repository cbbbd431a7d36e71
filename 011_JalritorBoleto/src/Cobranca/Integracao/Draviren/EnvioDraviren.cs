/*
 * Requests a nosso número from a remote SOAP service, or cancels one, for a document number, using
 * the credentials and issuer CNPJ fixed at construction. SolicitarNossoNumero and CancelarBoleto
 * set Operacao to 'E' or 'C' and call Enviar. Enviar validates the stored fields, forces TLS 1.2,
 * calls the generated client's Execute once and passes its outputs to TrataRetorno. TrataRetorno
 * reads Operacao again to decide whether an empty result is an error and whether a number is
 * returned, so Operacao must be set before Enviar runs.
 */
using Jalritor.Boleto.NossoNumeroDraviren;
using System;
using System.Linq;
using System.Net;
using System.ServiceModel;

namespace Jalritor.Boleto.Cobranca.Integracao.Draviren
{
    /// <summary>
    /// Classe para integração da emissão dos documentos e baixa com a Draviren
    /// </summary>
    public class EnvioDraviren
    {
        private string Usuario;
        private string Senha;
        private string CnpjEmissor;
        /// <summary>
        /// Holds 'E' or 'C'. The public method sets it just before Enviar, and TrataRetorno reads
        /// it again.
        /// </summary>
        private char Operacao;
        private int NumeroNota;
        /// <summary>
        /// Set to 1 in the constructor and never changed, so each call covers one installment.
        /// </summary>
        private Int16 QuantidadeParcelas;
        /// <summary>
        /// In RetornaEndereco, 0 (the constructor default) selects the first endpoint and any other
        /// value the second.
        /// </summary>
        private Int16 TipoAmbiente;

        /// <summary>
        /// Contrutor para ser usado para envio do nosso numero.
        /// </summary>
        /// <param name="usuario">Usuario do Draviren online</param>
        /// <param name="senha">Senha do Draviren Online</param>
        /// <param name="cnpjEmissor">CNPJ da empresa para fazer a consulta</param>
        /// <param name="numeroNota">Número da nota há enviar</param>
        public EnvioDraviren(string usuario, string senha, string cnpjEmissor, int numeroNota, Int16 tipoAmbiente = 0)
        {
            this.Usuario = usuario;
            this.Senha = senha;
            this.CnpjEmissor = cnpjEmissor;
            this.NumeroNota = numeroNota;
            this.QuantidadeParcelas = 1;
            this.TipoAmbiente = tipoAmbiente;
        }
        
        /// <summary>
        /// Método para solicitar o nosso número que deve ser usada pela classe de boleto.
        /// </summary>
        /// <returns>Nosso número</returns>
        public string SolicitarNossoNumero()
        {
            this.Operacao = 'E';
            return Enviar();
        }

        /// <summary>
        /// Método para cancelar o boleto gerado
        /// </summary>
        public void CancelarBoleto()
        {
            this.Operacao = 'C';
            Enviar();
        }

        private string Enviar()
        {
            string mensagemErro = string.Empty;
            InfNossoNumero infNossoNumeros = new InfNossoNumero();

            BasicHttpBinding infoHttp = new BasicHttpBinding();
            // Transport mode needs an https address, and both endpoints RetornaEndereco returns
            // use https.
            infoHttp.Security.Mode = BasicHttpSecurityMode.Transport;
            EndpointAddress endereco = new EndpointAddress(RetornaEndereco(this.TipoAmbiente));

            #region Validações dos homologçãos necessárias para enviar a chamada.
            // These checks run after the binding is built but before any network call. A null or
            // empty CNPJ, password or user, or a NumeroNota of zero or less, throws before the
            // service is contacted.
            if (string.IsNullOrEmpty(CnpjEmissor))
            {
                throw new Exception("O CNPJ da empresa emissora é inválido.");
            }
            if (string.IsNullOrEmpty(Senha))
            {
                throw new Exception("A Senha do usuário para integração com a Draviren é inválida.");
            }
            if (string.IsNullOrEmpty(Usuario))
            {
                throw new Exception("O Login do Usuário para integração com a Draviren é inválida.");
            }
            if (NumeroNota <= 0)
            {
                throw new Exception("O Número do documento enviado para a integração com a Draviren é inválido.");
            }
            #endregion

            // ServicePointManager is process-wide, so every later connection made through it in
            // the application also uses TLS 1.2 only.
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
            new WSNossoNumeroSoapPortClient(infoHttp, endereco).Execute(Usuario, Senha, CnpjEmissor, Operacao.ToString(), NumeroNota, QuantidadeParcelas, out mensagemErro, out infNossoNumeros);
            return TrataRetorno(infNossoNumeros, mensagemErro);
        }

        private string TrataRetorno(InfNossoNumero infNossoNumeros, string mensagemErro)
        {
            // Any error marker other than N fails both operations. An empty list fails only a
            // request, so a cancellation that gets an empty list still returns normally.
            if ((infNossoNumeros.Count == 0 && Operacao.Equals('E')) || mensagemErro != "N")
                throw new Exception("O serviço da Draviren não retornou dados.");

            if (Operacao.Equals('E'))
            {
                // Only the first entry is checked and returned, and its MensagemRetorno must trim
                // to OK.
                if (!infNossoNumeros.First().MensagemRetorno.Trim().Equals("OK"))
                {
                    throw new Exception(string.Format("Ocorreu um erro ao recuperar nosso número: {0}", infNossoNumeros.First().MensagemRetorno.Trim()));
                }
            }
            // A cancellation returns an empty string, which CancelarBoleto discards.
            if (Operacao == 'C')
            {
                return "";
            }
            return infNossoNumeros.First().NossoNumero.Trim();
        }

        private string RetornaEndereco(Int16 tipoAmbiente)
        {
            if (tipoAmbiente == 0)
                return "https://exicononline.grupoexicon.com.br/geohomolog16/awsnossonumero.aspx";
            else
                return "https://exicononline.grupoexicon.com.br/geo/awsnossonumero.aspx";
        }
    }
}
