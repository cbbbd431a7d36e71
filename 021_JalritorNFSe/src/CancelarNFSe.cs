/*
 * Public cancel entry point: it builds the service factory from the invoice and certificate, then
 * calls its cancel.
 */
using System.Security.Cryptography.X509Certificates;
using Jalritor.NFS_e.Entidade;

namespace Jalritor.NFS_e
{
    public class CancelarNFSe
    {
        public void Cancelar(CAD_NFSe nfse, X509Certificate2 certificado)
        {
            try
            {
                var serviceNFSe = new ServicosNFSeFactory(nfse, certificado);
                serviceNFSe.Cancelar_NFSe();
            }
            catch (System.Exception ex)
            {
                // Any failure, including an NFSeCustomException, is rethrown as a new
                // NFSeCustomException that carries only the message.
                throw new NFSeCustomException(ex.Message);
            }
        }
    }
}
