/*
 * Looks up one TAB_EcommerceDestaques row by key through Find, which checks entities already
 * tracked by _db before querying. It returns null, not an exception, when no row matches.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Data.Entity;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce.Destaques
{
    public class PesquisarEcommerceDestaques
    {
        public DataBaseEntities _db;

        public PesquisarEcommerceDestaques(DataBaseEntities db = null)
        {
            if (db != null) _db = db;
            else _db = new DataBaseEntities();
        }
        public TAB_EcommerceDestaques Pesquisar(int Cod)
        {
            return _db.TAB_EcommerceDestaques.Find(Cod);
        }
    }
}
