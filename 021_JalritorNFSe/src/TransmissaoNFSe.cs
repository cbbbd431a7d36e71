/*
 * Public base for transmission classes that holds the certificate, the service record and an
 * optional invoice for subclasses.
 */
using System.Security.Cryptography.X509Certificates;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.UtilNfse;

namespace Jalritor.NFS_e
{
    public abstract class TransmissaoNFSe
    {
        #region Campos
        protected readonly X509Certificate2 _certificado;
        protected readonly SIS_ServicoNFSe _servicoNFSe;
        protected readonly CAD_NFSe _nfse;
        #endregion Campos

        #region Construtor
        protected TransmissaoNFSe(SIS_ServicoNFSe servicoNFSe, X509Certificate2 certificado, CAD_NFSe nfse = null)
        {
            _certificado = certificado;
            _servicoNFSe = servicoNFSe;
            _nfse = nfse;
            // This runs on every construction, so each subclass instance calls
            // DefineProtocoloSeguranca before the subclass constructor body runs.
            ProtocoloSeguranca.DefineProtocoloSeguranca();
        }
        #endregion Construtor
    }
}
