/*
 * Loads one external access record by primary key and turns a missing row into a business-rule
 * error instead of returning null.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens.Exception;
using ModelERP = Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.OrdemCompra.AcessoExterno
{
    public class PesquisarAcessoExterno
    {
        private DataBaseEntities _db;

        public PesquisarAcessoExterno(DataBaseEntities db = null)
        {
            if (db != null)
                this._db = db;
            else
                this._db = new DataBaseEntities();
        }

        public ModelERP.TAB_OrdemCompraAcessoExterno Pesquisar(int cod)
        {
            // Find returns an entity already tracked by this context before it queries the
            // database.
            var entidade = this._db.TAB_OrdemCompraAcessoExterno.Find(cod);
            if (entidade == null)
                throw new RegraDeNegocioException("Acesso Externo não encontrado!");

            return entidade;
        }
    }
}
