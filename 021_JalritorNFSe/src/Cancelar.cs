/*
 * Base for cancellation handlers that keep the service record given at construction and receive
 * the invoice, certificate and file paths with each call.
 */
using System.Security.Cryptography.X509Certificates;
using Jalritor.NFS_e.Entidade;

namespace Jalritor.NFS_e
{
    internal abstract class Cancelar
    {
        protected SIS_ServicoNFSe _servicoNfse;

        internal abstract void Cancelar_NFSe(CAD_NFSe nfse,
                                             X509Certificate2 certificado,
                                             Path_Arquivos path_Arquivos);

        internal Cancelar(SIS_ServicoNFSe servicoNFSe)
        {
            _servicoNfse = servicoNFSe;
        }
    }
}
