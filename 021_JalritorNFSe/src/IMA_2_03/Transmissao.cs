using System.Security.Cryptography.X509Certificates;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.NFSe_Services_IMA_2_03;

namespace Jalritor.NFS_e.IMA_2_03
{
    /// <summary>
    /// Opens a new SOAP client for each call, presenting the client certificate and pointing at the
    /// URL that SIS_ServicoNFSe configures for that operation.
    /// </summary>
    public sealed class Transmissao : TransmissaoNFSe
    {
        public Transmissao(SIS_ServicoNFSe servicoNFSe, X509Certificate2 certificado) : base(servicoNFSe, certificado)
        {
        }

        /// <summary>
        /// Este método realiza a requisição SOAP ao Serviço Web da Prefeitura para efetuar a recepção do lote de RPS.
        /// </summary>
        public NFSe_Services_IMA_2_03.GerarNfseResponseGerarNfseResposta GerarNfse(GerarNfseGerarNfseEnvio enviarLoteRpsEnvio)
        {
            // Dispose releases the proxy after the single call. The URL must be set before
            // invoking, because the proxy otherwise uses its default endpoint.
            using (var notaFiscalSoap = new NotaFiscalSoap())
            {
                notaFiscalSoap.ClientCertificates.Add(_certificado);
                // Invoice generation is sent to the lot-reception URL; there is no separate
                // generation URL.
                notaFiscalSoap.Url = _servicoNFSe.URLRecepcionarLoteRPS;
                return notaFiscalSoap.GerarNfse(enviarLoteRpsEnvio);
            }
        }

        /// <summary>
        /// Este método realiza a requisição SOAP ao Serviço Web da Prefeitura para efetuar a consulta da Situação do Lote de RPS, informar se o Lote está EmProcessamento, Erro ou Processado com Sucesso.
        /// </summary>
        public ConsultarLoteRpsResponseConsultarLoteRpsResposta ConsultarLoteRps(NFSe_Services_IMA_2_03.ConsultarLoteRpsConsultarLoteRpsEnvio consultarLoteRpsEnvio)
        {
            // Errors from the web service, such as SOAP faults or timeouts, propagate to the
            // caller uncaught.
            using (var notaFiscalSoap = new NotaFiscalSoap())
            {
                notaFiscalSoap.ClientCertificates.Add(_certificado);
                notaFiscalSoap.Url = _servicoNFSe.URLConsultarLoteRPS;
                return notaFiscalSoap.ConsultarLoteRps(consultarLoteRpsEnvio);
            }
        }

        /// <summary>
        /// Este método realiza a requisição SOAP ao Serviço Web da Prefeitura para efetuar a consulta de NFSe por RPS.
        /// </summary>
        public ConsultarNfsePorRpsResponseConsultarNfseRpsResposta ConsultarNfsePorRps(ConsultarNfsePorRpsConsultarNfseRpsEnvio consultarNfseRpsEnvio)
        {
            using (var notaFiscalSoap = new NotaFiscalSoap())
            {
                notaFiscalSoap.ClientCertificates.Add(_certificado);
                notaFiscalSoap.Url = _servicoNFSe.URLConsultarNfsePorRPS;
                return notaFiscalSoap.ConsultarNfsePorRps(consultarNfseRpsEnvio);
            }
        }

        /// <summary>
        /// Este método realiza a requisição SOAP ao Serviço Web da Prefeitura para efetuar o cancelamento da NFSe.
        /// </summary>
        public NFSe_Services_IMA_2_03.CancelarNfseResponseCancelarNfseResposta CancelarNfse(CancelarNfseCancelarNfseEnvio cancelarNfseEnvio)
        {
            using (var notaFiscalSoap = new NotaFiscalSoap())
            {
                notaFiscalSoap.ClientCertificates.Add(_certificado);
                notaFiscalSoap.Url = _servicoNFSe.URLCancelarNfse;
                return notaFiscalSoap.CancelarNfse(cancelarNfseEnvio);
            }
        }
    }
}
