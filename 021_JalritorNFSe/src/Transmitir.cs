/*
 * Base for transmit handlers that keep only the service record and receive the invoice,
 * certificate and file paths with each abstract transmit call.
 */
using System.Security.Cryptography.X509Certificates;
using Jalritor.NFS_e.Entidade;

namespace Jalritor.NFS_e
{
    internal abstract class Transmitir
    {
        protected SIS_ServicoNFSe _servicoNfse;

        internal abstract void Transmitir_NFSe(CAD_NFSe nfse, 
                                               X509Certificate2 certificado,
                                               Path_Arquivos path_Arquivos);

        internal Transmitir(SIS_ServicoNFSe servicoNfse)
        {
            _servicoNfse = servicoNfse;
        }
    }
}
