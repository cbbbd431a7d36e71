/*
 * Loads one integration-status row by Cod as an MV_EcommerceStatusIntegracao. Only Cod and the two
 * status strings are projected, so Editar stays false. A missing code raises a
 * RegraDeNegocioException naming it; for code 7 the message reads "Status de Integração [7] não
 * encontrado!".
 */
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce.StatusIntegracao.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce.StatusIntegracao
{
    public class PesquisarStatusIntegracao
    {
        private DataBaseEntities _db;

        public PesquisarStatusIntegracao(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public MV_EcommerceStatusIntegracao Pesquisar(int codStatusIntegracao)
        {
            // FirstOrDefault yields null when no row matches, and the check below turns that null
            // into the exception.
            MV_EcommerceStatusIntegracao mvEcommerceStatusIntegracao = _db.TAB_EcommerceStatusIntegracao.Where(es => es.Cod == codStatusIntegracao)
                .Select(es => new MV_EcommerceStatusIntegracao
                {
                    Cod = es.Cod,
                    StatusSistema = es.StatusSistema,
                    StatusIntegracao = es.StatusIntegracao
                }).FirstOrDefault();

            if (mvEcommerceStatusIntegracao == null)
                throw new RegraDeNegocioException(string.Format("Status de Integração [{0}] não encontrado!", codStatusIntegracao));

            return mvEcommerceStatusIntegracao;
        }
    }
}
