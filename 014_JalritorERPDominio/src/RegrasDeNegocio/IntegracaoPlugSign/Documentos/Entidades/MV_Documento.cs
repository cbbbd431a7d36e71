/*
 * Carries an electronic-signature document between layers. GravarDocumento copies most of these
 * fields onto TAB_AssinaturasEletronicasDocumentos, but Cod, IdStatus and CodSolicitacaoAssinatura
 * are not read there.
 */
using static Jalritor.ERP.Dominio.RegrasDeNegocio.AssinaturaEletronica.Enumerados;
using Jalritor.ERP.Dominio.Repositorio;
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoPlugSign.Documentos.Entidades
{
    public class MV_Documento
    {
        public int Cod { get; set; }
        public int CodEmpresas { get; set; }
        public int CodUsuarios { get; set; }
        public int CodDocumentoOrigem { get; set; }
        public TipoDocumentoOrigem TipoDocumentoOrigem { get; set; }
        public Nullable<int> IdDocumento { get; set; }
        /// <summary>
        /// GravarDocumento uses this key to find the stored row when updating.
        /// </summary>
        public string ChaveDocumento { get; set; }
        public int IdPasta { get; set; }        
        public string Descricao { get; set; }
        public Nullable<bool> Assinado { get; set; }
        public int IdStatus { get; set; }
        public string UrlDownload { get; set; }
        public byte[] Arquivo { get; set; }

        public int CodSolicitacaoAssinatura { get; set; }
    }
}
