/*
 * Public query entry point: it builds the service factory from the invoice and certificate, then
 * runs one of three queries chosen by the service type.
 */
using System.Security.Cryptography.X509Certificates;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.UtilNfse;

namespace Jalritor.NFS_e
{
    public class ConsultaNFSe
    {
        public void Consultar(CAD_NFSe nfse, X509Certificate2 certificado, TipoServicoNFSe tipoServicoNfse)
        {
            try
            {
                var serviceNFSeFactory = new ServicosNFSeFactory(nfse, certificado);
                // Only the batch-situation, batch and invoice-by-RPS service types are dispatched,
                // and every other value goes to the throwing default branch.
                switch (tipoServicoNfse)
                {
                    case TipoServicoNFSe.Servico_consultar_situacao_lote_rps:
                        serviceNFSeFactory.Consultar_SituacaoLote();
                        break;
                    case TipoServicoNFSe.Servico_consultar_lote_rps:
                        serviceNFSeFactory.Consultar_LoteRPS();
                        break;
                    case TipoServicoNFSe.Servico_consultar_nfse_rps:
                        serviceNFSeFactory.Consultar_NFSePorRPS();
                        break;
                    default:
                        throw new NFSeCustomException("Serviço de consulta não configurado");
                }
            }
            catch (System.Exception ex)
            {
                // Errors from the factory, and from the default branch above, leave as a new
                // NFSeCustomException that holds only the original message.
                throw new NFSeCustomException(ex.Message);
            }
        }
    }
}
