/*
 * Base for query handlers in the style where the invoice, certificate and file paths come with
 * each call and only the service record is kept.
 */
using System.Security.Cryptography.X509Certificates;
using Jalritor.NFS_e.Entidade;

namespace Jalritor.NFS_e
{
    internal abstract class Consultas
    {
        protected SIS_ServicoNFSe _servicoNfse;

        /// <summary>
        /// Each query defaults to throwing a "not configured" NFSeCustomException. A subclass
        /// therefore overrides just the queries its provider offers, and the rest fail when they
        /// are called.
        /// </summary>
        internal virtual void Consultar_SituacaoLote(CAD_NFSe nfse,
                                                      X509Certificate2 certificado,
                                                      Path_Arquivos path_Arquivos)
        {
            throw new NFSeCustomException("Serviço para consultar situação lote não configurado");
        }

        internal virtual void Consultar_NFSePorRPS(CAD_NFSe nfse,
                                                    X509Certificate2 certificado,
                                                    Path_Arquivos path_Arquivos)
        {
            throw new NFSeCustomException("Serviço para consultar NFSe por RPS não configurado");
        }

        internal virtual void Consultar_LoteRPS(CAD_NFSe nfse,
                                                 X509Certificate2 certificado,
                                                 Path_Arquivos path_Arquivos)
        {
            throw new NFSeCustomException("Serviço para consultar lote RPS não configurado");
        }

        /// <summary>
        /// Stores the service record for subclasses, without a null check.
        /// </summary>
        internal Consultas(SIS_ServicoNFSe servicoNFSe)
        {
            _servicoNfse = servicoNFSe;
        }
    }
}
