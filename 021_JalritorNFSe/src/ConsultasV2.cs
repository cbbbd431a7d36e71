/*
 * Base for query handlers that receive the service record, invoice, certificate and file paths
 * once in the constructor. It hands them to subclasses through read-only protected properties.
 */
using System.Security.Cryptography.X509Certificates;
using Jalritor.NFS_e.Entidade;

namespace Jalritor.NFS_e
{
    internal abstract class ConsultasV2
    {
        #region Campos
        /// <summary>
        /// The fields are readonly, so one instance serves one invoice with one certificate.
        /// </summary>
        private readonly SIS_ServicoNFSe _servicoNfse;
        private readonly CAD_NFSe _nfse;
        private readonly X509Certificate2 _certificado;
        private readonly Path_Arquivos _pathArquivos;
        #endregion Campos

        #region Construtor
        public ConsultasV2(SIS_ServicoNFSe servicoNfse, 
                           CAD_NFSe nfse, 
                           X509Certificate2 certificado, 
                           Path_Arquivos pathArquivos)
        {
            _servicoNfse = servicoNfse;
            _nfse = nfse;
            _certificado = certificado;
            _pathArquivos = pathArquivos;
        }
        #endregion Construtor

        #region Propriedades
        protected SIS_ServicoNFSe ServicoNfse
        {
            get => _servicoNfse;
        }

        protected CAD_NFSe Nfse
        {
            get => _nfse;
        }

        protected X509Certificate2 Certificado
        {
            get => _certificado;
        }

        protected Path_Arquivos PathArquivos
        {
            get => _pathArquivos;
        }
        #endregion Propriedades

        #region Métodos
        /// <summary>
        /// Unlike Consultas, all three queries are abstract with no default. Every subclass must
        /// therefore implement each one, even if it only throws for a query its provider lacks.
        /// </summary>
        internal abstract void Consultar_SituacaoLote();

        internal abstract void Consultar_NFSePorRPS();

        internal abstract void Consultar_LoteRPS();
        #endregion Métodos
    }
}
