/*
 * Row model that maps an ERP status to an e-commerce status for one document update type. The two
 * read-only properties derive the enum's description and id from TipoAtualizacaoDocumento each
 * time they are read.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce.StatusAtualizacao.Entidades
{
    public class MV_EcommerceStatusAtualizacao
    {
        public int Cod { get; set; }

        public int CodEcommerce { get; set; }

        public int EditIndex { get; set; }

        public int CodStatusERP { get; set; }

        public string StatusERP { get; set; }

        public int CodStatusEcommerce { get; set; }

        public string StatusEcommerce { get; set; }

        public TipoAtualizacaoDocumento TipoAtualizacaoDocumento { get; set; }

        public string TipoAtualizacaoDocumentoDescricao
        {
            // Nothing is stored here, so changing TipoAtualizacaoDocumento changes both derived
            // values.
            get { return TipoAtualizacaoDocumento.RetornaDescricaoDoEnumerado(true); }
        }

        public int TipoAtualizacaoDocumentoID
        {
            get { return TipoAtualizacaoDocumento.RetornaIdDoEnumerado(); }
        }
    }
}
